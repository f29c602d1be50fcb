' A user control that lets the user pick a database version, lists its object-type and graphics
' tables in a tree, shows rows of one table in a grid, and sends table names and row IDs to
' DwgConnect.drawGeom for drawing. The version is chosen in a combo box whose items read "NAME
' [ID]". Several helpers parse the ID back out of that text and build the "V_<ID>_" table prefix,
' so every later step depends on that format. Panel states, draw scale, SQL templates and the
' ModelSpace/PaperSpace and GIS/CAD choices are kept in My.Settings and saved on each change. Most
' handlers note the last message ID before working and afterwards show only messages that were
' added.
Imports TORTERIO.HMap
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn
Imports HMapValis


Namespace HMap
Public Class UC_ValisMain

    Private Const createEEDfromRowData As Boolean = True
    ''' <summary>
    ''' Set by Load to the control being loaded and read through SharedInstance; it stays Nothing
    ''' until some instance has loaded.
    ''' </summary>
    Private Shared pSharedInstance As UC_ValisMain = Nothing
    ''' <summary>
    ''' Shared by all instances, so it stays False once any instance has finished Load. While True,
    ''' the list refresh collects its messages without popping them up.
    ''' </summary>
    Friend Shared pIsInitializing As Boolean = True

    ''' <summary>
    ''' Setting a panel checkbox raises its CheckedChanged handler only when the value actually
    ''' changes; that handler resizes the panel and saves the same setting back.
    ''' </summary>
    Private Sub UC_ValisMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CHK_01_PanVisible_DbSelect.Checked = My.Settings.UI_DbSelect_PanelMinimized
        CHK_03_PanVisible_DbConnectionDetails.Checked = My.Settings.UI_DbConnectionDetails_PanelMinimized
        CHK_04_PanVisible_AsciiConfigDetails.Checked = My.Settings.UI_AsciiConfigDetails_PanelMinimized

        ' Restores the last saved scale; the LostFocus handler writes edits back to this setting.
        TXT_03_PlotViewTables_DrawScale.Text = My.Settings.DRAW_ScaleTemp

        ' The setting values 0, 1 and 2 match TS01_ModelSpacePaperSpace_Click; any other value
        ' leaves the dropdown image as designed.
        Select Case My.Settings.QRY_Geom_ModelSpacePaperSpace
            Case 0
                TS01_ModelSpacePaperSpace.Image = TS01_MSy_PSn.Image
            Case 1
                TS01_ModelSpacePaperSpace.Image = TS01_MSn_PSy.Image
            Case 2
                TS01_ModelSpacePaperSpace.Image = TS01_MSy_PSy.Image
        End Select

        ' 0 shows the GIS-only image and makes drawGisOnly return True; 1 shows GIS plus CAD.
        Select Case My.Settings.QRY_Geom_GIS_CAD
            Case 0
                TS01_GIS_CAD.Image = TS01_GISy_CADn.Image
            Case 1
                TS01_GIS_CAD.Image = TS01_GISy_CADy.Image
        End Select

        ' The refresh below sets SelectedIndex, which raises COMB_01_DbSelect_SelectedIndexChanged
        ' and fills the tree, so Load fills both the version list and the tree.
        pSharedInstance = Me

        CMD_01_DbSelect_Refresh_Click(Nothing, Nothing)

        ' Cleared only after the first refresh, so messages from loading are logged but not shown.
        pIsInitializing = False

        Return
    End Sub


    ''' <summary>
    ''' Returns the instance stored by the most recent Load, or Nothing if none has loaded.
    ''' </summary>
    Public Shared ReadOnly Property SharedInstance() As UC_ValisMain
        Get
            Return pSharedInstance
        End Get
    End Property


#Region " Page 0 - Userselection, ascii-config "


    ''' <summary>
    ''' Checked means minimized: the panel shrinks to the caption label height plus 1 pixel,
    ''' otherwise it reaches 3 pixels below the SQL button. The state is saved at once, so the next
    ''' Load restores it.
    ''' </summary>
    Private Sub CHK_01_PanVisible_DbSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_01_PanVisible_DbSelect.CheckedChanged
        If CHK_01_PanVisible_DbSelect.Checked Then
            PAN_01_DbSelect.Height = L_01_DbSelect.Height + 1
        Else
            PAN_01_DbSelect.Height = CMD_01_DbSelect_SqlStatement.Top + CMD_01_DbSelect_SqlStatement.Height + 3
        End If
        My.Settings.UI_DbSelect_PanelMinimized = CHK_01_PanVisible_DbSelect.Checked
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' Same collapse rule as the version panel, using the connection-check button as the bottom
    ''' edge when expanded.
    ''' </summary>
    Private Sub CHK_03_PanVisible_DbConnectionDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_03_PanVisible_DbConnectionDetails.CheckedChanged
        If CHK_03_PanVisible_DbConnectionDetails.Checked Then
            PAN_03_DbConnectionDetails.Height = L_03_DbConnectionDetails.Height + 1
        Else
            PAN_03_DbConnectionDetails.Height = CMD_04_ConnectionCheck.Top + CMD_04_ConnectionCheck.Height + 3
        End If
        My.Settings.UI_DbConnectionDetails_PanelMinimized = CHK_03_PanVisible_DbConnectionDetails.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Same collapse rule, using the error-message button as the bottom edge when expanded.
    ''' </summary>
    Private Sub CHK_04_PanVisible_AsciiConfigDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_04_PanVisible_AsciiConfigDetails.CheckedChanged
        If CHK_04_PanVisible_AsciiConfigDetails.Checked Then
            PAN_04_AsciiConfigDetails.Height = L_04_AsciiConfigDetails.Height + 1
        Else
            PAN_04_AsciiConfigDetails.Height = CMD_04_ShowErrMsg.Top + CMD_04_ShowErrMsg.Height + 3
        End If
        My.Settings.UI_AsciiConfigDetails_PanelMinimized = CHK_04_PanVisible_AsciiConfigDetails.Checked
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' Handles both selection changes and the toolbar refresh. For "Main [12]", Split gives " Main
    ''' " and "12]", and removing "]" leaves "12", which is saved. Val returns 0 for non-numeric
    ''' text, so nothing is saved then, but the tree is still rebuilt.
    ''' </summary>
    Private Sub COMB_01_DbSelect_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles COMB_01_DbSelect.SelectedIndexChanged, TS01_CMD_Refresh.Click
        Dim versionId As Integer = -1
        If COMB_01_DbSelect.Text.Contains("[") Then
            versionId = CType(Val(COMB_01_DbSelect.Text.Split("["c)(1).Replace("]", "")), Integer)
            If versionId > 0 Then
                My.Settings.SQL_DbLastSelectedID = versionId
                My.Settings.Save()
            End If
        End If

        DbTreeRefresh()

        Return
    End Sub

    ''' <summary>
    ''' Each key release re-runs the version query and rebuilds the list, so filtering costs one
    ''' database round trip per keystroke.
    ''' </summary>
    Private Sub TXT_01_DbSelect_Filter_KeyUp(sender As Object, e As KeyEventArgs) Handles TXT_01_DbSelect_Filter.KeyUp
        CMD_01_DbSelect_Refresh_Click(Nothing, Nothing)
    End Sub

    Private Sub CMD_01_DbSelect_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_01_DbSelect_Refresh.Click
        ' Messages added after this ID are the ones this refresh produced.
        Dim loglast As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)

        Try
            COMB_01_DbSelect.SuspendLayout()
            COMB_01_DbSelect.Items.Clear()

            Dim FilterStr As String = TXT_01_DbSelect_Filter.Text.ToUpper
            Dim FilterStrExists As Boolean = Not String.IsNullOrWhiteSpace(FilterStr)
            ' The filter is matched with Like against the uppercased "NAME [ID]" text. Without *
            ' or ?, it is wrapped for a substring match with [ taken literally, so "abc" becomes
            ' "*ABC*" and "[2" becomes "*[[]2*". A # keeps its Like pattern meaning.
            If FilterStrExists AndAlso (Not FilterStr.Contains("*") AndAlso Not FilterStr.Contains("?")) Then FilterStr = "*" & FilterStr.Replace("[", "[[]") & "*"

            ' The user-editable query must return ID and NAME columns; "V_DATENBANK_TEMP" is the
            ' name passed for the result table.
            Dim dt As DataTable = DbConnect.getData(My.Settings.SQL_DbTablesQueryUser, False, False, "V_DATENBANK_TEMP")
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' An item index, not a version ID. It stays 0, so the first item is selected, when
                ' the saved ID is not among the filtered items.
                Dim versionIdLastSelected As Integer = 0
                ' ListIndex Versioned Combobox
                For Each dr As DataRow In dt.Rows
                    ' Val turns non-numeric ID text into 0.
                    Dim versionID As Integer = CType(Val(dr("ID").ToString), Integer)
                    Dim versionName As String = dr("NAME").ToString
                    Dim versionComb As String = versionName & " [" & CStr(versionID) & "]"

                    Dim addVersion As Boolean = True
                    If FilterStrExists Then
                        addVersion = versionComb.ToUpper Like FilterStr
                    End If

                    If addVersion Then
                        COMB_01_DbSelect.Items.Add(versionComb)
                        ' If two rows share the saved ID, the later one's index wins.
                        If My.Settings.SQL_DbLastSelectedID = versionID Then versionIdLastSelected = COMB_01_DbSelect.Items.Count - 1
                    End If
                Next
                ' Items.Clear reset SelectedIndex to -1, so any index set here is a change and
                ' raises SelectedIndexChanged, which saves the ID and calls DbTreeRefresh.
                If COMB_01_DbSelect.Items.Count > 0 Then COMB_01_DbSelect.SelectedIndex = versionIdLastSelected
            Else
                ' No items are added on an empty or missing result; only the combo text shows the
                ' placeholder.
                COMB_01_DbSelect.Text = "<no valid PlotViews found>"
            End If
        Catch ex As Exception
            ' Errors are logged rather than thrown, and ResumeLayout still runs in Finally.
            Call TORTERIOMessaging.MessageAdd2("Error getting PlotViews to SelectionList", ex, TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            COMB_01_DbSelect.ResumeLayout()
        End Try

        ' Outside Load, only messages newer than loglast are popped up; during Load they stay in
        ' the log.
        If Not pIsInitializing AndAlso loglast < TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All) Then
            Call TORTERIOMessaging.MessagesShow(loglast, TORTERIOMessaging.MsgTypes.All, Nothing, True, False)
        End If
        Return
    End Sub


    Private Sub CMD_01_DbSelect_SqlStatement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_01_DbSelect_SqlStatement.Click
        ' getNewSqlStatement returns the current user SQL unless the dialog ends with OK, so a
        ' cancel never triggers a save.
        Dim newSql As String = getNewSqlStatement(My.Settings.SQL_DbTablesQueryUser _
                                                , My.Settings.SQL_DbTablesQueryDefault _
                                                , My.Settings.SQL_QueryHelptext)
        ' A blank or unchanged statement is ignored; only a real change is saved and the list
        ' re-queried.
        If Not String.IsNullOrWhiteSpace(newSql) AndAlso newSql <> My.Settings.SQL_DbTablesQueryUser Then
            My.Settings.SQL_DbTablesQueryUser = newSql
            My.Settings.Save()

            CMD_01_DbSelect_Refresh_Click(Nothing, Nothing)
        End If

        Return
    End Sub


#End Region


    Private Sub CMD_04_ConnectionCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_04_ConnectionCheck.Click
        Dim loglast As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)
        ' Checks the connection with the values typed in the text boxes, not with saved settings.
        If DbConnect.connectionCheck(False, _
                                     TXT_UserName.Text, _
                                     TXT_UserPwd.Text, _
                                     TXT_IP.Text, _
                                     TXT_IPPort.Text, _
                                     TXT_IPSID.Text) Then
            ' Success is reported, and settings saved, only if the check logged no message; a True
            ' result that logged warnings skips the box and shows those messages below.
            If loglast = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All) Then
                MsgBox("Connection successfull")
                My.Settings.Save()
            End If
        End If
        If loglast < TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All) Then
            Call TORTERIOMessaging.MessagesShow(loglast, TORTERIOMessaging.MsgTypes.All, Nothing, True, False)
        End If
        Return
    End Sub


    ''' <summary>
    ''' Rebuilds the tree with two roots, "Objekttypen" and "Graphiktypen", from SQL templates whose
    ''' "&lt;ID&gt;" is replaced by the selected version number. The tree is cleared before any
    ''' query runs, so an exception leaves whatever nodes were already added. Errors are logged,
    ''' never thrown.
    ''' </summary>
    Friend Sub DbTreeRefresh()

        Try
            If Not String.IsNullOrWhiteSpace(COMB_01_DbSelect.Text) Then

                TREE_02_ObjectTypes.SuspendLayout()
                TREE_02_ObjectTypes.Nodes.Clear()

                ' The field-definition table is fetched once and passed to every ValisObject built
                ' below.
                Dim sqlOD As String = My.Settings.SQL_DbTable_ObjectDataFields.Replace("<ID>", getVersionNumber)
                Dim dtOD As DataTable = DbConnect.getData(sqlOD, False, False, "OBJEKTTYPFIELD")

                ' Version prefix of the real table names; it is learned from the first object row
                ' and later cut from the graphics table names.
                Dim tableNamePrefixVers As String = ""

                Dim mainnodeObjektTypes As TreeNode = TREE_02_ObjectTypes.Nodes.Add("Objekttypen")
                mainnodeObjektTypes.Checked = True

                Dim sql As String = My.Settings.SQL_DbTables_Objects_QueryUser.Replace("<ID>", getVersionNumber)
                Dim dt As DataTable = DbConnect.getData(sql, False, False, "V_xx_OBJEKTTYP_TEMP")
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                    For Each dr As DataRow In dt.Rows

                        Dim tableName As String = dr("NAME").ToString
                        Dim nodePlotViewTable As TreeNode = mainnodeObjektTypes.Nodes.Add(tableName)
                        ' The ValisObject in Tag is what NodeMouseClick shows in the property
                        ' grid; only object-type nodes carry one.
                        nodePlotViewTable.Tag = New ValisObject(dr, dtOD)

                        ' tableNamePrefixVers is not given in database we get it from actual tablename in database
                        If String.IsNullOrWhiteSpace(tableNamePrefixVers) Then
                            ' The prefix is learned only when the NAME_V field-name setting is
                            ' non-empty. NAME_V "V_12_ROAD" and NAME "ROAD" give Left with length
                            ' 9 - 4 = 5, which is "V_12_". Once that value is non-blank, later
                            ' rows skip this step.
                            If Not String.IsNullOrEmpty(My.Settings.SQL_QueryFieldName_NAME_V) Then

                                tableNamePrefixVers = dr("NAME_V").ToString
                                tableNamePrefixVers = Microsoft.VisualBasic.Left(tableNamePrefixVers, tableNamePrefixVers.Length - tableName.Length)

                            End If
                        End If

                    Next
                Else
                    ' Placeholder text begins with "<", which TS01_CMD_QueryFromDB_Click uses to
                    ' skip it.
                    Dim nodeEmpty As TreeNode = mainnodeObjektTypes.Nodes.Add("<no valid PlotViewTables found>")
                    nodeEmpty.Checked = False
                End If

                Dim mainnodeGrphTypes As TreeNode = TREE_02_ObjectTypes.Nodes.Add("Graphiktypen")
                mainnodeGrphTypes.Checked = True

                Dim sqlGT As String = My.Settings.SQL_DbTables_Graphics_QueryUser.Replace("<ID>", getVersionNumber)
                Dim dtGT As DataTable = DbConnect.getData(sqlGT, False, False, "V_xx_GRAPHICS_TEMP")
                If dtGT IsNot Nothing AndAlso dtGT.Rows.Count > 0 Then

                    For Each dr As DataRow In dtGT.Rows
                        ' Mid starting at prefix length + 1 drops the prefix; with an empty
                        ' prefix, Mid from 1 keeps the whole TABLE_NAME.
                        Dim tableName As String = Mid(dr("TABLE_NAME").ToString, tableNamePrefixVers.Length + 1)
                        mainnodeGrphTypes.Nodes.Add(tableName)
                    Next
                Else
                    Dim nodeEmpty As TreeNode = mainnodeGrphTypes.Nodes.Add("<no valid GraphicTables found>")
                    nodeEmpty.Checked = False
                End If

            Else
                ' Blank combo text is logged as an error, and the tree is left as it was.
                TORTERIOMessaging.MessageAdd2("Error getting PlotViewTables to TreeView ... not PlotView selected (or loaded)", Nothing, TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd2("Error getting PlotViewTables to CheckedListBox", ex, TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            TREE_02_ObjectTypes.ResumeLayout()
        End Try

        Return
    End Sub


    Private Sub TS01_CMD_QueryFromDB_Click(sender As Object, e As EventArgs) Handles TS01_CMD_QueryFromDB.Click
        Dim loglast As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)
        ' HMap events are switched off during drawing and restored afterwards through the same
        ' property.
        Dim eventsEnabledOld As Boolean = Me.HMapEventsEnabled
        Me.HMapEventsEnabled = False

        ' Every child of every root node is collected, but for the "<no valid ...>" placeholders.
        ' The Checked state is not read.
        If TREE_02_ObjectTypes.Nodes.Count > 0 Then
            Try
                Dim TableNames As New List(Of String)
                For Each NodeTypes As TreeNode In TREE_02_ObjectTypes.Nodes
                    For Each NodeDetails As TreeNode In NodeTypes.Nodes
                        If NodeDetails.Text.StartsWith("<") Then Continue For
                        ' Füge im Cache zum Table(mit Versionsnummer Prefix) hinzu .. wenn noch nicht vorhanden
                        If Not TableNames.Contains(Me.getVersionPrefix & NodeDetails.Text) Then TableNames.Add(Me.getVersionPrefix & NodeDetails.Text)
                    Next
                Next

                ' Every table name carries the "V_<ID>_" prefix. An empty ID string is passed
                ' here, while the single-entity draw passes a comma list.
                Call DwgConnect.drawGeom(getProjName(), TableNames, True, Me.ScaleCodeStr, True, "", Me.drawGisOnly)
                ' Resetting loglast after a draw that did not throw means the messages drawGeom
                ' logged are not popped up; only the Catch or Else message can trigger the view.
                loglast = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)

            Catch ex As Exception
                Call TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknown Error in PlotViews-DRAW", ex, TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End Try
        Else
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd2("No Table(s) checked/activated in PlotViews", Nothing, TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End If

        ' set events status before function call
        Me.HMapEventsEnabled = eventsEnabledOld

        If loglast < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All) Then
            Call TORTERIOTools.TORTERIOMessaging.MessagesShow(loglast, TORTERIOMessaging.MsgTypes.All, Nothing, True, True)
        End If
        Return
    End Sub


    ''' <summary>
    ''' The combo lists only the type name of the clicked node's Tag. Roots and graphics nodes have
    ''' no Tag, so they clear the property grid.
    ''' </summary>
    Private Sub TREE_02_ObjectTypes_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TREE_02_ObjectTypes.NodeMouseClick
        COMB_02_SelectedObjects.Items.Clear()
        If e.Node IsNot Nothing AndAlso e.Node.Tag IsNot Nothing Then
            COMB_02_SelectedObjects.Items.Add(e.Node.Tag.GetType.Name)
            COMB_02_SelectedObjects.SelectedIndex = 0
            PG_02_ObjectProperties.SelectedObject = e.Node.Tag
        Else
            PG_02_ObjectProperties.SelectedObject = Nothing
        End If
        Return
    End Sub


    ''' <summary>
    ''' Returns the text after the first "[" with every "]" removed, untrimmed and unchecked. Text
    ''' without "[" gives a one-element array, so index 1 throws; every caller that reaches this
    ''' runs inside a Try.
    ''' </summary>
    Private Function getVersionNumber() As String
        Return COMB_01_DbSelect.Text.Split("["c)(1).Replace("]", "")
    End Function

    ''' <summary>
    ''' "Main [12]" gives "V_12_", which has to match the prefix of the table names in the database.
    ''' </summary>
    Private Function getVersionPrefix() As String
        Return "V_" & getVersionNumber() & "_"
    End Function

    ''' <summary>
    ''' "Main [12]" gives "Main"; text without "[" gives an empty name.
    ''' </summary>
    Private Function getProjName() As String
        Dim projName As String = ""
        If COMB_01_DbSelect.Text.Contains("[") Then projName = COMB_01_DbSelect.Text.Split("[".ToCharArray)(0).Trim
        Return projName
    End Function

    ''' <summary>
    ''' True only for setting 0, the GIS-only menu item.
    ''' </summary>
    Private Function drawGisOnly() As Boolean
        Return My.Settings.QRY_Geom_GIS_CAD = 0
    End Function

    Private Sub CMD_PlotViewTables_SqlStatement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PlotViewTables_SqlStatement.Click
        ' Same edit-save-refresh flow as the version query, but for the object-type query. The
        ' refresh goes through the button handler so that its messages are shown.
        Dim newSql As String = getNewSqlStatement(My.Settings.SQL_DbTables_Objects_QueryUser _
                                                , My.Settings.SQL_DbTables_Objects_QueryDefault _
                                                , My.Settings.SQL_PlotViewTablesQueryHelptext)
        If Not String.IsNullOrWhiteSpace(newSql) AndAlso newSql <> My.Settings.SQL_DbTables_Objects_QueryUser Then
            My.Settings.SQL_DbTables_Objects_QueryUser = newSql
            My.Settings.Save()

            CMD_PlotViewTablesRefresh_Click(Nothing, Nothing)
        End If

        Return
    End Sub


    ''' <summary>
    ''' Unlike the refresh triggered by selecting a version, this path shows the messages that
    ''' DbTreeRefresh added.
    ''' </summary>
    Private Sub CMD_PlotViewTablesRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PlotViewTablesRefresh.Click
        Dim loglast As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)
        DbTreeRefresh()
        If loglast < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All) Then
            Call TORTERIOTools.TORTERIOMessaging.MessagesShow(loglast, TORTERIOMessaging.MsgTypes.All, Nothing, True, False)
        End If
        Return
    End Sub

    Private Sub CMD_PlotViewGeomDetailsRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PlotViewGeomDetailsRefresh.Click
        Dim loglast As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)

        ' Only a selected leaf is accepted; the two roots have children and are rejected.
        If TREE_02_ObjectTypes.SelectedNode IsNot Nothing _
        AndAlso TREE_02_ObjectTypes.SelectedNode.Nodes.Count = 0 Then

            Try
                DGV_04_PlotViewGeomDetails.ClearSelection()

                Dim tableName As String = Me.getVersionPrefix & TREE_02_ObjectTypes.SelectedNode.Text

                ' The node text with the version prefix in front, as the tables are named, replaces "<TABLENAME>".
                Dim sqlTableQry As String = My.Settings.SQL_TableQueryUser.Replace("<TABLENAME>", tableName)
                ' Tag records which prefixed table the grid rows came from, and the single-entity
                ' draw reads it. It is updated only when fillDGV reports success.
                If DbConnect.fillDGV(sqlTableQry, DGV_04_PlotViewGeomDetails, tableName) Then
                    DGV_04_PlotViewGeomDetails.Tag = tableName
                Else
                End If

            Catch ex As Exception
                Call TORTERIOMessaging.MessageAdd2("Error getting Geometry Details from selected item in PlotViews", ex, TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End Try
        Else
            Call TORTERIOMessaging.MessageAdd2("No Table selected in PlotViews", Nothing, TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End If

        If loglast < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All) Then
            Call TORTERIOTools.TORTERIOMessaging.MessagesShow(loglast, TORTERIOMessaging.MsgTypes.All, Nothing, True, False)
        End If
        Return
    End Sub

    ''' <summary>
    ''' Reads the saved setting, not the text box, so an edited scale takes effect only after
    ''' LostFocus has saved it.
    ''' </summary>
    Private ReadOnly Property ScaleCodeStr As String
        Get
            Return My.Settings.DRAW_ScaleTemp
        End Get
    End Property


    ''' <summary>
    ''' Draws only the grid rows the user selected, from the table named in the grid's Tag.
    ''' </summary>
    Private Sub CMD_04_PlotViews_DRAWSingleEntity_Click(sender As Object, e As EventArgs) Handles CMD_04_PlotViews_DRAWSingleEntity.Click
        Dim loglast As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)
        Dim eventsEnabledOld As Boolean = Me.HMapEventsEnabled
        Me.HMapEventsEnabled = False

        ' Requires a table name in Tag and at least one selected row; otherwise only a message is
        ' logged.
        If DGV_04_PlotViewGeomDetails.Tag IsNot Nothing _
        AndAlso Not String.IsNullOrWhiteSpace(DGV_04_PlotViewGeomDetails.Tag.ToString) _
        AndAlso DGV_04_PlotViewGeomDetails.Rows.Count > 0 _
        AndAlso DGV_04_PlotViewGeomDetails.SelectedRows.Count > 0 Then

            Try
                Dim TableNames As New List(Of String)
                TableNames.Add(DGV_04_PlotViewGeomDetails.Tag.ToString)

                ' Selected rows with ID 5 and 9 build ",5,9", and stripping the first comma gives
                ' "5,9". The order follows the SelectedRows collection.
                Dim ids As String = ""
                For Each dgvr As DataGridViewRow In DGV_04_PlotViewGeomDetails.SelectedRows
                    ' Assumes the grid is bound to DataRowView items; any other item makes
                    ' DirectCast throw, which the Catch logs.
                    Dim dr As DataRow = DirectCast(dgvr.DataBoundItem, DataRowView).Row
                    Dim id As String = dr("ID").ToString
                    ids &= "," & id
                Next
                If ids.StartsWith(",") Then ids = Mid(ids, 2)

                Call DwgConnect.drawGeom(getProjName(), TableNames, True, Me.ScaleCodeStr, True, ids, drawGisOnly)
                ' Same reset as in the full draw: a draw that did not throw pops up none of its
                ' own messages.
                loglast = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)

            Catch ex As Exception
                Call TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknown Error in PlotViews-DRAW", ex, TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End Try
        Else
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd2("No Table(s) checked/activated in PlotViews", Nothing, TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End If

        ' set events status before function call
        Me.HMapEventsEnabled = eventsEnabledOld

        If loglast < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All) Then
            Call TORTERIOTools.TORTERIOMessaging.MessagesShow(loglast, TORTERIOMessaging.MsgTypes.All, Nothing, True, False)
        End If
        Return
    End Sub

    ''' <summary>
    ''' The getter is True if either running instance has events enabled, and False when neither
    ''' instance exists. The setter writes the same value to every instance that exists.
    ''' </summary>
    Friend Property HMapEventsEnabled As Boolean
        Get
            Dim res As Boolean = False
            If TORTERIOAcDocED.RunningInstance IsNot Nothing Then res = TORTERIOAcDocED.RunningInstance.EnableEvents
            If TORTERIOAcDocDB.RunningInstance IsNot Nothing Then res = res Or TORTERIOAcDocDB.RunningInstance.EnableEvents
            Return res
        End Get
        Set(value As Boolean)
            If TORTERIOAcDocED.RunningInstance IsNot Nothing Then TORTERIOAcDocED.RunningInstance.EnableEvents = value
            If TORTERIOAcDocDB.RunningInstance IsNot Nothing Then TORTERIOAcDocDB.RunningInstance.EnableEvents = value
        End Set
    End Property

    ''' <summary>
    ''' Opens F_SqlStatement modally with the user, default and help texts. It returns the edited
    ''' user SQL only on OK, otherwise the input unchanged, and disposes the dialog before
    ''' returning.
    ''' </summary>
    Private Function getNewSqlStatement(ByVal SqlStrUser As String _
                                      , ByVal SqlStrDefault As String _
                                      , ByVal SqlStrHelptext As String) As String
        Dim newSqlStatment As String = SqlStrUser

        Dim sqlstat As New F_SqlStatement

        sqlstat.SQLStatementUser = SqlStrUser
        sqlstat.SQLStatementDefault = SqlStrDefault
        sqlstat.SQLStatementHelpText = SqlStrHelptext

        If sqlstat.ShowDialog = Windows.Forms.DialogResult.OK Then
            newSqlStatment = sqlstat.SQLStatementUser
        End If

        sqlstat.Dispose()

        Return newSqlStatment
    End Function

    ''' <summary>
    ''' Copies a node's check state to its direct children. Each child change raises AfterCheck
    ''' again, so the state cascades through the whole subtree, and the inequality test skips
    ''' children already in that state.
    ''' </summary>
    Private Sub TREE_03_PlotViews_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If e.Node IsNot Nothing AndAlso e.Node.Nodes.Count > 0 Then
            Dim isChecked As Boolean = e.Node.Checked
            For Each nch As TreeNode In e.Node.Nodes
                If nch.Checked <> isChecked Then nch.Checked = isChecked
            Next
        End If

        Return
    End Sub

    ''' <summary>
    ''' Blank text is not saved, so the previous scale stays in effect.
    ''' </summary>
    Private Sub TXT_03_PlotViewTables_DrawScale_LostFocus(sender As System.Object, e As System.EventArgs) Handles TXT_03_PlotViewTables_DrawScale.LostFocus
        If Not String.IsNullOrWhiteSpace(TXT_03_PlotViewTables_DrawScale.Text) Then
            My.Settings.DRAW_ScaleTemp = TXT_03_PlotViewTables_DrawScale.Text
            My.Settings.Save()
        End If
    End Sub

    Private Sub CMD_11_OpenConfigDialog_Click(sender As System.Object, e As System.EventArgs) Handles CMD_11_OpenConfigDialog.Click
        ' The checkbox decides whether the environment setup is forced to reset.
        Dim forceReset As Boolean = Me.CHK_11_OpenConfigDialog_ForceReset.Checked

        ValisEnvironmentContent.initEnvironment(forceReset, True, True)

        Return
    End Sub

    Private Sub CMD_04_ShowErrMsg_Click(sender As System.Object, e As System.EventArgs) Handles CMD_04_ShowErrMsg.Click
        ' Starting from ID 0 instead of a noted ID shows the log from its beginning rather than
        ' only recent entries.
        Call TORTERIOMessaging.MessagesShow(0, TORTERIOMessaging.MsgTypes.All, Nothing, True, False)
        Return
    End Sub


    Private Sub CMD_ImportSqlFiles_Click(sender As Object, e As EventArgs) Handles CMD_ImportSqlFiles.Click
        DbConnect.importSQLs()
    End Sub

    ''' <summary>
    ''' One handler for the three menu items. It compares item names and saves the same 0, 1 or 2
    ''' codes that Load reads, then copies the clicked item's image to the dropdown.
    ''' </summary>
    Private Sub TS01_ModelSpacePaperSpace_Click(sender As Object, e As EventArgs) Handles TS01_MSy_PSn.Click, TS01_MSn_PSy.Click, TS01_MSy_PSy.Click
        Dim tstiClick As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

        Select Case tstiClick.Name
            Case TS01_MSy_PSn.Name
                My.Settings.QRY_Geom_ModelSpacePaperSpace = 0
            Case TS01_MSn_PSy.Name
                My.Settings.QRY_Geom_ModelSpacePaperSpace = 1
            Case TS01_MSy_PSy.Name
                My.Settings.QRY_Geom_ModelSpacePaperSpace = 2
        End Select

        My.Settings.Save()

        TS01_ModelSpacePaperSpace.Image = tstiClick.Image
        Return
    End Sub

    ''' <summary>
    ''' Saves the same 0 and 1 codes that Load and drawGisOnly read, then copies the clicked item's
    ''' image to the dropdown.
    ''' </summary>
    Private Sub TS01_GIS_CAD_Click(sender As Object, e As EventArgs) Handles TS01_GISy_CADn.Click, TS01_GISy_CADy.Click
        Dim tstiClick As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

        Select Case tstiClick.Name
            Case TS01_GISy_CADn.Name
                My.Settings.QRY_Geom_GIS_CAD = 0
            Case TS01_GISy_CADy.Name
                My.Settings.QRY_Geom_GIS_CAD = 1
        End Select

        My.Settings.Save()

        TS01_GIS_CAD.Image = tstiClick.Image

        Return
    End Sub


    ''' <summary>
    ''' Clears the grid first, so a Nothing selection leaves it empty; otherwise all selected
    ''' CADGeom objects are shown together as a multi-selection.
    ''' </summary>
    Private Sub TS02_SelectEntity_Click(sender As Object, e As EventArgs) Handles TS02_SelectEntity.Click
        PG_02_ObjectProperties.SelectedObject = Nothing
        Dim ents As List(Of CADGeom) = DwgConnect.getSelection(True)
        If ents IsNot Nothing Then PG_02_ObjectProperties.SelectedObjects = ents.ToArray
    End Sub


    ''' <summary>
    ''' Adds one message and then shows every message since loglast, so each click opens the message
    ''' view with at least that entry.
    ''' </summary>
    Private Sub TS01_CMD_SaveToDB_Click(sender As Object, e As EventArgs) Handles TS01_CMD_SaveToDB.Click
        Dim loglast As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)

        TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknown Error sync to Valis-DB", Nothing, TORTERIOMessaging.MsgTypes.All, False, Nothing)

        Call TORTERIOTools.TORTERIOMessaging.MessagesShow(loglast, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False)
    End Sub
End Class
End Namespace
