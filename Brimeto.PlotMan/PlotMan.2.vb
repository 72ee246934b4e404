Imports System.Drawing
Imports System.IO
Imports Brimeto.PIAFiles
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices


''' <summary>
''' Holds the output folder, file name, device pc3/pmp and plot settings. The constructor restores
''' the last paper, plot style and folder from the registry.
''' </summary>
Public Class PlotManConfig
    Public ReadOnly Property zoomExtentsPlot As Boolean
        Get
            Return PlotSettings.ZoomExtents
        End Get
    End Property
    Public Property targetPath As String
    Public Property targetFileName As String = "PlotMan_Project"
    Public configType As PlotManConfigType
    Private Property _SHXComments As SHXAsComments
    Public Property SHXComments As SHXAsComments
        Get
            Return _SHXComments
        End Get
        Set(value As SHXAsComments)
            ' Once the variable is missing, writes are ignored and the value stays NotAvailable.
            ' The variable is set before the field, so a failing write leaves the field unchanged.
            If _SHXComments = SHXAsComments.NotAvailable Then
                'PDFSHX variable is no longer available in this setup
            Else
                SetSystemVariable(PDFSHXVARNAME, Convert.ToInt16(value))
                _SHXComments = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shared, and switched to the EPDFSHX name by the constructor when PDFSHX is missing. The
    ''' switch holds for every later instance.
    ''' </summary>
    Private Shared PDFSHXVARNAME = "PDFSHX"
    Private Shared PDFSHXVARNAME_2017 = "EPDFSHX"
    Private _device As String
    Public Property device As String
        Get
            Return _device
        End Get
        Set(value As String)
            _device = value
        End Set
    End Property
    ''' <summary>
    ''' The setting may list several folders. For example, "a;;b" gives {"a", "b"}.
    ''' </summary>
    Public Function ctbpath() As String()
        Dim cfgobj, cfgfiles
        Dim cfgstring As String
        cfgobj = Autodesk.AutoCAD.ApplicationServices.Application.Preferences
        cfgfiles = cfgobj.Files
        cfgstring = cfgfiles.PrinterStyleSheetPath
        Return cfgstring.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
    End Function
    Public Function pc3path() As String
        Dim cfgobj, cfgfiles, cfgstring
        cfgobj = Autodesk.AutoCAD.ApplicationServices.Application.Preferences
        cfgfiles = cfgobj.Files
        cfgstring = cfgfiles.PrinterConfigPath
        Return cfgstring
    End Function
    Public Function pmppath() As String
        Dim cfgobj, cfgfiles, cfgstring
        cfgobj = Autodesk.AutoCAD.ApplicationServices.Application.Preferences
        cfgfiles = cfgobj.files
        cfgstring = cfgfiles.PrinterDescPath
        Return cfgstring
    End Function

    ''' <summary>
    ''' If device were a rooted path, Path.Combine would return it unchanged.
    ''' </summary>
    Public Function PlotManpc3() As String
        Return IO.Path.Combine(pc3path, device)
    End Function

    Public pmpfile As String = "PlotMan.pmp"
    Public Function PlotManpmp() As String
        Return IO.Path.Combine(pmppath, pmpfile)
    End Function
    ''' <summary>
    ''' Shared, and reset by each constructor to major and minor only, so the version ignores build
    ''' numbers.
    ''' </summary>
    Private Shared version As Version
    Public Sub UpdatePMPUserPaper(paper As PaperGeometry)
        Dim plt As New PlotManPMP(version, paper.WidthMM, paper.HeightMM, paper.Metric)
        plt.save(PlotManpmp)
    End Sub

    Public Property WriteLayers As Boolean = False
    Public Property DisableFrames As Boolean = True

    ''' <summary>
    ''' A missing or unreadable pc3 gives no layers and quality 300.
    ''' </summary>
    Public Sub readPc3()
        Try
            Dim pc3 As New PlotManPC3(version, PlotManpc3)
            WriteLayers = pc3.include_layers
            PlotSettings.Quality = pc3.resolution

        Catch
            WriteLayers = False
            PlotSettings.Quality = 300
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the rest of an existing pc3 and changes only resolution and layers.
    ''' </summary>
    Public Sub writePC3()
        Dim pc3 As PlotManPC3 = Nothing
        If IO.File.Exists(PlotManpc3) Then
            pc3 = New PlotManPC3(version, PlotManpc3)
        Else
            pc3 = New PlotManPC3(version)
        End If
        pc3.resolution = PlotSettings.Quality
        pc3.include_layers = WriteLayers
        pc3.save(PlotManpc3)
    End Sub

    ''' <summary>
    ''' Returns PlotSettingsGeneral until a specific set is assigned. The setter writes the pc3
    ''' before the swap, so the file receives the quality of the settings being replaced.
    ''' </summary>
    Public Property PlotSettings() As PlotManSettings
        Get
            Return If(IsNothing(_plotSettings), PlotSettingsGeneral, _plotSettings)
        End Get

        Set(value As PlotManSettings)
            writePC3()
            _plotSettings = value
        End Set
    End Property


    Public orderMode As Integer = 0
    Public invertOrder As Boolean = False

    Public Sub New()
        Dim ver As Version = Autodesk.AutoCAD.ApplicationServices.Core.Application.Version
        PlotManConfig.version = New Version(ver.Major, ver.Minor) 'This doesn't work in A2007
        'Figure out if PDFSHX is allowed to show as comments by default
        Dim rtn As Object = TryGetSystemVariable(PDFSHXVARNAME)
        If IsNothing(rtn) Then
            PDFSHXVARNAME = PDFSHXVARNAME_2017
            rtn = TryGetSystemVariable(PDFSHXVARNAME)
        End If
        If IsNothing(rtn) Then
            'PDFSHX variable is no longer available in this setup
            _SHXComments = SHXAsComments.NotAvailable
        Else
            _SHXComments = CType(rtn, SHXAsComments)
        End If

        _device = "PlotMan.pc3"
        Dim regh As New Utils.RegistryHelper("PlotMan")
        ' Blank or missing values fall back to A3 paper and monochrome.ctb.
        Dim LastPaper As String = regh.GetProductSetting("LastPaper")
        Dim LastPlotStyle As String = regh.GetProductSetting("LastPlotStyle")
        If String.IsNullOrWhiteSpace(LastPaper) Then
            LastPaper = "A3"
        End If
        If String.IsNullOrWhiteSpace(LastPlotStyle) Then
            LastPlotStyle = "monochrome.ctb"
        End If

        PlotSettingsGeneral.PaperData.Add(PlotManSettings.PaperPrefix + LastPaper, LastPlotStyle)
        ' Must follow the assignments to _device and version, since PlotManpc3 and the pc3 reader
        ' depend on them.
        readPc3()
        configType = PlotManConfigType.FilePerSheet
        targetPath = regh.GetProductSetting("PDFPath")
        ' The saved folder is used only if it still exists; otherwise the user's Documents folder
        ' is used.
        If String.IsNullOrWhiteSpace(targetPath) Or Not IO.Directory.Exists(targetPath) Then
            targetPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
    End Sub

    ''' <summary>
    ''' With force, rewrites the pc3 and a default-paper pmp before checking. Returns True only when
    ''' both files exist.
    ''' </summary>
    Public Function ensureSupportFiles(Optional force As Boolean = True) As Boolean
        If force Then
            writePC3()
            UpdatePMPUserPaper(New PaperGeometry())
        End If
        Return IO.File.Exists(PlotManpc3) And IO.File.Exists(PlotManpmp)
    End Function



    ''' <summary>
    ''' Field initializers run before the constructor body, so this is ready when New adds the last
    ''' paper.
    ''' </summary>
    Public PlotSettingsGeneral As New PlotManSettings(PlotManSettings.FailReason.None)
    Private _plotSettings As PlotManSettings = Nothing
End Class

''' <summary>
''' Wraps either a path, opened on demand and closed by releaseDocument, or an already open
''' document, which is never closed here.
''' </summary>
Public Class PlotManDocument
    Private isPath As Boolean
    Private _path As String
    Private _acDocument As Document
    Private processed As Boolean = False
    Private msgs As New List(Of String)
    Friend SheetCount As Integer = 0
    Public Property PlotSettings As PlotManSettings = Nothing
    ''' <summary>
    ''' Once getDocument has run with no messages, this is empty, and the command treats that as
    ''' success.
    ''' </summary>
    Public ReadOnly Property status As String
        Get
            If msgs.Count = 0 And Not processed Then
                Return "*No procesado*"
            Else
                Return String.Join(vbNewLine, msgs)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Duplicates are dropped, so a repeated failure is listed once.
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
    ''' Marks the document processed even when opening fails. Opens read-only, and reopens after a
    ''' release. Only AutoCAD runtime exceptions are caught.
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
    ''' The field is cleared before closing, so a failed close still lets getDocument reopen.
    ''' Changes are discarded, so frame overrides never reach the file.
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
    ''' Makes up to four attempts. LayoutManager.Current acts on the working database, so Doc must
    ''' be current.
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

    Private EnvironmentOverriden As Object = False
    Private DgnFrame As Integer = 0
    Private DwfFrame As Integer = 0
    Private PdfFrame As Integer = 0
    Private XclipFrame As Integer = 0
    ''' <summary>
    ''' Only the four frame values below are saved. The image frame turned off here is not put back
    ''' by RestoreEnvironment. A failure on the image variables is swallowed.
    ''' </summary>
    Public Sub OverrideEnvironment(ByRef pmConfig As PlotManConfig)
        If Not pmConfig.DisableFrames Then Return
        Dim Doc As Document = getDocument()
        If IsNothing(Doc) Then Return
        Using Doc.LockDocument
            ' Disable raster image frames and underlay frames while publishing
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Try
                    Dim nod As DBDictionary =
                        DirectCast(tr.GetObject(
                            db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)

                    ' Try to get the existing sub-dictionary (createIfNotFound == False)

                    Dim rv As RasterVariables = Nothing
                    Dim rvName As String = "ACAD_IMAGE_VARS"
                    If nod.Contains(rvName) Then
                        Dim rvId As ObjectId = nod.GetAt(rvName)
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

            db.DgnFrame = 0
            db.DwfFrame = 0
            db.PdfFrame = 0
            db.XclipFrame = 0
            EnvironmentOverriden = True
        End Using
    End Sub


    Public Sub RestoreEnvironment()
        If Not EnvironmentOverriden Then Return

        ' Call this before releaseDocument. Afterwards, getDocument would reopen a fresh copy, and
        ' the flag stays set.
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
