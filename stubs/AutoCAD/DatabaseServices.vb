' Stand-in for AutoCAD's .NET API, namespace Autodesk.AutoCAD.DatabaseServices (drawing database, objects, symbol
' tables, transactions, layouts): written for this project from its callers. The drawing lives in memory; there is
' no DWG reader or writer. Objects join the drawing when a table, block or layout takes them; while a transaction
' is open they belong to the innermost one, and it removes them again when it ends without Commit.
Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Structure Handle
        Friend Sub New(value As Long)
            Me.Value = value
        End Sub

        Public ReadOnly Property Value As Long

        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Structure ObjectId
        Friend ReadOnly Target As DBObject

        Friend Sub New(target As DBObject)
            Me.Target = target
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property

        ''' <summary>Not null, and the object is still in a drawing that is not disposed (erased objects stay valid).</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Target IsNot Nothing AndAlso Target.pDb IsNot Nothing AndAlso Not Target.pDb.pDisposed
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return Target IsNot Nothing AndAlso Target.pErased
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(If(Target Is Nothing, 0, Target.pHandle))
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return If(Target Is Nothing, Nothing, Target.pDb)
            End Get
        End Property

        Public ReadOnly Property ObjectClass As Runtime.RXClass
            Get
                If Target Is Nothing Then Return Nothing
                ' The class name is "AcDb" plus the .NET type name, which matches AutoCAD for
                ' Circle or Hatch but gives AcDbDBText for DBText and AcDbPolyline3d for
                ' Polyline3d, where AutoCAD has AcDbText and AcDb3dPolyline.
                Return New Runtime.RXClass(Target.pDxf, "AcDb" & Target.GetType().Name)
            End Get
        End Property

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target Is b.Target
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target IsNot b.Target
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso DirectCast(obj, ObjectId).Target Is Target
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(Target Is Nothing, 0, Target.GetHashCode())
        End Function

        Public Overrides Function ToString() As String
            Return "(" & Handle.ToString() & ")"
        End Function
    End Structure

    Public Structure TypedValue
        Public Sub New(typeCode As Short, value As Object)
            Me.TypeCode = typeCode
            Me.Value = value
        End Sub

        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
    End Structure

    Public NotInheritable Class ResultBuffer
        Implements IEnumerable(Of TypedValue), IDisposable

        Private ReadOnly pValues As New List(Of TypedValue)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray values As TypedValue())
            pValues.AddRange(values)
        End Sub

        Public Sub Add(value As TypedValue)
            pValues.Add(value)
        End Sub

        Public Function AsArray() As TypedValue()
            Return pValues.ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return pValues.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pValues.GetEnumerator()
        End Function

        ''' <summary>
        ''' There is nothing to free here; AutoCAD's ResultBuffer releases its native buffer on
        ''' Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ObjectIdCollection
        Inherits Collection(Of ObjectId)
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ids As ObjectId())
            MyBase.New(New List(Of ObjectId)(ids))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class DBObject
        Implements IDisposable

        Friend ReadOnly pDxf As String
        Friend pDb As Database
        Friend pHandle As Long
        Friend pOwner As DBObject
        Friend pErased As Boolean
        Friend pTrans As Transaction ' the open transaction it was added in
        Friend pXData As New List(Of TypedValue()) ' one group per application, its 1001 name first
        Private pDisposed As Boolean

        Friend Sub New(dxfName As String)
            pDxf = dxfName
        End Sub

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(pDb Is Nothing, Nothing, New ObjectId(Me))
            End Get
        End Property

        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return If(pOwner Is Nothing, Nothing, pOwner.ObjectId)
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return pDb
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(pHandle)
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return pErased
            End Get
        End Property

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return pDisposed
            End Get
        End Property

        ''' <summary>All groups, or Nothing. Setting replaces only the groups of the application names in the buffer.</summary>
        Public Property XData As ResultBuffer
            Get
                If pXData.Count = 0 Then Return Nothing
                Return New ResultBuffer(pXData.SelectMany(Function(g) g).ToArray())
            End Get
            Set(value As ResultBuffer)
                Dim groups As New List(Of List(Of TypedValue))
                For Each tv As TypedValue In value
                    If tv.TypeCode = 1001 Then
                        groups.Add(New List(Of TypedValue) From {tv})
                    ElseIf groups.Count = 0 Then
                        Throw New Runtime.Exception("eBadDxfSequence: XData must start with an application name (1001)")
                    Else
                        groups(groups.Count - 1).Add(tv)
                    End If
                Next
                Dim apps As RegAppTable = HomeDb().pRegApps
                For Each g As List(Of TypedValue) In groups
                    If Not apps.Has(CStr(g(0).Value)) Then Throw New Runtime.Exception("eRegappIdNotFound: application name '" & CStr(g(0).Value) & "' is not in the RegApp table")
                Next
                For Each g As List(Of TypedValue) In groups
                    Dim i As Integer = pXData.FindIndex(Function(x) String.Equals(CStr(x(0).Value), CStr(g(0).Value), StringComparison.OrdinalIgnoreCase))
                    If g.Count = 1 Then ' a name alone removes that application's group
                        If i >= 0 Then pXData.RemoveAt(i)
                    ElseIf i >= 0 Then
                        pXData(i) = g.ToArray()
                    Else
                        pXData.Add(g.ToArray())
                    End If
                Next
            End Set
        End Property

        Public Sub [Erase]()
            RequireDb()
            pErased = True
        End Sub

        ''' <summary>An object of a drawing stays in it (only its wrapper would close in AutoCAD); a free one is dropped.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If pDb Is Nothing Then pDisposed = True
        End Sub

        ''' <summary>A copy that belongs to no drawing.</summary>
        Public Overridable Function Clone() As Object
            Dim c As DBObject = DirectCast(MemberwiseClone(), DBObject)
            c.pDb = Nothing
            c.pHandle = 0
            c.pOwner = Nothing
            c.pErased = False
            c.pTrans = Nothing
            c.pXData = New List(Of TypedValue())(pXData) ' groups are replaced, never changed in place
            Return c
        End Function

        ''' <summary>Its drawing, or for a free object the active document's (AutoCAD's working database).</summary>
        Friend Function HomeDb() As Database
            Return If(pDb, ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database)
        End Function

        Friend Sub RequireDb()
            If pDb Is Nothing Then Throw New Runtime.Exception("eNotInDatabase: the object is not in a drawing")
        End Sub

        ''' <summary>Called on the owner when a transaction takes a child out again.</summary>
        Friend Overridable Sub RemoveChild(child As DBObject)
        End Sub
    End Class

    Public Class Database
        Implements IDisposable

        Friend pDisposed As Boolean
        Private pNextHandle As Long = 1
        Friend pBlocks As BlockTable
        Friend pLayers As LayerTable
        Friend pRegApps As RegAppTable
        Friend ReadOnly pLayouts As New List(Of Layout)
        Friend pCurrentLayout As String = "Model"

        ''' <summary>buildDefaultDrawing False leaves it empty, to be filled by ReadDwgFile.</summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            ' noDocument is not used; in AutoCAD it decides whether the new database is tied to
            ' the current document.
            TransactionManager = New TransactionManager(Me)
            If buildDefaultDrawing Then BuildDefault()
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return If(pBlocks Is Nothing, Nothing, pBlocks.ObjectId)
            End Get
        End Property

        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return If(pLayers Is Nothing, Nothing, pLayers.ObjectId)
            End Get
        End Property

        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return If(pRegApps Is Nothing, Nothing, pRegApps.ObjectId)
            End Get
        End Property

        ''' <summary>The file must exist; what is read is an empty drawing, as there is no DWG reader.</summary>
        Public Sub ReadDwgFile(fileName As String, fileSharing As FileShare, allowCPConversion As Boolean, password As String)
            If Not File.Exists(fileName) Then Throw New Runtime.Exception("eFileNotFound: " & fileName)
            BuildDefault()
        End Sub

        ''' <summary>Defines (or redefines) block blockName as a copy of the source drawing's model space.</summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            ' preserveSourceDatabase is not read and the source drawing is never changed, while
            ' AutoCAD may leave the source unusable when it is False.
            Dim block As BlockTableRecord = DirectCast(pBlocks.Find(blockName), BlockTableRecord)
            If block Is Nothing Then
                block = New BlockTableRecord With {.Name = blockName}
                pBlocks.Add(block)
            Else
                block.pEntities.ForEach(Sub(e) e.pErased = True)
            End If
            For Each ent As Entity In dataBase.ModelSpaceBlock.pEntities.Where(Function(e) Not e.pErased)
                Dim copy As Entity = DirectCast(ent.Clone(), Entity)
                ' Only entities are copied, not layers: a copy whose layer name is missing here
                ' goes on layer "0" (an entity on "Walls" lands on "0" when this drawing has no
                ' "Walls"), while AutoCAD's Insert brings the source's layers along.
                copy.pLayerId = If(pLayers.Find(ent.Layer), pLayers.Find("0")).ObjectId
                block.AppendEntity(copy)
            Next
            Return block.ObjectId
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            pDisposed = True
        End Sub

        Private Sub BuildDefault()
            pLayouts.Clear()
            pCurrentLayout = "Model"
            pBlocks = New BlockTable()
            Attach(pBlocks, Nothing)
            pLayers = New LayerTable()
            Attach(pLayers, Nothing)
            pRegApps = New RegAppTable()
            Attach(pRegApps, Nothing)
            Dim model As New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace}
            pBlocks.Add(model)
            pBlocks.Add(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace})
            AddLayout("Model", model)
            pLayers.Add(New LayerTableRecord With {.Name = "0"})
            pRegApps.Add(New RegAppTableRecord With {.Name = "ACAD"})
        End Sub

        Friend ReadOnly Property ModelSpaceBlock As BlockTableRecord
            Get
                Return DirectCast(pBlocks.Find(BlockTableRecord.ModelSpace), BlockTableRecord)
            End Get
        End Property

        Friend Function FindLayout(name As String) As Layout
            Return pLayouts.FirstOrDefault(Function(l) String.Equals(l.LayoutName, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The current layout; Model when the one set has gone again (its transaction was not committed).</summary>
        Friend ReadOnly Property CurrentLayoutObject As Layout
            Get
                Return If(FindLayout(pCurrentLayout), FindLayout("Model"))
            End Get
        End Property

        Friend Function AddLayout(name As String, block As BlockTableRecord) As Layout
            Dim lay As New Layout(name, block, pLayouts.Count)
            Attach(lay, Nothing)
            pLayouts.Add(lay)
            block.pLayout = lay
            Return lay
        End Function

        ''' <summary>Takes an object into the drawing: a new handle, its owner, and the innermost open transaction.</summary>
        Friend Sub Attach(obj As DBObject, owner As DBObject)
            If obj.pDb IsNot Nothing Then Throw New Runtime.Exception("eAlreadyInDb: the object is already in a drawing")
            If pDisposed Then Throw New Runtime.Exception("eWasErased: the drawing is disposed")
            obj.pDb = Me
            obj.pHandle = pNextHandle
            pNextHandle += 1
            obj.pOwner = owner
            obj.pTrans = TransactionManager.Top
            If obj.pTrans IsNot Nothing Then obj.pTrans.pAdded.Add(obj)
        End Sub

        ''' <summary>Takes an object out of the drawing again (a transaction ended without Commit).</summary>
        Friend Sub Detach(obj As DBObject)
            If obj.pOwner IsNot Nothing Then obj.pOwner.RemoveChild(obj)
            Dim lay As Layout = TryCast(obj, Layout)
            If lay IsNot Nothing Then
                pLayouts.Remove(lay)
                If lay.pBlock.pLayout Is lay Then lay.pBlock.pLayout = Nothing
            End If
            obj.pDb = Nothing
            obj.pOwner = Nothing
            obj.pTrans = Nothing
        End Sub
    End Class

    Public Class TransactionManager
        Friend ReadOnly pOpen As New List(Of Transaction) ' innermost last
        Private ReadOnly pDb As Database

        Friend Sub New(db As Database)
            pDb = db
        End Sub

        Friend ReadOnly Property Top As Transaction
            Get
                Return If(pOpen.Count = 0, Nothing, pOpen(pOpen.Count - 1))
            End Get
        End Property

        Public Function StartTransaction() As Transaction
            If pDb.pDisposed Then Throw New Runtime.Exception("eWasErased: the drawing is disposed")
            Dim t As New Transaction(Me)
            pOpen.Add(t)
            Return t
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If Top Is Nothing Then Throw New Runtime.Exception("eNoActiveTransactions")
            Top.AddNewlyCreatedDBObject(obj, add)
        End Sub
    End Class

    Public Class Transaction
        Implements IDisposable

        Friend ReadOnly pAdded As New List(Of DBObject)
        Private pEnded As Boolean

        Friend Sub New(manager As TransactionManager)
            TransactionManager = manager
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If pEnded Then Throw New Runtime.Exception("eNoActiveTransactions: the transaction has ended")
            If id.IsNull Then Throw New Runtime.Exception("eNullObjectId")
            If Not id.IsValid Then Throw New Runtime.Exception("eWasErased: the object is no longer in a drawing")
            If id.IsErased AndAlso Not openErased Then Throw New Runtime.Exception("eWasErased")
            ' The open mode is neither checked nor recorded, so an object opened ForRead can be
            ' changed freely, whereas AutoCAD throws eNotOpenForWrite when a read-only object is
            ' modified.
            Return id.Target
        End Function

        ''' <summary>
        ''' The object must already be in the drawing, which gave it to the innermost open transaction when it took
        ''' it in (see Database.Attach), so there is nothing left to record.
        ''' </summary>
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then obj.RequireDb()
        End Sub

        ''' <summary>Keeps what was added; inside an enclosing open transaction that one takes it over.</summary>
        Public Sub Commit()
            If pEnded Then Throw New Runtime.Exception("eNoActiveTransactions: the transaction has ended")
            Dim open As List(Of Transaction) = TransactionManager.pOpen
            Dim i As Integer = open.IndexOf(Me)
            Dim outer As Transaction = If(i > 0, open(i - 1), Nothing)
            For Each obj As DBObject In pAdded
                obj.pTrans = outer
            Next
            If outer IsNot Nothing Then outer.pAdded.AddRange(pAdded)
            Finish()
        End Sub

        ''' <summary>Takes what was added in it out of the drawing again, newest first.</summary>
        Public Sub Abort()
            ' Only objects added in this transaction are taken out; changes to objects that were
            ' already there, such as Erase, new XData or layer properties, stay, whereas AutoCAD's
            ' abort undoes every change made to objects opened in the transaction.
            If pEnded Then Return
            For i As Integer = pAdded.Count - 1 To 0 Step -1
                If pAdded(i).pDb IsNot Nothing AndAlso pAdded(i).pTrans Is Me Then pAdded(i).pDb.Detach(pAdded(i))
            Next
            Finish()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Abort()
        End Sub

        Private Sub Finish()
            pAdded.Clear()
            TransactionManager.pOpen.Remove(Me)
            pEnded = True
        End Sub
    End Class

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable

        Friend ReadOnly pRecords As New List(Of SymbolTableRecord)

        Friend Sub New()
            MyBase.New("TABLE")
        End Sub

        Friend Function Find(name As String) As SymbolTableRecord
            Return pRecords.FirstOrDefault(Function(r) Not r.pErased AndAlso String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim rec As SymbolTableRecord = Find(name)
                If rec Is Nothing Then Throw New Runtime.Exception("eKeyNotFound: " & name)
                Return rec.ObjectId
            End Get
        End Property

        Public Function Add(record As SymbolTableRecord) As ObjectId
            RequireDb()
            If String.IsNullOrEmpty(record.Name) Then Throw New Runtime.Exception("eInvalidInput: a record needs a name")
            If Has(record.Name) Then Throw New Runtime.Exception("eDuplicateRecordName: " & record.Name)
            pDb.Attach(record, Me)
            pRecords.Add(record)
            Return record.ObjectId
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pRecords.Where(Function(r) Not r.pErased).Select(Function(r) r.ObjectId).ToList().GetEnumerator()
        End Function

        Friend Overrides Sub RemoveChild(child As DBObject)
            pRecords.Remove(TryCast(child, SymbolTableRecord))
        End Sub
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject

        Friend Sub New(dxfName As String)
            MyBase.New(dxfName)
        End Sub

        Public Property Name As String = ""
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord

        Public Sub New()
            MyBase.New("APPID")
        End Sub
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord

        Public Sub New()
            MyBase.New("LAYER")
        End Sub

        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Public Property Description As String = ""
        Public Property IsPlottable As Boolean = True
        Public Property IsOff As Boolean
        Public Property IsFrozen As Boolean
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable

        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Friend ReadOnly pEntities As New List(Of Entity) ' in the order appended
        Friend ReadOnly pDrawOrder As New List(Of Entity) ' bottom first
        Friend pLayout As Layout
        Private pSortTable As DrawOrderTable

        Public Sub New()
            MyBase.New("BLOCK_RECORD")
        End Sub

        ''' <summary>An entity without a layer goes on layer "0", as AutoCAD's database defaults do.</summary>
        Public Function AppendEntity(ent As Entity) As ObjectId
            RequireDb()
            pDb.Attach(ent, Me)
            If ent.pLayerId.IsNull Then ent.pLayerId = pDb.pLayers.Find("0").ObjectId
            pEntities.Add(ent)
            pDrawOrder.Add(ent)
            Return ent.ObjectId
        End Function

        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith(ModelSpace, StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith(PaperSpace, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public ReadOnly Property LayoutId As ObjectId
            Get
                Return If(pLayout Is Nothing, Nothing, pLayout.ObjectId)
            End Get
        End Property

        ''' <summary>Made when first asked for (and then belongs to the open transaction, like anything the drawing adds).</summary>
        Public ReadOnly Property DrawOrderTableId As ObjectId
            Get
                RequireDb()
                If pSortTable Is Nothing OrElse pSortTable.pDb Is Nothing Then
                    pSortTable = New DrawOrderTable()
                    pDb.Attach(pSortTable, Me)
                End If
                Return pSortTable.ObjectId
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pEntities.Where(Function(e) Not e.pErased).Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function

        Friend Overrides Sub RemoveChild(child As DBObject)
            Dim ent As Entity = TryCast(child, Entity)
            pEntities.Remove(ent)
            pDrawOrder.Remove(ent)
        End Sub
    End Class

    Public Class DrawOrderTable
        Inherits DBObject

        Friend Sub New()
            MyBase.New("SORTENTSTABLE")
        End Sub

        ''' <summary>Puts the entities under all others of the block, keeping their order among themselves.</summary>
        Public Sub MoveToBottom(ids As ObjectIdCollection)
            Dim block As BlockTableRecord = DirectCast(pOwner, BlockTableRecord)
            Dim moving As New List(Of Entity)
            For Each id As ObjectId In ids
                Dim ent As Entity = TryCast(id.Target, Entity)
                If ent Is Nothing OrElse ent.pOwner IsNot block Then Throw New Runtime.Exception("eInvalidInput: " & id.ToString() & " is not an entity of this block")
                moving.Add(ent)
            Next
            block.pDrawOrder.RemoveAll(Function(e) moving.Contains(e))
            block.pDrawOrder.InsertRange(0, moving)
        End Sub
    End Class

    Public Class PlotSettings
        Inherits DBObject

        Friend pDevice As String = ""
        Friend pMedia As String = ""

        Friend Sub New(dxfName As String)
            MyBase.New(dxfName)
        End Sub

        Public ReadOnly Property PlotConfigurationName As String
            Get
                Return pDevice
            End Get
        End Property

        Public ReadOnly Property CanonicalMediaName As String
            Get
                Return pMedia
            End Get
        End Property
    End Class

    Public NotInheritable Class PlotSettingsValidator
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Current As PlotSettingsValidator = New PlotSettingsValidator()

        ''' <summary>Recorded as given: there are no plotters here to check the names against.</summary>
        Public Sub SetPlotConfigurationName(plotSet As PlotSettings, plotDeviceName As String, mediaName As String)
            plotSet.pDevice = plotDeviceName
            If mediaName IsNot Nothing Then plotSet.pMedia = mediaName
        End Sub
    End Class

    Public Class Layout
        Inherits PlotSettings

        Friend ReadOnly pBlock As BlockTableRecord

        Friend Sub New(name As String, block As BlockTableRecord, tabOrder As Integer)
            MyBase.New("LAYOUT")
            LayoutName = name
            pBlock = block
            Me.TabOrder = tabOrder
        End Sub

        Public ReadOnly Property LayoutName As String
        Public ReadOnly Property TabOrder As Integer

        Public ReadOnly Property BlockTableRecordId As ObjectId
            Get
                Return pBlock.ObjectId
            End Get
        End Property
    End Class

    ''' <summary>Works on the active document's drawing.</summary>
    Public NotInheritable Class LayoutManager
        Private ReadOnly pDb As Database

        Private Sub New(db As Database)
            pDb = db
        End Sub

        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return New LayoutManager(ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database)
            End Get
        End Property

        Public Property CurrentLayout As String
            Get
                Return pDb.CurrentLayoutObject.LayoutName
            End Get
            Set(value As String)
                Dim lay As Layout = pDb.FindLayout(value)
                If lay Is Nothing Then Throw New Runtime.Exception("eKeyNotFound: layout " & value)
                ' Only the stored name changes and block names stay as made, whereas AutoCAD
                ' renames paper-space blocks so that the current paper layout's block is always
                ' *Paper_Space.
                pDb.pCurrentLayout = lay.LayoutName
            End Set
        End Property

        ''' <summary>A new layout whose block holds its paper-space viewport as the first entity.</summary>
        Public Function CreateLayout(name As String) As ObjectId
            If pDb.FindLayout(name) IsNot Nothing Then Throw New Runtime.Exception("eDuplicateKey: layout " & name)
            ' the first layout takes *Paper_Space while that has none; later ones get *Paper_Space0, 1, ...
            Dim block As BlockTableRecord = DirectCast(pDb.pBlocks.Find(BlockTableRecord.PaperSpace), BlockTableRecord)
            If block Is Nothing OrElse block.pLayout IsNot Nothing Then
                Dim n As Integer = 0
                While pDb.pBlocks.Has(BlockTableRecord.PaperSpace & n.ToString())
                    n += 1
                End While
                block = New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace & n.ToString()}
                pDb.pBlocks.Add(block)
            End If
            Dim lay As Layout = pDb.AddLayout(name, block)
            Dim paperViewport As New Viewport()
            paperViewport.On = True
            ' The viewport exists as soon as the layout does; in AutoCAD a new layout gets its
            ' paper-space viewport only when it is first made current or initialized.
            block.AppendEntity(paperViewport)
            Return lay.ObjectId
        End Function

        Public Function LayoutExists(name As String) As Boolean
            Return pDb.FindLayout(name) IsNot Nothing
        End Function

        Public Function GetLayoutId(name As String) As ObjectId
            Dim lay As Layout = pDb.FindLayout(name)
            Return If(lay Is Nothing, Nothing, lay.ObjectId)
        End Function
    End Class

End Namespace
