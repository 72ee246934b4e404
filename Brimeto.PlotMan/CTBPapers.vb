''' <summary>
''' Shows a dialog grid with one row per paper name, each with a Plot checkbox and a plot-style
''' combo box, and hands the checked choices back to the caller. The constructor first finds the
''' most common style among the existing mappings, then fills the grid. Papers that are already
''' mapped start with their stored style, and the rest get that common style. After the dialog
''' closes with OK, the caller reads the paper-to-style mapping through getData.
''' </summary>
Public Class CTBPapers

    Private papers As List(Of String)
    Private ctbs As List(Of String)
    ''' <summary>
    ''' This is the fallback style for unmapped papers. It is kept only when data is empty;
    ''' otherwise the constructor replaces it with the most frequent style in data.
    ''' </summary>
    Private defaultPlotstyle As String = "monochrome.ctb"

    Public Sub New(data As Dictionary(Of String, String), papers As List(Of String), ctbs As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Counts each style in data and tracks the leader as it goes. A style takes the lead only
        ' when its count strictly exceeds the current one, so a tie goes to the style that reached
        ' that count first. For example, values A, B, B, A give B with 2, because A reaches 2 only
        ' after B already has.
        If (data.Keys.Count > 0) Then
            Dim plotstyles As New Dictionary(Of String, Integer)
            Dim maxstyle As String = defaultPlotstyle
            Dim maxstylevalue As Integer = 0
            For Each value As String In data.Values
                If plotstyles.ContainsKey(value) Then
                    plotstyles(value) += 1
                Else
                    plotstyles.Add(value, 1)
                End If

                If plotstyles(value) > maxstylevalue Then
                    maxstyle = value
                    maxstylevalue = plotstyles(value)
                End If
            Next
            defaultPlotstyle = maxstyle
        End If

        ' Add any initialization below InitializeComponent().
        Initialization(data, papers, ctbs)
    End Sub

    Private Sub Initialization(data As Dictionary(Of String, String), papers As List(Of String), ctbs As List(Of String))
        If IsNothing(papers) Then
            papers = New List(Of String)
        End If
        If IsNothing(ctbs) Then
            ctbs = New List(Of String)
        End If

        Me.papers = papers
        Me.ctbs = ctbs

        ' Sorting acts on the lists that were passed in, so the caller's own lists end up sorted.
        ' The combo items and the rows below then follow alphabetical order.
        Me.papers.Sort()
        Me.ctbs.Sort()

        Dim col As DataGridViewComboBoxColumn = DataGridView1.Columns.Item("Ctb")
        col.Items.Clear()
        For Each ctbName As String In ctbs
            col.Items.Add(ctbName)
        Next

        For Each paperName As String In papers
            DataGridView1.Rows.Add()
            Dim row As DataGridViewRow = DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1)
            row.Cells.Item("Paper").Value = paperName
            ' Papers already in data start checked, with their stored style. Other papers start
            ' unchecked, with the default style chosen in the constructor.
            If data.ContainsKey(paperName) Then
                row.Cells.Item("Plot").Value = True
                row.Cells.Item("Ctb").Value = data(paperName)
            Else
                row.Cells.Item("Ctb").Value = defaultPlotstyle
            End If
        Next
    End Sub

    Public Sub CTBPapers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = My.Resources.icon
    End Sub

    Public Sub Form_Shown() Handles Me.Shown

    End Sub

    Public Function getData() As Dictionary(Of String, String)
        Dim result As Dictionary(Of String, String) = New Dictionary(Of String, String)
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' Checkbox cells that were never touched hold Nothing, which converts to False here.
            ' Paper names must be unique, because Add throws on a repeated key.
            If row.Cells.Item("Plot").Value Then
                result.Add(row.Cells.Item("Paper").Value, row.Cells.Item("Ctb").Value)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Accepts only when at least one row is checked. Otherwise the dialog stays open and warns
    ''' that at least one paper must be selected for printing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            If row.Cells.Item("Plot").Value Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
                Exit Sub
            End If
        Next
        MsgBox("Tienes que seleccionar al menos un papel para imprimir", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DataGridView1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        ' A single click on a style cell makes that cell current and, if a combo editor is active,
        ' opens its list right away. Header clicks are skipped because their row index is -1.
        If e.ColumnIndex = DataGridView1.Columns.IndexOf(DataGridView1.Columns.Item("Ctb")) AndAlso e.RowIndex >= 0 Then
            DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
            Dim cmb As DataGridViewComboBoxEditingControl = TryCast(DataGridView1.EditingControl, DataGridViewComboBoxEditingControl)
            If Not IsNothing(cmb) Then
                cmb.DroppedDown = True
            End If
        End If
    End Sub
    Private Sub DataGridView1_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        Dim comboBox As DataGridViewComboBoxEditingControl = TryCast(e.Control, DataGridViewComboBoxEditingControl)
        If Not IsNothing(comboBox) Then
            comboBox.DroppedDown = True
        End If

    End Sub

End Class
