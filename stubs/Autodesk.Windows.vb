' Stands in for the CAD host's window types (Autodesk.AutoCAD.Windows): the main window and the
' host's file dialog, here over the Windows Forms one.

Namespace Autodesk.AutoCAD.Windows

    ''' <summary>
    ''' The host's main window; the stand-in has none to show or hide, it only keeps the flag.
    ''' </summary>
    Public Class Window
        Public Property Visible As Boolean = True
    End Class

    Public Class OpenFileDialog
        Public Enum OpenFileDialogFlags
            AllowMultiple = 1
        End Enum

        Private ReadOnly _dialog As New System.Windows.Forms.OpenFileDialog

        ''' <summary>
        ''' dialogName (the key under which the real host remembers the folder) is not used.
        ''' </summary>
        Public Sub New(title As String, defaultName As String, extension As String, dialogName As String, flags As OpenFileDialogFlags)
            _dialog.Title = title
            _dialog.FileName = If(defaultName, "")
            _dialog.Filter = $"*.{extension}|*.{extension}"
            _dialog.Multiselect = flags.HasFlag(OpenFileDialogFlags.AllowMultiple)
        End Sub

        Public Function ShowDialog() As DialogResult
            Return _dialog.ShowDialog()
        End Function

        Public Function GetFilenames() As String()
            Return _dialog.FileNames
        End Function
    End Class

End Namespace
