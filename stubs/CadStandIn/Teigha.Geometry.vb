' Stand-in for the CAD host's API, namespace Teigha.Geometry: only the members the plug-in calls,
' with the real maths (points, vectors, 4x4 transformation matrices).
Namespace Global.Teigha.Geometry
    ''' <summary>A 4x4 transformation matrix (row-major); the default value is the identity.</summary>
    Public Structure Matrix3d
        Private ReadOnly m As Double()

        Friend Sub New(values As Double())
            m = values
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                If m Is Nothing Then Return If(row = column, 1.0, 0.0)
                Return m(row * 4 + column)
            End Get
        End Property

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>Rotation by angle (radians, counter-clockwise) about the axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal()
            Dim c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r As New Matrix3d(New Double() {
                t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
                t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0,
                0, 0, 0, 1})
            Return AboutPoint(r, center)
        End Function

        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Return Scaling(New Scale3d(scaleAll), center)
        End Function

        Friend Shared Function Scaling(factors As Scale3d, center As Point3d) As Matrix3d
            Return AboutPoint(New Matrix3d(New Double() {factors.X, 0, 0, 0, 0, factors.Y, 0, 0, 0, 0, factors.Z, 0, 0, 0, 0, 1}), center)
        End Function

        Private Shared Function AboutPoint(linear As Matrix3d, center As Point3d) As Matrix3d
            Dim toOrigin = Point3d.Origin.GetVectorTo(center)
            Return Displacement(toOrigin) * linear * Displacement(toOrigin * -1)
        End Function

        ''' <summary>a * b applies b first, then a.</summary>
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim r(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    For k = 0 To 3
                        r(i * 4 + j) += a(i, k) * b(k, j)
                    Next
                Next
            Next
            Return New Matrix3d(r)
        End Operator

        ''' <summary>Applies the matrix to (x, y, z, w); w = 1 for points, 0 for vectors.</summary>
        Friend Function Apply(x As Double, y As Double, z As Double, w As Double) As Double()
            Dim r(2) As Double
            For i = 0 To 2
                r(i) = Item(i, 0) * x + Item(i, 1) * y + Item(i, 2) * z + Item(i, 3) * w
            Next
            Return r
        End Function
    End Structure

    Public Structure Point2d
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Overrides Function ToString() As String
            Return "(" & X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Y.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure Point3d
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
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
        Public Function TransformBy(m As Matrix3d) As Point3d
            Dim r = m.Apply(X, Y, Z, 1)
            Return New Point3d(r(0), r(1), r(2))
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return b.GetVectorTo(a)
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point3d AndAlso Me = DirectCast(obj, Point3d)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return X.GetHashCode() Xor (Y.GetHashCode() << 1) Xor (Z.GetHashCode() << 2)
        End Function
        Public Overrides Function ToString() As String
            Dim c = Globalization.CultureInfo.InvariantCulture
            Return "(" & X.ToString(c) & "," & Y.ToString(c) & "," & Z.ToString(c) & ")"
        End Function
    End Structure

    Public Class Point3dCollection
        Implements System.Collections.IEnumerable
        Private ReadOnly items As New List(Of Point3d)
        Public Sub New()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Default Public Property Item(index As Integer) As Point3d
            Get
                Return items(index)
            End Get
            Set(value As Point3d)
                items(index) = value
            End Set
        End Property
        Public Function Add(p As Point3d) As Integer
            items.Add(p)
            Return items.Count - 1
        End Function
    End Class

    Public Structure Scale3d
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
        Public Sub New(factor As Double)
            Me.New(factor, factor, factor)
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
    End Structure

    Public Structure Vector3d
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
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
        ''' <summary>
        ''' GetNormal is Friend in this stub, so the plug-in cannot call it, unlike the host's API,
        ''' where it is public.
        ''' </summary>
        Friend Function GetNormal() As Vector3d
            Dim l = Length
            Return If(l = 0, Me, Me * (1 / l))
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Dim r = m.Apply(X, Y, Z, 0)
            Return New Vector3d(r(0), r(1), r(2))
        End Function
        Public Shared Operator *(v As Vector3d, factor As Double) As Vector3d
            Return New Vector3d(v.X * factor, v.Y * factor, v.Z * factor)
        End Operator
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
    End Structure

End Namespace
