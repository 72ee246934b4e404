' A long process (ILongProcess) reports its progress through events; a progress window
' (IProcessProgressGUI) shows it; ProgressIndicator joins the two.

Namespace Global.Brimeto.ProcessProgress

    ''' <summary>
    ''' ProgressIndicator sends ProcessFinished, ProcessCancelled and SubprocessFinished, whose
    ''' delegates carry plain EventArgs, to one handler that only repaints the window.
    ''' </summary>
    Public Delegate Sub ProcessCancelledEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ProcessFinishedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ProcessProgressEventHandler(sender As Object, e As ProcessProgressEventArgs)
    Public Delegate Sub ProcessStartedEventHandler(sender As Object, e As ProcessStartEventArgs)
    Public Delegate Sub SubprocessFinishedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub SubprocessStartedEventHandler(sender As Object, e As SubprocessStartEventArgs)

    ''' <summary>
    ''' ProgressMaxValue becomes the main bar's maximum over a minimum of 0, so later progress
    ''' values are clamped into 0..ProgressMaxValue.
    ''' </summary>
    Public Class ProcessStartEventArgs
        Inherits EventArgs
        Public Property ProgressMaxValue As Integer
        Public Property WindowTitle As String
        Public Property ProcessMessage As String
    End Class

    ''' <summary>
    ''' Used by both ProcessProgress and SubprocessProgress; ProgressValue is clamped to the range
    ''' of the bar it updates, so 12 against a 0..10 bar shows 10.
    ''' </summary>
    Public Class ProcessProgressEventArgs
        Inherits EventArgs
        Public Property ProgressMessage As String
        Public Property ProgressValue As Integer
    End Class

    ''' <summary>
    ''' A ProgressMaxValue of 0 keeps the subprocess range as it was.
    ''' </summary>
    Public Class SubprocessStartEventArgs
        Inherits EventArgs
        Public Property SubprocessMessage As String
        Public Property ProgressMaxValue As Integer
    End Class

    ''' <summary>
    ''' SubprocessProgress reuses ProcessProgressEventHandler, so main and sub progress carry the
    ''' same arguments and differ only in which bar they move.
    ''' </summary>
    Public Interface ILongProcess
        Sub Cancel()
        Function WasCancelled() As Boolean
        Event ProcessCancelled As ProcessCancelledEventHandler
        Event ProcessFinished As ProcessFinishedEventHandler
        Event ProcessProgress As ProcessProgressEventHandler
        Event ProcessStarted As ProcessStartedEventHandler
        Event SubprocessFinished As SubprocessFinishedEventHandler
        Event SubprocessProgress As ProcessProgressEventHandler
        Event SubprocessStarted As SubprocessStartedEventHandler
    End Interface

    ''' <summary>
    ''' ProgressIndicator writes ranges, values and messages through these members, reads the
    ''' minimum and maximum back to clamp values, and calls Refresh after each event.
    ''' </summary>
    Public Interface IProcessProgressGUI
        Sub Refresh()
        Property ProgressIndicator As ProgressIndicator
        Property WindowTitle As String
        Property HasCancelButton As Boolean
        Property HasSubprocess As Boolean
        Property ProcessProgressMinValue As Integer
        Property ProcessProgressMaxValue As Integer
        Property ProcessProgressValue As Integer
        Property SubprocessProgressMinValue As Integer
        Property SubprocessProgressMaxValue As Integer
        Property SubprocessProgressValue As Integer
        Property ProcessMessage As String
        Property SubprocessMessage As String
        Function WasCancelled() As Boolean
    End Interface

    ''' <summary>
    ''' Shows a process's events in a progress window until disposed. The process runs on the UI
    ''' thread, so each event repaints the window and lets it handle its input (the Cancel button).
    ''' Ranges are set before values and values before messages, because the window's labels read
    ''' the value and maximum when a message is set.
    ''' </summary>
    Public Class ProgressIndicator
        Implements IDisposable

        ''' <summary>
        ''' Kept so Dispose can detach from the same process instance the handlers were attached to.
        ''' </summary>
        Private ReadOnly _process As ILongProcess
        Private ReadOnly _gui As IProcessProgressGUI

        ''' <summary>
        ''' The process holds delegates to this object from here on, so it keeps driving the window
        ''' until Dispose detaches them.
        ''' </summary>
        Public Sub New(process As ILongProcess, gui As IProcessProgressGUI)
            _process = process
            _gui = gui
            AddHandler process.ProcessStarted, AddressOf OnProcessStarted
            AddHandler process.ProcessProgress, AddressOf OnProcessProgress
            AddHandler process.ProcessFinished, AddressOf OnOther
            AddHandler process.ProcessCancelled, AddressOf OnOther
            AddHandler process.SubprocessStarted, AddressOf OnSubprocessStarted
            AddHandler process.SubprocessProgress, AddressOf OnSubprocessProgress
            AddHandler process.SubprocessFinished, AddressOf OnOther
        End Sub

        ''' <summary>
        ''' Called by the window's Cancel button.
        ''' </summary>
        Public Sub Cancel()
            ' Only forwards the request; a ProcessCancelled raised in reply reaches OnOther, which
            ' just repaints.
            _process.Cancel()
        End Sub

        Private Sub OnProcessStarted(sender As Object, e As ProcessStartEventArgs)
            _gui.WindowTitle = e.WindowTitle
            _gui.HasCancelButton = True
            _gui.HasSubprocess = True
            ' The value goes to 0 before the maximum changes, so it never lies outside the range.
            _gui.ProcessProgressMinValue = 0
            _gui.ProcessProgressValue = 0
            _gui.ProcessProgressMaxValue = e.ProgressMaxValue
            ' The subprocess maximum is left as it was; it keeps whatever the last
            ' SubprocessStarted with a positive maximum set.
            _gui.SubprocessProgressMinValue = 0
            _gui.SubprocessProgressValue = 0
            _gui.ProcessMessage = e.ProcessMessage
            ' Clears text from an earlier run, since the new process has not started a subprocess
            ' yet.
            _gui.SubprocessMessage = ""
            Pump()
        End Sub

        Private Sub OnProcessProgress(sender As Object, e As ProcessProgressEventArgs)
            ' The bounds are read back from the window, so with 0..20 a value of 25 shows 20 and
            ' -3 shows 0.
            _gui.ProcessProgressValue = Clamp(e.ProgressValue, _gui.ProcessProgressMinValue, _gui.ProcessProgressMaxValue)
            _gui.ProcessMessage = e.ProgressMessage
            Pump()
        End Sub

        Private Sub OnSubprocessStarted(sender As Object, e As SubprocessStartEventArgs)
            ' The value drops to the minimum before any new maximum is applied, and a maximum of 0
            ' or less keeps the old range.
            _gui.SubprocessProgressValue = _gui.SubprocessProgressMinValue
            If e.ProgressMaxValue > 0 Then _gui.SubprocessProgressMaxValue = e.ProgressMaxValue
            _gui.SubprocessMessage = e.SubprocessMessage
            Pump()
        End Sub

        Private Sub OnSubprocessProgress(sender As Object, e As ProcessProgressEventArgs)
            _gui.SubprocessProgressValue = Clamp(e.ProgressValue, _gui.SubprocessProgressMinValue, _gui.SubprocessProgressMaxValue)
            _gui.SubprocessMessage = e.ProgressMessage
            Pump()
        End Sub

        ''' <summary>
        ''' Finish and cancel events change no bars or text; they only give the window a repaint and
        ''' a chance to handle input.
        ''' </summary>
        Private Sub OnOther(sender As Object, e As EventArgs)
            Pump()
        End Sub

        ''' <summary>
        ''' Refresh repaints now, then DoEvents handles pending window messages, which is how a
        ''' Cancel click gets through while the process keeps the UI thread busy.
        ''' </summary>
        Private Sub Pump()
            _gui.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Math.Max is applied last, so if max is below min the minimum wins: Clamp(5, 10, 3) gives
        ''' Min(3, 5) = 3, then Max(10, 3) = 10.
        ''' </summary>
        Private Shared Function Clamp(value As Integer, min As Integer, max As Integer) As Integer
            Return Math.Max(min, Math.Min(max, value))
        End Function

        ''' <summary>
        ''' Each RemoveHandler pairs with an AddHandler in New; AddressOf on the same method of the
        ''' same instance gives an equal delegate, so the removal matches.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler _process.ProcessStarted, AddressOf OnProcessStarted
            RemoveHandler _process.ProcessProgress, AddressOf OnProcessProgress
            RemoveHandler _process.ProcessFinished, AddressOf OnOther
            RemoveHandler _process.ProcessCancelled, AddressOf OnOther
            RemoveHandler _process.SubprocessStarted, AddressOf OnSubprocessStarted
            RemoveHandler _process.SubprocessProgress, AddressOf OnSubprocessProgress
            RemoveHandler _process.SubprocessFinished, AddressOf OnOther
        End Sub
    End Class

End Namespace
