Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Drawing a project, drawing selected rows, selecting drawn entities, and the rules the drawing
''' rests on.
''' </summary>
Public Class DrawTests

    ''' <summary>
    ''' xUnit creates a fresh instance per fact, so every drawing test starts from FreshStart's
    ''' state.
    ''' </summary>
    Public Sub New()
        FreshStart()
    End Sub

    ''' <summary>
    ''' One entity found in the drawing, together with the name of the block record that holds it,
    ''' its DXF class name and its layer.
    ''' </summary>
    Private Class Drawn
        Public Space As String
        Public Dxf As String
        Public Layer As String
        Public Ent As Entity
    End Class

    ''' <summary>
    ''' Walks the block records in the block table's order and, within each record, the entities in
    ''' the record's order. Tests such as paper.Take(3) depend on that order. Anything outside model
    ''' space, including the contents of block definitions, counts as not model space in the filters
    ''' below.
    ''' </summary>
    Private Function DrawnEntities() As List(Of Drawn)
        Dim ret As New List(Of Drawn)
        ' The entities are opened for read and kept after the transaction ends. The tests only
        ' read their properties afterwards.
        Using tr As Transaction = Drawing.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(Drawing.BlockTableId, OpenMode.ForRead)
            For Each bid As ObjectId In bt
                Dim btr As BlockTableRecord = tr.GetObject(bid, OpenMode.ForRead)
                For Each eid As ObjectId In btr
                    Dim ent As Entity = tr.GetObject(eid, OpenMode.ForRead)
                    ret.Add(New Drawn With {.Space = btr.Name, .Dxf = eid.ObjectClass.DxfName, .Layer = ent.Layer, .Ent = ent})
                Next
            Next
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Returns Nothing for an unknown layer. Callers dereference the result directly, so a missing
    ''' layer fails the test with an exception.
    ''' </summary>
    Private Function Layer(ByVal name As String) As LayerTableRecord
        Using tr As Transaction = Drawing.TransactionManager.StartTransaction
            Dim lt As LayerTable = tr.GetObject(Drawing.LayerTableId, OpenMode.ForRead)
            If Not lt.Has(name) Then Return Nothing
            Return tr.GetObject(lt(name), OpenMode.ForRead)
        End Using
    End Function

    ''' <summary>What the action wrote to the command line (the stand-in echoes it to standard output).</summary>
    Private Function CommandLine(ByVal action As Action) As String
        ' Console.Out is swapped for a string writer. The Finally puts the old writer back even if
        ' the action throws, so later output still reaches the console.
        Dim oldOut As IO.TextWriter = Console.Out
        Dim sw As New IO.StringWriter
        Console.SetOut(sw)
        Try
            action()
        Finally
            Console.SetOut(oldOut)
        End Try
        Return sw.ToString
    End Function

    <Fact>
    Public Sub DrawAll_CreatesLayoutBaseAndDisplayEntitiesWithXData_FreezesLayersPerViewport()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 Dim shown As New List(Of String)
                 ' Both the command-line text and the dialogs raised by the click are captured
                 ' from the same click.
                 Dim cmdLine As String = CommandLine(Sub() shown = Dialogs(Sub() uc.TS01_CMD_QueryFromDB.PerformClick()))
                 Assert.Contains("Table 'V_1_PUNKT' / items created (gis/disprep): 20/19", cmdLine)
                 Assert.Contains("Table 'V_1_GRAFIK' / items created (gis/disprep): 7/7", cmdLine)
                 Assert.Contains(shown, Function(s) s.Contains("not SymbolDef found for CODE = 'XXX99'"))

                 Assert.Equal("Rheinhafen", LayoutManager.Current.CurrentLayout)
                 Dim ents As List(Of Drawn) = DrawnEntities()
                 Dim paper As List(Of Drawn) = ents.Where(Function(d) d.Space <> BlockTableRecord.ModelSpace).ToList
                 ' The first three entities outside model space are a viewport, a light-weight
                 ' polyline and a viewport. paper(0) is used below as the paper viewport and
                 ' paper(2) as the data viewport.
                 Assert.Equal({"VIEWPORT", "LWPOLYLINE", "VIEWPORT"}, paper.Take(3).Select(Function(d) d.Dxf).ToArray)
                 Dim dataVP As Viewport = paper(2).Ent
                 Assert.True(dataVP.On)
                 Assert.Equal(2.0, dataVP.CustomScale, 6)

                 Dim model As List(Of Drawn) = ents.Where(Function(d) d.Space = BlockTableRecord.ModelSpace).ToList
                 Assert.Equal(19, model.Where(Function(d) d.Dxf = "INSERT" AndAlso d.Layer = "VALIS_GisBaseGeom_V_1_PUNKT_").Count)
                 ' Besides the 19 base-layer inserts in model space, exactly one insert on that
                 ' layer lies outside model space, at X = 780.
                 Assert.Single(paper, Function(d) d.Dxf = "INSERT" AndAlso d.Layer = "VALIS_GisBaseGeom_V_1_PUNKT_" AndAlso DirectCast(d.Ent, BlockReference).Position.X = 780)
                 Dim lines = model.Where(Function(d) d.Layer = "VALIS_GisBaseGeom_V_1_GRAFIK_").Select(Function(d) d.Ent).ToList
                 Assert.Equal(6, lines.OfType(Of Polyline).Count)
                 ' Of the six 2D polylines exactly one is closed with four vertices. The line data
                 ' also yields one 3D polyline.
                 Assert.Single(lines.OfType(Of Polyline).Where(Function(p) p.Closed AndAlso p.NumberOfVertices = 4))
                 Assert.Single(lines.OfType(Of Polyline3d))
                 Dim areas = model.Where(Function(d) d.Dxf = "HATCH").Select(Function(d) DirectCast(d.Ent, Hatch)).ToList
                 ' Two hatches are drawn, one with two loops and one with one. Sorting the loop
                 ' counts makes the check independent of drawing order.
                 Assert.Equal({2, 1}, areas.Select(Function(h) h.NumberOfLoops).OrderByDescending(Function(n) n).ToArray)
                 Assert.All(areas, Sub(h) Assert.Equal("SOLID", h.PatternName))

                 ' The XData starts with the application name, the table name and the row ID as
                 ' text. Further entries carry column values such as "CODE[C]:HEK01".
                 Dim xdata = model.First(Function(d) d.Layer = "VALIS_GisBaseGeom_V_1_HEKTAR_").Ent.XData.AsArray
                 Assert.Equal({"ValisGisBaseGraphic", "V_1_HEKTAR", "1"}, xdata.Take(3).Select(Function(v) CStr(v.Value)).ToArray)
                 Assert.Contains(xdata, Function(v) v.Value.ToString = "CODE[C]:HEK01")

                 Assert.Single(model, Function(d) d.Dxf = "CIRCLE" AndAlso d.Layer = "VALIS_Insel")
                 Assert.Equal(2, paper.Where(Function(d) d.Dxf = "TEXT").Count)
                 Assert.Equal(2, model.Where(Function(d) d.Dxf = "TEXT" AndAlso d.Layer = "VALIS_Hoehen").Count)
                 Assert.Contains(model, Function(d) d.Dxf = "INSERT" AndAlso d.Layer = "VALIS_Punkte" AndAlso DirectCast(d.Ent, BlockReference).Name = "PKS01")
                 Assert.Contains(model, Function(d) d.Layer = "0" AndAlso d.Dxf = "TEXT")

                 Assert.Equal("40", Layer("VALIS_Flaeche").Description)
                 Dim paperVP As Viewport = paper(0).Ent
                 ' The data viewport freezes VALIS_Flaeche and VALIS_Leitung_Hoehen but not
                 ' VALIS_Insel or VALIS_Punkte. The paper viewport leaves VALIS_Flaeche visible.
                 Assert.True(dataVP.IsLayerFrozenInViewport(Layer("VALIS_Flaeche").ObjectId))
                 Assert.True(dataVP.IsLayerFrozenInViewport(Layer("VALIS_Leitung_Hoehen").ObjectId))
                 Assert.False(dataVP.IsLayerFrozenInViewport(Layer("VALIS_Insel").ObjectId))
                 Assert.False(dataVP.IsLayerFrozenInViewport(Layer("VALIS_Punkte").ObjectId))
                 Assert.False(paperVP.IsLayerFrozenInViewport(Layer("VALIS_Flaeche").ObjectId))
                 ' The base-geometry layer is frozen in both viewports, so its entities never show
                 ' in the layout.
                 Assert.True(dataVP.IsLayerFrozenInViewport(Layer("VALIS_GisBaseGeom_V_1_PUNKT_").ObjectId))
                 Assert.True(paperVP.IsLayerFrozenInViewport(Layer("VALIS_GisBaseGeom_V_1_PUNKT_").ObjectId))

                 ' Talstrasse's line has one height between two points without (-999): those lie at 0.
                 uc.COMB_01_DbSelect.SelectedIndex = 1
                 uc.TS01_CMD_QueryFromDB.PerformClick()
                 ' Only 3D polylines whose extents start at X = 5000 are kept. NotEmpty is checked
                 ' first because Assert.All passes on an empty list.
                 Dim talLines = DrawnEntities.Select(Function(d) d.Ent).OfType(Of Polyline3d).Where(Function(p) p.GeometricExtents.MinPoint.X = 5000).ToList
                 Assert.NotEmpty(talLines)
                 Assert.All(talLines, Sub(p) Assert.Equal({0.0, 250.3}, {p.GeometricExtents.MinPoint.Z, p.GeometricExtents.MaxPoint.Z}))
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub DrawGisOnly_CreatesTheBaseEntitiesAlone()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' After this toggle the draw must leave only base-geometry layers in model space.
                 ' NotEmpty guards against Assert.All passing on an empty list.
                 uc.TS01_GISy_CADn.PerformClick()
                 uc.TS01_CMD_QueryFromDB.PerformClick()
                 Dim model = DrawnEntities.Where(Function(d) d.Space = BlockTableRecord.ModelSpace).ToList
                 Assert.NotEmpty(model)
                 Assert.All(model, Sub(d) Assert.StartsWith("VALIS_GisBaseGeom_", d.Layer))
                 ClosePalette(uc)
             End Sub)
    End Sub

    ''' <summary>
    ''' Selects the table's node under "Graphiktypen", refreshes the grid and makes the row with the
    ''' given ID current. First throws if no row has that ID.
    ''' </summary>
    Private Sub SelectGridRow(ByVal uc As UC_ValisMain, ByVal table As String, ByVal id As Long)
        uc.TREE_02_ObjectTypes.SelectedNode = Node(uc, "Graphiktypen", table)
        uc.CMD_PlotViewGeomDetailsRefresh.PerformClick()
        Dim row As DataGridViewRow = uc.DGV_04_PlotViewGeomDetails.Rows.Cast(Of DataGridViewRow).First(Function(r) CLng(r.Cells("ID").Value) = id)
        uc.DGV_04_PlotViewGeomDetails.CurrentCell = row.Cells(0)
    End Sub

    <Fact>
    Public Sub DrawSelectedRow_DrawsThatRowAlone_SizedAtTheDrawScaleInModelSpaceAndInMillimetresInTheLayout()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 uc.TXT_03_PlotViewTables_DrawScale.Text = "500"
                 ' The new scale is applied by raising the box's lost-focus handler, as a user
                 ' leaving the field would.
                 Raise(uc.TXT_03_PlotViewTables_DrawScale, "OnLostFocus", EventArgs.Empty)
                 SelectGridRow(uc, "BESCH", 2)
                 uc.CMD_04_PlotViews_DRAWSingleEntity.PerformClick()

                 Dim model = DrawnEntities.Where(Function(d) d.Space = BlockTableRecord.ModelSpace).ToList
                 Assert.Equal({"INSERT", "TEXT", "TEXT"}, model.Select(Function(d) d.Dxf).ToArray)
                 Dim texts = model.Skip(1).Select(Function(d) DirectCast(d.Ent, DBText)).ToList
                 ' Text height in model space is 3.5 scaled by the draw scale: 3.5 × 500 / 1000 =
                 ' 1.75.
                 Assert.All(texts, Sub(t) Assert.Equal(3.5 * 500 / 1000, t.Height, 6))
                 Assert.All(texts, Sub(t) Assert.Equal(0.8, t.WidthFactor, 6))
                 ' Consecutive text lines are one line-space factor times the 1.75 height apart.
                 Assert.Equal(AppConstants.ValisDispRep_TextLineSpaceFactor * 1.75, texts(0).Position.DistanceTo(texts(1).Position), 6)
                 ' Per the conversion tested at the end of this class, 30 gon gives π/2 − 30·π/200
                 ' = 0.35π, about 1.0996 radians.
                 Assert.Equal(ValisEnvironmentContent.ValisRot_to_CadRotRad(30), texts(0).Rotation, 6)

                 SelectGridRow(uc, "BESCH", 3)
                 uc.CMD_04_PlotViews_DRAWSingleEntity.PerformClick()
                 Dim layoutTexts = DrawnEntities.Where(Function(d) d.Space <> BlockTableRecord.ModelSpace AndAlso d.Dxf = "TEXT").ToList
                 Assert.Equal(2, layoutTexts.Count)
                 ' Row 3 is drawn into the layout, where text keeps its 3.5 height unscaled.
                 Assert.All(layoutTexts, Sub(t) Assert.Equal(3.5, DirectCast(t.Ent, DBText).Height, 6))
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub SelectEntities_GridShowsTheXDataOfTheDrawnEntities()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 SelectGridRow(uc, "PUNKT", 3)
                 uc.CMD_04_PlotViews_DRAWSingleEntity.PerformClick()
                 uc.TS02_SelectEntity.PerformClick()

                 ' Both drawn entities of point 3 come back as selected objects. Each carries the
                 ' same XData-derived properties.
                 Dim selected As Object() = uc.PG_02_ObjectProperties.SelectedObjects
                 Assert.Equal(2, selected.Length)
                 For Each geom As Object In selected
                     Dim props = ComponentModel.TypeDescriptor.GetProperties(geom)
                     Assert.Equal("V_1_PUNKT", props("TableName").GetValue(geom))
                     ' Assert.Equal compares boxed values here, so ID must be an Integer and
                     ' MARKER_ROT a Double, not merely equal numbers.
                     Assert.Equal(3, props("ID").GetValue(geom))
                     Assert.Equal("PKS02", props("CODE").GetValue(geom))
                     Assert.Equal(45.0, props("MARKER_ROT").GetValue(geom))
                 Next
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub PlaFile_GivesTheTitleBlockAndDataViewWithLayerMasks_MissingFileOrBadLineIsReported()
        OnUI(Sub()
                 Dim pla As New ValisEnvironmentContent.EnvSettings_PLA("Rheinhafen")
                 ' The Rheinhafen PLA file yields two views, Kopf and Daten, in file order.
                 Assert.Equal({"Kopf", "Daten"}, pla.pViewItems.Select(Function(v) v.pAusschnittName).ToArray)
                 Dim daten = pla.pViewItems(1)
                 Assert.Equal({1000.0, 2000.0, 500.0}, {daten.pX, daten.pY, daten.pMaßstabsZahl})
                 Assert.Equal({46L, 2L}, daten.pLayerSettings.ToArray)

                 Dim before As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                 ' A missing PLA file gives an empty view list and an Err message, rather than an
                 ' exception.
                 Assert.Empty(New ValisEnvironmentContent.EnvSettings_PLA("NoSuchProject").pViewItems)
                 Dim missing As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                 Assert.True(missing > before)

                 Dim badFile As String = IO.Path.Combine(AppConstants.getValisSymbolFolder(), "BadLine.PLA")
                 IO.File.WriteAllLines(badFile, {"Kopf;0;0;1;841;594", "Daten;1000;2000;0;600;420"})
                 Try
                     ' Of the two lines only one becomes a view. The other is reported as an
                     ' error, which the newer Err id shows.
                     Assert.Single(New ValisEnvironmentContent.EnvSettings_PLA("BadLine").pViewItems)
                     Assert.True(TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err) > missing)
                 Finally
                     ' The file is removed even if an assert fails, so it does not stay in the
                     ' symbol folder for other tests.
                     IO.File.Delete(badFile)
                 End Try

                 ' With no project file the layout cannot be created. The error is shown as a
                 ' dialog, and nothing is drawn in model space.
                 Dim shown As List(Of String) = Dialogs(Sub() DwgConnect.drawGeom("NoSuchProject", New List(Of String) From {"V_1_PUNKT"}, True, "1000", True, "", False))
                 Assert.Contains(shown, Function(s) s.Contains("Error creating layout (Project: NoSuchProject"))
                 Assert.Empty(DrawnEntities.Where(Function(d) d.Space = BlockTableRecord.ModelSpace))
             End Sub)
    End Sub

    <Fact>
    Public Sub ValisRotation_GonClockwiseFromNorth_BecomesRadiansCounterClockwiseFromEast()
        ' The worked values fix the rule radians = π/2 − gon·π/200, taken into 0..2π: 0 gives π/2,
        ' 100 gives 0, 200 gives −π/2, which is 3π/2, and 50 gives π/4.
        Assert.Equal(Math.PI / 2, ValisEnvironmentContent.ValisRot_to_CadRotRad(0), 9)
        Assert.Equal(0.0, ValisEnvironmentContent.ValisRot_to_CadRotRad(100), 9)
        Assert.Equal(Math.PI * 3 / 2, ValisEnvironmentContent.ValisRot_to_CadRotRad(200), 9)
        Assert.Equal(Math.PI / 4, ValisEnvironmentContent.ValisRot_to_CadRotRad(50), 9)
    End Sub

End Class
