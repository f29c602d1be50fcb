''' <summary>
''' The palette's jobs, clicked through as a user would.
''' </summary>
Public Class PaletteTests

    ''' <summary>
    ''' xUnit builds a new instance for every test method, so this constructor gives each test
    ''' default settings and a new empty drawing. State that a test changes, such as the saved
    ''' project selection, only carries over within that same test.
    ''' </summary>
    Public Sub New()
        FreshStart()
    End Sub

    Private Function Projects(ByVal uc As UC_ValisMain) As String()
        ' Returns the project combo box's entries in display order. Cast(Of String) throws if any
        ' item is not a string, so the comparisons below also check the item type.
        Return uc.COMB_01_DbSelect.Items.Cast(Of String).ToArray
    End Function

    <Fact>
    Public Sub Start_CommandOpensPaletteListingTheProjects()
        ' OnUI runs the body on the shared UI thread inside an outer Dialogs call, which closes
        ' any window the body leaves open.
        OnUI(Sub()
                 Dim cmd As New HMapCommands
                 cmd.HMapValisShow()
                 ' The command shows the shared palette instance rather than a new one, so the
                 ' test reads it back through SharedInstance instead of OpenPalette.
                 Dim uc As UC_ValisMain = UC_ValisMain.SharedInstance
                 Assert.True(uc.Visible)
                 ' Each entry is the project name followed by its ID in brackets; these are the
                 ' two rows the default project query returns.
                 Assert.Equal({"Rheinhafen [1]", "Talstrasse [2]"}, Projects(uc))
                 ' This palette was not opened by OpenPalette, so its own hosting form is closed
                 ' here.
                 uc.FindForm.Close()
             End Sub)
    End Sub

    <Fact>
    Public Sub ConnectionCheck_SucceedsWithTheDefaultsAndFailsWithAWrongPassword()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' With no answer function, every window the click opens is closed, and its
                 ' caption and text come back as list entries.
                 Dim ok As List(Of String) = Dialogs(Sub() uc.CMD_04_ConnectionCheck.PerformClick())
                 Assert.Contains(ok, Function(s) s.Contains("Connection successful"))
                 Assert.Contains(ok, Function(s) s.Contains("Connection successfull"))

                 ' The check reads the password box at click time, so changing it is enough to
                 ' make the next connection attempt fail.
                 uc.TXT_UserPwd.Text = "wrong"
                 Dim failed As List(Of String) = Dialogs(Sub() uc.CMD_04_ConnectionCheck.PerformClick())
                 Assert.DoesNotContain(failed, Function(s) s.Contains("Connection successful"))
                 Assert.Contains(failed, Function(s) s.Contains("[Err] Connection failed") AndAlso s.Contains("password authentication failed"))
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub ProjectList_FiltersByPatternOrSubstringAndBringsBackTheLastSelected()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' Choosing the second project and closing the palette must store the choice,
                 ' because the reopened palette below shows it again.
                 uc.COMB_01_DbSelect.SelectedIndex = 1
                 ClosePalette(uc)

                 uc = OpenPalette()
                 Assert.Equal("Talstrasse [2]", uc.COMB_01_DbSelect.Text)
                 ' A filter without wildcards matches anywhere in the name, so "hafen" finds
                 ' "Rheinhafen [1]".
                 uc.TXT_01_DbSelect_Filter.Text = "hafen"
                 uc.CMD_01_DbSelect_Refresh.PerformClick()
                 Assert.Equal({"Rheinhafen [1]"}, Projects(uc))
                 ' With wildcards the filter is a pattern: ? matches one character and * matches
                 ' any run. The lowercase "t" still matches "Talstrasse", so the match ignores
                 ' case.
                 uc.TXT_01_DbSelect_Filter.Text = "t?lstr*"
                 uc.CMD_01_DbSelect_Refresh.PerformClick()
                 Assert.Equal({"Talstrasse [2]"}, Projects(uc))
                 ' A pattern is matched against the whole name from the start, so "hafen*" fails
                 ' on "Rheinhafen" and the list ends up empty.
                 uc.TXT_01_DbSelect_Filter.Text = "hafen*"
                 uc.CMD_01_DbSelect_Refresh.PerformClick()
                 Assert.Empty(Projects(uc))
                 ' "[2" has no wildcard, so it is matched as plain text and finds the entry ending
                 ' in "[2]".
                 uc.TXT_01_DbSelect_Filter.Text = "[2"
                 uc.CMD_01_DbSelect_Refresh.PerformClick()
                 Assert.Equal({"Talstrasse [2]"}, Projects(uc))
                 ClosePalette(uc)
             End Sub)
    End Sub

    ''' <summary>
    ''' Answers the SQL statement dialog: typed text (or the default) and then OK or Cancel.
    ''' </summary>
    Private Function SqlDialog(ByVal statement As String, ByVal ok As Boolean) As Func(Of Form, Boolean)
        ' For any form that is not the SQL dialog the function returns False, which makes Dialogs
        ' close that form unanswered.
        Return Function(f As Form)
                   Dim dlg As F_SqlStatement = TryCast(f, F_SqlStatement)
                   If dlg Is Nothing Then Return False
                   ' Passing Nothing as the statement clicks the dialog's Default button instead
                   ' of typing text.
                   If statement Is Nothing Then dlg.CMD_Default.PerformClick() Else dlg.TXT_SqlStatement.Text = statement
                   If ok Then dlg.CMD_OK.PerformClick() Else dlg.CMD_Cancel.PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub ProjectListSql_EditedStatementIsSavedAndUsed_CancelKeepsIt_DefaultRestores()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 Dim onlyTwo As String = "SELECT ID, NAME FROM V_DATENBANK WHERE ID = 2"
                 ' OK stores the typed statement in the user setting and reloads the project list
                 ' with it, which leaves only ID 2.
                 Dialogs(Sub() uc.CMD_01_DbSelect_SqlStatement.PerformClick(), SqlDialog(onlyTwo, True))
                 Assert.Equal(onlyTwo, TORTERIO.My.MySettings.Default.SQL_DbTablesQueryUser)
                 Assert.Equal({"Talstrasse [2]"}, Projects(uc))

                 ' Cancel keeps the stored statement, even after invalid SQL was typed into the
                 ' box.
                 Dialogs(Sub() uc.CMD_01_DbSelect_SqlStatement.PerformClick(), SqlDialog("SELECT nonsense", False))
                 Assert.Equal(onlyTwo, TORTERIO.My.MySettings.Default.SQL_DbTablesQueryUser)

                 ' Default followed by OK copies the default query into the user setting, which
                 ' brings back both projects.
                 Dialogs(Sub() uc.CMD_01_DbSelect_SqlStatement.PerformClick(), SqlDialog(Nothing, True))
                 Assert.Equal(TORTERIO.My.MySettings.Default.SQL_DbTablesQueryDefault, TORTERIO.My.MySettings.Default.SQL_DbTablesQueryUser)
                 Assert.Equal({"Rheinhafen [1]", "Talstrasse [2]"}, Projects(uc))
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub ChooseProject_TreeListsObjectTypesAndGraphicTables_NodeFieldsShowInTheGrid()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 Dim roots = uc.TREE_02_ObjectTypes.Nodes.Cast(Of TreeNode)
                 ' The tree has two fixed roots: object types first, then graphic tables. Their
                 ' children are the alphabetical lists checked below.
                 Assert.Equal({"Objekttypen", "Graphiktypen"}, roots.Select(Function(n) n.Text).ToArray)
                 Assert.Equal({"LEITUNG", "SCHACHT"}, roots(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
                 Assert.Equal({"BESCH", "FLAECHE", "GRAFIK", "HEKTAR", "PUNKT", "SYMBOL"}, roots(1).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)

                 ' Setting SelectedNode does not raise NodeMouseClick, so the protected
                 ' OnNodeMouseClick is called directly to act like a left click on the object
                 ' type.
                 Raise(uc.TREE_02_ObjectTypes, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(Node(uc, "Objekttypen", "LEITUNG"), MouseButtons.Left, 1, 0, 0))
                 Dim props = ComponentModel.TypeDescriptor.GetProperties(uc.PG_02_ObjectProperties.SelectedObject).Cast(Of ComponentModel.PropertyDescriptor)
                 ' The property grid's object exposes one typed property for each field of the
                 ' object type, in field order.
                 Assert.Equal({"BEZEICHNUNG:String", "BAUJAHR:Int32", "DURCHMESSER:Double", "PRUEFDATUM:DateTime"}, props.Select(Function(p) p.Name & ":" & p.PropertyType.Name).ToArray)
                 Assert.Equal("ValisObject", uc.COMB_02_SelectedObjects.Text)

                 Raise(uc.TREE_02_ObjectTypes, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(Node(uc, "Graphiktypen", "PUNKT"), MouseButtons.Left, 1, 0, 0))
                 ' Clicking a graphic-table node clears the property grid.
                 Assert.Null(uc.PG_02_ObjectProperties.SelectedObject)

                 ' Refresh rebuilds the tree from scratch, so the extra node is dropped and only
                 ' the two roots remain.
                 uc.TREE_02_ObjectTypes.Nodes.Add("stale")
                 uc.TS01_CMD_Refresh.PerformClick()
                 Assert.Equal(2, uc.TREE_02_ObjectTypes.Nodes.Count)
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub ObjectTypesSql_EditedStatementIsSavedAndTheTreeRefreshed()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' The statement is stored exactly as typed, <ID> included, and running it leaves
                 ' SCHACHT as the only object type.
                 Dim onlySchacht As String = "SELECT ID, NAME, NAME_V, LAGE FROM V_<ID>_OBJEKTTYP WHERE NAME = 'SCHACHT'"
                 Dialogs(Sub() uc.CMD_PlotViewTables_SqlStatement.PerformClick(), SqlDialog(onlySchacht, True))
                 Assert.Equal(onlySchacht, TORTERIO.My.MySettings.Default.SQL_DbTables_Objects_QueryUser)
                 Assert.Equal({"SCHACHT"}, uc.TREE_02_ObjectTypes.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub TableRows_GridShowsTheSelectedTablesRowsWithArraysAsText_RootNodeIsRejected()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' Selecting a root node rather than a table makes the click report that no table
                 ' is selected.
                 uc.TREE_02_ObjectTypes.SelectedNode = uc.TREE_02_ObjectTypes.Nodes(1)
                 Dim rejected As List(Of String) = Dialogs(Sub() uc.CMD_PlotViewGeomDetailsRefresh.PerformClick())
                 Assert.Contains(rejected, Function(s) s.Contains("No Table selected in PlotViews"))

                 uc.TREE_02_ObjectTypes.SelectedNode = Node(uc, "Graphiktypen", "GRAFIK")
                 Assert.Empty(Dialogs(Sub() uc.CMD_PlotViewGeomDetailsRefresh.PerformClick()))
                 ' The grid's Tag holds the name of the view it shows: "V_", then the current
                 ' project's ID (1, the first project), then "_" and the table name.
                 Assert.Equal("V_1_GRAFIK", uc.DGV_04_PlotViewGeomDetails.Tag)
                 Assert.Equal(7, uc.DGV_04_PlotViewGeomDetails.Rows.Count)
                 ' Array values are shown as text with their elements joined by commas.
                 Assert.Equal("6,7,8", uc.DGV_04_PlotViewGeomDetails.Rows(0).Cells("PUNKT_ID").Value)

                 uc.TREE_02_ObjectTypes.SelectedNode = Node(uc, "Objekttypen", "SCHACHT")
                 uc.CMD_PlotViewGeomDetailsRefresh.PerformClick()
                 Assert.Equal("V_1_SCHACHT", uc.DGV_04_PlotViewGeomDetails.Tag)
                 Assert.Equal("3,1", uc.DGV_04_PlotViewGeomDetails.Rows(0).Cells("SEGMENT_ID").Value)
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub Options_AreKeptInMySettingsAndComeBackAfterARestart()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' Each click selects one option of a two-way switch; the saved values are checked
                 ' after the restart below.
                 uc.TS01_GISy_CADn.PerformClick()
                 uc.TS01_MSn_PSy.PerformClick()
                 uc.TXT_03_PlotViewTables_DrawScale.Text = "500"
                 ' The scale is saved when the box loses focus, and since the box never held real
                 ' focus, the event is raised directly.
                 Raise(uc.TXT_03_PlotViewTables_DrawScale, "OnLostFocus", EventArgs.Empty)
                 uc.CHK_01_PanVisible_DbSelect.Checked = True
                 ' With the box checked, the panel's height is its label's height plus one.
                 Assert.Equal(uc.L_01_DbSelect.Height + 1, uc.PAN_01_DbSelect.Height)
                 ClosePalette(uc)

                 ' Reload discards the values held in memory and reads the saved ones, so the
                 ' checks below prove the options were actually written to storage.
                 TORTERIO.My.MySettings.Default.Reload()
                 uc = OpenPalette()
                 Assert.Equal(0, TORTERIO.My.MySettings.Default.QRY_Geom_GIS_CAD)
                 ' The dropdown button shows the image of whichever option is currently set.
                 Assert.Same(uc.TS01_GISy_CADn.Image, uc.TS01_GIS_CAD.Image)
                 Assert.Equal(1, TORTERIO.My.MySettings.Default.QRY_Geom_ModelSpacePaperSpace)
                 Assert.Same(uc.TS01_MSn_PSy.Image, uc.TS01_ModelSpacePaperSpace.Image)
                 Assert.Equal("500", uc.TXT_03_PlotViewTables_DrawScale.Text)
                 Assert.True(uc.CHK_01_PanVisible_DbSelect.Checked)
                 Assert.False(uc.CHK_03_PanVisible_DbConnectionDetails.Checked)
                 Assert.Equal(uc.L_01_DbSelect.Height + 1, uc.PAN_01_DbSelect.Height)
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub ConfigDialog_ShowsTheValisFolderAndTheFilesRead()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 uc.CHK_11_OpenConfigDialog_ForceReset.Checked = True
                 ' Single also asserts that exactly one window opened. Its text includes the tree
                 ' node texts that WindowText collects.
                 Dim shown As String = Dialogs(Sub() uc.CMD_11_OpenConfigDialog.PerformClick()).Single
                 Assert.Contains(AppConstants.TREE_SETTINGS_DisplayName & " " & AppConstants.getValisSymbolFolder(), shown)
                 Assert.Contains(AppConstants.TREE_FILES_DisplayName & " LAYERTAB.txt (7 definitions)", shown)
                 Assert.Contains("PUNKTSYMBOLTAB.txt (2 definitions)", shown)
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub ShowMessages_ListsWhatWasLogged()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' Adds an Info entry with an exception, whose message must appear in the list
                 ' window next to the logged text.
                 TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("logged for the list", New InvalidOperationException("the reason"), TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Info, False, Nothing)
                 Dim shown As String = Dialogs(Sub() uc.CMD_04_ShowErrMsg.PerformClick()).Single
                 Assert.Contains("[Info] logged for the list", shown)
                 Assert.Contains("the reason", shown)
                 ClosePalette(uc)
             End Sub)
    End Sub

    <Fact>
    Public Sub SaveToDB_OnlyReportsItsError()
        OnUI(Sub()
                 Dim uc As UC_ValisMain = OpenPalette()
                 ' Saving opens exactly one window, the error message that is checked below.
                 Dim shown As String = Dialogs(Sub() uc.TS01_CMD_SaveToDB.PerformClick()).Single
                 Assert.Contains("Unknown Error sync to Valis-DB", shown)
                 ClosePalette(uc)
             End Sub)
    End Sub

End Class
