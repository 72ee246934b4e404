Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Text

' The plug-in's own plot device (PC3) and paper (PMP) files, in the PIA layout the CAD host reads:
' a header line naming the PIA version and the file type, the codec line, then the zlib-compressed
' key=value tree. The tree is plain text: "name{" opens a group, "}" closes it, "key=value" lines
' (strings quoted), one space of indent per level.
Namespace Global.Brimeto.PIAFiles

    ''' <summary>
    ''' One group of the tree: its key=value lines and its sub-groups, each kept in file order.
    ''' Values are kept as written, so strings keep their quotes.
    ''' </summary>
    Friend Class PIATree
        Public ReadOnly Values As New Dictionary(Of String, String)
        Public ReadOnly Groups As New Dictionary(Of String, PIATree)

        ''' <summary>
        ''' The sub-group of that name, added when missing.
        ''' </summary>
        Public Function Group(name As String) As PIATree
            If Not Groups.ContainsKey(name) Then Groups.Add(name, New PIATree)
            Return Groups(name)
        End Function

        ''' <summary>
        ''' The host's major.minor, kept in the meta group.
        ''' </summary>
        Public Sub SetVersion(version As Version)
            Group("meta").Values("version") = Quote($"{version.Major}.{version.Minor}")
        End Sub

        Public Shared Function Quote(text As String) As String
            Return """" & text & """"
        End Function

        Public Shared Function Number(value As Double) As String
            Return value.ToString("R", CultureInfo.InvariantCulture)
        End Function

        Private Sub Write(sb As StringBuilder, indent As String)
            For Each v In Values
                sb.Append(indent).Append(v.Key).Append("=").Append(v.Value).Append(vbLf)
            Next
            For Each g In Groups
                sb.Append(indent).Append(g.Key).Append("{").Append(vbLf)
                g.Value.Write(sb, indent & " ")
                sb.Append(indent).Append("}").Append(vbLf)
            Next
        End Sub

        ''' <summary>
        ''' Header line, codec line, then the tree as a zlib stream: the 2-byte header, the deflate
        ''' data and the Adler-32 of the text, high byte first.
        ''' </summary>
        Public Sub Save(path As String, fileType As String)
            Dim sb As New StringBuilder
            Write(sb, "")
            Dim data As Byte() = Encoding.UTF8.GetBytes(sb.ToString())
            Dim head As Byte() = Encoding.ASCII.GetBytes($"PIAFILEVERSION_2.0,{fileType},compress{vbCrLf}pmzlibcodec{vbCrLf}")
            Using fs As FileStream = File.Create(path)
                fs.Write(head, 0, head.Length)
                fs.WriteByte(&H78)
                fs.WriteByte(&H9C)
                Using z As New DeflateStream(fs, CompressionMode.Compress, True)
                    z.Write(data, 0, data.Length)
                End Using
                Dim a As UInteger = 1, b As UInteger = 0
                For Each x As Byte In data
                    a = (a + x) Mod 65521UI
                    b = (b + a) Mod 65521UI
                Next
                fs.Write({CByte(b >> 8), CByte(b And &HFFUI), CByte(a >> 8), CByte(a And &HFFUI)}, 0, 4)
            End Using
        End Sub

        ''' <summary>
        ''' Throws when the file is missing, is not a PIA file of that type, or its tree is broken.
        ''' </summary>
        Public Shared Function Load(path As String, fileType As String) As PIATree
            Dim bytes As Byte() = File.ReadAllBytes(path)
            Dim lines As String() = Encoding.ASCII.GetString(bytes, 0, Math.Min(bytes.Length, 80)).Split({vbCrLf}, StringSplitOptions.None)
            If lines.Length < 3 OrElse Not lines(0).StartsWith("PIAFILEVERSION_") OrElse Not lines(0).Contains($",{fileType},") OrElse lines(1) <> "pmzlibcodec" Then
                Throw New InvalidDataException($"'{path}' is not a {fileType} file.")
            End If
            ' Skips both lines, their line breaks and the 2-byte zlib header; the deflate reader
            ' stops before the Adler-32.
            Dim start As Integer = lines(0).Length + lines(1).Length + 4 + 2
            Dim text As String
            Using z As New DeflateStream(New MemoryStream(bytes, start, bytes.Length - start), CompressionMode.Decompress),
                  r As New StreamReader(z, Encoding.UTF8)
                text = r.ReadToEnd()
            End Using

            Dim root As New PIATree
            Dim parents As New Stack(Of PIATree)
            Dim node As PIATree = root
            For Each raw As String In text.Split(ChrW(10))
                Dim line As String = raw.Trim()
                If line.EndsWith("{") Then
                    parents.Push(node)
                    node = node.Group(line.Substring(0, line.Length - 1))
                ElseIf line = "}" Then
                    node = parents.Pop()
                ElseIf line.Contains("=") Then
                    Dim i As Integer = line.IndexOf("="c)
                    node.Values(line.Substring(0, i)) = line.Substring(i + 1)
                End If
            Next
            Return root
        End Function
    End Class

    ''' <summary>
    ''' The plug-in's PDF device. It names its paper file, PlotMan.pmp, and holds the raster
    ''' resolution and whether layers go into the PDF.
    ''' </summary>
    Public Class PlotManPC3
        Private Const FileType As String = "PC3VER1"
        Private ReadOnly tree As PIATree

        ''' <summary>
        ''' A new device: 300 dpi, no layers.
        ''' </summary>
        Public Sub New(version As Version)
            tree = New PIATree
            tree.SetVersion(version)
            tree.Group("meta").Values("description") = PIATree.Quote("PlotMan PDF")
            With tree.Group("mod").Group("device")
                .Values("driver") = PIATree.Quote("PDF")
                .Values("pmp") = PIATree.Quote("PlotMan.pmp")
            End With
            resolution = 300
            include_layers = False
        End Sub

        ''' <summary>
        ''' Reads the file and keeps all of it; saving writes the given version. Throws when the file
        ''' is missing or not a PC3.
        ''' </summary>
        Public Sub New(version As Version, path As String)
            tree = PIATree.Load(path, FileType)
            tree.SetVersion(version)
        End Sub

        Private ReadOnly Property Raster As PIATree
            Get
                Return tree.Group("mod").Group("raster")
            End Get
        End Property

        ''' <summary>
        ''' Dots per inch.
        ''' </summary>
        Public Property resolution As Integer
            Get
                Return Integer.Parse(Raster.Values("resolution"), CultureInfo.InvariantCulture)
            End Get
            Set(value As Integer)
                Raster.Values("resolution") = value.ToString(CultureInfo.InvariantCulture)
            End Set
        End Property

        Public Property include_layers As Boolean
            Get
                Return Raster.Values("include_layers") = "TRUE"
            End Get
            Set(value As Boolean)
                Raster.Values("include_layers") = If(value, "TRUE", "FALSE")
            End Set
        End Property

        Public Sub save(path As String)
            tree.Save(path, FileType)
        End Sub
    End Class

    ''' <summary>
    ''' The device's papers: PlotMan_A0 to PlotMan_A4 (ISO, portrait) and PlotMan_UserDefined of the
    ''' given size. Each paper has units ("mm" or "inches"), width and height in those units.
    ''' </summary>
    Public Class PlotManPMP
        Private Const FileType As String = "PMPVER1"
        Private ReadOnly tree As New PIATree

        ''' <summary>
        ''' The size is in mm either way. When not metric the user paper is written in inches,
        ''' rounded to 6 decimals, so whole inches read back as the same mm value.
        ''' </summary>
        Public Sub New(version As Version, widthMM As Double, heightMM As Double, metric As Boolean)
            tree.SetVersion(version)
            Dim media As PIATree = tree.Group("mod").Group("media")
            ' A(n) is iso(n + 1) by iso(n) mm.
            Dim iso As Integer() = {1189, 841, 594, 420, 297, 210}
            For n As Integer = 0 To 4
                AddPaper(media, "PlotMan_A" & n, iso(n + 1), iso(n), True)
            Next
            AddPaper(media, "PlotMan_UserDefined", widthMM, heightMM, metric)
        End Sub

        Private Shared Sub AddPaper(media As PIATree, name As String, widthMM As Double, heightMM As Double, metric As Boolean)
            Dim mmPerUnit As Double = If(metric, 1, 25.4)
            With media.Group(name)
                .Values("units") = PIATree.Quote(If(metric, "mm", "inches"))
                .Values("width") = PIATree.Number(Math.Round(widthMM / mmPerUnit, 6))
                .Values("height") = PIATree.Number(Math.Round(heightMM / mmPerUnit, 6))
            End With
        End Sub

        Public Sub save(path As String)
            tree.Save(path, FileType)
        End Sub
    End Class

End Namespace
