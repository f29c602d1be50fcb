' Stand-in for AutoCAD's .NET API, namespace Autodesk.AutoCAD.Geometry: written for this project from its callers.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point3d
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Function DistanceTo(p As Point3d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2 + (p.Z - Z) ^ 2)
        End Function

        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(X, Y, Z)
        End Function
    End Structure

    Public Structure Point2d
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Function GetDistanceTo(p As Point2d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2)
        End Function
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
    End Structure

    Public Structure Scale3d
        Public Sub New(factor As Double)
            Me.New(factor, factor, factor)
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
    End Structure

    ''' <summary>An affine transformation: 3 rows of 4 numbers, the last column the translation. The project only moves entities (Displacement), so entities transform their points alone.</summary>
    Public Structure Matrix3d
        Private ReadOnly m As Double()

        ''' <summary>
        ''' AutoCAD's Matrix3d has a public constructor that takes the 16 values of a full 4 by 4
        ''' matrix. This one is private and takes only the 12 values of the top three rows, row by
        ''' row.
        ''' </summary>
        Private Sub New(values As Double())
            m = values
        End Sub

        Private Function E(row As Integer, col As Integer) As Double
            If m Is Nothing Then Return If(row = col, 1.0, 0.0) ' a default Matrix3d is the identity
            Return m(row * 4 + col)
        End Function

        Friend Function Apply(x As Double, y As Double, z As Double) As Point3d
            Return New Point3d(E(0, 0) * x + E(0, 1) * y + E(0, 2) * z + E(0, 3),
                               E(1, 0) * x + E(1, 1) * y + E(1, 2) * z + E(1, 3),
                               E(2, 0) * x + E(2, 1) * y + E(2, 2) * z + E(2, 3))
        End Function

        Friend Function Apply(p As Point2d) As Point2d
            Dim q As Point3d = Apply(p.X, p.Y, 0)
            Return New Point2d(q.X, q.Y)
        End Function

        ''' <summary>
        ''' Displacement is the only factory here. AutoCAD's Matrix3d also offers Identity,
        ''' Rotation, Scaling and other factories, which this stub lacks.
        ''' </summary>
        Public Shared Function Displacement(vector As Vector3d) As Matrix3d
            Return New Matrix3d({1.0, 0, 0, vector.X, 0, 1.0, 0, vector.Y, 0, 0, 1.0, vector.Z})
        End Function
    End Structure

    Public Class Point3dCollection
        Inherits Collection(Of Point3d)
    End Class

    Public Class Point2dCollection
        Inherits Collection(Of Point2d)
    End Class

    Public Class DoubleCollection
        Inherits Collection(Of Double)
    End Class

End Namespace
