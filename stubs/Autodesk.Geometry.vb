' Stands in for the CAD host's geometry library (Autodesk.AutoCAD.Geometry): points, vectors, 4x4
' matrices (row-major, points as columns: p' = M * [x y z 1]), planes and boxes, with real math.

Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared ReadOnly Property Origin As New Point3d(0, 0, 0)

        Public Function TransformBy(m As Matrix3d) As Point3d
            Return New Point3d(m.E(0, 0) * X + m.E(0, 1) * Y + m.E(0, 2) * Z + m.E(0, 3),
                               m.E(1, 0) * X + m.E(1, 1) * Y + m.E(1, 2) * Z + m.E(1, 3),
                               m.E(2, 0) * X + m.E(2, 1) * Y + m.E(2, 2) * Z + m.E(2, 3))
        End Function

        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        ''' <summary>
        ''' Length, GetNormal, CrossProduct, DotProduct and TransformBy are Friend in this stub, so
        ''' only code in the same assembly can call them; AutoCAD's Vector3d exposes them publicly.
        ''' </summary>
        Friend ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Friend Function GetNormal() As Vector3d
            Return New Vector3d(X / Length, Y / Length, Z / Length)
        End Function

        Friend Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function

        Friend Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function

        ''' <summary>
        ''' Vectors take the matrix without its translation.
        ''' </summary>
        Friend Function TransformBy(m As Matrix3d) As Vector3d
            Return New Point3d(X, Y, Z).TransformBy(m) - Point3d.Origin.TransformBy(m)
        End Function
    End Structure

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

    ''' <summary>
    ''' 16 doubles, row by row; the translation is the last column. A default (uninitialised)
    ''' matrix acts as the identity.
    ''' </summary>
    Public Structure Matrix3d
        Private ReadOnly _m As Double()

        Public Sub New(data As Double())
            _m = CType(data.Clone(), Double())
        End Sub

        Friend Function E(row As Integer, col As Integer) As Double
            ' A Matrix3d built with no data has no array, and here it reads as the identity; in
            ' AutoCAD a default Matrix3d holds sixteen zeros.
            If _m Is Nothing Then Return If(row = col, 1.0, 0.0)
            Return _m(row * 4 + col)
        End Function

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double(15) {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim r(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        r(i * 4 + j) += a.E(i, k) * b.E(k, j)
                    Next
                Next
            Next
            Return New Matrix3d(r)
        End Operator

        ''' <summary>
        ''' Gauss-Jordan elimination with partial pivoting.
        ''' </summary>
        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    a(i, j) = E(i, j)
                Next
                a(i, 4 + i) = 1
            Next
            For c As Integer = 0 To 3
                Dim p As Integer = c
                For r As Integer = c + 1 To 3
                    If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
                Next
                For j As Integer = 0 To 7
                    Dim t As Double = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                Next
                Dim d As Double = a(c, c)
                For j As Integer = 0 To 7
                    a(c, j) /= d
                Next
                For r As Integer = 0 To 3
                    If r <> c Then
                        Dim f As Double = a(r, c)
                        For j As Integer = 0 To 7
                            a(r, j) -= f * a(c, j)
                        Next
                    End If
                Next
            Next
            Dim m(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    m(i * 4 + j) = a(i, 4 + j)
                Next
            Next
            Return New Matrix3d(m)
        End Function

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d(New Double(15) {1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        Friend Shared Function Scaling(s As Scale3d) As Matrix3d
            Return New Matrix3d(New Double(15) {s.X, 0, 0, 0, 0, s.Y, 0, 0, 0, 0, s.Z, 0, 0, 0, 0, 1})
        End Function

        ''' <summary>
        ''' Counter-clockwise rotation by angle (radians) about the axis through center.
        ''' </summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u As Vector3d = axis.GetNormal()
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle), t As Double = 1 - c
            Dim r As New Matrix3d(New Double(15) {
                c + t * u.X * u.X, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                t * u.X * u.Y + s * u.Z, c + t * u.Y * u.Y, t * u.Y * u.Z - s * u.X, 0,
                t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, c + t * u.Z * u.Z, 0,
                0, 0, 0, 1})
            Dim toCenter As Vector3d = center - Point3d.Origin
            Return Displacement(toCenter) * r * Displacement(New Vector3d(-toCenter.X, -toCenter.Y, -toCenter.Z))
        End Function

        ''' <summary>
        ''' Maps the coordinates of the plane through the origin with this normal (axes from the
        ''' arbitrary axis rule) to world coordinates.
        ''' </summary>
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Dim cs As CoordinateSystem3d = New Plane(Point3d.Origin, normal).GetCoordinateSystem()
            Return FromAxes(cs.Origin, cs.Xaxis, cs.Yaxis, cs.Zaxis)
        End Function

        ''' <summary>
        ''' Moves the first coordinate system onto the second.
        ''' </summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return FromAxes(toOrigin, toXAxis, toYAxis, toZAxis) * FromAxes(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function

        Private Shared Function FromAxes(o As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As Matrix3d
            Return New Matrix3d(New Double(15) {x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1})
        End Function
    End Structure

    Public Structure CoordinateSystem3d
        Public ReadOnly Property Origin As Point3d
        Public ReadOnly Property Xaxis As Vector3d
        Public ReadOnly Property Yaxis As Vector3d

        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            Me.Origin = origin
            Me.Xaxis = xAxis
            Me.Yaxis = yAxis
        End Sub

        Public ReadOnly Property Zaxis As Vector3d
            Get
                Return Xaxis.CrossProduct(Yaxis).GetNormal()
            End Get
        End Property
    End Structure

    Public Class Plane
        Private ReadOnly _origin As Point3d
        Private ReadOnly _normal As Vector3d

        Public Sub New(origin As Point3d, normal As Vector3d)
            _origin = origin
            _normal = normal.GetNormal()
        End Sub

        ''' <summary>
        ''' The arbitrary axis rule: X is world Y (or world Z when the normal is far from world Z)
        ''' crossed with the normal; Y completes a right-handed system.
        ''' </summary>
        Public Function GetCoordinateSystem() As CoordinateSystem3d
            Dim n As Vector3d = _normal
            Dim x As Vector3d
            If Math.Abs(n.X) < 1 / 64 AndAlso Math.Abs(n.Y) < 1 / 64 Then
                x = New Vector3d(0, 1, 0).CrossProduct(n).GetNormal()
            Else
                x = New Vector3d(0, 0, 1).CrossProduct(n).GetNormal()
            End If
            Return New CoordinateSystem3d(_origin, x, n.CrossProduct(x).GetNormal())
        End Function
    End Class

    Public Structure Extents2d
        Public ReadOnly Property MinPoint As Point2d
        Public ReadOnly Property MaxPoint As Point2d

        Public Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
            MinPoint = New Point2d(minX, minY)
            MaxPoint = New Point2d(maxX, maxY)
        End Sub

        Public Sub New(min As Point2d, max As Point2d)
            MinPoint = min
            MaxPoint = max
        End Sub
    End Structure

    Public Structure Extents3d
        Private _min As Point3d
        Private _max As Point3d

        Public Sub New(min As Point3d, max As Point3d)
            _min = min
            _max = max
        End Sub

        Public ReadOnly Property MinPoint As Point3d
            Get
                Return _min
            End Get
        End Property

        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return _max
            End Get
        End Property

        ''' <summary>
        ''' Becomes the axis-aligned box of the 8 moved corners.
        ''' </summary>
        Public Sub TransformBy(m As Matrix3d)
            Dim corners As New List(Of Point3d)
            For Each x As Double In {_min.X, _max.X}
                For Each y As Double In {_min.Y, _max.Y}
                    For Each z As Double In {_min.Z, _max.Z}
                        corners.Add(New Point3d(x, y, z).TransformBy(m))
                    Next
                Next
            Next
            Dim box As Extents3d = FromPoints(corners)
            _min = box._min
            _max = box._max
        End Sub

        Friend Shared Function FromPoints(points As IEnumerable(Of Point3d)) As Extents3d
            Return New Extents3d(New Point3d(points.Min(Function(p) p.X), points.Min(Function(p) p.Y), points.Min(Function(p) p.Z)),
                                 New Point3d(points.Max(Function(p) p.X), points.Max(Function(p) p.Y), points.Max(Function(p) p.Z)))
        End Function
    End Structure

End Namespace
