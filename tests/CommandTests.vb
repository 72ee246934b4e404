Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Brimeto.AuthAPI.View
Imports Brimeto.PlotMan
Imports Brimeto.Ribbon
Imports Brimeto.Utils

''' <summary>
''' Loading, the command, the plot run, its results and the error report from where the user starts them: the
''' host loads the plug-in, the command or the ribbon button opens the windows, the test answers them.
''' </summary>
Public Class CommandTests
    ''' <summary>
    ''' The command reads its list of drawings from this file under the user's roaming application
    ''' data; the second test expects the command to delete it once read.
    ''' </summary>
    Private Shared ReadOnly StartupFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
        "Autodesk", "ApplicationPlugins", "PlotMan.bundle", "startupfile")

    ''' <summary>
    ''' Each argument becomes one line, and any earlier list is overwritten. The bundle folder is
    ''' created first because WriteAllLines does not create missing folders.
    ''' </summary>
    Private Shared Sub ListForStartup(ParamArray files() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(StartupFile))
        IO.File.WriteAllLines(StartupFile, files)
    End Sub

    ''' <summary>
    ''' Runs the PlotMan command; the licence window is acknowledged and every other window handed to answer.
    ''' </summary>
    Private Shared Sub RunCommand(answer As Action(Of Form), Optional command As String = "PlotMan")
        ' The licence window is closed here, so the callers' answers only ever see the windows
        ' after it, such as the setup, results and report dialogs.
        Answering(Sub(f) If TypeOf f Is LicenseCheckWindow Then f.Close() Else answer(f),
                  Sub() Host.RunCommand(GetType(AutocadPlugin).Assembly, command))
    End Sub

    <Fact>
    Public Sub LoadingPutsOneExportButtonThatRunsTheCommand()
        TestEnv.Reset(TwoLayouts)
        ' Trace output is captured only while the plug-in loads, so the sign-in start-up line
        ' traced by StartupIfMatching can be checked afterwards.
        Dim trace As New StringWriter
        Dim listener As New TextWriterTraceListener(trace)
        Diagnostics.Trace.Listeners.Add(listener)
        Dim plugin = GetType(AutocadPlugin).Assembly
        Dim apps = Host.LoadPlugin(plugin)
        ' The second load must not add a second button. GetOrCreateButton matches an existing
        ' button by its handler's type within the panel, so Assert.Single below holds only if
        ' loading reuses the same panel title and handler type.
        Host.LoadPlugin(plugin)
        ' The listener is removed before the asserts so that trace output from later work does not
        ' go into this writer.
        Diagnostics.Trace.Listeners.Remove(listener)
        ' Single also fails if loading twice made two panels with the same title.
        Dim panel = BrimetoCADRibbon.Panels.Single(Function(p) p.Title = "Export")
        Assert.IsType(Of PlotManCommandHandler)(Assert.Single(panel.Buttons).Handler)
        Assert.Contains("PlotMan: sign-in start-up", trace.ToString())

        Dim shown As New List(Of Form)
        ' The ribbon command is expected to press the button. The setup dialog is closed through
        ' SystemClose and every other window through Close, and all of them are recorded in order.
        Answering(Sub(f)
                      shown.Add(f)
                      If TypeOf f Is PlotManConfigGUI Then CType(f, PlotManConfigGUI).SystemClose() Else f.Close()
                  End Sub, Sub() Host.RunCommand(plugin, "ribbon"))
        Assert.IsType(Of LicenseCheckWindow)(shown(0))
        Assert.IsType(Of PlotManConfigGUI)(shown(1))
        ' Each loaded application is terminated before the log in the temp folder is read. That
        ' log must contain the logger's start line.
        apps.ForEach(Sub(a) a.Terminate())
        Assert.Contains("PlotMan: logger started", IO.File.ReadAllText(Path.Combine(Path.GetTempPath(), "PlotMan.log")))
    End Sub

    <Fact>
    Public Sub TheCommandTakesTheStartupListAndKeepsTheChosenLanguage()
        TestEnv.Reset(TwoLayouts)
        ' The middle path is never written, so the grid is expected to show only a.dwg and b.dwg,
        ' keeping their order from the list.
        ListForStartup(Dwg("a.dwg", TwoLayouts), Path.Combine(Root, "gone.dwg"), Dwg("b.dwg", TwoLayouts))
        Dim rows As String() = Nothing
        RunCommand(Sub(f)
                       Dim dlg = TryCast(f, PlotManConfigGUI)
                       If dlg Is Nothing Then Return
                       rows = dlg.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Filename").Value)).ToArray()
                       ' The language picked here must outlive the dialog. The second run, started
                       ' under the MultiPlot name, finds the Plot button text taken from the
                       ' German resources.
                       dlg.GermanLang.PerformClick()
                       dlg.SystemClose()
                   End Sub)
        Assert.Equal({"a.dwg", "b.dwg"}, rows)
        Assert.False(IO.File.Exists(StartupFile))

        Dim plotText As String = Nothing
        RunCommand(Sub(f)
                       If TypeOf f Is PlotManConfigGUI Then plotText = CType(f, PlotManConfigGUI).PlotButton.Text : CType(f, PlotManConfigGUI).SystemClose()
                   End Sub, "MultiPlot")
        Assert.Equal(res.Messages.ResourceManager.GetString("ProcessPlot", CultureInfo.GetCultureInfo("de")), plotText)
    End Sub

    <Fact>
    Public Sub ARunBehindTheLicenceLogsTheProblemsAndShowsTheResults()
        TestEnv.Reset(TwoLayouts)
        ' English is set so that the status text compared below is the English "No frame found".
        Call New RegistryHelper("PlotMan").SetProductSetting("Culture", "en")
        ' This drawing's only layout holds a single line and no block insert, so no frame can be
        ' found in it.
        Dim missing = Dwg("b.dwg", "<layout name='L1'><line start='0 0' end='1 1'/></layout>")
        ListForStartup(Dwg("a.dwg", TwoLayouts), missing)
        Dim out = Path.Combine(Root, "out")
        Directory.CreateDirectory(out)
        Dim plotEnabled As Boolean = True
        Dim title As String = Nothing
        Dim results As String() = Nothing
        RunCommand(Sub(f)
                       If TypeOf f Is PlotManConfigGUI Then
                           Dim dlg = CType(f, PlotManConfigGUI)
                           ' Read before anything is changed. It must be disabled, because the
                           ' licence check keeps the Plot button off.
                           plotEnabled = dlg.PlotButton.Enabled
                           title = dlg.Text
                           ' MARCO is chosen as the frame block, which gives a.dwg one sheet per
                           ' frame and b.dwg none.
                           dlg.BlocksCheckCombo.CheckBoxItems("MARCO").Checked = True
                           dlg.TargetLocationBox.Text = out
                           ' What the Plot button does, begun behind the licence check that keeps it disabled.
                           If dlg.feedPlotMan() Then
                               dlg.SystemClose()
                               dlg.DialogResult = DialogResult.OK
                           End If
                       ElseIf TypeOf f Is PlotManResultsGUI Then
                           ' Each row becomes "name=state". A drawing that plotted without trouble
                           ' has an empty state, as in "a.dwg=".
                           results = CType(f, PlotManResultsGUI).DataGridView1.Rows.Cast(Of DataGridViewRow).
                               Select(Function(r) $"{r.Cells("Filename").Value}={r.Cells("State").Value}").ToArray()
                           f.Close()
                       End If
                   End Sub)
        Assert.False(plotEnabled)
        Assert.Equal(AutocadCommands.Model.AppInfo.WindowTitle, title)
        Assert.Equal({"a.dwg=", "b.dwg=No frame found"}, results)
        ' The log in the target folder lists only the drawings that failed, one line each: the
        ' full path, a tab, then the status.
        Assert.Equal(missing & vbTab & "No frame found" & Environment.NewLine, IO.File.ReadAllText(Path.Combine(out, "PlotMan.log")))
        ' a.dwg's two frames are plotted to two separate files whose names start with "a_".
        Assert.Equal(2, Directory.GetFiles(out, "a_*.pdf").Length)
    End Sub

    <Fact>
    Public Sub AnErrorDuringTheCommandIsReportedAndTheDialogClosed()
        TestEnv.Reset(TwoLayouts)
        Dim report As String = Nothing
        Dim setup As Form = Nothing
        RunCommand(Sub(f)
                       If TypeOf f Is ReporterDialog Then
                           report = f.Controls.OfType(Of TextBox)().Single().Text
                           f.Close()
                       ElseIf TypeOf f Is PlotManConfigGUI Then
                           setup = f
                           ' A window event that fails, as a drawing the dialog cannot handle would make it.
                           AddHandler f.Paint, Sub()
                                                   If report Is Nothing Then Throw New InvalidOperationException("broken drawing")
                                               End Sub
                           ' Invalidate forces a paint, so the failing handler runs while the
                           ' command is still inside the dialog.
                           f.Invalidate()
                       End If
                   End Sub)
        Assert.StartsWith("broken drawing", report)
        ' After the error the setup dialog must no longer be visible.
        Assert.False(setup.Visible)
    End Sub
End Class
