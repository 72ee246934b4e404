Imports System.Globalization
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Brimeto.AuthAPI.View
Imports Brimeto.PlotMan
Imports Brimeto.Utils

''' <summary>
''' The setup dialog's choices, worked the way a user works them, and what reaches the plot
''' settings through feedPlotMan.
''' </summary>
Public Class SetupDialogTests
    ''' <summary>
    ''' Closes through SystemClose rather than Close, so the closing question is not asked; the last
    ''' test depends on this, because no Answering runs here to answer a question. Dispose then
    ''' frees the form and its controls so that nothing carries into the next test.
    ''' </summary>
    Private Shared Sub Done(dlg As PlotManConfigGUI)
        dlg.SystemClose()
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Turns each grid row into "Filename|Path" so that a whole grid can be compared with one
    ''' string array. For example, the active drawing reads "current.dwg|*Current drawing*".
    ''' </summary>
    Private Shared Function Rows(dlg As PlotManConfigGUI) As String()
        Return dlg.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) $"{r.Cells("Filename").Value}|{r.Cells("Path").Value}").ToArray()
    End Function

    ''' <summary>
    ''' Raises the grid's DragDrop event directly by calling the protected Control.OnDragDrop
    ''' through reflection, so no real drag loop is needed. The event carries key state 0, the point
    ''' in screen coordinates, All as allowed effects and Move as the effect. File drops pass no
    ''' point, so they arrive at (0,0).
    ''' </summary>
    Private Shared Sub DragDrop(dlg As PlotManConfigGUI, data As DataObject, Optional at As Point = Nothing)
        Dim e As New DragEventArgs(data, 0, at.X, at.Y, DragDropEffects.All, DragDropEffects.Move)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg.DataGridView1, {e})
    End Sub

    ''' <summary>
    ''' Walks the drawing list: it adds files by dropping and by the Add button, moves a row by
    ''' drag, removes a row, and checks that the count label follows each step.
    ''' </summary>
    <Fact>
    Public Sub DrawingsAreDroppedReorderedRemovedAndCounted()
        TestEnv.Reset(TwoLayouts)
        Dim dlg = OpenSetup(New PlotMan)
        ' The drawing opened by Reset is listed first, with the current-drawing marker in place of
        ' a folder.
        Assert.Equal({"current.dwg|*Current drawing*"}, Rows(dlg))
        Assert.Equal("1 file to plot", dlg.LabelDocuments.Text)
        ' These are one valid drawing with a block PLANO and stb plot styles, one drawing with
        ' broken content, and a text file. The asserts below show that only the valid drawing is
        ' listed.
        Dim files = {Dwg("a.dwg", "<block name='PLANO'/>", "stb"), Dwg("bad.dwg", "<unclosed"), Dwg("note.txt", "")}
        DragDrop(dlg, New DataObject(DataFormats.FileDrop, files))
        ' The added row shows the folder that holds the file, here the test root.
        Assert.Equal({"current.dwg|*Current drawing*", "a.dwg|" & Root}, Rows(dlg))
        Assert.Equal("2 files to plot", dlg.LabelDocuments.Text)
        ' Dropping a drawing also brings its block names and its plot-style names into the two
        ' combos.
        Assert.Contains("PLANO", dlg.BlocksCheckCombo.Items.Cast(Of String))
        Assert.Contains("acad.stb", dlg.PlotStylesCombo.Items.Cast(Of String))
        ' Add: the file dialog, where the user types the name and opens it.
        Dim added = Dwg("c.dwg", TwoLayouts)
        ' The file dialog that Add opens is handed to the answer as the top window. The answer
        ' types the full path into its name box and clicks Open.
        Answering(Sub(f)
                      ' Lists only the direct children of a control, not the controls nested
                      ' inside them.
                      Dim all = Function(c As Control) c.Controls.Cast(Of Control)
                      ' Single requires exactly one empty combo among those children; it throws if
                      ' there are none or several.
                      all(f).OfType(Of ComboBox).Single(Function(c) c.Text = "").Text = added
                      all(f).OfType(Of Button).Single(Function(b) b.Text = "Open").PerformClick()
                  End Sub, Sub() dlg.AddButton.PerformClick())
        Assert.Equal("c.dwg|" & Root, Rows(dlg).Last())
        ' Removes the added c.dwg directly in the grid, so the drag below works on exactly two
        ' rows.
        dlg.DataGridView1.Rows.RemoveAt(2)

        ' Drag the second row onto the first.
        dlg.DataGridView1.ClearSelection()
        dlg.DataGridView1.Rows(1).Selected = True
        ' Fills the private draggedRows field with the selection through reflection, so the drop
        ' below has rows to move without a mouse drag.
        GetType(PlotManConfigGUI).GetField("draggedRows", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dlg, dlg.DataGridView1.SelectedRows)
        ' Passing False returns the whole row rectangle in grid client coordinates, even when part
        ' of the row is hidden.
        Dim first = dlg.DataGridView1.GetRowDisplayRectangle(0, False)
        ' Drops 5 pixels in from the left edge, halfway down row 0, converted to screen
        ' coordinates. For a row at Y 24 with height 22, the client point has Y 35.
        DragDrop(dlg, New DataObject(dlg.DataGridView1.Rows(1)), dlg.DataGridView1.PointToScreen(New Point(first.X + 5, first.Y + first.Height \ 2)))
        Assert.Equal({"a.dwg|" & Root, "current.dwg|*Current drawing*"}, Rows(dlg))
        Assert.Equal("2 files to plot", dlg.LabelDocuments.Text)

        dlg.DataGridView1.ClearSelection()
        dlg.DataGridView1.Rows(1).Selected = True
        ' Removing the selected current-drawing row leaves one file, and the label switches to its
        ' singular text.
        dlg.RemoveButton.PerformClick()
        Assert.Equal({"a.dwg|" & Root}, Rows(dlg))
        Assert.Equal("1 file to plot", dlg.LabelDocuments.Text)
        Done(dlg)
    End Sub

    ''' <summary>
    ''' Covers the frame choice: zoom extents and named blocks cannot be checked together, at least
    ''' one choice always stays checked, and the block that was used is preselected on the next
    ''' start.
    ''' </summary>
    <Fact>
    Public Sub ZoomExtentsAndFrameBlocksExcludeEachOtherAndUsedBlocksComeBack()
        TestEnv.Reset(TwoLayouts)
        Dim dlg = OpenSetup(New PlotMan)
        Dim items = dlg.BlocksCheckCombo.CheckBoxItems
        Dim ze = items("*Zoom Extents*")
        Dim marco = items("MARCO")
        ' With no saved choice, zoom extents starts checked.
        Assert.True(ze.Checked)
        marco.Checked = True
        Assert.False(ze.Checked)
        ze.Checked = True
        Assert.False(marco.Checked)
        ze.Checked = False
        ' Unchecking the only checked item is undone at once.
        Assert.True(ze.Checked)
        marco.Checked = True
        marco.Checked = False
        ' Unchecking the last checked block brings zoom extents back.
        Assert.True(ze.Checked)
        marco.Checked = True
        ' A drawing with over a thousand block names adds none, and the list stays as it was.
        DragDrop(dlg, New DataObject(DataFormats.FileDrop, {Dwg("many.dwg", String.Concat(Enumerable.Range(0, 1001).Select(Function(i) $"<block name='B{i}'/>")))}))
        ' The names B0 to B1000 make 1001 in all. The combo keeps exactly its two entries, and
        ' MARCO stays the selected text.
        Assert.Equal({"*Zoom Extents*", "MARCO"}, dlg.BlocksCheckCombo.Items.Cast(Of String))
        Assert.Equal("MARCO", dlg.BlocksCheckCombo.Text)
        ' feedPlotMan only accepts a folder that exists, as the refusal test shows, so every test
        ' that feeds sets the root first.
        dlg.TargetLocationBox.Text = Root
        Assert.True(dlg.feedPlotMan())
        Done(dlg)

        ' A new plot object and dialog start with the block fed above.
        dlg = OpenSetup(New PlotMan)
        Assert.Equal("MARCO", dlg.BlocksCheckCombo.Text)
        Done(dlg)
    End Sub

    <Fact>
    Public Sub PaperAndPlotStyleChoicesReachThePlotSettingsAndTheNextStart()
        TestEnv.Reset(TwoLayouts)
        Dim pm As New PlotMan
        Dim dlg = OpenSetup(pm)
        ' The current drawing was written with ctb styles, so only the two ctb names are offered.
        ' The items are sorted because the combo's order is not what this test checks.
        Assert.Equal({"acad.ctb", "monochrome.ctb"}, dlg.PlotStylesCombo.Items.Cast(Of String).OrderBy(Function(s) s))
        dlg.PaperCombo.SelectedItem = "A4"
        dlg.PlotStylesCombo.SelectedItem = "acad.ctb"
        dlg.TargetLocationBox.Text = Root
        Assert.True(dlg.feedPlotMan())
        ' PaperData maps each chosen paper to its plot style.
        Assert.Equal(New Dictionary(Of String, String) From {{"A4", "acad.ctb"}}, pm.mPlotConfig.PlotSettings.PaperData)
        Dim restored As New PlotManConfig
        ' Reading the saved settings back gives the same pair, but the key carries a prefix before
        ' the paper name. The target folder is kept as well.
        Assert.Equal(New Dictionary(Of String, String) From {{"PlotMan_A4", "acad.ctb"}}, restored.PlotSettings.PaperData)
        Assert.Equal(Root, restored.targetPath)

        ' Answers only the papers window. It ticks Plot on the A1 rows and confirms with Button1.
        Answering(Sub(f)
                      Dim papers = TryCast(f, CTBPapers)
                      If papers Is Nothing Then Return
                      For Each r In papers.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(x) CStr(x.Cells("Paper").Value) = "A1")
                          r.Cells("Plot").Value = True
                      Next
                      papers.Button1.PerformClick()
                  End Sub, Sub() dlg.VariousPapersButton.PerformClick())
        Assert.True(dlg.PlotConfig.Visible)
        Assert.True(dlg.feedPlotMan())
        ' The papers ticked in the window are added next to the combo's A4, each with the selected
        ' style.
        Assert.Equal(New Dictionary(Of String, String) From {{"A1", "acad.ctb"}, {"A4", "acad.ctb"}}, pm.mPlotConfig.PlotSettings.PaperData)
        Done(dlg)
    End Sub

    <Fact>
    Public Sub CustomPapersAreSavedEditedDeletedAndListed()
        TestEnv.Reset(TwoLayouts)
        ' The paper editor is built with English culture and shown modeless so the test can type
        ' into it.
        Dim info As New PlotManPaperInfo With {.Culture = CultureInfo.GetCultureInfo("en")}
        info.Show()
        ' A size that is not a whole number is not saved.
        info.WidthTxtBox.Text = "50x"
        info.HeightTxtBox.Text = "700"
        info.SaveButton.PerformClick()
        ' Nothing is saved, so the list of saved papers stays empty.
        Assert.Empty(PlotManPaperInfo.ReadSavedPapers())
        info.WidthTxtBox.Text = "500"
        info.NameTxtBox.Text = "Big"
        info.SaveButton.PerformClick()
        Dim saved = Assert.Single(PlotManPaperInfo.ReadSavedPapers())
        ' The text form is "Name (System_Wmm x Hmm)".
        Assert.Equal("Big (Metric_500mm x 700mm)", saved.ToString())
        Assert.True(info.DeleteButton.Enabled)
        Dim dlg = OpenSetup(New PlotMan)
        ' The setup dialog offers the saved paper under its name.
        Assert.Contains("Big", dlg.PaperCombo.Items.Cast(Of String))
        Done(dlg)

        ' Selecting the saved entry and saving again replaces it rather than adding a second one.
        ' Inches are written with two apostrophes.
        info.CustomPaperList.SelectedIndex = 0
        info.ImperialUnits.Checked = True
        info.WidthTxtBox.Text = "11"
        info.HeightTxtBox.Text = "17"
        info.SaveButton.PerformClick()
        Assert.Equal("Big (Imperial_11'' x 17'')", Assert.Single(PlotManPaperInfo.ReadSavedPapers()).ToString())
        info.DeleteButton.PerformClick()
        Assert.Empty(PlotManPaperInfo.ReadSavedPapers())
        ' WasChanged records that a save or delete happened during this editing session.
        Assert.True(info.WasChanged)
        info.Close()
    End Sub

    <Fact>
    Public Sub TypedQualityAndLayersAreWrittenForTheNextStart()
        TestEnv.Reset(TwoLayouts)
        Dim settings As New RegistryHelper("PlotMan")
        ' The saved PDF folder points to a folder that does not exist under the root.
        settings.SetProductSetting("PDFPath", Path.Combine(Root, "gone"))
        Dim pm As New PlotMan
        ' With that folder missing, the new plot object falls back to the user's Documents folder.
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), pm.mPlotConfig.targetPath)
        Dim dlg = OpenSetup(pm)
        Assert.Equal("300 dpi", dlg.QualityCombo.Text)
        Assert.False(dlg.WithLayersCheck.Checked)
        ' A bare number typed without the dpi suffix is accepted as a custom quality.
        dlg.QualityCombo.Text = "450"
        dlg.WithLayersCheck.Checked = True
        dlg.TargetLocationBox.Text = Root
        Assert.True(dlg.feedPlotMan())
        Done(dlg)
        ' The settings are read back only after a plot run, through a new config object.
        PlotRunTests.Plot(pm)
        Dim restored As New PlotManConfig
        Assert.Equal(450, restored.PlotSettings.Quality)
        Assert.True(restored.WriteLayers)
    End Sub

    <Fact>
    Public Sub OutputFolderTypeAndOrderReachTheConfig()
        TestEnv.Reset(TwoLayouts)
        Dim pm As New PlotMan
        Dim dlg = OpenSetup(pm)
        ' The third output type writes one file for everything, and it turns off the layers
        ' option.
        dlg.PlotType3.Checked = True
        Assert.False(dlg.WithLayersCheck.Enabled)
        dlg.LayoutOrderAlph.Checked = True
        dlg.LayoutReverse.Checked = True
        ' In this mode, the target box holds a file path that is split into a folder and a name
        ' without extension.
        dlg.TargetLocationBox.Text = Path.Combine(Root, "set.pdf")
        Assert.True(dlg.feedPlotMan())
        Dim cfg = pm.mPlotConfig
        ' Alphabetical order is stored as order mode 0; reverse order is stored as invertOrder.
        Assert.Equal({"SingleFile", Root, "set", "0", "True"}, {cfg.configType.ToString(), cfg.targetPath, cfg.targetFileName, cfg.orderMode.ToString(), cfg.invertOrder.ToString()})
        ' The first element of the result is the output path. In single-file mode it is set.pdf
        ' for any layout.
        Assert.Equal(Path.Combine(Root, "set.pdf"), pm.getPlotFileInfo("current", "A1", 0, 2)(0))

        dlg.PlotType2.Checked = True
        dlg.LayoutOrderLeftRight.Checked = True
        dlg.TargetLocationBox.Text = Path.Combine(Root, "new")
        ' The folder "new" is missing but its parent exists, and feeding creates it. The two-level
        ' missing path in the refusal test is refused instead.
        Assert.True(dlg.feedPlotMan())
        Assert.True(Directory.Exists(Path.Combine(Root, "new")))
        ' One file per document uses order mode 1 for left-to-right, and each file is named after
        ' its drawing.
        Assert.Equal({"FilePerDocument", "1"}, {cfg.configType.ToString(), cfg.orderMode.ToString()})
        Assert.Equal(Path.Combine(Root, "new", "current.pdf"), pm.getPlotFileInfo("current", "A1", 0, 2)(0))
        ' Browse opens the folder window on the typed folder, and OK leaves the chosen folder in the box.
        Dim asked As String = Nothing
        ' The folder window is answered by reading its only label and clicking OK.
        Answering(Sub(f)
                      asked = f.Controls.OfType(Of Label).Single().Text
                      f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                  End Sub, Sub() dlg.SelectButton.PerformClick())
        Assert.Equal("Select the target folder for the PDFs", asked)
        Assert.Equal(Path.Combine(Root, "new"), dlg.TargetLocationBox.Text)
        dlg.PlotType1.Checked = True
        Assert.True(dlg.feedPlotMan())
        ' With one file per layout, the zero-based index 1 of 3 shows as 2, giving the file
        ' current_A1_2.pdf and the title "current (2/3 -A1)".
        Assert.Equal({Path.Combine(Root, "new", "current_A1_2.pdf"), "current (2/3 -A1)"}, pm.getPlotFileInfo("current", "A1", 1, 3))
        Done(dlg)
    End Sub

    ''' <summary>
    ''' Each refusal of feedPlotMan, with the message box the user sees, if any.
    ''' </summary>
    <Fact>
    Public Sub WrongChoicesStopWithTheCodesAnswer()
        TestEnv.Reset(TwoLayouts)
        Dim dlg = OpenSetup(New PlotMan)
        Dim boxes As New List(Of String)
        ' Runs feedPlotMan while every window other than the dialog has its title recorded and is
        ' then closed. Closing a message box lets the modal call return.
        Dim feed = Function() As Boolean
                       Dim ok As Boolean
                       Answering(Sub(f)
                                     If f IsNot dlg Then boxes.Add(f.Text) : f.Close()
                                 End Sub, Sub() ok = dlg.feedPlotMan())
                       Return ok
                   End Function
        dlg.TargetLocationBox.Text = Path.Combine(Root, "no", "such")
        Assert.False(feed())
        ' A missing target folder gives exactly one box, with the error title.
        Assert.Equal("PlotMan Error", Assert.Single(boxes))
        dlg.TargetLocationBox.Text = Root
        dlg.QualityCombo.Text = "abc"
        Assert.False(feed())
        dlg.QualityCombo.Text = "300 dpi"
        dlg.BlocksCheckCombo.Text = ""
        Assert.False(feed())
        ' The two later refusals added only one box between them, so one of them refuses without a
        ' message.
        Assert.Equal(2, boxes.Count)
        Done(dlg)
    End Sub

    ''' <summary>
    ''' Covers advanced view: each row can hold its own settings, they load back into the controls,
    ''' they win over the dialog's settings for that document, and the view choice is saved.
    ''' </summary>
    <Fact>
    Public Sub AdvancedViewKeepsAConfigurationPerRowAndIsRemembered()
        TestEnv.Reset(TwoLayouts)
        Dim pm As New PlotMan
        Dim dlg = OpenSetup(pm)
        dlg.AdvancedViewToolStripMenuItem.PerformClick()
        Assert.True(dlg.ApplyPlotCfg.Visible)
        dlg.DataGridView1.Rows(0).Selected = True
        dlg.PaperCombo.SelectedItem = "A4"
        dlg.QualityCombo.Text = "600 dpi"
        dlg.ApplyPlotCfg.PerformClick()
        ' The row shows its settings as "paper (style)"; monochrome.ctb is the style selected at
        ' that moment.
        Assert.Equal("A4 (monochrome.ctb)", dlg.DataGridView1.Rows(0).Cells("FilePlotCfgTxt").Value)
        dlg.PaperCombo.SelectedItem = "A3"
        dlg.QualityCombo.Text = "300 dpi"
        dlg.LoadPlotCfg.PerformClick()
        ' Loading puts the row's paper and quality back into the controls.
        Assert.Equal({"A4", "600 dpi"}, {CStr(dlg.PaperCombo.SelectedItem), dlg.QualityCombo.Text})
        dlg.PaperCombo.SelectedItem = "A3"
        dlg.TargetLocationBox.Text = Root
        Assert.True(dlg.feedPlotMan())
        ' The single document keeps A4 and 600 dpi even though the dialog shows A3 when fed.
        Dim own = pm.documents.Single().PlotSettings
        Assert.Equal(600, own.Quality)
        Assert.Equal({"A4"}, own.PaperData.Keys)
        Done(dlg)

        dlg = OpenSetup(New PlotMan)
        Assert.True(dlg.AdvancedViewToolStripMenuItem.Checked)
        dlg.AdvancedViewToolStripMenuItem.PerformClick()
        Done(dlg)
        ' Turning advanced view off and closing leaves no AdvancedView setting key behind.
        Assert.Null(New RegistryHelper("PlotMan").GetSettingKey("AdvancedView"))
    End Sub

    <Fact>
    Public Sub SettingsMenuReachesThePlotAndArabicTurnsPreprocessingOn()
        ' Adds a third layout with Arabic-script text to the two standard ones.
        Dim doc = TestEnv.Reset(TwoLayouts & "<layout name='C1' tab='3'><text at='0 0' height='5'>بب</text></layout>")
        Dim pm As New PlotMan
        Dim dlg = OpenSetup(pm)
        ' Lets pending window messages run before the Arabic checks.
        System.Windows.Forms.Application.DoEvents()
        Assert.True(dlg.PreprocessArabicMenuItem.Checked)
        Assert.Equal(1, Core.Application.GetSystemVariable("PDFSHX"))
        ' Clicks each settings item once, toggling every one from its starting state.
        For Each item In {dlg.UseTransparencyMenuItem, dlg.UseLineWeightMenuItem, dlg.UsePlotStylesMenuItem, dlg.DisableFramesMenuItem, dlg.SHXCommentsMenuItem, dlg.PreprocessArabicMenuItem}
            item.PerformClick()
        Next
        Assert.False(dlg.PlotStylesCombo.Enabled)
        Assert.Equal(0, Core.Application.GetSystemVariable("PDFSHX"))
        dlg.TargetLocationBox.Text = Root
        Assert.True(dlg.feedPlotMan())
        Dim s = pm.mPlotConfig.PlotSettings
        ' Transparency, line weights, plot styles, Arabic preprocessing and frames all arrive off.
        Assert.Equal({False, False, False, False, False}, {s.UseTransparency, s.UseLineWeights, s.UsePlotStyles, s.PreprocessArabic, pm.mPlotConfig.DisableFrames})
        dlg.UseTransparencyMenuItem.PerformClick()
        ' After transparency is turned back on, the Arabic preprocessing item shows checked again.
        Assert.True(dlg.PreprocessArabicMenuItem.Checked)
        Done(dlg)
    End Sub

    <Fact>
    Public Sub TheLanguageItemsTranslateTheDialogAndEveryNameIsInEachLanguage()
        TestEnv.Reset(TwoLayouts)
        Dim rm = res.Messages.ResourceManager
        Dim pm As New PlotMan
        ' Opening in Spanish shows the invariant resource text, as the assert records.
        Dim dlg = OpenSetup(pm, "es")
        Assert.Equal(rm.GetString("ProcessPlot", CultureInfo.InvariantCulture), dlg.PlotButton.Text)
        ' Switching to German sets the plot object's culture and translates labels, headers and
        ' the current-drawing marker.
        dlg.GermanLang.PerformClick()
        Dim de = CultureInfo.GetCultureInfo("de")
        Assert.Equal("de", pm.Culture.Name)
        Assert.True(dlg.GermanLang.Checked)
        Assert.Equal(rm.GetString("ProcessPlot", de), dlg.PlotButton.Text)
        Assert.Equal(rm.GetString("FileName", de), dlg.Filename.HeaderText)
        Assert.Equal($"*{rm.GetString("CurrentDrawing", de)}*", dlg.DataGridView1.Rows(0).Cells("Path").Value)
        Assert.NotEqual(dlg.PlotButton.Text, rm.GetString("ProcessPlot", CultureInfo.GetCultureInfo("en")))
        Done(dlg)

        Dim names = "AboutBrimeto AddDrawing AddPlotFilesDialog AdvancedView Alphabetical ApplyPlotCfg ArabicBalloonText ArabicBalloonTitle CTB Cancel Cancelled CantPlotMaybeBackground Clear ClosingQuestion ClosingQuestionTitle Configuration CouldnotOpenDrawing CurrentDrawing CustomQuality CustomQualityMsg CustomQualityTitle Delete DisableFrames EditPapers Feedback FileForEverything FileName FilePath FilePerDWG FilePerDrawing FilePlotCfgTxt FrameBlock FrameNotFound GenerationType Height Help ImperialUnits LayoutOrder LeftToRight LineWeights LoadPlotCfg MetricUnits MultiplePlotConfig MustEnterInteger Name NewPaperSize NoBlockSelected Opened Opening PDFPaper PDFQuality PDFTargetPath PlotStatus PlotStyles PreprocessArabic ProcessPlot RemoveDocument ReverseOrder SHXInComments Save SelectFolder SelectTargetDestinationTitle TargetPathdoesnotExist Transparencies UnitSystem UpdateFound UserHandbook VariousPaperSizes WaitAddingFile WaitAddingFileSubtitle WaitAddingFileTaskWillStart Width WithLayerInfo XFilesToPlot XOneFileToPlot YouMustUpdate ZoomExtentsAndBlockNotSupported".Split(" "c)
        For Each culture In {CultureInfo.InvariantCulture, CultureInfo.GetCultureInfo("en"), CultureInfo.GetCultureInfo("ca"), de}
            ' Passing False for tryParents returns each culture's own set without parent fallback,
            ' so a name missing from a translation fails the check.
            Dim texts = rm.GetResourceSet(culture, True, False)
            Assert.All(names, Sub(n) Assert.False(String.IsNullOrWhiteSpace(texts.GetString(n)), $"{n} ({culture.Name})"))
        Next
    End Sub

    <Fact>
    Public Sub FeedbackOpensItsBoxAndOnlyTheUserIsAskedBeforeClosing()
        TestEnv.Reset(TwoLayouts)
        Dim dlg = OpenSetup(New PlotMan)
        Dim shown As New List(Of String)
        ' The feedback window is handed to the answer, and only its title is recorded.
        Answering(Sub(f)
                      shown.Add(f.Text)
                      f.Close()
                  End Sub, Sub() dlg.FeedbackToolStripMenuItem.PerformClick())
        Assert.Equal({"Feedback"}, shown)

        ' The user closes the window and answers the question.
        Dim closeAnswering = Sub(answer As String)
                                 Answering(Sub(f)
                                               shown.Add(f.Text)
                                               f.Controls.OfType(Of Button).Single(Function(b) b.Text = answer).PerformClick()
                                           End Sub, Sub() dlg.Close())
                             End Sub
        closeAnswering("No")
        Assert.Equal("Close PlotMan", shown.Last())
        ' Answering No cancels the close, and the dialog stays visible.
        Assert.True(dlg.Visible)
        closeAnswering("Yes")
        Assert.False(dlg.Visible)
        Assert.Equal(3, shown.Count)
        dlg = OpenSetup(New PlotMan)
        Done(dlg)
        ' Done opens no window, so no title is added.
        Assert.Equal(3, shown.Count)
    End Sub
End Class
