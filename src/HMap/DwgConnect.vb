' Turns GIS table rows into AutoCAD entities for drawGeom. Shared helpers read user selections,
' tell display tables from object tables by their columns, create numbered layers and register the
' XData application names. ValisLayout builds a paper-space layout from the project's PLA
' settings, routes entities by PLAN value to that layout (2) or to model space (3), and freezes
' layers per viewport. vGisGeomBase subclasses build one base entity per row or segment in their
' constructors, tag it with row XData, and later create display entities whose XData points back
' to it. Application names and the layout must exist first, and base geometry comes before its
' display entities.
Namespace HMap

Partial Public Class DwgConnect

#Region "Declarations / Initialize / Finalize"

    ''' <summary>
    ''' Starts at 0; each active-document drawGeom call increments it before use, so the first pass
    ''' number is 1 and the number rises by one per call.
    ''' </summary>
    Private Shared pGeomRegenPassGLOBAL As Integer = 0

#End Region

#Region "Properties"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Uses App-Prompt "Select Geoms for edit" to build a list of CADGeoms (make sure to use Dispose() when done / do NOT forget)
    ''' </summary>
    Friend Shared Function getSelection(ByVal showErrMsg As Boolean) As List(Of HMapValis.CADGeom)
        ' The transaction is started before the prompt and each CADGeom is built while it is open.
        ' It is disposed without a commit in Finally, so anything changed through it is rolled
        ' back. A cancelled prompt, an empty selection or an exception yields an empty list rather
        ' than Nothing.
        Dim outList As New List(Of HMapValis.CADGeom)
        Dim iMsgFirstID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
        Dim AcTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Try

            AcadDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            AcTrans = AcadDoc.Database.TransactionManager.StartTransaction
            TORTERIOAcadConn.TORTERIOAcConn.AcSetFocusApp()

            Dim AcSelSet As Autodesk.AutoCAD.EditorInput.SelectionSet = TORTERIOAcadConn.TORTERIOAcTools.getSelectionSet(AcadDoc.Editor, "*", True, True, "Objekte für Bearbeitung wählen: ")

            ' A Nothing or empty selection set leaves the list empty without a message.
            If AcSelSet IsNot Nothing AndAlso AcSelSet.Count > 0 Then
                For Each o As Autodesk.AutoCAD.DatabaseServices.ObjectId In AcSelSet.GetObjectIds
                    ' IDs of erased or invalid objects are skipped, and objects for which CADGeom
                    ' reports isValid False are dropped silently.
                    If o.IsValid AndAlso o.IsErased = False Then
                        Dim acGeom As New HMapValis.CADGeom(AcTrans, o)
                        If acGeom.isValid Then
                            outList.Add(acGeom)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error selecting objects.", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally
            If AcTrans IsNot Nothing Then
                AcTrans.Dispose()
                AcTrans = Nothing
            End If
        End Try


        ' Shows only the errors logged during this call, compared against the ID marked at the
        ' start.
        If showErrMsg AndAlso (iMsgFirstID < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)) Then
            TORTERIOTools.TORTERIOMessaging.MessagesShow(iMsgFirstID, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, Nothing, False, False)
        End If

        Return outList

    End Function

    ''' <summary>
    ''' A LAYER column marks a display table and wins even if OBJ_TYPE is present too; OBJ_TYPE
    ''' alone means an object table. With neither column, only a debug line is printed and False is
    ''' returned, the same as for an object table. DataColumnCollection.Contains compares names
    ''' case-insensitively.
    ''' </summary>
    Friend Shared Function isGeomDisplayTable(ByRef TB As DataTable) As Boolean
        Dim Ret As Boolean = False

        If TB.Columns.Contains("LAYER") Then
            Ret = True
        ElseIf TB.Columns.Contains("OBJ_TYPE") Then
            Ret = False
        Else
            Debug.Print("Error evaluating type of table")
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Applies the same rule to a plain name list, which drawGeom builds with getTableColumns.
    ''' List.Contains compares exactly, so here a lower-case 'layer' does not count as LAYER.
    ''' </summary>
    Friend Shared Function isGeomDisplayTable(ByRef ColumnNames As List(Of String)) As Boolean
        Dim Ret As Boolean = False

        If ColumnNames.Contains("LAYER") Then
            Ret = True
        ElseIf ColumnNames.Contains("OBJ_TYPE") Then
            Ret = False
        Else
            Debug.Print("Error evaluating type of table")
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Copies every ID from SourceColl into DestColl. A Nothing source adds nothing, no duplicate
    ''' check is made, and DestColl must already exist. Used to gather the IDs returned by the
    ''' various createCadEnt calls.
    ''' </summary>
    Friend Shared Sub addToColl(ByRef DestColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection, ByRef SourceColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)

        If SourceColl IsNot Nothing Then
            For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In SourceColl
                DestColl.Add(oid)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Delegates layer creation to the helper, under the name passed through convertToValidName. A
    ''' ValisLayerNumber of 0 or more is written as the layer description, e.g. 17 becomes '17';
    ''' freezeGisBaseLayers later reads numeric descriptions back to map bit positions to layers. A
    ''' negative number, such as the -1 from createGisGeomBaseLayer when no LAYER column exists,
    ''' leaves the description as it is.
    ''' </summary>
    Friend Shared Function createLayer(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal LayerName As String, ByVal LayerColorIndex As Short, ByVal Plotable As Boolean, ByVal ValisLayerNumber As Integer) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Ret As Autodesk.AutoCAD.DatabaseServices.ObjectId = TORTERIOAcadConn.TORTERIOAcTools.createLayer(TrAct, AcadDocDB, AppConstants.convertToValidName(LayerName), LayerColorIndex, -1, 0, "", Plotable, True, 0)

        If ValisLayerNumber >= 0 Then
            ' The returned ID is opened for write without a validity check, so the helper has to
            ' return a usable layer ID whenever a number is given.
            Dim LayerTR As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = TrAct.GetObject(Ret, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            LayerTR.Description = ValisLayerNumber.ToString
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Ensures the four application names used for XData exist in the RegApp table, adding each
    ''' missing one as a new record registered with the transaction. AutoCAD accepts XData only
    ''' under a registered name, so drawGeom calls this before creating geometry. Ret becomes True
    ''' once the first name is handled, so False comes back only when the table cannot be opened or
    ''' the first step throws; the exception text is not passed to the message.
    ''' </summary>
    Friend Shared Function registerEEDAppNames(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction) As Boolean
        Dim Ret As Boolean = False

        Try
            ' Opened for write up front because any of the four names may need adding.
            Dim AcRegAppTable As Autodesk.AutoCAD.DatabaseServices.RegAppTable = TrAct.GetObject(AcadDocDB.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
            Dim AcRegAppTRecord As Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord

            'Add GisBaseGraphic if needed
            If AcRegAppTable.Has("ValisGisBaseGraphic") = False Then
                AcRegAppTRecord = New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                AcRegAppTRecord.Name = "ValisGisBaseGraphic"
                AcRegAppTable.Add(AcRegAppTRecord)
                ' A new record must be added to the transaction as well as to the table, so that
                ' it is committed or rolled back together with the rest of the run.
                TrAct.TransactionManager.AddNewlyCreatedDBObject(AcRegAppTRecord, True)
                Ret = True
            Else
                Ret = True
            End If

            'Add GisBaseData if needed
            If AcRegAppTable.Has("ValisGisBaseData") = False Then
                AcRegAppTRecord = New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                AcRegAppTRecord.Name = "ValisGisBaseData"
                AcRegAppTable.Add(AcRegAppTRecord)
                TrAct.TransactionManager.AddNewlyCreatedDBObject(AcRegAppTRecord, True)
                Ret = True
            Else
                Ret = True
            End If

            'Add disprep if needed
            If AcRegAppTable.Has("ValisDispRep") = False Then
                AcRegAppTRecord = New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                AcRegAppTRecord.Name = "ValisDispRep"
                AcRegAppTable.Add(AcRegAppTRecord)
                TrAct.TransactionManager.AddNewlyCreatedDBObject(AcRegAppTRecord, True)
                Ret = True
            Else
                Ret = True
            End If

            'Add view if needed
            If AcRegAppTable.Has("ValisView") = False Then
                AcRegAppTRecord = New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                AcRegAppTRecord.Name = "ValisView"
                AcRegAppTable.Add(AcRegAppTRecord)
                TrAct.TransactionManager.AddNewlyCreatedDBObject(AcRegAppTRecord, True)
                Ret = True
            Else
                Ret = True
            End If

            If AcRegAppTable.IsDisposed = False Then
                AcRegAppTable.Dispose()
            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error register EED Appname(s)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End Try

        Return Ret
    End Function

#End Region

#Region "ValisLayout"

    ''' <summary>
    ''' Holds the paper-space layout of one project: its PLA settings, the layout's block, the title
    ''' block entity and the data border viewport. drawGeom creates one per call, passes it to every
    ''' geometry for placement, freezes layers through it and switches its viewport on at the end.
    ''' </summary>
    Public Class ValisLayout

#Region "Declarations / Initialize / Finalize"

        ''' <summary>
        ''' Set only when the PLA settings load with exactly two view items; until then isValid is
        ''' False.
        ''' </summary>
        Friend pPlaInfo As ValisEnvironmentContent.EnvSettings_PLA = Nothing
        Friend pLayoutBlDefID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        ''' <summary>
        ''' First view item, expected to be named 'Kopf'; its pX and pY are the offset subtracted
        ''' from PLAN 2 entities and block insert points.
        ''' </summary>
        Friend pPlaInfoView_TitleblockBorder As ValisEnvironmentContent.EnvSettings_PLA.ViewItem = Nothing
        ''' <summary>
        ''' Second view item, expected to be named 'Daten'; it supplies pMaßstabsZahl for PLAN 3
        ''' block scaling and pLayerSettings for freezing.
        ''' </summary>
        Friend pPlaInfoView_DataBorder As ValisEnvironmentContent.EnvSettings_PLA.ViewItem = Nothing

        ''' <summary>
        ''' Stays Null if the first view item is not named 'Kopf', which makes isValid False.
        ''' </summary>
        Friend pTitleBlockBorderObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ''' <summary>
        ''' Holds the entity returned by createCadEntity for the data view; drawGeom opens it as a
        ''' Viewport and turns it on after the main commit.
        ''' </summary>
        Friend pDataBorderVPOObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId

        ''' <summary>
        ''' Needs exactly two view items from the PLA settings; otherwise it only logs a message and
        ''' the object stays invalid, without an exception. On success the layout is created with a
        ''' fixed PDF plot device and A0 media, made current and trimmed to one viewport. It then
        ''' receives the title block at the origin and the data border viewport.
        ''' </summary>
        Public Sub New(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal ProjectName As String)
            Dim PlaInfo As ValisEnvironmentContent.EnvSettings_PLA = New ValisEnvironmentContent.EnvSettings_PLA(ProjectName)
            If PlaInfo IsNot Nothing AndAlso PlaInfo.pViewItems.Count = 2 Then
                Me.pPlaInfo = PlaInfo

                'Create Layout
                Dim PlotDev As String = "DWG to PDF.pc3"
                Dim PlotDev_Medianame As String = "ISO full bleed A0 (841.00 x 1189.00 mm)"

                Dim LayoutNewID As Autodesk.AutoCAD.DatabaseServices.ObjectId = TORTERIOAcadConn.TORTERIOAcLayout.createLayout(AcadDocDB, ProjectName, PlotDev, PlotDev_Medianame, False, True)
                If LayoutNewID.IsValid Then
                    Dim LayoutR As Autodesk.AutoCAD.DatabaseServices.Layout = TrAct.GetObject(LayoutNewID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Autodesk.AutoCAD.DatabaseServices.LayoutManager.Current.CurrentLayout = LayoutR.LayoutName
                    Dim LayoutBL As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TrAct.GetObject(LayoutR.BlockTableRecordId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    ' Paper-space block of the layout; addEntity and addBlockRef append PLAN 2
                    ' entities to it, and freezeGisBaseLayers walks its viewports.
                    pLayoutBlDefID = LayoutR.BlockTableRecordId

                    'Delete all but the first ViewPort (if any)
                    Dim pvp As Integer = 0
                    For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In LayoutBL
                        If oid.IsValid AndAlso oid.IsErased = False Then
                            If oid.ObjectClass.DxfName = "VIEWPORT" Then
                                pvp += 1
                                If pvp > 1 Then TrAct.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite).Erase()
                            End If
                        End If
                    Next

                    'Create TitleBlock
                    pPlaInfoView_TitleblockBorder = PlaInfo.pViewItems.Item(0)
                    ' The name check is exact; any other name leaves the title block ID Null, and
                    ' the block is inserted at the paper-space origin otherwise.
                    If pPlaInfoView_TitleblockBorder.pAusschnittName = "Kopf" Then
                        Dim InsPnt As New Autodesk.AutoCAD.Geometry.Point3d(0.0#, 0.0#, 0.0#)
                        pTitleBlockBorderObjID = pPlaInfoView_TitleblockBorder.createCadEntity(TrAct, LayoutBL, InsPnt, False)
                    End If

                    'Create DataBorder
                    pPlaInfoView_DataBorder = PlaInfo.pViewItems.Item(1)
                    If pPlaInfoView_DataBorder.pAusschnittName = "Daten" Then
                        Dim InsPnt As New Autodesk.AutoCAD.Geometry.Point3d(0.0#, 0.0#, 0.0#)
                        ' Called with True where the title block uses False; the returned ID is
                        ' stored as the viewport ID.
                        pDataBorderVPOObjID = pPlaInfoView_DataBorder.createCadEntity(TrAct, LayoutBL, InsPnt, True)
                    End If

                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknwon error creating layout based on PLA-file (2)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknwon error creating layout based on PLA-file (PLA file not found, not evaluated or does not hold 2 views (titleblock and data)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If

        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' True only when every piece was set: settings, layout block, title block, data viewport
        ''' and both view items. Any failed branch of the constructor leaves at least one of them
        ''' unset.
        ''' </summary>
        Friend ReadOnly Property isValid As Boolean
            Get
                Return pPlaInfo IsNot Nothing AndAlso _
                    Me.pLayoutBlDefID.IsValid AndAlso _
                    Me.pTitleBlockBorderObjID.IsValid AndAlso _
                    Me.pDataBorderVPOObjID.IsValid AndAlso _
                    Me.pPlaInfoView_TitleblockBorder IsNot Nothing AndAlso _
                    Me.pPlaInfoView_DataBorder IsNot Nothing
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Appends a new entity that is not yet in the database, according to its PLAN value, and
        ''' returns its ID. PLAN 2 moves the entity by minus the title block's pX and pY and appends
        ''' it to the layout block; PLAN 3 appends it to ModSP unchanged. PLAN 0, 1 or any other
        ''' value logs a message and returns ObjectId.Null, leaving the entity unappended so the
        ''' caller can dispose of it, as the line and polygon classes do.
        ''' </summary>
        Public Function addEntity(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Ent As Autodesk.AutoCAD.DatabaseServices.Entity, ByRef ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByVal ValisValue_PLAN As Integer) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AdSK_ENT_ID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
            ' Starts as model space so that PLAN 3 and the draw-order step below use it; PLAN 2
            ' swaps in the layout block, so a solid hatch is reordered in the layout's draw order
            ' table.
            Dim ModSP_DestOverride As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = ModSP

            Select Case ValisValue_PLAN
                Case 0, 1
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Valis value for PLAN value = '" & ValisValue_PLAN.ToString & "' not supported (yet)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                Case 2 'Header / Titleblock
                    'In DataBorder - Create NEW Ent with correct starting point for transfer to layout
                    Dim CnvVect As New Autodesk.AutoCAD.Geometry.Vector3d(-Me.pPlaInfoView_TitleblockBorder.pX, -Me.pPlaInfoView_TitleblockBorder.pY, 0.0#)
                    Ent.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(CnvVect))
                    'Create in layout
                    ModSP_DestOverride = TrAct.GetObject(Me.pLayoutBlDefID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    AdSK_ENT_ID = ModSP_DestOverride.AppendEntity(Ent)
                    ' The entity is registered with the transaction after appending, so it is
                    ' committed or rolled back with everything else.
                    TrAct.AddNewlyCreatedDBObject(Ent, True)

                Case 3 'Data
                    AdSK_ENT_ID = ModSP_DestOverride.AppendEntity(Ent)
                    TrAct.AddNewlyCreatedDBObject(Ent, True)

                Case Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Valis value for PLAN has invalid value '" & ValisValue_PLAN.ToString & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End Select

            ' This is an exact type match. Solid fills that were appended are sent to the bottom of
            ' the draw order of the block they were added to, so lines and symbols stay visible on
            ' top. The pattern name is compared after upper-casing and removing "*" and "_", so
            ' "_Solid" matches.
            If AdSK_ENT_ID.IsValid AndAlso Ent.GetType.Equals(GetType(Autodesk.AutoCAD.DatabaseServices.Hatch)) = True Then
                Dim myHatch As Autodesk.AutoCAD.DatabaseServices.Hatch = DirectCast(Ent, Autodesk.AutoCAD.DatabaseServices.Hatch)
                If myHatch.PatternName.ToUpper.Replace("*", "").Replace("_", "") = "SOLID" Then
                    Dim DO_Hatch As Autodesk.AutoCAD.DatabaseServices.DrawOrderTable = TrAct.GetObject(ModSP_DestOverride.DrawOrderTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim HatchCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(New Autodesk.AutoCAD.DatabaseServices.ObjectId() {myHatch.ObjectId})
                    DO_Hatch.MoveToBottom(HatchCol)

                End If
            End If

            Return AdSK_ENT_ID

        End Function

        ''' <summary>
        ''' Inserts a block reference of BlockName and returns its ID, or ObjectId.Null when the
        ''' PLAN value is not 2 or 3 or the insert helper returns an invalid ID. Unlike addEntity,
        ''' it creates the reference itself from a point, scale and rotation, so nothing is left
        ''' over to dispose of on failure.
        ''' </summary>
        Public Function addBlockRef(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByVal ValisValue_PLAN As Integer, ByVal Pnt As Autodesk.AutoCAD.Geometry.Point3d, ByVal BlockName As String, ByVal Scale As Double, ByVal Rot As Double, ByVal LayID As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            'NOTE: INSERT (!!!) block here
            Dim AdSK_ENT_ID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

            Select Case ValisValue_PLAN
                Case 0, 1
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Valis value for PLAN value = '" & ValisValue_PLAN.ToString & "' not supported (yet)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                Case 2 'Header / Titleblock
                    Dim ModSPL As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TrAct.GetObject(Me.pLayoutBlDefID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    'In DataBorder - Create NEW Ent with correct starting point for transfer to layout
                    Dim CnvPnt As New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X - pPlaInfoView_TitleblockBorder.pX, Pnt.Y - pPlaInfoView_TitleblockBorder.pY, 0.0#)
                    Dim SclNew As New Autodesk.AutoCAD.Geometry.Scale3d(Scale)
                    'Create Block Ref In Layout
                    Dim INS_ID As Autodesk.AutoCAD.DatabaseServices.ObjectId = TORTERIOAcadConn.TORTERIOAcTools.BlockRefInsert(TrAct, ModSPL, BlockName, CnvPnt, LayID, SclNew, Rot, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                    If INS_ID.IsValid Then
                        AdSK_ENT_ID = INS_ID
                    End If

                Case 3 'Data
                    ' The scale is multiplied by 1000 divided by the data view's pMaßstabsZahl.
                    ' With Scale 1 and pMaßstabsZahl 500 the factor is 2; with 1000 it stays 1.
                    ' Pnt keeps its Z here.
                    Dim SclNew As New Autodesk.AutoCAD.Geometry.Scale3d(Scale * (1000 / pPlaInfoView_DataBorder.pMaßstabsZahl))
                    Dim INS_ID As Autodesk.AutoCAD.DatabaseServices.ObjectId = TORTERIOAcadConn.TORTERIOAcTools.BlockRefInsert(TrAct, ModSP, BlockName, Pnt, LayID, SclNew, Rot, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                    If INS_ID.IsValid Then
                        AdSK_ENT_ID = INS_ID
                    End If

                Case Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Valis value for PLAN has invalid value '" & ValisValue_PLAN.ToString & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End Select

            Return AdSK_ENT_ID
        End Function

        ''' <summary>
        ''' Runs once, after all geometry has been drawn. It scans the layer table and turns the
        ''' data view's layer bit settings into a set of numbered layers. Then, in every layout
        ''' viewport, it freezes the base geometry layers; in the second and later viewports it also
        ''' freezes the numbered layers whose bit is 0. It returns True whenever it completes.
        ''' </summary>
        Public Function freezeGisBaseLayers(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction) As Boolean
            Dim Ret As Boolean = True
            Dim LayIdCol_GbGeom As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            ' The layer table is reached through the database of the layout block rather than
            ' through a passed-in database.
            Dim Laytab As Autodesk.AutoCAD.DatabaseServices.LayerTable = TrAct.GetObject(Me.pLayoutBlDefID.Database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim LayTabAll As New Dictionary(Of Long, Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)

            For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In Laytab
                If oid.IsValid AndAlso oid.IsErased = False Then
                    Dim myLayer As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = TrAct.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Layers whose name contains 'GisBaseGeom', such as those from
                    ' createGisGeomBaseLayer, go to the always-frozen list before the number test,
                    ' so their numeric description is not used for the bit mapping.
                    If myLayer.Name.Contains("GisBaseGeom") = True Then
                        'Add Geom Layer to FreezeCollection - to be frozen in all Viewports 
                        LayIdCol_GbGeom.Add(oid)
                    ElseIf String.IsNullOrWhiteSpace(myLayer.Description) = False AndAlso IsNumeric(myLayer.Description) = True Then
                        'Create local Collection of all numbered layers (sorted by number) for later reevaluation (NOTE: Key = Valis-Layer-Number / Value = AdSK-LayerID)
                        Dim ValisLayNr As Integer = CType(myLayer.Description, Integer)
                        ' Only positive numbers are mapped, so bit 0 of the first settings value
                        ' matches no layer. When two layers share a number, the first one in table
                        ' order is kept.
                        If ValisLayNr > 0 Then
                            If LayTabAll.ContainsKey(ValisLayNr) = False Then
                                LayTabAll.Add(ValisLayNr, myLayer)
                            Else
                                'NO ACTION - Write only the first layer (cause there should be no other) with this number to list
                            End If
                        End If
                    End If
                End If
            Next

            Dim LayIdCol_DispRep As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            Dim CntLayNoBaseNdx As Integer = 0
            'Convert bit settings to layer numbers; layers with bit "0" are added to "LayIdCol_DispRep" --> frozen in the second view
            For Each LayvDefBitSet As Long In pPlaInfoView_DataBorder.pLayerSettings
                ' Each Long becomes its binary digits, padded to 32 and reversed, so string index
                ' i is bit i. Example: value 5 gives '101', padded and reversed '1010…0'. Bits 1
                ' and 3 to 31 are 0, so layers 1, 3, 4 … 31 are frozen in the second viewport if
                ' they exist, while layer 2 stays visible. A negative value has 64 binary digits,
                ' so all 64 are visited while the base still moves on by 32.
                Dim LayvDefBitSet_Str As String = StrReverse(Convert.ToString(LayvDefBitSet, 2).PadLeft(32, "0"c))
                Dim CntBit As Integer = 0
                For Each myBit As Char In LayvDefBitSet_Str.ToCharArray
                    If myBit = "0" Then
                        Dim CurValLayNr As Integer = CntLayNoBaseNdx + CntBit
                        If LayTabAll.ContainsKey(CurValLayNr) Then
                            LayIdCol_DispRep.Add(LayTabAll.Item(CurValLayNr).ObjectId)
                        End If
                    End If
                    CntBit += 1
                Next
                ' The next settings value starts at layer number 32, the one after it at 64, and
                ' so on.
                CntLayNoBaseNdx += 32
            Next

            ' When no base geometry layer exists, nothing is frozen at all, including the numbered
            ' layers collected above.
            If LayIdCol_GbGeom.Count > 0 Then
                Dim CntVP As Integer = 0
                Dim ModSpL As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TrAct.GetObject(pLayoutBlDefID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                ' Viewports are counted in block order, matching the constructor, which kept the
                ' first existing viewport and added the data border after it.
                For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In ModSpL
                    If oid.IsValid AndAlso oid.IsErased = False AndAlso oid.ObjectClass.DxfName = "VIEWPORT" Then
                        Dim myVPO As Autodesk.AutoCAD.DatabaseServices.Viewport = TrAct.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                        'Freeze GisBase Layers
                        myVPO.FreezeLayersInViewport(LayIdCol_GbGeom.GetEnumerator)

                        'Freeze All non baseEnt layers BUT only for SECOND view
                        If CntVP > 0 Then
                            ' Only viewports after the first get the numbered layers frozen; the
                            ' first one has only the base layers frozen.
                            myVPO.FreezeLayersInViewport(LayIdCol_DispRep.GetEnumerator)
                        End If
                        CntVP += 1
                    End If
                Next
            End If

            Return Ret
        End Function

#End Region

    End Class

#End Region

#Region "vGisGeomBase Classes"

    ''' <summary>
    ''' Base class for one GIS geometry created from a database row. A subclass constructor picks
    ''' the row holding the geometry (pRowGraphic) and calls createGisBaseEnt; it sets pGeomObjID
    ''' and pIsValid only on success. createGisGeomBaseEntity then attaches XData, and drawGeom
    ''' later calls createDispRepEnts, which needs the base entity's ID and its graphic row.
    ''' </summary>
    Public MustInherit Class vGisGeomBase

#Region "Enums"

        ''' <summary>
        ''' Members are numbered from -1 in order, so Point is 0, Label 1, Symbol 2, Netzmarke 3,
        ''' Verbindung 4, Bemassung 5 and Flaeche 6; Raster is set to 8 and no member has 7. Segment
        ''' types are converted from these numbers, so SEGMENT_TYPE '4' means Verbindung.
        ''' </summary>
        Public Enum geomValisType
            unknown = -1
            Point
            Label
            Symbol
            Netzmarke
            Verbindung
            Bemassung
            Flaeche
            Raster = 8
        End Enum

#End Region

#Region "Declarations / Initialize / Finalize"

        ''' <summary>
        ''' Becomes True only in a subclass constructor, after the base entity was created.
        ''' </summary>
        Friend pIsValid As Boolean = False
        Friend pRowData As DataRow = Nothing
        ''' <summary>
        ''' Row that holds the geometry itself, such as a point or segment row; it can be the same
        ''' object as pRowData.
        ''' </summary>
        Friend pRowGraphic As DataRow = Nothing
        Friend pGeomRegenPass As Integer = -1

        Friend pGeomType As geomValisType = geomValisType.unknown
        ''' <summary>
        ''' Null until the base entity exists; the XData written to display entities uses its handle
        ''' to point back to the base geometry.
        ''' </summary>
        Friend pGeomObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        ''' <summary>
        ''' Set by the point and line classes; the polygon class leaves it unset.
        ''' </summary>
        Friend pGeomExtents As Autodesk.AutoCAD.DatabaseServices.Extents3d

        ''' <summary>
        ''' Each override shown returns ObjectId.Null when it created nothing; createDispRepEnts
        ''' returns Nothing when it created no display entity.
        ''' </summary>
        Public MustOverride Function createGisBaseEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByRef RowGraphic As DataRow) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Public MustOverride Function createDispRepEnts(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Layout As ValisLayout, ScaleCodeStr As String, ByVal geomRegenPass As Integer) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection

        ''' <summary>
        ''' Sets only the data row, type and pass; the subclass constructor fills in the graphic row
        ''' and base entity ID afterwards.
        ''' </summary>
        Public Sub New(ByRef RowData As DataRow, ByVal geomType As geomValisType, ByVal GeomRegenPass As Integer)
            Me.pRowData = RowData
            Me.pGeomType = geomType
            Me.pGeomRegenPass = GeomRegenPass
        End Sub

#End Region

#Region "Properties"

        Public Overridable ReadOnly Property isValid As Boolean
            Get
                Return Me.pIsValid
            End Get
        End Property

        Public Overridable ReadOnly Property myGeomValisType As geomValisType
            Get
                Return Me.pGeomType
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Writes two XData groups onto the base entity. The first, under ValisGisBaseGraphic,
        ''' holds the graphic row's table name, its ID, the entity's own handle, a dash separator
        ''' and one string per column. The second, under ValisGisBaseData, holds the same for the
        ''' data row without a handle. Assigning XData replaces only the groups of the application
        ''' names in the buffer, so both groups remain on the entity. An exception in the second
        ''' write returns False even after the first write succeeded.
        ''' </summary>
        Friend Function addGisGeomEED(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction) As Boolean
            Dim Ret As Boolean = False
            Dim rowData As DataRow = Me.pRowData
            Dim rowGraphic As DataRow = Me.pRowGraphic
            ' Without a separate graphic row, a data row that has a LAYER column serves as the
            ' graphic row, since display tables carry their geometry themselves.
            If rowGraphic Is Nothing AndAlso rowData IsNot Nothing AndAlso rowData.Table.Columns.Contains("LAYER") = True Then
                rowGraphic = rowData
            End If
            Try
                If rowGraphic IsNot Nothing Then
                    Dim XRecBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "ValisGisBaseGraphic"))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, rowGraphic.Table.TableName))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, rowGraphic.Item("ID").ToString))
                    ' Group code 1005 stores a database handle; here it is the entity's own
                    ' handle.
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1005, pGeomObjID.Handle))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, "----------"))
                    If addEEDfromROW(XRecBuf, rowGraphic) Then
                        ' The buffer is written only when every column could be converted;
                        ' otherwise this group is left out and Ret keeps its value.
                        Dim GeomObj As Autodesk.AutoCAD.DatabaseServices.DBObject = TrAct.GetObject(pGeomObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        GeomObj.XData = XRecBuf
                        XRecBuf = Nothing
                        Ret = True
                    End If
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity (no valid data 'RowGraphic')", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                Ret = False
            End Try

            Try
                If rowData IsNot Nothing Then
                    Dim XRecBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "ValisGisBaseData"))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, rowData.Table.TableName))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, rowData.Item("ID").ToString))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, "----------"))
                    If addEEDfromROW(XRecBuf, rowData) Then
                        Dim GeomObj As Autodesk.AutoCAD.DatabaseServices.DBObject = TrAct.GetObject(pGeomObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        GeomObj.XData = XRecBuf
                        XRecBuf = Nothing
                        Ret = True
                    End If
                ElseIf rowData Is Nothing Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity (no valid data 'RowData')", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                Ret = False
            End Try

            Return Ret
        End Function

        ''' <summary>
        ''' Writes the same two XData groups as addGisGeomEED, but onto a display entity, with the
        ''' 1005 handle pointing to the base entity so the display entity can be traced back to its
        ''' geometry. Afterwards the entity is moved to the display layer that createDispRepLayer
        ''' derives from the graphic row, or to layer '0' when that fails. The entity is opened
        ''' before the Try blocks, so an invalid ID throws to the caller.
        ''' </summary>
        Friend Function setDispRepEnt_Defaults(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal DispRepObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef RowData As DataRow, ByRef RowGraphic As DataRow) As Boolean
            Dim Ret As Boolean = False
            Dim DispRepEnt As Autodesk.AutoCAD.DatabaseServices.Entity = TrAct.GetObject(DispRepObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Dim myRowData As DataRow = RowData
            Dim myRowGraphic As DataRow = RowGraphic
            ' Same fallback as in addGisGeomEED: a data row with a LAYER column stands in for a
            ' missing graphic row.
            If myRowGraphic Is Nothing AndAlso myRowData IsNot Nothing AndAlso myRowData.Table.Columns.Contains("LAYER") = True Then
                myRowGraphic = myRowData
            End If
            Try
                If myRowGraphic IsNot Nothing Then
                    Dim XRecBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "ValisGisBaseGraphic"))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, myRowGraphic.Table.TableName))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, myRowGraphic.Item("ID").ToString))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1005, pGeomObjID.Handle))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, "----------"))
                    If addEEDfromROW(XRecBuf, myRowGraphic) Then
                        DispRepEnt.XData = XRecBuf
                        XRecBuf = Nothing
                        Ret = True
                    End If
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity (no valid data 'RowGraphic')", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                Ret = False
            End Try

            Try
                If myRowData IsNot Nothing Then
                    Dim XRecBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "ValisGisBaseData"))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, myRowData.Table.TableName))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, myRowData.Item("ID").ToString))
                    XRecBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, "----------"))
                    If Me.addEEDfromROW(XRecBuf, myRowData) Then
                        DispRepEnt.XData = XRecBuf
                        XRecBuf = Nothing
                        Ret = True
                    End If
                ElseIf myRowData Is Nothing Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity (no valid data 'RowData')", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomBaseEED could not be saved to entity", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                Ret = False
            End Try

            ' Without a graphic row, the entity keeps whatever layer its creator gave it.
            If myRowGraphic IsNot Nothing Then
                Dim DispLayID As Autodesk.AutoCAD.DatabaseServices.ObjectId = ValisEnvironmentContent.EnvSettingsFileItem_LAYERTAB.createDispRepLayer(DispRepEnt.Database, TrAct, myRowGraphic)
                If DispLayID.IsValid Then
                    DispRepEnt.LayerId = DispLayID
                Else
                    DispRepEnt.Layer = "0"
                End If
            End If

            Return Ret
        End Function

        ''' <summary>
        ''' Adds one string per column in the form name, type tag, colon, value: [C] for String, [I]
        ''' for Integer, Short and Long, [D] for Double and Decimal, [T] for DateTime. Example: a
        ''' Double column WIDTH holding 2.5 gives 'WIDTH[D]:2.5', or 'WIDTH[D]:2,5' under a
        ''' decimal-comma culture, which getEEDValues handles. Geometry and other column types are
        ''' skipped. ToString turns DBNull into an empty value. Returns False only on an exception,
        ''' and the buffer may already hold some entries then.
        ''' </summary>
        Private Function addEEDfromROW(ByRef DestRB As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByRef Row As DataRow) As Boolean
            Dim Ret As Boolean = True
            Try
                For Each Col As DataColumn In Row.Table.Columns
                    Dim DatType As Type = Col.DataType

                    If DatType = GetType(String) Then
                        DestRB.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, Col.ColumnName & "[C]:" & Row.Item(Col.ColumnName).ToString))
                    ElseIf DatType = GetType(Integer) OrElse DatType = GetType(Short) OrElse DatType = GetType(Long) Then
                        DestRB.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, Col.ColumnName & "[I]:" & Row.Item(Col.ColumnName).ToString))
                    ElseIf DatType = GetType(Double) OrElse DatType = GetType(Decimal) Then
                        DestRB.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, Col.ColumnName & "[D]:" & Row.Item(Col.ColumnName).ToString))
                    ElseIf DatType = GetType(DateTime) Then
                        DestRB.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, Col.ColumnName & "[T]:" & Row.Item(Col.ColumnName).ToString))
                    ElseIf DatType = GetType(HMap.SdoGeometry) Then
                        'Skip Not supported
                    Else
                        'NOT supported
                        Debug.Print("")
                    End If
                Next
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating Resultbuffer from Datarow", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                Ret = False
            End Try

            Return Ret
        End Function

        ''' <summary>
        ''' Reads the XData written by addGisGeomEED back into DestObj. Counting restarts at the
        ''' ValisGisBaseGraphic name, so entry 1 is the table name, stored as property 'TableName',
        ''' and entries 2 and 3 (ID and handle) are passed over. After the dash separator, each
        ''' entry containing '[' becomes a typed property. The ValisGisBaseData name ends reading,
        ''' so only the graphic group's columns are taken. Returns True once the separator of the
        ''' graphic group has been found.
        ''' </summary>
        Friend Shared Function getEEDValues(ByRef SourceRB As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByRef DestObj As HMapValis.CADGeom) As Boolean
            Dim Ret As Boolean = False
            Try
                Dim FndAppStart As Boolean = False
                Dim FndAppEndData As Boolean = False
                Dim CntVal As Integer = -1
                For Each RB As Autodesk.AutoCAD.DatabaseServices.TypedValue In SourceRB
                    CntVal += 1
                    If RB.TypeCode = 1001 Then
                        'ApplicationName
                        If RB.Value.ToString = "ValisGisBaseGraphic" Then
                            ' A repeated ValisGisBaseGraphic name while reading is already under
                            ' way does not reset the counter.
                            If FndAppStart = False Then
                                FndAppStart = True
                                FndAppEndData = False
                                CntVal = 0
                            End If
                        ElseIf RB.Value.ToString = "ValisGisBaseData" Then
                            FndAppStart = False
                            FndAppEndData = False
                        End If
                    ElseIf FndAppStart = True AndAlso FndAppEndData = False Then
                        'Tabelle (if found)
                        If RB.Value.ToString.StartsWith("-------") = True Then
                            FndAppEndData = True
                            Ret = True
                        Else
                            Select Case CntVal
                                Case 1
                                    DestObj.AddProperty("TableName", "TableName", GetType(String), "TableName", RB.Value.ToString, "", Nothing, Nothing)
                                Case 2

                                Case 3

                            End Select
                        End If
                    ElseIf FndAppStart = True Then
                        'Append found ENtity-Data to destobj
                        If FndAppEndData = True AndAlso RB.Value.ToString.Contains("[") = True Then
                            Dim Dat As String = RB.Value.ToString
                            ' Example: 'WIDTH[D]:2,5' gives the column WIDTH. IndexOf('[') is 5,
                            ' so Mid from position 10 (5 for the name, plus 4 for '[D]:', plus 1)
                            ' returns '2,5', which becomes 2.5 once the comma is replaced.
                            Dim ColNam As String = Left(RB.Value.ToString, Dat.IndexOf("["))
                            Dim ColVal As Object = Nothing
                            Dim ColTyp As Type = GetType(Object)
                            If RB.Value.ToString.Contains("[C]") = True Then
                                ColTyp = GetType(String)
                                ColVal = Mid(RB.Value.ToString, ColNam.Length + 5) '4 chars for "[C]:" after the column name
                            ElseIf RB.Value.ToString.Contains("[I]") = True Then
                                ColTyp = GetType(Integer)
                                ' Val reads only the leading number and ignores the rest, so
                                ' '12abc' gives 12 and an empty value gives 0.
                                ColVal = CInt(Val(Mid(RB.Value.ToString, ColNam.Length + 5)))
                            ElseIf RB.Value.ToString.Contains("[D]") = True Then
                                ColTyp = GetType(Double)
                                ColVal = Val(Mid(RB.Value.ToString, ColNam.Length + 5).Replace(",", "."))
                            ElseIf RB.Value.ToString.Contains("[T]") = True Then
                                ColTyp = GetType(DateTime)
                                ' CDate throws on an empty value; the Catch then returns False,
                                ' and the properties already added stay on DestObj.
                                ColVal = CDate(Mid(RB.Value.ToString, ColNam.Length + 5).Replace(",", "."))
                            End If

                            'ColName, Alias, ColType, Header, Value, Format, DictOrEnum, DictOrEnum_vals
                            DestObj.AddProperty(ColNam, ColNam, ColTyp, ColNam, ColVal, "", Nothing, Nothing)

                        End If
                    End If
                Next RB

            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error evaluating EED", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                Ret = False
            End Try

            Return Ret
        End Function

        ''' <summary>
        ''' Gets the base geometry layer for the row's table through createLayer. Before
        ''' convertToValidName the name is 'VALIS_GisBaseGeom_' plus the table name plus '_', e.g.
        ''' table X_PUNKT gives VALIS_GisBaseGeom_X_PUNKT_. The layer is not plottable. Its
        ''' description is the LAYER number of the data row, else of the graphic row, else -1.
        ''' Because its name contains 'GisBaseGeom', freezeGisBaseLayers freezes it in every layout
        ''' viewport.
        ''' </summary>
        Friend Function createGisGeomBaseLayer(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef RowData As DataRow, ByRef RowGraphic As DataRow) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AppendLayerName As String = "_" & RowData.Table.TableName & "_"
            Dim ValisLayerNumber As Integer = -1
            If RowData IsNot Nothing AndAlso RowData.Table.Columns.Contains("LAYER") = True Then
                ' CType on a DBNull LAYER value throws, and the exception reaches the caller.
                ValisLayerNumber = CType(RowData.Item("LAYER"), Integer)
            ElseIf RowGraphic IsNot Nothing AndAlso RowGraphic.Table.Columns.Contains("LAYER") = True Then
                ValisLayerNumber = CType(RowGraphic.Item("LAYER"), Integer)
            End If
            Return DwgConnect.createLayer(AcadDocDB, TrAct, AppConstants.convertToValidName("VALIS_GisBaseGeom" & AppendLayerName), AppConstants.ValisGisBase_LayerColorIndex, False, ValisLayerNumber)
        End Function

        ''' <summary>
        ''' Builds every base geometry for one row and returns them as a list, attaching XData to
        ''' each one built. With a SEGMENT_ID column the row is split into segments; without it, the
        ''' geometry type comes from the last underscore-separated part of the table name. An
        ''' exception outside the per-segment handler makes the result Nothing, and an unsupported
        ''' type only logs a message and adds nothing.
        ''' </summary>
        Public Shared Function createGisGeomBaseEntity(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByVal geomRegenPass As Integer) As List(Of vGisGeomBase)
            Dim Ret As New List(Of vGisGeomBase)
            Try

                Dim TabPre As String = DbConnect.getTablePrefix(RowData)

                If RowData.Table.Columns.Contains("SEGMENT_ID") Then
                    'Es sind (optional) Segemente vorhanden
                    Dim PARENT_SEGMENT_ID As String = RowData.Item("SEGMENT_ID").ToString
                    ' SEGMENT_ID and SEGMENT_TYPE are parallel comma lists: entry i of
                    ' SEGMENT_TYPE gives the type of segment i, so SEGMENT_TYPE needs at least as
                    ' many entries as SEGMENT_ID. Example: SEGMENT_ID '11,12' with SEGMENT_TYPE
                    ' '0,4' gives a point from ID 11 and a line from the second segment row.
                    Dim SegmentIDs() As String = PARENT_SEGMENT_ID.Split(","c)
                    ' Segment rows are fetched once for the whole row. vGisLine picks its row from
                    ' this array by the same index, so the array has to follow the order of
                    ' SEGMENT_ID.
                    Dim SegmentRows() As DataRow = DbConnect.getSegments(PARENT_SEGMENT_ID, TabPre)
                    Dim SEGMENT_TYPE As String = RowData.Item("SEGMENT_TYPE").ToString

                    Dim SegmentTypes() As String = SEGMENT_TYPE.Split(","c)
                    For CntSegmNdx As Integer = 0 To SegmentIDs.GetUpperBound(0)
                        Dim WrkSegmentType As geomValisType = geomValisType.unknown
                        Try
                            ' CType turns the text into the enum through its number. '4' gives
                            ' Verbindung, '7' gives a value with no member that falls to Case
                            ' Else, and non-numeric text throws into the Catch below.
                            WrkSegmentType = CType(SegmentTypes(CntSegmNdx), geomValisType)
                            Dim CurGeom As vGisGeomBase = Nothing

                            Select Case WrkSegmentType
                                Case geomValisType.Point
                                    Dim VGisPnt As New vGisPoint(AcadDocDB, TrAct, ModSP, Layout, RowData, CntSegmNdx, WrkSegmentType, geomRegenPass)
                                    If VGisPnt IsNot Nothing AndAlso VGisPnt.isValid = True Then
                                        CurGeom = VGisPnt
                                        Ret.Add(VGisPnt)
                                    End If

                                Case geomValisType.Label
                                    Dim VGisPnt As New vGisPoint(AcadDocDB, TrAct, ModSP, Layout, RowData, CntSegmNdx, WrkSegmentType, geomRegenPass)
                                    If VGisPnt IsNot Nothing AndAlso VGisPnt.isValid = True Then
                                        CurGeom = VGisPnt
                                        Ret.Add(VGisPnt)
                                    End If

                                Case geomValisType.Symbol
                                    Dim VGisPnt As New vGisPoint(AcadDocDB, TrAct, ModSP, Layout, RowData, CntSegmNdx, WrkSegmentType, geomRegenPass)
                                    If VGisPnt IsNot Nothing AndAlso VGisPnt.isValid = True Then
                                        CurGeom = VGisPnt
                                        Ret.Add(VGisPnt)
                                    End If

                                Case geomValisType.Verbindung
                                    Dim VGisLin As New vGisLine(AcadDocDB, TrAct, ModSP, Layout, RowData, SegmentRows, CntSegmNdx, WrkSegmentType, geomRegenPass)
                                    If VGisLin IsNot Nothing AndAlso VGisLin.isValid = True Then
                                        CurGeom = VGisLin
                                        Ret.Add(VGisLin)
                                    End If

                                ' In segment mode only points, labels, symbols and lines are
                                ' built; any other type, including Flaeche and Netzmarke, is
                                ' logged here.
                                Case Else
                                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Value for SEGMENT_TYPE = '" & SegmentTypes(CntSegmNdx).ToString & "' invalid or not supported yet", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                            End Select

                            If CurGeom IsNot Nothing Then
                                CurGeom.addGisGeomEED(TrAct)
                            End If
                        Catch ex As Exception
                            ' One bad segment is logged and the loop goes on with the next one.
                            WrkSegmentType = geomValisType.unknown
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Invalid value for SEGMENT_TYPE='" & SegmentTypes(CntSegmNdx).ToString & "' in table '" & RowData.Table.TableName & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                        End Try

                    Next


                Else
                    'No segments: geometry type is taken from the table name
                    Dim sTabNam() As String = RowData.Table.TableName.ToUpper.Split("_".ToCharArray)
                    ' Example: a table named V_12_PUNKT splits into V, 12 and PUNKT, and PUNKT
                    ' selects Point. The name is upper-cased first, so its case does not matter.
                    Dim TabType As String = sTabNam(sTabNam.GetUpperBound(0))
                    Dim WrkEnttyp As geomValisType = geomValisType.unknown
                    Select Case TabType
                        Case "BESCH"
                            WrkEnttyp = geomValisType.Label
                        Case "HEKTAR"
                            WrkEnttyp = geomValisType.Netzmarke
                        Case "PUNKT"
                            WrkEnttyp = geomValisType.Point
                        Case "SYMBOL"
                            WrkEnttyp = geomValisType.Symbol
                        Case "GRAFIK"
                            WrkEnttyp = geomValisType.Verbindung
                        Case "FLAECHE"
                            WrkEnttyp = geomValisType.Flaeche
                        Case "BEMASS"
                            WrkEnttyp = geomValisType.Bemassung
                        Case "RASTER"
                            WrkEnttyp = geomValisType.Raster
                        Case Else
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Invalid TableType '" & TabType & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                            WrkEnttyp = geomValisType.unknown
                    End Select

                    Dim CurGeom As vGisGeomBase = Nothing
                    Select Case WrkEnttyp
                        Case geomValisType.Point
                            ' Index -1 makes the point use the row itself as its graphic row,
                            ' except for symbols, which follow HOOK_ID to a point row.
                            Dim VGisPnt As New vGisPoint(AcadDocDB, TrAct, ModSP, Layout, RowData, -1, WrkEnttyp, geomRegenPass)
                            If VGisPnt IsNot Nothing AndAlso VGisPnt.isValid = True Then
                                CurGeom = VGisPnt
                                Ret.Add(VGisPnt)
                            End If

                        Case geomValisType.Label
                            Dim VGisPnt As New vGisPoint(AcadDocDB, TrAct, ModSP, Layout, RowData, -1, WrkEnttyp, geomRegenPass)
                            If VGisPnt IsNot Nothing AndAlso VGisPnt.isValid = True Then
                                CurGeom = VGisPnt
                                Ret.Add(VGisPnt)
                            End If

                        Case geomValisType.Symbol
                            Dim VGisPnt As New vGisPoint(AcadDocDB, TrAct, ModSP, Layout, RowData, -1, WrkEnttyp, geomRegenPass)
                            If VGisPnt IsNot Nothing AndAlso VGisPnt.isValid = True Then
                                CurGeom = VGisPnt
                                Ret.Add(VGisPnt)
                            End If

                        Case geomValisType.Verbindung
                            'It is allowed to add lines WITHOUT segment_id. All segments are added in this case.
                            Dim VGisLin As New vGisLine(AcadDocDB, TrAct, ModSP, Layout, RowData, Nothing, -1, WrkEnttyp, geomRegenPass)
                            If VGisLin IsNot Nothing AndAlso VGisLin.isValid = True Then
                                CurGeom = VGisLin
                                Ret.Add(VGisLin)
                            End If

                        Case geomValisType.Netzmarke
                            ' Index -2 tells vGisPoint that X and Y are in this row itself.
                            Dim VGisPnt As New vGisPoint(AcadDocDB, TrAct, ModSP, Layout, RowData, -2, WrkEnttyp, geomRegenPass)
                            If VGisPnt IsNot Nothing AndAlso VGisPnt.isValid = True Then
                                CurGeom = VGisPnt
                                Ret.Add(VGisPnt)
                            End If

                        Case geomValisType.Bemassung
                            ' Bemassung and Raster rows only log a message and return an empty
                            ' list.
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomType 'Bemassung' invalid or not supported yet", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                        Case geomValisType.Flaeche
                            Dim VGisPoly As New vGisPolygon(AcadDocDB, TrAct, ModSP, Layout, RowData, -1, WrkEnttyp, geomRegenPass)
                            If VGisPoly IsNot Nothing AndAlso VGisPoly.isValid = True Then
                                CurGeom = VGisPoly
                                Ret.Add(VGisPoly)
                            End If

                        Case geomValisType.Raster
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomType 'Raster' invalid or not supported yet", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                        Case Else
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("GeomType '" & WrkEnttyp.ToString & "' unkown.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                    End Select

                    If CurGeom IsNot Nothing AndAlso CurGeom.isValid = True Then
                        CurGeom.addGisGeomEED(TrAct)
                    End If

                End If


            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknown error", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                ' Returning Nothing rather than a partial list keeps the geometries already
                ' created for this row out of the counts, although their entities remain in the
                ' transaction.
                Ret = Nothing
            End Try

            Return Ret

        End Function

#End Region

    End Class

#End Region

#Region "vGisPoint"

    ''' <summary>
    ''' Point-like geometry: points, labels, symbols and Netzmarke are all drawn as a block
    ''' reference at one coordinate. They differ in which row supplies the coordinate and in their
    ''' display entities.
    ''' </summary>
    Public Class vGisPoint
        Inherits vGisGeomBase

#Region "Declarations / Initialize / Finalize"

        ''' <summary>
        ''' Insertion point in drawing units; pRotCAD holds the converted MARKER_ROT rotation, and
        ''' pScale is set to 1 for every base insert.
        ''' </summary>
        Private pPnt As Autodesk.AutoCAD.Geometry.Point3d
        Private pRotCAD As Double = 0
        Private pScale As Double = 1


        ''' <summary>
        ''' Resolves the graphic row from Index. -1 uses the row itself, or for symbols the point
        ''' named by HOOK_ID. -2 uses the row itself, with X and Y taken here. 0 or more picks entry
        ''' Index of SEGMENT_ID and loads a point, a label row, or a symbol whose HOOK_ID leads to a
        ''' point. The block is inserted only when a graphic row is found; a failed insert clears
        ''' both rows.
        ''' </summary>
        Public Sub New(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSp As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByVal Index As Integer, ByVal GeomType As geomValisType, ByVal GeomRegenPass As Integer)
            MyBase.New(RowData, GeomType, GeomRegenPass)

            'Get Geomtery-Row (SEGMENT_ID VS ONLY ID in RowGraphic)
            Dim TabPre As String = DbConnect.getTablePrefix(RowData)
            Dim PntId As Integer = -1
            Dim RowGraphic As DataRow = Nothing
            If Index = -1 Then
                RowGraphic = RowData
                ' The ID goes through ToString and CType to Integer, so a non-numeric ID throws to
                ' the caller.
                PntId = CType(RowData.Item("ID").ToString, Integer)
                If GeomType = geomValisType.Symbol Then
                    PntId = CType(RowData.Item("HOOK_ID"), Integer)
                    RowGraphic = DbConnect.getPoint(PntId, TabPre)
                End If
            ElseIf Index = -2 Then
                'In this case the X + Y (+ rotoation)is given in the main table (only)
                RowGraphic = RowData

                ' Commas become dots before Val, which only reads dots as decimal separators, so
                ' '12,5' gives 12.5. createGisBaseEnt sets pPnt again from the same row when the
                ' block name is available.
                Dim xPnt As Double = Val(RowData.Item("X").ToString.Replace(",", "."))
                Dim yPnt As Double = Val(RowData.Item("Y").ToString.Replace(",", "."))
                Dim zPnt As Double = 0.0#

                Me.pPnt = New Autodesk.AutoCAD.Geometry.Point3d(xPnt, yPnt, zPnt)

            Else
                'RowData depends on geomType
                Dim Segm_ID As String = RowData.Item("SEGMENT_ID").ToString
                Dim Segm_IDs() As String = Segm_ID.Split(","c)

                If GeomType = geomValisType.Point Then
                    PntId = CType(Segm_IDs(Index), Integer)
                    RowGraphic = DbConnect.getPoint(PntId, TabPre)
                ElseIf GeomType = geomValisType.Label Then
                    Dim BeschId As Integer = CType(Segm_IDs(Index), Integer)
                    RowGraphic = DbConnect.getBeschriftung(BeschId, TabPre)
                ElseIf GeomType = geomValisType.Symbol Then
                    Dim SymbId As Integer = CType(Segm_IDs(Index), Integer)
                    Dim SymbolRow As DataRow = DbConnect.getSymbol(SymbId, TabPre)
                    If SymbolRow IsNot Nothing Then
                        With SymbolRow
                            ' The symbol's HOOK_ID names the point row that holds its position.
                            PntId = CType(.Item("HOOK_ID"), Integer) 'PSEUDO Punkt in Symbol (auch in _Punkt !!!)
                        End With
                        RowGraphic = DbConnect.getPoint(PntId, TabPre)
                    End If

                End If

            End If

            'Create Point in AutoCAD
            If RowGraphic IsNot Nothing Then
                ' The base entity is created inside the constructor, so a point object is either
                ' complete or invalid once New returns.
                Dim BaseEnt As Autodesk.AutoCAD.DatabaseServices.ObjectId = Me.createGisBaseEnt(AcadDocDB, TrAct, ModSp, Layout, RowData, RowGraphic)
                If BaseEnt.IsValid = True Then
                    pGeomObjID = BaseEnt
                    pRowGraphic = RowGraphic
                    pGeomType = GeomType
                    pIsValid = True
                Else
                    pRowGraphic = Nothing
                    pRowData = Nothing
                    pIsValid = False

                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating base geometry", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Invalid point-id (SEGEMENT_ID(" & Index.ToString & ") = " & PntId.ToString & " in table '" & RowData.Table.TableName & "'.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If

        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property Pnt As Autodesk.AutoCAD.Geometry.Point3d
            Get
                Return Me.pPnt
            End Get
        End Property

        Public ReadOnly Property RotCAD As Double
            Get
                Return Me.pRotCAD
            End Get
        End Property

        Public ReadOnly Property Scale As Double
            Get
                Return Me.pScale
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Inserts the point block at the graphic row's X, Y and Z and returns its ID, or
        ''' ObjectId.Null when the block name is empty or the insert fails. A Z of -999 is placed at
        ''' 0. MARKER_ROT is read from the data row first and then from the graphic row, so the
        ''' graphic row's value wins when both have one: 10 and 20 give 20. Without a PLAN column,
        ''' the value -1 makes addBlockRef reject the insert.
        ''' </summary>
        Public Overrides Function createGisBaseEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByRef RowGraphic As DataRow) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AdSK_ENT_ID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

            'Prepare / check values
            Dim BlockNameFile As String = AppConstants.getValisGisPoint_BlockNameFile
            If String.IsNullOrWhiteSpace(BlockNameFile) = False Then
                Dim ValisX As Double = Val(RowGraphic.Item("X"))
                Dim ValisY As Double = Val(RowGraphic.Item("Y"))
                Dim ValisZ As Double = 0.0#
                If RowGraphic.Table.Columns.Contains("Z") = True Then
                    ValisZ = Val(RowGraphic.Item("Z"))
                    ' -999 marks a missing Z, as in the line class.
                    If ValisZ = -999 Then ValisZ = 0.0#
                End If

                Me.pPnt = New Autodesk.AutoCAD.Geometry.Point3d(ValisX, ValisY, ValisZ)
                Me.pScale = 1.0#
                Me.pRotCAD = 0.0#
                If RowData.Table.Columns.Contains("MARKER_ROT") = True Then
                    Me.pRotCAD = ValisEnvironmentContent.ValisRot_to_CadRotRad(Val(RowData.Item("MARKER_ROT").ToString.Replace(",", ".")))
                End If
                If RowGraphic.Table.Columns.Contains("MARKER_ROT") = True Then
                    Me.pRotCAD = ValisEnvironmentContent.ValisRot_to_CadRotRad(Val(RowGraphic.Item("MARKER_ROT").ToString.Replace(",", ".")))
                End If


                'Create Default Layer IF NEEDED
                Dim LayerID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Me.createGisGeomBaseLayer(AcadDocDB, TrAct, RowData, RowGraphic)
                Dim ValisPLAN As Integer = -1
                If RowGraphic.Table.Columns.Contains("PLAN") Then
                    ' CInt on a DBNull PLAN value throws to the caller.
                    ValisPLAN = CInt(RowGraphic.Item("PLAN"))
                End If
                ' Every point uses the same block name from AppConstants; scale 1, the rotation
                ' and the base geometry layer are handed to the insert.
                Dim AcBaseSymId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Layout.addBlockRef(TrAct, ModSP, ValisPLAN, Me.pPnt, BlockNameFile, Me.pScale, Me.pRotCAD, LayerID)

                If AcBaseSymId.IsValid() = True Then
                    'GeomExtends
                    Me.pGeomExtents = New Autodesk.AutoCAD.DatabaseServices.Extents3d(Me.pPnt, Me.pPnt)
                    AdSK_ENT_ID = AcBaseSymId
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("ValisGisPoint could not be created, block insertion failed (could be PLAN <> 2 and <> 3).", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("ValisGisPoint could not be created, block definition not found.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If

            Return AdSK_ENT_ID

        End Function

        ''' <summary>
        ''' Builds this point's display entities from the environment definitions selected by CODE
        ''' and ScaleCodeStr, then writes XData and sets the layer on each through
        ''' setDispRepEnt_Defaults. Points use point symbol definitions, labels use a text
        ''' definition with the row's TEXT, and symbols use a point symbol or else a symbol
        ''' definition. Netzmarke and other types only log a message. Returns Nothing when nothing
        ''' was made.
        ''' </summary>
        Public Overrides Function createDispRepEnts(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Layout As ValisLayout, ScaleCodeStr As String, ByVal geomRegenPass As Integer) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            Dim AdSK_ENT_IDs As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection

            Try
                'Process/Create DispRep Ent(s)
                If Me.pGeomType = geomValisType.Point Then
                    'GeomType PUNKT
                    'DispRep= CADBaseSym (BASIC 'PUNKT') + PUNKTSYMBOL ("PKS") [NOTE: Sonderregelung so ähnlich wie Symbol]
                    Dim PntCode As String = ""
                    ' The graphic row's CODE is used when a graphic row exists. Otherwise the data
                    ' row's CODE is used, and the data row then becomes the graphic row for the
                    ' defaults below.
                    If Me.pRowGraphic IsNot Nothing Then
                        PntCode = Me.pRowGraphic.Item("CODE").ToString

                    ElseIf Me.pRowData IsNot Nothing AndAlso Me.pRowData.Table.Columns.Contains("CODE") = True Then
                        PntCode = Me.pRowData.Item("CODE").ToString
                        Me.pRowGraphic = pRowData
                    Else
                        TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating DispRep for GeomType = 'Punkt', no Code found in data.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    End If

                    If String.IsNullOrWhiteSpace(PntCode) = False Then
                        Dim PUNKTSYMBOL_ItemDef As ValisEnvironmentContent.EnvSettingsFileItem_PUNKTSYMBOLTAB.Item = ValisEnvironmentContent.getPUNKTSYMBOL(PntCode, ScaleCodeStr)
                        If PUNKTSYMBOL_ItemDef IsNot Nothing Then
                            TORTERIO.HMap.DwgConnect.addToColl(AdSK_ENT_IDs, PUNKTSYMBOL_ItemDef.createCadEnt(AcadDocDB, TrAct, Me, ScaleCodeStr))
                        Else
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error: not SymbolDef found for CODE = '" & PntCode & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                        End If
                    End If

                    ' Points whose data table name ends in _SYMBOL get a second set of symbol
                    ' entities from the data row's CODE, in addition to the set above.
                    If Me.pRowData IsNot Nothing AndAlso Me.pRowData.Table.TableName.ToUpper.EndsWith("_SYMBOL") = True Then
                        'SonderCode for GrafikObjekt Symc
                        PntCode = Me.pRowData.Item("CODE").ToString
                        If String.IsNullOrWhiteSpace(PntCode) = False Then
                            Dim PUNKTSYMBOL_ItemDef As ValisEnvironmentContent.EnvSettingsFileItem_PUNKTSYMBOLTAB.Item = ValisEnvironmentContent.getPUNKTSYMBOL(PntCode, ScaleCodeStr)
                            If PUNKTSYMBOL_ItemDef IsNot Nothing Then
                                TORTERIO.HMap.DwgConnect.addToColl(AdSK_ENT_IDs, PUNKTSYMBOL_ItemDef.createCadEnt(AcadDocDB, TrAct, Me, ScaleCodeStr))
                            Else
                                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error: not SymbolDef found for CODE = '" & PntCode & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                            End If
                        End If
                    End If

                ElseIf Me.pGeomType = geomValisType.Label Then
                    'DispRep= TEXTDEF

                    'Create DispRepEnt for separate Text Object ("Beschriftung")
                    Dim TextCode As String = Me.pRowGraphic.Item("CODE").ToString
                    Dim TextDef As ValisEnvironmentContent.EnvSettingsFileItem_TEXTTAB.Item = ValisEnvironmentContent.getTEXTDEF(TextCode, ScaleCodeStr)
                    If TextDef IsNot Nothing Then
                        Dim TextObj As String = Me.pRowGraphic.Item("TEXT").ToString
                        TORTERIO.HMap.DwgConnect.addToColl(AdSK_ENT_IDs, TextDef.createCadEnt(AcadDocDB, TrAct, Me, Layout, TextObj))

                    Else
                        TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error: not TextDef found for CODE = '" & TextCode & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    End If


                ElseIf Me.pGeomType = geomValisType.Symbol Then
                    'DispRep= Europasymbole (SYM) / punktsymbole (PKS | GSE) / CADBaseSym (BasicCadAcSym)
                    Dim SymbCode As String = Me.pRowGraphic.Item("CODE").ToString
                    'SonderCode for GrafikObjekt Symc
                    If Me.pRowData IsNot Nothing AndAlso Me.pRowData.Table.TableName.EndsWith("_SYMBOL") = True Then
                        ' The data row's CODE replaces the graphic row's when either table's name
                        ' ends in _SYMBOL; unlike the test for points, this one does not
                        ' upper-case the name.
                        SymbCode = Me.pRowData.Item("CODE").ToString

                    ElseIf Me.pRowGraphic IsNot Nothing AndAlso Me.pRowGraphic.Table.TableName.EndsWith("_SYMBOL") = True Then
                        SymbCode = Me.pRowData.Item("CODE").ToString
                    End If

                    ' The point symbol table is tried first; the symbol table is used only when
                    ' the point symbol table has no entry for the code.
                    Dim PUNKTSYMBOL_ItemDef As ValisEnvironmentContent.EnvSettingsFileItem_PUNKTSYMBOLTAB.Item = ValisEnvironmentContent.getPUNKTSYMBOL(SymbCode, ScaleCodeStr)
                    If PUNKTSYMBOL_ItemDef IsNot Nothing Then
                        TORTERIO.HMap.DwgConnect.addToColl(AdSK_ENT_IDs, PUNKTSYMBOL_ItemDef.createCadEnt(AcadDocDB, TrAct, Me, ScaleCodeStr))

                    Else
                        Dim SymbolItemDef As ValisEnvironmentContent.EnvSettingsFileItem_SYMBOLTAB.Item = ValisEnvironmentContent.getSYMBOL(SymbCode, ScaleCodeStr)
                        If SymbolItemDef IsNot Nothing Then
                            TORTERIO.HMap.DwgConnect.addToColl(AdSK_ENT_IDs, SymbolItemDef.createCadEnt(AcadDocDB, TrAct, Me, ScaleCodeStr))

                        Else
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error: not SymbolDef found for CODE = '" & SymbCode & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                        End If
                    End If

                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating DispRep for GeomType = '" & Me.pGeomType & "' ... unknown.", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
                'ADD DEFAULTS
                If AdSK_ENT_IDs.Count > 0 Then
                    ' Every display entity gets XData linking it to the base entity, plus its
                    ' display layer.
                    For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In AdSK_ENT_IDs
                        Me.setDispRepEnt_Defaults(TrAct, oid, Me.pRowData, Me.pRowGraphic)
                    Next
                End If

            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating DispRep Entity (table: '" & Me.pRowGraphic.Table.TableName & "' / ID=" & Me.pRowGraphic.Item("ID").ToString & ")", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End Try

            ' An empty collection is disposed and Nothing is returned, which drawGeom checks
            ' before counting.
            If AdSK_ENT_IDs IsNot Nothing AndAlso AdSK_ENT_IDs.Count = 0 Then
                AdSK_ENT_IDs.Dispose()
                AdSK_ENT_IDs = Nothing
            End If

            Return AdSK_ENT_IDs
        End Function

        ''' <summary>
        ''' Returns the base block reference opened in the given mode, or Nothing when no base
        ''' entity was created. The point's base entity always comes from addBlockRef, so it is a
        ''' block reference.
        ''' </summary>
        Public Function getGisBaseEnt(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal OpenMode As Autodesk.AutoCAD.DatabaseServices.OpenMode) As Autodesk.AutoCAD.DatabaseServices.BlockReference
            Dim Ret As Autodesk.AutoCAD.DatabaseServices.BlockReference = Nothing
            If Me.pGeomObjID.IsValid = True Then
                Ret = TrAct.GetObject(Me.pGeomObjID, OpenMode)
            End If
            Return Ret
        End Function

#End Region

    End Class

#End Region

#Region "vGisLine"

    ''' <summary>
    ''' Line geometry drawn from the points listed in a row's PUNKT_ID: a 2D polyline, or a 3D
    ''' polyline when any point has a real Z value.
    ''' </summary>
    Public Class vGisLine
        Inherits vGisGeomBase

#Region "Declarations / Initialize / Finalize"

        ''' <summary>
        ''' With Index -1 the row itself holds the line; otherwise SegmentRows(Index) does. On
        ''' failure only a message is logged, and the object stays invalid while keeping its data
        ''' row.
        ''' </summary>
        Public Sub New(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSp As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByRef SegmentRows() As DataRow, ByVal Index As Integer, ByVal GeomType As geomValisType, ByVal GeomRegenPass As Integer)
            MyBase.New(RowData, GeomType, GeomRegenPass)

            'Get Geometry-Row (SEGMENT_ID VS ONLY ID in RowGraphic)
            Dim RowGraphic As DataRow = Nothing
            If Index = -1 Then
                RowGraphic = RowData
            Else
                RowGraphic = SegmentRows(Index)
            End If

            ' The base entity is created inside the constructor, so the object is complete or
            ' invalid once New returns.
            Dim BaseEnt As Autodesk.AutoCAD.DatabaseServices.ObjectId = Me.createGisBaseEnt(AcadDocDB, TrAct, ModSp, Layout, RowData, RowGraphic)
            If BaseEnt.IsValid = True Then
                pGeomObjID = BaseEnt
                pRowGraphic = RowGraphic
                pGeomType = GeomType
                pIsValid = True
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating base geometry", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If


        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Loads the points named in PUNKT_ID and needs at least two. The line counts as closed
        ''' when the first and last points lie within the global tolerance; the last point is then
        ''' dropped and the polyline closed, so A,B,C,A becomes a closed A,B,C. The entity gets the
        ''' base geometry layer and is placed by addEntity according to PLAN.
        ''' </summary>
        Public Overrides Function createGisBaseEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByRef RowGraphic As DataRow) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim Ret As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

            Dim TabPre As String = DbConnect.getTablePrefix(RowData)
            Dim WrkPunkte() As DataRow = DbConnect.getPoints(RowGraphic.Item("PUNKT_ID").ToString, TabPre)

            'Then create base line geometry in AutoCAD
            If WrkPunkte IsNot Nothing AndAlso WrkPunkte.Count > 1 Then
                Dim PntColl3d As New Autodesk.AutoCAD.Geometry.Point3dCollection
                Dim LineIsClosed As Boolean = False
                Dim LineHasZ As Boolean = False
                For Each ValisPntRow As DataRow In WrkPunkte
                    'PUNKT_ID, X, Y, Z
                    Dim ValZ As Double = Val(ValisPntRow.Item("Z")) 'Valis code for "not a number" = -999.0#
                    ' Both -999 and 0 count as flat. A single point with any other Z makes the
                    ' whole line a Polyline3d, where a -999 point lies at 0; otherwise a 2D
                    ' polyline is built and Z is dropped.
                    If ValZ <> -999 AndAlso ValZ <> 0.0# Then LineHasZ = True
                    If ValZ = -999 Then ValZ = 0.0#
                    'Collection unbedingt notwendig weil evtl. kein gültiger punkt vorhanden ist oder aber linie geschlossen ist (letzter Punkt=Erster punkt) und Z-Wert nicht von allen sonst übereinstimmt
                    PntColl3d.Add(New Autodesk.AutoCAD.Geometry.Point3d(Val(ValisPntRow.Item("X")), Val(ValisPntRow.Item("Y")), ValZ))
                Next

                Dim PntStart As Autodesk.AutoCAD.Geometry.Point3d = PntColl3d.Item(0)
                ' With only two coincident points, one vertex remains after the last point is
                ' dropped.
                If PntStart.DistanceTo(PntColl3d.Item(PntColl3d.Count - 1)) < TORTERIOGisGlobals.Tolerance Then
                    PntColl3d.RemoveAt(PntColl3d.Count - 1) 'last pnt is same as first so delete it
                    LineIsClosed = True
                End If

                'Create New Base-Geometry (Polyline or POLYLINE3D)
                Dim BaseEnt As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing

                If LineHasZ = True Then
                    Dim myPoly3 As New Autodesk.AutoCAD.DatabaseServices.Polyline3d(Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, PntColl3d, LineIsClosed)
                    BaseEnt = myPoly3
                Else
                    Dim myPoly2 As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                    Dim CntVert As Integer = 0
                    For Each myPnt As Autodesk.AutoCAD.Geometry.Point3d In PntColl3d
                        ' Vertices are inserted at increasing indexes with bulge 0 and zero
                        ' widths, which gives straight segments; Z is dropped.
                        myPoly2.AddVertexAt(CntVert, New Autodesk.AutoCAD.Geometry.Point2d(myPnt.X, myPnt.Y), 0, 0, 0)
                        CntVert += 1
                    Next
                    myPoly2.Closed = LineIsClosed
                    BaseEnt = myPoly2

                End If

                'Create Default Layer in never layer
                BaseEnt.LayerId = Me.createGisGeomBaseLayer(AcadDocDB, TrAct, RowData, RowGraphic)
                Dim ValisPLAN As Integer = -1
                If RowGraphic.Table.Columns.Contains("PLAN") Then
                    ValisPLAN = CInt(RowGraphic.Item("PLAN"))
                End If
                Ret = Layout.addEntity(TrAct, BaseEnt, ModSP, ValisPLAN)

                'Set GeomExtends
                Me.pGeomExtents = BaseEnt.GeometricExtents
                'an entity that addEntity did not append belongs to no drawing
                If Ret.IsNull Then BaseEnt.Dispose()

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Invalid Segment-Points (none or at least less than 2)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If

            Return Ret
        End Function

        ''' <summary>
        ''' Builds the display entities from the line definition selected by the graphic row's CODE
        ''' and ScaleCodeStr, then applies the XData and layer defaults. There is no Try here, so an
        ''' exception, such as one from a missing CODE column, goes up to drawGeom, whose handler
        ''' then skips the commit.
        ''' </summary>
        Public Overrides Function createDispRepEnts(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Layout As ValisLayout, ScaleCodeStr As String, ByVal geomRegenPass As Integer) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            Dim AdSK_ENT_IDs As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection

            'Process/Create DispRep Ent(s)
            'DispRep = LINIENDEF ("LD")
            'Fetch and create "LIENTAB-description" (EnvSettingsFileItem_LINIENTAB.Item) from EnvSettings
            Dim LinCode As String = Me.pRowGraphic.Item("CODE").ToString
            Dim LIENTAB_ItemDef As ValisEnvironmentContent.EnvSettingsFileItem_LINIENTAB.Item = ValisEnvironmentContent.getLINIENDEF(LinCode, ScaleCodeStr)

            If LIENTAB_ItemDef IsNot Nothing Then
                'Create LIENDEF
                DwgConnect.addToColl(AdSK_ENT_IDs, LIENTAB_ItemDef.createCadEnt(AcadDocDB, TrAct, Me))
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error: not LineDef found for CODE = '" & LinCode & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If


            'ADD DEFAULTS
            If AdSK_ENT_IDs.Count > 0 Then
                For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In AdSK_ENT_IDs
                    Me.setDispRepEnt_Defaults(TrAct, oid, Me.pRowData, Me.pRowGraphic)
                Next
            End If

            If AdSK_ENT_IDs IsNot Nothing AndAlso AdSK_ENT_IDs.Count = 0 Then
                AdSK_ENT_IDs.Dispose()
                AdSK_ENT_IDs = Nothing
            End If

            Return AdSK_ENT_IDs
        End Function

#End Region

    End Class

#End Region

#Region "vGisPolygon"

    ''' <summary>
    ''' Area geometry drawn as a solid hatch, with an outer loop and optional island loops built
    ''' from connection segments.
    ''' </summary>
    Public Class vGisPolygon
        Inherits vGisGeomBase

#Region "Declarations / Initialize / Finalize"

        ''' <summary>
        ''' Only Index -1 sets a graphic row. Any other index leaves it Nothing, and
        ''' createGisBaseEnt then fails inside its Try and returns ObjectId.Null.
        ''' </summary>
        Public Sub New(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSp As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByVal Index As Integer, ByVal GeomType As geomValisType, ByVal GeomRegenPass As Integer)
            MyBase.New(RowData, GeomType, GeomRegenPass)

            'Get Geometry-Row (SEGMENT_ID VS ONLY ID in RowGraphic)
            Dim RowGraphic As DataRow = Nothing
            If Index = -1 Then
                RowGraphic = RowData
            End If
            Dim BaseEnt As Autodesk.AutoCAD.DatabaseServices.ObjectId = Me.createGisBaseEnt(AcadDocDB, TrAct, ModSp, Layout, RowData, RowGraphic)
            If BaseEnt.IsValid = True Then
                pGeomObjID = BaseEnt
                pRowGraphic = RowGraphic
                pGeomType = GeomType
                pIsValid = True
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating base geometry", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If


        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Builds the outer ring from the segments listed in VERB_ID and needs more than three
        ''' vertices once consecutive duplicates are removed. A triangle stored as A,B,C,A has four
        ''' vertices and passes, while A,B,C alone is rejected. Islands come from INSEL_ID when
        ''' INSEL_ANZ is above 0, each from its own VERB_ID segments. The SOLID pattern makes
        ''' addEntity move the hatch to the bottom of the draw order. Exceptions are logged and give
        ''' ObjectId.Null.
        ''' </summary>
        Public Overrides Function createGisBaseEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef Layout As ValisLayout, ByRef RowData As DataRow, ByRef RowGraphic As DataRow) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim Ret As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

            Dim TabPre As String = DbConnect.getTablePrefix(RowData)
            Try
                'FLÄCHE
                Dim Verb_ID As String = RowGraphic.Item("VERB_ID").ToString
                Dim SegmentRows() As DataRow = DbConnect.getSegments(Verb_ID, TabPre)

                Dim myHatchVertexColl As Autodesk.AutoCAD.Geometry.Point2dCollection = Me.getVertexCollectionFromVerbindung(SegmentRows, TabPre)

                'Create New Base-Geometry (2DPolyLine)
                If myHatchVertexColl.Count > 3 Then
                    ' One bulge of 0 per vertex keeps every edge straight; the bulge count must
                    ' match the vertex count.
                    Dim myHatchBulgeColl As New Autodesk.AutoCAD.Geometry.DoubleCollection
                    For CntBgl As Integer = 0 To myHatchVertexColl.Count - 1
                        myHatchBulgeColl.Add(0.0#)
                    Next

                    Dim myHatch As New Autodesk.AutoCAD.DatabaseServices.Hatch()
                    myHatch.AppendLoop(Autodesk.AutoCAD.DatabaseServices.HatchLoopTypes.Polyline Or Autodesk.AutoCAD.DatabaseServices.HatchLoopTypes.Outermost, myHatchVertexColl, myHatchBulgeColl)

                    ' INSEL_ANZ is read from the data row and INSEL_ID from the graphic row; they
                    ' are the same row on the only path that sets a graphic row.
                    Dim myHatchPCount As Integer = CInt(RowData.Item("INSEL_ANZ").ToString)
                    If myHatchPCount > 0 Then
                        Dim InselPolyID As String = RowGraphic.Item("INSEL_ID").ToString
                        Dim InselPolyRows() As DataRow = DbConnect.getPolygons(InselPolyID, TabPre)
                        For Each InselPolyRow As DataRow In InselPolyRows
                            Dim sInselpolySegmID As String = InselPolyRow.Item("VERB_ID").ToString
                            Dim InselPolySegmRows() As DataRow = DbConnect.getSegments(sInselpolySegmID, TabPre)
                            Dim InselPolyVertColl As Autodesk.AutoCAD.Geometry.Point2dCollection = Me.getVertexCollectionFromVerbindung(InselPolySegmRows, TabPre)
                            Dim InselPolyBlgColl As New Autodesk.AutoCAD.Geometry.DoubleCollection
                            For CntBgl As Integer = 0 To InselPolyVertColl.Count - 1
                                InselPolyBlgColl.Add(0.0#)
                            Next
                            ' Islands are appended as Default loops with whatever vertices their
                            ' segments yield.
                            myHatch.AppendLoop(Autodesk.AutoCAD.DatabaseServices.HatchLoopTypes.Default, InselPolyVertColl, InselPolyBlgColl)
                        Next
                    End If

                    myHatch.SetHatchPattern(Autodesk.AutoCAD.DatabaseServices.HatchPatternType.PreDefined, "SOLID")

                    'Create Default Layer in never layer
                    myHatch.LayerId = Me.createGisGeomBaseLayer(AcadDocDB, TrAct, RowData, RowGraphic)
                    Dim ValisPLAN As Integer = -1
                    If RowGraphic.Table.Columns.Contains("PLAN") Then
                        ValisPLAN = CInt(RowGraphic.Item("PLAN"))
                    End If
                    Ret = Layout.addEntity(TrAct, myHatch, ModSP, ValisPLAN)
                    ' A hatch that addEntity did not append belongs to no database, so it is
                    ' disposed here.
                    If Ret.IsNull Then myHatch.Dispose()

                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating base geometry (polygon/hatch had less than 3 points)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                End If

            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating base geometry (polygon/hatch)", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)

            End Try


            Return Ret
        End Function

        ''' <summary>
        ''' Concatenates the points of each segment, in order, into one ring. A point within
        ''' tolerance of the last kept point is skipped, so the shared end point of consecutive
        ''' segments appears once: A,B then B,C gives A,B,C. Starting from Double.MinValue makes the
        ''' first point always count. Only consecutive repeats are removed, so a closing point equal
        ''' to the first one stays.
        ''' </summary>
        Private Function getVertexCollectionFromVerbindung(ByRef VerbindungRows() As DataRow, ByVal TablePrefix As String) As Autodesk.AutoCAD.Geometry.Point2dCollection
            Dim VertexColl As New Autodesk.AutoCAD.Geometry.Point2dCollection
            Dim LastCoord2d As New Autodesk.AutoCAD.Geometry.Point2d(Double.MinValue, Double.MinValue)
            For Each WrkSegRow As DataRow In VerbindungRows
                Dim WrkPunkte As DataRow() = DbConnect.getPoints(WrkSegRow.Item("PUNKT_ID").ToString, TablePrefix)
                For Each VValPunktRow As DataRow In WrkPunkte

                    Dim NextCoord2d As New Autodesk.AutoCAD.Geometry.Point2d(Val(VValPunktRow.Item("X").ToString.Replace(",", ".")), Val(VValPunktRow.Item("Y").ToString.Replace(",", ".")))

                    'Die Folgende überprüfung ist ebenfalls wichtig, sonst würde ein döser Hatchfehler auftreten
                    If LastCoord2d.GetDistanceTo(NextCoord2d) > TORTERIOGisGlobals.Tolerance Then
                        VertexColl.Add(NextCoord2d)
                        LastCoord2d = NextCoord2d
                    End If
                Next
            Next
            Return VertexColl
        End Function

        ''' <summary>
        ''' Areas have no display entities yet: each call logs an error and returns Nothing, so
        ''' drawGeom counts none for them.
        ''' </summary>
        Public Overrides Function createDispRepEnts(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Layout As ValisLayout, ScaleCodeStr As String, ByVal geomRegenPass As Integer) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Create DispRepEnts for Valis Geometry Type FLAECHE not yet supported", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            Return Nothing
        End Function

#End Region

    End Class

#End Region

End Class

End Namespace
