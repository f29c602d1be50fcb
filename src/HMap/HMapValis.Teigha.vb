#If TEIGHA Then
Imports TORTERIO.Oracle

Namespace HMap
Partial Public Class HMapValis
#Region "ValisObject"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' reads information from Table OBJEKTYTPFELD and makes a subclass of ValisBase
    ''' which can be used to assign the resulting object to a property of the 
    ''' HMapObjectType-object.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class ValisObject
        Inherits HMapValis.ValisBase

        Private pRow_OBJEKTTYP As DataRow = Nothing

        Public Sub New(ByRef Row As DataRow, ByRef ObjTypeFields As DataTable)
            ' Constructor for records from table OBJEKTTYP
            ' Try to find all related Fields in OBJEKTTYPFELD

            ' Remember the info on the related HMapObjectType
            pRow_OBJEKTTYP = Row
            ' CInt throws if ID is DBNull or not numeric, before any field is read.
            Dim HMapObjectTypeOBJTYP_ID As Integer = CInt(pRow_OBJEKTTYP("ID"))

            ' A Nothing or empty field table leaves the object with no properties and no notice.
            If Not ObjTypeFields Is Nothing Then
                If ObjTypeFields.Rows.Count > 0 Then
                    ' Guuut
                    For Each FieldRow As DataRow In ObjTypeFields.Rows
                        ' Only fields whose OBJTYP_ID equals this object type's ID are taken, so
                        ' the table may hold the fields of all object types.
                        If CInt(FieldRow("OBJTYP_ID")) = HMapObjectTypeOBJTYP_ID Then
                            ' OK, related HMapObjectType found
                            Dim ValType As Type = GetType(Object)
                            ' TYP 0, 1, 4 and 10 map to Double, String, Integer and DateTime. Any
                            ' other code adds a notice, but the field is still added below with
                            ' type Object.
                            Select Case CInt(FieldRow("TYP"))
                                Case 0
                                    ValType = GetType(Double)
                                Case 1
                                    ValType = GetType(String)
                                Case 4
                                    ValType = GetType(Integer)
                                Case 10
                                    ValType = GetType(DateTime)
                                Case 11
                                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Table..OBJEKTTYPFELD/TYP.." & FieldRow("TYP").ToString & " not implemented yet.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                                Case Else
                                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Table..OBJEKTTYPFELD/TYP.." & FieldRow("TYP").ToString & " not implemented yet.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            End Select

                            'Be prepared, that the Format-Element contains more Stuff than just 
                            '<PV-Name> or <Attribut>. This Stuff is later used as control-information.
                            ' Example: MSK "A", WERT "5", ROW 2, COL 3 give
                            ' "MSK:A|||WERT:5|||ROW:2|||COL:3". A DBNull column gives an empty
                            ' part after its key.
                            Dim format As String = "MSK:" & FieldRow("MSK").ToString & "|||WERT:" & FieldRow("WERT").ToString & "|||ROW:" & FieldRow("ROW").ToString & "|||COL:" & FieldRow("COL").ToString

                            AddProperty(FieldRow("NAME").ToString, FieldRow("NAME").ToString, ValType, format, FieldRow("WERT").ToString, "", Nothing, Nothing)

                        End If
                    Next
                End If
            End If
        End Sub

    End Class
#End Region
#Region "ValisGeom"

    Public Class ValisGeom
        Inherits HMapValis.ValisBase

        Public Sub New(ByRef Row As DataRow)
            ' Constructor for records from table OBJEKTTYP
        End Sub

    End Class
#End Region
#Region "CADGeom"

    Public Class CADGeom
        Inherits HMapValis.ValisBase

        Friend ReadOnly Property isValid() As Boolean
            Get
                Return pIsValid
            End Get
        End Property

        Private pIsValid As Boolean = False

        Public Sub New(ByRef TrAct As Teigha.DatabaseServices.Transaction, ByRef ObjID As Teigha.DatabaseServices.ObjectId)
            ' Constructor for CAD_Geometry-Objects
            ' Read XData into property XData
            Dim dbo As Teigha.DatabaseServices.DBObject = TrAct.GetObject(ObjID, Teigha.DatabaseServices.OpenMode.ForRead)
            ' The entity is opened ForRead inside the caller's transaction, so the caller must
            ' keep that transaction open here.
            pXData = dbo.XData
            'XDATA is attached as EntityExtendedData
            'NamedExtendedData (NEED) is only existant, if a field is transferred in XDATA-Form.
            If DwgConnect.vGisGeomBase.getEEDValues(pXData, Me) Then
                ' isValid stays False unless getEEDValues reports success.
                pIsValid = True
            End If
        End Sub

    End Class
#End Region

End Class
End Namespace
#End If
