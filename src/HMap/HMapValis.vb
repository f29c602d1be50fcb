' Compiled only when TEIGHA is not defined, this code holds the classes that carry field values
' for HMap objects. ValisObject turns the field-definition rows of one object type into typed
' properties through AddProperty from ValisBase. CADGeom opens a drawing object inside the
' caller's transaction, keeps its XData and becomes valid only if getEEDValues accepts that data.
#If Not TEIGHA Then
Imports TORTERIO.TORTERIOTools.TORTERIODatum
Imports TORTERIO.TORTERIOTools.TORTERIOFirebird
Imports TORTERIO.TORTERIOTools.TORTERIOIni
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOTools.TORTERIOString
Imports Oracle.DataAccess.Client
Imports TORTERIO.TORTERIOTools.TORTERIOTextFileSerialization
Imports Autodesk.AutoCAD.DatabaseServices
Imports TORTERIO.AcadTools.ISHDWG_Tools

Namespace HMap
Partial Public Class HMapValis
    Public Class ValisObject
        Inherits ValisBase

        ''' <summary>
        ''' The object-type row this instance was built from; its ID column decides which field rows
        ''' become properties.
        ''' </summary>
        Private pRow_OBJEKTTYP As DataRow = Nothing

        Sub New(ByRef Row As DataRow, ByRef ObjTypeFields As DataTable)
            pRow_OBJEKTTYP = Row
            ' Field rows whose OBJTYP_ID differs are skipped; with ID 7, only rows carrying
            ' OBJTYP_ID 7 add properties.
            Dim iObjTypId As Integer = pRow_OBJEKTTYP.Item("ID")
            If Not ObjTypeFields Is Nothing AndAlso ObjTypeFields.Rows.Count > 0 Then
                For Each r As DataRow In ObjTypeFields.Rows
                    If CInt(r.Item("OBJTYP_ID")) = iObjTypId Then
                        ' TYP codes map as 0 to Double, 1 to String, 4 to Integer and 10 to Date;
                        ' any other code posts a message, keeps Object as the type, and the
                        ' property is still added.
                        Dim aType As Type = GetType(Object)
                        Select Case CInt(r.Item("TYP"))
                            Case 0 : aType = GetType(Double)
                            Case 1 : aType = GetType(String)
                            Case 4 : aType = GetType(Integer)
                            Case 10 : aType = GetType(Date)
                            Case 11 : MessageAdd2("Table..OBJEKTTYPFELD/TYP.." & r.Item("TYP").ToString & " not implemented yet.", Nothing, MsgTypes.Undefined, False, Nothing)
                            Case Else : MessageAdd2("Table..OBJEKTTYPFELD/TYP.." & r.Item("TYP").ToString & " not implemented yet.", Nothing, MsgTypes.Undefined, False, Nothing)
                        End Select
                        ' MSK, WERT, ROW and COL are packed into one string, each written as key,
                        ' colon and value, joined by "|||".
                        Dim format As String = "MSK:" & r.Item("MSK").ToString & "|||" & _
                            "WERT:" & r.Item("WERT").ToString & "|||" & _
                            "ROW:" & r.Item("ROW").ToString & "|||" & _
                            "COL:" & r.Item("COL").ToString
                        ' NAME serves as both the property name and its caption, and WERT is also
                        ' passed as the initial value.
                        AddProperty(r.Item("NAME").ToString, r.Item("NAME").ToString, aType, format, r.Item("WERT").ToString, "", Nothing, Nothing)
                    End If
                Next
            End If
        End Sub

    End Class

    Public Class ValisGeom
        Inherits ValisBase

        Sub New(ByRef Row As Data.DataRow)

        End Sub
    End Class

    Public Class CADGeom
        Inherits ValisBase

        Private pIsValid As Boolean = False
        Friend ReadOnly Property isValid As Boolean
            Get
                Return pIsValid
            End Get
        End Property

        'Aus DWG
        Public Sub New(ByRef TrAct As Transaction, ByRef ObjID As ObjectId)
            ' The object is opened for reading only, through the caller's transaction.
            Dim DBO As DBObject = TrAct.GetObject(ObjID, OpenMode.ForRead)
            pXData = DBO.XData 'wg Suche in CAD-Dokument
            ' pIsValid turns True only when getEEDValues reports success; otherwise isValid stays
            ' False.
            If DwgConnect.vGisGeomBase.getEEDValues(pXData, Me) Then pIsValid = True
        End Sub

    End Class

End Class
End Namespace
#End If
