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

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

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

    ''' <summary>An affine transformation: 3 rows of 4 numbers, the last column the translation.</summary>
    Public Structure Matrix3d
        Private ReadOnly m As Double()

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

        ''' <summary>How much lengths grow (uniform transformations only).</summary>
        Friend ReadOnly Property ScaleFactor As Double
            Get
                Return Math.Sqrt(E(0, 0) ^ 2 + E(1, 0) ^ 2 + E(2, 0) ^ 2)
            End Get
        End Property

        ''' <summary>The angle the X axis turns by about Z.</summary>
        Friend ReadOnly Property ZRotation As Double
            Get
                Return Math.Atan2(E(1, 0), E(0, 0))
            End Get
        End Property

        Public Shared Function Displacement(vector As Vector3d) As Matrix3d
            Return New Matrix3d({1.0, 0, 0, vector.X, 0, 1.0, 0, vector.Y, 0, 0, 1.0, vector.Z})
        End Function

        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Dim t As Double = 1 - scaleAll
            Return New Matrix3d({scaleAll, 0, 0, t * center.X, 0, scaleAll, 0, t * center.Y, 0, 0, scaleAll, t * center.Z})
        End Function

        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim len As Double = Math.Sqrt(axis.X ^ 2 + axis.Y ^ 2 + axis.Z ^ 2)
            Dim ux As Double = axis.X / len, uy As Double = axis.Y / len, uz As Double = axis.Z / len
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle), t As Double = 1 - c
            Dim r As Double() = {t * ux * ux + c, t * ux * uy - s * uz, t * ux * uz + s * uy,
                                 t * ux * uy + s * uz, t * uy * uy + c, t * uy * uz - s * ux,
                                 t * ux * uz - s * uy, t * uy * uz + s * ux, t * uz * uz + c}
            Dim v As New List(Of Double)
            For row As Integer = 0 To 2 ' rotate about the centre: translation = centre - R * centre
                v.AddRange({r(row * 3), r(row * 3 + 1), r(row * 3 + 2)})
                Dim c0 As Double = If(row = 0, center.X, If(row = 1, center.Y, center.Z))
                v.Add(c0 - (r(row * 3) * center.X + r(row * 3 + 1) * center.Y + r(row * 3 + 2) * center.Z))
            Next
            Return New Matrix3d(v.ToArray())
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
