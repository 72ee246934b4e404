Imports System.Globalization
Imports Brimeto.PlotMan.res
Imports Brimeto.ProcessProgress


Public Class PlotManGUI
    Implements IProcessProgressGUI  'implement the progress GUI Interface

    Public MayClose As Boolean = False

    ''' <summary>
    ''' Without an indicator, cancelling only sets the flag that WasCancelled reports.
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub

    Public Sub New(ByRef progressIndicator As ProgressIndicator)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        _progressIndicator = progressIndicator
    End Sub

    Public Sub Refresh() Implements IProcessProgressGUI.Refresh
        MyBase.Refresh()
    End Sub

    Private _progressIndicator As ProgressIndicator = Nothing
    'Gets or sets the progress indicator object.
    'This attribute is optional so it may be set to nothing.
    Public Property ProgressIndicator As ProgressIndicator Implements IProcessProgressGUI.ProgressIndicator
        Get
            Return _progressIndicator
        End Get
        Set(value As ProgressIndicator)
            _progressIndicator = value
        End Set
    End Property

    'Gets or sets the window title.
    Public Property WindowTitle As String Implements IProcessProgressGUI.WindowTitle
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    'Gets or sets the visibility of the cancel button
    Public Property HasCancelButton As Boolean Implements IProcessProgressGUI.HasCancelButton
        Get
            ' Visible reads False while the form itself is hidden, even after it has been set to
            ' True.
            Return CancelBtn.Visible
        End Get
        Set(value As Boolean)
            CancelBtn.Visible = value
        End Set
    End Property

    'Gets or sets the visibility of the subprocess progressbar
    Public Property HasSubprocess() As Boolean Implements IProcessProgressGUI.HasSubprocess
        Get
            Return SubprocessProgressbar.Visible
        End Get
        Set(value As Boolean)
            ' The bar and its label are shown or hidden together, but the getter reads only the
            ' bar.
            SubprocessProgressbar.Visible = value
            SubprocessMessageLabel.Visible = value
        End Set
    End Property

    'Gets or sets the process progressbar's min and max values.
    Public Property ProcessProgressMinValue() As Integer Implements IProcessProgressGUI.ProcessProgressMinValue
        Get
            Return ProcessProgressbar.Minimum
        End Get
        Set(value As Integer)
            ProcessProgressbar.Minimum = value
        End Set
    End Property

    Public Property ProcessProgressMaxValue() As Integer Implements IProcessProgressGUI.ProcessProgressMaxValue
        Get
            Return ProcessProgressbar.Maximum
        End Get
        Set(value As Integer)
            ProcessProgressbar.Maximum = value
        End Set
    End Property

    'Gets or sets the process progressbar current value.
    Public Property ProcessProgressValue() As Integer Implements IProcessProgressGUI.ProcessProgressValue
        Get
            Return ProcessProgressbar.Value
        End Get
        Set(value As Integer)
            ' ProgressBar rejects a value outside Minimum..Maximum with an exception, so the range
            ' must be set before the value.
            ProcessProgressbar.Value = value
        End Set
    End Property

    'Gets or sets the subprocess progressbar's min and max values
    Public Property SubprocessProgressMinValue As Integer Implements IProcessProgressGUI.SubprocessProgressMinValue
        Get
            Return SubprocessProgressbar.Minimum
        End Get
        Set(value As Integer)
            SubprocessProgressbar.Minimum = value
        End Set
    End Property

    Public Property SubprocessProgressMaxValue As Integer Implements IProcessProgressGUI.SubprocessProgressMaxValue
        Get
            Return SubprocessProgressbar.Maximum
        End Get
        Set(value As Integer)
            SubprocessProgressbar.Maximum = value
        End Set
    End Property


    'Gets or sets the subprocess progressbar current value.
    Public Property SubprocessProgressValue As Integer Implements IProcessProgressGUI.SubprocessProgressValue
        Get
            Return SubprocessProgressbar.Value
        End Get
        Set(value As Integer)
            ' The value must lie within the subprocess range, which must be set first.
            SubprocessProgressbar.Value = value
        End Set
    End Property

    Dim _ProcessMessage As String
    'Gets or sets the current process message.
    Public Property ProcessMessage() As String Implements IProcessProgressGUI.ProcessMessage
        Get
            Return _ProcessMessage
        End Get
        Set(value As String)
            _ProcessMessage = value
            ' The counts are read when the message is set and are not refreshed when the bar moves
            ' later. Set the value and maximum first: "Plotting", 3 and 10 show "Plotting (3/10)".
            ProcessMessageLabel.Text = String.Format("{0} ({1}/{2})",
                                                                value,
                                                                ProcessProgressValue.ToString,
                                                                ProcessProgressMaxValue.ToString)

        End Set
    End Property

    Dim _SubprocessMessage As String
    'Gets or sets the current subprocess message.
    Public Property SubprocessMessage() As String Implements IProcessProgressGUI.SubprocessMessage
        Get
            Return _SubprocessMessage
        End Get
        Set(value As String)
            _SubprocessMessage = value
            ' The same rule applies here: the subprocess value and maximum must be set before this
            ' message, or the label shows stale counts.
            SubprocessMessageLabel.Text = String.Format("{0} ({1}/{2})",
                                                                value,
                                                                SubprocessProgressValue.ToString,
                                                                SubprocessProgressMaxValue.ToString)
        End Set
    End Property

    'Cancel button's click event handler.  This method cancels ProgressIndicator property if it is not set to nothing.
    Private _cancelled As Boolean = False
    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        ' The flag is set even when there is no ProgressIndicator, so callers that poll
        ' WasCancelled still see the cancel. It is never reset.
        _cancelled = True
        If Not IsNothing(Me.ProgressIndicator) Then
            Me.ProgressIndicator.Cancel()
        End If
    End Sub

    'Returns true if the user cancelled.
    Public Function WasCancelled() As Boolean Implements IProcessProgressGUI.WasCancelled
        Return _cancelled
    End Function

    Public Culture As CultureInfo

    Private Sub PlotManGUI_Load(sender As Object, e As EventArgs) Handles Me.Load
        LocalizeInterface(Culture)
        ' The form's icon is set to the application's icon.
        Me.Icon = My.Resources.Resources.icon
    End Sub

    Public Sub Form_Shown() Handles Me.Shown
    End Sub

    Private Sub LocalizeInterface(ByVal Culture As CultureInfo)
        'set the resource manager
        Dim rm As System.Resources.ResourceManager
        rm = Messages.ResourceManager
        ' Only the button is localized here. The title and messages come through the interface
        ' properties.
        CancelBtn.Text = rm.GetString("Cancel", Culture)
    End Sub

    Private Sub PlotManGUI_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Every close attempt, including the title bar button and calls to Close, is cancelled
        ' until MayClose is True. The owner must set MayClose before closing the window.
        If Not MayClose Then e.Cancel = True
    End Sub
End Class
