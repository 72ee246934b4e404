Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Brimeto.PlotMan
Imports PdfSharp.Pdf.IO

''' <summary>
''' The plot run behind the licence check: PlotMan set up as feedPlotMan does, then process().
''' </summary>
Public Class PlotRunTests
    ''' <summary>
    ''' A fixed English culture keeps the status texts and headers compared below independent of the
    ''' machine's language.
    ''' </summary>
    Private Shared ReadOnly En As CultureInfo = CultureInfo.GetCultureInfo("en")

    Private Shared Function Out() As String
        Return Path.Combine(Root, "out")
    End Function

    ''' <summary>
    ''' The plot configuration is filled in the way the setup dialog would fill it, then each file
    ''' is wrapped in a PlotManDocument. A path that does not exist is added too, and fails only
    ''' when plotted.
    ''' </summary>
    Friend Shared Function Setup(type As PlotManConfigType, order As Integer, invert As Boolean, papers As String(), files As String()) As PlotMan
        Directory.CreateDirectory(Out())
        Dim pm As New PlotMan With {.Culture = En}
        With pm.mPlotConfig
            .targetPath = Out()
            .configType = type
            .orderMode = order
            .invertOrder = invert
            ' "*Zoom Extents*" plots whole layouts rather than frames. Every requested paper gets
            ' monochrome.ctb, at 300 dpi.
            .PlotSettingsGeneral = PlotManSettings.CheckCreate("*Zoom Extents*", papers.ToDictionary(Function(p) p, Function(p) "monochrome.ctb"), "300 dpi", True, True, True, False)
        End With
        ' The setup dialog makes sure of the PC3 and PMP when it opens.
        pm.mPlotConfig.ensureSupportFiles()
        For Each f In files
            pm.addDocument(New PlotManDocument(f))
        Next
        Return pm
    End Function

    Friend Shared Sub Plot(pm As PlotMan)
        ' The progress window must be shown and attached to pm before process runs. MayClose is
        ' set only after the run returns.
        Using gui As New PlotManGUI With {.Culture = pm.Culture}
            gui.Show()
            pm.gui = gui
            pm.process()
            gui.MayClose = True
        End Using
    End Sub

    ''' <summary>
    ''' The first line of each page, as pdftotext reads it: the plotted layout's name.
    ''' </summary>
    Friend Shared Function Pages(pdf As String) As String
        ' Runs pdftotext with "-" as its output, so the text arrives on standard output.
        ' Redirecting that output requires UseShellExecute to be False.
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", $"""{pdf}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        ' pdftotext separates pages with form feeds (char 12). Blank pieces are dropped, and each
        ' page is reduced to its first line. For example, "A1\nx\fB1\n\f" gives "A1,B1".
        Return String.Join(",", text.Split(ChrW(12)).Where(Function(t) t.Trim().Length > 0).Select(Function(t) t.Trim().Split(ChrW(10))(0).Trim()))
    End Function

    ''' <summary>
    ''' Every PDF under the target folder with its pages, e.g. "a.pdf=A1,B1".
    ''' </summary>
    Private Shared Function Made() As String
        ' Ordinal ordering and forward slashes make the result the same on every machine. Paths
        ' are relative to the target folder, so a file in a paper folder reads "A3/a.pdf".
        Return String.Join(" ", Directory.GetFiles(Out(), "*.pdf", SearchOption.AllDirectories).OrderBy(Function(f) f, StringComparer.Ordinal).
            Select(Function(f) f.Substring(Out().Length + 1).Replace("\", "/") & "=" & Pages(f)))
    End Function

    ''' <summary>
    ''' Per sheet, files are named drawing_layout_index. Order 0 gives A1, B1, Model. Order 1 gives
    ''' Model, B1, A1, and the same sequence comes from order 0 inverted in the single-file case.
    ''' </summary>
    <Theory>
    <InlineData(PlotManConfigType.FilePerSheet, 0, False, "a_A1_1.pdf=A1 a_B1_2.pdf=B1 a_Model_3.pdf=Model b_A1_1.pdf=A1 b_B1_2.pdf=B1 b_Model_3.pdf=Model")>
    <InlineData(PlotManConfigType.FilePerDocument, 1, False, "a.pdf=Model,B1,A1 b.pdf=Model,B1,A1")>
    <InlineData(PlotManConfigType.SingleFile, 0, True, "PlotMan_Project.pdf=Model,B1,A1,Model,B1,A1")>
    Public Sub EachGenerationTypeMakesItsFilesInLayoutOrder(type As PlotManConfigType, order As Integer, invert As Boolean, expected As String)
        TestEnv.Reset()
        Dim pm = Setup(type, order, invert, {"A3"}, {Dwg("a.dwg", TwoLayouts), Dwg("b.dwg", TwoLayouts)})
        Plot(pm)
        Assert.Equal(expected, Made())
        ' With a single paper, no per-paper subfolders are made.
        Assert.Empty(Directory.GetDirectories(Out()))
        ' An empty status marks a drawing that plotted without problems.
        Assert.All(pm.documents, Sub(d) Assert.Equal("", d.status))
    End Sub

    <Fact>
    Public Sub SeveralPapersGetAFolderEach()
        TestEnv.Reset()
        Dim pm = Setup(PlotManConfigType.FilePerDocument, 0, False, {"A3", "A4"}, {Dwg("a.dwg", TwoLayouts)})
        Plot(pm)
        Assert.Equal("A3/a.pdf=A1,B1,Model A4/a.pdf=A1,B1,Model", Made())
        For Each paper In {"A3", "A4"}
            Using pdf = PdfReader.Open(Path.Combine(Out(), paper, "a.pdf"), PdfDocumentOpenMode.Import)
                Dim page = pdf.Pages(0)
                ' Page orientation may vary, so the longer side is compared: 420 mm for A3 and 297
                ' mm for A4.
                Assert.Equal(If(paper = "A3", 420, 297), Math.Round(Math.Max(page.Width.Millimeter, page.Height.Millimeter)))
            End Using
        Next
        Assert.Equal({"A3", "A4"}, Directory.GetDirectories(Out()).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d))
    End Sub

    <Fact>
    Public Sub ADrawingThatCannotBeOpenedGetsItsStatusAndTheOthersPlot()
        TestEnv.Reset()
        Dim pm = Setup(PlotManConfigType.FilePerDocument, 0, False, {"A3"}, {Path.Combine(Root, "missing.dwg"), Dwg("a.dwg", TwoLayouts)})
        Plot(pm)
        ' The status text is expected to be wrapped in asterisks, as "*Cancelled*" is below.
        Assert.Contains("*Could not open the drawing*", pm.documents(0).status)
        Assert.Equal("", pm.documents(1).status)
        Assert.Equal("a.pdf=A1,B1,Model", Made())
        ' The results window lists every drawing with its status.
        Using results As New PlotManResultsGUI(pm) With {.Culture = En}
            results.Show()
            ' The results window keeps the run's order, so the missing drawing comes first.
            Assert.Equal({"missing.dwg", "a.dwg"}, results.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Filename").Value)))
            Assert.Equal(pm.documents(0).status, results.DataGridView1.Rows(0).Cells("State").Value)
            Assert.Equal("Status", results.State.HeaderText)
        End Using
        ' A PDF that cannot be placed ends the run, and the main window and the user's background plot come back.
        File.Delete(Path.Combine(Out(), "a.pdf"))
        ' A folder with the PDF's name makes writing that file fail. The run must throw, and the
        ' host's main window and BACKGROUNDPLOT=2 must be back afterwards.
        Directory.CreateDirectory(Path.Combine(Out(), "a.pdf"))
        Assert.ThrowsAny(Of Exception)(Sub() Plot(pm))
        Assert.True(Core.Application.MainWindow.Visible)
        Assert.Equal(2, CInt(Core.Application.GetSystemVariable("BACKGROUNDPLOT")))
    End Sub

    <Fact>
    Public Sub CancelStopsTheRunAfterTheCurrentSheet()
        TestEnv.Reset()
        Dim pm = Setup(PlotManConfigType.FilePerSheet, 0, False, {"A3"}, {Dwg("a.dwg", TwoLayouts), Dwg("b.dwg", TwoLayouts)})
        Dim cancelling = True
        Using gui As New PlotManGUI With {.Culture = En}
            gui.Show()
            pm.gui = gui
            ' Cancel is clicked at every progress step while cancelling is True. Only the first
            ' sheet of a.dwg is finished, and every drawing, including b.dwg which never started,
            ' gets "*Cancelled*".
            AddHandler pm.SubprocessProgress, Sub() If cancelling Then gui.CancelBtn.PerformClick()
            pm.process()
            gui.MayClose = True
        End Using
        Assert.True(pm.WasCancelled())
        Assert.Equal("a_A1_1.pdf=A1", Made())
        Assert.All(pm.documents, Sub(d) Assert.Equal("*Cancelled*", d.status))
        ' The next run of the same PlotMan plots everything again.
        cancelling = False
        ' The same PlotMan runs again without the cancel flag left over, and all six sheets are
        ' made.
        Plot(pm)
        Assert.False(pm.WasCancelled())
        Assert.Equal("a_A1_1.pdf=A1 a_B1_2.pdf=B1 a_Model_3.pdf=Model b_A1_1.pdf=A1 b_B1_2.pdf=B1 b_Model_3.pdf=Model", Made())
    End Sub

    Friend Shared Function LayoutOf(doc As Document, name As String) As Layout
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim dict = CType(tr.GetObject(doc.Database.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
            ' Single throws if no layout, or more than one, has the given name.
            Return dict.Cast(Of DictionaryEntry).Select(Function(e) CType(tr.GetObject(CType(e.Value, ObjectId), OpenMode.ForRead), Layout)).Single(Function(l) l.LayoutName = name)
        End Using
    End Function

    <Fact>
    Public Sub PlotInfoTakesThePmpPaperOrACustomOne()
        Dim doc = TestEnv.Reset(TwoLayouts)
        Dim pm As New PlotMan
        ' The six papers are expected to come from the PMP, each with the "PlotMan_" prefix.
        Assert.Equal({"PlotMan_A0", "PlotMan_A1", "PlotMan_A2", "PlotMan_A3", "PlotMan_A4", "PlotMan_UserDefined"}, pm.GetPapers().OrderBy(Function(p) p))
        ' Builds override settings for layout A1 with a 420×297 area at the origin, varying only
        ' the paper name.
        Dim info = Function(paper As String) pm.GeneratePlotInfo(LayoutOf(doc, "A1"), New Extents2d(0, 0, 420, 297), New Point2d(0, 0), paper, "acad.ctb", pm.mPlotConfig.PlotSettings).OverrideSettings
        Dim a4 = info("A4")
        Assert.Equal("PlotMan_A4", a4.CanonicalMediaName)
        Assert.Equal("acad.ctb", a4.CurrentStyleSheet)
        Assert.Equal(Autodesk.AutoCAD.DatabaseServices.PlotRotation.Degrees090, a4.PlotRotation)
        ' In the CustomPapers key, each value name is a paper name and its data is a canonical
        ' geometry name.
        Using key = New Brimeto.Utils.RegistryHelper("PlotMan").GetSettingKey("CustomPapers", True)
            key.SetValue("Tabloid", "Imperial_11'' x 17''")
            key.SetValue("Big", "Metric_500mm x 700mm")
        End Using
        Dim custom = info("Tabloid")
        Assert.Equal("PlotMan_UserDefined", custom.CanonicalMediaName)
        ' An imperial custom paper is converted to millimetres: 11×25.4=279.4 and 17×25.4=431.8,
        ' on the "PlotMan_UserDefined" medium.
        Assert.Equal({279.4, 431.8}, {custom.PlotPaperSize.X, custom.PlotPaperSize.Y}.Select(Function(v) Math.Round(v, 6)))
        Dim big = info("Big").PlotPaperSize
        Assert.Equal({500.0, 700.0}, {big.X, big.Y})
        ' B5 is neither a PMP paper nor a custom one, so building its plot info must throw.
        Assert.ThrowsAny(Of Exception)(Function() info("B5"))
    End Sub

    <Fact>
    Public Sub MissingOrBrokenSupportFilesAreWrittenAgain()
        TestEnv.Reset()
        Dim pm As New PlotMan
        Assert.False(File.Exists(pm.mPlotConfig.PlotManpc3()))
        ' Listing papers still gives six before the PC3 exists.
        Assert.Equal(6, pm.GetPapers().Count)
        IO.File.WriteAllText(pm.mPlotConfig.PlotManpmp(), "not a PMP")
        ' A PMP holding garbage is written again, so a fresh PlotMan still lists six papers.
        Assert.Equal(6, New PlotMan().GetPapers().Count)
        Assert.True(pm.mPlotConfig.ensureSupportFiles(False))
    End Sub

    <Fact>
    Public Sub ChangesToAnOpenDrawingAreRolledBackAfterTheRun()
        ' The open drawing gets a third layout with Arabic text, so the Arabic pre-processing has
        ' something to change.
        Dim doc = TestEnv.Reset(TwoLayouts & "<layout name='C1' tab='3'><text at='0 0' height='5'>بب</text></layout>")
        Dim before = DrawingTests.Texts(doc.Database)
        Dim pm = Setup(PlotManConfigType.FilePerDocument, 0, False, {"A3"}, {})
        pm.mPlotConfig.PlotSettingsGeneral.PreprocessArabic = True
        ' The already-open document is added directly, so its changes must be undone after the run
        ' rather than discarded with a closed file.
        pm.addDocument(New PlotManDocument(doc))
        Plot(pm)
        ' The open drawing's PDF is named "current.pdf".
        Assert.Equal("current.pdf=A1,B1,C1,Model", Made())
        ' The texts match their state before the run, so the Arabic conversion was rolled back.
        ' DgnFrame and the active document must also be as before.
        Assert.Equal(before, DrawingTests.Texts(doc.Database))
        Assert.Equal(2, doc.Database.DgnFrame)
        Assert.Same(doc, Core.Application.DocumentManager.MdiActiveDocument)
    End Sub
End Class
