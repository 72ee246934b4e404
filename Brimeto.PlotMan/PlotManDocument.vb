' Wraps one drawing for a batch run, given either as a file path or as a drawing that is already
' open. A path-based drawing is opened read-only on demand by getDocument and closed without
' saving by releaseDocument; a drawing passed in as a Document is never opened or closed here.
' Failures are collected as distinct messages that status reports. OverrideEnvironment saves and
' then zeroes the DGN, DWF, PDF and Xclip frame variables and turns image frames off, and
' RestoreEnvironment writes the saved values back. Both call getDocument, so a path-based drawing
' that was already released is opened again.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PlotManDocument
    ''' <summary>
    ''' True for the path constructor; it decides whether this class opens and closes the drawing
    ''' itself.
    ''' </summary>
    Private isPath As Boolean
    Private _path As String
    Private _acDocument As Document
    ''' <summary>
    ''' Set by getDocument even when opening fails, so status stops showing the placeholder from
    ''' then on.
    ''' </summary>
    Private processed As Boolean = False
    Private msgs As New List(Of String)
    Friend SheetCount As Integer = 0
    Public Property PlotSettings As PlotManSettings = Nothing
    Public ReadOnly Property status As String
        Get
            ' Before any processing and with no messages this gives the placeholder; once
            ' processed with no messages it gives an empty string, since joining an empty list
            ' yields "".
            If msgs.Count = 0 And Not processed Then
                Return "*No procesado*"
            Else
                Return String.Join(vbNewLine, msgs)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Duplicates are dropped, so an open that fails on every retry of MakeLayoutCurrent adds
    ''' "Problema al abrir" only once.
    ''' </summary>
    Public Sub newMsg(ByRef msg As String)
        If Not msgs.Contains(msg) Then msgs.Add(msg)
    End Sub

    Public Sub New(path As String)
        isPath = True
        _path = path
        _acDocument = Nothing
    End Sub
    Public Sub New(acDocument As Document)
        isPath = False
        _acDocument = acDocument
    End Sub
    Public ReadOnly Property FromDocument As Boolean
        Get
            Return Not isPath
        End Get
    End Property

    ''' <summary>
    ''' Opens the file only on the first call for a path, read-only, and later calls reuse that
    ''' Document. Only the host's runtime exception is caught and reported as Nothing; other
    ''' exceptions propagate.
    ''' </summary>
    Public Function getDocument() As Document
        processed = True
        If isPath And IsNothing(_acDocument) Then
            Try
                _acDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Open(_path, True)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                newMsg("Problema al abrir")
                Return Nothing
            End Try
        End If
        Return _acDocument
    End Function

    ''' <summary>
    ''' The field is cleared before the close, so even a failed close leaves Nothing and the next
    ''' getDocument opens the file anew. A drawing passed in as a Document is left open and counts
    ''' as success.
    ''' </summary>
    Public Function releaseDocument() As Boolean
        If isPath And Not IsNothing(_acDocument) Then
            Try
                Dim olddoc As Document = _acDocument
                _acDocument = Nothing
                olddoc.CloseAndDiscard()
                Return True
            Catch
                newMsg("Problema al cerrar")
                Return False
            End Try
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' For a path this returns the stored path even before the file is opened; otherwise it is the
    ''' open document's Name.
    ''' </summary>
    Public Function GetPath() As String
        If isPath Then
            Return _path
        Else
            Return _acDocument.Name
        End If
    End Function

    Public Function GetDirectoryName() As String
        Return Path.GetDirectoryName(GetPath())
    End Function
    Public Function GetFileName() As String
        Return Path.GetFileName(GetPath())
    End Function
    Public Function GetFileNameWithoutExtension() As String
        Return Path.GetFileNameWithoutExtension(GetPath())
    End Function

    ''' <summary>
    ''' Makes up to four attempts: iter becomes 1, 2, 3 and 4 after each failure, and the loop ends
    ''' once it passes 3, returning False. LayoutManager.Current acts on the host's active drawing.
    ''' </summary>
    Public Function MakeLayoutCurrent(layoutName As String) As Boolean
        Dim Res = True
        Dim iter = 0
        Do
            Dim Doc As Document = getDocument()
            If IsNothing(Doc) Then Return False
            Using Doc.LockDocument
                Using tr As Transaction = Doc.Database.TransactionManager.StartTransaction
                    Dim Layouts As LayoutManager = LayoutManager.Current
                    Try
                        Layouts.CurrentLayout = layoutName
                        tr.Commit()
                        Res = True
                    Catch ex As Exception
                        Res = False
                    End Try
                End Using
            End Using
            If Res Then Return Res
            iter += 1
        Loop Until iter > 3
        Return Res
    End Function

    ''' <summary>
    ''' Guards RestoreEnvironment so that the zero defaults below are never written back when the
    ''' override did not run.
    ''' </summary>
    Private EnvironmentOverriden As Boolean = False
    Private DgnFrame As Integer = 0
    Private DwfFrame As Integer = 0
    Private PdfFrame As Integer = 0
    Private XclipFrame As Integer = 0
    ''' <summary>
    ''' Returns at once when DisableFrames is off or the drawing cannot be opened.
    ''' </summary>
    Public Sub OverrideEnvironment(ByRef pmConfig As PlotManConfig)
        If Not pmConfig.DisableFrames Then Return
        Dim Doc As Document = getDocument()
        If IsNothing(Doc) Then Return
        Using Doc.LockDocument
            ' Disable raster image frames and underlay frames while publishing
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' A failure anywhere in the image-frame step is swallowed; the four frame
                ' variables are still saved and zeroed afterwards.
                Try
                    Dim nod As DBDictionary =
                        DirectCast(tr.GetObject(
                            db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)

                    ' Try to get the existing sub-dictionary (createIfNotFound == False)

                    Dim rv As RasterVariables = Nothing
                    Dim rvName As String = "ACAD_IMAGE_VARS"
                    If nod.Contains(rvName) Then
                        Dim rvId As ObjectId = nod.GetAt(rvName)
                        ' An existing entry is opened for write so its ImageFrame can be changed;
                        ' otherwise a new one is added to the named objects dictionary.
                        rv = DirectCast(tr.GetObject(rvId, OpenMode.ForWrite), RasterVariables)
                    Else
                        rv = New RasterVariables()

                        ' Make sure the Dictionary is open for write
                        nod.UpgradeOpen()
                        nod.SetAt(rvName, rv)
                        tr.AddNewlyCreatedDBObject(rv, True)
                    End If

                    rv.ImageFrame = FrameSetting.ImageFrameOff

                    tr.Commit()
                Catch
                End Try
            End Using

            ' Store the current frame settings
            Me.DgnFrame = db.DgnFrame
            Me.DwfFrame = db.DwfFrame
            Me.PdfFrame = db.PdfFrame
            Me.XclipFrame = db.XclipFrame

            ' The old values must be saved before zeroing, or RestoreEnvironment would write back
            ' zeros.
            db.DgnFrame = 0
            db.DwfFrame = 0
            db.PdfFrame = 0
            db.XclipFrame = 0
            EnvironmentOverriden = True
        End Using
    End Sub


    ''' <summary>
    ''' The flag is not cleared, so a second call writes the same saved values again.
    ''' </summary>
    Public Sub RestoreEnvironment()
        If Not EnvironmentOverriden Then Return

        Dim Doc As Document = getDocument()
        If IsNothing(Doc) Then Return

        'Restore the database raster frames visibility.
        Using Doc.LockDocument
            With Doc.Database
                .DgnFrame = DgnFrame
                .DwfFrame = DwfFrame
                .PdfFrame = PdfFrame
                .XclipFrame = XclipFrame
            End With
        End Using
    End Sub

End Class
