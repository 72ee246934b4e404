' Collects the drawings to plot and the plot options, then hands them to mp when the Plot button
' is pressed. The constructor prepares settings, languages and the advanced view. Load fills the
' grid, either from documents already held by mp or from the active drawing, and then fills the
' paper, plot style and quality combos. Files are read on a background task behind a WaitingForm,
' and updateWith merges their block names, CTB/STB counts and Arabic flag into the form. paperData
' is shared by the combos, the CTBPapers dialog and the per-row settings, and amountOfDocuments
' tracks the grid rows.
Imports Autodesk.AutoCAD.Windows
Imports System.ComponentModel
Imports System.IO
Imports Brimeto.AuthAPI
Imports Brimeto.Utils
Imports Brimeto.PlotMan.res

Public Class PlotManConfigGUI
    Private mp As PlotMan

    ''' <summary>
    ''' Gives the window title, the lease state for the Plot button and the settings store; Load
    ''' subscribes to its PropertyChanged event.
    ''' </summary>
    Public appInfo As LeaseManager
    ''' <summary>
    ''' When False, only the Spanish item is registered in langButtons and every language menu item
    ''' is hidden.
    ''' </summary>
    Public localization As Boolean = True
    ''' <summary>
    ''' When True, CloseThreadSafe shows the must-update message before hiding and closing the form.
    ''' </summary>
    Private UpdateClosing As Boolean = False
    ''' <summary>
    ''' Set by SystemClose so that PlotManConfigGUI_FormClosing does not ask the user to confirm a
    ''' close started by code.
    ''' </summary>
    Private SystemClosing As Boolean = False
    ''' <summary>
    ''' Mirrors the number of grid rows: addRow adds one, DataGridView1_RowsRemoved subtracts, and a
    ''' row drag resets it to the row count. When it is 0, updateWith resets the CTB/STB counters.
    ''' </summary>
    Private amountOfDocuments As Integer = 0
    ''' <summary>
    ''' Sticky flag: updateArabicDetected only ORs new results into it, so it never goes back to
    ''' False while the form is open.
    ''' </summary>
    Private ArabicDetected As Boolean = False
    ''' <summary>
    ''' Together with UsingSTB this decides which plot style files UpdatePlotStyles lists: only the
    ''' kinds in use, or all of them when both counts are 0.
    ''' </summary>
    Private UsingCTB As Integer = 0 'Amount of drawings that have CTB
    Private UsingSTB As Integer = 0 'Amount of drawings that have STB
    ''' <summary>
    ''' Built from the block names saved in the registry. addBlockNames uses its PreviouslyUsed list
    ''' to auto-check new names and its FirstElement to sort the list.
    ''' </summary>
    Private ComboBoxItemSorter As ComboBoxItemSorter
    ''' <summary>
    ''' Localized marker set by LocalizeInterface. A row whose Path cell equals it stands for the
    ''' active AutoCAD document rather than a file on disk.
    ''' </summary>
    Private CurrentDrawingText As String = ""
    ''' <summary>
    ''' Paper names currently offered in PaperCombo, rebuilt by updatePaper and passed to the
    ''' CTBPapers dialog.
    ''' </summary>
    Private paperList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Plot styles after filtering by CTB/STB use, rebuilt on each UpdatePlotStyles call.
    ''' </summary>
    Private plotStyleList As List(Of String)
    ''' <summary>
    ''' Lazy caches, filled on first use and never cleared. Later calls to updatePaper and
    ''' UpdatePlotStyles reuse them, so only the saved custom papers are read again.
    ''' </summary>
    Private pmpPaperCache As List(Of String) = Nothing
    Private plotStylesCache As List(Of String) = Nothing
    ''' <summary>
    ''' Steps run in order: settings and support files first, then the SHX menu, languages, title,
    ''' Plot button, advanced view and block sorter.
    ''' </summary>
    Sub New(ByRef mplot As PlotMan, ByRef appInfo As LeaseManager)

        ' This call is required by the designer.
        InitializeComponent()

        Me.appInfo = appInfo
        mp = mplot

        Dim settings = appInfo.Settings
        ' Records the running version. Documentation is opened when no version was stored yet, or
        ' when a different version was stored, for example on the first run after an upgrade.
        settings.SetProductSetting("Version", appInfo.Version)
        Dim showed As String = settings.GetProductSetting("DocumentationShown")
        If String.IsNullOrWhiteSpace(showed) Or Not appInfo.Version = showed Then
            settings.SetProductSetting("DocumentationShown", appInfo.Version)
            getDocumentation()
            mp.mPlotConfig.ensureSupportFiles()
        End If
        ' A False result here is reported to the user but does not stop construction.
        If Not mp.mPlotConfig.ensureSupportFiles() Then MsgBox("No se han ubicado los ficheros de soporte (PC3/PMP). Intenta instalar de nuevo el PlotMan", MsgBoxStyle.Critical)
        ' The SHX menu item is disabled when the config reports NotAvailable, and checked only
        ' when it reports Active.
        SHXCommentsMenuItem.Enabled = Not mp.mPlotConfig.SHXComments = SHXAsComments.NotAvailable
        SHXCommentsMenuItem.Checked = mp.mPlotConfig.SHXComments = SHXAsComments.Active

        ' Spanish is always registered, so LangSwitch can always check its item even when
        ' localization is off.
        langButtons.Add("es", Me.SpanishLang)
        If localization Then
            langButtons.Add("en", Me.EnglishLang)
            langButtons.Add("ca", Me.CatalanLang)
            langButtons.Add("de", Me.GermanLang)
        Else
            Me.EnglishLang.Visible = False
            Me.SpanishLang.Visible = False
            Me.CatalanLang.Visible = False
            Me.GermanLang.Visible = False
            Me.LangSeparator.Visible = False
        End If
        ' This must run before Load adds any row, because addRowFromAcDoc writes
        ' CurrentDrawingText, which is set here. It also sets mp.Culture, which every later
        ' resource lookup uses.
        LocalizeInterface(mp.Culture)
        Me.Text = appInfo.Name & " v" & appInfo.Version

        ' Stays disabled until appInfoPropertyChanged, first called from Load, enables it
        ' according to the lease state.
        PlotButton.Enabled = False

        ' Advanced view is stored as the mere presence of a registry value; SetAdvancedView writes
        ' the value or deletes it.
        Dim key = New RegistryHelper("PlotMan").GetSettingKey("AdvancedView", False)
        Me.SetAdvancedView(Not IsNothing(key))


        ' The sorter is built after InitializeComponent but before Load, which calls addBlockNames
        ' and needs the sorter.
        Me.ComboBoxItemSorter = New ComboBoxItemSorter(GetPreviouslyUsedBlockNames())
    End Sub

    Public Delegate Sub SetTextDel(ByVal thing As Control, ByVal text As String)
    Public Delegate Sub SetEnabledDel(ByVal thing As Control, ByVal value As Boolean)

    Private Sub SetText(ByVal thing As Control, ByVal text As String)
        If thing.InvokeRequired Then
            Dim d As New SetTextDel(AddressOf SetText)
            d.Invoke(thing, text)
        Else
            thing.Text = text
        End If
    End Sub
    Private Sub SetEnabled(ByVal thing As Control, ByVal value As Boolean)
        If thing.InvokeRequired Then
            Dim d As New SetEnabledDel(AddressOf SetEnabled)
            d.Invoke(thing, value)
        Else
            thing.Enabled = value
        End If
    End Sub

    ''' <summary>
    ''' The parameters are optional so Load can call it directly to sync once. Both values are read
    ''' on the calling thread, and only the control updates are marshalled to the UI thread with
    ''' Invoke.
    ''' </summary>
    Private Sub appInfoPropertyChanged(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        Dim title = appInfo.WindowTitle

        If InvokeRequired Then
            Invoke(New MethodInvoker(Sub()
                                         Text = title
                                     End Sub))
        Else
            Text = title
        End If

        ' The Plot button follows the lease: it is enabled only while LeaseState.MayUse is True,
        ' and each PropertyChanged event re-evaluates it.
        Dim enabled = appInfo.LeaseState.MayUse
        If PlotButton.InvokeRequired Then
            PlotButton.Invoke(New MethodInvoker(Sub() PlotButton.Enabled = enabled))
        Else
            PlotButton.Enabled = enabled
        End If
    End Sub

    Private Sub PlotManConfigGUI_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only user-initiated closes that did not come from SystemClose ask for confirmation;
        ' other close reasons pass through unchanged.
        If Not SystemClosing AndAlso e.CloseReason = CloseReason.UserClosing Then
            Dim res = Messages.ResourceManager
            ' locked or not, ask if user is sure to close
            If Not e.Cancel Then

                Dim ask As MsgBoxResult = MsgBox(res.GetString("ClosingQuestion", mp.Culture), MsgBoxStyle.YesNo, res.GetString("ClosingQuestionTitle", mp.Culture))
                ' Any answer other than Yes keeps the form open.
                e.Cancel = ask <> MsgBoxResult.Yes
            End If
        End If
    End Sub

    Private Sub PlotManConfigGUI_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape goes through Close, so it still meets the confirmation in
        ' PlotManConfigGUI_FormClosing.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Public Delegate Sub DoClose()

    ''' <summary>
    ''' When called from a worker thread it re-invokes itself on the UI thread, so the message box
    ''' and the Close always run there.
    ''' </summary>
    Private Sub CloseThreadSafe()
        If Me.InvokeRequired Then
            Me.Invoke(New DoClose(AddressOf CloseThreadSafe))
        Else
            If UpdateClosing Then
                Dim res = Messages.ResourceManager
                MsgBox(String.Format("{0}.", res.GetString("YouMustUpdate", mp.Culture)), MsgBoxStyle.OkOnly, res.GetString("UpdateFound", mp.Culture))
            End If
            Me.Hide()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The flag must be set before closing so that PlotManConfigGUI_FormClosing skips the
    ''' confirmation.
    ''' </summary>
    Public Sub SystemClose()
        SystemClosing = True
        Me.CloseThreadSafe()
    End Sub

    Private Sub PlotManConfigGUI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Subscribes first and then calls the handler once, so the title and the Plot button match
        ' the lease state before any change event arrives.
        AddHandler appInfo.PropertyChanged, AddressOf appInfoPropertyChanged
        appInfoPropertyChanged()

        ' The zoom extents entry is added first and checked, so the frame list is never empty and
        ' zoom extents is the default frame choice.
        BlocksCheckCombo.Items.Add(zoomExtentsItemText())
        BlocksCheckCombo.CheckBoxItems.Item(BlocksCheckCombo.Items.IndexOf(zoomExtentsItemText())).Checked = True
        ' Without pre-supplied documents, the grid starts with one row for the active drawing, and
        ' its file info seeds the block list and flags.
        If (mp.documents.Count = 0) Then
            Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            addRowFromAcDoc(acDoc)
            Dim fileinfo As New DWGFileInfo(acDoc)
            Me.updateWith(fileinfo)
        Else
            Dim fns As New List(Of String)
            For Each d In mp.documents
                fns.Add(d.GetPath) 'The configuration is lost at this point
            Next
            ' Cleared because feedPlotMan calls mp.addDocument again for every grid row; keeping
            ' these entries would list each file twice.
            mp.documents.Clear()
            addRowsFromFileNameWithDialog(fns)
        End If
        ' Order matters: updatePaper fills PaperCombo, UpdatePlotStyles builds the style list and
        ' shows the configured paper data, and the last call re-seeds paperData from the combos.
        updatePaper()
        UpdatePlotStyles()
        PaperPlotStyleSelectionChanged()
        WithLayersCheck.Checked = mp.mPlotConfig.WriteLayers
        ' Three fixed presets. The optional custom entry is appended last, which
        ' QualityCombo_SelectedIndexChanged relies on when it tests for the last index.
        QualityCombo.Items.Clear()
        QualityCombo.Items.Add("1200 dpi")
        QualityCombo.Items.Add("600 dpi")
        QualityCombo.Items.Add("300 dpi")
        If CustomQualityInCombo Then QualityCombo.Items.Add(String.Format("<{0}>", Messages.ResourceManager.GetString("CustomQuality", mp.Culture)))
        ' Matches the configured quality as text. For example, a quality of 600 finds "600 dpi" at
        ' index 1 and selects it; a value that is not listed gives -1 and falls back to index 0,
        ' "1200 dpi".
        Dim index As Integer = QualityCombo.Items.IndexOf(mp.mPlotConfig.PlotSettings.Quality.ToString & " dpi")
        If index > 0 Then
            QualityCombo.SelectedItem = QualityCombo.Items.Item(index)
        Else
            QualityCombo.SelectedItem = QualityCombo.Items.Item(0)
        End If
        TargetLocationBox.Text = mp.mPlotConfig.targetPath
        Me.Icon = My.Resources.Icon
    End Sub

    Sub Form_Shown() Handles Me.Shown
        ' Passes the current flag unchanged so the transparency check runs again now that the
        ' form, and the balloon anchor, are on screen.
        updateArabicDetected(ArabicDetected)
    End Sub

    ''' <summary>
    ''' Adds a row for the active document. Filename falls back to the marker if the document name
    ''' cannot be split; Path is always the marker, so feedPlotMan opens this row from the active
    ''' document instead of from disk.
    ''' </summary>
    Private Sub addRowFromAcDoc(acDoc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim thisdrawing As DataGridViewRow = addRow()
        ' Runs after addRow so the label already counts the new row.
        updateFileCountLabel()
        Try
            thisdrawing.Cells("Filename").Value = System.IO.Path.GetFileName(acDoc.Name)
        Catch
            thisdrawing.Cells("Filename").Value = CurrentDrawingText
        End Try
        thisdrawing.Cells("Path").Value = CurrentDrawingText
    End Sub

    ''' <summary>
    ''' Uses the AutoCAD OpenFileDialog with multiple selection for .dwg files; the chosen files go
    ''' through the same background read as dropped files.
    ''' </summary>
    Public Sub addFilesDialog()
        Dim res = Messages.ResourceManager
        Dim pfileDlg As OpenFileDialog = New OpenFileDialog(res.GetString("AddPlotFilesDialog", mp.Culture), Nothing, "dwg", "FilesToPlot", OpenFileDialog.OpenFileDialogFlags.AllowMultiple)
        Dim result = pfileDlg.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            Dim filenames() As String = pfileDlg.GetFilenames
            addRowsFromFileNameWithDialog(filenames)
        End If
    End Sub

    Private Sub updateFileCountLabel()
        Dim res = Messages.ResourceManager
        ' Exactly one file uses the singular resource. Any other count, including 0, is formatted
        ' into the plural text, for example "3".
        If amountOfDocuments = 1 Then
            LabelDocuments.Text = res.GetString("XOneFileToPlot", mp.Culture)
        Else
            LabelDocuments.Text = String.Format(res.GetString("XFilesToPlot", mp.Culture), amountOfDocuments.ToString())
        End If
    End Sub

    Private Sub updateArabicDetected(detected As Boolean)
        ' ORs the new result in, so a later file without Arabic text cannot clear a detection made
        ' earlier.
        ArabicDetected = ArabicDetected Or detected

        ' The notice is only needed when Arabic text and transparency are both active.
        If UseTransparencyMenuItem.Checked And ArabicDetected Then
            notifyArabicAndTransparency()
        End If
    End Sub

    ''' <summary>
    ''' Turns on Arabic preprocessing by itself, then explains the change in a balloon tooltip
    ''' anchored to ConfigurationPic.
    ''' </summary>
    Private Sub notifyArabicAndTransparency()
        Dim res = Messages.ResourceManager
        PreprocessArabicMenuItem.Checked = True
        Me.Focus()
        Dim thetip As New ToolTip()
        thetip.UseAnimation = True
        thetip.IsBalloon = True
        thetip.ToolTipTitle = res.GetString("ArabicBalloonTitle", mp.Culture)
        Dim msg = res.GetString("ArabicBalloonText", mp.Culture)
        thetip.ToolTipIcon = ToolTipIcon.Info
        thetip.Show(String.Empty, ConfigurationPic, 0)
        thetip.Show(msg, ConfigurationPic)
    End Sub

    Private Function addRow() As DataGridViewRow
        ' The counter is raised here, not when rows are added elsewhere, so every row must be
        ' created through this method to keep the file count label right.
        amountOfDocuments += 1
        DataGridView1.Rows.Add()
        Return DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1)
    End Function

    ''' <summary>
    ''' Splits the full path into the Filename and Path cells; feedPlotMan joins them again with
    ''' Path.Combine.
    ''' </summary>
    Private Sub addRowFromFilename(fn As String)
        Dim thisdrawing As DataGridViewRow = addRow()
        thisdrawing.Cells("Filename").Value = System.IO.Path.GetFileName(fn)
        thisdrawing.Cells("Path").Value = System.IO.Path.GetDirectoryName(fn)

    End Sub

    ''' <summary>
    ''' Runs on a background task. Each file is opened as a DWGFileInfo; a file whose read throws is
    ''' skipped and left out of the returned list, so it never gets a row. Readable files are merged
    ''' into one combined DWGFileInfo.
    ''' </summary>
    Private Function addRowsFromFileNames(fns As IEnumerable(Of String), wform As Utils.WaitingForm) As Tuple(Of IEnumerable(Of String), DWGFileInfo)
        Dim fileinfo_all As New DWGFileInfo
        Dim fileinfo As DWGFileInfo
        Dim fns_added As New List(Of String)
        For Each fn In fns
            wform.Message = System.IO.Path.GetFileName(fn)
            Try
                fileinfo = New DWGFileInfo(fn)
                fileinfo_all.UnionWith(fileinfo)
                fns_added.Add(fn)
            Catch
            End Try
        Next

        ' Item1 holds the files that were read, in input order; Item2 holds the merged info for
        ' updateWith.
        Return New Tuple(Of IEnumerable(Of String), DWGFileInfo)(fns_added, fileinfo_all)
    End Function

    Private Function readAddBlockNames(fns As IEnumerable(Of String)) As IEnumerable(Of String)
        Dim wform As New Utils.WaitingForm
        Dim res = Messages.ResourceManager
        wform.Title = res.GetString("WaitAddingFile", mp.Culture)
        wform.Subtitle = res.GetString("WaitAddingFileSubtitle", mp.Culture)
        wform.Message = res.GetString("WaitAddingFileTaskWillStart", mp.Culture)

        ' Starts the read on a task so the WaitingForm stays responsive while files are opened.
        Dim rfsTask As Task(Of Tuple(Of IEnumerable(Of String), DWGFileInfo)) = Task.Factory.StartNew(
            Function()
                Return addRowsFromFileNames(fns, wform)
            End Function)
        wform.ShowWhile(rfsTask)

        ' Blocks as a modal dialog. Reading rfsTask.Result afterwards waits for the task if it is
        ' still running and rethrows a task failure as an AggregateException.
        wform.ShowDialog()
        ' Scroll bars are switched off here and switched back on by addRowsFromFileNameWithDialog
        ' once the new rows are in place.
        DataGridView1.ScrollBars = ScrollBars.None
        Dim fileinfo_all = rfsTask.Result.Item2
        Me.updateWith(fileinfo_all)
        Return rfsTask.Result.Item1
    End Function

    Private Sub updateWith(fileinfo As DWGFileInfo)
        'Update existing blocks, styles, etc
        If Me.amountOfDocuments = 0 Then
            UsingCTB = 0
            UsingSTB = 0
        End If
        Dim update_plot_style_list As Boolean = False
        ' The flag is computed before the counters change, so the style list is rebuilt only when
        ' a kind goes from unused to used. For example, UsingCTB 0 plus a file with 2 CTB drawings
        ' triggers a rebuild, which then sees UsingCTB = 2 and lists only .ctb files.
        If (Me.UsingCTB = 0 And fileinfo.UsingCTB > 0) Or (Me.UsingSTB = 0 And fileinfo.UsingSTB > 0) Then
            update_plot_style_list = True
        End If

        Me.UsingCTB += fileinfo.UsingCTB
        Me.UsingSTB += fileinfo.UsingSTB
        If update_plot_style_list Then Me.UpdatePlotStyles()
        Me.addBlockNames(fileinfo.BlockNames)
        Me.updateArabicDetected(fileinfo.ArabicDetected)
    End Sub

    ''' <summary>
    ''' Only files that were read successfully get a row. The label is updated once, after all rows
    ''' have been added.
    ''' </summary>
    Private Sub addRowsFromFileNameWithDialog(fns As IEnumerable(Of String))
        Dim added_fns = Me.readAddBlockNames(fns)
        For Each fn In added_fns
            Me.addRowFromFilename(fn)
        Next
        updateFileCountLabel()
        DataGridView1.ScrollBars = ScrollBars.Both
    End Sub

    ''' <summary>
    ''' Returns the value names stored under the BlockNames registry key, sorted; a missing key
    ''' gives an empty list.
    ''' </summary>
    Private Function GetPreviouslyUsedBlockNames() As List(Of String)
        Dim result As New List(Of String)
        Dim key = New RegistryHelper("PlotMan").GetSettingKey("BlockNames")
        If Not IsNothing(key) Then
            For Each bkname In key.GetValueNames()
                result.Add(bkname)
            Next
        End If
        result.Sort()
        Return result
    End Function

    ''' <summary>
    ''' Stores each name with the current time as its value and returns how many names were new. For
    ''' example, with {A, B} stored and {B, C} passed, the result is 1. Nothing passed returns 0.
    ''' </summary>
    Private Function SaveUsedBlockNames(BlockNames As List(Of String)) As Integer
        Dim count As Integer = 0
        If IsNothing(BlockNames) Then Return count
        Using key = New RegistryHelper("PlotMan").GetSettingKey("BlockNames", True)
            Dim NowDate As String = DateTime.Now.ToString
            Dim current_blknms() As String = key.GetValueNames()
            For Each bkname In BlockNames
                If Not current_blknms.Contains(bkname) Then count += 1
                key.SetValue(bkname, NowDate)
            Next
            key.Close()
        End Using
        Return count
    End Function

    Private Sub addBlockNames(blocks As IEnumerable(Of String))
        ' A list of more than 1000 names is ignored as a whole, leaving the combo unchanged.
        If blocks.Count > 1000 Then Return

        ' Remembers the existing items and which of them were checked, because Clear removes both.
        Dim current_blocks As New HashSet(Of String)
        Dim current_sel_blocks As New HashSet(Of String)
        For Each checkitem In Me.BlocksCheckCombo.CheckBoxItems
            current_blocks.Add(checkitem.Text)
            If checkitem.Checked Then current_sel_blocks.Add(checkitem.Text)
        Next
        Me.BlocksCheckCombo.Clear()

        For Each block In blocks
            If Not String.IsNullOrWhiteSpace(block) Then
                ' Only names not yet in the list are considered for auto-checking, so a user's
                ' unchecking of an existing item survives the rebuild.
                If Not current_blocks.Contains(block) Then
                    current_blocks.Add(block)
                    If Me.ComboBoxItemSorter.PreviouslyUsed.Contains(block) Then
                        current_sel_blocks.Add(block)
                    End If
                End If
            End If
        Next

        ' Sets zoom extents as the sorter's first element before sorting the merged list.
        Me.ComboBoxItemSorter.FirstElement = zoomExtentsItemText()
        Dim currentBlocksList As List(Of String) = current_blocks.ToList
        currentBlocksList.Sort(Me.ComboBoxItemSorter)
        Me.BlocksCheckCombo.Items.AddRange(currentBlocksList.ToArray)

        ' Check states are restored by item text after the sorted list is re-added.
        For Each blocksel In current_sel_blocks
            Me.BlocksCheckCombo.CheckBoxItems.Item(blocksel).Checked = True
        Next
        ' When zoom extents is the only entry, it is forced on so a frame choice always exists.
        If Me.BlocksCheckCombo.Items.Count = 1 Then
            Me.BlocksCheckCombo.CheckBoxItems.First.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Returns False without adding any document when validation fails. On success it writes every
    ''' option into mp.mPlotConfig and adds one document per grid row.
    ''' </summary>
    Public Function feedPlotMan() As Boolean
        Dim res = Messages.ResourceManager
        Dim pmc As PlotManConfig = mp.mPlotConfig
        Dim pms = PlotManSettings.CheckCreate(Me.BlocksCheckCombo.Text, Me.paperData, Me.QualityCombo.Text, Me.UseTransparencyMenuItem.Checked, Me.UseLineWeightMenuItem.Checked, Me.UsePlotStylesMenuItem.Checked, Me.PreprocessArabicMenuItem.Checked)
        ' DisableFrames is stored before validation, so it is written even when this call returns
        ' False.
        pmc.DisableFrames = Me.DisableFramesMenuItem.Checked
        If (pms.Failed = PlotManSettings.FailReason.NoBlockSelected) Then
            MsgBox(res.GetString("NoBlockSelected", mp.Culture), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Return False
        End If

        ' Zoom extents combined with a block only produces a warning and the plot continues. An
        ' invalid resolution or a missing paper returns False without a message here; QualityCombo
        ' already turns pink for a bad number.
        If pms.Failed = PlotManSettings.FailReason.ZoomExtentsAndBlock Then MsgBox(res.GetString("ZoomExtentsAndBlockNotSupported", mp.Culture), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        If pms.Failed = PlotManSettings.FailReason.InvalidResolution Then Return False
        If pms.Failed = PlotManSettings.FailReason.NoPaperSelected Then Return False
        If DataGridView1.Rows.Count = 0 Then Return False

        ' Each radio button maps to a config type; PlotType3, or no checked button, means a single
        ' output file.
        If PlotType1.Checked Then
            pmc.configType = PlotManConfigType.FilePerSheet
        ElseIf PlotType2.Checked Then
            pmc.configType = PlotManConfigType.FilePerDocument
        Else
            pmc.configType = PlotManConfigType.SingleFile
        End If

        pmc.targetPath = TargetLocationBox.Text
        Dim tloc As String = TargetLocationBox.Text
        ' A target that is not an existing folder is read by mode. For a single file,
        ' "C:\out\set.pdf" gives targetPath "C:\out" and targetFileName "set". For the other
        ' modes, "C:\out\new" is created when "C:\out" exists; creation errors are swallowed and
        ' the check below reports them.
        If Not Directory.Exists(tloc) Then
            Dim tlocpath As String = System.IO.Path.GetDirectoryName(tloc)
            Dim tlocfilename As String = System.IO.Path.GetFileName(tloc)
            If pmc.configType = PlotManConfigType.SingleFile Then
                pmc.targetPath = tlocpath
                pmc.targetFileName = System.IO.Path.ChangeExtension(tlocfilename, Nothing)
            Else
                If Directory.Exists(tlocpath) Then
                    Try
                        Directory.CreateDirectory(pmc.targetPath)
                    Catch
                    End Try
                End If
            End If
        End If

        If Not Directory.Exists(pmc.targetPath) Then
            MsgBox(res.GetString("TargetPathdoesnotExist", mp.Culture), MsgBoxStyle.Exclamation, "PlotMan Error")
            Return False
        End If
        ' Stores the raw textbox text, even when single-file mode has split it into a folder and a
        ' file name.
        appInfo.Settings.SetProductSetting("PDFPath", TargetLocationBox.Text)

        ' Records the chosen frame blocks so later runs auto-check them in addBlockNames.
        SaveUsedBlockNames(pms.BlockNames)

        pmc.PlotSettingsGeneral = pms

        pmc.invertOrder = LayoutReverse.Checked
        ' Alphabetical order is mode 0; left-to-right is mode 1.
        If LayoutOrderAlph.Checked Then pmc.orderMode = 0 Else pmc.orderMode = 1
        pmc.WriteLayers = WithLayersCheck.Checked

        'Import settings from every file that has a configuration applied
        For Each row As DataGridViewRow In DataGridView1.Rows
            Dim addeddoc As PlotManDocument = Nothing
            ' Rows holding the current-drawing marker are taken from the active document; every
            ' other row is opened from its folder and file name.
            If row.Cells("Path").Value <> Me.CurrentDrawingText Then
                addeddoc = New PlotManDocument(System.IO.Path.Combine(row.Cells("Path").Value, row.Cells("Filename").Value))
            Else
                addeddoc = New PlotManDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
            End If

            ' In advanced view each row gets settings built from its own cells, using the global
            ' menu flags. A row whose settings fail validation gets no PlotSettings of its own
            ' from this loop.
            If Me._advancedView Then
                Dim docpms = PlotManSettings.CheckCreate(CStr(row.Cells(Me.FileBlockNames.Name).Value), row.Cells(Me.FilePlotCfg.Name).Value, CStr(row.Cells(Me.FilePDFQuality.Name).Value), Me.UseTransparencyMenuItem.Checked, Me.UseLineWeightMenuItem.Checked, Me.UsePlotStylesMenuItem.Checked, Me.PreprocessArabicMenuItem.Checked)
                If docpms.Failed = PlotManSettings.FailReason.None Then addeddoc.PlotSettings = docpms
            Else
                ' In normal view the chosen paper and plot style are remembered; the same values
                ' are written once per row.
                appInfo.Settings.SetProductSetting("LastPaper", CType(PaperCombo.SelectedItem, String))
                appInfo.Settings.SetProductSetting("LastPlotStyle", CType(PlotStylesCombo.SelectedItem, String))
            End If
            mp.addDocument(addeddoc)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the paper list while keeping the current choice. When nothing is selected, indexing
    ''' with -1 throws, the error is caught and "A3" is kept as the fallback. PMP papers appear with
    ''' the shared prefix removed, except names ending in "UserDefined", followed by the saved
    ''' custom papers.
    ''' </summary>
    Public Sub updatePaper()
        Dim lastPaper As String = "A3"
        Try
            lastPaper = CType(PaperCombo.Items(PaperCombo.SelectedIndex), String)
        Catch
        End Try
        PaperCombo.Items.Clear()
        paperList.Clear()
        ' The PMP list is read only once, but ReadSavedPapers runs on every call, so custom papers
        ' edited later show up.
        If IsNothing(pmpPaperCache) Then pmpPaperCache = mp.GetPapers()
        For Each curStr As String In pmpPaperCache
            If curStr.StartsWith(PlotManSettings.PaperPrefix) And Not curStr.EndsWith("UserDefined") Then
                Dim nIndex As Integer = PlotManSettings.PaperPrefix.Length
                paperList.Add(curStr.Substring(nIndex))
                PaperCombo.Items.Add(curStr.Substring(nIndex))
            End If
        Next
        For Each p As PaperGeometry In PlotManPaperInfo.ReadSavedPapers
            paperList.Add(p.Name)
            PaperCombo.Items.Add(p.Name)
        Next
        ' Restores the previous paper when it is still listed; otherwise the first entry is
        ' selected.
        If PaperCombo.Items.IndexOf(lastPaper) >= 0 Then
            PaperCombo.SelectedItem = PaperCombo.Items(PaperCombo.Items.IndexOf(lastPaper))
        Else
            PaperCombo.SelectedItem = PaperCombo.Items(0)
        End If
    End Sub

    ''' <summary>
    ''' Lists only the plot style kinds in use. For example, UsingCTB 3 and UsingSTB 0 keeps only
    ''' .ctb files, while both at 0 keeps all of them. The extension is upper-cased, so "mono.ctb"
    ''' still matches ".CTB".
    ''' </summary>
    Public Sub UpdatePlotStyles()
        If IsNothing(plotStylesCache) Then plotStylesCache = PlotMan.GetPlotStyles()
        plotStyleList = New List(Of String)

        For Each s As String In plotStylesCache
            Dim ext As String = System.IO.Path.GetExtension(s.ToUpperInvariant)
            If ext = ".CTB" And UsingCTB > 0 Or ext = ".STB" And UsingSTB > 0 Or (UsingCTB = 0 And UsingSTB = 0) Then plotStyleList.Add(s)
        Next

        ' The configured PaperData keys carry the prefix that updatePaper strips from combo items,
        ' so the prefix is removed here too. ShowPaperData then replaces paperData with these
        ' pairs, on every call including those from updateWith.
        Dim configPaperData = New Dictionary(Of String, String)
        For Each s In mp.mPlotConfig.PlotSettings.PaperData.Keys
            configPaperData.Add(s.Substring(PlotManSettings.PaperPrefix.Length), mp.mPlotConfig.PlotSettings.PaperData(s))
        Next
        ShowPaperData(configPaperData)
    End Sub

    Private Function zoomExtentsItemText() As String
        Return PlotManSettings.ZoomExtentsText
    End Function

    ''' <summary>
    ''' draggedRows is captured on MouseMove when the drag begins, and dragIndex is the row under
    ''' the drop point.
    ''' </summary>
    Private draggedRows As DataGridViewSelectedRowCollection
    Private dragIndex As Integer
    ''' <summary>
    ''' Handles two kinds of drop: rows dragged inside the grid, or .dwg files dropped from the
    ''' shell.
    ''' </summary>
    Private Sub DataGridView1_DragDrop(sender As Object, e As DragEventArgs) Handles DataGridView1.DragDrop
        Dim pt As Point = DataGridView1.PointToClient(New Point(e.X, e.Y))
        dragIndex = DataGridView1.HitTest(pt.X, pt.Y).RowIndex

        Dim draggedRow As DataGridViewRow = DirectCast(e.Data.GetData(GetType(DataGridViewRow)), DataGridViewRow)
        If Not IsNothing(draggedRow) Then
            Dim rowsRemoved As Integer = 0
            Dim rowsShifted As Integer = 0
            Dim actualStartingIndex As Integer = 0

            ' Walks a snapshot of the rows in their original order; actualStartingIndex is a row's
            ' original position. Rows above the target are removed and re-inserted at the target.
            ' Rows below it go to target + rowsShifted, so several moved rows keep their relative
            ' order.
            For Each row As DataGridViewRow In DataGridView1.Rows.Cast(Of DataGridViewRow).ToList()
                If draggedRows.Contains(row) Then
                    ' The insert index is clamped to the real rows, leaving out the new-row
                    ' placeholder when the grid shows one.
                    Dim actualRowCount As Integer = DataGridView1.RowCount
                    If DataGridView1.AllowUserToAddRows Then
                        actualRowCount -= 1
                    End If

                    ' A drop outside any row gives dragIndex -1, and nothing moves.
                    If Not dragIndex < 0 Then
                        ' Example with rows A,B,C,D: dragging B (1) onto D (3) removes B and
                        ' inserts it at 3, giving A,C,D,B. Dragging C (2) onto A (0) takes the
                        ' other branch and inserts C at 0, giving C,A,B,D.
                        If actualStartingIndex < dragIndex - rowsRemoved Then

                            DataGridView1.Rows.RemoveAt(actualStartingIndex - rowsRemoved)
                            DataGridView1.Rows.Insert(Math.Max(0, Math.Min(actualRowCount - 1, dragIndex)),
                                                                                                row)
                            rowsRemoved += 1

                        ElseIf actualStartingIndex > dragIndex Then

                            DataGridView1.Rows.RemoveAt(actualStartingIndex)
                            DataGridView1.Rows.Insert(Math.Max(0, Math.Min(actualRowCount - 1,
                                                                                      dragIndex + rowsShifted)), row)
                            rowsShifted += 1

                        End If
                    End If
                End If
                actualStartingIndex += 1
            Next
            ' Each move removes and inserts its row, and RowsRemoved counted only the removal.
            amountOfDocuments = DataGridView1.Rows.Count
            updateFileCountLabel()
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Keeps only existing files with a .dwg extension, compared without regard to case;
            ' everything else is dropped silently.
            Dim DraggedFiles() As String = e.Data.GetData("FileDrop", True)
            Dim fns As New List(Of String)
            For Each d In DraggedFiles
                If System.IO.File.Exists(d) And System.IO.Path.HasExtension(d) Then
                    If String.Compare(".dwg", System.IO.Path.GetExtension(d), True) = 0 Then fns.Add(d)
                End If
            Next
            Me.addRowsFromFileNameWithDialog(fns)

        End If

        ' Cleared so a later drop cannot reuse a stale selection.
        draggedRows = Nothing
    End Sub

    Private Sub DataGridView1_DragOver(sender As Object, e As DragEventArgs) Handles DataGridView1.DragOver
        ' Rows are moved and files are copied. Any other data leaves Effect as None, so the drop
        ' is refused.
        If e.Data.GetDataPresent(GetType(DataGridViewRow)) Then
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private fromIndex As Integer
    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown
        ' Builds a rectangle of the system drag size centred on the press point. With a 4x4 drag
        ' size, a press at (100,50) gives a rectangle from (98,48). A press outside any row clears
        ' it, so no drag can start.
        fromIndex = DataGridView1.HitTest(e.X, e.Y).RowIndex
        If fromIndex > -1 Then
            Dim dragSize As Size = SystemInformation.DragSize
            dragRect = New Rectangle(New Point(e.X - (dragSize.Width / 2),
                                               e.Y - (dragSize.Height / 2)),
                                               dragSize)
        Else
            dragRect = Rectangle.Empty
        End If
    End Sub
    Private dragRect As Rectangle
    Private Sub DataGridView1_MouseMove(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseMove
        ' The drag starts only once the left button is held and the pointer has left the
        ' rectangle. The payload is the row under the press, but DataGridView1_DragDrop moves
        ' every row in draggedRows.
        If ((e.Button And MouseButtons.Left) = MouseButtons.Left) Then
            ' If the mouse moves outside the rectangle, start the drag.
            draggedRows = DataGridView1.SelectedRows
            If (dragRect <> Rectangle.Empty AndAlso
                Not dragRect.Contains(e.X, e.Y)) Then

                ' Proceed with the drag and drop, passing in the list item.
                DataGridView1.DoDragDrop(DataGridView1.Rows(fromIndex),
                                                            DragDropEffects.Move)
            End If
        End If
    End Sub


    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        addFilesDialog()
    End Sub

    Private Sub PlotButton_Click(sender As Object, e As EventArgs) Handles PlotButton.Click
        ' The usage counters rise only after feedPlotMan succeeds, by the number of documents it
        ' added. DialogResult is set before SystemClose, which skips the confirmation.
        If Me.feedPlotMan() Then
            appInfo.LocalExecutions += 1
            appInfo.LocalFilesProcessed += mp.documents.Count
            MyBase.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
            Me.SystemClose()
        End If
    End Sub

    'Set up the open panel
    Private Sub SelectButton_Click(sender As Object, e As EventArgs) Handles SelectButton.Click
        Dim res = Messages.ResourceManager
        Dim fbd As New FolderBrowserDialog
        fbd.Description = res.GetString("SelectTargetDestinationTitle", mp.Culture)
        fbd.ShowNewFolderButton = True
        ' The dialog opens on the current target only when that folder exists.
        If Directory.Exists(TargetLocationBox.Text) Then fbd.SelectedPath = TargetLocationBox.Text
        Dim result As System.Windows.Forms.DialogResult = fbd.ShowDialog
        If result = System.Windows.Forms.DialogResult.OK Then
            ' Set the textbox text to the user's selection 
            TargetLocationBox.Text = fbd.SelectedPath
        End If
    End Sub

    Private Sub RemoveButton_Click(sender As Object, e As EventArgs) Handles RemoveButton.Click
        ' Each removal raises DataGridView1_RowsRemoved, which keeps amountOfDocuments and the
        ' label in step.
        For Each c As DataGridViewRow In DataGridView1.SelectedRows
            DataGridView1.Rows.Remove(c)
        Next
    End Sub

    Private Sub DataGridView1_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridView1.RowsRemoved
        ' Also fires for the RemoveAt calls of a row drag, which is why DataGridView1_DragDrop
        ' recounts the rows afterwards.
        amountOfDocuments -= e.RowCount
        updateFileCountLabel()
    End Sub

    ''' <summary>
    ''' Re-entrancy guard: setting Checked inside the handler raises the event again, and those
    ''' nested events must be ignored.
    ''' </summary>
    Private processingCheck As Boolean = False

    ''' <summary>
    ''' Keeps zoom extents and blocks mutually exclusive. Checking zoom extents clears every block,
    ''' checking a block clears zoom extents, unchecking zoom extents is undone, and unchecking the
    ''' last checked block re-checks zoom extents. For example, with only block A checked,
    ''' unchecking A leaves nothing checked, so zoom extents turns on.
    ''' </summary>
    Private Sub BlocksCheckCombo_CheckBoxCheckedChanged(sender As Object, e As EventArgs) Handles BlocksCheckCombo.CheckBoxCheckedChanged
        Dim clickeditem As PresentationControls.CheckBoxComboBoxItem = TryCast(sender, PresentationControls.CheckBoxComboBoxItem)
        'Apply zoom extents selection change rule
        Dim zeItem As PresentationControls.CheckBoxComboBoxItem = Me.BlocksCheckCombo.CheckBoxItems.Item(Me.BlocksCheckCombo.Items.IndexOf(Me.zoomExtentsItemText))
        If Not IsNothing(clickeditem) AndAlso Not processingCheck Then
            processingCheck = True
            If clickeditem.Checked Then
                If clickeditem.Text.Equals(Me.zoomExtentsItemText) Then
                    For Each citem As PresentationControls.CheckBoxComboBoxItem In Me.BlocksCheckCombo.CheckBoxItems
                        If citem.Checked And Not citem.Text.Equals(Me.zoomExtentsItemText) Then citem.Checked = False
                    Next
                Else
                    'if not zoomextent and checked, then zoomextent must be deselected
                    zeItem.Checked = False
                End If
            Else
                'Processing deselection
                If clickeditem.Text.Equals(Me.zoomExtentsItemText) Then
                    'It is zoom extents, so it cannot deselect itself
                    clickeditem.Checked = True
                Else
                    'if not zoomextent and not checked, then see if zoomextents need to be selected
                    Dim zoomExtentsEnabled As Boolean = True
                    For Each citem As PresentationControls.CheckBoxComboBoxItem In Me.BlocksCheckCombo.CheckBoxItems
                        If citem.Checked Then
                            zoomExtentsEnabled = False
                            Exit For
                        End If
                    Next
                    zeItem.Checked = zoomExtentsEnabled
                End If
            End If
            processingCheck = False
        End If

    End Sub


    ''' <summary>
    ''' Layer information is offered only for one file per sheet. The two other modes clear and lock
    ''' the checkbox; returning to PlotType1 unlocks it but does not re-check it.
    ''' </summary>
    Private Sub PlotType2_CheckedChanged(sender As Object, e As EventArgs) Handles PlotType2.CheckedChanged
        If PlotType2.Checked Then
            WithLayersCheck.Checked = False
            WithLayersCheck.Enabled = False
        End If
    End Sub

    Private Sub PlotType3_CheckedChanged(sender As Object, e As EventArgs) Handles PlotType3.CheckedChanged
        If PlotType3.Checked Then
            WithLayersCheck.Checked = False
            WithLayersCheck.Enabled = False
        End If
    End Sub

    Private Sub PlotType1_CheckedChanged(sender As Object, e As EventArgs) Handles PlotType1.CheckedChanged
        If PlotType1.Checked Then
            WithLayersCheck.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The dialog gets the current pairs and lists. Its result is applied only on OK; cancelling
    ''' leaves paperData as it was.
    ''' </summary>
    Private Sub VariousPapersButton_Click(sender As Object, e As EventArgs) Handles VariousPapersButton.Click
        Dim config As CTBPapers = New CTBPapers(paperData, paperList, plotStyleList)
        config.StartPosition = FormStartPosition.CenterParent
        Dim result As DialogResult = config.ShowDialog()

        If result = System.Windows.Forms.DialogResult.OK Then
            ShowPaperData(config.getData)
        End If
    End Sub

    Private Sub ShowPaperData(dlgPaperData As Dictionary(Of String, String))
        ' More than one paper switches to summary mode: the single combos are hidden and disabled
        ' with a placeholder entry, and the PlotConfig label lists the pairs.
        multiplePapers = dlgPaperData.Keys.Count > 1
        LabelCTB.Visible = Not multiplePapers
        LabelPaper.Visible = Not multiplePapers
        PlotStylesCombo.Visible = Not multiplePapers
        EditCTBPic.Visible = Not multiplePapers
        PaperCombo.Visible = Not multiplePapers
        PlotConfig.Visible = multiplePapers
        If multiplePapers Then
            PaperCombo.Items.Clear()
            PaperCombo.Items.Add("***Varios***")
            PaperCombo.SelectedItem = PaperCombo.Items(0)
            PaperCombo.Enabled = False

            PlotStylesCombo.Items.Clear()
            PlotStylesCombo.Items.Add("***Varios***")
            PlotStylesCombo.SelectedItem = PlotStylesCombo.Items(0)
            PlotStylesCombo.Enabled = False

            ' For example, {A3: mono.ctb, A1: color.ctb} becomes "A3 (mono.ctb), A1 (color.ctb)";
            ' the Substring drops the trailing ", ".
            Dim multiplepaps As String = ""
            For Each p In dlgPaperData.Keys
                multiplepaps &= String.Format("{0} ({1}), ", p, dlgPaperData(p))
            Next
            multiplepaps = multiplepaps.Substring(0, multiplepaps.Length - 2)
            PlotConfig.Text = String.Format("{1}:" & vbCrLf & "{0}", multiplepaps, Messages.ResourceManager.GetString("MultiplePlotConfig", mp.Culture))
        Else
            Dim paper As String = dlgPaperData.Keys.First
            ' Rebuilds the paper list first so the stored paper can be found. A paper that is not
            ' listed gives index -1, and Math.Max turns that into 0, the first paper.
            updatePaper()

            PaperCombo.SelectedItem = PaperCombo.Items(Math.Max(0, PaperCombo.Items.IndexOf(paper)))
            PaperCombo.Enabled = True

            'First set the list of plot styles
            PlotStylesCombo.Items.Clear()
            For Each pstyle In plotStyleList
                PlotStylesCombo.Items.Add(pstyle)
            Next
            'Then select the stored one if it exists
            Dim ps As String = dlgPaperData(paper)
            If PlotStylesCombo.Items.IndexOf(ps) >= 0 Then
                PlotStylesCombo.SelectedItem = PlotStylesCombo.Items(PlotStylesCombo.Items.IndexOf(ps))
            Else
                If PlotStylesCombo.Items.Count > 0 Then PlotStylesCombo.SelectedItem = PlotStylesCombo.Items(0)
            End If
            PlotStylesCombo.Enabled = True
        End If
        ' Assigned last because the combo changes above raise PaperPlotStyleSelectionChanged,
        ' which rewrites paperData. This copy overrides those writes and is separate from the
        ' dialog's dictionary.
        paperData = New Dictionary(Of String, String)(dlgPaperData)
    End Sub

    Private paperData As New Dictionary(Of String, String)
    Private multiplePapers As Boolean = False
    'Add and remove papers with dictionary
    Private Sub PaperSelectionChanged(sender As Object, e As EventArgs) Handles PaperCombo.SelectedValueChanged
        'Single selection has changed, not moving toward multiple papers
        PaperPlotStyleSelectionChanged()
    End Sub
    Private Sub PlotStyleSelectionChanged(sender As Object, e As EventArgs) Handles PlotStylesCombo.SelectedValueChanged
        'Single selection has changed, not moving toward multiple papers
        PaperPlotStyleSelectionChanged()
    End Sub
    ''' <summary>
    ''' In single mode paperData always holds exactly one pair taken from the two combos. In
    ''' multiple mode the combos show placeholders and the dictionary set by ShowPaperData is left
    ''' alone.
    ''' </summary>
    Private Sub PaperPlotStyleSelectionChanged()
        If Not multiplePapers Then
            paperData.Clear()
            paperData.Add(PaperCombo.SelectedItem, PlotStylesCombo.SelectedItem)
        End If
    End Sub

    Private Sub ConfigurationPic_Click(sender As Object, e As EventArgs) Handles ConfigurationPic.Click,
        FlowLayoutPanel5.Click, LabelConfiguration.Click
        ' PointToScreen(Point.Empty) gives the client origin on screen. The menu opens below the
        ' menu bar, with its right edge at the right edge of FlowLayoutPanel5.
        Dim formLoc = Me.PointToScreen(Point.Empty) 'If the form has moved in screen, we need this
        Dim editLoc As New Point(formLoc.X + Me.MenusFlowLayout.Left + Me.FlowLayoutPanel5.Right - Me.ContextMenuStrip1.Width, formLoc.Y + Me.MenusFlowLayout.Bottom)
        Me.ContextMenuStrip1.Show(editLoc)
    End Sub

    Private Sub HelpPic_Click(sender As Object, e As EventArgs) Handles HelpPic.Click, LabelHelp.Click, FlowLayoutPanel6.Click
        Dim formLoc = Me.PointToScreen(Point.Empty) 'If the form has moved in screen, we need this
        Dim helpLoc As New Point(formLoc.X + Me.MenusFlowLayout.Left + Me.FlowLayoutPanel6.Right - Me.ContextMenuStrip2.Width, formLoc.Y + Me.MenusFlowLayout.Bottom)
        Me.ContextMenuStrip2.Show(helpLoc)
    End Sub

    ''' <summary>
    ''' Maps two-letter language codes to their menu items; LangSwitch reads it to set the check
    ''' marks.
    ''' </summary>
    Private Property langButtons As New Dictionary(Of String, ToolStripMenuItem)

    ''' <summary>
    ''' Checks only the item whose code matches; a culture with no registered item leaves every item
    ''' unchecked.
    ''' </summary>
    Private Sub LangSwitch(lang As String)
        For Each l In Me.langButtons.Keys
            Me.langButtons(l).Checked = lang.Equals(l)
        Next
    End Sub

    ''' <summary>
    ''' Sets mp.Culture first, so the label updates and every later resource lookup use the new
    ''' language.
    ''' </summary>
    Private Sub LocalizeInterface(Culture As Globalization.CultureInfo)
        mp.Culture = Culture
        LangSwitch(Culture.TwoLetterISOLanguageName)

        Dim res = Messages.ResourceManager

        updateFileCountLabel()
        AddButton.Text = res.GetString("AddDrawing",Culture)
        RemoveButton.Text = res.GetString("RemoveDocument",Culture)
        PlotButton.Text = res.GetString("ProcessPlot",Culture)
        SelectButton.Text = res.GetString("SelectFolder",Culture)
        LabelTargetPath.Text = String.Format("{0}:", res.GetString("PDFTargetPath",Culture))

        Filename.HeaderText = res.GetString("FileName",Culture)
        Path.HeaderText = res.GetString("FilePath",Culture)

        LayoutOrderGroup.Text = String.Format("{0}:", res.GetString("LayoutOrder",Culture))
        LayoutOrderAlph.Text = res.GetString("Alphabetical",Culture)
        LayoutOrderLeftRight.Text = res.GetString("LeftToRight",Culture)
        LayoutReverse.Text = res.GetString("ReverseOrder",Culture)

        GenerationTypeGroup.Text = String.Format("{0}:", res.GetString("GenerationType",Culture))
        PlotType1.Text = res.GetString("FilePerDrawing",Culture)
        PlotType2.Text = res.GetString("FilePerDWG",Culture)
        PlotType3.Text = res.GetString("FileForEverything",Culture)
        WithLayersCheck.Text = res.GetString("WithLayerInfo",Culture)

        LabelFrame.Text = String.Format("{0}:", res.GetString("FrameBlock",Culture))
        labelQuality.Text = String.Format("{0}:", res.GetString("PDFQuality",Culture))
        LabelCTB.Text = String.Format("{0}:", res.GetString("CTB",Culture))
        LabelPaper.Text = String.Format("{0}:", res.GetString("PDFPaper",Culture))
        VariousPapersButton.Text = res.GetString("VariousPaperSizes",Culture)

        LoadPlotCfg.Text = res.GetString("LoadPlotCfg",Culture)
        ApplyPlotCfg.Text = res.GetString("ApplyPlotCfg",Culture)
        EditPapersButton.Text = res.GetString("EditPapers",Culture)

        FilePlotCfgTxt.HeaderText = res.GetString("FilePlotCfgTxt",Culture)

        AdvancedViewToolStripMenuItem.Text = res.GetString("AdvancedView",Culture)
        FileBlockNames.HeaderText = res.GetString("FrameBlock",Culture)
        FilePDFQuality.HeaderText = res.GetString("PDFQuality",Culture)

        LabelConfiguration.Text = res.GetString("Configuration",Culture)
        LabelHelp.Text = res.GetString("Help",Culture)

        PreprocessArabicMenuItem.Text = res.GetString("PreprocessArabic",Culture)
        UseTransparencyMenuItem.Text = res.GetString("Transparencies",Culture)
        UseLineWeightMenuItem.Text = res.GetString("LineWeights",Culture)
        UsePlotStylesMenuItem.Text = res.GetString("PlotStyles",Culture)
        DisableFramesMenuItem.Text = res.GetString("DisableFrames",Culture)
        SHXCommentsMenuItem.Text = res.GetString("SHXInComments",Culture)
        AboutBrimetoMenuItem.Text = res.GetString("AboutBrimeto",Culture)
        UserHandbookToolStripMenuItem.Text = res.GetString("UserHandbook",Culture)
        FeedbackToolStripMenuItem.Text = res.GetString("Feedback",Culture)

        ' Rows that show the old marker are rewritten to the new one, so feedPlotMan still
        ' recognises the current-drawing row after a language switch.
        Dim oldCurrentDrawingText = CurrentDrawingText
        CurrentDrawingText = "*" + res.GetString("CurrentDrawing",Culture) + "*"

        For Each r As DataGridViewRow In DataGridView1.Rows
            r.Cells("Path").Value = r.Cells("Path").Value.Replace(oldCurrentDrawingText, CurrentDrawingText)
        Next

        ToolTipper.SetToolTip(EditCTBPic, "Edit CTB")
        ToolTipper.SetToolTip(ConfigurationPic, res.GetString("Configuration",Culture))

    End Sub

    Private Sub EnglishLang_Click(sender As Object, e As EventArgs) Handles EnglishLang.Click
        ' Clicking the language already in use does nothing.
        If Not EnglishLang.Checked Then
            LocalizeInterface(Globalization.CultureInfo.GetCultureInfo("en"))
        End If
    End Sub
    Private Sub SpanishLang_Click(sender As Object, e As EventArgs) Handles SpanishLang.Click
        If Not SpanishLang.Checked Then
            LocalizeInterface(Globalization.CultureInfo.GetCultureInfo("es"))
        End If
    End Sub
    Private Sub CatalanLang_Click(sender As Object, e As EventArgs) Handles CatalanLang.Click
        If Not CatalanLang.Checked Then
            LocalizeInterface(Globalization.CultureInfo.GetCultureInfo("ca"))
        End If
    End Sub
    Private Sub GermanLang_Click(sender As Object, e As EventArgs) Handles GermanLang.Click
        If Not GermanLang.Checked Then
            LocalizeInterface(Globalization.CultureInfo.GetCultureInfo("de"))
        End If
    End Sub


    ''' <summary>
    ''' Read by feedPlotMan to decide whether each row carries its own settings.
    ''' </summary>
    Private _advancedView As Boolean = False
    Private Sub AdvancedViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdvancedViewToolStripMenuItem.Click
        SetAdvancedView(Not AdvancedViewToolStripMenuItem.Checked)
    End Sub
    ''' <summary>
    ''' FilePlotCfg stays hidden in both modes because it holds the paper dictionary; FilePlotCfgTxt
    ''' shows its readable summary. The choice is also written to, or removed from, the registry.
    ''' </summary>
    Private Sub SetAdvancedView(activate As Boolean)
        _advancedView = activate
        AdvancedViewToolStripMenuItem.Checked = activate
        FilePlotCfg.Visible = False
        FilePlotCfgTxt.Visible = _advancedView
        FileBlockNames.Visible = _advancedView
        FilePDFQuality.Visible = _advancedView
        ApplyPlotCfg.Visible = _advancedView
        LoadPlotCfg.Visible = _advancedView
        EditPapersButton.Visible = _advancedView
        Dim key = New RegistryHelper("PlotMan")
        If _advancedView Then
            key.SetProductSetting("AdvancedView", "")
        Else
            key.DeleteProductSetting("AdvancedView")
        End If
    End Sub

    ''' <summary>
    ''' Controls whether QualityCombo gets the custom-quality entry at the end of its list.
    ''' </summary>
    Private CustomQualityInCombo As Boolean = False

    ''' <summary>
    ''' Normalises the unit on leaving the box: "600dpi" and "600" both become "600 dpi". An empty
    ''' text stays empty; the number itself is checked only by QualityCombo_TextChanged.
    ''' </summary>
    Private Sub QualityCombo_LostFocus(sender As Object, e As EventArgs) Handles QualityCombo.LostFocus
        Dim currqual As String = QualityCombo.Text
        If currqual.EndsWith(" dpi") Then
            currqual = currqual.Substring(0, currqual.Length - 4)
        ElseIf currqual.EndsWith("dpi") Then
            currqual = currqual.Substring(0, currqual.Length - 3)
        End If
        If currqual.Length > 0 Then QualityCombo.Text = currqual & " dpi"
    End Sub

    Private Sub QualityCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles QualityCombo.SelectedIndexChanged
        ' Picking the custom entry switches the selection back to index 0, then asks until it gets
        ' an integer or an empty answer (Cancel returns an empty string). For example, "450dpi" is
        ' stripped to "450", parsed and stored as "450 dpi".
        If CustomQualityInCombo And QualityCombo.SelectedIndex = QualityCombo.Items.Count - 1 Then
            QualityCombo.SelectedIndex = 0
            Dim custom As String = Nothing
            While IsNothing(custom)
                Dim res = Messages.ResourceManager
                Dim answer As String = InputBox(res.GetString("CustomQualityMsg", mp.Culture), res.GetString("CustomQualityTitle", mp.Culture), "500")
                If answer.Length = 0 Then Exit While
                If answer.EndsWith(" dpi") Then
                    answer = answer.Substring(0, answer.Length - 4)
                ElseIf answer.EndsWith("dpi") Then
                    answer = answer.Substring(0, answer.Length - 3)
                End If
                Try
                    Integer.Parse(answer)
                    custom = answer & " dpi"
                Catch ex As Exception
                    MsgBox(res.GetString("MustEnterInteger", mp.Culture), MsgBoxStyle.Exclamation, "PlotMan")
                End Try

            End While
            If Not IsNothing(custom) AndAlso custom.Length > 0 Then
                QualityCombo.Text = custom
                ' Text is assigned both before and after SelectedIndex = -1, because clearing the
                ' selection clears the displayed text.
                QualityCombo.SelectedIndex = -1
                QualityCombo.DroppedDown = False
                QualityCombo.Text = custom
                QualityCombo.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Colours the box as the user types: "600 dpi" stays white, and "60x dpi" turns light pink
    ''' because Integer.Parse fails.
    ''' </summary>
    Private Sub QualityCombo_TextChanged(sender As Object, e As EventArgs) Handles QualityCombo.TextChanged
        Dim currqual As String = QualityCombo.Text
        If currqual.EndsWith(" dpi") Then
            currqual = currqual.Substring(0, currqual.Length - 4)
        ElseIf currqual.EndsWith("dpi") Then
            currqual = currqual.Substring(0, currqual.Length - 3)
        End If
        Try
            Integer.Parse(currqual)
            QualityCombo.BackColor = System.Drawing.Color.White
        Catch ex As Exception
            QualityCombo.BackColor = System.Drawing.Color.LightPink
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current paper pairs, block text and quality into every selected row. pd is a
    ''' copy, so later in-place edits of paperData by PaperPlotStyleSelectionChanged do not reach
    ''' the rows.
    ''' </summary>
    Private Sub ApplyPlotCfg_Click(sender As Object, e As EventArgs) Handles ApplyPlotCfg.Click
        Dim pd As New Dictionary(Of String, String)(Me.paperData)
        Dim str As String = ""
        For Each p In pd.Keys
            str &= String.Format("{0} ({1}), ", p, pd(p))
        Next
        str = str.Substring(0, str.Length - 2)
        Dim bk As String = Me.BlocksCheckCombo.Text
        Dim ql As String = Me.QualityCombo.Text

        For Each strow As DataGridViewRow In DataGridView1.SelectedRows
            strow.Cells(Me.FilePlotCfg.Name).Value = pd
            strow.Cells(Me.FilePlotCfgTxt.Name).Value = str
            strow.Cells(Me.FileBlockNames.Name).Value = bk
            strow.Cells(Me.FilePDFQuality.Name).Value = ql
        Next
    End Sub

    ''' <summary>
    ''' Loads the stored settings of the first selected row back into the controls; a row with no
    ''' stored dictionary is ignored. Block check states are rebuilt by splitting the stored text on
    ''' ", ", and CheckBoxItems(0) is checked only when no item matched.
    ''' </summary>
    Private Sub LoadPlotCfg_Click(sender As Object, e As EventArgs) Handles LoadPlotCfg.Click
        If DataGridView1.SelectedRows.Count > 0 Then
            Dim strow As DataGridViewRow = DataGridView1.SelectedRows.Item(0)
            If Not IsNothing(strow.Cells(Me.FilePlotCfg.Name).Value) Then
                Me.ShowPaperData(strow.Cells(Me.FilePlotCfg.Name).Value)
                Me.QualityCombo.Text = strow.Cells(Me.FilePDFQuality.Name).Value
                Me.BlocksCheckCombo.Text = strow.Cells(Me.FileBlockNames.Name).Value
                Dim sels() As String = Me.BlocksCheckCombo.Text.Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries)
                Dim noneChecked As Boolean = True
                For Each citem As PresentationControls.CheckBoxComboBoxItem In Me.BlocksCheckCombo.CheckBoxItems
                    citem.Checked = sels.Contains(citem.Text)
                    If citem.Checked Then noneChecked = False
                Next
                Me.BlocksCheckCombo.CheckBoxItems(0).Checked = noneChecked
            End If
        End If
    End Sub

    Private Sub EditPapersButton_Click(sender As Object, e As EventArgs) Handles EditPapersButton.Click
        Dim pap As New PlotManPaperInfo()
        pap.StartPosition = FormStartPosition.CenterParent
        pap.Culture = mp.Culture
        pap.ShowDialog()
        ' Reloads papers only when the dialog reports a change. The PMP cache is kept, so only the
        ' saved custom papers differ.
        If pap.WasChanged Then
            updatePaper()
        End If
    End Sub

    ''' <summary>
    ''' Searches the ctbpath folders in order for the selected style file and opens the first match
    ''' through its shell association. No match does nothing, and WaitForInputIdle blocks the form
    ''' until the editor accepts input.
    ''' </summary>
    Private Sub EditCTBPic_Click(sender As Object, e As EventArgs) Handles EditCTBPic.Click
        If PlotStylesCombo.SelectedIndex < 0 Then Return
        Dim ctbeditor As String = Nothing
        Dim selectedPlotStyle As String = PlotStylesCombo.Items(PlotStylesCombo.SelectedIndex)
        For Each ctbpath In mp.mPlotConfig.ctbpath()
            If File.Exists(System.IO.Path.Combine(ctbpath, selectedPlotStyle)) Then
                ctbeditor = ctbpath
                Exit For
            End If
        Next
        If IsNothing(ctbeditor) Then Return

        ctbeditor = System.IO.Path.Combine(ctbeditor, selectedPlotStyle)
        Dim startinfo As New ProcessStartInfo(ctbeditor)
        startinfo.UseShellExecute = True
        Dim proc As Process = Process.Start(startinfo)
        proc.WaitForInputIdle()
    End Sub

    Private Sub UseTransparencyMenuItem_Click(sender As Object, e As EventArgs) Handles UseTransparencyMenuItem.Click
        UseTransparencyMenuItem.Checked = Not UseTransparencyMenuItem.Checked
        ' Turning transparency on after Arabic text was found shows the notice and turns on Arabic
        ' preprocessing.
        If UseTransparencyMenuItem.Checked And ArabicDetected Then
            notifyArabicAndTransparency()
        End If
    End Sub

    Private Sub UseLineWeightMenuItem_Click(sender As Object, e As EventArgs) Handles UseLineWeightMenuItem.Click
        UseLineWeightMenuItem.Checked = Not UseLineWeightMenuItem.Checked
    End Sub

    Private Sub UsePlotStylesMenuItem_Click(sender As Object, e As EventArgs) Handles UsePlotStylesMenuItem.Click
        UsePlotStylesMenuItem.Checked = Not UsePlotStylesMenuItem.Checked
        ' The plot style combo is usable only while plot styles are turned on.
        If UsePlotStylesMenuItem.Checked Then
            PlotStylesCombo.Enabled = True
        Else
            PlotStylesCombo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the relative documentation path through UserStatus.Status.OpenUrl. The constructor
    ''' also calls it when the stored version differs.
    ''' </summary>
    Private Sub getDocumentation()
        UserStatus.Status.OpenUrl("/en/PlotMan/docs/")
    End Sub
    Private Sub UserHandbookToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserHandbookToolStripMenuItem.Click
        getDocumentation()
    End Sub

    Private Sub FeedbackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FeedbackToolStripMenuItem.Click
        AutocadCommands.gatherFeedback()
    End Sub

    Private Sub DisableFramesMenuItem_Click(sender As Object, e As EventArgs) Handles DisableFramesMenuItem.Click
        DisableFramesMenuItem.Checked = Not DisableFramesMenuItem.Checked
    End Sub

    Private Sub SHXCommentsMenuItem_Click(sender As Object, e As EventArgs) Handles SHXCommentsMenuItem.Click
        ' Unlike the other menu flags, which feedPlotMan reads at plot time, this state is written
        ' to the config at once.
        If Not SHXCommentsMenuItem.Enabled Then Return
        SHXCommentsMenuItem.Checked = Not SHXCommentsMenuItem.Checked
        If SHXCommentsMenuItem.Checked Then
            mp.mPlotConfig.SHXComments = SHXAsComments.Active
        Else
            mp.mPlotConfig.SHXComments = SHXAsComments.AvailableNotActive
        End If
    End Sub

    Private Sub PreprocessArabicMenuItem_Click(sender As Object, e As EventArgs) Handles PreprocessArabicMenuItem.Click
        PreprocessArabicMenuItem.Checked = Not PreprocessArabicMenuItem.Checked
    End Sub

    Private Sub AboutBrimetoMenuItem_Click(sender As Object, e As EventArgs) Handles AboutBrimetoMenuItem.Click
        ' Opens the vendor's page in the default browser through shell execute.
        Dim startinfo As New ProcessStartInfo("https://vendor.example")
        startinfo.UseShellExecute = True
        Process.Start(startinfo)
    End Sub
End Class
