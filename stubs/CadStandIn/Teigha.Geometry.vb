' Stand-in for the CAD host's API, namespace Teigha.Geometry: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Teigha.Geometry
    Public Structure Matrix3d
        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Throw New NotImplementedException()
        End Function
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Throw New NotImplementedException()
        End Function
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Throw New NotImplementedException()
        End Function
    End Structure

    Public Structure Point2d
        Public Sub New(x As Double, y As Double)
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
    End Structure

    Public Structure Point3d
        Public Sub New(x As Double, y As Double, z As Double)
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Shared ReadOnly Property Origin As Point3d
        Public Function DistanceTo(p As Point3d) As Double
            Throw New NotImplementedException()
        End Function
        Public Function GetVectorTo(p As Point3d) As Vector3d
            Throw New NotImplementedException()
        End Function
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Throw New NotImplementedException()
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Throw New NotImplementedException()
        End Operator
    End Structure

    Public Class Point3dCollection
        Implements System.Collections.IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
        Public Sub New()
        End Sub
        Public ReadOnly Property Count As Integer
        Default Public Property Item(index As Integer) As Point3d
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Point3d)
                Throw New NotImplementedException()
            End Set
        End Property
        Public Function Add(p As Point3d) As Integer
            Throw New NotImplementedException()
        End Function
    End Class

    Public Structure Scale3d
        Public Sub New(x As Double, y As Double, z As Double)
        End Sub
        Public Sub New(factor As Double)
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
    End Structure

    Public Structure Vector3d
        Public Sub New(x As Double, y As Double, z As Double)
        End Sub
        Public Shared ReadOnly Property ZAxis As Vector3d
    End Structure

End Namespace
