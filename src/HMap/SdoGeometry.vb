Namespace HMap
''' <summary>
''' An Oracle spatial geometry (MDSYS.SDO_GEOMETRY) as DbConnect reads it: the type code, an optional
''' point, the element info triplets and the ordinates.
''' </summary>
Public Class SdoGeometry
    Public Property Sdo_Gtype As Decimal
    Public Property Point As SdoPoint
    Public Property ElemArray As Decimal()
    Public Property OrdinatesArray As Decimal()
End Class

Public Class SdoPoint
    Public Property X As Nullable(Of Decimal)
    Public Property Y As Nullable(Of Decimal)
    Public Property Z As Nullable(Of Decimal)
End Class
End Namespace
