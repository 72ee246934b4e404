' Stand-in for the maker's ribbon library Brimeto.Ribbon (the host's ribbon, WPF in the real host): plain lists of
' panels and buttons that the host program can press.
Imports System.Diagnostics
Imports System.Windows.Input

Namespace Brimeto.Ribbon

    Public Class BrimetoCADRibbon
        Public Shared ReadOnly Property Panels As New List(Of RibbonPanel)

        Public Shared Sub Initialise()
        End Sub

        Public Shared Function GetOrCreatePanel(title As String) As RibbonPanel
            Dim panel = Panels.FirstOrDefault(Function(p) p.Title = title)
            If IsNothing(panel) Then
                panel = New RibbonPanel With {.Title = title}
                Panels.Add(panel)
            End If
            Return panel
        End Function

        ''' <summary>
        ''' A button whose handler has the same type in the same panel is the same button. text and image are
        ''' not used here.
        ''' </summary>
        Public Shared Function GetOrCreateButton(panel As RibbonPanel, handler As ICommand, text As Object, image As Object, flag As Boolean) As RibbonButton
            Dim button = panel.Buttons.FirstOrDefault(Function(b) b.Handler.GetType() Is handler.GetType())
            If IsNothing(button) Then
                button = New RibbonButton With {.Handler = handler}
                panel.Buttons.Add(button)
            End If
            Return button
        End Function

        Public Shared Sub StartupIfMatching(product As String)
            Trace.TraceInformation("{0}: sign-in start-up (stand-in, nothing to do)", product)
        End Sub
    End Class

    Public Class RibbonPanel
        Public Property Title As String
        Public ReadOnly Property Buttons As New List(Of RibbonButton)
    End Class

    Public Class RibbonButton
        Public Property Handler As ICommand

        Public Sub Press()
            If Handler.CanExecute(Nothing) Then Handler.Execute(Nothing)
        End Sub
    End Class

End Namespace

Namespace Brimeto.Ribbon.Resources

    Public Class LocalisedTexts
        Public Shared ReadOnly Property ExportPanelTitle As String = "Export"
    End Class

End Namespace
