' Wraps either an AutoCAD MText or a DBText behind one TextString property, so callers can read
' and write the text without checking the entity type. The constructors are private, which makes
' GetTxt the only way to build one, and each instance holds exactly one of the two entities.
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Clase generica
''' </summary>
Public Class GenericText

    Private mtext As MText
    Private text As DBText

    Private Sub New()

    End Sub

    Private Sub New(ByVal mt As MText)
        Me.mtext = mt
    End Sub

    Private Sub New(ByVal txt As DBText)
        Me.text = txt
    End Sub

    Public Shared Function GetTxt(ByVal dbObj As DBObject) As GenericText
        Dim mt As MText = TryCast(dbObj, MText)
        If Not IsNothing(mt) Then
            Return New GenericText(mt)
        End If

        Dim txt As DBText = TryCast(dbObj, DBText)
        If Not IsNothing(txt) Then
            Return New GenericText(txt)
        End If
        ' Any other object type, or Nothing, yields Nothing, so callers must check the result
        ' before using it.
        Return Nothing
    End Function

    Public Property TextString As String
        Get
            If Not IsNothing(text) Then
                Return text.TextString
            ElseIf Not IsNothing(mtext) Then
                Return mtext.Contents
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            If Not IsNothing(text) Then
                text.TextString = value
            End If
            If Not IsNothing(mtext) Then
                mtext.Contents = value
            End If
        End Set
    End Property
End Class
