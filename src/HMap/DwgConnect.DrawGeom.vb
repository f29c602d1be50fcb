' Draws GIS rows from database tables into the active AutoCAD drawing as base geometry plus
' display representation entities. The first drawGeom overload locks the active document,
' initialises the environment, raises the shared regeneration pass counter and hands over to the
' second overload. The second overload does all its work inside one transaction. It registers the
' XData application names and builds the project layout. Then, for each table, it selects the
' rows, creates their base geometries and, unless GisOnly is set, their display entities. Layers
' are frozen per viewport and the transaction is committed only when setup succeeded; the data
' viewport is switched on afterwards in a transaction of its own.
Namespace HMap

Partial Public Class DwgConnect

#Region "Geom-Draw"

    ''' <summary>
    ''' Entry point for the active document. Errors from environment initialisation are shown right
    ''' away and the message mark is moved past them, so the final display lists only errors from
    ''' drawing. The inner overload is called with ShowErr False, which leaves showing its errors to
    ''' this method. Returns a two-element array: index 0 counts base geometries and index 1 counts
    ''' display entities; both stay 0 when no drawing is available or an exception is caught.
    ''' </summary>
    Friend Shared Function drawGeom(ByVal ProjName As String, ByVal TableNames As List(Of String), ByVal ShowErr As Boolean, ByVal ScaleCodeStr As String, ByVal createEEDfromRowData As Boolean, ByVal IDsStr As String, ByVal GisOnly As Boolean) As Integer()
        Dim Ret(1) As Integer
        ' Marks the last error message ID before the run; any error logged afterwards has a larger
        ' ID, which is how the checks below detect new errors.
        Dim iMsgFirstID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
        Dim AcadDocLocked As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing
        Try
            AcadDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' If no document is open, MdiActiveDocument is Nothing and reading Database throws, so
            ' that case lands in the Catch below rather than in the Else branch.
            If AcadDoc.Database IsNot Nothing Then
                'Lock part of the AutoCAD document
                AcadDocLocked = AcadDoc.LockDocument()
                ' A second mark, taken just before initEnvironment, isolates the errors raised by
                ' initialisation alone.
                Dim iMsgFirst As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                ValisEnvironmentContent.initEnvironment(False, False, False)
                If ShowErr AndAlso iMsgFirst < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err) Then
                    TORTERIOTools.TORTERIOMessaging.MessagesShow(iMsgFirst, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, Nothing, True, False)
                    ' Moving the overall mark to the current last ID keeps the initialisation
                    ' errors just shown out of the final display at the end.
                    iMsgFirstID = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                End If
                ' The shared counter is raised once per call, so every geometry created in this
                ' run carries the same pass number and a later run gets a higher one; the first
                ' call uses 1.
                pGeomRegenPassGLOBAL += 1
                Dim oldTime As Date = Now()
                ' ShowErr is passed as False so the inner overload does not show messages itself;
                ' they are shown once below.
                Ret = drawGeom(AcadDoc.Database, ProjName, TableNames, False, ScaleCodeStr, createEEDfromRowData, IDsStr, GisOnly, pGeomRegenPassGLOBAL)
                ' Debug.Print is compiled only into debug builds, so this timing output does not
                ' appear in release builds.
                Debug.Print((Now() - oldTime).TotalSeconds.ToString & "s used for drawGeom.")
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("No AutoCAD Drawing active", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error accessing AutoCAD drawing document", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally
            ' The document lock is released in Finally so that an exception during drawing does
            ' not leave the drawing locked.
            If AcadDocLocked IsNot Nothing Then
                AcadDocLocked.Dispose()
                AcadDocLocked = Nothing
            End If
            ' Runs after every attempt, successful or not, once the lock has been released.
            TORTERIOAcadConn.TORTERIOAcConn.AcSendCommandPrompt()
        End Try

        ' Shows every error logged since the mark, which by now excludes the initialisation errors
        ' already shown above.
        If ShowErr AndAlso iMsgFirstID < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err) Then
            TORTERIOTools.TORTERIOMessaging.MessagesShow(iMsgFirstID, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, Nothing, True, True)
        End If
        ' Ret still holds zeros when the inner call was not reached.
        Return Ret
    End Function

    ''' <summary>
    ''' Works on a given database rather than on the active document and takes no lock, so the
    ''' caller must hold any lock that is needed. All entities, layers and the layout are created
    ''' inside one transaction. That transaction is committed only if the application names and the
    ''' layout were set up; per-table and per-row errors are logged but do not stop the commit.
    ''' geomRegenPass is handed unchanged to every geometry and display entity call.
    ''' </summary>
    Friend Shared Function drawGeom(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByVal ProjName As String, ByVal TableNames As List(Of String), ByVal ShowErr As Boolean, ByVal ScaleCodeStr As String, ByVal createEEDfromRowData As Boolean, ByVal IDsStr As String, ByVal GisOnly As Boolean, ByVal geomRegenPass As Integer) As Integer()
        Dim Ret(1) As Integer
        Dim iMsgFirstID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)

        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Dim ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = Nothing
        Dim Layout As DwgConnect.ValisLayout = Nothing
        ' ErrOccNot is True while no setup error has occurred. Only the app name registration and
        ' the layout check can set it to False, and False skips table processing, layer freezing
        ' and the commit.
        Dim ErrOccNot As Boolean = True

        Try
            TrAct = AcadDocDB.TransactionManager.StartTransaction
            ' Model space is opened for write once and passed down to every geometry, which
            ' appends PLAN 3 entities to it.
            ModSP = TORTERIOAcadConn.TORTERIOAcTools.getModelSpace(TrAct, AcadDocDB, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            'Verify EED-AppNames: create EED-Appname if not exist!
            ErrOccNot = registerEEDAppNames(AcadDocDB, TrAct)

            If ErrOccNot = True Then
                'CREATE LAYOUT WITH 2 PHASES 
                Layout = New ValisLayout(AcadDocDB, TrAct, ProjName)
                ' The constructor does not throw on a missing or malformed project file; it logs a
                ' message and leaves IDs unset, which isValid reports as False.
                If Layout Is Nothing OrElse Layout.isValid = False Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating layout (Project: " & ProjName & "´).", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    ErrOccNot = False
                End If
            End If

            If ErrOccNot = True Then
                ' Keys have the form upper-case table name, colon, row ID, e.g. 'X_PUNKT:42'. A
                ' row already drawn in this call is skipped, for instance when a table name
                ' appears twice in TableNames or a join returns the same row twice.
                Dim RowDoneLst As New List(Of String)

                For Each TableName As String In TableNames
                    ' === Create Geom-Ents ===
                    Dim ColListTable As List(Of String) = DbConnect.getTableColumns(TableName, True)

                    If ColListTable IsNot Nothing Then
                        'Die Feldstruktur unterscheidet sich ob es sich um 1.) _GRAFIK, 2.)_FLAECHE oder 3.) _PUNKT, _TEXT, Symbol
                        Dim sqlSel As String = ""

                        ' Tables with a LAYER column carry their display data themselves and are
                        ' read as they are; other tables are joined to their object-type view to
                        ' add OBJ_LAGE and OBJ_NAME.
                        If isGeomDisplayTable(ColListTable) = True Then
                            sqlSel = "SELECT <TABLENAME>.* FROM <TABLENAME> "

                        Else
                            sqlSel = "SELECT <TABLENAME>.*, <TABLENAME_OBJEKTTYP>.LAGE as OBJ_LAGE, <TABLENAME_OBJEKTTYP>.NAME as OBJ_NAME FROM <TABLENAME> JOIN <TABLENAME_OBJEKTTYP> on (<TABLENAME>.OBJ_TYPE = <TABLENAME_OBJEKTTYP>.ID)"
                            ' The <ID> placeholder is filled later from getTableID; for example, a
                            ' table ID of 12 gives the view name V_12_OBJEKTTYP.
                            sqlSel = sqlSel.Replace("<TABLENAME_OBJEKTTYP>", "V_<ID>_OBJEKTTYP")
                        End If

                        If String.IsNullOrEmpty(sqlSel) = False Then
                            If String.IsNullOrEmpty(IDsStr) = False Then
                                'really draw selected ids only (numeric ids only)
                                Dim SafeIDs As New List(Of String)
                                ' Only parts that parse as Long reach the SQL text. Empty or
                                ' non-numeric parts are dropped without a message; with none
                                ' left the list is NULL, which selects no row.
                                For Each IdPart As String In IDsStr.Split(","c)
                                    Dim IdVal As Long
                                    If Long.TryParse(IdPart.Trim, IdVal) Then SafeIDs.Add(IdVal.ToString)
                                Next
                                ' Example: IDsStr '5, x ,7' yields ' WHERE (<TABLENAME>.ID in
                                ' (5,7))' and 'abc' yields 'in (NULL)'. The clause is appended
                                ' after the JOIN, so it also applies to joined selects.
                                sqlSel = sqlSel & " WHERE (<TABLENAME>.ID in (" & If(SafeIDs.Count = 0, "NULL", String.Join(",", SafeIDs)) & "))"

                            End If
                            ' Placeholder replacement comes after the WHERE clause is added, so
                            ' the <TABLENAME> inside that clause is filled too.
                            sqlSel = sqlSel.Replace("<TABLENAME>", TableName)
                            sqlSel = sqlSel.Replace("<ID>", DbConnect.getTableID(TableName))

                            ' Later code reads the table name from the returned DataTable
                            ' (RowData.Table.TableName) to build keys, layer names and the
                            ' geometry type, so the name getData gives the table matters
                            ' downstream.
                            Dim RowTable As DataTable = DbConnect.getData(sqlSel, False, True, TableName)
                            If RowTable IsNot Nothing AndAlso RowTable.Rows.Count > 0 Then
                                Dim CntGeomAll_table As Integer = 0
                                Dim CntGeomDispRep_table As Integer = 0
                                For Each RowData As DataRow In RowTable.Rows
                                    ' Each row needs an ID column; the key is built from the
                                    ' DataTable's name, upper-cased, rather than from the loop
                                    ' variable.
                                    Dim key As String = RowTable.TableName.ToUpper & ":" & RowData.Item("ID").ToString
                                    If RowDoneLst.Contains(key) = False Then
                                        'CREATE ALL GEOMETRIES PER MAIN ROW (IGNORE SEGMENT-BY-SEGMENT)
                                        Dim VGisGeomColl As List(Of vGisGeomBase) = vGisGeomBase.createGisGeomBaseEntity(AcadDocDB, TrAct, ModSP, Layout, RowData, geomRegenPass)

                                        ' createGisGeomBaseEntity returns Nothing after an
                                        ' exception and an empty list when no geometry could be
                                        ' built; neither adds to the counts.
                                        If VGisGeomColl IsNot Nothing AndAlso VGisGeomColl.Count > 0 Then
                                            Ret(0) += VGisGeomColl.Count
                                            CntGeomAll_table += VGisGeomColl.Count
                                            'CREATE DISPLAY REPRESENTATOIN
                                            If GisOnly = False Then
                                                ' With GisOnly False each geometry gets its display
                                                ' entities; createDispRepEnts returns Nothing when
                                                ' it made none, which the check below skips.
                                                For Each VGisGeom As vGisGeomBase In VGisGeomColl
                                                    Dim dispRepEntColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = VGisGeom.createDispRepEnts(AcadDocDB, TrAct, Layout, ScaleCodeStr, geomRegenPass)
                                                    If dispRepEntColl Is Nothing = False Then
                                                        Ret(1) += dispRepEntColl.Count
                                                        CntGeomDispRep_table += dispRepEntColl.Count
                                                    End If
                                                Next
                                            End If
                                        End If
                                        ' The key is recorded even when no geometry was created,
                                        ' so a failing row is not retried within this call.
                                        RowDoneLst.Add(key)

                                    Else
                                        Debug.Print("Objects already handled")
                                    End If
                                Next
                                ' Per-table summary, for example 'items created (gis/disprep):
                                ' 12/30'.
                                TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Table '" & TableName & "' / items created (gis/disprep): " & CntGeomAll_table.ToString & "/" & CntGeomDispRep_table.ToString, True, True, True)

                            Else
                                ' A Nothing result means the query failed and is logged; an empty
                                ' result passes silently.
                                If RowTable Is Nothing Then
                                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknwon error occured accessing table columns, table '" & TableName & "'.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                                Else
                                    'No entities to be created in this table
                                End If
                            End If


                        End If

                    Else
                        ' Reached when the column list could not be read, not only for tables
                        ' without rows.
                        TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Table '" & TableName & "' 0 records", True, False, True)

                    End If

                Next

            End If ' === Create Geom-Ents ===

            If ErrOccNot = True AndAlso Layout IsNot Nothing Then
                ' Freezing runs after all tables so that layers created during this run are
                ' included in its layer scan.
                Layout.freezeGisBaseLayers(TrAct)
            End If

            If ErrOccNot = True AndAlso TrAct IsNot Nothing Then
                ' Without this commit, the Finally block disposes an uncommitted transaction,
                ' which rolls back everything created in it.
                TrAct.Commit()
            End If

            'Turn on Viewport to show results
            If Layout IsNot Nothing Then
                ' The first transaction is disposed before a new one starts; the viewport is then
                ' opened by its stored ID and switched on in a separate commit.
                TrAct.Dispose() : TrAct = Nothing
                TrAct = AcadDocDB.TransactionManager.StartTransaction
                ' pDataBorderVPOObjID has to refer to a Viewport object, since the result is
                ' assigned to a Viewport variable.
                Dim myVPO As Autodesk.AutoCAD.DatabaseServices.Viewport = TrAct.GetObject(Layout.pDataBorderVPOObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                myVPO.On = True
                TrAct.Commit()
            End If

        Catch ex As Exception
            ' An exception before the commit leaves the transaction uncommitted, so Finally
            ' discards all changes from this run; the counts gathered so far are still returned.
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknwon error occured ...", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally
            ' Dispose on TrAct
            If TrAct IsNot Nothing Then
                ' Also runs after a commit; disposing a committed transaction keeps its changes.
                TrAct.Dispose() : TrAct = Nothing
            End If
        End Try

        ' ShowErr decides here; the active-document overload passes False and shows the errors
        ' itself.
        If ShowErr AndAlso iMsgFirstID < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err) Then
            TORTERIOTools.TORTERIOMessaging.MessagesShow(iMsgFirstID, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, Nothing, True, False)
        End If

        Return Ret

    End Function


#End Region

End Class

End Namespace
