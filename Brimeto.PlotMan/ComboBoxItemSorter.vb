''' <summary>
''' Orders strings for a combo box list. The FirstElement value sorts ahead of everything, then
''' strings found in PreviouslyUsed come ahead of those not found. Within either group,
''' String.Compare decides the order.
''' </summary>
Public Class ComboBoxItemSorter
    Implements IComparer(Of String)

    Public Property FirstElement As String
    Private _PreviouslyUsed As List(Of String)

    Public ReadOnly Property PreviouslyUsed As List(Of String)
        Get
            Return _PreviouslyUsed
        End Get
    End Property


    Sub New(PreviouslyUsed As List(Of String))
        _PreviouslyUsed = PreviouslyUsed
        FirstElement = ""
    End Sub

    Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
        Dim xpos As Integer
        Dim ypos As Integer
        If String.Equals(x, y, StringComparison.InvariantCultureIgnoreCase) Then
            Return 0
        ElseIf String.Equals(FirstElement, x, StringComparison.InvariantCultureIgnoreCase) Then
            Return -1
        ElseIf String.Equals(FirstElement, y, StringComparison.InvariantCultureIgnoreCase) Then
            Return 1
        Else
            ' FirstElement matching ignores case, but IndexOf is case-sensitive, so "a" counts as
            ' unused when the list holds "A". With PreviouslyUsed {"b"}, comparing "a" with "b"
            ' returns 1, which puts "b" first.
            xpos = PreviouslyUsed.IndexOf(x)
            ypos = PreviouslyUsed.IndexOf(y)
            If xpos = -1 And ypos = -1 Then
                Return String.Compare(x, y)
            ElseIf xpos = -1 Then
                Return 1
            ElseIf ypos = -1 Then
                Return -1
            Else
                Return String.Compare(x, y)
            End If
        End If
    End Function
End Class
