' Rewrites the text of each entity for which GenericText.GetTxt returns an object, in a drawing
' and recursively in its attached external reference drawings, replacing it with the output of
' ArabicFormB.ArabicFormB.Convert and optionally reversing the character order. The public
' overloads lock the document and hand its Database to the private overload, which walks every
' block table record inside one transaction per database.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class ArabicDWG
    Public Shared Sub ConvertToFormB(acDoc As Autodesk.AutoCAD.ApplicationServices.Document)

        ConvertToFormB(acDoc, False)
    End Sub

    Public Shared Sub ConvertToFormB(acDoc As Autodesk.AutoCAD.ApplicationServices.Document, inverted As Boolean)
        ' The lock stays held for the whole conversion, including the recursion into external
        ' reference databases.
        Using docLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, True)
            ConvertToFormB(acDoc.Database, inverted)
        End Using
    End Sub

    Private Shared Sub ConvertToFormB(db As Database, inverted As Boolean)
        ' When GetXrefDatabase yields Nothing for an external reference, the recursive call
        ' returns without doing anything.
        If IsNothing(db) Then Exit Sub

        Using Tx As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = Tx.GetObject(db.BlockTableId, OpenMode.ForRead)

            For Each oid As ObjectId In acBlkTbl
                Dim btr As BlockTableRecord

                btr = Tx.GetObject(oid, OpenMode.ForRead)

                If btr.IsFromExternalReference Then
                    ConvertToFormB(btr.GetXrefDatabase(False), inverted)
                Else
                    For Each eid As ObjectId In btr
                        ' Entities are opened for write even when GetTxt yields no text, also on locked layers.
                        Dim txt As GenericText = GenericText.GetTxt(Tx.GetObject(eid, OpenMode.ForWrite, False, True))
                        If IsNothing(txt) Then Continue For

                        Dim orgText As String = txt.TextString
                        Dim formBText As String = ArabicFormB.ArabicFormB.Convert(orgText)

                        If inverted Then
                            ' Reverse the order of the characters in the string
                            Dim toReverse As String = formBText
                            formBText = String.Empty
                            For Each c As Char In toReverse.Reverse()
                                formBText &= c
                            Next
                        End If

                        txt.TextString = formBText
                    Next eid
                End If
            Next oid
            ' Changes are committed only after all blocks are processed; an exception before this
            ' point disposes the transaction uncommitted, which discards the edits in this
            ' database.
            Tx.Commit()
        End Using
    End Sub
End Class
