' Stand-in for the CAD host's API (Autodesk.AutoCAD.Geometry and .Colors): the geometry types and the
' maths the plug-in relies on, computed for real.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Tolerance
        Public ReadOnly EqualVector As Double
        Public ReadOnly EqualPoint As Double
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualVector = equalVector : Me.EqualPoint = equalPoint
        End Sub
        Public Shared ReadOnly Property [Global] As Tolerance
            Get
                Return New Tolerance(0.000000000001, 0.0000000001)
            End Get
        End Property
    End Structure

    Public Structure Point3d
        Public ReadOnly X As Double, Y As Double, Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Public Function DistanceTo(p As Point3d) As Double
            Return GetVectorTo(p).Length
        End Function
        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - X, p.Y - Y, p.Z - Z)
        End Function
        Public Function IsEqualTo(p As Point3d) As Boolean
            Return IsEqualTo(p, Tolerance.Global)
        End Function
        Public Function IsEqualTo(p As Point3d, tol As Tolerance) As Boolean
            Return DistanceTo(p) <= tol.EqualPoint
        End Function
        Public Function Add(v As Vector3d) As Point3d
            Return New Point3d(X + v.X, Y + v.Y, Z + v.Z)
        End Function
        Public Function Subtract(v As Vector3d) As Point3d
            Return New Point3d(X - v.X, Y - v.Y, Z - v.Z)
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(Me, 1)
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return p.Add(v)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return p.Subtract(v)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return b.GetVectorTo(a)
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Point2d
        Public ReadOnly X As Double, Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Function GetVectorTo(p As Point2d) As Vector2d
            Return New Vector2d(p.X - X, p.Y - Y)
        End Function
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1})", X, Y)
        End Function
    End Structure

    Public Structure Vector2d
        Public ReadOnly X As Double, Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        ''' <summary>Direction angle from the X axis, 0 to 2π.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(Y, X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
    End Structure

    Public Structure Vector3d
        Public ReadOnly X As Double, Y As Double, Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property
        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property
        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim l = Length
            Return If(l = 0, Me, New Vector3d(X / l, Y / l, Z / l))
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-X, -Y, -Z)
        End Function
        Public Function MultiplyBy(f As Double) As Vector3d
            Return New Vector3d(X * f, Y * f, Z * f)
        End Function
        Public Function Add(v As Vector3d) As Vector3d
            Return New Vector3d(X + v.X, Y + v.Y, Z + v.Z)
        End Function
        Public Function GetPerpendicularVector() As Vector3d
            Dim a = If(Math.Abs(X) < 0.9, XAxis, YAxis)
            Return CrossProduct(a).GetNormal()
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Dim p = m.Apply(New Point3d(X, Y, Z), 0)
            Return New Vector3d(p.X, p.Y, p.Z)
        End Function
        Public Shared Operator *(v As Vector3d, f As Double) As Vector3d
            Return v.MultiplyBy(f)
        End Operator
        Public Shared Operator *(f As Double, v As Vector3d) As Vector3d
            Return v.MultiplyBy(f)
        End Operator
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return a.Add(b)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return a.Add(b.Negate())
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return a.Negate()
        End Operator
    End Structure

    ''' <summary>
    ''' Here the collection is a plain List(Of Point3d), so it offers every List member (Sort,
    ''' RemoveAll, Capacity and the rest). AutoCAD's Point3dCollection is a separate collection
    ''' class without these, so code that relies on List members will run against this stub but may
    ''' not build against the host.
    ''' </summary>
    Public Class Point3dCollection
        Inherits List(Of Point3d)
    End Class

    Public Structure CoordinateSystem3d
        Public ReadOnly Origin As Point3d, Xaxis As Vector3d, Yaxis As Vector3d, Zaxis As Vector3d
        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            Me.Origin = origin : Me.Xaxis = xAxis : Me.Yaxis = yAxis : Me.Zaxis = xAxis.CrossProduct(yAxis)
        End Sub
    End Structure

    ''' <summary>An affine transform, stored as a 3x4 matrix (rotation/scale and translation).</summary>
    Public Structure Matrix3d
        Private m As Double(,)

        Private Shared Function Make(a As Double(,)) As Matrix3d
            Dim r As New Matrix3d : r.m = a : Return r
        End Function
        Private ReadOnly Property E(i As Integer, j As Integer) As Double
            Get
                If m Is Nothing Then Return If(i = j, 1, 0)
                Return m(i, j)
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return Make(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}})
            End Get
        End Property
        Friend Function Apply(p As Point3d, w As Double) As Point3d
            Return New Point3d(E(0, 0) * p.X + E(0, 1) * p.Y + E(0, 2) * p.Z + w * E(0, 3),
                               E(1, 0) * p.X + E(1, 1) * p.Y + E(1, 2) * p.Z + w * E(1, 3),
                               E(2, 0) * p.X + E(2, 1) * p.Y + E(2, 2) * p.Z + w * E(2, 3))
        End Function
        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return Make(New Double(,) {{1, 0, 0, v.X}, {0, 1, 0, v.Y}, {0, 0, 1, v.Z}})
        End Function
        Public Shared Function Scaling(f As Double, center As Point3d) As Matrix3d
            Return Make(New Double(,) {{f, 0, 0, center.X * (1 - f)}, {0, f, 0, center.Y * (1 - f)}, {0, 0, f, center.Z * (1 - f)}})
        End Function
        ''' <summary>Rotation by angle (radians, right hand) about an axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal(), c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r(,) As Double = {
                {t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0},
                {t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0},
                {t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0}}
            For i = 0 To 2
                r(i, 3) = center.X * (If(i = 0, 1, 0) - r(i, 0)) + center.Y * (If(i = 1, 1, 0) - r(i, 1)) + center.Z * (If(i = 2, 1, 0) - r(i, 2))
            Next
            Return Make(r)
        End Function
        ''' <summary>Maps the coordinates of a point in the "from" system to the same coordinates in the "to" system.</summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromX As Vector3d, fromY As Vector3d, fromZ As Vector3d,
                                                     toOrigin As Point3d, toX As Vector3d, toY As Vector3d, toZ As Vector3d) As Matrix3d
            Dim f = Make(New Double(,) {{fromX.X, fromY.X, fromZ.X, fromOrigin.X}, {fromX.Y, fromY.Y, fromZ.Y, fromOrigin.Y}, {fromX.Z, fromY.Z, fromZ.Z, fromOrigin.Z}})
            Dim t = Make(New Double(,) {{toX.X, toY.X, toZ.X, toOrigin.X}, {toX.Y, toY.Y, toZ.Y, toOrigin.Y}, {toX.Z, toY.Z, toZ.Z, toOrigin.Z}})
            Return t * f.Inverse()
        End Function
        Public Function Inverse() As Matrix3d
            Dim a = E(0, 0), b = E(0, 1), c = E(0, 2), d = E(1, 0), e1 = E(1, 1), f = E(1, 2), g = E(2, 0), h = E(2, 1), k = E(2, 2)
            Dim det = a * (e1 * k - f * h) - b * (d * k - f * g) + c * (d * h - e1 * g)
            Dim r(,) As Double = {
                {(e1 * k - f * h) / det, (c * h - b * k) / det, (b * f - c * e1) / det, 0},
                {(f * g - d * k) / det, (a * k - c * g) / det, (c * d - a * f) / det, 0},
                {(d * h - e1 * g) / det, (b * g - a * h) / det, (a * e1 - b * d) / det, 0}}
            For i = 0 To 2
                r(i, 3) = -(r(i, 0) * E(0, 3) + r(i, 1) * E(1, 3) + r(i, 2) * E(2, 3))
            Next
            Return Make(r)
        End Function
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim r(2, 3) As Double
            For i = 0 To 2
                For j = 0 To 3
                    r(i, j) = a.E(i, 0) * b.E(0, j) + a.E(i, 1) * b.E(1, j) + a.E(i, 2) * b.E(2, j) + If(j = 3, a.E(i, 3), 0)
                Next
            Next
            Return Make(r)
        End Operator
        Public ReadOnly Property CoordinateSystem3d As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(Apply(Point3d.Origin, 1), Vector3d.XAxis.TransformBy(Me), Vector3d.YAxis.TransformBy(Me))
            End Get
        End Property
    End Structure
End Namespace

Namespace Autodesk.AutoCAD.Colors
    ''' <summary>
    ''' Only five colour methods are declared here. AutoCAD's enum has further members between ByAci
    ''' and None, such as ByPen and Foreground.
    ''' </summary>
    Public Enum ColorMethod
        ByLayer = 192
        ByBlock = 193
        ByColor = 194
        ByAci = 195
        None = 200
    End Enum

    ''' <summary>
    ''' Only the colour method and colour index are kept. AutoCAD's Color also carries true colours
    ''' and names (FromRgb, Red, Green, Blue, ColorName and more), none of which exist here.
    ''' </summary>
    Public Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Public ReadOnly Property ColorIndex As Short
        Private Sub New(method As ColorMethod, index As Short)
            ColorMethod = method : ColorIndex = index
        End Sub
        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Return New Color(method, index)
        End Function
    End Class
End Namespace
