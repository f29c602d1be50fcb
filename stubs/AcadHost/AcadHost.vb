' Host program standing in for AutoCAD itself, written for this project: it opens one new drawing, loads the
' plug-in named on its command line, runs the plug-in's CommandMethod, keeps the windows the command opened
' running until the last one closes, and then writes the drawing's contents to standard output. It draws nothing.
Module AcadHost

    <STAThread>
    Function Main(args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: AcadHost.exe <plug-in dll>")
            Return 2
        End If
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim plugInFolder As String = Path.GetDirectoryName(Path.GetFullPath(args(0)))
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, Function(sender, e) LoadBeside(plugInFolder, e.Name)
        Dim command As MethodInfo = FindCommand(Assembly.LoadFrom(Path.GetFullPath(args(0))))
        If command Is Nothing Then
            Console.Error.WriteLine("no method marked CommandMethod in " & args(0))
            Return 1
        End If

        Dim exitCode As Integer = 0
        doc.Editor.WriteMessage("Command: " & command.GetCustomAttribute(Of Autodesk.AutoCAD.Runtime.CommandMethodAttribute)().GlobalName & vbLf)
        Try
            ' A non-static command gets a fresh instance of its class for this one call, whereas
            ' AutoCAD keeps one instance of that class per document across calls.
            command.Invoke(If(command.IsStatic, Nothing, Activator.CreateInstance(command.DeclaringType, True)), Nothing)
        Catch ex As TargetInvocationException
            doc.Editor.WriteMessage("Error in the command: " & ex.InnerException.ToString() & vbLf)
            exitCode = 3
        End Try
        doc.Editor.PostCommandPrompt()

        ' AutoCAD keeps running after a command returns; here a modeless window the command opened
        ' would end with the process, so a message loop runs until no form is visible, checked
        ' every 250 ms.
        If AnyWindowShown() Then
            Using poll As New Timer With {.Interval = 250}
                AddHandler poll.Tick, Sub() If Not AnyWindowShown() Then Application.ExitThread()
                poll.Start()
                Application.Run()
            End Using
        End If
        Console.WriteLine()
        Console.Write(Listing(doc))
        Return exitCode
    End Function

    ''' <summary>What the plug-in brought along is found in its own folder, whatever version was asked for.</summary>
    Private Function LoadBeside(folder As String, name As String) As Assembly
        Dim file As String = Path.Combine(folder, New AssemblyName(name).Name & ".dll")
        Return If(IO.File.Exists(file), Assembly.LoadFrom(file), Nothing)
    End Function

    Private Function AnyWindowShown() As Boolean
        Return Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible)
    End Function

    Private Function FindCommand(plugIn As Assembly) As MethodInfo
        Dim types As Type()
        Try
            types = plugIn.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        Const all As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly
        ' Only the first method marked CommandMethod is run, in the order the types and methods
        ' are listed, while AutoCAD registers every such method as a command the user types by
        ' name.
        Return types.SelectMany(Function(t) t.GetMethods(all)).FirstOrDefault(Function(m) m.GetCustomAttribute(Of Autodesk.AutoCAD.Runtime.CommandMethodAttribute)() IsNot Nothing)
    End Function

    ''' <summary>Layouts, layers, then each block's entities in draw order (bottom first) with their XData.</summary>
    Private Function Listing(doc As Autodesk.AutoCAD.ApplicationServices.Document) As String
        Dim db As Database = doc.Database
        Dim out As New StringBuilder
        out.AppendLine("=== drawing " & doc.Name & " ===")
        Dim current As String = db.CurrentLayoutObject.LayoutName
        For Each lay In db.pLayouts.OrderBy(Function(l) l.TabOrder)
            out.AppendLine(String.Format("layout {0} tab={1}{2} device={3} media={4}", Q(lay.LayoutName), lay.TabOrder,
                If(lay.LayoutName = current, " current", ""), Q(lay.PlotConfigurationName), Q(lay.CanonicalMediaName)))
        Next

        Dim viewports As New List(Of Viewport)
        For Each block As BlockTableRecord In db.pBlocks.pRecords
            viewports.AddRange(block.pEntities.OfType(Of Viewport)().Where(Function(v) Not v.IsErased))
        Next
        For Each layer As LayerTableRecord In db.pLayers.pRecords.Where(Function(r) Not r.IsErased)
            Dim frozenIn As IEnumerable(Of String) = viewports.Where(Function(v) v.IsLayerFrozenInViewport(layer.ObjectId)).Select(Function(v) OwnerName(v.pOwner) & "#" & v.Number.ToString())
            out.AppendLine(String.Format("layer {0} color={1} plottable={2} description={3}{4}{5}{6}", Q(layer.Name), layer.Color.ColorIndex,
                If(layer.IsPlottable, "yes", "no"), Q(layer.Description), If(layer.IsOff, " off", ""), If(layer.IsFrozen, " frozen", ""),
                If(frozenIn.Any(), " frozen-in-viewports=" & String.Join(",", frozenIn), "")))
        Next

        Dim blocks As IEnumerable(Of BlockTableRecord) = db.pBlocks.pRecords.Cast(Of BlockTableRecord)().Where(Function(b) Not b.IsErased)
        For Each block As BlockTableRecord In blocks.Where(Function(b) Not b.IsLayout)
            out.AppendLine(String.Format("block {0} entities={1}", Q(block.Name), block.pEntities.Where(Function(e) Not e.IsErased).Count()))
        Next
        For Each block As BlockTableRecord In blocks.OrderBy(Function(b) If(b.pLayout Is Nothing, Integer.MaxValue, b.pLayout.TabOrder))
            For Each ent As Entity In block.pDrawOrder.Where(Function(e) Not e.IsErased)
                out.AppendLine(Describe(ent))
                For Each group As TypedValue() In ent.pXData
                    out.AppendLine("  xdata " & CStr(group(0).Value) & ": " & String.Join(" ", group.Skip(1).Select(Function(tv) tv.TypeCode.ToString() & "=" & V(tv.Value))))
                Next
            Next
        Next
        out.AppendLine("=== end ===")
        Return out.ToString()
    End Function

    Private Function OwnerName(owner As DBObject) As String
        Dim block As BlockTableRecord = DirectCast(owner, BlockTableRecord)
        Return If(block.pLayout Is Nothing, "block " & block.Name, block.pLayout.LayoutName)
    End Function

    Private Function Describe(ent As Entity) As String
        Dim s As New StringBuilder
        s.AppendFormat("{0} {1} owner={2} layer={3}", ent.Handle, ent.ObjectId.ObjectClass.DxfName, Q(OwnerName(ent.pOwner)), Q(ent.Layer))
        If ent.ColorIndex <> 256 Then s.Append(" color=" & ent.ColorIndex.ToString())
        If TypeOf ent Is BlockReference Then
            Dim br As BlockReference = DirectCast(ent, BlockReference)
            s.AppendFormat(" block={0} at={1} scale={2},{3},{4} rotation={5}", Q(br.Name), Pnt(br.Position), N(br.ScaleFactors.X), N(br.ScaleFactors.Y), N(br.ScaleFactors.Z), N(br.Rotation))
        ElseIf TypeOf ent Is Polyline Then
            Dim pl As Polyline = DirectCast(ent, Polyline)
            s.Append(If(pl.Closed, " closed", " open") & " vertices=" & String.Join(" ", pl.pVertices.Select(Function(v) Pnt(v.Point) & If(v.Bulge <> 0, "b" & N(v.Bulge), ""))))
            If pl.pVertices.Any(Function(v) v.StartWidth <> 0 OrElse v.EndWidth <> 0) Then s.Append(" widths=" & String.Join(" ", pl.pVertices.Select(Function(v) N(v.StartWidth) & "/" & N(v.EndWidth))))
        ElseIf TypeOf ent Is Polyline3d Then
            Dim p3 As Polyline3d = DirectCast(ent, Polyline3d)
            s.Append(If(p3.Closed, " closed", " open") & " vertices=" & String.Join(" ", p3.pVertices.Select(Function(p) Pnt(p))))
        ElseIf TypeOf ent Is Hatch Then
            Dim h As Hatch = DirectCast(ent, Hatch)
            s.Append(" pattern=" & Q(h.PatternName))
            For Each lp As Hatch.HatchLoop In h.pLoops
                s.Append(" loop(" & lp.LoopType.ToString().Replace(", ", "|") & ")=" & String.Join(" ", lp.Vertices.Select(Function(p) Pnt(p))))
            Next
        ElseIf TypeOf ent Is DBText Then
            Dim t As DBText = DirectCast(ent, DBText)
            s.AppendFormat(" at={0} height={1} widthfactor={2} rotation={3} text={4}", Pnt(t.Position), N(t.Height), N(t.WidthFactor), N(t.Rotation), Q(t.TextString))
        ElseIf TypeOf ent Is Circle Then
            Dim c As Circle = DirectCast(ent, Circle)
            s.AppendFormat(" center={0} radius={1}", Pnt(c.Center), N(c.Radius))
        ElseIf TypeOf ent Is Viewport Then
            Dim vp As Viewport = DirectCast(ent, Viewport)
            s.AppendFormat(" number={0}{1} center={2} size={3}x{4} viewcenter={5} scale={6}", vp.Number, If(vp.On, " on", " off"), Pnt(vp.CenterPoint), N(vp.Width), N(vp.Height), Pnt(vp.ViewCenter), N(vp.CustomScale))
        End If
        Return s.ToString()
    End Function

    Private Function N(d As Double) As String
        Return d.ToString("0.######", CultureInfo.InvariantCulture)
    End Function

    Private Function Pnt(pt As Point3d) As String
        Return "(" & N(pt.X) & "," & N(pt.Y) & "," & N(pt.Z) & ")"
    End Function

    Private Function Pnt(pt As Point2d) As String
        Return "(" & N(pt.X) & "," & N(pt.Y) & ")"
    End Function

    Private Function Q(text As String) As String
        Return """" & text & """"
    End Function

    Private Function V(value As Object) As String
        If TypeOf value Is String Then Return Q(CStr(value))
        If TypeOf value Is Double Then Return N(CDbl(value))
        Return Convert.ToString(value, CultureInfo.InvariantCulture)
    End Function

End Module
