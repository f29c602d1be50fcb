Namespace TORTERIOTools
''' <summary>
''' Collects the messages of all parts of the plug-in and shows them on demand. Ids only grow, so a
''' caller can note MessagesLastID before a job and show only what the job added.
''' </summary>
Public Module TORTERIOMessaging

    ''' <summary>
    ''' Flags, so a filter of All takes in every type, and a message added as All passes every filter.
    ''' </summary>
    <Flags()> _
    Public Enum MsgTypes
        Undefined = 1
        Info = 2
        Err = 4
        All = 255
    End Enum

    Private Class MessageItem
        Friend ID As Long
        Friend MsgType As MsgTypes
        Friend Text As String
        Friend Excp As Exception
    End Class

    Private pMessages As New List(Of MessageItem)
    Private pLastID As Long = 0

    Public Sub MessageAdd2(ByVal strMsg As String, Optional ByVal msgExcp As Exception = Nothing, Optional ByVal msgType As MsgTypes = MsgTypes.Undefined, Optional ByVal msgShowNow As Boolean = False, Optional ByVal msgOwner As IWin32Window = Nothing)
        pLastID += 1
        pMessages.Add(New MessageItem With {.ID = pLastID, .MsgType = msgType, .Text = strMsg, .Excp = msgExcp})
        Debug.Print(msgType.ToString & ": " & strMsg)
        If msgShowNow Then MessagesShow(pLastID - 1, msgType, msgOwner, True, False)
    End Sub

    ''' <summary>
    ''' The id of the newest message that passes the type filter, 0 when there is none.
    ''' </summary>
    Public Function MessagesLastID(ByVal msgType As MsgTypes) As Long
        For i As Integer = pMessages.Count - 1 To 0 Step -1
            If (pMessages(i).MsgType And msgType) <> 0 Then Return pMessages(i).ID
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Shows the messages of that type added after FromID: one line each with type and text, and
    ''' the exception's message below it.
    ''' </summary>
    Public Sub MessagesShow(ByVal FromID As Long, ByVal msgType As MsgTypes, ByVal Owner As IWin32Window, ByVal Modal As Boolean, ByVal TopMost As Boolean)
        Dim sb As New System.Text.StringBuilder
        For Each m As MessageItem In pMessages
            If m.ID > FromID AndAlso (m.MsgType And msgType) <> 0 Then
                sb.AppendLine("[" & m.MsgType.ToString & "] " & m.Text)
                If m.Excp IsNot Nothing Then sb.AppendLine("    " & m.Excp.Message)
            End If
        Next
        If sb.Length = 0 Then sb.AppendLine("No messages.")

        Dim frm As New Form With {.Text = "Messages", .Size = New Size(640, 360), .TopMost = TopMost, .StartPosition = FormStartPosition.CenterScreen}
        frm.Controls.Add(New TextBox With {.Name = "TXT_Messages", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill, .Text = sb.ToString})
        If Modal Then
            frm.ShowDialog(Owner)
            frm.Dispose()
        Else
            frm.Show(Owner)
        End If
    End Sub

End Module
End Namespace
