Imports Brimeto.PlotMan
Imports Reason = Brimeto.PlotMan.PlotManSettings.FailReason

''' <summary>
''' The rules the setup dialog and the plot run rest on: settings checks, paper names, list order, plot styles.
''' </summary>
Public Class RulesTests
    Private Shared ReadOnly A3 As New Dictionary(Of String, String) From {{"A3", "monochrome.ctb"}}

    Private Shared Function Check(blocks As String, quality As String, Optional papers As Dictionary(Of String, String) = Nothing) As PlotManSettings
        ' Wraps CheckCreate with fixed flags, giving one A3 paper unless papers are passed.
        Return PlotManSettings.CheckCreate(blocks, If(papers, A3), quality, True, False, True, False)
    End Function

    <Fact>
    Public Sub CheckCreateReportsTheFirstProblem()
        ' A blank list, or one holding only separators, counts as no block selected.
        Assert.Equal(Reason.NoBlockSelected, Check(" ", "300 dpi").Failed)
        Assert.Equal(Reason.NoBlockSelected, Check(", ", "300 dpi").Failed)
        Assert.Equal(Reason.ZoomExtentsAndBlock, Check("*Zoom Extents*, MARCO", "300 dpi").Failed)
        ' A resolution of 99 dpi, text that is not a number, and Nothing are all rejected as
        ' invalid resolution.
        Assert.Equal(Reason.InvalidResolution, Check("MARCO", "99 dpi").Failed)
        Assert.Equal(Reason.InvalidResolution, Check("MARCO", "abc").Failed)
        Assert.Equal(Reason.InvalidResolution, Check("MARCO", Nothing).Failed)
        Assert.Equal(Reason.NoPaperSelected, Check("MARCO", "300 dpi", New Dictionary(Of String, String)).Failed)
        ' Both an empty paper dictionary and a Nothing one count as no paper selected.
        Assert.Equal(Reason.NoPaperSelected, PlotManSettings.CheckCreate("MARCO", Nothing, "300 dpi", True, False, True, False).Failed)
    End Sub

    <Fact>
    Public Sub CheckCreateKeepsWhatItAccepts()
        Dim s = Check("A,B, C", "450")
        Assert.Equal(Reason.None, s.Failed)
        ' "A,B, C" splits only at ", ", giving "A,B" and "C". A quality without " dpi", such as
        ' "450", is accepted as 450.
        Assert.Equal({"A,B", "C"}, s.BlockNames)
        Assert.Equal(450, s.Quality)
        Assert.False(s.ZoomExtents)
        Assert.True(s.UseTransparency)
        Assert.False(s.UseLineWeights)
        Dim z = Check("*Zoom Extents*", "300 dpi")
        Assert.Equal(Reason.None, z.Failed)
        Assert.True(z.ZoomExtents)
        Assert.Equal(300, z.Quality)
        Assert.Equal("monochrome.ctb", z.PaperData("A3"))
    End Sub

    <Fact>
    Public Sub PaperGeometryNamesGoBothWays()
        Dim metric As New PaperGeometry With {.Width = 420, .Height = 297}
        ' Width is 420 and Height is 297, yet the name lists 297 first. FromCanonicalName, by
        ' contrast, reads the first number as Width.
        Assert.Equal("Metric_297mm x 420mm", metric.CanonicalName())
        Assert.Equal(metric.CanonicalName(), metric.ToString())
        metric.Name = "Plano"
        ' Once a Name is set, ToString puts the canonical name in parentheses after it.
        Assert.Equal("Plano (Metric_297mm x 420mm)", metric.ToString())
        Dim imperial = PaperGeometry.FromCanonicalName("Imperial_11'' x 17''")
        Assert.False(imperial.Metric)
        Assert.Equal(11, imperial.Width)
        Assert.Equal(17, imperial.Height)
        ' Inches are converted at 25.4 mm each: 11×25.4=279.4.
        Assert.Equal(279.4, imperial.WidthMM(), 6)
        Assert.Equal("Imperial_11'' x 17''", imperial.Name)
        Dim back = PaperGeometry.FromCanonicalName("Metric_297mm x 420mm")
        Assert.True(back.Metric)
        Assert.Equal(420.0, back.HeightMM())
    End Sub

    <Theory>
    <InlineData("A4_297mm x 420mm")>
    <InlineData("Metric_297mm420mm")>
    <InlineData("Metric_abcmm x 420mm")>
    <InlineData("Metric_297mm")>
    Public Sub PaperGeometryRejectsMalformedNames(name As String)
        ' The rejected forms are a wrong prefix, a missing " x ", a dimension that is not a
        ' number, and a single dimension.
        Assert.ThrowsAny(Of Exception)(Function() PaperGeometry.FromCanonicalName(name))
    End Sub

    <Fact>
    Public Sub SorterPutsFirstThenUsedThenTheRest()
        Dim sorter As New ComboBoxItemSorter(New List(Of String) From {"C", "D"}) With {.FirstElement = "b"}
        Dim items As New List(Of String) From {"E", "D", "A", "B", "C"}
        items.Sort(sorter)
        ' "b" matches "B" regardless of case and comes first. The used papers C and D follow in
        ' their listed order, and the rest follow alphabetically: A, then E.
        Assert.Equal({"B", "C", "D", "A", "E"}, items)
    End Sub

    <Fact>
    Public Sub VariousPapersDefaultToTheMostUsedStyle()
        Dim data As New Dictionary(Of String, String) From {{"A3", "acad.ctb"}, {"A1", "monochrome.ctb"}, {"A4", "monochrome.ctb"}}
        Using dlg As New CTBPapers(data, New List(Of String) From {"A4", "A0", "A1", "A3"}, New List(Of String) From {"monochrome.ctb", "acad.ctb"})
            Dim a0 = dlg.DataGridView1.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("Paper").Value = "A0")
            ' A0 is not in the data, so it takes monochrome.ctb, the style used by two of the
            ' three papers against one for acad.ctb.
            Assert.Equal("monochrome.ctb", a0.Cells("Ctb").Value)
            ' getData returns only the papers marked for plotting, so at first it equals the data
            ' given.
            Assert.Equal(data, dlg.getData())
            a0.Cells("Plot").Value = True
            ' Ticking Plot for A0 adds it with its default style.
            Assert.Equal(4, dlg.getData().Count)
            Assert.Equal("monochrome.ctb", dlg.getData()("A0"))
        End Using
    End Sub
End Class
