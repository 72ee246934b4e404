Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Brimeto.PlotMan

''' <summary>
''' What the plug-in reads from drawings: block names, Arabic, plot styles, frame blocks and sheet areas.
''' </summary>
Public Class DrawingTests
    ''' <summary>
    ''' Two beh letters. After conversion they become the initial and final forms FE91 FE90, as the
    ''' ArabicFormB tests show.
    ''' </summary>
    Private Const Arabic As String = "بب"

    <Fact>
    Public Sub FileInfoGathersBlocksArabicAndPlotStyles()
        TestEnv.Reset()
        ' This drawing is used only as the xref target of a.dwg. a.dwg's own text is "plain", so
        ' any Arabic found in a comes through the xref.
        Dwg("x/other.dwg", $"<layout name='Model' model='true'><text at='0 0' height='2'>{Arabic}</text></layout>")
        ' Of these five blocks only MARCO and REF are expected in BlockNames. The anonymous *U1,
        ' the xref-dependent REF|DOOR and A$0 are left out.
        Dim ctb = Dwg("a.dwg", "<layout name='Model' model='true'><text at='0 0' height='2'>plain</text></layout>" &
                      "<block name='MARCO'/><block name='*U1'/><block name='REF|DOOR'/><block name='A$0'/><block name='REF' xref='x/other.dwg'/>")
        ' The third argument makes this drawing use an STB plot style. Its Arabic sits after an
        ' MText paragraph break (\P), so the break must not hide it.
        Dim stb = Dwg("b.dwg", $"<layout name='L1'><mtext at='0 0' height='2'>x\P{Arabic}</mtext></layout><block name='PLANO'/>", "stb")
        Dim text = Dwg("c.dwg", $"<layout name='Model' model='true'><text at='0 0' height='2'>{Arabic}</text></layout>")
        ' The xref points to a file that is never written. Reading this drawing must still succeed
        ' and report no Arabic.
        Dim none = Dwg("d.dwg", "<block name='MARCO'/><block name='REF' xref='missing.dwg'/>")

        Dim a As New DWGFileInfo(ctb)
        Assert.Equal({"MARCO", "REF"}, a.BlockNames)
        Assert.True(a.ArabicDetected)
        Assert.Equal(1, a.UsingCTB)
        Assert.True(New DWGFileInfo(stb).ArabicDetected)
        Assert.True(New DWGFileInfo(text).ArabicDetected)
        Assert.False(New DWGFileInfo(none).ArabicDetected)

        ' An empty DWGFileInfo collects the others. The names come out as a sorted union, while
        ' the style counts add up: none and a use CTB (2) and stb uses STB (1).
        Dim all As New DWGFileInfo
        all.UnionWith(New DWGFileInfo(none))
        all.UnionWith(a)
        all.UnionWith(New DWGFileInfo(stb))
        Assert.Equal({"MARCO", "PLANO", "REF"}, all.BlockNames)
        Assert.True(all.ArabicDetected)
        Assert.Equal(2, all.UsingCTB)
        Assert.Equal(1, all.UsingSTB)
    End Sub

    <Fact>
    Public Sub BlocksByNamesFollowTheLayoutOrder()
        ' A1 has tab 2 and B1 has tab 1. The invisible insert at x=2 and the MARCO nested inside
        ' OTRO (x=5) are both expected to be left out, which leaves the inserts at x=1 and x=3.
        Dim doc = TestEnv.Reset(
            "<layout name='Model' model='true'/>" &
            "<layout name='A1' tab='2'><insert block='MARCO' at='1 0'/><insert block='MARCO' at='2 0' visible='false'/></layout>" &
            "<layout name='B1' tab='1'><insert block='MARCO' at='3 0'/><insert block='OTRO' at='4 0'/></layout>" &
            "<block name='MARCO'><line start='0 0' end='10 10'/></block>" &
            "<block name='OTRO'><insert block='MARCO' at='5 0'/></block>")
        Dim xs = Function(order As Integer, invert As Boolean) DWGFileInfo.GetBlocksByNames(doc, New List(Of String) From {"MARCO"}, order, invert).Select(Function(b) b.Position.X)
        ' Order 0 puts A1 first though its tab comes second. Order 1 follows the tabs (B1, then
        ' A1), and inverting order 1 turns it back to A1, B1.
        Assert.Equal({1.0, 3.0}, xs(0, False))
        Assert.Equal({3.0, 1.0}, xs(1, False))
        Assert.Equal({1.0, 3.0}, xs(1, True))
    End Sub

    <Fact>
    Public Sub SheetsTakeTheLayoutOrTheFrameArea()
        ' The model-space frame is scaled by 2 and rotated by 90° at (100,50). The paper-space
        ' frame is unscaled at (500,0). The block is a 420×297 line plus a 50-high text that
        ' reaches above the line.
        Dim doc = TestEnv.Reset(
            "<layout name='Model' model='true'><insert block='MARCO' at='100 50' scale='2 2 2' rotation='1.5707963267948966'/></layout>" &
            "<layout name='L1' tab='1'><line start='10 10' end='200 100'/><insert block='MARCO' at='500 0'/></layout>" &
            "<block name='MARCO'><line start='0 0' end='420 297'/><text at='400 290' height='50'>label</text></block>")
        Dim mpdoc As New PlotManDocument(doc)
        Dim frames = DWGFileInfo.GetBlocksByNames(doc, New List(Of String) From {"MARCO"}, 1, False)

        Dim model As New PlotManSheet(frames(0), mpdoc)
        ' The sheet is measured in the frame's own unrotated coordinates: 420×2 by 297×2, with
        ' origin 0,0. The text above the frame's line is not counted.
        AssertBox(model.extents, 0, 0, 840, 594)
        Assert.Equal(New Point2d(0, 0), model.origin)
        ' The view now looks at the frame unrotated, its corner on the target.
        Dim view = doc.Editor.GetCurrentView()
        Assert.Equal(New Point3d(100, 50, 0), view.Target)
        ' The view is turned by −π/2, undoing the insert's +π/2 rotation so the frame looks
        ' upright.
        Assert.Equal(-Math.PI / 2, view.ViewTwist, 9)

        Dim paper As New PlotManSheet(frames(1), mpdoc)
        ' Unscaled and unrotated, this frame covers 500..920 by 0..297 in layout coordinates. Its
        ' layout is the one that holds the insert.
        AssertBox(paper.extents, 500, 0, 920, 297)
        Assert.Equal(New Point2d(500, 0), paper.origin)
        Assert.Equal("L1", paper.layout.LayoutName)

        Dim layout As New PlotManSheet(paper.layout, mpdoc)
        ' A sheet made from the whole layout takes everything drawn: the line gives x=10, the
        ' frame gives y=0, and the frame's text reaches y=290+50=340.
        AssertBox(layout.extents, 10, 0, 1050, 340)
    End Sub

    Private Shared Sub AssertBox(box As Extents2d, x0 As Double, y0 As Double, x1 As Double, y1 As Double)
        ' Rounding to six places keeps floating error from the scaling and rotation from breaking
        ' the exact comparison.
        Assert.Equal({x0, y0, x1, y1}, {box.MinPoint.X, box.MinPoint.Y, box.MaxPoint.X, box.MaxPoint.Y}.Select(Function(v) Math.Round(v, 6)))
    End Sub

    ''' <summary>
    ''' Every text of a drawing and of its xrefs, in block table order.
    ''' </summary>
    Friend Shared Function Texts(db As Database) As List(Of String)
        Dim result As New List(Of String)
        Using tr = db.TransactionManager.StartTransaction()
            ' Blocks are visited in block table order. An xref block adds the texts of its own
            ' database, found through the same walk, in place of its entities.
            For Each id As ObjectId In CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr = CType(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord)
                If btr.IsFromExternalReference Then
                    result.AddRange(Texts(btr.GetXrefDatabase(False)))
                Else
                    For Each e As ObjectId In btr
                        ' Entities for which GetTxt gives Nothing are skipped, so only texts are
                        ' collected.
                        Dim t = GenericText.GetTxt(tr.GetObject(e, OpenMode.ForRead))
                        If t IsNot Nothing Then result.Add(t.TextString)
                    Next
                End If
            Next
        End Using
        Return result
    End Function

    <Fact>
    Public Sub ArabicIsConvertedInTextsMTextsAndXrefs()
        TestEnv.Reset()
        Dwg("x.dwg", $"<layout name='Model' model='true'><text at='0 0' height='2'>{Arabic}</text></layout>")
        ' The same Arabic appears in a plain text followed by " 1", in an MText on a locked layer,
        ' and in the xref x.dwg. The conversion must reach all three.
        Dim doc = Host.OpenDrawing(Dwg("a.dwg", $"<layout name='Model' model='true'><text at='0 0' height='2'>{Arabic} 1</text>" &
            $"<mtext at='0 0' height='2' layer='L'>{Arabic}</mtext></layout><block name='X' xref='x.dwg'/><layer name='L' locked='true'/>"))
        Dim formB = ChrW(&HFE91) & ChrW(&HFE90)
        ArabicDWG.ConvertToFormB(doc)
        ' The digit and space after the Arabic stay where they are.
        Assert.Equal({formB & " 1", formB, formB}, Texts(doc.Database))
        ArabicDWG.ConvertToFormB(doc, True)
        ' With the second argument True, each expected string is reversed character by character,
        ' as in "1 " followed by the two forms in reverse.
        Assert.Equal({formB & " 1", formB, formB}.Select(Function(s) New String(s.Reverse().ToArray())), Texts(doc.Database))
    End Sub
End Class
