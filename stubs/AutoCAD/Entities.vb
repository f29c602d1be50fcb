' Stand-in for AutoCAD's .NET API, namespace Autodesk.AutoCAD.DatabaseServices (entities): written for this
' project from its callers. Entities keep their geometry as given and can be moved, turned and scaled; nothing is
' drawn. Extents are taken from the defining points (arc bulges and fonts are not measured).
Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    <Flags>
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
    End Enum

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum

    Public Structure Extents3d
        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min
            MaxPoint = max
        End Sub

        Public ReadOnly Property MinPoint As Point3d
        Public ReadOnly Property MaxPoint As Point3d

        Friend Shared Function Around(points As IEnumerable(Of Point3d)) As Extents3d
            If Not points.Any() Then Throw New Runtime.Exception("eInvalidExtents: the entity has no geometry")
            Return New Extents3d(New Point3d(points.Min(Function(p) p.X), points.Min(Function(p) p.Y), points.Min(Function(p) p.Z)),
                                 New Point3d(points.Max(Function(p) p.X), points.Max(Function(p) p.Y), points.Max(Function(p) p.Z)))
        End Function
    End Structure

    Public MustInherit Class Entity
        Inherits DBObject

        Friend pLayerId As ObjectId

        Friend Sub New(dxfName As String)
            MyBase.New(dxfName)
        End Sub

        Public Property Layer As String
            Get
                Dim rec As LayerTableRecord = TryCast(pLayerId.Target, LayerTableRecord)
                Return If(rec Is Nothing, "0", rec.Name)
            End Get
            Set(value As String)
                Dim rec As SymbolTableRecord = HomeDb().pLayers.Find(value)
                If rec Is Nothing Then Throw New Runtime.Exception("eKeyNotFound: layer " & value)
                pLayerId = rec.ObjectId
            End Set
        End Property

        Public Property LayerId As ObjectId
            Get
                Return pLayerId
            End Get
            Set(value As ObjectId)
                pLayerId = value
            End Set
        End Property

        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)

        Public Property ColorIndex As Integer
            Get
                Return Color.ColorIndex
            End Get
            Set(value As Integer)
                Dim method As Colors.ColorMethod = If(value = 256, Colors.ColorMethod.ByLayer, If(value = 0, Colors.ColorMethod.ByBlock, Colors.ColorMethod.ByAci))
                Color = Colors.Color.FromColorIndex(method, CShort(value))
            End Set
        End Property

        Public ReadOnly Property BlockId As ObjectId
            Get
                Return OwnerId
            End Get
        End Property

        Public MustOverride Sub TransformBy(transform As Matrix3d)

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Return Extents3d.Around(DefiningPoints())
            End Get
        End Property

        Friend MustOverride Function DefiningPoints() As IEnumerable(Of Point3d)
    End Class

    Public Class BlockReference
        Inherits Entity

        Private ReadOnly pBlock As ObjectId

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            MyBase.New("INSERT")
            Me.Position = position
            pBlock = blockTableRecord
        End Sub

        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property ScaleFactors As New Scale3d(1)

        Public ReadOnly Property BlockTableRecord As ObjectId
            Get
                Return pBlock
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Dim rec As SymbolTableRecord = TryCast(pBlock.Target, SymbolTableRecord)
                Return If(rec Is Nothing, "", rec.Name)
            End Get
        End Property

        ''' <summary>
        ''' Only the insertion point moves in this stub. Rotation and ScaleFactors stay as they
        ''' were, unlike AutoCAD, where a matrix that turns or scales also changes the reference's
        ''' rotation and scale factors.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = Position.TransformBy(transform)
        End Sub

        ''' <summary>The insertion point stands for the block (the block files are blank placeholders).</summary>
        Friend Overrides Function DefiningPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

    Public Class Polyline
        Inherits Entity

        Friend Structure Vertex
            Friend Point As Point2d
            Friend Bulge As Double
            Friend StartWidth As Double
            Friend EndWidth As Double
        End Structure

        Friend pVertices As New List(Of Vertex)

        Public Sub New()
            MyBase.New("LWPOLYLINE")
        End Sub

        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            pVertices.Insert(index, New Vertex With {.Point = pt, .Bulge = bulge, .StartWidth = startWidth, .EndWidth = endWidth})
        End Sub

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return pVertices.Count
            End Get
        End Property

        Public Function GetPoint2dAt(index As Integer) As Point2d
            Return pVertices(index).Point
        End Function

        Public Property Closed As Boolean

        ''' <summary>Setting gives every segment that width; reading needs all segments to share one.</summary>
        Public Property ConstantWidth As Double
            Get
                If pVertices.Count = 0 Then Return 0
                Dim w As Double = pVertices(0).StartWidth
                If pVertices.Any(Function(v) v.StartWidth <> w OrElse v.EndWidth <> w) Then Throw New Runtime.Exception("eNotApplicable: the widths differ")
                Return w
            End Get
            Set(value As Double)
                pVertices = pVertices.Select(Function(v) New Vertex With {.Point = v.Point, .Bulge = v.Bulge, .StartWidth = value, .EndWidth = value}).ToList()
            End Set
        End Property

        Public Overrides Sub TransformBy(transform As Matrix3d)
            pVertices = pVertices.Select(Function(v) New Vertex With {.Point = transform.Apply(v.Point), .Bulge = v.Bulge, .StartWidth = v.StartWidth, .EndWidth = v.EndWidth}).ToList()
        End Sub

        Friend Overrides Function DefiningPoints() As IEnumerable(Of Point3d)
            Return pVertices.Select(Function(v) New Point3d(v.Point.X, v.Point.Y, 0))
        End Function

        Public Overrides Function Clone() As Object
            Dim c As Polyline = DirectCast(MyBase.Clone(), Polyline)
            c.pVertices = New List(Of Vertex)(pVertices)
            Return c
        End Function
    End Class

    Public Class Polyline3d
        Inherits Entity

        Friend pVertices As List(Of Point3d)
        Friend ReadOnly pPolyType As Poly3dType

        Public Sub New(polyType As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            MyBase.New("POLYLINE")
            pPolyType = polyType
            pVertices = New List(Of Point3d)(vertices)
            Me.Closed = closed
        End Sub

        Public Property Closed As Boolean

        Public Overrides Sub TransformBy(transform As Matrix3d)
            pVertices = pVertices.Select(Function(p) p.TransformBy(transform)).ToList()
        End Sub

        Friend Overrides Function DefiningPoints() As IEnumerable(Of Point3d)
            Return pVertices
        End Function

        Public Overrides Function Clone() As Object
            Dim c As Polyline3d = DirectCast(MyBase.Clone(), Polyline3d)
            c.pVertices = New List(Of Point3d)(pVertices)
            Return c
        End Function
    End Class

    Public Class Hatch
        Inherits Entity

        Friend Structure HatchLoop
            Friend LoopType As HatchLoopTypes
            Friend Vertices As Point2d()
            Friend Bulges As Double()
        End Structure

        Friend pLoops As New List(Of HatchLoop)
        Friend pPatternType As HatchPatternType = HatchPatternType.PreDefined

        Public Sub New()
            MyBase.New("HATCH")
        End Sub

        Public Sub AppendLoop(loopType As HatchLoopTypes, vertices As Point2dCollection, bulges As DoubleCollection)
            pLoops.Add(New HatchLoop With {.LoopType = loopType, .Vertices = vertices.ToArray(), .Bulges = If(bulges Is Nothing, {}, bulges.ToArray())})
        End Sub

        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return pLoops.Count
            End Get
        End Property

        Public Sub SetHatchPattern(patternType As HatchPatternType, patternName As String)
            pPatternType = patternType
            Me.PatternName = patternName
        End Sub

        Public Property PatternName As String = ""

        Public Overrides Sub TransformBy(transform As Matrix3d)
            pLoops = pLoops.Select(Function(l) New HatchLoop With {.LoopType = l.LoopType, .Bulges = l.Bulges, .Vertices = l.Vertices.Select(Function(p) transform.Apply(p)).ToArray()}).ToList()
        End Sub

        Friend Overrides Function DefiningPoints() As IEnumerable(Of Point3d)
            Return pLoops.SelectMany(Function(l) l.Vertices).Select(Function(p) New Point3d(p.X, p.Y, 0))
        End Function

        Public Overrides Function Clone() As Object
            Dim c As Hatch = DirectCast(MyBase.Clone(), Hatch)
            c.pLoops = New List(Of HatchLoop)(pLoops) ' loops are replaced, never changed in place
            Return c
        End Function
    End Class

    Public Class DBText
        Inherits Entity

        Public Sub New()
            MyBase.New("TEXT")
        End Sub

        Public Property Position As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double
        Public Property WidthFactor As Double = 1
        Public Property Rotation As Double

        ''' <summary>
        ''' Only the position moves in this stub. Rotation and Height stay as they were, unlike
        ''' AutoCAD, where the matrix also turns the text and scales its height.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = Position.TransformBy(transform)
        End Sub

        ''' <summary>The text box, each character taken as wide as the text is high (there are no fonts here).</summary>
        Friend Overrides Function DefiningPoints() As IEnumerable(Of Point3d)
            Dim w As Double = Height * WidthFactor * TextString.Length
            Dim c As Double = Math.Cos(Rotation), s As Double = Math.Sin(Rotation)
            Return {New Point2d(0, 0), New Point2d(w, 0), New Point2d(w, Height), New Point2d(0, Height)}.Select(
                Function(p) New Point3d(Position.X + p.X * c - p.Y * s, Position.Y + p.X * s + p.Y * c, Position.Z))
        End Function
    End Class

    Public Class Circle
        Inherits Entity

        Public Sub New()
            MyBase.New("CIRCLE")
        End Sub

        ''' <summary>The normal is not kept: circles here lie in the XY plane.</summary>
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.New()
            Me.Center = center
            Me.Radius = radius
        End Sub

        Public Property Center As Point3d
        Public Property Radius As Double

        ''' <summary>
        ''' Only the center moves in this stub. Radius stays as it was, unlike AutoCAD, where a
        ''' scaling matrix also scales the radius.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Center = Center.TransformBy(transform)
        End Sub

        Friend Overrides Function DefiningPoints() As IEnumerable(Of Point3d)
            Return {New Point3d(Center.X - Radius, Center.Y - Radius, Center.Z), New Point3d(Center.X + Radius, Center.Y + Radius, Center.Z)}
        End Function
    End Class

    Public Class Viewport
        Inherits Entity

        Friend pFrozen As New List(Of ObjectId)

        Public Sub New()
            MyBase.New("VIEWPORT")
        End Sub

        Public Property [On] As Boolean
        Public Property CenterPoint As Point3d
        Public Property Width As Double
        Public Property Height As Double
        Public Property ViewCenter As Point2d
        Public Property CustomScale As Double = 1

        ''' <summary>Its place among the viewports of its layout (1 = the paper-space viewport); -1 outside a drawing.</summary>
        Public ReadOnly Property Number As Integer
            Get
                Dim block As BlockTableRecord = TryCast(pOwner, BlockTableRecord)
                If block Is Nothing OrElse pErased Then Return -1
                Return block.pEntities.Where(Function(e) TypeOf e Is Viewport AndAlso Not e.pErased).ToList().IndexOf(Me) + 1
            End Get
        End Property

        Public Sub FreezeLayersInViewport(layerIds As IEnumerator)
            While layerIds.MoveNext()
                Dim id As ObjectId = CType(layerIds.Current, ObjectId)
                If Not pFrozen.Contains(id) Then pFrozen.Add(id)
            End While
        End Sub

        Public Function IsLayerFrozenInViewport(layerId As ObjectId) As Boolean
            Return pFrozen.Contains(layerId)
        End Function

        ''' <summary>
        ''' Only the center point moves in this stub. Width and Height stay as they were, unlike
        ''' AutoCAD, where a scaling matrix also scales the viewport's size.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            CenterPoint = CenterPoint.TransformBy(transform)
        End Sub

        Friend Overrides Function DefiningPoints() As IEnumerable(Of Point3d)
            Return {New Point3d(CenterPoint.X - Width / 2, CenterPoint.Y - Height / 2, CenterPoint.Z), New Point3d(CenterPoint.X + Width / 2, CenterPoint.Y + Height / 2, CenterPoint.Z)}
        End Function

        Public Overrides Function Clone() As Object
            Dim c As Viewport = DirectCast(MyBase.Clone(), Viewport)
            c.pFrozen = New List(Of ObjectId)(pFrozen)
            Return c
        End Function
    End Class

End Namespace
