''' <summary>
''' A small modal window shown while a task runs. ShowWhile gives it the task; ShowDialog then shows
''' it until the task ends (at once when the task has already ended). Message may be set from the
''' task's thread.
''' </summary>
Public Class WaitingForm
    Inherits Form

    Private ReadOnly TitleLabel As New Label With {.Dock = DockStyle.Top, .Height = 24, .AutoEllipsis = True}
    Private ReadOnly SubtitleLabel As New Label With {.Dock = DockStyle.Top, .Height = 22, .AutoEllipsis = True}
    Private ReadOnly MessageLabel As New Label With {.Dock = DockStyle.Top, .Height = 22, .AutoEllipsis = True}
    Private _task As Task
    Private _message As String

    Public Sub New()
        TitleLabel.Font = New Font(Font, FontStyle.Bold)
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(380, 92)
        Padding = New Padding(12)
        ' Docked controls stack from the last added, so the title goes in last.
        Controls.Add(MessageLabel)
        Controls.Add(SubtitleLabel)
        Controls.Add(TitleLabel)
    End Sub

    ''' <summary>
    ''' Shown as the window caption and as a bold line.
    ''' </summary>
    Public Property Title As String
        Get
            Return TitleLabel.Text
        End Get
        Set(value As String)
            TitleLabel.Text = value
            Text = value
        End Set
    End Property

    Public Property Subtitle As String
        Get
            Return SubtitleLabel.Text
        End Get
        Set(value As String)
            SubtitleLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Once the window exists the label is updated on the UI thread; before that the text is stored.
    ''' </summary>
    Public Property Message As String
        Get
            Return _message
        End Get
        Set(value As String)
            _message = value
            If IsHandleCreated Then
                BeginInvoke(New Action(Sub() MessageLabel.Text = _message))
            Else
                MessageLabel.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The window closes itself when the task ends.
    ''' </summary>
    Public Sub ShowWhile(task As Task)
        _task = task
        task.ContinueWith(Sub(t)
                              If IsHandleCreated Then BeginInvoke(New Action(AddressOf CloseIfDone))
                          End Sub)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        MessageLabel.Text = _message
        ' The task may have ended before the window had a handle to be told through.
        CloseIfDone()
    End Sub

    Private Sub CloseIfDone()
        If Visible AndAlso Not IsNothing(_task) AndAlso _task.IsCompleted Then Close()
    End Sub
End Class
