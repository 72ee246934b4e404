' Stand-in for the maker's platform library Brimeto.AuthAPI (licence, sign-in, feedback, logger and
' assembly resolver). Plain: the licence server stand-in always refuses, nothing is sent anywhere.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace Brimeto.AuthAPI

    Public Class UserStatus
        Public Shared ReadOnly Property Status As New UserStatus

        Public Function LeaseManagerFromAssembly(product As String, assembly As Assembly, publicKey As String, flag As Boolean) As LeaseManager
            Return New LeaseManager(product, assembly)
        End Function

        ''' <summary>
        ''' Opens the maker's page for path with the shell. The base address is BRIMETO_WEB_ROOT when set.
        ''' </summary>
        Public Function OpenUrl(path As String) As Boolean
            Dim root = Environment.GetEnvironmentVariable("BRIMETO_WEB_ROOT")
            If String.IsNullOrEmpty(root) Then root = "https://vendor.example"
            Try
                Process.Start(New ProcessStartInfo(root.TrimEnd("/"c) & path) With {.UseShellExecute = True})
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    Public Class LeaseState
        ''' <summary>
        ''' Always False: the licence server stand-in refuses every lease.
        ''' </summary>
        Public ReadOnly Property MayUse As Boolean = False
    End Class

    Public Class LeaseManager
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public ReadOnly Property Name As String
        Public ReadOnly Property Version As String
        Public ReadOnly Property Settings As Brimeto.Utils.RegistryHelper
        Public ReadOnly Property LeaseState As New LeaseState
        Public Property LocalExecutions As Integer
        Public Property LocalFilesProcessed As Integer

        Public Sub New(product As String, assembly As Assembly)
            Dim an = assembly.GetName()
            Name = an.Name
            Version = an.Version.ToString()
            Settings = New Brimeto.Utils.RegistryHelper(product)
        End Sub

        Public ReadOnly Property WindowTitle As String
            Get
                Return Name & " v" & Version & " - licence refused"
            End Get
        End Property
    End Class

    Public Class AssemblyResolver
        ''' <summary>
        ''' The assembly of that name from the calling plug-in's folder, or Nothing when the file is not there.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Shared Function ResolveBrimetoAssembly(args As ResolveEventArgs, flag As Boolean) As Assembly
            Dim folder = Path.GetDirectoryName(Assembly.GetCallingAssembly().Location)
            Dim file = Path.Combine(folder, New AssemblyName(args.Name).Name & ".dll")
            If IO.File.Exists(file) Then Return Assembly.LoadFrom(file)
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Writes the Trace output to &lt;temp&gt;/&lt;product&gt;.log between SetupLogger and Shutdown.
    ''' </summary>
    Public Class CMLLoggerManager
        Public Shared ReadOnly Property Instance As New CMLLoggerManager
        Private _listener As TextWriterTraceListener

        Public Shared Sub SetupLogger(product As String)
            Instance.Shutdown()
            Instance._listener = New TextWriterTraceListener(Path.Combine(Path.GetTempPath(), product & ".log"))
            Trace.Listeners.Add(Instance._listener)
            Trace.AutoFlush = True
            Trace.TraceInformation("{0}: logger started", product)
        End Sub

        Public Sub Shutdown()
            If IsNothing(_listener) Then Return
            Trace.Listeners.Remove(_listener)
            _listener.Close()
            _listener = Nothing
        End Sub
    End Class

End Namespace

Namespace Brimeto.AuthAPI.View

    ''' <summary>
    ''' Tells the user the lease state of DataContext.AppInfo (a LeaseManager). OK closes it.
    ''' </summary>
    Public Class LicenseCheckWindow
        Inherits Form

        Public Property DataContext As Object
        Private ReadOnly _message As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(10)}

        Public Sub New()
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Text = "Licence"
            ClientSize = New Size(360, 120)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(_message)
            Controls.Add(ok)
            AcceptButton = ok
            CancelButton = ok
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            Dim info As LeaseManager = DataContext.AppInfo
            _message.Text = info.Name & " v" & info.Version & ": the licence server refused the lease." & vbCrLf &
                "May use: " & If(info.LeaseState.MayUse, "yes", "no")
            MyBase.OnLoad(e)
        End Sub
    End Class

    ''' <summary>
    ''' Modal boxes for an error report and for feedback. Nothing is sent anywhere.
    ''' </summary>
    Public Class ReporterDialog
        Inherits Form

        Private Sub New(title As String, text As String, readOnlyText As Boolean)
            Dim box As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill,
                .Text = text, .ReadOnly = readOnlyText}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Me.Text = title
            ClientSize = New Size(480, 280)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(box)
            Controls.Add(ok)
            AcceptButton = ok
            CancelButton = ok
        End Sub

        Public Shared Sub ReportException(ex As Exception, owner As IWin32Window)
            Using dlg As New ReporterDialog("Error report", ex.Message & vbCrLf & vbCrLf & ex.ToString(), True)
                dlg.ShowDialog(owner)
            End Using
        End Sub

        Public Shared Sub ReportFeedback(owner As IWin32Window)
            Using dlg As New ReporterDialog("Feedback", "", False)
                dlg.ShowDialog(owner)
            End Using
        End Sub
    End Class

End Namespace
