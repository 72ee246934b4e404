' Gathers facts about drawings: whether any text holds a character in the Arabic range, the names
' of ordinary user block definitions, and how many drawings use colour-dependent versus named plot
' styles. One instance is built per file or document, and several can be merged with UnionWith to
' summarise a set of drawings. The shared GetBlocksByNames collects the visible references to
' chosen blocks in a document, grouped by the layout they sit on and ordered by layout name or tab
' order.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices

Public Class DWGFileInfo
    ''' <summary>
    ''' Sorted and free of duplicates, so merging many drawings that share block names lists each
    ''' name once.
    ''' </summary>
    Private _BlockNames As New SortedSet(Of String)

    Public ReadOnly Property BlockNames As IEnumerable(Of String)
        Get
            Return _BlockNames
        End Get
    End Property

    Public ArabicDetected As Boolean = False
    ''' <summary>
    ''' These count drawings, not entities; an instance built from a single drawing has exactly one
    ''' of the two set to 1.
    ''' </summary>
    Public UsingCTB As Integer = 0
    Public UsingSTB As Integer = 0

    Sub New()
    End Sub

    Sub New(fn As String)
        ' The database is created without a default drawing and without a document.
        ' CloseInput(True) loads everything before processing, and Using disposes it after
        ' ProcessDB.
        Using tmpDB As New Database(False, True)
            tmpDB.ReadDwgFile(fn, FileOpenMode.OpenForReadAndAllShare, False, Nothing)
            tmpDB.CloseInput(True)
            ProcessDB(tmpDB)
        End Using
    End Sub

    Sub New(acDoc As Autodesk.AutoCAD.ApplicationServices.Document)
        ProcessDB(acDoc.Database)
    End Sub

    Private Sub ProcessDB(ByRef db As Database)
        ArabicDetected = DetectArabic(db)
        _BlockNames.UnionWith(GetBlockNames(db))
        ' PlotStyleMode is True for colour-dependent plot styles, which is counted as CTB.
        If db.PlotStyleMode Then
            UsingCTB += 1
        Else
            UsingSTB += 1
        End If
    End Sub

    Public Sub UnionWith(fileinfo As DWGFileInfo)
        ' Or makes the flag sticky: once any merged drawing has Arabic text, the merged result
        ' stays True.
        ArabicDetected = ArabicDetected Or fileinfo.ArabicDetected
        _BlockNames.UnionWith(fileinfo.BlockNames)
        ' For example, merging three single-drawing instances, two CTB and one STB, gives UsingCTB
        ' = 2 and UsingSTB = 1.
        UsingCTB += fileinfo.UsingCTB
        UsingSTB += fileinfo.UsingSTB
    End Sub

    ''' <summary>
    ''' Matches any single character from U+0621 to U+06D2, so one such character anywhere in a text
    ''' is enough to flag the drawing.
    ''' </summary>
    Private Shared ArabicBlockRegex As New Regex("[\u0621-\u06D2]", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    Private Shared Function DetectArabic(db As Database) As Boolean
        Using t As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = t.GetObject(db.BlockTableId, OpenMode.ForRead)

            For Each bId As ObjectId In bt
                ' Null, erased or invalid ids are skipped before being opened.
                If bId.IsNull OrElse bId.IsErased OrElse bId.IsEffectivelyErased OrElse Not bId.IsValid Then Continue For
                Dim btr As BlockTableRecord
                btr = t.GetObject(bId, OpenMode.ForRead)
                If btr.IsFromExternalReference() Then
                    Dim blockDB As Database = btr.GetXrefDatabase(False)
                    ' The search recurses into external reference drawings and returns at the
                    ' first match, leaving the remaining blocks unscanned.
                    If Not IsNothing(blockDB) AndAlso DetectArabic(blockDB) Then Return True
                Else
                    For Each eId As ObjectId In btr
                        Dim txt As GenericText = GenericText.GetTxt(t.GetObject(eId, OpenMode.ForRead))
                        If IsNothing(txt) Then Continue For
                        If ArabicBlockRegex.IsMatch(txt.TextString) Then
                            Return True
                        End If
                    Next
                End If

            Next
        End Using
        Return False
    End Function

    Private Shared Function GetBlockNames(acCurDb As Database) As List(Of String)
        Dim names As New List(Of String)
        Dim acBlkTbl As BlockTable

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            For Each oId As ObjectId In acBlkTbl
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(oId, OpenMode.ForRead)
                ' Excludes layout blocks, external-reference-dependent blocks, anonymous blocks
                ' and any name containing "$". For example, a drawing with blocks "TITLE" and
                ' "*U3" yields only "TITLE".
                If Not (acBlkTblRec.IsLayout Or acBlkTblRec.IsDependent Or acBlkTblRec.IsAnonymous Or acBlkTblRec.Name.Contains("$")) Then
                    names.Add(acBlkTblRec.Name)
                End If
            Next
        End Using
        Return names
    End Function

    ''' <summary>
    ''' Returns the layout whose block owns the entity, or Nothing when the owner is an ordinary
    ''' block definition with no layout. ObjectId.GetObject relies on the caller's open transaction.
    ''' </summary>
    Private Shared Function GetEntityLayout(entity As Entity) As Layout
        Dim blockTableRecord As BlockTableRecord
        Dim retLayout As Layout = Nothing

        blockTableRecord = TryCast(entity.OwnerId.GetObject(OpenMode.ForRead), BlockTableRecord)
        ' Layout of the owner is not found: returning blank instance
        If Not blockTableRecord.LayoutId.IsErased And Not blockTableRecord.LayoutId.IsNull Then
            retLayout = TryCast(blockTableRecord.LayoutId.GetObject(OpenMode.ForRead), Layout)
        End If

        Return retLayout
    End Function

    ''' <summary>
    ''' orderMode 0 groups references by layout name in sorted order; any other value follows layout
    ''' tab order. invertOrder reverses the final list. For example, with layout "B" at tab 1 and
    ''' "A" at tab 2, mode 0 gives A's references then B's, while mode 1 gives B's then A's.
    ''' </summary>
    Public Shared Function GetBlocksByNames(acDoc As Autodesk.AutoCAD.ApplicationServices.Document, bNames As List(Of String), orderMode As Integer, invertOrder As Boolean) As List(Of BlockReference)
        Dim retList As New List(Of BlockReference)
        Dim layoutDic As New SortedDictionary(Of String, List(Of BlockReference))
        ' Maps tab order to layout name; a layout's name is added here only after it has an entry
        ' in layoutDic.
        Dim tabOrderDic As New SortedDictionary(Of Integer, String)
        Dim layouts As New List(Of String)
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Get Layout Collection first as we can not calculate the plot ordering by tabs once we do not have this information.
            Dim lDic As DBDictionary = TryCast(acTrans.GetObject(acCurDb.LayoutDictionaryId, OpenMode.ForRead, True), DBDictionary)

            Dim layoutNames As New List(Of String)

            For Each dEntry As DictionaryEntry In lDic
                Dim workingLayout As Layout
                workingLayout = TryCast(acTrans.GetObject(dEntry.Value, OpenMode.ForRead), Layout)
                If Not IsNothing(workingLayout) Then layoutNames.Add(workingLayout.LayoutName)
            Next

            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead, True), BlockTable)

            For Each bName As String In bNames
                If Not IsNothing(acBlkTbl) And acBlkTbl.Has(bName) Then
                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl.Item(bName), OpenMode.ForRead), BlockTableRecord)
                        ' The ids collected here cover every reference of the definition,
                        ' including references nested inside other blocks; the layout check below
                        ' filters those.
                        Dim blockIds As ObjectIdCollection = acBlkTblRec.GetBlockReferenceIds(True, True)

                        For Each bId As ObjectId In blockIds
                            Dim blockRef As BlockReference = TryCast(acTrans.GetObject(bId, OpenMode.ForRead), BlockReference)

                            Try
                                ' The name comparison is ordinal and case-sensitive, so a
                                ' reference whose Name differs from the requested name is left
                                ' out.
                                If Not IsNothing(blockRef) And String.Compare(blockRef.Name, bName) = 0 Then
                                    ' Erased or invisible references are left out of the plot
                                    ' list.
                                    If Not (blockRef.IsErased Or Not blockRef.Visible) Then
                                        Dim bl As Layout = GetEntityLayout(blockRef)
                                        'To avoid a block refrence contained on a block which again contained on a block ( like when several blocks are combined on a blocklib ) that actualy never used on any layuots 
                                        If Not IsNothing(bl) AndAlso layoutNames.Contains(bl.LayoutName) Then
                                            If Not layoutDic.ContainsKey(bl.LayoutName) Then
                                                layoutDic.Add(bl.LayoutName, New List(Of BlockReference))
                                            End If
                                            layoutDic(bl.LayoutName).Add(blockRef)

                                            If Not tabOrderDic.ContainsKey(bl.TabOrder) Then
                                                tabOrderDic.Add(bl.TabOrder, bl.LayoutName)
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            End Try
                        Next
                    End If
            Next
        End Using

        If orderMode = 0 Then
            For Each bList As List(Of BlockReference) In layoutDic.Values
                For Each bRef As BlockReference In bList
                    retList.Add(bRef)
                Next
            Next
        Else
            For Each lName As String In tabOrderDic.Values
                ' This lookup always succeeds, because tabOrderDic only holds names already added
                ' to layoutDic.
                For Each bRef As BlockReference In layoutDic(lName)
                    retList.Add(bRef)
                Next
            Next
        End If
        If invertOrder Then retList.Reverse()
        Return retList
    End Function
End Class
