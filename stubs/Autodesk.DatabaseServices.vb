' Stands in for the CAD host's drawing database (Autodesk.AutoCAD.DatabaseServices): objects, ids,
' nested transactions that roll back, block tables, layouts and entities. Drawings are read from
' the stand-in's own XML format (files named .dwg), described in stubs/README.md.
Imports System.Globalization
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead
        ForWrite
    End Enum

    Public Enum FileOpenMode
        OpenForReadAndAllShare
    End Enum

    Public Enum FrameSetting
        ImageFrameOff
        ImageFrameAbove
    End Enum

    ''' <summary>
    ''' Points straight at its object; the default id is the null id.
    ''' </summary>
    Public Structure ObjectId
        Friend ReadOnly Target As DBObject

        Friend Sub New(target As DBObject)
            Me.Target = target
        End Sub

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Not IsNull
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return Not IsNull AndAlso Target.IsErased
            End Get
        End Property

        ''' <summary>
        ''' Erased, or owned by something that is.
        ''' </summary>
        Public ReadOnly Property IsEffectivelyErased As Boolean
            Get
                Return IsErased OrElse (Not IsNull AndAlso Target.OwnerId.IsEffectivelyErased)
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return If(IsNull, Nothing, Target.Database)
            End Get
        End Property

        ''' <summary>
        ''' Opens the object through the database's transaction manager, so it works even with no
        ''' transaction running. AutoCAD's ObjectId.GetObject opens through the top transaction
        ''' instead, and throws when none is active.
        ''' </summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return Target.Database.TransactionManager.Open(Me, mode)
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)
    End Class

    ''' <summary>
    ''' Every object is always readable and writable. A change (an open for write or a setter) made
    ''' while a transaction is running keeps a copy of the object's fields first, so that the
    ''' transaction can put them back.
    ''' </summary>
    Public MustInherit Class DBObject
        Implements IDisposable

        Friend Db As Database
        Friend Owner As DBObject
        Friend Erased As Boolean
        Private _disposed As Boolean

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Db Is Nothing, New ObjectId(), New ObjectId(Me))
            End Get
        End Property

        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return If(Owner Is Nothing, New ObjectId(), Owner.ObjectId)
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return Erased
            End Get
        End Property

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposed
            End Get
        End Property

        Public Sub UpgradeOpen()
            WillChange()
        End Sub

        ''' <summary>
        ''' Only objects outside a database (new ones, copies) are really disposed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Db Is Nothing Then _disposed = True
        End Sub

        Friend Sub WillChange()
            If Db IsNot Nothing Then Db.TransactionManager.Track(Me)
        End Sub

        Friend Overridable Function Snapshot() As DBObject
            Return CType(MemberwiseClone(), DBObject)
        End Function

        Friend Sub RestoreFrom(snapshot As DBObject)
            Dim t As Type = Me.GetType()
            While t IsNot Nothing
                For Each f As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    f.SetValue(Me, f.GetValue(snapshot))
                Next
                t = t.BaseType
            End While
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly _stack As New List(Of Transaction)

        Public Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            _stack.Add(t)
            Return t
        End Function

        Private ReadOnly Property Top As Transaction
            Get
                Return _stack.LastOrDefault()
            End Get
        End Property

        ''' <summary>
        ''' An entity on a locked layer opens for write only when forced.
        ''' </summary>
        Friend Function Open(id As ObjectId, mode As OpenMode, Optional forceOpenOnLockedLayer As Boolean = False) As DBObject
            Dim ent As Entity = TryCast(id.Target, Entity)
            If mode = OpenMode.ForWrite AndAlso ent IsNot Nothing AndAlso ent.OnLockedLayer AndAlso Not forceOpenOnLockedLayer Then Throw New Autodesk.AutoCAD.Runtime.Exception("eOnLockedLayer")
            ' An object opened for read is the same object as one opened for write, and nothing
            ' refuses a later change, so a setter called on it still takes effect in this stub.
            ' AutoCAD throws eNotOpenForWrite when an object opened for read is changed.
            If mode = OpenMode.ForWrite Then Track(id.Target)
            Return id.Target
        End Function

        Friend Sub Track(obj As DBObject)
            If Top IsNot Nothing AndAlso Not Top.Snapshots.ContainsKey(obj) Then Top.Snapshots.Add(obj, obj.Snapshot())
        End Sub

        ''' <summary>
        ''' A commit hands the copies to the enclosing transaction (its older copies win); an abort
        ''' puts the copies back and erases the objects added inside.
        ''' </summary>
        Friend Sub Finish(t As Transaction, commit As Boolean)
            _stack.Remove(t)
            If commit Then
                If Top Is Nothing Then Return
                For Each kv In t.Snapshots
                    If Not Top.Snapshots.ContainsKey(kv.Key) Then Top.Snapshots.Add(kv.Key, kv.Value)
                Next
                Top.Added.AddRange(t.Added)
            Else
                For Each kv In t.Snapshots
                    kv.Key.RestoreFrom(kv.Value)
                Next
                For Each obj As DBObject In t.Added
                    obj.Erased = True
                Next
            End If
        End Sub
    End Class

    Public Class Transaction
        Implements IDisposable

        Private ReadOnly _manager As TransactionManager
        Private _done As Boolean
        Friend ReadOnly Snapshots As New Dictionary(Of DBObject, DBObject)
        Friend ReadOnly Added As New List(Of DBObject)

        Friend Sub New(manager As TransactionManager)
            _manager = manager
        End Sub

        ''' <summary>
        ''' An erased object opens here like any other. AutoCAD's GetObject throws eWasErased for
        ''' it, and the overloads below allow it only when openErased is True; this stub ignores
        ''' that argument.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return _manager.Open(id, mode)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return _manager.Open(id, mode)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Return _manager.Open(id, mode, forceOpenOnLockedLayer)
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then Added.Add(obj)
        End Sub

        Public Sub Commit()
            Finish(True)
        End Sub

        Public Sub Abort()
            Finish(False)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Finish(False)
        End Sub

        Private Sub Finish(commit As Boolean)
            If _done Then Return
            _done = True
            _manager.Finish(Me, commit)
        End Sub
    End Class

    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable

        Private _entries As New SortedDictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        Public Function Contains(entryName As String) As Boolean
            Return _entries.ContainsKey(entryName)
        End Function

        Public Function GetAt(entryName As String) As ObjectId
            ' A missing name throws the KeyNotFoundException of SortedDictionary in this stub.
            ' AutoCAD throws its own Runtime.Exception (eKeyNotFound) instead.
            Return _entries(entryName)
        End Function

        ''' <summary>
        ''' Puts the object into this dictionary's database, owned by the dictionary.
        ''' </summary>
        Public Function SetAt(searchKey As String, newValue As DBObject) As ObjectId
            WillChange()
            newValue.Db = Db
            newValue.Owner = Me
            _entries(searchKey) = newValue.ObjectId
            Return newValue.ObjectId
        End Function

        ''' <summary>
        ''' DictionaryEntry items: the name, and the ObjectId as Value.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' AutoCAD's DBDictionary enumerates DBDictionaryEntry items, whereas this stub gives
            ' System.Collections.DictionaryEntry, so the entry's id is read from Value rather than
            ' from an entry of the library's type.
            Return _entries.Select(Function(kv) New DictionaryEntry(kv.Key, kv.Value)).ToList().GetEnumerator()
        End Function

        Friend Function Values() As IEnumerable(Of DBObject)
            Return _entries.Values.Select(Function(id) id.Target)
        End Function

        Friend Overrides Function Snapshot() As DBObject
            Dim copy As DBDictionary = CType(MyBase.Snapshot(), DBDictionary)
            copy._entries = New SortedDictionary(Of String, ObjectId)(_entries, StringComparer.OrdinalIgnoreCase)
            Return copy
        End Function
    End Class

    Public Class RasterVariables
        Inherits DBObject

        Private _imageFrame As FrameSetting = FrameSetting.ImageFrameAbove

        Public Property ImageFrame As FrameSetting
            Get
                Return _imageFrame
            End Get
            Set(value As FrameSetting)
                WillChange()
                _imageFrame = value
            End Set
        End Property
    End Class

    Public Class BlockTable
        Inherits DBObject
        Implements IEnumerable

        Friend ReadOnly Records As New List(Of BlockTableRecord)

        Public Function Has(key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim btr As BlockTableRecord = Find(key)
                If btr Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception($"eKeyNotFound: no block '{key}'")
                Return btr.ObjectId
            End Get
        End Property

        Private Function Find(key As String) As BlockTableRecord
            Return Records.FirstOrDefault(Function(r) Not r.Erased AndAlso String.Equals(r.Name, key, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records.Where(Function(r) Not r.Erased).Select(Function(r) r.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    Public Class BlockTableRecord
        Inherits DBObject
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of Entity)
        Friend LayoutRef As Layout
        Friend XrefPath As String
        Private _xrefLoaded As Boolean
        Private _xrefDb As Database

        Public Property Name As String

        Public ReadOnly Property LayoutId As ObjectId
            Get
                Return If(LayoutRef Is Nothing, New ObjectId(), LayoutRef.ObjectId)
            End Get
        End Property

        Public ReadOnly Property IsLayout As Boolean
            Get
                Return LayoutRef IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsDependent As Boolean
            Get
                Return Name.Contains("|")
            End Get
        End Property

        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property

        Public ReadOnly Property IsFromExternalReference As Boolean
            Get
                Return XrefPath IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' The referenced drawing, read once, by its path relative to this drawing's folder; Nothing
        ''' when the file is missing. It shares this drawing's transactions.
        ''' </summary>
        Public Function GetXrefDatabase(incrementUnresolved As Boolean) As Database
            If XrefPath IsNot Nothing AndAlso Not _xrefLoaded Then
                _xrefLoaded = True
                Dim fileName As String = Path.Combine(Path.GetDirectoryName(If(Db.FileName, Path.GetFullPath("."))), XrefPath)
                If File.Exists(fileName) Then
                    _xrefDb = New Database(False, True)
                    _xrefDb.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, False, Nothing)
                    _xrefDb.Tm = Db.TransactionManager
                End If
            End If
            Return _xrefDb
        End Function

        ''' <summary>
        ''' The references to this block anywhere in the database (in layouts and in other blocks).
        ''' </summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            For Each btr As BlockTableRecord In Db.BlockTable.Records
                For Each br As BlockReference In btr.Items.OfType(Of BlockReference)()
                    If br.Block Is Me AndAlso Not br.Erased Then ids.Add(br.ObjectId)
                Next
            Next
            Return ids
        End Function

        ''' <summary>
        ''' The entities; for an external reference, those of the referenced drawing's model space.
        ''' </summary>
        Friend Function Entities() As IEnumerable(Of Entity)
            If IsFromExternalReference Then
                Dim xdb As Database = GetXrefDatabase(False)
                If xdb Is Nothing Then Return New Entity() {}
                Return xdb.ModelLayout.Block.Entities()
            End If
            Return Items.Where(Function(e) Not e.Erased)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entities().Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Layout
        Inherits DBObject

        Friend Block As BlockTableRecord
        ' The layout's current view (see Editor.GetCurrentView).
        Friend ViewDirection As New Vector3d(0, 0, 1)
        Friend ViewTwist As Double
        Friend ViewTarget As Point3d

        Public Property LayoutName As String
        Public Property ModelType As Boolean
        Public Property TabOrder As Integer

        Public ReadOnly Property BlockTableRecordId As ObjectId
            Get
                Return Block.ObjectId
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Works on the active document's database.
    ''' </summary>
    Public Class LayoutManager
        Public Shared ReadOnly Property Current As New LayoutManager

        Public Property CurrentLayout As String
            Get
                Return Db.CurrentLayout.LayoutName
            End Get
            Set(value As String)
                Dim found As Layout = Db.Layouts.FirstOrDefault(Function(l) String.Equals(l.LayoutName, value, StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception($"eKeyNotFound: no layout '{value}'")
                Db.CurrentLayout = found
            End Set
        End Property

        Private ReadOnly Property Db As Database
            Get
                Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A view as the editor gives it: not in the database.
    ''' </summary>
    Public Class ViewTableRecord
        Inherits DBObject

        Public Property ViewDirection As Vector3d
        Public Property ViewTwist As Double
        Public Property Target As Point3d

        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public MustInherit Class Entity
        Inherits DBObject

        Friend IsVisible As Boolean = True
        Friend OnLockedLayer As Boolean

        Public ReadOnly Property Visible As Boolean
            Get
                Return IsVisible
            End Get
        End Property

        ''' <summary>
        ''' The box of the entity's points; throws when it has none (an empty block).
        ''' </summary>
        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim pts As List(Of Point3d) = Points(Matrix3d.Identity).ToList()
                If pts.Count = 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception("eInvalidExtents")
                Return Extents3d.FromPoints(pts)
            End Get
        End Property

        ''' <summary>
        ''' The points that bound the entity, moved by m.
        ''' </summary>
        Friend MustOverride Function Points(m As Matrix3d) As IEnumerable(Of Point3d)
    End Class

    Public Class Line
        Inherits Entity

        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d

        Friend Overrides Function Points(m As Matrix3d) As IEnumerable(Of Point3d)
            Return {StartPoint.TransformBy(m), EndPoint.TransformBy(m)}
        End Function
    End Class

    ''' <summary>
    ''' Single-line text. Its box: from Position, 0.6 * Height wide per character and Height tall.
    ''' </summary>
    Public Class DBText
        Inherits Entity

        Private _textString As String = ""

        Public Property Position As Point3d
        Public Property Height As Double

        Public Property TextString As String
            Get
                Return _textString
            End Get
            Set(value As String)
                WillChange()
                _textString = value
            End Set
        End Property

        Friend Overrides Function Points(m As Matrix3d) As IEnumerable(Of Point3d)
            Return TextBox(Position, Height, {TextString}, False, m)
        End Function

        Friend Shared Function TextBox(at As Point3d, height As Double, lines As String(), down As Boolean, m As Matrix3d) As IEnumerable(Of Point3d)
            ' AutoCAD measures text with its font, whereas this stub counts a flat 0.6 * height
            ' per character, so text extents only approximate the host's. For example, "ABCD" at
            ' height 2.5 comes out 6 wide and 2.5 tall.
            Dim w As Double = 0.6 * height * lines.Max(Function(l) l.Length)
            Dim h As Double = height * lines.Length * If(down, -1, 1)
            Return {New Point3d(at.X, at.Y, at.Z), New Point3d(at.X + w, at.Y, at.Z),
                    New Point3d(at.X, at.Y + h, at.Z), New Point3d(at.X + w, at.Y + h, at.Z)}.Select(Function(p) p.TransformBy(m))
        End Function
    End Class

    ''' <summary>
    ''' Multi-line text ("\P" starts a line) hanging from its top-left Location: 0.6 * TextHeight
    ''' wide per character of the longest line, TextHeight tall per line.
    ''' </summary>
    Public Class MText
        Inherits Entity

        Private _contents As String = ""

        Public Property Location As Point3d
        Public Property TextHeight As Double

        Public Property Contents As String
            Get
                Return _contents
            End Get
            Set(value As String)
                WillChange()
                _contents = value
            End Set
        End Property

        Friend Overrides Function Points(m As Matrix3d) As IEnumerable(Of Point3d)
            Return DBText.TextBox(Location, TextHeight, Contents.Split({"\P"}, StringSplitOptions.None), True, m)
        End Function
    End Class

    ''' <summary>
    ''' BlockTransform = displacement(Position) * plane-to-world(Normal) * rotation(Rotation about Z)
    ''' * scaling(ScaleFactors).
    ''' </summary>
    Public Class BlockReference
        Inherits Entity

        Friend Block As BlockTableRecord

        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property Normal As New Vector3d(0, 0, 1)
        Public Property ScaleFactors As New Scale3d(1, 1, 1)

        Public ReadOnly Property Name As String
            Get
                Return Block.Name
            End Get
        End Property

        Public ReadOnly Property BlockTableRecord As ObjectId
            Get
                Return Block.ObjectId
            End Get
        End Property

        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Return Matrix3d.Displacement(Position - Point3d.Origin) * Matrix3d.PlaneToWorld(Normal) *
                       Matrix3d.Rotation(Rotation, New Vector3d(0, 0, 1), Point3d.Origin) * Matrix3d.Scaling(ScaleFactors)
            End Get
        End Property

        ''' <summary>
        ''' The visible entities of the block definition, moved by the block transform then by m.
        ''' </summary>
        Friend Overrides Function Points(m As Matrix3d) As IEnumerable(Of Point3d)
            Dim t As Matrix3d = m * BlockTransform
            Return Block.Entities().Where(Function(e) e.Visible).SelectMany(Function(e) e.Points(t)).ToList()
        End Function

        Public Function GeometryExtentsBestFit() As Extents3d
            Return GeometricExtents
        End Function

        ''' <summary>
        ''' A copy outside the database whose transform is transform * BlockTransform, taken apart
        ''' again into position, normal, rotation and scale (exact for rotations, moves, mirrors and
        ''' scaling along the block's axes).
        ''' </summary>
        Public Function GetTransformedCopy(transform As Matrix3d) As Entity
            Dim m As Matrix3d = transform * BlockTransform
            Dim xa As Vector3d = New Vector3d(1, 0, 0).TransformBy(m)
            Dim ya As Vector3d = New Vector3d(0, 1, 0).TransformBy(m)
            Dim za As Vector3d = New Vector3d(0, 0, 1).TransformBy(m)
            Dim sign As Double = Math.Sign(xa.CrossProduct(ya).DotProduct(za))
            Dim normal As Vector3d = za.GetNormal()
            If sign < 0 Then normal = New Vector3d(-normal.X, -normal.Y, -normal.Z)
            Dim ocs As Matrix3d = Matrix3d.PlaneToWorld(normal)
            Dim ox As Vector3d = New Vector3d(1, 0, 0).TransformBy(ocs), oy As Vector3d = New Vector3d(0, 1, 0).TransformBy(ocs)
            Return New BlockReference With {
                .Block = Block,
                .IsVisible = IsVisible,
                .Position = Point3d.Origin.TransformBy(m),
                .Normal = normal,
                .Rotation = Math.Atan2(xa.DotProduct(oy), xa.DotProduct(ox)),
                .ScaleFactors = New Scale3d(xa.Length, ya.Length, sign * za.Length)}
        End Function
    End Class

    ''' <summary>
    ''' Header variables, kept as an object so that transactions can roll them back.
    ''' </summary>
    Friend Class DatabaseHeader
        Inherits DBObject

        Friend DgnFrame As Integer = 2
        Friend DwfFrame As Integer = 2
        Friend PdfFrame As Integer = 1
        Friend XclipFrame As Integer = 2
    End Class

    Public Class Database
        Implements IDisposable

        Friend ReadOnly BlockTable As New BlockTable
        Private ReadOnly _layoutDictionary As New DBDictionary
        Private ReadOnly _namedObjects As New DBDictionary
        Private ReadOnly _header As New DatabaseHeader
        Private _plotStyleMode As Boolean = True
        Private _extmin, _extmax, _pextmin, _pextmax As Point3d
        Friend Tm As New TransactionManager
        Friend FileName As String
        Friend CurrentLayout As Layout

        ''' <summary>
        ''' buildDefaultDrawing gives an empty drawing with its Model layout.
        ''' </summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            For Each obj As DBObject In {BlockTable, _layoutDictionary, _namedObjects, _header}
                obj.Db = Me
            Next
            ' A default drawing here holds only the Model layout. AutoCAD's default database also
            ' carries its paper layouts and the standard symbol tables.
            If buildDefaultDrawing Then Load(<drawing/>)
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Tm
            End Get
        End Property

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return BlockTable.ObjectId
            End Get
        End Property

        Public ReadOnly Property LayoutDictionaryId As ObjectId
            Get
                Return _layoutDictionary.ObjectId
            End Get
        End Property

        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
            Get
                Return _namedObjects.ObjectId
            End Get
        End Property

        ''' <summary>
        ''' True for color-dependent (CTB) plot styles, False for named (STB) ones.
        ''' </summary>
        Public ReadOnly Property PlotStyleMode As Boolean
            Get
                Return _plotStyleMode
            End Get
        End Property

        Public Property DgnFrame As Integer
            Get
                Return _header.DgnFrame
            End Get
            Set(value As Integer)
                _header.WillChange()
                _header.DgnFrame = value
            End Set
        End Property

        Public Property DwfFrame As Integer
            Get
                Return _header.DwfFrame
            End Get
            Set(value As Integer)
                _header.WillChange()
                _header.DwfFrame = value
            End Set
        End Property

        Public Property PdfFrame As Integer
            Get
                Return _header.PdfFrame
            End Get
            Set(value As Integer)
                _header.WillChange()
                _header.PdfFrame = value
            End Set
        End Property

        Public Property XclipFrame As Integer
            Get
                Return _header.XclipFrame
            End Get
            Set(value As Integer)
                _header.WillChange()
                _header.XclipFrame = value
            End Set
        End Property

        Public ReadOnly Property Extmin As Point3d
            Get
                Return _extmin
            End Get
        End Property

        Public ReadOnly Property Extmax As Point3d
            Get
                Return _extmax
            End Get
        End Property

        Public ReadOnly Property Pextmin As Point3d
            Get
                Return _pextmin
            End Get
        End Property

        Public ReadOnly Property Pextmax As Point3d
            Get
                Return _pextmax
            End Get
        End Property

        Friend ReadOnly Property Layouts As IEnumerable(Of Layout)
            Get
                Return _layoutDictionary.Values().Cast(Of Layout)()
            End Get
        End Property

        Friend ReadOnly Property ModelLayout As Layout
            Get
                Return Layouts.First(Function(l) l.ModelType)
            End Get
        End Property

        ''' <summary>
        ''' Model space extents from the visible entities of the Model layout; paper space extents
        ''' from the current layout when it is a paper layout, else from the first paper layout in
        ''' tab order. Nothing there gives min (1e20, 1e20, 1e20) and max (-1e20, -1e20, -1e20).
        ''' </summary>
        Public Sub UpdateExt(doBestFit As Boolean)
            Dim paper As Layout = If(CurrentLayout IsNot Nothing AndAlso Not CurrentLayout.ModelType, CurrentLayout,
                                     Layouts.Where(Function(l) Not l.ModelType).OrderBy(Function(l) l.TabOrder).FirstOrDefault())
            SpaceExtents(ModelLayout, _extmin, _extmax)
            SpaceExtents(paper, _pextmin, _pextmax)
        End Sub

        Private Shared Sub SpaceExtents(space As Layout, ByRef min As Point3d, ByRef max As Point3d)
            Dim pts As New List(Of Point3d)
            If space IsNot Nothing Then
                pts.AddRange(space.Block.Entities().Where(Function(e) e.Visible).SelectMany(Function(e) e.Points(Matrix3d.Identity)))
            End If
            If pts.Count = 0 Then
                min = New Point3d(1.0E+20, 1.0E+20, 1.0E+20)
                max = New Point3d(-1.0E+20, -1.0E+20, -1.0E+20)
            Else
                Dim box As Extents3d = Extents3d.FromPoints(pts)
                min = box.MinPoint
                max = box.MaxPoint
            End If
        End Sub

        ''' <summary>
        ''' A missing or unreadable file throws Autodesk.AutoCAD.Runtime.Exception.
        ''' </summary>
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            Try
                Me.FileName = Path.GetFullPath(fileName)
                Load(XElement.Load(fileName))
            Catch ex As System.Exception
                Throw New Autodesk.AutoCAD.Runtime.Exception($"Cannot read drawing '{fileName}': {ex.Message}", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Empty because ReadDwgFile has already read the whole file into memory. AutoCAD's
        ''' CloseInput loads every remaining object and releases the file.
        ''' </summary>
        Public Sub CloseInput(closeFile As Boolean)
        End Sub

        ''' <summary>
        ''' Empty in this stub, so the database stays usable after disposal. Disposing an AutoCAD
        ''' Database frees the drawing it holds.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' Reads the drawing format of stubs/README.md. Layouts and blocks become block table
        ''' records in file order; a drawing without a model layout gets "Model" first.
        ''' </summary>
        Private Sub Load(root As XElement)
            _plotStyleMode = Not String.Equals(root.@plotstyles, "stb", StringComparison.OrdinalIgnoreCase)
            Dim records As List(Of XElement) = root.Elements().Where(Function(e) e.Name = "layout" OrElse e.Name = "block").ToList()
            If Not records.Any(Function(e) e.Name = "layout" AndAlso e.@model = "true") Then records.Insert(0, <layout name="Model" model="true"/>)

            Dim papers As Integer = 0
            For Each e As XElement In records
                Dim btr As New BlockTableRecord With {.Db = Me, .Owner = BlockTable, .Name = e.@name, .XrefPath = e.@xref}
                If e.Name = "layout" Then
                    Dim isModel As Boolean = e.@model = "true"
                    btr.Name = If(isModel, "*Model_Space", "*Paper_Space" & If(papers = 0, "", CStr(papers - 1)))
                    If Not isModel Then papers += 1
                    btr.LayoutRef = New Layout With {.Block = btr, .LayoutName = e.@name, .ModelType = isModel,
                                                      .TabOrder = If(e.@tab Is Nothing, If(isModel, 0, papers), CInt(e.@tab))}
                    _layoutDictionary.SetAt(e.@name, btr.LayoutRef)
                End If
                BlockTable.Records.Add(btr)
            Next

            For i As Integer = 0 To records.Count - 1
                For Each x As XElement In records(i).Elements()
                    Dim ent As Entity = ReadEntity(x)
                    ent.Db = Me
                    ent.Owner = BlockTable.Records(i)
                    ent.IsVisible = x.@visible <> "false"
                    ent.OnLockedLayer = root.Elements("layer").Any(Function(l) l.@name = x.@layer AndAlso l.@locked = "true")
                    BlockTable.Records(i).Items.Add(ent)
                Next
            Next
            CurrentLayout = ModelLayout
            UpdateExt(True)
        End Sub

        Private Function ReadEntity(x As XElement) As Entity
            Select Case x.Name.LocalName
                Case "line"
                    Return New Line With {.StartPoint = ReadPoint(x.@start), .EndPoint = ReadPoint(x.@end)}
                Case "text"
                    Return New DBText With {.Position = ReadPoint(x.@at), .Height = ReadNumber(x.@height, 1), .TextString = x.Value}
                Case "mtext"
                    Return New MText With {.Location = ReadPoint(x.@at), .TextHeight = ReadNumber(x.@height, 1), .Contents = x.Value}
                Case "insert"
                    Dim s As Double() = ReadNumbers(x.@scale, {1, 1, 1})
                    Dim n As Double() = ReadNumbers(x.@normal, {0, 0, 1})
                    Return New BlockReference With {
                        .Block = CType(BlockTable(x.@block).Target, BlockTableRecord),
                        .Position = ReadPoint(x.@at),
                        .ScaleFactors = New Scale3d(s(0), s(1), s(2)),
                        .Rotation = ReadNumber(x.@rotation, 0),
                        .Normal = New Vector3d(n(0), n(1), n(2))}
                Case Else
                    Throw New Autodesk.AutoCAD.Runtime.Exception($"Unknown element <{x.Name}>")
            End Select
        End Function

        Private Shared Function ReadNumber(text As String, defaultValue As Double) As Double
            Return If(text Is Nothing, defaultValue, Double.Parse(text, CultureInfo.InvariantCulture))
        End Function

        ''' <summary>
        ''' "x y z" with missing trailing numbers taken from the defaults.
        ''' </summary>
        Private Shared Function ReadNumbers(text As String, defaults As Double()) As Double()
            Dim values As Double() = CType(defaults.Clone(), Double())
            Dim parts As String() = If(text, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To parts.Length - 1
                values(i) = Double.Parse(parts(i), CultureInfo.InvariantCulture)
            Next
            Return values
        End Function

        Private Shared Function ReadPoint(text As String) As Point3d
            Dim v As Double() = ReadNumbers(text, {0, 0, 0})
            Return New Point3d(v(0), v(1), v(2))
        End Function
    End Class

End Namespace
