' Holds the settings for one plot job: target folder and file name, output device, the PDF SHX
' text mode and the plot settings. It locates the PlotMan.pc3 and PlotMan.pmp support files
' through AutoCAD's file preferences. The constructor records the AutoCAD version, finds which SHX
' system variable exists, and reads the last paper, plot style and PDF folder from the registry
' before loading quality and layer options from the pc3. PlotSettings returns a per-job override
' when one is set and otherwise the general settings, and assigning it writes the pc3 first.
Imports System.Drawing
Imports Brimeto.PIAFiles
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application


Public Class PlotManConfig
    ''' <summary>
    ''' Follows whichever settings object PlotSettings currently returns.
    ''' </summary>
    Public ReadOnly Property zoomExtentsPlot As Boolean
        Get
            Return PlotSettings.ZoomExtents
        End Get
    End Property
    Public Property targetPath As String
    Public Property targetFileName As String = "PlotMan_Project"
    Public configType As PlotManConfigType
    Private Property _SHXComments As SHXAsComments
    ''' <summary>
    ''' Assigning a value writes it to the SHX system variable as an Int16 and stores it, unless the
    ''' stored value is already NotAvailable, in which case nothing changes.
    ''' </summary>
    Public Property SHXComments As SHXAsComments
        Get
            Return _SHXComments
        End Get
        Set(value As SHXAsComments)
            If _SHXComments = SHXAsComments.NotAvailable Then
                'PDFSHX variable is no longer available in this setup
            Else
                SetSystemVariable(PDFSHXVARNAME, Convert.ToInt16(value))
                _SHXComments = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shared; the constructor may switch it to the alternative name, and that choice then holds
    ''' for every later instance.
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
    ''' Splits the semicolon-separated search path and drops empty entries, so "C:\a;;C:\b" yields
    ''' two folders.
    ''' </summary>
    Public Function ctbpath() As String()
        Dim cfgstring As String = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Files.PrinterStyleSheetPath
        Return cfgstring.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
    End Function
    Public Function pc3path() As String
        Return Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Files.PrinterConfigPath
    End Function
    Public Function pmppath() As String
        Return Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Files.PrinterDescPath
    End Function

    Public Function PlotManpc3() As String
        Return IO.Path.Combine(pc3path, device)
    End Function

    Public pmpfile As String = "PlotMan.pmp"
    Public Function PlotManpmp() As String
        Return IO.Path.Combine(pmppath, pmpfile)
    End Function
    Private Shared version As Version
    ''' <summary>
    ''' Writes the pmp file with the paper size in millimetres and its metric flag, using the
    ''' version recorded by the constructor.
    ''' </summary>
    Public Sub UpdatePMPUserPaper(paper As PaperGeometry)
        Dim plt As New PlotManPMP(version, paper.WidthMM, paper.HeightMM, paper.Metric)
        plt.save(PlotManpmp)
    End Sub

    Public Property WriteLayers As Boolean = False
    Public Property DisableFrames As Boolean = True

    ''' <summary>
    ''' Falls back to no layers and a quality of 300 if the pc3 is missing or cannot be read.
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
    ''' Starts from the existing pc3 when there is one, otherwise from a new one, and overwrites
    ''' only resolution and include_layers before saving.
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

    Public Property PlotSettings() As PlotManSettings
        Get
            Return If(IsNothing(_plotSettings), PlotSettingsGeneral, _plotSettings)
        End Get

        Set(value As PlotManSettings)
            ' writePC3 runs before the new value is stored, so the quality written comes from the
            ' settings being replaced.
            writePC3()
            _plotSettings = value
        End Set
    End Property


    Public orderMode As Integer = 0
    Public invertOrder As Boolean = False

    Public Sub New()
        Dim ver As Version = Autodesk.AutoCAD.ApplicationServices.Core.Application.Version
        ' The version is cut to major.minor and kept in a shared field for the pc3 and pmp readers
        ' and writers.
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
        Dim LastPaper As String = regh.GetProductSetting("LastPaper")
        Dim LastPlotStyle As String = regh.GetProductSetting("LastPlotStyle")
        If String.IsNullOrWhiteSpace(LastPaper) Then
            LastPaper = "A3"
        End If
        If String.IsNullOrWhiteSpace(LastPlotStyle) Then
            LastPlotStyle = "monochrome.ctb"
        End If

        ' With empty registry values, the key is PaperPrefix followed by "A3", mapped to
        ' "monochrome.ctb".
        PlotSettingsGeneral.PaperData.Add(PlotManSettings.PaperPrefix + LastPaper, LastPlotStyle)
        readPc3()
        configType = PlotManConfigType.FilePerSheet
        targetPath = regh.GetProductSetting("PDFPath")
        ' An empty or no longer existing saved folder falls back to the user's Documents folder.
        If String.IsNullOrWhiteSpace(targetPath) Or Not IO.Directory.Exists(targetPath) Then
            targetPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
    End Sub

    ''' <summary>
    ''' With force, both support files are rewritten first, the pmp using a default PaperGeometry.
    ''' The result is True only if both files exist afterwards.
    ''' </summary>
    Public Function ensureSupportFiles(Optional force As Boolean = True) As Boolean
        If force Then
            writePC3()
            UpdatePMPUserPaper(New PaperGeometry())
        End If
        Return IO.File.Exists(PlotManpc3) And IO.File.Exists(PlotManpmp)
    End Function



    ''' <summary>
    ''' Field initializers run before the constructor body, so this object already exists when the
    ''' constructor adds paper data to it.
    ''' </summary>
    Public PlotSettingsGeneral As New PlotManSettings(PlotManSettings.FailReason.None)
    Private _plotSettings As PlotManSettings = Nothing
End Class
