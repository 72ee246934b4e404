Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Brimeto.PlotMan
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts on fresh support folders and settings, opens its drawings through the host stand-in and
''' answers the windows the program opens the way a user would.
''' </summary>
Public Module TestEnv
    Public Root As String

    ''' <summary>
    ''' New support folders and no saved settings; drawing is written into the root and opened as the active
    ''' document when given.
    ''' </summary>
    Public Function Reset(Optional drawing As String = Nothing) As Document
        Root = Path.Combine(Path.GetTempPath(), "plotman-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Root)
        Environment.SetEnvironmentVariable("ACADHOST_ROOT", Path.Combine(Root, "support"))
        Environment.SetEnvironmentVariable("BRIMETO_WEB_ROOT", New Uri(Root).AbsoluteUri)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Brimeto\PlotMan", False)
        ' The handbook opens once for each new version; a user who has seen it is not shown it again.
        Dim settings As New Brimeto.Utils.RegistryHelper("PlotMan")
        settings.SetProductSetting("DocumentationShown", AutocadCommands.Model.AppInfo.Version)
        Return If(drawing Is Nothing, Nothing, Host.OpenDrawing(Dwg("current.dwg", drawing)))
    End Function

    ''' <summary>
    ''' Writes a drawing in the host stand-in's format (stubs/README.md) and returns its path.
    ''' </summary>
    Public Function Dwg(name As String, body As String, Optional styles As String = "ctb") As String
        Dim file = Path.Combine(Root, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, $"<drawing plotstyles=""{styles}"">{body}</drawing>")
        Return file
    End Function

    ''' <summary>
    ''' Two paper layouts, A1 (tab 2) and B1 (tab 1), each with a frame block MARCO and a line.
    ''' </summary>
    Public Const TwoLayouts As String =
        "<layout name='Model' model='true'><line start='0 0' end='100 50'/></layout>" &
        "<layout name='A1' tab='2'><insert block='MARCO' at='0 0'/><line start='10 10' end='20 20'/></layout>" &
        "<layout name='B1' tab='1'><insert block='MARCO' at='500 0'/><line start='510 10' end='520 20'/></layout>" &
        "<block name='MARCO'><line start='0 0' end='420 297'/></block>"

    ''' <summary>
    ''' The setup dialog as the command builds it, shown modeless so that a test can work it.
    ''' </summary>
    Public Function OpenSetup(pm As PlotMan, Optional culture As String = "en") As PlotManConfigGUI
        pm.Culture = CultureInfo.GetCultureInfo(culture)
        Dim dlg As New PlotManConfigGUI(pm, AutocadCommands.Model.AppInfo)
        dlg.Show()
        System.Windows.Forms.Application.DoEvents()
        Return dlg
    End Function

    ''' <summary>
    ''' Runs action while a timer hands each window that comes on top, once, to answer; a window still open after
    ''' a minute is closed so that a broken run ends.
    ''' </summary>
    Public Sub Answering(answer As Action(Of Form), action As Action)
        Dim seen As New HashSet(Of Form)
        Dim last As Form = Nothing
        Dim started = DateTime.Now
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    ' Only the window on top is answered, so a window busy with one of its own is left to finish; and only on
                    ' its second tick there, since a tick can come while it still loads behind a window of its own.
                    Dim top = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible)
                    If top IsNot Nothing AndAlso top Is last AndAlso seen.Add(top) Then answer(top)
                    last = top
                    If (DateTime.Now - started).TotalSeconds > 60 Then
                        For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                            f.Close()
                        Next
                    End If
                End Sub
            timer.Start()
            action()
        End Using
    End Sub
End Module
