' Shows a grid with one row per document held by the given PlotMan, filling the Filename, Path and
' State cells from each document during construction. Column headers are localized on load from
' the Messages resources using the public Culture field, so Culture must be set before the form
' loads. Pressing Escape closes the form.
Imports System.Globalization
Imports Brimeto.PlotMan.res

Public Class PlotManResultsGUI
    Dim mp As PlotMan
    Public Culture As CultureInfo

    Public Sub New(ByRef mplot As PlotMan)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        mp = mplot

        ' Rows follow the order of mp.documents, and an empty collection leaves the grid empty.
        For Each mpDoc As PlotManDocument In mp.documents
            addRowFromPlotManDocument(mpDoc)
        Next

    End Sub

    Private Sub addRowFromPlotManDocument(mpDoc As PlotManDocument)
        Dim row As DataGridViewRow
        row = addRow()
        row.Cells("Filename").Value = mpDoc.GetFileName
        row.Cells("Path").Value = mpDoc.GetDirectoryName
        row.Cells("State").Value = mpDoc.status
    End Sub

    Private Function addRow() As DataGridViewRow
        DataGridView1.Rows.Add()
        ' Rows.Add appends at the end, so the last index is the row just added.
        Return DataGridView1.Rows(DataGridView1.Rows.Count - 1)
    End Function

    Private Sub addRowFromFilename(f As String)
        Dim row As DataGridViewRow
        row = addRow()
        row.Cells("Filename").Value = IO.Path.GetFileName(f)
        row.Cells("Path").Value = IO.Path.GetDirectoryName(f)
        ' Only a path is known here, so State is left blank.
        row.Cells("State").Value = ""
    End Sub


    Private Sub PlotManResultsGUI_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub PlotManResultsGUI_Load(sender As Object, e As EventArgs) Handles Me.Load
        LocalizeInterface(Culture)
        ' The form's icon is set to the application's icon.
        Me.Icon = My.Resources.icon
    End Sub

    Public Sub Form_Shown() Handles Me.Shown
    End Sub

    Private Sub LocalizeInterface(ByVal Culture As CultureInfo)
        'set the resource manager
        Dim rm As System.Resources.ResourceManager
        rm = Messages.ResourceManager
        State.HeaderText = rm.GetString("PlotStatus", Culture)
        Filename.HeaderText = rm.GetString("FileName", Culture)
        Path.HeaderText = rm.GetString("FilePath", Culture)
    End Sub
End Class
