' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Geometry): points, vectors, matrices and curves.
Imports System.Collections.ObjectModel
Imports System.Globalization

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>Writes coordinates in AutoCAD's form "(x,y,z)" with the invariant culture.</summary>
    Friend NotInheritable Class GeText
        Public Shared Function Join(ParamArray values As Double()) As String
            Return "(" & String.Join(",", values.Select(Function(v) v.ToString(CultureInfo.InvariantCulture))) & ")"
        End Function
    End Class

    ''' <summary>Equal-point and equal-vector tolerances (global: 1e-10 and 1e-12).</summary>
    Public Structure Tolerance
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualVector = equalVector
            Me.EqualPoint = equalPoint
        End Sub
        Public ReadOnly Property EqualVector As Double
        Public ReadOnly Property EqualPoint As Double
        Public Shared ReadOnly Property [Global] As Tolerance = New Tolerance(0.000000000001, 0.0000000001)
    End Structure

    Public Structure Vector3d
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(xyz As Double())
            Me.New(xyz(0), xyz(1), xyz(2))
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Shared ReadOnly Property XAxis As Vector3d = New Vector3d(1, 0, 0)
        Public Shared ReadOnly Property YAxis As Vector3d = New Vector3d(0, 1, 0)
        Public Shared ReadOnly Property ZAxis As Vector3d = New Vector3d(0, 0, 1)
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        ''' <summary>The unit vector; a zero-length vector is returned unchanged.</summary>
        Public Function GetNormal() As Vector3d
            Dim l = Length
            Return If(l = 0, Me, Me / l)
        End Function
        Public Function IsZeroLength() As Boolean
            Return Length <= Tolerance.Global.EqualVector
        End Function
        Public Function IsEqualTo(vector As Vector3d) As Boolean
            Return IsEqualTo(vector, Tolerance.Global)
        End Function
        Public Function IsEqualTo(vector As Vector3d, tolerance As Tolerance) As Boolean
            Return (Me - vector).Length <= tolerance.EqualVector
        End Function
        Public Function IsParallelTo(vector As Vector3d) As Boolean
            Dim a = GetNormal(), b = vector.GetNormal(), tol = Tolerance.Global.EqualVector
            Return (a - b).Length <= tol OrElse (a + b).Length <= tol
        End Function
        Public Function DotProduct(vector As Vector3d) As Double
            Return X * vector.X + Y * vector.Y + Z * vector.Z
        End Function
        Public Function CrossProduct(vector As Vector3d) As Vector3d
            Return New Vector3d(Y * vector.Z - Z * vector.Y, Z * vector.X - X * vector.Z, X * vector.Y - Y * vector.X)
        End Function
        Public Function Add(vector As Vector3d) As Vector3d
            Return Me + vector
        End Function
        Public Function MultiplyBy(value As Double) As Vector3d
            Return Me * value
        End Function
        Public Function DivideBy(value As Double) As Vector3d
            Return Me / value
        End Function

        ''' <summary>Unsigned angle to <paramref name="vector"/>, 0..π.</summary>
        Public Function GetAngleTo(vector As Vector3d) As Double
            Return Math.Atan2(CrossProduct(vector).Length, DotProduct(vector))
        End Function
        ''' <summary>Angle to <paramref name="vector"/> measured counterclockwise about <paramref name="referenceVector"/>, 0..2π.</summary>
        Public Function GetAngleTo(vector As Vector3d, referenceVector As Vector3d) As Double
            Dim angle = GetAngleTo(vector)
            If angle > 0 AndAlso CrossProduct(vector).DotProduct(referenceVector) < 0 Then angle = 2 * Math.PI - angle
            Return angle
        End Function
        Public Function RotateBy(angle As Double, axis As Vector3d) As Vector3d
            Return TransformBy(Matrix3d.Rotation(angle, axis, Point3d.Origin))
        End Function

        ''' <summary>AutoCAD's arbitrary-axis perpendicular (unit): Z × v, or Y × v when v is near the Z axis.</summary>
        Public Function GetPerpendicularVector() As Vector3d
            Dim n = GetNormal()
            If Math.Abs(n.X) < 1 / 64 AndAlso Math.Abs(n.Y) < 1 / 64 Then Return YAxis.CrossProduct(n).GetNormal()
            Return ZAxis.CrossProduct(n).GetNormal()
        End Function
        ''' <summary>Applies the rotation/scale part of the matrix (no translation).</summary>
        Public Function TransformBy(leftSide As Matrix3d) As Vector3d
            Dim m = leftSide
            Return New Vector3d(m(0, 0) * X + m(0, 1) * Y + m(0, 2) * Z,
                                m(1, 0) * X + m(1, 1) * Y + m(1, 2) * Z,
                                m(2, 0) * X + m(2, 1) * Y + m(2, 2) * Z)
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function

        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(vector As Vector3d) As Vector3d
            Return New Vector3d(-vector.X, -vector.Y, -vector.Z)
        End Operator
        Public Shared Operator *(factor As Double, vector As Vector3d) As Vector3d
            Return New Vector3d(factor * vector.X, factor * vector.Y, factor * vector.Z)
        End Operator
        Public Shared Operator *(vector As Vector3d, factor As Double) As Vector3d
            Return factor * vector
        End Operator
        Public Shared Operator /(vector As Vector3d, factor As Double) As Vector3d
            Return New Vector3d(vector.X / factor, vector.Y / factor, vector.Z / factor)
        End Operator
        Public Shared Operator =(a As Vector3d, b As Vector3d) As Boolean
            ' Compares the components exactly, so two vectors that differ by rounding are unequal
            ' here, unlike AutoCAD, whose == compares within the global tolerance as IsEqualTo
            ' does; Equals and the hash follow this exact test.
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Vector3d, b As Vector3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Vector3d AndAlso Me = DirectCast(obj, Vector3d)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return (X + 0.0, Y + 0.0, Z + 0.0).GetHashCode() ' + 0.0 turns -0 into 0
        End Function
        Public Overrides Function ToString() As String
            Return GeText.Join(X, Y, Z)
        End Function
    End Structure

    Public Structure Point3d
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(xyz As Double())
            Me.New(xyz(0), xyz(1), xyz(2))
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Shared ReadOnly Property Origin As Point3d = New Point3d(0, 0, 0)

        Public Function Add(vector As Vector3d) As Point3d
            Return Me + vector
        End Function
        Public Function GetVectorTo(point As Point3d) As Vector3d
            Return point - Me
        End Function
        Public Function DistanceTo(point As Point3d) As Double
            Return (point - Me).Length
        End Function
        Public Function IsEqualTo(point As Point3d) As Boolean
            Return IsEqualTo(point, Tolerance.Global)
        End Function
        Public Function IsEqualTo(point As Point3d, tolerance As Tolerance) As Boolean
            Return DistanceTo(point) <= tolerance.EqualPoint
        End Function
        Public Function TransformBy(leftSide As Matrix3d) As Point3d
            Dim m = leftSide
            Return New Point3d(m(0, 0) * X + m(0, 1) * Y + m(0, 2) * Z + m(0, 3),
                               m(1, 0) * X + m(1, 1) * Y + m(1, 2) * Z + m(1, 3),
                               m(2, 0) * X + m(2, 1) * Y + m(2, 2) * Z + m(2, 3))
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function

        Public Shared Operator +(point As Point3d, vector As Vector3d) As Point3d
            Return New Point3d(point.X + vector.X, point.Y + vector.Y, point.Z + vector.Z)
        End Operator
        Public Shared Operator -(point As Point3d, vector As Vector3d) As Point3d
            Return New Point3d(point.X - vector.X, point.Y - vector.Y, point.Z - vector.Z)
        End Operator
        Public Shared Operator -(p1 As Point3d, p2 As Point3d) As Vector3d
            Return New Vector3d(p1.X - p2.X, p1.Y - p2.Y, p1.Z - p2.Z)
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            ' Exact component comparison in this stub, unlike AutoCAD, where == on points uses the
            ' global equal-point tolerance; use IsEqualTo for tolerant tests.
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point3d AndAlso Me = DirectCast(obj, Point3d)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return (X + 0.0, Y + 0.0, Z + 0.0).GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return GeText.Join(X, Y, Z)
        End Function
    End Structure

    Public Structure Vector2d
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Shared ReadOnly Property XAxis As Vector2d = New Vector2d(1, 0)
        Public Shared ReadOnly Property YAxis As Vector2d = New Vector2d(0, 1)
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y)
            End Get
        End Property
        Public Function GetNormal() As Vector2d
            Dim l = Length
            Return If(l = 0, Me, New Vector2d(X / l, Y / l))
        End Function

        Public Shared Operator +(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X + b.X, a.Y + b.Y)
        End Operator
        Public Shared Operator -(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator
        Public Shared Operator -(vector As Vector2d) As Vector2d
            Return New Vector2d(-vector.X, -vector.Y)
        End Operator
        Public Shared Operator *(factor As Double, vector As Vector2d) As Vector2d
            Return New Vector2d(factor * vector.X, factor * vector.Y)
        End Operator
        Public Shared Operator *(vector As Vector2d, factor As Double) As Vector2d
            Return factor * vector
        End Operator
        Public Shared Operator =(a As Vector2d, b As Vector2d) As Boolean
            ' Exact comparison here, unlike AutoCAD, where == on 2D vectors uses the global
            ' tolerance.
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator
        Public Shared Operator <>(a As Vector2d, b As Vector2d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Vector2d AndAlso Me = DirectCast(obj, Vector2d)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return (X + 0.0, Y + 0.0).GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return GeText.Join(X, Y)
        End Function
    End Structure

    Public Structure Point2d
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Shared ReadOnly Property Origin As Point2d = New Point2d(0, 0)
        Public Function GetVectorTo(point As Point2d) As Vector2d
            Return point - Me
        End Function
        Public Function GetDistanceTo(point As Point2d) As Double
            Return (point - Me).Length
        End Function
        Public Function IsEqualTo(point As Point2d) As Boolean
            Return GetDistanceTo(point) <= Tolerance.Global.EqualPoint
        End Function

        Public Shared Operator +(point As Point2d, vector As Vector2d) As Point2d
            Return New Point2d(point.X + vector.X, point.Y + vector.Y)
        End Operator
        Public Shared Operator -(point As Point2d, vector As Vector2d) As Point2d
            Return New Point2d(point.X - vector.X, point.Y - vector.Y)
        End Operator
        Public Shared Operator -(p1 As Point2d, p2 As Point2d) As Vector2d
            Return New Vector2d(p1.X - p2.X, p1.Y - p2.Y)
        End Operator
        Public Shared Operator =(a As Point2d, b As Point2d) As Boolean
            ' Exact comparison here, unlike AutoCAD, where == on 2D points uses the global
            ' equal-point tolerance, as IsEqualTo does.
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator
        Public Shared Operator <>(a As Point2d, b As Point2d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point2d AndAlso Me = DirectCast(obj, Point2d)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return (X + 0.0, Y + 0.0).GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return GeText.Join(X, Y)
        End Function
    End Structure

    Public Structure Scale3d
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Shared Operator =(a As Scale3d, b As Scale3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Scale3d, b As Scale3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Scale3d AndAlso Me = DirectCast(obj, Scale3d)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return (X + 0.0, Y + 0.0, Z + 0.0).GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return GeText.Join(X, Y, Z)
        End Function
    End Structure

    ''' <summary>A 4x4 affine transform; points are columns, so (a * b) applies b first.</summary>
    Public Structure Matrix3d
        Private ReadOnly mData As Double() ' row-major; Nothing for the default (zero) matrix

        ''' <summary>The 16 elements, row by row.</summary>
        Public Sub New(data As Double())
            mData = CType(data.Clone(), Double())
        End Sub

        ''' <summary>Element at (row, column), both 0..3.</summary>
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                Return If(mData Is Nothing, 0, mData(row * 4 + column))
            End Get
        End Property
        Public Function ToArray() As Double()
            Return If(mData Is Nothing, New Double(15) {}, CType(mData.Clone(), Double()))
        End Function

        Public Shared ReadOnly Property Identity As Matrix3d = New Matrix3d({1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
        Public Shared Function Displacement(vector As Vector3d) As Matrix3d
            Return New Matrix3d({1, 0, 0, vector.X, 0, 1, 0, vector.Y, 0, 0, 1, vector.Z, 0, 0, 0, 1})
        End Function
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Dim s = scaleAll, c = center
            Return New Matrix3d({s, 0, 0, c.X * (1 - s), 0, s, 0, c.Y * (1 - s), 0, 0, s, c.Z * (1 - s), 0, 0, 0, 1})
        End Function
        ''' <summary>Rotation by <paramref name="angle"/> counterclockwise about <paramref name="axis"/> through <paramref name="center"/>.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim k = axis.GetNormal(), c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r = New Matrix3d({
                t * k.X * k.X + c, t * k.X * k.Y - s * k.Z, t * k.X * k.Z + s * k.Y, 0,
                t * k.X * k.Y + s * k.Z, t * k.Y * k.Y + c, t * k.Y * k.Z - s * k.X, 0,
                t * k.X * k.Z - s * k.Y, t * k.Y * k.Z + s * k.X, t * k.Z * k.Z + c, 0,
                0, 0, 0, 1})
            Dim shift = Point3d.Origin.GetVectorTo(center)
            Return Displacement(shift) * r * Displacement(-shift)
        End Function
        ''' <summary>Maps the "from" coordinate system onto the "to" one.</summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return Frame(toOrigin, toXAxis, toYAxis, toZAxis) * Frame(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function
        ''' <summary>From the plane's coordinate system (AutoCAD's arbitrary axis for <paramref name="normal"/>) to world.</summary>
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Dim z = normal.GetNormal(), x = z.GetPerpendicularVector()
            Return Frame(Point3d.Origin, x, z.CrossProduct(x).GetNormal(), z)
        End Function
        Public Shared Function WorldToPlane(normal As Vector3d) As Matrix3d
            Return PlaneToWorld(normal).Inverse()
        End Function
        Private Shared Function Frame(o As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As Matrix3d
            Return New Matrix3d({x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>Gauss-Jordan inverse; throws for a singular matrix.</summary>
        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For r = 0 To 3
                For c = 0 To 3
                    a(r, c) = Item(r, c)
                Next
                a(r, r + 4) = 1
            Next
            For col = 0 To 3
                Dim pivot = col
                For r = col + 1 To 3
                    If Math.Abs(a(r, col)) > Math.Abs(a(pivot, col)) Then pivot = r
                Next
                If Math.Abs(a(pivot, col)) < 1.0E-300 Then Throw New Autodesk.AutoCAD.Runtime.Exception("eNotApplicable")
                For c = 0 To 7
                    Dim tmp = a(col, c) : a(col, c) = a(pivot, c) : a(pivot, c) = tmp
                Next
                Dim p = a(col, col)
                For c = 0 To 7
                    a(col, c) /= p
                Next
                For r = 0 To 3
                    If r <> col AndAlso a(r, col) <> 0 Then
                        Dim f = a(r, col)
                        For c = 0 To 7
                            a(r, c) -= f * a(col, c)
                        Next
                    End If
                Next
            Next
            Return New Matrix3d(Enumerable.Range(0, 16).Select(Function(i) a(i \ 4, i Mod 4 + 4)).ToArray())
        End Function

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim d(15) As Double
            For r = 0 To 3
                For c = 0 To 3
                    For k = 0 To 3
                        d(r * 4 + c) += a(r, k) * b(k, c)
                    Next
                Next
            Next
            Return New Matrix3d(d)
        End Operator
        Public Overrides Function ToString() As String
            Dim m = Me
            Return "(" & String.Join(",", Enumerable.Range(0, 4).Select(Function(r) GeText.Join(m(r, 0), m(r, 1), m(r, 2), m(r, 3)))) & ")"
        End Function
    End Structure

    Public Class Point3dCollection
        Inherits Collection(Of Point3d)
        Implements IDisposable
        Public Shadows Function Add(value As Point3d) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class IntegerCollection
        Inherits Collection(Of Integer)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PointOnCurve3d
        Implements IDisposable
        Public Sub New(curve As Curve3d, parameter As Double)
            Me.Curve = curve
            Me.Parameter = parameter
        End Sub
        Public ReadOnly Property Curve As Curve3d
        Public ReadOnly Property Parameter As Double
        Public ReadOnly Property Point As Point3d
            Get
                Return Curve.EvaluatePoint(Parameter)
            End Get
        End Property
        Public Function GetPoint() As Point3d
            Return Point
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PointOnCurve2d
        Implements IDisposable
        Private ReadOnly mCurve As Curve2d
        Public Sub New(curve As Curve2d, parameter As Double)
            mCurve = curve
            Me.Parameter = parameter
        End Sub
        Public ReadOnly Property Parameter As Double
        Public ReadOnly Property Point As Point2d
            Get
                Return mCurve.EvaluatePoint(Parameter)
            End Get
        End Property
        Public Function GetPoint() As Point2d
            Return Point
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Entity3d
        Implements IDisposable
        Public MustOverride Function IsOn(point As Point3d) As Boolean
        ''' <summary>Transforms this entity in place and returns it.</summary>
        Public MustOverride Function TransformBy(transformationMatrix As Matrix3d) As Entity3d
        Public Function RotateBy(angle As Double, vector As Vector3d, centerPoint As Point3d) As Entity3d
            Return TransformBy(Matrix3d.Rotation(angle, vector, centerPoint))
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Curve3d
        Inherits Entity3d
        Public MustOverride ReadOnly Property StartPoint As Point3d
        Public MustOverride ReadOnly Property EndPoint As Point3d
        Public MustOverride Function EvaluatePoint(parameter As Double) As Point3d
        Public MustOverride Function GetClosestPointTo(point As Point3d) As PointOnCurve3d
        ''' <summary>Unit tangent (direction of increasing parameter) at a parameter.</summary>
        Protected MustOverride Function TangentAt(parameter As Double) As Vector3d
        Public MustOverride Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double

        Public Function GetParameterOf(point As Point3d) As Double
            Return GetClosestPointTo(point).Parameter
        End Function
        Public Overrides Function IsOn(point As Point3d) As Boolean
            Return GetClosestPointTo(point).GetPoint().IsEqualTo(point)
        End Function
        ''' <summary>Tangent line at a point of the curve; throws Runtime.Exception when the point is not on it.</summary>
        Public Function GetTangent(point As Point3d) As Line3d
            If Not IsOn(point) Then Throw New Autodesk.AutoCAD.Runtime.Exception("eInvalidInput")
            Return New Line3d(point, TangentAt(GetParameterOf(point)))
        End Function
    End Class

    ''' <summary>A line through a point along a vector; parameter t gives point + t * vector.</summary>
    Public MustInherit Class LinearEntity3d
        Inherits Curve3d
        Protected mPoint As Point3d
        Protected mVector As Vector3d
        Protected Sub New(point As Point3d, vector As Vector3d)
            mPoint = point
            mVector = vector
        End Sub
        ''' <summary>Unit direction.</summary>
        Public ReadOnly Property Direction As Vector3d
            Get
                Return mVector.GetNormal()
            End Get
        End Property
        ''' <summary>Whether a parameter lies within the entity's bounds.</summary>
        Protected Overridable Function InRange(parameter As Double) As Boolean
            Return True
        End Function
        Protected Overridable Function Clamp(parameter As Double) As Double
            Return parameter
        End Function

        Public Overrides Function EvaluatePoint(parameter As Double) As Point3d
            Return mPoint + parameter * mVector
        End Function
        Public Overrides Function GetClosestPointTo(point As Point3d) As PointOnCurve3d
            Return New PointOnCurve3d(Me, Clamp(mPoint.GetVectorTo(point).DotProduct(mVector) / mVector.DotProduct(mVector)))
        End Function
        Protected Overrides Function TangentAt(parameter As Double) As Vector3d
            Return Direction
        End Function
        Public Overrides Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double
            Return Math.Abs(toParameter - fromParameter) * mVector.Length
        End Function
        Public Overrides Function TransformBy(transformationMatrix As Matrix3d) As Entity3d
            mPoint = mPoint.TransformBy(transformationMatrix)
            mVector = mVector.TransformBy(transformationMatrix)
            Return Me
        End Function

        ''' <summary>The crossing point as a one-element array, or Nothing when the lines do not meet.</summary>
        Public Function IntersectWith(line As LinearEntity3d) As Point3d()
            If mVector.IsParallelTo(line.mVector) Then Return Nothing
            Dim u = mVector, v = line.mVector, w = line.mPoint.GetVectorTo(mPoint)
            Dim a = u.DotProduct(u), b = u.DotProduct(v), c = v.DotProduct(v), d = u.DotProduct(w), e = v.DotProduct(w)
            Dim den = a * c - b * b
            Dim s = (b * e - c * d) / den, t = (a * e - b * d) / den
            Dim p = EvaluatePoint(s)
            If Not p.IsEqualTo(line.EvaluatePoint(t)) OrElse Not InRange(s) OrElse Not line.InRange(t) Then Return Nothing
            Return {p}
        End Function
    End Class

    ''' <summary>An unbounded line.</summary>
    Public Class Line3d
        Inherits LinearEntity3d
        Public Sub New(point As Point3d, vector As Vector3d)
            MyBase.New(point, vector)
        End Sub
        Public Sub New(point1 As Point3d, point2 As Point3d)
            MyBase.New(point1, point1.GetVectorTo(point2))
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Throw New Autodesk.AutoCAD.Runtime.Exception("eNotApplicable")
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Throw New Autodesk.AutoCAD.Runtime.Exception("eNotApplicable")
            End Get
        End Property
    End Class

    ''' <summary>A bounded segment, parameter 0 at the start and 1 at the end.</summary>
    Public Class LineSegment3d
        Inherits LinearEntity3d
        Public Sub New(point1 As Point3d, point2 As Point3d)
            MyBase.New(point1, point1.GetVectorTo(point2))
        End Sub
        Public Sub New(point As Point3d, vector As Vector3d)
            MyBase.New(point, vector)
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return mPoint
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return mPoint + mVector
            End Get
        End Property
        Public ReadOnly Property MidPoint As Point3d
            Get
                Return mPoint + 0.5 * mVector
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return mVector.Length
            End Get
        End Property
        Protected Overrides Function InRange(parameter As Double) As Boolean
            Dim tol = Tolerance.Global.EqualPoint / Math.Max(mVector.Length, Tolerance.Global.EqualPoint)
            Return parameter >= -tol AndAlso parameter <= 1 + tol
        End Function
        Protected Overrides Function Clamp(parameter As Double) As Double
            Return Math.Min(1, Math.Max(0, parameter))
        End Function
    End Class

    ''' <summary>Arc of a circle; parameter = angle counterclockwise about Normal from ReferenceVector.</summary>
    Public Class CircularArc3d
        Inherits Curve3d
        Private mCenter As Point3d
        Private mNormal, mReference As Vector3d
        Private mRadius, mStartAngle, mEndAngle As Double

        Public Sub New(center As Point3d, normal As Vector3d, referenceVector As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            mCenter = center
            mNormal = normal.GetNormal()
            mReference = (referenceVector - referenceVector.DotProduct(mNormal) * mNormal).GetNormal()
            mRadius = radius
            mStartAngle = startAngle
            mEndAngle = endAngle
            While mEndAngle < mStartAngle
                mEndAngle += 2 * Math.PI
            End While
        End Sub
        ''' <summary>Arc from <paramref name="startPoint"/> through <paramref name="point"/> to <paramref name="endPoint"/>; angle 0 is at the start point.</summary>
        Public Sub New(startPoint As Point3d, point As Point3d, endPoint As Point3d)
            Dim a = point.GetVectorTo(startPoint), b = point.GetVectorTo(endPoint), n = a.CrossProduct(b)
            If n.IsZeroLength() Then Throw New Autodesk.AutoCAD.Runtime.Exception("eInvalidInput")
            ' Circumcentre of the triangle, relative to the middle point.
            Dim toCenter = (a.DotProduct(a) * b - b.DotProduct(b) * a).CrossProduct(n) / (2 * n.DotProduct(n))
            mCenter = point + toCenter
            mNormal = startPoint.GetVectorTo(point).CrossProduct(point.GetVectorTo(endPoint)).GetNormal()
            mRadius = toCenter.Length
            mReference = mCenter.GetVectorTo(startPoint).GetNormal()
            mStartAngle = 0
            mEndAngle = AngleOf(endPoint)
        End Sub

        Public ReadOnly Property Center As Point3d
            Get
                Return mCenter
            End Get
        End Property
        Public ReadOnly Property Normal As Vector3d
            Get
                Return mNormal
            End Get
        End Property
        Public ReadOnly Property Radius As Double
            Get
                Return mRadius
            End Get
        End Property
        Public ReadOnly Property StartAngle As Double
            Get
                Return mStartAngle
            End Get
        End Property
        Public ReadOnly Property EndAngle As Double
            Get
                Return mEndAngle
            End Get
        End Property
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return EvaluatePoint(mStartAngle)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return EvaluatePoint(mEndAngle)
            End Get
        End Property

        ''' <summary>Angle of a point about the centre, in [StartAngle, StartAngle + 2π).</summary>
        Private Function AngleOf(point As Point3d) As Double
            Dim v = mCenter.GetVectorTo(point)
            Dim a = Math.Atan2(v.DotProduct(mNormal.CrossProduct(mReference)), v.DotProduct(mReference))
            While a < mStartAngle
                a += 2 * Math.PI
            End While
            While a >= mStartAngle + 2 * Math.PI
                a -= 2 * Math.PI
            End While
            Return a
        End Function
        Private Function OnArc(point As Point3d) As Boolean
            Dim a = AngleOf(point), tol = Tolerance.Global.EqualPoint / Math.Max(mRadius, Tolerance.Global.EqualPoint)
            Return a <= mEndAngle + tol OrElse a >= mStartAngle + 2 * Math.PI - tol
        End Function

        Public Overrides Function EvaluatePoint(parameter As Double) As Point3d
            Return mCenter + mRadius * (Math.Cos(parameter) * mReference + Math.Sin(parameter) * mNormal.CrossProduct(mReference))
        End Function
        Protected Overrides Function TangentAt(parameter As Double) As Vector3d
            Return -Math.Sin(parameter) * mReference + Math.Cos(parameter) * mNormal.CrossProduct(mReference)
        End Function
        Public Overrides Function GetClosestPointTo(point As Point3d) As PointOnCurve3d
            Dim a = AngleOf(point)
            If a > mEndAngle Then
                ' Outside the arc: the nearer end.
                a = If(EvaluatePoint(mEndAngle).DistanceTo(point) <= EvaluatePoint(mStartAngle).DistanceTo(point), mEndAngle, mStartAngle)
            End If
            Return New PointOnCurve3d(Me, a)
        End Function
        Public Overrides Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double
            Return Math.Abs(toParameter - fromParameter) * mRadius
        End Function
        Public Overrides Function TransformBy(transformationMatrix As Matrix3d) As Entity3d
            Dim refScaled = mReference.TransformBy(transformationMatrix)
            mRadius *= refScaled.Length
            mCenter = mCenter.TransformBy(transformationMatrix)
            Dim n = mNormal.TransformBy(transformationMatrix)
            mNormal = n.GetNormal()
            mReference = refScaled.GetNormal()
            Return Me
        End Function

        ''' <summary>Points where the line meets the arc (by line parameter), or Nothing when none.</summary>
        Public Function IntersectWith(line As LinearEntity3d) As Point3d()
            Dim p0 = line.EvaluatePoint(0), d = line.EvaluatePoint(1) - p0
            Dim candidates As New List(Of Double)
            Dim dn = d.DotProduct(mNormal), h = p0.GetVectorTo(mCenter).DotProduct(mNormal)
            If Math.Abs(dn) > Tolerance.Global.EqualVector * d.Length Then
                candidates.Add(h / dn) ' crosses the arc's plane once
            ElseIf Math.Abs(h) <= Tolerance.Global.EqualPoint Then
                ' In the plane: |p0 + t d - c|² = r²
                Dim w = mCenter.GetVectorTo(p0)
                Dim a = d.DotProduct(d), b = 2 * d.DotProduct(w), c = w.DotProduct(w) - mRadius * mRadius
                Dim disc = b * b - 4 * a * c
                If disc >= 0 Then
                    candidates.Add((-b - Math.Sqrt(disc)) / (2 * a))
                    If disc > 0 Then candidates.Add((-b + Math.Sqrt(disc)) / (2 * a))
                End If
            End If
            Dim points = candidates.Select(Function(t) p0 + t * d).
                Where(Function(p) Math.Abs(mCenter.DistanceTo(p) - mRadius) <= Tolerance.Global.EqualPoint * Math.Max(1, mRadius) AndAlso OnArc(p) AndAlso line.IsOn(p)).ToArray()
            Return If(points.Length = 0, Nothing, points)
        End Function
    End Class

    Public MustInherit Class Entity2d
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Curve2d
        Inherits Entity2d
        Public MustOverride Function EvaluatePoint(parameter As Double) As Point2d
        Public MustOverride Function GetClosestPointTo(point As Point2d) As PointOnCurve2d
    End Class

    ''' <summary>A 2D line through a point along a vector; parameter t gives point + t * vector.</summary>
    Public MustInherit Class LinearEntity2d
        Inherits Curve2d
        Protected ReadOnly mPoint As Point2d
        Protected ReadOnly mVector As Vector2d
        Protected Sub New(point As Point2d, vector As Vector2d)
            mPoint = point
            mVector = vector
        End Sub
        Public ReadOnly Property Direction As Vector2d
            Get
                Return mVector.GetNormal()
            End Get
        End Property
        Public Overrides Function EvaluatePoint(parameter As Double) As Point2d
            Return mPoint + parameter * mVector
        End Function
        Public Overrides Function GetClosestPointTo(point As Point2d) As PointOnCurve2d
            Dim w = mPoint.GetVectorTo(point)
            Return New PointOnCurve2d(Me, (w.X * mVector.X + w.Y * mVector.Y) / (mVector.X * mVector.X + mVector.Y * mVector.Y))
        End Function
        ''' <summary>The crossing point as a one-element array, or Nothing for parallel lines.</summary>
        Public Function IntersectWith(line As LinearEntity2d) As Point2d()
            Dim u = mVector, v = line.mVector, cross = u.X * v.Y - u.Y * v.X
            If Math.Abs(cross) <= Tolerance.Global.EqualVector * u.Length * v.Length Then Return Nothing
            Dim w = mPoint.GetVectorTo(line.mPoint)
            Return {EvaluatePoint((w.X * v.Y - w.Y * v.X) / cross)}
        End Function
    End Class

    ''' <summary>An unbounded 2D line.</summary>
    Public Class Line2d
        Inherits LinearEntity2d
        Public Sub New(point As Point2d, vector As Vector2d)
            MyBase.New(point, vector)
        End Sub
        Public Sub New(point1 As Point2d, point2 As Point2d)
            MyBase.New(point1, point1.GetVectorTo(point2))
        End Sub
    End Class

End Namespace
