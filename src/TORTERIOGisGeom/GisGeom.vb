''' <summary>
''' Distance below which two points count as the same (drawing units).
''' </summary>
Public Module TORTERIOGisGlobals
    Public Const Tolerance As Double = 0.001
End Module

Namespace TORTERIOGisGeom
''' <summary>
''' The geometries DbConnect turns Oracle spatial objects into.
''' </summary>
Public MustInherit Class GisGeomBase
End Class

''' <summary>
''' GisGeomBase has no members, so code holding one must test for the concrete class to reach any
''' coordinates.
''' </summary>
Public Class GisPoint
    Inherits GisGeomBase

    Public ReadOnly X As Double
    Public ReadOnly Y As Double
    Public ReadOnly Z As Double

    ''' <summary>
    ''' Z is optional and defaults to 0, so New GisPoint(3, 4) is the point (3, 4, 0).
    ''' </summary>
    Public Sub New(ByVal X As Double, ByVal Y As Double, Optional ByVal Z As Double = 0.0#)
        Me.X = X
        Me.Y = Y
        Me.Z = Z
    End Sub
End Class

Public Class GisPolylineItem
    Inherits GisGeomBase

    Public ReadOnly Points As List(Of GisPoint)

    Public Sub New(ByVal Points As List(Of GisPoint))
        ' Stores the caller's list itself, not a copy; ReadOnly only fixes which list, so changes
        ' made through the caller's reference show here.
        Me.Points = Points
    End Sub
End Class

Public Class GisPolyline
    Inherits GisGeomBase

    Public ReadOnly Lines As List(Of GisPolylineItem)

    Public Sub New(ByVal Lines As List(Of GisPolylineItem))
        Me.Lines = Lines
    End Sub
End Class

Public Class GisPolygon
    Inherits GisGeomBase

    Public ReadOnly Outline As GisPolylineItem
    Public ReadOnly Islands As List(Of GisPolylineItem)

    ''' <summary>
    ''' Neither argument is checked, so Nothing is kept as given.
    ''' </summary>
    Public Sub New(ByVal Outline As GisPolylineItem, ByVal Islands As List(Of GisPolylineItem))
        Me.Outline = Outline
        Me.Islands = Islands
    End Sub
End Class
End Namespace
