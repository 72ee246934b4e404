' Stands in for the CAD host program: AcadHost.exe <plug-in dll> <command> [drawing.dwg]
' Opens the drawing (or a new empty one) as the active document, loads the plug-in, calls
' Initialize on its IExtensionApplication classes, raises Idle until the ribbon has a button, runs
' the command by its CommandMethod global name ("ribbon" presses the first ribbon button), then
' calls Terminate.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Brimeto.Ribbon
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module Host

    <STAThread>
    Public Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: AcadHost.exe <plug-in dll> <command> [drawing.dwg]")
            Environment.Exit(2)
        End If
        OpenDrawing(If(args.Length > 2, args(2), Nothing))
        Dim plugin As Assembly = Assembly.LoadFrom(args(0))
        Dim apps As List(Of IExtensionApplication) = LoadPlugin(plugin)
        Try
            RunCommand(plugin, args(1))
        Finally
            apps.ForEach(Sub(app) app.Terminate())
        End Try
    End Sub

    ''' <summary>
    ''' Opens the drawing, or a new empty drawing ("Drawing1.dwg", a Model layout) for Nothing, as
    ''' the active document.
    ''' </summary>
    Public Function OpenDrawing(fileName As String) As Document
        If fileName Is Nothing Then Return Acad.DocumentManager.Activate(New Document("Drawing1.dwg", New Database(True, False)))
        Return Acad.DocumentManager.Open(fileName, False)
    End Function

    ''' <summary>
    ''' Creates and initialises every IExtensionApplication of the plug-in, then raises Idle (at
    ''' most 100 times) until a ribbon panel has a button.
    ''' </summary>
    Public Function LoadPlugin(plugin As Assembly) As List(Of IExtensionApplication)
        Dim apps As List(Of IExtensionApplication) = plugin.GetTypes().
            Where(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract).
            Select(Function(t) CType(Activator.CreateInstance(t), IExtensionApplication)).ToList()
        apps.ForEach(Sub(app) app.Initialize())
        For i As Integer = 1 To 100
            Acad.RaiseIdle()
            If BrimetoCADRibbon.Panels.Any(Function(p) p.Buttons.Count > 0) Then Exit For
        Next
        Return apps
    End Function

    ''' <summary>
    ''' "ribbon" presses the first button of the first panel that has one; any other command runs
    ''' the public shared method whose CommandMethod global name it is (case-insensitive).
    ''' </summary>
    Public Sub RunCommand(plugin As Assembly, command As String)
        If String.Equals(command, "ribbon", StringComparison.OrdinalIgnoreCase) Then
            BrimetoCADRibbon.Panels.First(Function(p) p.Buttons.Count > 0).Buttons(0).Press()
            Return
        End If
        Dim method As MethodInfo = plugin.GetTypes().
            SelectMany(Function(t) t.GetMethods(BindingFlags.Public Or BindingFlags.Static)).
            FirstOrDefault(Function(m) m.GetCustomAttributes(Of CommandMethodAttribute)().
                Any(Function(a) String.Equals(a.GlobalName, command, StringComparison.OrdinalIgnoreCase)))
        If method Is Nothing Then Throw New ArgumentException($"Unknown command '{command}'")
        method.Invoke(Nothing, Nothing)
    End Sub

End Module
