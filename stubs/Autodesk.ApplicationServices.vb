' Stands in for the CAD host's application and documents (Autodesk.AutoCAD.ApplicationServices,
' .ApplicationServices.Core, .EditorInput): the open drawings, system variables, dialogs, the Idle
' event and the support folders.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public Class Application
        Protected Sub New()
        End Sub

        Private Shared ReadOnly _variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"BACKGROUNDPLOT", CShort(2)},
            {"PDFSHX", CShort(1)}}

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
        Public Shared ReadOnly Property Version As New Version(25, 0)
        Public Shared ReadOnly Property MainWindow As New Autodesk.AutoCAD.Windows.Window

        ''' <summary>
        ''' Read late-bound, as .Files.PrinterStyleSheetPath and so on.
        ''' </summary>
        Public Shared ReadOnly Property Preferences As Object = New Preferences

        Public Shared Event Idle As EventHandler

        ''' <summary>
        ''' The host program raises Idle through this.
        ''' </summary>
        Friend Shared Sub RaiseIdle()
            RaiseEvent Idle(Nothing, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Throws for a variable the host does not know.
        ''' </summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            If Not _variables.ContainsKey(name) Then Throw New Autodesk.AutoCAD.Runtime.Exception($"eInvalidInput: unknown system variable '{name}'")
            Return _variables(name)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            GetSystemVariable(name)
            _variables(name) = value
        End Sub

        Public Shared Function TryGetSystemVariable(name As String) As Object
            Dim value As Object = Nothing
            _variables.TryGetValue(name, value)
            Return value
        End Function

        Public Shared Sub ShowAlertDialog(message As String)
            MessageBox.Show(message)
        End Sub

        Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
            Return formToShow.ShowDialog()
        End Function

        Public Shared Sub ShowModelessDialog(formToShow As Form)
            formToShow.Show()
        End Sub

        Public Shared Sub ShowModalWindow(window As Form)
            window.ShowDialog()
        End Sub
    End Class

    ''' <summary>
    ''' Support folders under %ACADHOST_ROOT% (else LocalApplicationData\AcadHost), made on first use.
    ''' The plot style folder gets the placeholder styles shipped next to AcadHost.exe.
    ''' </summary>
    Public Class Preferences
        Public ReadOnly Property Files As New PreferencesFiles
    End Class

    Public Class PreferencesFiles
        Public ReadOnly Property PrinterStyleSheetPath As String
            Get
                Dim dir As String = Folder("Plot Styles")
                Dim shipped As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(PreferencesFiles).Assembly.CodeBase).LocalPath), "support", "Plot Styles")
                If Directory.Exists(shipped) Then
                    For Each f As String In Directory.GetFiles(shipped)
                        Dim target As String = Path.Combine(dir, Path.GetFileName(f))
                        If Not File.Exists(target) Then File.Copy(f, target)
                    Next
                End If
                Return dir
            End Get
        End Property

        Public ReadOnly Property PrinterConfigPath As String
            Get
                Return Folder("Plotters")
            End Get
        End Property

        Public ReadOnly Property PrinterDescPath As String
            Get
                Return Folder(Path.Combine("Plotters", "PMP Files"))
            End Get
        End Property

        Private Shared Function Folder(name As String) As String
            Dim root As String = Environment.GetEnvironmentVariable("ACADHOST_ROOT")
            If String.IsNullOrEmpty(root) Then root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "AcadHost")
            Return Directory.CreateDirectory(Path.Combine(root, name)).FullName
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    ''' <summary>
    ''' The same shared members as Core.Application.
    ''' </summary>
    Public Class Application
        Inherits Core.Application
    End Class

    Public Enum DocumentLockMode
        ProtectedAutoWrite
    End Enum

    Public Class DocumentLock
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Friend Previous As Document

        Friend Sub New(name As String, database As Database)
            Me.Name = name
            Me.Database = database
            Editor = New Editor(Me)
        End Sub

        ''' <summary>
        ''' The full path of the drawing.
        ''' </summary>
        Public ReadOnly Property Name As String
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function

        Public Function LockDocument(lockMode As DocumentLockMode, globalCommandName As String, localCommandName As String, promptIfFails As Boolean) As DocumentLock
            Return New DocumentLock()
        End Function

        ''' <summary>
        ''' Closes without saving; the drawing that was active before this one opened becomes active
        ''' again (or the last one opened, when that one is closed too).
        ''' </summary>
        Public Sub CloseAndDiscard()
            Core.Application.DocumentManager.Close(Me)
        End Sub
    End Class

    Public Class DocumentCollection
        Private ReadOnly _documents As New List(Of Document)

        Public ReadOnly Property MdiActiveDocument As Document

        ''' <summary>
        ''' Opens the drawing and makes it the active one. A missing or unreadable file throws
        ''' Autodesk.AutoCAD.Runtime.Exception.
        ''' </summary>
        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Dim db As New Database(False, False)
            db.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, False, Nothing)
            Return Activate(New Document(Path.GetFullPath(fileName), db))
        End Function

        Friend Function Activate(doc As Document) As Document
            doc.Previous = MdiActiveDocument
            _documents.Add(doc)
            _MdiActiveDocument = doc
            Return doc
        End Function

        Friend Sub Close(doc As Document)
            _documents.Remove(doc)
            If MdiActiveDocument Is doc Then
                _MdiActiveDocument = If(_documents.Contains(doc.Previous), doc.Previous, _documents.LastOrDefault())
            End If
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' The current view is the one of the drawing's current layout; setting it is a change that
    ''' transactions roll back.
    ''' </summary>
    Public Class Editor
        Private ReadOnly _document As Autodesk.AutoCAD.ApplicationServices.Document

        Friend Sub New(document As Autodesk.AutoCAD.ApplicationServices.Document)
            _document = document
        End Sub

        Public Function GetCurrentView() As ViewTableRecord
            Dim layout As Layout = _document.Database.CurrentLayout
            Return New ViewTableRecord With {.ViewDirection = layout.ViewDirection, .ViewTwist = layout.ViewTwist, .Target = layout.ViewTarget}
        End Function

        Public Sub SetCurrentView(value As ViewTableRecord)
            Dim layout As Layout = _document.Database.CurrentLayout
            layout.WillChange()
            layout.ViewDirection = value.ViewDirection
            layout.ViewTwist = value.ViewTwist
            layout.ViewTarget = value.Target
        End Sub
    End Class

End Namespace
