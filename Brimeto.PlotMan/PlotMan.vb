' Batch-plots a list of drawings to PDF through the AutoCAD publish engine and then puts the
' resulting files in place. The public process entry point forces foreground plotting and walks
' each document, turning it into sheets: either its layouts or its framing block references. For
' each sheet it plots one temporary PDF per configured paper into a randomly named temp folder
' near the target. Each temporary part is recorded in createdPDFs under its final output path,
' with the visible title as the first entry. Once all documents are done, placeCreatedPDFs merges
' or moves those parts into place and removes the temp folders. Progress and cancellation go
' through the ILongProcess events and a shared flag that is checked between documents, sheets and
' papers.
Imports System.Globalization
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.PlottingServices
Imports Brimeto.Utils
Imports Microsoft.Win32
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports IO = System.IO
Imports System.IO
Imports Brimeto.ProcessProgress
Imports Brimeto.PlotMan.res

''' <summary>
''' Holds batch-wide state across calls: the configuration, the document queue, the progress
''' counters, the cancel flag and the createdPDFs map. Only one batch should run per instance at a
''' time.
''' </summary>
Public Class PlotMan
    Implements ILongProcess

    ' Properties
    Public Property Culture As CultureInfo

    Private _gui As IProcessProgressGUI
    Public Property gui() As IProcessProgressGUI
        Get
            Return _gui
        End Get
        Set(ByVal value As IProcessProgressGUI)
            _gui = value
        End Set
    End Property

    Private _mPlotConfig As PlotManConfig = Nothing
    ''' <summary>
    ''' Lazily creates a default configuration if none was set, so callers never get Nothing from
    ''' the getter. Setting it to Nothing just causes a new default to be built on the next read.
    ''' </summary>
    Public Property mPlotConfig() As PlotManConfig
        Get
            If _mPlotConfig Is Nothing Then
                _mPlotConfig = New PlotManConfig
            End If
            Return _mPlotConfig
        End Get
        Set(ByVal value As PlotManConfig)
            _mPlotConfig = value
        End Set
    End Property

    Private _documents As List(Of PlotManDocument)
    Public Property documents() As List(Of PlotManDocument)
        Get
            Return _documents
        End Get
        Set(ByVal value As List(Of PlotManDocument))
            _documents = value
        End Set
    End Property

    ' Methods
    Public Sub addDocument(ByVal value As PlotManDocument)
        ' Relies on _documents having been created by a constructor; replacing the list through
        ' the documents property with Nothing would make this throw.
        _documents.Add(value)
    End Sub

    Public Sub addDocuments(ByVal value As List(Of PlotManDocument))
        For Each doc As PlotManDocument In value
            _documents.Add(doc)
        Next
    End Sub

    Public Sub New()
        _mPlotConfig = New PlotManConfig()
        _documents = New List(Of PlotManDocument)
    End Sub

    Public Sub New(ByVal config As PlotManConfig)
        _mPlotConfig = config
        _documents = New List(Of PlotManDocument)
    End Sub

    ''' <summary>
    ''' Returns a two-item list: the full target PDF path first, then the name shown to the user and
    ''' used as the PDF title. For example, FilePerSheet with document "A", layout "L1",
    ''' plottedSheets 0 and docSheets 3 gives targetPath\A_L1_1.pdf and "A (1/3 -L1)". SingleFile
    ''' sends every sheet of every document to the same configured file, so all their parts end up
    ''' merged under one createdPDFs key.
    ''' </summary>
    Public Function getPlotFileInfo(ByVal acDocBaseName As String, ByVal layoutName As String, ByVal plottedSheets As Integer, ByVal docSheets As Integer) As List(Of String)

        Dim visibleFileName As String = String.Empty
        Dim targetFileName As String = String.Empty

        If mPlotConfig.configType = PlotManConfigType.SingleFile Then
            visibleFileName = "Multiple files"
            targetFileName = mPlotConfig.targetFileName
        Else
            targetFileName = acDocBaseName
            visibleFileName = acDocBaseName
            If mPlotConfig.configType = PlotManConfigType.FilePerSheet Then
                ' plottedSheets is zero-based, so it is shown and appended as plottedSheets + 1.
                visibleFileName = visibleFileName & " (" & (plottedSheets + 1).ToString() & "/" & docSheets.ToString() & " -" & layoutName & ")"
                targetFileName = targetFileName & "_" & layoutName & "_" & (plottedSheets + 1).ToString()
            End If
        End If
        targetFileName = targetFileName & ".pdf"
        targetFileName = IO.Path.Combine(mPlotConfig.targetPath, targetFileName)
        Dim plotFileInfo As New List(Of String)
        plotFileInfo.Add(targetFileName)
        plotFileInfo.Add(visibleFileName)
        Return plotFileInfo
    End Function

    ''' <summary>
    ''' Processes one drawing: it opens the drawing, collects its sheets in the configured order,
    ''' applies environment overrides, plots each sheet and then closes the drawing. It resets
    ''' _current_sheet, so the subprocess progress counts papers plotted within this document only.
    ''' </summary>
    Private Sub process(ByVal mpdoc As PlotManDocument)
        Dim rm = Messages.ResourceManager
        _current_document += 1
        _current_sheet = 0

        Dim progressArgs As New ProcessProgressEventArgs()
        progressArgs.ProgressMessage = mpdoc.GetFileNameWithoutExtension
        progressArgs.ProgressValue = _current_document
        RaiseEvent ProcessProgress(Me, progressArgs)

        Dim subprocessArgs As New SubprocessStartEventArgs()

        subprocessArgs.SubprocessMessage = $"*{rm.GetString("Opening", Culture)}*"
        RaiseEvent SubprocessStarted(Me, subprocessArgs)

        ' A cancel is honoured before the drawing is opened, so a cancelled batch skips the
        ' remaining documents without the cost of opening them.
        If WasCancelled() Then
            mpdoc.newMsg(
                $"*{rm.GetString("Cancelled", Culture)}*"
            )
            Return
        End If
        Dim acDoc = mpdoc.getDocument()

        If IsNothing(acDoc) Then
            mpdoc.newMsg(
                $"*{rm.GetString("CouldnotOpenDrawing", Culture)}*"
            )
            Return
        End If

        ' Copies the document's plot settings into the shared configuration; the sheet-level
        ' process and GeneratePlotInfo read paper data, styles and flags from there.
        mPlotConfig.PlotSettings = mpdoc.PlotSettings

        Dim sheets As New List(Of PlotManSheet)
        ' When zoomExtentsPlot is True, each non-erased layout becomes a sheet; otherwise the
        ' sheets are the block references matched by name.
        If mPlotConfig.zoomExtentsPlot Then 'Plot defined areas (zoomExtentsPlot disabled)
            Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim acLayoutDict = TryCast(tr.GetObject(acDoc.Database.LayoutDictionaryId, OpenMode.ForRead, False), DBDictionary)
                Dim sortedTabOrderDict As New SortedDictionary(Of Integer, PlotManSheet)
                Dim sortedLayoutDict As New SortedDictionary(Of String, PlotManSheet)
                For Each objEntry As DictionaryEntry In acLayoutDict
                    Dim acLayout As Layout = CType(tr.GetObject(CType(objEntry.Value, ObjectId), OpenMode.ForRead), Layout)
                    If Not acLayout.IsErased AndAlso Not acLayout.IsDisposed Then
                        Dim s As New PlotManSheet(acLayout, mpdoc)
                        ' SortedDictionary.Add throws on a duplicate key, so two layouts with the
                        ' same tab order or name would abort this document.
                        sortedTabOrderDict.Add(acLayout.TabOrder, s)
                        sortedLayoutDict.Add(acLayout.LayoutName, s)
                    End If
                Next

                ' orderMode 0 sorts by layout name using the default string comparer; any other
                ' value uses tab order.
                If mPlotConfig.orderMode = 0 Then
                    For Each s As PlotManSheet In sortedLayoutDict.Values
                        sheets.Add(s)
                    Next
                Else
                    For Each s As PlotManSheet In sortedTabOrderDict.Values
                        sheets.Add(s)
                    Next
                End If
            End Using
            If mPlotConfig.invertOrder Then
                sheets.Reverse()
            End If
        Else
            ' The block-reference path gets its ordering and inversion from GetBlocksByNames
            ' itself, so no Reverse is applied here.
            Dim acBlkRefs As List(Of BlockReference) = GetTargetedBlocks(acDoc)
            For Each acBlkRef As BlockReference In acBlkRefs
                sheets.Add(New PlotManSheet(acBlkRef, mpdoc))
            Next
        End If

        Using objTrans As Transaction = acDoc.TransactionManager.StartTransaction()
            mpdoc.OverrideEnvironment(mPlotConfig)
            If mPlotConfig.PlotSettings.PreprocessArabic Then
                ArabicDWG.ConvertToFormB(acDoc)
            End If
            Dim layoutName = LayoutManager.Current.CurrentLayout
            ' Each sheet is plotted once per paper, so the total is sheets × papers; for example 3
            ' sheets and 2 papers give a maximum of 6.
            subprocessArgs.ProgressMaxValue = sheets.Count * mPlotConfig.PlotSettings.PaperData.Keys.Count()
            subprocessArgs.SubprocessMessage = $"*{rm.GetString("Opened", Culture)}*"
            RaiseEvent SubprocessStarted(Me, subprocessArgs)

            If sheets.Count = 0 Then
                mpdoc.newMsg(
                    rm.GetString("FrameNotFound", Culture)
                )
            End If

            mpdoc.SheetCount = sheets.Count
            Dim sheet_index = 0 ' Used to calculate plotFileInfo.
            ' Each sheet has its own error handling, so one failing layout is reported on the
            ' document and the loop goes on to the next sheet.
            For Each current_sheet In sheets
                Try
                    Dim sheetLayoutName As String = current_sheet.layout.LayoutName
                    Dim cancelled As Boolean = False
                    Try
                        ' The sheet-level call returns True when all papers were plotted and False
                        ' when it stopped after seeing a cancel, despite the variable's name.
                        cancelled = process(current_sheet, getPlotFileInfo(mpdoc.GetFileNameWithoutExtension, sheetLayoutName, sheet_index, sheets.Count))
                    Catch ex As Exception
                        mpdoc.newMsg($"Error in Layout '{sheetLayoutName}': {ex.Message}")
                    End Try
                    ' The cancel check runs only when the sheet call returned False or threw; a
                    ' True result moves straight on to the next sheet.
                    If Not cancelled Then
                        If WasCancelled() Then
                            mpdoc.newMsg(
                                $"*{rm.GetString("Cancelled", Culture)}*"
                            )
                            current_sheet.release()
                            ' Exit For skips the release at the end of the loop body, which is why
                            ' the sheet is released just above.
                            Exit For
                        End If
                    End If
                Catch e As Exception
                    mpdoc.newMsg($"Error in Layout '{layoutName}': {e.Message}")
                End Try
                current_sheet.release()
                sheet_index += 1
            Next
            ' Documents taken from an open drawing get their environment restored and the
            ' transaction aborted, which discards changes such as the Arabic conversion. Drawings
            ' opened from file keep their changes through Commit.
            If mpdoc.FromDocument Then
                mpdoc.RestoreEnvironment()
                objTrans.Abort()
            Else
                objTrans.Commit()
            End If
        End Using ' acTrans
        acDoc = Nothing
        mpdoc.releaseDocument()
        RaiseEvent SubprocessFinished(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Plots one sheet once per paper in PaperData, each time to its own temporary PDF, and
    ''' registers each part in createdPDFs. It returns False if a cancel is seen after a paper,
    ''' leaving the remaining papers unplotted. Errors are rethrown to the per-sheet handler.
    ''' </summary>
    Private Function process(ByVal sheet As PlotManSheet, ByVal plotFileInfo As List(Of String)) As Boolean
        Dim thisLayout = sheet.layout
        Console.WriteLine($"Processing {thisLayout.LayoutName}.")

        Dim layoutName As String
        layoutName = If(thisLayout.ModelType, "Model", thisLayout.LayoutName)

        Dim progressArgs As New ProcessProgressEventArgs()
        progressArgs.ProgressMessage = layoutName
        For Each paperName In mPlotConfig.PlotSettings.PaperData.Keys
            _current_sheet += 1
            progressArgs.ProgressValue = _current_sheet

            RaiseEvent SubprocessProgress(Me, progressArgs)


            Dim visibleFileName As String = plotFileInfo.Last()
            Dim outputFile As String
            Dim targetFile As String
            Try
                ' With several papers, each paper gets its own output subfolder, for example
                ' targetPath\A3\A.pdf. Its temp part goes to targetPath\<tmp>\A3\A_n.pdf.
                If mPlotConfig.PlotSettings.PaperData.Keys.Count > 1 Then
                    outputFile = Path.Combine(IO.Path.GetDirectoryName(plotFileInfo.First()), paperName, IO.Path.GetFileName(plotFileInfo.First()))
                    targetFile = GetTmpFileName(outputFile, paperName)
                Else
                    outputFile = plotFileInfo.First()
                    targetFile = GetTmpFileName(outputFile)
                End If

            Catch ex As Exception
                Throw
            End Try

            Try
                ' The PaperData value for this paper is passed as the plot style sheet name.
                Dim plotInfo As PlotInfo = GeneratePlotInfo(thisLayout, sheet.extents, sheet.origin, paperName, mPlotConfig.PlotSettings.PaperData(paperName), mPlotConfig.PlotSettings)
                Using plotEngine As PlotEngine = PlotFactory.CreatePublishEngine()
                    ' If no engine is returned, nothing is plotted and the missing-file check
                    ' below raises the error.
                    If Not IsNothing(plotEngine) Then
                        plotEngine.BeginPlot(Nothing, Nothing)
                        plotEngine.BeginDocument(plotInfo, visibleFileName, Nothing, 1, True, targetFile) ' Can't be set on PlotSettingsValidator
                        Dim pageInfo As New PlotPageInfo()
                        plotEngine.BeginPage(pageInfo, plotInfo, True, Nothing)

                        Try
                            plotEngine.BeginGenerateGraphics(Nothing)
                            plotEngine.EndGenerateGraphics(Nothing)
                            plotEngine.EndPage(Nothing)

                        Catch ex As Exception
                            Try
                                plotEngine.EndPage(Nothing)
                            Catch
                                'Nothing to do here, since from the original exception we already know the
                                'page was not generated properly.
                            End Try
                            Throw 'Give it to the next catch.
                        End Try

                        plotEngine.EndDocument(Nothing)

                        plotEngine.EndPlot(Nothing)
                    End If
                End Using

                ' The first part for an output path starts its list with the visible name, which
                ' placeCreatedPDFs later uses as the PDF title. Further parts are appended after
                ' it.
                If File.Exists(targetFile) Then
                    If Not createdPDFs.ContainsKey(outputFile) Then
                        createdPDFs.Add(outputFile, New List(Of String))
                        createdPDFs(outputFile).Add(visibleFileName)
                    End If
                    createdPDFs(outputFile).Add(targetFile)
                Else
                    Throw New Exception("Couldn't create PDF.")
                End If

            Catch ex As Exception
                Throw
            End Try

            If WasCancelled() Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Maps each final output path to a list whose first item is the PDF title and whose later
    ''' items are temporary part files, in plotting order.
    ''' </summary>
    Private createdPDFs As Dictionary(Of String, List(Of String))


    ''' <summary>
    ''' Random temp folder name, created once and reused for the lifetime of this instance.
    ''' </summary>
    Private tmpDirectory As String

    'Main method to process everything
    Public Sub process()
        ' BACKGROUNDPLOT is forced to 0 so plotting completes before File.Exists checks the
        ' output. The Finally block below restores the user's value even when an error occurs.
        Dim backgroundPlot As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("BACKGROUNDPLOT"))
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("BACKGROUNDPLOT", 0)

        Try
            ' Plotting starts only when no other plot is in progress; otherwise the user gets an
            ' alert and nothing runs.
            If PlotFactory.ProcessPlotState = ProcessPlotState.NotPlotting Then
                ' The main window is hidden for the batch and shown again in the inner Finally.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Visible = False

                Try
                    ' A cancel holds for its own batch only.
                    _cancelled = False
                    Using indicator = New ProgressIndicator(Me, gui)
                        gui.ProgressIndicator = indicator
                        Dim startArgs As New ProcessStartEventArgs()
                        startArgs.ProgressMaxValue = _documents.Count
                        startArgs.WindowTitle = "PlotMan Progress"
                        startArgs.ProcessMessage = "Inactivo"
                        RaiseEvent ProcessStarted(Me, startArgs)
                        _current_document = 0
                        _current_sheet = 0

                        createdPDFs = New Dictionary(Of String, List(Of String))
                        ' Each document is isolated: an exception is recorded on it and its
                        ' drawing release is still attempted, so the batch goes on.
                        For Each mpdoc In _documents
                            Try
                                process(mpdoc)
                            Catch ex As Exception
                                mpdoc.newMsg($"Error in document: {ex.Message}")
                                Try
                                    mpdoc.releaseDocument()
                                Catch
                                End Try
                            End Try
                        Next
                        ' PDFs are only moved or merged into their final place after all documents
                        ' are processed, because parts for one output can come from several
                        ' documents.
                        placeCreatedPDFs()
                        gui.ProgressIndicator = Nothing
                    End Using
                Finally
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Visible = True
                End Try
            Else
                Dim rm = Brimeto.PlotMan.res.Messages.ResourceManager
                Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog(rm.GetString("CantPlotMaybeBackground", Culture))
            End If
        Finally
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("BACKGROUNDPLOT", backgroundPlot)
        End Try
    End Sub

    Private Sub placeCreatedPDF(dest As String, origin As String)
    End Sub

    ''' <summary>
    ''' For each output path it clears any existing file, ensures the folder exists, then either
    ''' merges several parts or moves the single part. Afterwards it tries to remove the temp
    ''' folders and resets the map.
    ''' </summary>
    Private Sub placeCreatedPDFs()

        For Each key As String In createdPDFs.Keys
            Dim dest As String = key
            'First of all, delete any existing file.
            If File.Exists(dest) Then
                Dim i As Integer = 0
                ' Up to 10 attempts are made; each failed delete appends ".pdf" to the
                ' destination. For example, if x.pdf is locked, the next attempt targets
                ' x.pdf.pdf. After 10 failures the output is skipped and its temp parts are left
                ' behind.
                While i < 10
                    Try
                        File.Delete(dest)
                        Exit While
                    Catch
                        'This sucks badly, but right now under WTS the process hangs here waiting for the unlock of the file.
                        'The app won't hang... but neither will the user (at least when all this is done in backgrounfplot 1.
                        dest += ".pdf"
                    End Try
                    i += 1
                End While
                If i = 10 Then Continue For
            End If

            ' Next, check parent directory exists
            If Not Directory.Exists(Path.GetDirectoryName(dest)) Then
                Try
                    Directory.CreateDirectory(Path.GetDirectoryName(dest))
                Catch e As Exception
                End Try
            End If

            ' More than two entries means a title plus at least two parts, so the pages are
            ' concatenated in plotting order into a new document.
            If createdPDFs(key).Count > 2 Then
                Dim destDoc As New PdfDocument()
                destDoc.Info.Title = createdPDFs(key).First()
                ' The range starts at index 1 to skip the title entry.
                For Each origin As String In createdPDFs(key).GetRange(1, createdPDFs(key).Count() - 1)
                    ' An unreadable part is skipped silently, and its temp file is only deleted
                    ' after its pages were imported.
                    Try
                        Using origDoc As PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(origin, PdfDocumentOpenMode.Import)
                            For Each page As PdfPage In origDoc.Pages
                                destDoc.AddPage(page)
                            Next
                            origDoc.Close()
                        End Using
                        Try
                            File.Delete(origin)
                        Catch ex As Exception

                        End Try
                    Catch
                    End Try
                Next
                ' The merged file is only written when at least one page was imported.
                If destDoc.PageCount > 0 Then
                    destDoc.Save(dest)
                    destDoc.Close()
                End If
            Else
                ' Exactly two entries means a title plus a single part, which is moved rather than
                ' re-saved.
                If createdPDFs(key).Count = 2 Then
                    File.Move(createdPDFs(key)(1), dest)
                End If
                Try
                    File.Delete(createdPDFs(key)(1))
                Catch ex As Exception

                End Try
            End If


            Try
                ' The non-recursive Directory.Delete fails on non-empty folders, so each folder is
                ' removed only once it is empty. With several papers the first call removes the
                ' paper folder and the second removes the temp folder; failures are ignored.
                Directory.Delete(Path.GetDirectoryName(createdPDFs(key)(1)))
                Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(createdPDFs(key)(1))))
            Catch ex As Exception

            End Try
        Next
        createdPDFs = New Dictionary(Of String, List(Of String))
    End Sub

    Private Function GetTargetedBlocks(acDoc As Autodesk.AutoCAD.ApplicationServices.Document) As List(Of BlockReference)
        Return Brimeto.PlotMan.DWGFileInfo.GetBlocksByNames(acDoc, mPlotConfig.PlotSettings.BlockNames, mPlotConfig.orderMode, mPlotConfig.invertOrder)
    End Function

    ''' <summary>
    ''' Lists the plot style sheet names the current validator knows, in its order.
    ''' </summary>
    Public Shared Function GetPlotStyles() As List(Of String)
        Dim plotStyles As New List(Of String)()
        Dim pltVal As PlotSettingsValidator = PlotSettingsValidator.Current
        Dim stylesEnumerator = pltVal.GetPlotStyleSheetList().GetEnumerator()
        While stylesEnumerator.MoveNext()
            Dim style As String = stylesEnumerator.Current
            plotStyles.Add(style)
        End While
        Return plotStyles
    End Function

    Public Shared Function GetPlotDevices() As List(Of String)
        Dim plotDevices As New List(Of String)()
        Dim pltVal As PlotSettingsValidator = PlotSettingsValidator.Current
        Dim devicesEnumerator = pltVal.GetPlotDeviceList().GetEnumerator()
        While devicesEnumerator.MoveNext()
            Dim device As String = devicesEnumerator.Current
            plotDevices.Add(device)
        End While
        Return plotDevices
    End Function

    ''' <summary>
    ''' Returns the localized media names offered by the configured device. If the device cannot be
    ''' set, support files are regenerated and the attempt is repeated once. A second failure is
    ''' replaced by a diagnostic exception that wraps the first error.
    ''' </summary>
    Public Function GetPapers() As List(Of String)
        Dim papers As New List(Of String)()
        Dim pltVal As PlotSettingsValidator = PlotSettingsValidator.Current
        Dim plotSettings As New PlotSettings(True)
        Dim invalidPC3 As Exception
        Try
            pltVal.SetPlotConfigurationName(plotSettings, mPlotConfig.device, Nothing)
            pltVal.RefreshLists(plotSettings)
        Catch err As System.Exception
            invalidPC3 = err
            _mPlotConfig.ensureSupportFiles(True)
            Try
                pltVal = PlotSettingsValidator.Current
                plotSettings = New PlotSettings(True)
                pltVal.SetPlotConfigurationName(plotSettings, mPlotConfig.device, Nothing)
                pltVal.RefreshLists(plotSettings)
            Catch
                Throw GatherMoreInfo(invalidPC3)
            End Try
        End Try

        Dim mediaListEnumerator = pltVal.GetCanonicalMediaNameList(plotSettings).GetEnumerator()
        While mediaListEnumerator.MoveNext()
            Dim paper As String = mediaListEnumerator.Current
            papers.Add(pltVal.GetLocaleMediaName(plotSettings, paper))
        End While
        Return papers
    End Function

    ''' <summary>
    ''' Builds a report containing the device name, the file listings of the PC3 and PMP folders and
    ''' the base64 content of the two support files. The original exception is kept as the inner
    ''' exception.
    ''' </summary>
    Private Function GatherMoreInfo(exception As Exception) As Exception
        Dim sb As New IO.StringWriter()
        sb.WriteLine("A special migration to a newer AutoCAD version took place")
        sb.WriteLine("Please restart AutoCAD and try again.")
        sb.WriteLine()
        sb.WriteLine("If the problem persists, do not hesitate to send this report.")
        sb.WriteLine()
        sb.WriteLine("Error happened trying to set up device: {0}", mPlotConfig.device)
        sb.WriteLine()

        DumpDir(sb, "PC3 Path", mPlotConfig.pc3path())
        DumpDir(sb, "PMP Path", mPlotConfig.pmppath())
        sb.WriteLine()

        DumpFile(sb, "Plot device", mPlotConfig.PlotManpc3())

        DumpFile(sb, "Paper definitions", mPlotConfig.PlotManpmp())

        Return New Exception(sb.ToString(), exception)

    End Function


    Private Sub DumpDir(ByRef sb As IO.StringWriter, message As String, path As String)
        sb.WriteLine("***** BEGIN: {0} *****", message)
        If Directory.Exists(path) Then
            Dim files As String() = Directory.GetFiles(path, "*", SearchOption.AllDirectories)
            For Each file As String In files
                sb.WriteLine(file)
            Next
        Else
            sb.WriteLine("ERROR: Could not read {0}", path)
        End If
        sb.WriteLine("***** END: {0} *****", message)
        sb.WriteLine()
    End Sub


    Private Sub DumpFile(ByRef sb As IO.StringWriter, message As String, path As String)
        sb.WriteLine("***** BEGIN: {0} *****", message)
        If File.Exists(path) Then
            ' The file is embedded as base64 so its binary content survives in a plain-text
            ' report.
            sb.WriteLine(Convert.ToBase64String(File.ReadAllBytes(path)))
        Else
            sb.WriteLine("ERROR: Could not read {0}", path)
        End If
        sb.WriteLine("***** END: {0} *****", message)
        sb.WriteLine()
    End Sub


    ''' <summary>
    ''' Builds an override PlotInfo for one layout and paper, starting from the layout's own
    ''' settings. It sets rotation, area, 1:1 centred scale, device, media and style sheet, then
    ''' validates it. It throws if the requested paper is not in the device's media list.
    ''' </summary>
    Public Function GeneratePlotInfo(acLayout As Layout, box2d As Extents2d, plotOrigin As Point2d, paper As String, plotStyle As String, mpSettings As PlotManSettings) As PlotInfo
        Dim pInfo As New PlotInfo()
        pInfo.Layout = acLayout.ObjectId

        Dim pSettings As New PlotSettings(acLayout.ModelType)
        pSettings.CopyFrom(acLayout)
        Dim pltVal As PlotSettingsValidator = PlotSettingsValidator.Current

        ' Acquire polyline extents and update window
        Dim imageIsWider As Boolean = (box2d.MaxPoint.X - box2d.MinPoint.X) > (box2d.MaxPoint.Y - box2d.MinPoint.Y)
        ' Wider-than-tall areas are rotated 90 degrees; for example a 420×297 window is rotated
        ' and a 297×420 one is not.
        If imageIsWider Then
            pltVal.SetPlotRotation(pSettings, PlotRotation.Degrees090)
        Else
            pltVal.SetPlotRotation(pSettings, PlotRotation.Degrees000)
        End If
        If (mPlotConfig.zoomExtentsPlot) Then ' Plot defined areas (zoomExtentsPlot disabled)
            pltVal.SetPlotType(pSettings, PlotType.Extents) ' Extents as View for DraftSight.
        Else
            pltVal.SetPlotOrigin(pSettings, plotOrigin)
            pltVal.SetPlotWindowArea(pSettings, box2d)
            pltVal.SetPlotType(pSettings, PlotType.Window)
        End If

        pltVal.SetStdScaleType(pSettings, StdScaleType.StdScale1To1)
        pltVal.SetPlotCentered(pSettings, True)
        pltVal.SetPlotConfigurationName(pSettings, mPlotConfig.device, Nothing)
        pltVal.RefreshLists(pSettings)

        Dim paperFound As Boolean = False
        'Check if we have a user-defined paper, and update the corresponding PC3 accordingly
        Dim userDefinedPaper As String = Nothing
        ' A registry entry under CustomPapers maps a paper name to a canonical definition. When
        ' that definition parses, it is written into the PMP as the user paper and the name
        ' "UserDefined" is used.
        Using customPapers As RegistryKey = New RegistryHelper("PlotMan").GetSettingKey("CustomPapers", False)
            If Not IsNothing(customPapers) AndAlso customPapers.GetValue(paper, "").Length > 0 Then
                userDefinedPaper = paper
                Dim definition As String = customPapers.GetValue(paper)
                Try
                    Dim pdef As PaperGeometry = PaperGeometry.FromCanonicalName(definition)
                    mPlotConfig.UpdatePMPUserPaper(pdef)
                    paper = "UserDefined"
                    paperFound = True
                Catch
                    ' Needs UserDefined paper...
                End Try
            End If
        End Using

        ' Three outcomes: a parsed custom paper becomes PaperPrefix + "UserDefined", an unparsable
        ' custom paper keeps its bare registry name, and any other paper becomes PaperPrefix +
        ' paper.
        If Not paperFound AndAlso Not userDefinedPaper Is Nothing Then
            paper = userDefinedPaper
        Else
            paper = PlotManSettings.PaperPrefix + paper
        End If

        paperFound = False
        ' Assumes everything but colours... Lets not skip our paper just because it has a different color
        ' based on the one in memory...
        Dim mediaListEnumerator = pltVal.GetCanonicalMediaNameList(pSettings).GetEnumerator()
        While mediaListEnumerator.MoveNext()
            Dim paperName As String = mediaListEnumerator.Current
            ' The product of the two comparisons is zero when either the canonical name or the
            ' localized name equals the paper, so either form matches.
            If paperName.CompareTo(paper) * pltVal.GetLocaleMediaName(pSettings, paperName).CompareTo(paper) = 0 Then
                pltVal.SetCanonicalMediaName(pSettings, paperName)
                paperFound = True
                Exit While
            End If
        End While

        If Not paperFound Then
            Throw New Exception(String.Format("Couldn't find paper '{0}' in the PMP", paper))
        End If

        pSettings.PlotPlotStyles = mpSettings.UsePlotStyles
        pSettings.PrintLineweights = mpSettings.UseLineWeights
        pSettings.PlotTransparency = mpSettings.UseTransparency

        pltVal.SetCurrentStyleSheet(pSettings, plotStyle)
        pInfo.OverrideSettings = pSettings

        Dim piValidator As New PlotInfoValidator()
        ' With MatchEnabled the validator may substitute a matching media; Validate throws if the
        ' settings cannot be made valid.
        piValidator.MediaMatchingPolicy = MatchingPolicy.MatchEnabled

        piValidator.Validate(pInfo)

        Return pInfo
    End Function

    ''' <summary>
    ''' Puts the part in &lt;dest folder&gt;\&lt;tmp&gt;\name_i.pdf. Here i is 1 for a new output
    ''' path, otherwise the list count + 1; because the list also holds the title, a second part
    ''' gets 3.
    ''' </summary>
    Private Function GetTmpFileName(dest As String) As String
        Dim i As Integer = 1
        If createdPDFs.ContainsKey(dest) Then
            i = createdPDFs(dest).Count + 1
        End If
        Dim new_dest As String = Path.Combine(Path.GetDirectoryName(dest), GetTmpDirectory())
        If Not Directory.Exists(new_dest) Then
            Directory.CreateDirectory(new_dest)
        End If
        new_dest = Path.Combine(new_dest, $"{Path.GetFileNameWithoutExtension(dest)}_{i}.pdf")
        Return new_dest
    End Function

    Private Function GetTmpDirectory()
        If String.IsNullOrWhiteSpace(tmpDirectory) Then
            tmpDirectory = $"_PlotMan_tmp_{randomStringGenerator(4)}"
        End If
        Return tmpDirectory
    End Function
    ''' <summary>
    ''' Same as the single-paper form, but it goes up two folders from dest (past the paper
    ''' subfolder) and nests the paper name under the temp folder.
    ''' </summary>
    Private Function GetTmpFileName(dest As String, paper As String) As String
        Dim i As Integer = 1
        If createdPDFs.ContainsKey(dest) Then
            i = createdPDFs(dest).Count + 1
        End If

        Dim new_dest As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(dest)), GetTmpDirectory())
        If Not Directory.Exists(new_dest) Then
            Directory.CreateDirectory(new_dest)
        End If
        new_dest = Path.Combine(new_dest, paper)
        If Not Directory.Exists(new_dest) Then
            Directory.CreateDirectory(new_dest)
        End If
        new_dest = Path.Combine(new_dest, $"{Path.GetFileNameWithoutExtension(dest)}_{i}.pdf")
        Return new_dest
    End Function

    ''' <summary>
    ''' The loop runs from 0 to size inclusive, so size 4 produces five characters. A new Random is
    ''' created on each call.
    ''' </summary>
    Private Function randomStringGenerator(size As Integer)
        Dim builder As New StringBuilder()
        Dim random As New Random()
        Dim ch As Char
        Dim chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz1234567890"
        For i As Integer = 0 To size
            ch = chars.Substring(random.Next(0, chars.Length), 1)
            builder.Append(ch)
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Progress counters: the document index across the batch and the paper-plot index within the
    ''' current document.
    ''' </summary>
    Private _current_document As Integer = 0
    Private _current_sheet As Integer = 0


#Region "Implementation of ILongProcess"


    ''' <summary>
    ''' Set by Cancel from the progress UI and cleared at the start of each batch; it is polled
    ''' between documents, sheets and papers rather than interrupting a plot in progress.
    ''' </summary>
    Private _cancelled As Boolean = False
    Public Sub Cancel() Implements ILongProcess.Cancel
        _cancelled = True
    End Sub

    Public Event ProcessCancelled As ProcessCancelledEventHandler Implements ILongProcess.ProcessCancelled

    Public Event ProcessFinished As ProcessFinishedEventHandler Implements ILongProcess.ProcessFinished

    Public Event ProcessProgress As ProcessProgressEventHandler Implements ILongProcess.ProcessProgress

    Public Event ProcessStarted As ProcessStartedEventHandler Implements ILongProcess.ProcessStarted

    Public Event SubprocessFinished As SubprocessFinishedEventHandler Implements ILongProcess.SubprocessFinished

    Public Event SubprocessProgress As ProcessProgressEventHandler Implements ILongProcess.SubprocessProgress

    Public Event SubprocessStarted As SubprocessStartedEventHandler Implements ILongProcess.SubprocessStarted

    Public Function WasCancelled() As Boolean Implements ILongProcess.WasCancelled
        Return _cancelled
    End Function
#End Region

End Class
