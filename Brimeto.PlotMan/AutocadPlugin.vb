Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Brimeto.AuthAPI

Public Class AutocadPlugin
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    ' This handler is called useally to resolve libraries on the copies deployed with the plugin
    Friend Shared Function ResolveAssembly(sender As Object, args As ResolveEventArgs) As Assembly
        ' Calling AuthAPI dll specific handler
        Return AssemblyResolver.ResolveBrimetoAssembly(args, False)
    End Function

    ''' <summary>
    ''' Only the Idle handler is registered here, so ribbon content is created later, not during
    ''' load.
    ''' </summary>
    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
        ' Setup global error logger
        CMLLoggerManager.SetupLogger("PlotMan")

        ' We need to do this to prevent initialization of the Ribbon's content before Authentication took place

        ' Handle the onIdle event of Application
        AddHandler Application.Idle, AddressOf onIdle
    End Sub

    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
        CMLLoggerManager.Instance.Shutdown()
        ' We take case to activly shutdown Logger 
    End Sub

    ' Once idle event happened for the Application
    Private Sub onIdle(sender As Object, e As EventArgs)
        ' Initialising the ribbon and setup the static content at the end of idle state
        Ribbon.BrimetoCADRibbon.Initialise()
        Dim exportPanel = Ribbon.BrimetoCADRibbon.GetOrCreatePanel(Ribbon.Resources.LocalisedTexts.ExportPanelTitle)

        ' Adding anel for plotman
        Ribbon.BrimetoCADRibbon.GetOrCreateButton(exportPanel, New PlotManCommandHandler(), Nothing, Nothing, True)

        ' Checking if document environment is ready
        If Not IsNothing(Application.DocumentManager.MdiActiveDocument) Then
            ' Stop listening to the Idle event for the Application
            RemoveHandler Application.Idle, AddressOf onIdle

            ' Starting up libraries with async call which might require authentication
            Ribbon.BrimetoCADRibbon.StartupIfMatching("PlotMan")
        End If

    End Sub
End Class
