Imports Microsoft.Win32

''' <summary>
''' A product's settings under Software\Brimeto\&lt;product&gt; of the current user's registry (or of the
''' machine's when asked). Nothing is cached, so every instance sees what another one wrote.
''' </summary>
Public Class RegistryHelper
    Private ReadOnly _root As RegistryKey
    Private ReadOnly _path As String

    Public Sub New(product As String)
        Me.New(product, False)
    End Sub

    ''' <summary>
    ''' localMachine selects HKEY_LOCAL_MACHINE instead of HKEY_CURRENT_USER.
    ''' </summary>
    Public Sub New(product As String, localMachine As Boolean)
        _root = If(localMachine, Registry.LocalMachine, Registry.CurrentUser)
        _path = "Software\Brimeto\" & product
    End Sub

    ''' <summary>
    ''' Nothing when the value is missing.
    ''' </summary>
    Public Function GetProductSetting(name As String) As String
        Using key = _root.OpenSubKey(_path)
            If IsNothing(key) Then Return Nothing
            Dim value = key.GetValue(name)
            Return If(IsNothing(value), Nothing, value.ToString())
        End Using
    End Function

    Public Sub SetProductSetting(name As String, value As String)
        Using key = _root.CreateSubKey(_path)
            key.SetValue(name, value)
        End Using
    End Sub

    ''' <summary>
    ''' A missing value is not an error.
    ''' </summary>
    Public Sub DeleteProductSetting(name As String)
        Using key = _root.OpenSubKey(_path, True)
            If Not IsNothing(key) Then key.DeleteValue(name, False)
        End Using
    End Sub

    ''' <summary>
    ''' The sub-key of that name, created when writable. When it is missing and not writable, a
    ''' product value of that name still counts: the product key itself is returned, so a flag stored
    ''' with SetProductSetting(name, "") is found. Otherwise Nothing. The caller closes the key.
    ''' </summary>
    Public Function GetSettingKey(name As String, Optional writable As Boolean = False) As RegistryKey
        If writable Then Return _root.CreateSubKey(_path & "\" & name)
        Dim key = _root.OpenSubKey(_path & "\" & name)
        If Not IsNothing(key) Then Return key
        key = _root.OpenSubKey(_path)
        If Not IsNothing(key) AndAlso IsNothing(key.GetValue(name)) Then
            key.Close()
            key = Nothing
        End If
        Return key
    End Function
End Class
