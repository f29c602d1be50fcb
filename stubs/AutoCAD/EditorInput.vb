' Stand-in for AutoCAD's .NET API, namespace Autodesk.AutoCAD.EditorInput: written for this project from its
' callers. Messages go to standard output and to the command-line box of the palette window; a selection is
' answered as a user who typed ALL would answer it.
Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        [Error] = -5001
        Cancel = -5002
        None = 5000
        OK = 5100
    End Enum

    Public Class Editor
        Private ReadOnly pDoc As ApplicationServices.Document
        Friend ReadOnly pLog As New StringBuilder ' all text so far, for a command-line box opened later
        Friend Event Written As Action(Of String)

        Friend Sub New(doc As ApplicationServices.Document)
            pDoc = doc
        End Sub

        Public Sub WriteMessage(message As String)
            Console.Write(message)
            pLog.Append(message)
            RaiseEvent Written(message)
        End Sub

        Public Sub PostCommandPrompt()
            WriteMessage(vbLf & "Command: ")
        End Sub

        ''' <summary>
        ''' Every entity of model space and of the current layout that passes the filter, in the order appended;
        ''' a layout's own paper-space viewport cannot be selected. Nothing passing gives Error and no set.
        ''' </summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim prompt As String = If(options Is Nothing OrElse String.IsNullOrEmpty(options.MessageForAdding), "Select objects: ", options.MessageForAdding)
            WriteMessage(vbLf & prompt & "ALL" & vbLf)
            Dim db As DatabaseServices.Database = pDoc.Database
            Dim blocks As New List(Of DatabaseServices.BlockTableRecord) From {db.ModelSpaceBlock}
            Dim layoutBlock As DatabaseServices.BlockTableRecord = db.CurrentLayoutObject.pBlock
            If layoutBlock IsNot db.ModelSpaceBlock Then blocks.Add(layoutBlock)
            Dim ids As New List(Of DatabaseServices.ObjectId)
            For Each block As DatabaseServices.BlockTableRecord In blocks
                Dim viewportSeen As Boolean = False
                For Each ent As DatabaseServices.Entity In block.pEntities
                    If ent.IsErased Then Continue For
                    If TypeOf ent Is DatabaseServices.Viewport AndAlso Not viewportSeen Then
                        viewportSeen = True ' the first viewport is the layout's paper-space viewport
                        Continue For
                    End If
                    If filter Is Nothing OrElse filter.Passes(ent) Then ids.Add(ent.ObjectId)
                Next
            Next
            WriteMessage(ids.Count.ToString() & " found" & vbLf)
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids.ToArray()))
        End Function
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = ""
        Public Property AllowDuplicates As Boolean
        Public Property RejectObjectsOnLockedLayers As Boolean
    End Class

    ''' <summary>Group code 0 (DXF names, comma-separated, with * and ? wildcards) is the only one understood.</summary>
    Public Class SelectionFilter
        Private ReadOnly pValues As DatabaseServices.TypedValue()

        Public Sub New(values As DatabaseServices.TypedValue())
            pValues = If(values, {})
        End Sub

        Friend Function Passes(ent As DatabaseServices.Entity) As Boolean
            For Each tv As DatabaseServices.TypedValue In pValues
                If tv.TypeCode <> 0 Then Throw New NotSupportedException("selection filter group code " & tv.TypeCode.ToString() & " is not handled by the AutoCAD stand-in")
                Dim name As String = ent.pDxf.ToUpperInvariant()
                If Not CStr(tv.Value).Split(","c).Any(Function(p) name Like p.Trim().ToUpperInvariant()) Then Return False
            Next
            Return True
        End Function
    End Class

    Public Class PromptSelectionResult
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub

        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
    End Class

    Public Class SelectionSet
        Private ReadOnly pIds As DatabaseServices.ObjectId()

        Friend Sub New(ids As DatabaseServices.ObjectId())
            pIds = ids
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pIds.Length
            End Get
        End Property

        Public Function GetObjectIds() As DatabaseServices.ObjectId()
            Return CType(pIds.Clone(), DatabaseServices.ObjectId())
        End Function
    End Class

End Namespace
