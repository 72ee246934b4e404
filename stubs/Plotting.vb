Imports System.Collections.Specialized
Imports System.Globalization
Imports System.IO.Compression
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.PlottingServices
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

' Stands in for the CAD host's plot settings (DatabaseServices) and its plot engine
' (PlottingServices). Devices are the PC3 files of the printer config folder, papers come from the
' PMP file the PC3 names (printer description folder), both as Brimeto.PIAFiles writes them. The
' engine is a plain renderer: a PDF page per plotted page, of the paper's size, with the layout's
' name and its lines.

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum PlotRotation
        Degrees000
        Degrees090
        Degrees180
        Degrees270
    End Enum

    Public Enum PlotType
        Extents
        Window
    End Enum

    Public Enum StdScaleType
        StdScale1To1
    End Enum

    ''' <summary>
    ''' What a plot uses: device, paper, rotation, area and style. The validator fills it.
    ''' </summary>
    Public Class PlotSettings
        Public Sub New(modelType As Boolean)
            Me.ModelType = modelType
        End Sub

        Public Property ModelType As Boolean
        Public Property PlotConfigurationName As String
        Public Property CanonicalMediaName As String
        Public Property PlotRotation As PlotRotation
        Public Property PlotType As PlotType
        Public Property PlotOrigin As Point2d
        Public Property PlotWindowArea As Extents2d
        Public Property StdScaleType As StdScaleType
        Public Property PlotCentered As Boolean
        Public Property CurrentStyleSheet As String
        Public Property PlotPlotStyles As Boolean
        Public Property PrintLineweights As Boolean
        Public Property PlotTransparency As Boolean
        ''' <summary>
        ''' The papers of the device's PMP: name -> {width, height} in mm, in file order.
        ''' </summary>
        Friend ReadOnly Papers As New Dictionary(Of String, Double())

        ''' <summary>
        ''' The chosen paper's width and height in mm, before the plot rotation.
        ''' </summary>
        Public ReadOnly Property PlotPaperSize As Point2d
            Get
                Dim size As Double() = Papers(CanonicalMediaName)
                Return New Point2d(size(0), size(1))
            End Get
        End Property

        ''' <summary>
        ''' Layouts carry no plot settings in the stand-in; only the space is taken over.
        ''' </summary>
        Public Sub CopyFrom(other As DBObject)
            If TypeOf other Is Layout Then ModelType = CType(other, Layout).ModelType
        End Sub
    End Class

    Public Class PlotSettingsValidator
        Public Shared ReadOnly Property Current As New PlotSettingsValidator

        Private Shared ReadOnly Property Files As Object
            Get
                Return Autodesk.AutoCAD.ApplicationServices.Core.Application.Preferences.Files
            End Get
        End Property

        ''' <summary>
        ''' The .pc3 files of the printer config folder.
        ''' </summary>
        Public Function GetPlotDeviceList() As StringCollection
            Dim list As New StringCollection
            For Each f As String In Directory.GetFiles(CStr(Files.PrinterConfigPath))
                If Path.GetExtension(f).ToLowerInvariant() = ".pc3" Then list.Add(Path.GetFileName(f))
            Next
            Return list
        End Function

        ''' <summary>
        ''' The .ctb and .stb files of the plot style folders (the setting may list several, split by ";").
        ''' </summary>
        Public Function GetPlotStyleSheetList() As StringCollection
            Dim list As New StringCollection
            For Each folder As String In CStr(Files.PrinterStyleSheetPath).Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
                For Each f As String In Directory.GetFiles(folder)
                    Dim ext As String = Path.GetExtension(f).ToLowerInvariant()
                    If ext = ".ctb" OrElse ext = ".stb" Then list.Add(Path.GetFileName(f))
                Next
            Next
            Return list
        End Function

        ''' <summary>
        ''' Reads the device's PC3 and the papers of the PMP it names. A missing or unreadable file
        ''' throws.
        ''' </summary>
        Public Sub SetPlotConfigurationName(settings As PlotSettings, plotDeviceName As String, mediaName As String)
            Dim pc3 = PIAReader.Read(Path.Combine(CStr(Files.PrinterConfigPath), plotDeviceName), "PC3VER1")
            Dim pmp = PIAReader.Read(Path.Combine(CStr(Files.PrinterDescPath), pc3("mod/device/pmp")), "PMPVER1")
            settings.Papers.Clear()
            For Each key As String In pmp.Keys.Where(Function(k) k.StartsWith("mod/media/") AndAlso k.EndsWith("/width"))
                Dim paper As String = key.Substring(0, key.Length - "/width".Length)
                Dim mmPerUnit As Double = If(pmp(paper & "/units") = "inches", 25.4, 1)
                settings.Papers(paper.Substring("mod/media/".Length)) = {
                    Double.Parse(pmp(key), CultureInfo.InvariantCulture) * mmPerUnit,
                    Double.Parse(pmp(paper & "/height"), CultureInfo.InvariantCulture) * mmPerUnit}
            Next
            settings.PlotConfigurationName = plotDeviceName
            settings.CanonicalMediaName = mediaName
        End Sub

        Public Sub RefreshLists(settings As PlotSettings)
        End Sub

        Public Function GetCanonicalMediaNameList(settings As PlotSettings) As StringCollection
            Dim list As New StringCollection
            list.AddRange(settings.Papers.Keys.ToArray())
            Return list
        End Function

        ''' <summary>
        ''' The stand-in's papers have no localised names.
        ''' </summary>
        Public Function GetLocaleMediaName(settings As PlotSettings, canonicalName As String) As String
            Return canonicalName
        End Function

        ''' <summary>
        ''' The device's files are read again, so a PMP rewritten since (the user paper) is what plots.
        ''' </summary>
        Public Sub SetCanonicalMediaName(settings As PlotSettings, mediaName As String)
            SetPlotConfigurationName(settings, settings.PlotConfigurationName, mediaName)
        End Sub

        Public Sub SetPlotRotation(settings As PlotSettings, rotation As PlotRotation)
            settings.PlotRotation = rotation
        End Sub

        Public Sub SetPlotType(settings As PlotSettings, type As PlotType)
            settings.PlotType = type
        End Sub

        Public Sub SetPlotOrigin(settings As PlotSettings, origin As Point2d)
            settings.PlotOrigin = origin
        End Sub

        Public Sub SetPlotWindowArea(settings As PlotSettings, window As Extents2d)
            settings.PlotWindowArea = window
        End Sub

        Public Sub SetStdScaleType(settings As PlotSettings, scaleType As StdScaleType)
            settings.StdScaleType = scaleType
        End Sub

        Public Sub SetPlotCentered(settings As PlotSettings, isCentered As Boolean)
            settings.PlotCentered = isCentered
        End Sub

        Public Sub SetCurrentStyleSheet(settings As PlotSettings, styleSheetName As String)
            settings.CurrentStyleSheet = styleSheetName
        End Sub
    End Class

    ''' <summary>
    ''' Reads a PIA file (header line with the file type, codec line, zlib-compressed tree) into
    ''' "group/.../key" -> value, strings unquoted. Throws for a missing file or another type.
    ''' </summary>
    Friend Module PIAReader
        Function Read(path As String, fileType As String) As Dictionary(Of String, String)
            Dim bytes As Byte() = File.ReadAllBytes(path)
            Dim lines As String() = Encoding.ASCII.GetString(bytes, 0, Math.Min(bytes.Length, 80)).Split({vbCrLf}, StringSplitOptions.None)
            If lines.Length < 3 OrElse Not lines(0).StartsWith("PIAFILEVERSION_") OrElse Not lines(0).Contains($",{fileType},") OrElse lines(1) <> "pmzlibcodec" Then
                Throw New InvalidDataException($"'{path}' is not a {fileType} file.")
            End If
            ' After both lines, their line breaks and the 2-byte zlib header.
            Dim start As Integer = lines(0).Length + lines(1).Length + 4 + 2
            Dim text As String
            Using z As New DeflateStream(New MemoryStream(bytes, start, bytes.Length - start), CompressionMode.Decompress),
                  r As New StreamReader(z, Encoding.UTF8)
                text = r.ReadToEnd()
            End Using
            Dim values As New Dictionary(Of String, String)
            Dim groups As New List(Of String)
            For Each raw As String In text.Split(ChrW(10))
                Dim line As String = raw.Trim()
                If line.EndsWith("{") Then
                    groups.Add(line.TrimEnd("{"c))
                ElseIf line = "}" Then
                    groups.RemoveAt(groups.Count - 1)
                ElseIf line.Contains("=") Then
                    Dim i As Integer = line.IndexOf("="c)
                    values(String.Join("/", groups.Concat({line.Substring(0, i)}))) = line.Substring(i + 1).Trim(""""c)
                End If
            Next
            Return values
        End Function
    End Module

End Namespace

Namespace Autodesk.AutoCAD.PlottingServices

    Public Enum ProcessPlotState
        NotPlotting
        ForegroundPlotting
    End Enum

    Public Enum MatchingPolicy
        MatchDisabled
        MatchEnabled
    End Enum

    Public Class PlotInfo
        Public Property Layout As ObjectId
        Public Property OverrideSettings As PlotSettings
    End Class

    Public Class PlotPageInfo
    End Class

    Public Class PlotInfoValidator
        Public Property MediaMatchingPolicy As MatchingPolicy

        ''' <summary>
        ''' The stand-in takes the settings as they are.
        ''' </summary>
        Public Sub Validate(info As PlotInfo)
        End Sub
    End Class

    Public NotInheritable Class PlotFactory
        ''' <summary>
        ''' Engines between BeginPlot and EndPlot (or Dispose).
        ''' </summary>
        Friend Shared Busy As Integer = 0

        Public Shared ReadOnly Property ProcessPlotState As ProcessPlotState
            Get
                Return If(Busy > 0, ProcessPlotState.ForegroundPlotting, ProcessPlotState.NotPlotting)
            End Get
        End Property

        Public Shared Function CreatePublishEngine() As PlotEngine
            Return New PlotEngine()
        End Function
    End Class

    ''' <summary>
    ''' Renders each page to the PDF file named in BeginDocument, written at EndDocument.
    ''' </summary>
    Public Class PlotEngine
        Implements IDisposable

        Private plotting As Boolean = False
        Private pdf As PdfDocument
        Private fileName As String
        Private page As PdfPage
        Private info As PlotInfo

        Public Sub BeginPlot(plotProgressDialog As Object, parameters As Object)
            plotting = True
            PlotFactory.Busy += 1
        End Sub

        Public Sub BeginDocument(plotInfo As PlotInfo, documentName As String, parameters As Object, copies As Integer, plotToFile As Boolean, fileName As String)
            pdf = New PdfDocument()
            pdf.Info.Title = documentName
            Me.fileName = fileName
        End Sub

        ''' <summary>
        ''' Adds a page of the chosen paper's size; a rotation by 90 or 270 degrees swaps its sides.
        ''' </summary>
        Public Sub BeginPage(pageInfo As PlotPageInfo, plotInfo As PlotInfo, lastPage As Boolean, parameters As Object)
            info = plotInfo
            Dim settings As PlotSettings = plotInfo.OverrideSettings
            Dim size As Point2d = settings.PlotPaperSize
            Dim turned As Boolean = settings.PlotRotation = PlotRotation.Degrees090 OrElse settings.PlotRotation = PlotRotation.Degrees270
            page = pdf.AddPage()
            page.Width = XUnit.FromMillimeter(If(turned, size.Y, size.X))
            page.Height = XUnit.FromMillimeter(If(turned, size.X, size.Y))
        End Sub

        ''' <summary>
        ''' Draws the layout's name and the lines of its block that fall inside the plotted area
        ''' (extents or window), scaled to fit the page.
        ''' </summary>
        Public Sub BeginGenerateGraphics(parameters As Object)
            Dim settings As PlotSettings = info.OverrideSettings
            Dim layout As Layout = CType(info.Layout.GetObject(OpenMode.ForRead), Layout)
            Dim area As Extents2d
            Dim toArea As Matrix3d = Matrix3d.Identity
            If settings.PlotType = PlotType.Window Then
                area = settings.PlotWindowArea
                ' The window is given in the coordinates of the layout's current view (PlotManSheet
                ' turns the view onto a frame block), so the lines are taken into that view.
                toArea = (Matrix3d.Rotation(-layout.ViewTwist, layout.ViewDirection, layout.ViewTarget) *
                          Matrix3d.Displacement(layout.ViewTarget - Point3d.Origin) *
                          Matrix3d.PlaneToWorld(layout.ViewDirection)).Inverse
            Else
                Dim db As Database = layout.Database
                db.UpdateExt(True)
                Dim lo As Point3d = If(layout.ModelType, db.Extmin, db.Pextmin)
                Dim hi As Point3d = If(layout.ModelType, db.Extmax, db.Pextmax)
                area = New Extents2d(lo.X, lo.Y, hi.X, hi.Y)
            End If
            Dim lines As New List(Of Point3d())
            AddLines(layout.BlockTableRecordId, toArea, lines)

            FontResolver.Register()
            Dim margin As Double = 20, top As Double = 40
            Using gfx As XGraphics = XGraphics.FromPdfPage(page)
                gfx.DrawString(layout.LayoutName, New XFont("DejaVu Sans", 12), XBrushes.Black, margin, margin + 12)
                Dim minX As Double = area.MinPoint.X, minY As Double = area.MinPoint.Y
                Dim w As Double = area.MaxPoint.X - minX, h As Double = area.MaxPoint.Y - minY
                Dim box As New XRect(margin, top, page.Width.Point - 2 * margin, page.Height.Point - top - margin)
                Dim scale As Double = Math.Min(If(w > 0, box.Width / w, Double.MaxValue), If(h > 0, box.Height / h, Double.MaxValue))
                If w < 0 OrElse h < 0 OrElse scale = Double.MaxValue Then Return
                gfx.IntersectClip(box)
                For Each l As Point3d() In lines
                    If Math.Max(l(0).X, l(1).X) < minX OrElse Math.Min(l(0).X, l(1).X) > minX + w OrElse
                       Math.Max(l(0).Y, l(1).Y) < minY OrElse Math.Min(l(0).Y, l(1).Y) > minY + h Then Continue For
                    ' Page y runs downwards.
                    gfx.DrawLine(XPens.Black,
                                 box.Left + (l(0).X - minX) * scale, box.Bottom - (l(0).Y - minY) * scale,
                                 box.Left + (l(1).X - minX) * scale, box.Bottom - (l(1).Y - minY) * scale)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The lines of a block, and of the blocks referenced in it, in the coordinates m maps to.
        ''' </summary>
        Private Shared Sub AddLines(blockId As ObjectId, m As Matrix3d, lines As List(Of Point3d()))
            Dim block As BlockTableRecord = CType(blockId.GetObject(OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In block
                Dim obj As DBObject = id.GetObject(OpenMode.ForRead)
                If Not CType(obj, Entity).Visible Then Continue For
                If TypeOf obj Is Line Then
                    Dim l As Line = CType(obj, Line)
                    lines.Add({l.StartPoint.TransformBy(m), l.EndPoint.TransformBy(m)})
                ElseIf TypeOf obj Is BlockReference Then
                    Dim br As BlockReference = CType(obj, BlockReference)
                    AddLines(br.BlockTableRecord, m * br.BlockTransform, lines)
                End If
            Next
        End Sub

        Public Sub EndGenerateGraphics(parameters As Object)
        End Sub

        Public Sub EndPage(parameters As Object)
        End Sub

        Public Sub EndDocument(parameters As Object)
            pdf.Save(fileName)
        End Sub

        Public Sub EndPlot(parameters As Object)
            If plotting Then PlotFactory.Busy -= 1
            plotting = False
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            EndPlot(Nothing)
        End Sub
    End Class

    ''' <summary>
    ''' Serves one font file for every face: DejaVu Sans, or else any TrueType font of the system.
    ''' </summary>
    Friend Class FontResolver
        Implements IFontResolver

        Private Shared font As Byte()

        ''' <summary>
        ''' PDFsharp takes its resolver once, before the first text.
        ''' </summary>
        Public Shared Sub Register()
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New FontResolver()
        End Sub

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo("Host")
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            If font Is Nothing Then
                Dim dejavu As String = "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"
                font = File.ReadAllBytes(If(File.Exists(dejavu), dejavu,
                    Directory.GetFiles("/usr/share/fonts", "*.ttf", SearchOption.AllDirectories).First()))
            End If
            Return font
        End Function
    End Class

End Namespace
