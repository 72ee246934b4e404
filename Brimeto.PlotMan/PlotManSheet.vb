' Represents one sheet to plot, taken either from a block reference or from a whole layout, and
' works out its 2D window and plot origin. The first read of extents or origin runs prepare, which
' calculates both once and caches them. That calculation makes the sheet's layout current, and for
' a block in model space it also rotates the current view, so the order in which sheets are read
' changes the editor state.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PlotManSheet

	''' <summary>
	''' A running per-axis accumulator. The first SetMin or SetMax takes the point as given, and
	''' later calls keep the smaller or larger coordinate, so SetMin with (5,2,0) and then (3,4,0)
	''' leaves (3,2,0). One instance is used per corner.
	''' </summary>
	Private Class SimplePoint3d
		Private Initialized As Boolean = False
		Public X As Double = 0
		Public Y As Double = 0
		Public Z As Double = 0

		Private Function max(ByVal current As Double, ByVal value As Double) As Double
			If Initialized Then
				Return Math.Max(current, value)
			Else
				Return value
			End If
		End Function

		Private Function min(ByVal current As Double, ByVal value As Double) As Double
			If Initialized Then
				Return Math.Min(current, value)
			Else
				Return value
			End If
		End Function

		Public Sub SetMin(ByVal value As Point3d)
			SetMinX(value.X)
			SetMinY(value.Y)
			SetMinZ(value.Z)

			Initialized = True
		End Sub

		Public Sub SetMax(ByVal value As Point3d)
			SetMaxX(value.X)
			SetMaxY(value.Y)
			SetMaxZ(value.Z)

			Initialized = True
		End Sub

		Private Sub SetMinX(ByVal value As Double)
			X = min(X, value)
		End Sub

		Private Sub SetMinY(ByVal value As Double)
			Y = min(Y, value)
		End Sub

		Private Sub SetMinZ(ByVal value As Double)
			Z = min(Z, value)
		End Sub

		Private Sub SetMaxX(ByVal value As Double)
			X = max(X, value)
		End Sub

		Private Sub SetMaxY(ByVal value As Double)
			Y = max(Y, value)
		End Sub

		Private Sub SetMaxZ(ByVal value As Double)
			Z = max(Z, value)
		End Sub


		Public Function toPoint3d() As Point3d
			Return New Point3d(X, Y, Z)
		End Function
	End Class

	Dim isLayout As Boolean = False

	Private _mpdoc As PlotManDocument
	Private _block As BlockReference
	Private _layout As Layout
	Private _box2d As Extents2d = New Extents2d
	Private _plotOrigin As Point2d = New Point2d

	Private limitsCalculated As Boolean = False

	Public Sub New(ByVal block As BlockReference, ByVal mpDoc As PlotManDocument)
		_block = block
		_mpdoc = mpDoc
	End Sub

	Public Sub New(ByVal layout As Layout, ByVal mpDoc As PlotManDocument)
		isLayout = True
		_layout = layout
		_mpdoc = mpDoc
	End Sub

	ReadOnly Property mpdoc As PlotManDocument
		Get
			Return _mpdoc
		End Get
	End Property

	''' <summary>
	''' For a block sheet, the layout is found through the block table record that owns the
	''' reference, read inside a transaction used only for reading.
	''' </summary>
	ReadOnly Property layout As Layout
		Get
			If isLayout Then
				Return _layout
			Else
				Dim ly As Layout = Nothing
				Using tn As Transaction = _mpdoc.getDocument().Database.TransactionManager.StartTransaction()
					Dim ownerRecord As BlockTableRecord

					Dim ownerId As ObjectId = _block.OwnerId
					ownerRecord = TryCast(ownerId.GetObject(OpenMode.ForRead), BlockTableRecord)

					ly = TryCast(ownerRecord.LayoutId.GetObject(OpenMode.ForRead), Layout)
				End Using

				Return ly
			End If
		End Get
	End Property

	ReadOnly Property extents As Extents2d
		Get
			prepare()
			Return _box2d
		End Get
	End Property
	ReadOnly Property origin As Point2d
		Get
			prepare()
			Return _plotOrigin
		End Get
	End Property

	''' <summary>
	''' The flag is set before calculating, so a failed calculation is not retried and later reads
	''' return the default empty extents and origin.
	''' </summary>
	Private Sub prepare()
		If Not limitsCalculated Then
			limitsCalculated = True
			If isLayout Then
				CalculateExtents(_layout)
			Else
				CalculateExtents(_block)
			End If
		End If
	End Sub

	''' <summary>
	''' Tries the text-free extents first, then the best-fit extents, then the plain geometric
	''' extents. Only an exception from the last one reaches the caller.
	''' </summary>
	Private Function GetBoundingBox(ByVal entity As BlockReference) As Extents3d
		Try
			Return GeometricExtentsNoText(entity)
		Catch ex As Exception
			Try
				Return entity.GeometryExtentsBestFit()
			Catch ex1 As Exception
				Return entity.GeometricExtents
			End Try
		End Try
	End Function

	Private Sub CalculateExtents(ByVal entity As BlockReference)
		Dim doc As Document = mpdoc.getDocument
		Dim sheetLayout As Layout = Me.layout

		mpdoc.MakeLayoutCurrent(sheetLayout.LayoutName)

		Dim box As Extents3d
		Dim plotOrigin As Point2d

		If sheetLayout.ModelType Then
			'FROM PRESENTATION
			' getting extents:
			' 1. Rotate the viewport
			' 2.      get the extents of the block
			' 3. Find Entity's Insertion Point in World coordinates - we'll use it as the center of the rotation.
			Dim Copy As BlockReference = CType(entity.GetTransformedCopy(entity.BlockTransform.Inverse), BlockReference)
			Try
				box = GetBoundingBox(Copy)
			Finally
				If Copy IsNot Nothing Then
					Copy.Dispose()
				End If
			End Try

			'using block's scale factors and minpoint move the extents to the origin
			Dim sf As Scale3d = entity.ScaleFactors
			Dim ip As Point3d = box.MinPoint.TransformBy(entity.BlockTransform)
			' Scales by the block's factors and moves the lower corner to 0,0. For example, a
			' definition box from (10,5) to (30,15) with scale 2 becomes (0,0) to (40,20).
			box.TransformBy(New Matrix3d(New Double(15) {sf.X, 0, 0, -sf.X * box.MinPoint.X, 0, sf.Y, 0, -sf.Y * box.MinPoint.Y, 0, 0, sf.Z, -sf.Z * box.MinPoint.Z, 0, 0, 0, 1}))

			Using trs As Transaction = doc.Database.TransactionManager.StartTransaction()
				Using view As ViewTableRecord = doc.Editor.GetCurrentView()
					If Not view.IsWriteEnabled Then
						view.UpgradeOpen()
					End If
					' Looking along the block normal, with a twist that undoes the block's
					' rotation, aligns the view axes with the block and puts the target at its
					' lower corner, which is why the plot origin is 0,0 here.
					view.ViewDirection = entity.Normal
					view.ViewTwist = -entity.Rotation
					view.Target = ip
					doc.Editor.SetCurrentView(view)
				End Using
				trs.Commit()
			End Using
			plotOrigin = New Point2d(0, 0)
		Else
			box = GetBoundingBox(entity)
			' In paper space the extents stay in layout coordinates, and the block's insertion
			' point serves as the plot origin.
			plotOrigin = New Point2d(entity.Position.X, entity.Position.Y)
		End If

		_box2d = New Extents2d(box.MinPoint.X, box.MinPoint.Y, box.MaxPoint.X, box.MaxPoint.Y)
		_plotOrigin = plotOrigin
	End Sub

	Private Sub CalculateExtents(ByVal acLayout As Layout)
		Dim doc As Document = mpdoc.getDocument
		'calculate everything in here
		mpdoc.MakeLayoutCurrent(acLayout.LayoutName)

		Dim origin As Point2d = New Point2d(0, 0)
		Dim extentsMax As Point3d
		Dim extentsMin As Point3d

		Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
			' Refreshes the stored drawing extents before they are read below.
			doc.Database.UpdateExt(True)

			Dim vpTrans As Matrix3d = Matrix3d.Identity

			Using CurView As ViewTableRecord = doc.Editor.GetCurrentView()
				Dim vpPlane As Plane = New Plane(CurView.Target, CurView.ViewDirection)
				Dim vpWorld As CoordinateSystem3d = vpPlane.GetCoordinateSystem

				' Maps points from world axes into the current view's plane, whose origin is the
				' view target, so the plot origin becomes the target's X and Y.
				vpTrans = Matrix3d.AlignCoordinateSystem(New Point3d(0, 0, 0), New Vector3d(1, 0, 0), New Vector3d(0, 1, 0), New Vector3d(0, 0, 1), vpWorld.Origin, vpWorld.Xaxis, vpWorld.Yaxis, vpWorld.Zaxis)
			End Using

			If acLayout.ModelType Then
				extentsMin = doc.Database.Extmin
				extentsMax = doc.Database.Extmax
			Else
				extentsMin = doc.Database.Pextmin
				extentsMax = doc.Database.Pextmax
			End If

			Dim vpMin As Point3d = New Point3d(0, 0, 0)
			vpMin = vpMin.TransformBy(vpTrans)
			origin = New Point2d(vpMin.X, vpMin.Y)

			extentsMin = extentsMin.TransformBy(vpTrans)
			extentsMax = extentsMax.TransformBy(vpTrans)

			' The transform can swap which corner holds the smaller value on an axis, so each axis
			' is re-sorted to give a true lower-left and upper-right.
			Dim olMin As Point3d = New Point3d(Math.Min(extentsMin.X, extentsMax.X), Math.Min(extentsMin.Y, extentsMax.Y), Math.Min(extentsMin.Z, extentsMax.Z))
			Dim olMax As Point3d = New Point3d(Math.Max(extentsMin.X, extentsMax.X), Math.Max(extentsMin.Y, extentsMax.Y), Math.Max(extentsMin.Z, extentsMax.Z))
			extentsMin = olMin
			extentsMax = olMax
		End Using

		_box2d = New Extents2d(extentsMin.X, extentsMin.Y, extentsMax.X, extentsMax.Y)
		_plotOrigin = origin
	End Sub

	''' <summary>
	''' After this call, extents and origin can be read only if they were already calculated.
	''' </summary>
	Public Sub release()
		_layout = Nothing
		_block = Nothing
		_mpdoc = Nothing
	End Sub

	Private Shared Function EntityIsText(entity As Entity) As Boolean
		If Not IsNothing(TryCast(entity, MText)) Then Return True
		If Not IsNothing(TryCast(entity, DBText)) Then Return True
		Return False
	End Function

	''' <summary>
	''' Walks the block definition and skips invisible entities, MText and DBText. It recurses into
	''' nested references, whose result already comes back in this definition's axes, and ignores
	''' any entity whose extents throw. Corners are gathered in definition coordinates and then
	''' moved by the reference's BlockTransform. If nothing contributes, both corners stay at 0,0,0
	''' and the result collapses to the insertion point.
	''' </summary>
	Private Function GeometricExtentsNoText(entity As BlockReference) As Extents3d
		Dim doc As Document = _mpdoc.getDocument
		Dim database As Database = doc.Database
		Dim minCorner As SimplePoint3d = New SimplePoint3d, maxCorner As SimplePoint3d = New SimplePoint3d

		Using tr As Transaction = database.TransactionManager.StartTransaction()
			Using block As BlockTableRecord = TryCast(tr.GetObject(entity.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
				If Not IsNothing(block) Then
					For Each objectId As ObjectId In block
						Using ent As Entity = CType(tr.GetObject(objectId, OpenMode.ForRead), Entity)
							If Not IsNothing(ent) AndAlso ent.Visible And Not EntityIsText(ent) Then
								Dim entExtents As Extents3d?
								Try
									If TypeOf ent Is BlockReference Then
										entExtents = GeometricExtentsNoText(CType(ent, BlockReference))
									Else
										entExtents = ent.GeometricExtents
									End If
								Catch ex As Exception
									entExtents = Nothing
								End Try

								If Not IsNothing(entExtents) Then
									minCorner.SetMin(entExtents.Value.MinPoint)
									maxCorner.SetMax(entExtents.Value.MaxPoint)
								End If
							End If
						End Using
					Next
				End If
			End Using
		End Using
		Dim blkBox As Extents3d = New Extents3d(minCorner.toPoint3d(), maxCorner.toPoint3d())
		blkBox.TransformBy(entity.BlockTransform)

		Return blkBox
	End Function
End Class
