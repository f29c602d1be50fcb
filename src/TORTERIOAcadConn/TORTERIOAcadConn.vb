Namespace TORTERIOAcadConn

''' <summary>
''' Talks to the AutoCAD application: focus, command line and prompt.
''' </summary>
Public Class TORTERIOAcConn

    ''' <summary>
    ''' Gives keyboard focus to the drawing view, so that the next input goes to AutoCAD rather than
    ''' to a window of the plug-in.
    ''' </summary>
    Public Shared Sub AcSetFocusApp()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
    End Sub

    Public Shared Sub AcSendCommandPrompt()
        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' With no drawing open there is no active document, and the call becomes a no-op instead
        ' of failing.
        If AcadDoc IsNot Nothing Then AcadDoc.Editor.PostCommandPrompt()
    End Sub

    ''' <summary>
    ''' The message goes to the command line of the active document, and the fresh prompt is posted
    ''' after it so that it appears below the text. Debug output is handled on its own, so it still
    ''' works when no drawing is open.
    ''' </summary>
    Public Shared Sub AcSendMessage(ByVal Message As String, ByVal NewLineBefore As Boolean, ByVal PostCommandPrompt As Boolean, ByVal DebugPrint As Boolean)
        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If AcadDoc IsNot Nothing Then
            ' WriteMessage adds no line break, so NewLineBefore set to True turns "Done" into vbLf
            ' & "Done". This starts the text on its own line instead of after the current prompt.
            AcadDoc.Editor.WriteMessage(If(NewLineBefore, vbLf, "") & Message)
            If PostCommandPrompt Then AcadDoc.Editor.PostCommandPrompt()
        End If
        ' Debug.Print is only compiled into debug builds, so release builds drop this output.
        If DebugPrint Then Debug.Print(Message)
    End Sub

End Class

''' <summary>
''' Switch for the plug-in's editor events. The plug-in registers none, so RunningInstance stays Nothing.
''' </summary>
Public Class TORTERIOAcDocED
    Private Shared pRunningInstance As TORTERIOAcDocED = Nothing

    Public Shared ReadOnly Property RunningInstance As TORTERIOAcDocED
        Get
            Return pRunningInstance
        End Get
    End Property

    ''' <summary>
    ''' Instance setting that defaults to True. Because RunningInstance can be Nothing, callers must
    ''' check it before reading or setting this.
    ''' </summary>
    Public Property EnableEvents As Boolean = True
End Class

''' <summary>
''' Switch for the plug-in's database events. The plug-in registers none, so RunningInstance stays Nothing.
''' </summary>
Public Class TORTERIOAcDocDB
    Private Shared pRunningInstance As TORTERIOAcDocDB = Nothing

    Public Shared ReadOnly Property RunningInstance As TORTERIOAcDocDB
        Get
            Return pRunningInstance
        End Get
    End Property

    ''' <summary>
    ''' Same rule as the editor switch: reach it through RunningInstance only after checking that
    ''' for Nothing.
    ''' </summary>
    Public Property EnableEvents As Boolean = True
End Class

''' <summary>
''' Drawing helpers: model space, layers, selection and block references.
''' </summary>
Public Class TORTERIOAcTools

    ''' <summary>
    ''' The block table is only read, and only the model space record is opened in Mode. Pass
    ''' ForWrite when entities will be appended, for example as DestBlock for BlockRefInsert. Both
    ''' objects belong to TrAct and are only usable while it is open.
    ''' </summary>
    Public Shared Function getModelSpace(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByVal Mode As Autodesk.AutoCAD.DatabaseServices.OpenMode) As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
        Dim BlkTab As Autodesk.AutoCAD.DatabaseServices.BlockTable = TrAct.GetObject(AcadDocDB.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        Return TrAct.GetObject(BlkTab(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Mode)
    End Function

    ''' <summary>
    ''' Returns the existing layer of that name unchanged, else creates it. LineWeight -1,
    ''' Transparency 0 and an empty LineTypeName keep AutoCAD's layer defaults, which is all any
    ''' caller asks for.
    ''' </summary>
    Public Shared Function createLayer(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByVal LayerName As String, ByVal ColorIndex As Short, ByVal LineWeight As Integer, ByVal Transparency As Integer, ByVal LineTypeName As String, ByVal IsPlottable As Boolean, ByVal IsOn As Boolean, ByVal IsFrozen As Boolean) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' The table is opened ForWrite even when the layer exists, because Add below needs write
        ' access. An existing layer keeps its own colour and flags.
        Dim LayTab As Autodesk.AutoCAD.DatabaseServices.LayerTable = TrAct.GetObject(AcadDocDB.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
        If LayTab.Has(LayerName) Then Return LayTab(LayerName)

        Dim LayRec As New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
        LayRec.Name = LayerName
        ' ColorIndex is an AutoCAD Color Index; for example 1 gives red and 7 gives white or black
        ' depending on the background.
        LayRec.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, ColorIndex)
        LayRec.IsPlottable = IsPlottable
        ' The record stores the inverse flag, so IsOn True becomes IsOff False.
        LayRec.IsOff = Not IsOn
        LayRec.IsFrozen = IsFrozen
        Dim Ret As Autodesk.AutoCAD.DatabaseServices.ObjectId = LayTab.Add(LayRec)
        ' Must follow Add. It registers the new record with TrAct, so it is committed or discarded
        ' together with the transaction.
        TrAct.AddNewlyCreatedDBObject(LayRec, True)
        Return Ret
    End Function

    ''' <summary>
    ''' Prompts with PromptText and filters by DXF name ("*" for all). Nothing when nothing was
    ''' selected.
    ''' </summary>
    Public Shared Function getSelectionSet(ByVal AcEditor As Autodesk.AutoCAD.EditorInput.Editor, ByVal DxfTypeFilter As String, ByVal RejectObjectsOnLockedLayers As Boolean, ByVal AllowDuplicates As Boolean, ByVal PromptText As String) As Autodesk.AutoCAD.EditorInput.SelectionSet
        Dim SelOpts As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions
        SelOpts.MessageForAdding = PromptText
        SelOpts.RejectObjectsOnLockedLayers = RejectObjectsOnLockedLayers
        SelOpts.AllowDuplicates = AllowDuplicates
        ' DXF group code 0 filters on entity type. "*" matches everything, "INSERT" matches block
        ' references, and a comma list such as "LINE,ARC" matches several types.
        Dim SelFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter({New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, DxfTypeFilter)})

        Dim SelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = AcEditor.GetSelection(SelOpts, SelFilter)
        ' Cancel, error and empty selections all give Nothing, so callers must test the result
        ' before enumerating it.
        If SelRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return SelRes.Value
        Return Nothing
    End Function

    ''' <summary>
    ''' BlockNameOrFile is a block name or the full name of a DWG file. A definition the drawing
    ''' lacks is read from that file and named after it. Failures are reported with ErrMsgType and
    ''' give ObjectId.Null.
    ''' </summary>
    Public Shared Function BlockRefInsert(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef DestBlock As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByVal BlockNameOrFile As String, ByVal InsPnt As Autodesk.AutoCAD.Geometry.Point3d, ByVal LayerID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal BlockScale As Autodesk.AutoCAD.Geometry.Scale3d, ByVal Rotation As Double, ByVal LoadMissingDefinition As Boolean, ByVal ErrMsgType As TORTERIOTools.TORTERIOMessaging.MsgTypes) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Ret As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        Try
            Dim AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database = DestBlock.Database
            Dim BlockName As String = BlockNameOrFile
            ' The extension test ignores case. "Blocks\Pump.DWG" counts as a file and gives the
            ' block name "Pump".
            Dim IsFile As Boolean = BlockNameOrFile.ToUpper.EndsWith(".DWG")
            If IsFile Then BlockName = IO.Path.GetFileNameWithoutExtension(BlockNameOrFile)

            Dim BlkTab As Autodesk.AutoCAD.DatabaseServices.BlockTable = TrAct.GetObject(AcadDocDB.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim BlkDefID As Autodesk.AutoCAD.DatabaseServices.ObjectId
            ' A definition already in the drawing wins even when a file is given, so a changed
            ' file is not read again.
            If BlkTab.Has(BlockName) Then
                BlkDefID = BlkTab(BlockName)
            ElseIf IsFile AndAlso LoadMissingDefinition Then
                ' The arguments create an empty database that is not tied to an open document,
                ' used only as the source for the file's contents.
                Using SrcDB As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
                    SrcDB.ReadDwgFile(BlockNameOrFile, IO.FileShare.Read, True, "")
                    ' Copies the file's drawing into this database as a block definition named
                    ' BlockName and returns its id. SrcDB is disposed when the Using block ends.
                    BlkDefID = AcadDocDB.Insert(BlockName, SrcDB, True)
                End Using
            Else
                ' Reached for an unknown block name, or for a missing file block when
                ' LoadMissingDefinition is False. The throw sends control to the shared error path
                ' below.
                Throw New Exception("Block definition '" & BlockName & "' not found")
            End If

            Dim BlkRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(InsPnt, BlkDefID)
            BlkRef.ScaleFactors = BlockScale
            BlkRef.Rotation = Rotation
            ' An invalid id, such as ObjectId.Null, leaves the reference on whatever layer the new
            ' entity gets by default.
            If LayerID.IsValid Then BlkRef.LayerId = LayerID
            ' DestBlock must already be open ForWrite. AppendEntity adds the reference to it, and
            ' the next line lets TrAct own the new object.
            Ret = DestBlock.AppendEntity(BlkRef)
            TrAct.AddNewlyCreatedDBObject(BlkRef, True)
        Catch ex As Exception
            ' Every failure, including an unreadable DWG or a missing definition, is reported with
            ' the caller's message type. The caller then only sees ObjectId.Null.
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error inserting block '" & BlockNameOrFile & "'", ex, ErrMsgType, False, Nothing)
            Ret = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        End Try
        Return Ret
    End Function

End Class

''' <summary>
''' Layouts and their plot settings.
''' </summary>
Public Class TORTERIOAcLayout

    ''' <summary>
    ''' Creates the layout, or with ReuseExisting takes the existing one, and sets its plot device
    ''' and paper. ObjectId.Null and a message on failure.
    ''' </summary>
    Public Shared Function createLayout(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByVal LayoutName As String, ByVal PlotDevice As String, ByVal MediaName As String, ByVal SetCurrent As Boolean, ByVal ReuseExisting As Boolean) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Ret As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        Try
            ' Unlike the helpers above, this method runs and commits its own transaction, so
            ' callers pass no transaction.
            Using TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = AcadDocDB.TransactionManager.StartTransaction
                Dim LayMgr As Autodesk.AutoCAD.DatabaseServices.LayoutManager = Autodesk.AutoCAD.DatabaseServices.LayoutManager.Current
                ' A new name is always created. An existing name is reused only with
                ' ReuseExisting; otherwise it raises the error that reaches the message below.
                If Not LayMgr.LayoutExists(LayoutName) Then
                    Ret = LayMgr.CreateLayout(LayoutName)
                ElseIf ReuseExisting Then
                    Ret = LayMgr.GetLayoutId(LayoutName)
                Else
                    Throw New Exception("Layout exists already")
                End If

                ' The layout must be open ForWrite before the validator can change its plot
                ' settings.
                Dim LayoutR As Autodesk.AutoCAD.DatabaseServices.Layout = TrAct.GetObject(Ret, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                ' An unknown device or media name makes the validator throw, which skips the
                ' Commit below.
                Autodesk.AutoCAD.DatabaseServices.PlotSettingsValidator.Current.SetPlotConfigurationName(LayoutR, PlotDevice, MediaName)
                If SetCurrent Then LayMgr.CurrentLayout = LayoutName
                ' Without Commit, disposing the transaction aborts the plot setting changes made
                ' through it.
                TrAct.Commit()
            End Using
        Catch ex As Exception
            ' The message type here is always Err, whereas BlockRefInsert lets the caller choose
            ' it.
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating layout '" & LayoutName & "'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            Ret = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        End Try
        Return Ret
    End Function

End Class

End Namespace
