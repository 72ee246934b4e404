' Runs the PlotMan and MultiPlot AutoCAD commands as one plotting session. The session hooks
' exception and assembly-resolution handlers, restores the saved UI culture, shows the license
' check and preloads documents listed in a startup file. It then shows the configuration dialog
' and, on OK, processes the documents behind a modeless progress window, writes and opens a status
' log, and shows a results dialog. The shared CurDialog field tracks the open dialog so the
' exception handlers can close it. Each StartCmd call adds subscriptions that only EndCmd removes,
' either at the end of the command or from a handler.
Imports System.Windows
Imports System.Windows.Forms
Imports System.Globalization
Imports System.Threading

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports View = Brimeto.AuthAPI.View

Imports Brimeto.Utils
Imports Brimeto.AuthAPI


Public Class AutocadCommands
    ''' <summary>
    ''' Wraps the lease manager so the license check window can bind to it as its DataContext.
    ''' </summary>
    Class PlotManModel
        Public Property AppInfo As Brimeto.AuthAPI.LeaseManager
    End Class

    ''' <summary>
    ''' Replaced by GetSavedCulture at the start of each PlotMan command and written back to the
    ''' registry after the configuration dialog closes.
    ''' </summary>
    Private Shared Property _Culture As CultureInfo = CultureInfo.GetCultureInfo("es")
    Private Shared Property registryHelper As New RegistryHelper("PlotMan")
    ''' <summary>
    ''' Falls back to the current input language culture when the registry setting is missing or not
    ''' a valid culture name, because GetCultureInfo throws in those cases and the exception is
    ''' swallowed.
    ''' </summary>
    Private Shared Function GetSavedCulture() As CultureInfo
        Dim culture As CultureInfo = InputLanguage.CurrentInputLanguage.Culture
        Try
            Dim CultureStr As String = registryHelper.GetProductSetting("Culture")
            culture = CultureInfo.GetCultureInfo(CultureStr)
        Catch ex As System.Exception
            ' Just ignore it
        End Try
        Return culture
    End Function

    Private Shared Sub SetSavedCulture(Culture As CultureInfo)
        registryHelper.SetProductSetting("Culture", Culture.ToString)
    End Sub


    ''' <summary>
    ''' Created lazily on first access and then shared by the license window and the configuration
    ''' dialog for the rest of the AppDomain.
    ''' </summary>
    Public Shared ReadOnly Property Model As PlotManModel
        Get
            If IsNothing(_pmModel) Then
                _pmModel = New PlotManModel
                _pmModel.AppInfo = UserStatus.Status.LeaseManagerFromAssembly("PlotMan", System.Reflection.Assembly.GetExecutingAssembly, "<LICENSE_PUBLIC_KEY_JWK>", True)
            End If
            Return _pmModel
        End Get
    End Property


    Private Shared CurDialog As Form = Nothing
    Private Shared _pmModel As PlotManModel

    <CommandMethod("MultiPlot", "MultiPlot", "MultiPlot", CommandFlags.Session)>
    Public Shared Sub MultiPlotCmd()
        PlotManCmd()
    End Sub

    <CommandMethod("PlotMan", "PlotMan", "PlotMan", CommandFlags.Session)>
    Public Shared Sub PlotManCmd()

        ' Handlers are hooked first so that exceptions raised inside the dialogs below reach
        ' UnhandledException and UnhandledThreadException.
        StartCmd()
        _Culture = GetSavedCulture()
        Dim pm As PlotMan = New PlotMan()

        Dim dlgCheck As New View.LicenseCheckWindow With {
            .DataContext = Model
        }
        ShowModalWindow(dlgCheck)

        Dim appDataPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "ApplicationPlugins")

        ' The startup file holds one drawing path per line, and reading stops at the first blank
        ' line. Paths that no longer exist are skipped, and the file is deleted afterwards so its
        ' list applies to one run only.
        Dim tempFile As String = IO.Path.Combine(appDataPath, "PlotMan.bundle", "startupfile")
        Try
            If IO.File.Exists(tempFile) Then
                Dim sr As New IO.StringReader(IO.File.ReadAllText(tempFile))
                Dim file As String = sr.ReadLine
                Do While Not String.IsNullOrWhiteSpace(file)
                    If IO.File.Exists(file) Then
                        pm.addDocument(New PlotManDocument(file))
                    End If
                    file = sr.ReadLine
                Loop
                IO.File.Delete(tempFile)
            End If
        Catch
            ' Any failure while reading or deleting discards the documents already added and
            ' continues with an empty PlotMan.
            pm = New PlotMan
        End Try
        pm.Culture = _Culture
        Dim dlg As New PlotManConfigGUI(pm, Model.AppInfo)
        CurDialog = dlg
        Dim user_choice As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        ' The dialog may change the culture, so it is read back and saved whether the user chose
        ' OK or Cancel.
        _Culture = pm.Culture
        SetSavedCulture(_Culture)


        If user_choice = DialogResult.OK Then
            ' The progress window is never stored in CurDialog, so the exception handlers will not
            ' close it.
            CurDialog = Nothing
            Using PlotManWaiting As PlotManGUI = New PlotManGUI
                PlotManWaiting.Culture = pm.Culture
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(PlotManWaiting)
                ' The gui reference is set only for the duration of process, and MayClose becomes
                ' True only after process returns, right before Close.
                pm.gui = PlotManWaiting
                pm.process()
                pm.gui = Nothing
                PlotManWaiting.MayClose = True
                PlotManWaiting.Close()
            End Using
            Dim logEntries As New IO.StringWriter
            ' If the localized "Cancelled" resource reads X, the marker is "*X*". Documents whose
            ' status is empty or equal to this marker are left out of the log.
            Dim cancelled As String = $"*{res.Messages.ResourceManager.GetString("Cancelled", pm.Culture)}*"
            For Each pl As PlotManDocument In pm.documents
                If pl.status <> "" AndAlso pl.status <> cancelled Then
                    logEntries.WriteLine(pl.GetPath + vbTab + pl.status)
                End If
            Next
            Dim log2print = logEntries.ToString
            If Not String.IsNullOrWhiteSpace(log2print) Then
                Try
                    ' The log goes to the configured target folder and is opened with the shell's
                    ' default program. Failures to write or open it are ignored.
                    Dim logFile As String = IO.Path.Combine(pm.mPlotConfig.targetPath, "PlotMan.log")
                    IO.File.WriteAllText(logFile, log2print)
                    Dim startInfo As New ProcessStartInfo(logFile) With {.UseShellExecute = True}
                    Process.Start(startInfo)
                Catch
                    ' Just ignore and discard if cannot use saving or opening log file
                End Try
            End If


            ' The results dialog is shown whether or not a log was written.
            Dim dlgResults As New PlotManResultsGUI(pm)
            dlgResults.Culture = pm.Culture
            CurDialog = dlgResults
            Acad.ShowModalDialog(dlgResults)
            CurDialog = Nothing
        End If

        EndCmd()

    End Sub

    ''' <summary>
    ''' Recurses until count exceeds 5 and then throws. Starting from 0, it throws at the seventh
    ''' call with count 6.
    ''' </summary>
    Private Shared Sub PlotManErrorTestCall(count As Integer)
        If count > 5 Then
            Throw New System.Exception($"Error dialog test was reached with count: {count}.")
        Else
            PlotManErrorTestCall(count + 1)
        End If
    End Sub

    'Hook assembly resolution and the handlers for unhandled exceptions within the command
    Private Shared Sub StartCmd()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AutocadPlugin.ResolveAssembly
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf UnhandledThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledException
    End Sub

    'Unhook the handlers added by StartCmd
    Private Shared Sub EndCmd()
        'Restore Event Handlers
        Try
            RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledException
        Catch ex As System.Exception
            'Avoid Error notice on AutoCAD if the event has been removed
        End Try
        Try
            RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf UnhandledThreadException
        Catch ex As System.Exception
            'Avoid Error notice on AutoCAD if the event has been removed
        End Try
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AutocadPlugin.ResolveAssembly
    End Sub

    ''' <summary>
    ''' Reports the exception, then hides and closes the tracked dialog, using SystemClose for the
    ''' configuration dialog, and finally unhooks the command's handlers.
    ''' </summary>
    Private Shared Sub UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        processException(DirectCast(e.ExceptionObject, System.Exception))
        If Not IsNothing(CurDialog) Then
            CurDialog.Hide()
            Dim dlg As PlotManConfigGUI = TryCast(CurDialog, PlotManConfigGUI)
            If IsNothing(dlg) Then
                CurDialog.Close()
            Else
                dlg.SystemClose() 'Otherwise AutoCAD will freeze when returning to the aplication after the error.
            End If
        End If
        EndCmd()
    End Sub

    ''' <summary>
    ''' Same steps as UnhandledException, for exceptions raised on the Windows Forms UI thread.
    ''' </summary>
    Private Shared Sub UnhandledThreadException(sender As Object, e As ThreadExceptionEventArgs)
        processException(e.Exception)
        If Not IsNothing(CurDialog) Then
            CurDialog.Hide()
            Dim dlg As PlotManConfigGUI = TryCast(CurDialog, PlotManConfigGUI)
            If IsNothing(dlg) Then
                CurDialog.Close()
            Else
                dlg.SystemClose() 'Otherwise AutoCAD will freeze when returning to the aplication after the error.
            End If
        End If
        EndCmd()
    End Sub

    ''' <summary>
    ''' Shows the exception reporter and makes the AutoCAD main window visible again.
    ''' </summary>
    Private Shared Sub processException(ex As System.Exception)
        View.ReporterDialog.ReportException(ex, Nothing)
        MainWindow.Visible = True
    End Sub
    Public Shared Sub gatherFeedback()
        View.ReporterDialog.ReportFeedback(Nothing)
    End Sub

End Class
