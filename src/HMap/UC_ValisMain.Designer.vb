Namespace HMap
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_ValisMain
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_ValisMain))
        Me.PAN_01ALL = New System.Windows.Forms.Panel()
        Me.PAN_02_ObjectTreeAndProperties = New System.Windows.Forms.Panel()
        Me.PAN_02_ObjectProperties = New System.Windows.Forms.SplitContainer()
        Me.PAN_02a_TreeAndProperties = New System.Windows.Forms.SplitContainer()
        Me.TREE_02_ObjectTypes = New System.Windows.Forms.TreeView()
        Me.PG_02_ObjectProperties = New System.Windows.Forms.PropertyGrid()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.COMB_02_SelectedObjects = New System.Windows.Forms.ComboBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TS01_Main = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PAN_04_PlotViewGeomDetails = New System.Windows.Forms.Panel()
        Me.TXT_03_PlotViewTables_DrawScale = New System.Windows.Forms.TextBox()
        Me.CMD_ImportSqlFiles = New System.Windows.Forms.Button()
        Me.CMD_04_PlotViews_DRAWSingleEntity = New System.Windows.Forms.Button()
        Me.DGV_04_PlotViewGeomDetails = New System.Windows.Forms.DataGridView()
        Me.L_04_PlotViewGeomDetails = New System.Windows.Forms.Label()
        Me.L_02_ObjectAndProperties = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PAN_03_DbConnectionDetails = New System.Windows.Forms.Panel()
        Me.CMD_04_ConnectionCheck = New System.Windows.Forms.Button()
        Me.TXT_IPSID = New System.Windows.Forms.TextBox()
        Me.TXT_IPPort = New System.Windows.Forms.TextBox()
        Me.TXT_UserPwd = New System.Windows.Forms.TextBox()
        Me.TXT_UserName = New System.Windows.Forms.TextBox()
        Me.TXT_IP = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.L_03_DbConnectionDetails = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PAN_04_AsciiConfigDetails = New System.Windows.Forms.Panel()
        Me.CHK_11_OpenConfigDialog_ForceReset = New System.Windows.Forms.CheckBox()
        Me.CMD_11_OpenConfigDialog = New System.Windows.Forms.Button()
        Me.L_04_AsciiConfigDetails = New System.Windows.Forms.Label()
        Me.PAN_Dist02 = New System.Windows.Forms.Panel()
        Me.PAN_01_DbSelect = New System.Windows.Forms.Panel()
        Me.TXT_01_DbSelect_Filter = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PAN_03_PlotViewSelect = New System.Windows.Forms.Panel()
        Me.COMB_01_DbSelect = New System.Windows.Forms.ComboBox()
        Me.L_01_DbSelect = New System.Windows.Forms.Label()
        Me.PAN_Dist00 = New System.Windows.Forms.Panel()
        Me.TT_Main = New System.Windows.Forms.ToolTip(Me.components)
        Me.TS01_CMD_Refresh = New System.Windows.Forms.ToolStripButton()
        Me.TS01_ModelSpacePaperSpace = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TS01_MSy_PSn = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS01_MSn_PSy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS01_MSy_PSy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS01_GIS_CAD = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TS01_GISy_CADn = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS01_GISy_CADy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS01_CMD_QueryFromDB = New System.Windows.Forms.ToolStripButton()
        Me.TS01_CMD_SaveToDB = New System.Windows.Forms.ToolStripButton()
        Me.TS02_SelectEntity = New System.Windows.Forms.ToolStripButton()
        Me.CMD_PlotViewGeomDetails_SqlStatement = New System.Windows.Forms.Button()
        Me.CMD_PlotViewGeomDetailsRefresh = New System.Windows.Forms.Button()
        Me.CMD_PlotViewTables_SqlStatement = New System.Windows.Forms.Button()
        Me.CMD_PlotViewTablesRefresh = New System.Windows.Forms.Button()
        Me.CHK_03_PanVisible_DbConnectionDetails = New System.Windows.Forms.CheckBox()
        Me.CHK_04_PanVisible_AsciiConfigDetails = New System.Windows.Forms.CheckBox()
        Me.CMD_04_ShowErrMsg = New System.Windows.Forms.Button()
        Me.CHK_01_PanVisible_DbSelect = New System.Windows.Forms.CheckBox()
        Me.CMD_01_DbSelect_SqlStatement = New System.Windows.Forms.Button()
        Me.CMD_01_DbSelect_Refresh = New System.Windows.Forms.Button()
        Me.PAN_01ALL.SuspendLayout()
        Me.PAN_02_ObjectTreeAndProperties.SuspendLayout()
        CType(Me.PAN_02_ObjectProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PAN_02_ObjectProperties.Panel1.SuspendLayout()
        Me.PAN_02_ObjectProperties.Panel2.SuspendLayout()
        Me.PAN_02_ObjectProperties.SuspendLayout()
        CType(Me.PAN_02a_TreeAndProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PAN_02a_TreeAndProperties.Panel1.SuspendLayout()
        Me.PAN_02a_TreeAndProperties.Panel2.SuspendLayout()
        Me.PAN_02a_TreeAndProperties.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TS01_Main.SuspendLayout()
        Me.PAN_04_PlotViewGeomDetails.SuspendLayout()
        CType(Me.DGV_04_PlotViewGeomDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PAN_03_DbConnectionDetails.SuspendLayout()
        Me.PAN_04_AsciiConfigDetails.SuspendLayout()
        Me.PAN_01_DbSelect.SuspendLayout()
        Me.PAN_03_PlotViewSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_01ALL
        '
        Me.PAN_01ALL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_01ALL.Controls.Add(Me.PAN_02_ObjectTreeAndProperties)
        Me.PAN_01ALL.Controls.Add(Me.Panel4)
        Me.PAN_01ALL.Controls.Add(Me.PAN_03_DbConnectionDetails)
        Me.PAN_01ALL.Controls.Add(Me.Panel1)
        Me.PAN_01ALL.Controls.Add(Me.PAN_04_AsciiConfigDetails)
        Me.PAN_01ALL.Controls.Add(Me.PAN_Dist02)
        Me.PAN_01ALL.Controls.Add(Me.PAN_01_DbSelect)
        Me.PAN_01ALL.Controls.Add(Me.PAN_Dist00)
        Me.PAN_01ALL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_01ALL.Location = New System.Drawing.Point(0, 0)
        Me.PAN_01ALL.Name = "PAN_01ALL"
        Me.PAN_01ALL.Size = New System.Drawing.Size(496, 874)
        Me.PAN_01ALL.TabIndex = 0
        '
        'PAN_02_ObjectTreeAndProperties
        '
        Me.PAN_02_ObjectTreeAndProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_02_ObjectTreeAndProperties.Controls.Add(Me.PAN_02_ObjectProperties)
        Me.PAN_02_ObjectTreeAndProperties.Controls.Add(Me.L_02_ObjectAndProperties)
        Me.PAN_02_ObjectTreeAndProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_02_ObjectTreeAndProperties.Location = New System.Drawing.Point(0, 50)
        Me.PAN_02_ObjectTreeAndProperties.Name = "PAN_02_ObjectTreeAndProperties"
        Me.PAN_02_ObjectTreeAndProperties.Size = New System.Drawing.Size(494, 637)
        Me.PAN_02_ObjectTreeAndProperties.TabIndex = 14
        '
        'PAN_02_ObjectProperties
        '
        Me.PAN_02_ObjectProperties.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.PAN_02_ObjectProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_02_ObjectProperties.Location = New System.Drawing.Point(0, 18)
        Me.PAN_02_ObjectProperties.Name = "PAN_02_ObjectProperties"
        Me.PAN_02_ObjectProperties.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'PAN_02_ObjectProperties.Panel1
        '
        Me.PAN_02_ObjectProperties.Panel1.Controls.Add(Me.PAN_02a_TreeAndProperties)
        Me.PAN_02_ObjectProperties.Panel1.Controls.Add(Me.Panel5)
        Me.PAN_02_ObjectProperties.Panel1.Controls.Add(Me.TS01_Main)
        '
        'PAN_02_ObjectProperties.Panel2
        '
        Me.PAN_02_ObjectProperties.Panel2.Controls.Add(Me.PAN_04_PlotViewGeomDetails)
        Me.PAN_02_ObjectProperties.Size = New System.Drawing.Size(492, 617)
        Me.PAN_02_ObjectProperties.SplitterDistance = 487
        Me.PAN_02_ObjectProperties.TabIndex = 14
        '
        'PAN_02a_TreeAndProperties
        '
        Me.PAN_02a_TreeAndProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_02a_TreeAndProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_02a_TreeAndProperties.Location = New System.Drawing.Point(0, 0)
        Me.PAN_02a_TreeAndProperties.Name = "PAN_02a_TreeAndProperties"
        '
        'PAN_02a_TreeAndProperties.Panel1
        '
        Me.PAN_02a_TreeAndProperties.Panel1.Controls.Add(Me.TREE_02_ObjectTypes)
        '
        'PAN_02a_TreeAndProperties.Panel2
        '
        Me.PAN_02a_TreeAndProperties.Panel2.Controls.Add(Me.PG_02_ObjectProperties)
        Me.PAN_02a_TreeAndProperties.Panel2.Controls.Add(Me.Panel3)
        Me.PAN_02a_TreeAndProperties.Size = New System.Drawing.Size(449, 487)
        Me.PAN_02a_TreeAndProperties.SplitterDistance = 223
        Me.PAN_02a_TreeAndProperties.TabIndex = 12
        '
        'TREE_02_ObjectTypes
        '
        Me.TREE_02_ObjectTypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TREE_02_ObjectTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TREE_02_ObjectTypes.Location = New System.Drawing.Point(0, 0)
        Me.TREE_02_ObjectTypes.Name = "TREE_02_ObjectTypes"
        Me.TREE_02_ObjectTypes.Size = New System.Drawing.Size(221, 485)
        Me.TREE_02_ObjectTypes.TabIndex = 0
        '
        'PG_02_ObjectProperties
        '
        Me.PG_02_ObjectProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PG_02_ObjectProperties.Location = New System.Drawing.Point(0, 21)
        Me.PG_02_ObjectProperties.Name = "PG_02_ObjectProperties"
        Me.PG_02_ObjectProperties.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PG_02_ObjectProperties.Size = New System.Drawing.Size(220, 464)
        Me.PG_02_ObjectProperties.TabIndex = 0
        Me.PG_02_ObjectProperties.ToolbarVisible = False
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.COMB_02_SelectedObjects)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(220, 21)
        Me.Panel3.TabIndex = 6
        '
        'COMB_02_SelectedObjects
        '
        Me.COMB_02_SelectedObjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_02_SelectedObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_02_SelectedObjects.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_02_SelectedObjects.FormattingEnabled = True
        Me.COMB_02_SelectedObjects.Location = New System.Drawing.Point(-1, -1)
        Me.COMB_02_SelectedObjects.Name = "COMB_02_SelectedObjects"
        Me.COMB_02_SelectedObjects.Size = New System.Drawing.Size(221, 21)
        Me.COMB_02_SelectedObjects.TabIndex = 0
        Me.TT_Main.SetToolTip(Me.COMB_02_SelectedObjects, "List of PlotViews inside database." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If the list is empty the login failed o" & _
        "r the list is not up-to-date, in that case please seleect refresh button (right " & _
        "side).")
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(449, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(5, 487)
        Me.Panel5.TabIndex = 14
        '
        'TS01_Main
        '
        Me.TS01_Main.Dock = System.Windows.Forms.DockStyle.Right
        Me.TS01_Main.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.TS01_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS01_CMD_Refresh, Me.ToolStripSeparator1, Me.TS01_ModelSpacePaperSpace, Me.TS01_GIS_CAD, Me.TS01_CMD_QueryFromDB, Me.TS01_CMD_SaveToDB, Me.ToolStripSeparator2, Me.TS02_SelectEntity})
        Me.TS01_Main.Location = New System.Drawing.Point(454, 0)
        Me.TS01_Main.Name = "TS01_Main"
        Me.TS01_Main.Size = New System.Drawing.Size(38, 487)
        Me.TS01_Main.TabIndex = 13
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(35, 6)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(35, 6)
        '
        'PAN_04_PlotViewGeomDetails
        '
        Me.PAN_04_PlotViewGeomDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.TXT_03_PlotViewTables_DrawScale)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.CMD_ImportSqlFiles)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.CMD_04_PlotViews_DRAWSingleEntity)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.CMD_PlotViewGeomDetails_SqlStatement)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.CMD_PlotViewGeomDetailsRefresh)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.DGV_04_PlotViewGeomDetails)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.CMD_PlotViewTables_SqlStatement)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.L_04_PlotViewGeomDetails)
        Me.PAN_04_PlotViewGeomDetails.Controls.Add(Me.CMD_PlotViewTablesRefresh)
        Me.PAN_04_PlotViewGeomDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_04_PlotViewGeomDetails.Location = New System.Drawing.Point(0, 0)
        Me.PAN_04_PlotViewGeomDetails.Name = "PAN_04_PlotViewGeomDetails"
        Me.PAN_04_PlotViewGeomDetails.Size = New System.Drawing.Size(492, 126)
        Me.PAN_04_PlotViewGeomDetails.TabIndex = 6
        '
        'TXT_03_PlotViewTables_DrawScale
        '
        Me.TXT_03_PlotViewTables_DrawScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_03_PlotViewTables_DrawScale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_03_PlotViewTables_DrawScale.Location = New System.Drawing.Point(432, 40)
        Me.TXT_03_PlotViewTables_DrawScale.Name = "TXT_03_PlotViewTables_DrawScale"
        Me.TXT_03_PlotViewTables_DrawScale.Size = New System.Drawing.Size(57, 20)
        Me.TXT_03_PlotViewTables_DrawScale.TabIndex = 40
        Me.TXT_03_PlotViewTables_DrawScale.Text = "1000"
        Me.TXT_03_PlotViewTables_DrawScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TT_Main.SetToolTip(Me.TXT_03_PlotViewTables_DrawScale, "Scale to use for Draw." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This is temporary as I don't know " & _
        "the database-location where a scale is stored for a view.")
        '
        'CMD_ImportSqlFiles
        '
        Me.CMD_ImportSqlFiles.BackColor = System.Drawing.Color.Red
        Me.CMD_ImportSqlFiles.Enabled = False
        Me.CMD_ImportSqlFiles.Location = New System.Drawing.Point(3, 21)
        Me.CMD_ImportSqlFiles.Name = "CMD_ImportSqlFiles"
        Me.CMD_ImportSqlFiles.Size = New System.Drawing.Size(136, 21)
        Me.CMD_ImportSqlFiles.TabIndex = 45
        Me.CMD_ImportSqlFiles.Text = "Import from SQL-Files"
        Me.CMD_ImportSqlFiles.UseVisualStyleBackColor = False
        Me.CMD_ImportSqlFiles.Visible = False
        '
        'CMD_04_PlotViews_DRAWSingleEntity
        '
        Me.CMD_04_PlotViews_DRAWSingleEntity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_04_PlotViews_DRAWSingleEntity.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_04_PlotViews_DRAWSingleEntity.Location = New System.Drawing.Point(432, 83)
        Me.CMD_04_PlotViews_DRAWSingleEntity.Name = "CMD_04_PlotViews_DRAWSingleEntity"
        Me.CMD_04_PlotViews_DRAWSingleEntity.Size = New System.Drawing.Size(57, 41)
        Me.CMD_04_PlotViews_DRAWSingleEntity.TabIndex = 40
        Me.CMD_04_PlotViews_DRAWSingleEntity.Text = "DRAW"
        Me.TT_Main.SetToolTip(Me.CMD_04_PlotViews_DRAWSingleEntity, "Create geometry based on the selected row")
        Me.CMD_04_PlotViews_DRAWSingleEntity.UseVisualStyleBackColor = True
        '
        'DGV_04_PlotViewGeomDetails
        '
        Me.DGV_04_PlotViewGeomDetails.AllowUserToAddRows = False
        Me.DGV_04_PlotViewGeomDetails.AllowUserToDeleteRows = False
        Me.DGV_04_PlotViewGeomDetails.AllowUserToResizeRows = False
        Me.DGV_04_PlotViewGeomDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_04_PlotViewGeomDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_04_PlotViewGeomDetails.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGV_04_PlotViewGeomDetails.Location = New System.Drawing.Point(1, 20)
        Me.DGV_04_PlotViewGeomDetails.MultiSelect = False
        Me.DGV_04_PlotViewGeomDetails.Name = "DGV_04_PlotViewGeomDetails"
        Me.DGV_04_PlotViewGeomDetails.ReadOnly = True
        Me.DGV_04_PlotViewGeomDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_04_PlotViewGeomDetails.Size = New System.Drawing.Size(430, 104)
        Me.DGV_04_PlotViewGeomDetails.TabIndex = 9
        '
        'L_04_PlotViewGeomDetails
        '
        Me.L_04_PlotViewGeomDetails.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_04_PlotViewGeomDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_04_PlotViewGeomDetails.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_04_PlotViewGeomDetails.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_04_PlotViewGeomDetails.Location = New System.Drawing.Point(0, 0)
        Me.L_04_PlotViewGeomDetails.Margin = New System.Windows.Forms.Padding(0)
        Me.L_04_PlotViewGeomDetails.Name = "L_04_PlotViewGeomDetails"
        Me.L_04_PlotViewGeomDetails.Size = New System.Drawing.Size(490, 18)
        Me.L_04_PlotViewGeomDetails.TabIndex = 5
        Me.L_04_PlotViewGeomDetails.Text = "DB Details and Draw"
        '
        'L_02_ObjectAndProperties
        '
        Me.L_02_ObjectAndProperties.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_02_ObjectAndProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_02_ObjectAndProperties.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_02_ObjectAndProperties.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_02_ObjectAndProperties.Location = New System.Drawing.Point(0, 0)
        Me.L_02_ObjectAndProperties.Margin = New System.Windows.Forms.Padding(0)
        Me.L_02_ObjectAndProperties.Name = "L_02_ObjectAndProperties"
        Me.L_02_ObjectAndProperties.Size = New System.Drawing.Size(492, 18)
        Me.L_02_ObjectAndProperties.TabIndex = 13
        Me.L_02_ObjectAndProperties.Text = "Objects / Properties"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 687)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(494, 5)
        Me.Panel4.TabIndex = 15
        '
        'PAN_03_DbConnectionDetails
        '
        Me.PAN_03_DbConnectionDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.CHK_03_PanVisible_DbConnectionDetails)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.CMD_04_ConnectionCheck)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.TXT_IPSID)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.TXT_IPPort)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.TXT_UserPwd)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.TXT_UserName)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.TXT_IP)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.Label7)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.Label6)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.Label5)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.Label4)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.Label3)
        Me.PAN_03_DbConnectionDetails.Controls.Add(Me.L_03_DbConnectionDetails)
        Me.PAN_03_DbConnectionDetails.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_03_DbConnectionDetails.Location = New System.Drawing.Point(0, 692)
        Me.PAN_03_DbConnectionDetails.Name = "PAN_03_DbConnectionDetails"
        Me.PAN_03_DbConnectionDetails.Size = New System.Drawing.Size(494, 129)
        Me.PAN_03_DbConnectionDetails.TabIndex = 0
        '
        'CMD_04_ConnectionCheck
        '
        Me.CMD_04_ConnectionCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_04_ConnectionCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_04_ConnectionCheck.Location = New System.Drawing.Point(434, 85)
        Me.CMD_04_ConnectionCheck.Name = "CMD_04_ConnectionCheck"
        Me.CMD_04_ConnectionCheck.Size = New System.Drawing.Size(57, 41)
        Me.CMD_04_ConnectionCheck.TabIndex = 38
        Me.CMD_04_ConnectionCheck.Text = "Check USER"
        Me.TT_Main.SetToolTip(Me.CMD_04_ConnectionCheck, "Verify Login with these Settings")
        Me.CMD_04_ConnectionCheck.UseVisualStyleBackColor = True
        '
        'TXT_IPSID
        '
        Me.TXT_IPSID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_IPSID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_IPSID.DataBindings.Add(New System.Windows.Forms.Binding("Text", Global.TORTERIO.My.MySettings.Default, "ORA_SID", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TXT_IPSID.Location = New System.Drawing.Point(74, 61)
        Me.TXT_IPSID.Name = "TXT_IPSID"
        Me.TXT_IPSID.Size = New System.Drawing.Size(417, 20)
        Me.TXT_IPSID.TabIndex = 36
        Me.TXT_IPSID.Text = Global.TORTERIO.My.MySettings.Default.ORA_SID
        Me.TT_Main.SetToolTip(Me.TXT_IPSID, "SID")
        '
        'TXT_IPPort
        '
        Me.TXT_IPPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_IPPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_IPPort.DataBindings.Add(New System.Windows.Forms.Binding("Text", Global.TORTERIO.My.MySettings.Default, "ORA_ConnPort", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TXT_IPPort.Location = New System.Drawing.Point(74, 40)
        Me.TXT_IPPort.Name = "TXT_IPPort"
        Me.TXT_IPPort.Size = New System.Drawing.Size(417, 20)
        Me.TXT_IPPort.TabIndex = 34
        Me.TXT_IPPort.Text = Global.TORTERIO.My.MySettings.Default.ORA_ConnPort
        Me.TT_Main.SetToolTip(Me.TXT_IPPort, "Port")
        '
        'TXT_UserPwd
        '
        Me.TXT_UserPwd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_UserPwd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_UserPwd.DataBindings.Add(New System.Windows.Forms.Binding("Text", Global.TORTERIO.My.MySettings.Default, "ORA_LoginPwd", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TXT_UserPwd.Location = New System.Drawing.Point(74, 106)
        Me.TXT_UserPwd.Name = "TXT_UserPwd"
        Me.TXT_UserPwd.Size = New System.Drawing.Size(359, 20)
        Me.TXT_UserPwd.TabIndex = 32
        Me.TXT_UserPwd.Tag = "Password"
        Me.TXT_UserPwd.Text = Global.TORTERIO.My.MySettings.Default.ORA_LoginPwd
        Me.TXT_UserPwd.UseSystemPasswordChar = True
        '
        'TXT_UserName
        '
        Me.TXT_UserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_UserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_UserName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Global.TORTERIO.My.MySettings.Default, "ORA_LoginUser", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TXT_UserName.Location = New System.Drawing.Point(74, 85)
        Me.TXT_UserName.Name = "TXT_UserName"
        Me.TXT_UserName.Size = New System.Drawing.Size(359, 20)
        Me.TXT_UserName.TabIndex = 30
        Me.TXT_UserName.Text = Global.TORTERIO.My.MySettings.Default.ORA_LoginUser
        Me.TT_Main.SetToolTip(Me.TXT_UserName, "Username")
        '
        'TXT_IP
        '
        Me.TXT_IP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_IP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_IP.DataBindings.Add(New System.Windows.Forms.Binding("Text", Global.TORTERIO.My.MySettings.Default, "ORA_ConnIP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TXT_IP.Location = New System.Drawing.Point(74, 19)
        Me.TXT_IP.Name = "TXT_IP"
        Me.TXT_IP.Size = New System.Drawing.Size(417, 20)
        Me.TXT_IP.TabIndex = 26
        Me.TXT_IP.Text = Global.TORTERIO.My.MySettings.Default.ORA_ConnIP
        Me.TT_Main.SetToolTip(Me.TXT_IP, "IP Address of Server")
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(-2, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 15)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "SID"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(-2, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 15)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Port"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(-2, 109)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 15)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "User-PWD"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(-2, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 15)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Username"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(-2, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 15)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "IP/Server"
        '
        'L_03_DbConnectionDetails
        '
        Me.L_03_DbConnectionDetails.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_03_DbConnectionDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_03_DbConnectionDetails.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_03_DbConnectionDetails.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_03_DbConnectionDetails.Location = New System.Drawing.Point(0, 0)
        Me.L_03_DbConnectionDetails.Margin = New System.Windows.Forms.Padding(0)
        Me.L_03_DbConnectionDetails.Name = "L_03_DbConnectionDetails"
        Me.L_03_DbConnectionDetails.Size = New System.Drawing.Size(492, 18)
        Me.L_03_DbConnectionDetails.TabIndex = 3
        Me.L_03_DbConnectionDetails.Text = "DB Connection Details"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 821)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(494, 5)
        Me.Panel1.TabIndex = 5
        '
        'PAN_04_AsciiConfigDetails
        '
        Me.PAN_04_AsciiConfigDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_04_AsciiConfigDetails.Controls.Add(Me.CHK_04_PanVisible_AsciiConfigDetails)
        Me.PAN_04_AsciiConfigDetails.Controls.Add(Me.CMD_04_ShowErrMsg)
        Me.PAN_04_AsciiConfigDetails.Controls.Add(Me.CHK_11_OpenConfigDialog_ForceReset)
        Me.PAN_04_AsciiConfigDetails.Controls.Add(Me.CMD_11_OpenConfigDialog)
        Me.PAN_04_AsciiConfigDetails.Controls.Add(Me.L_04_AsciiConfigDetails)
        Me.PAN_04_AsciiConfigDetails.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_04_AsciiConfigDetails.Location = New System.Drawing.Point(0, 826)
        Me.PAN_04_AsciiConfigDetails.Name = "PAN_04_AsciiConfigDetails"
        Me.PAN_04_AsciiConfigDetails.Size = New System.Drawing.Size(494, 46)
        Me.PAN_04_AsciiConfigDetails.TabIndex = 3
        '
        'CHK_11_OpenConfigDialog_ForceReset
        '
        Me.CHK_11_OpenConfigDialog_ForceReset.AutoSize = True
        Me.CHK_11_OpenConfigDialog_ForceReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_11_OpenConfigDialog_ForceReset.Location = New System.Drawing.Point(2, 23)
        Me.CHK_11_OpenConfigDialog_ForceReset.Name = "CHK_11_OpenConfigDialog_ForceReset"
        Me.CHK_11_OpenConfigDialog_ForceReset.Size = New System.Drawing.Size(51, 17)
        Me.CHK_11_OpenConfigDialog_ForceReset.TabIndex = 6
        Me.CHK_11_OpenConfigDialog_ForceReset.Text = "Reset"
        Me.TT_Main.SetToolTip(Me.CHK_11_OpenConfigDialog_ForceReset, "Reset current loaded settings." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "All files will be evalutated again, ev" & _
        "en if already in cache.")
        Me.CHK_11_OpenConfigDialog_ForceReset.UseVisualStyleBackColor = True
        '
        'CMD_11_OpenConfigDialog
        '
        Me.CMD_11_OpenConfigDialog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_11_OpenConfigDialog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_11_OpenConfigDialog.Location = New System.Drawing.Point(58, 19)
        Me.CMD_11_OpenConfigDialog.Name = "CMD_11_OpenConfigDialog"
        Me.CMD_11_OpenConfigDialog.Size = New System.Drawing.Size(404, 24)
        Me.CMD_11_OpenConfigDialog.TabIndex = 5
        Me.CMD_11_OpenConfigDialog.Text = "Open Config Settings Dialog"
        Me.TT_Main.SetToolTip(Me.CMD_11_OpenConfigDialog, "Start Dialog for ASCII-configuration content")
        Me.CMD_11_OpenConfigDialog.UseVisualStyleBackColor = True
        '
        'L_04_AsciiConfigDetails
        '
        Me.L_04_AsciiConfigDetails.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_04_AsciiConfigDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_04_AsciiConfigDetails.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_04_AsciiConfigDetails.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_04_AsciiConfigDetails.Location = New System.Drawing.Point(0, 0)
        Me.L_04_AsciiConfigDetails.Margin = New System.Windows.Forms.Padding(0)
        Me.L_04_AsciiConfigDetails.Name = "L_04_AsciiConfigDetails"
        Me.L_04_AsciiConfigDetails.Size = New System.Drawing.Size(492, 18)
        Me.L_04_AsciiConfigDetails.TabIndex = 4
        Me.L_04_AsciiConfigDetails.Text = "ASCII Config Details"
        '
        'PAN_Dist02
        '
        Me.PAN_Dist02.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.PAN_Dist02.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Dist02.Location = New System.Drawing.Point(0, 47)
        Me.PAN_Dist02.Name = "PAN_Dist02"
        Me.PAN_Dist02.Size = New System.Drawing.Size(494, 3)
        Me.PAN_Dist02.TabIndex = 9
        '
        'PAN_01_DbSelect
        '
        Me.PAN_01_DbSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_01_DbSelect.Controls.Add(Me.CHK_01_PanVisible_DbSelect)
        Me.PAN_01_DbSelect.Controls.Add(Me.TXT_01_DbSelect_Filter)
        Me.PAN_01_DbSelect.Controls.Add(Me.CMD_01_DbSelect_SqlStatement)
        Me.PAN_01_DbSelect.Controls.Add(Me.CMD_01_DbSelect_Refresh)
        Me.PAN_01_DbSelect.Controls.Add(Me.Label2)
        Me.PAN_01_DbSelect.Controls.Add(Me.PAN_03_PlotViewSelect)
        Me.PAN_01_DbSelect.Controls.Add(Me.L_01_DbSelect)
        Me.PAN_01_DbSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_01_DbSelect.Location = New System.Drawing.Point(0, 5)
        Me.PAN_01_DbSelect.Name = "PAN_01_DbSelect"
        Me.PAN_01_DbSelect.Size = New System.Drawing.Size(494, 42)
        Me.PAN_01_DbSelect.TabIndex = 2
        '
        'TXT_01_DbSelect_Filter
        '
        Me.TXT_01_DbSelect_Filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_01_DbSelect_Filter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_01_DbSelect_Filter.Location = New System.Drawing.Point(358, 19)
        Me.TXT_01_DbSelect_Filter.Name = "TXT_01_DbSelect_Filter"
        Me.TXT_01_DbSelect_Filter.Size = New System.Drawing.Size(75, 20)
        Me.TXT_01_DbSelect_Filter.TabIndex = 41
        Me.TT_Main.SetToolTip(Me.TXT_01_DbSelect_Filter, "Filter list of PlotViews")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(-2, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 15)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "DB:"
        '
        'PAN_03_PlotViewSelect
        '
        Me.PAN_03_PlotViewSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_03_PlotViewSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_03_PlotViewSelect.Controls.Add(Me.COMB_01_DbSelect)
        Me.PAN_03_PlotViewSelect.Location = New System.Drawing.Point(74, 19)
        Me.PAN_03_PlotViewSelect.Name = "PAN_03_PlotViewSelect"
        Me.PAN_03_PlotViewSelect.Size = New System.Drawing.Size(283, 20)
        Me.PAN_03_PlotViewSelect.TabIndex = 5
        '
        'COMB_01_DbSelect
        '
        Me.COMB_01_DbSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_01_DbSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_01_DbSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_01_DbSelect.FormattingEnabled = True
        Me.COMB_01_DbSelect.Location = New System.Drawing.Point(1, -1)
        Me.COMB_01_DbSelect.Name = "COMB_01_DbSelect"
        Me.COMB_01_DbSelect.Size = New System.Drawing.Size(281, 21)
        Me.COMB_01_DbSelect.TabIndex = 0
        Me.TT_Main.SetToolTip(Me.COMB_01_DbSelect, "List of PlotViews inside database." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If the list is empty the login failed o" & _
        "r the list is not up-to-date, in that case please seleect refresh button (right " & _
        "side).")
        '
        'L_01_DbSelect
        '
        Me.L_01_DbSelect.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_01_DbSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_01_DbSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_01_DbSelect.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_01_DbSelect.Location = New System.Drawing.Point(0, 0)
        Me.L_01_DbSelect.Margin = New System.Windows.Forms.Padding(0)
        Me.L_01_DbSelect.Name = "L_01_DbSelect"
        Me.L_01_DbSelect.Size = New System.Drawing.Size(492, 18)
        Me.L_01_DbSelect.TabIndex = 4
        Me.L_01_DbSelect.Text = "DB Select"
        '
        'PAN_Dist00
        '
        Me.PAN_Dist00.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.PAN_Dist00.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Dist00.Location = New System.Drawing.Point(0, 0)
        Me.PAN_Dist00.Name = "PAN_Dist00"
        Me.PAN_Dist00.Size = New System.Drawing.Size(494, 5)
        Me.PAN_Dist00.TabIndex = 11
        '
        'TS01_CMD_Refresh
        '
        Me.TS01_CMD_Refresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.TS01_CMD_Refresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS01_CMD_Refresh.Image = Global.TORTERIO.My.Resources.Resources.update
        Me.TS01_CMD_Refresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS01_CMD_Refresh.Name = "TS01_CMD_Refresh"
        Me.TS01_CMD_Refresh.Size = New System.Drawing.Size(35, 28)
        Me.TS01_CMD_Refresh.ToolTipText = "Update Tree für aktuelle Datenbank"
        '
        'TS01_ModelSpacePaperSpace
        '
        Me.TS01_ModelSpacePaperSpace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS01_ModelSpacePaperSpace.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS01_MSy_PSn, Me.TS01_MSn_PSy, Me.TS01_MSy_PSy})
        Me.TS01_ModelSpacePaperSpace.Image = CType(resources.GetObject("TS01_ModelSpacePaperSpace.Image"), System.Drawing.Image)
        Me.TS01_ModelSpacePaperSpace.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS01_ModelSpacePaperSpace.Name = "TS01_ModelSpacePaperSpace"
        Me.TS01_ModelSpacePaperSpace.Size = New System.Drawing.Size(35, 28)
        Me.TS01_ModelSpacePaperSpace.ToolTipText = "Abfrage nur Modelbereich oder nur Layoutbereich oder beides"
        '
        'TS01_MSy_PSn
        '
        Me.TS01_MSy_PSn.Image = Global.TORTERIO.My.Resources.Resources.TORTERIO_MSy_PSn_64x64
        Me.TS01_MSy_PSn.Name = "TS01_MSy_PSn"
        Me.TS01_MSy_PSn.Size = New System.Drawing.Size(147, 30)
        Me.TS01_MSy_PSn.Text = "ModelSpace"
        Me.TS01_MSy_PSn.ToolTipText = "Abfrage nur Modellbereichselemente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(geographische Daten)"
        '
        'TS01_MSn_PSy
        '
        Me.TS01_MSn_PSy.Image = Global.TORTERIO.My.Resources.Resources.TORTERIO_MSn_PSy_64x64
        Me.TS01_MSn_PSy.Name = "TS01_MSn_PSy"
        Me.TS01_MSn_PSy.Size = New System.Drawing.Size(147, 30)
        Me.TS01_MSn_PSy.Text = "PaperSpace"
        Me.TS01_MSn_PSy.ToolTipText = "Abfrage nur Papierbereichselemente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(nicht-geographische Daten wie Schriftk" & _
        "opf)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TS01_MSy_PSy
        '
        Me.TS01_MSy_PSy.Image = Global.TORTERIO.My.Resources.Resources.TORTERIO_MSy_PSy_64x64
        Me.TS01_MSy_PSy.Name = "TS01_MSy_PSy"
        Me.TS01_MSy_PSy.Size = New System.Drawing.Size(147, 30)
        Me.TS01_MSy_PSy.Text = "Both"
        Me.TS01_MSy_PSy.ToolTipText = "Abfrage beides"
        '
        'TS01_GIS_CAD
        '
        Me.TS01_GIS_CAD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS01_GIS_CAD.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS01_GISy_CADn, Me.TS01_GISy_CADy})
        Me.TS01_GIS_CAD.Image = CType(resources.GetObject("TS01_GIS_CAD.Image"), System.Drawing.Image)
        Me.TS01_GIS_CAD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS01_GIS_CAD.Name = "TS01_GIS_CAD"
        Me.TS01_GIS_CAD.Size = New System.Drawing.Size(35, 28)
        Me.TS01_GIS_CAD.Text = "ToolStripDropDownButton1"
        Me.TS01_GIS_CAD.ToolTipText = "Abfrage nur GIS-Daten oder auch Darstellung dazu."
        '
        'TS01_GISy_CADn
        '
        Me.TS01_GISy_CADn.Image = Global.TORTERIO.My.Resources.Resources.TORTERIO_GISy_CADn_64x64
        Me.TS01_GISy_CADn.Name = "TS01_GISy_CADn"
        Me.TS01_GISy_CADn.Size = New System.Drawing.Size(149, 30)
        Me.TS01_GISy_CADn.Text = "GIS only"
        '
        'TS01_GISy_CADy
        '
        Me.TS01_GISy_CADy.Image = Global.TORTERIO.My.Resources.Resources.TORTERIO_GISy_CADy_64x64
        Me.TS01_GISy_CADy.Name = "TS01_GISy_CADy"
        Me.TS01_GISy_CADy.Size = New System.Drawing.Size(149, 30)
        Me.TS01_GISy_CADy.Text = "GIS and CAD"
        Me.TS01_GISy_CADy.ToolTipText = "Abfrage GIS-Daten und CAD/Darstellung"
        '
        'TS01_CMD_QueryFromDB
        '
        Me.TS01_CMD_QueryFromDB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS01_CMD_QueryFromDB.Image = Global.TORTERIO.My.Resources.Resources.DATA_RestoreFromDB_64x64
        Me.TS01_CMD_QueryFromDB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS01_CMD_QueryFromDB.Name = "TS01_CMD_QueryFromDB"
        Me.TS01_CMD_QueryFromDB.Size = New System.Drawing.Size(35, 28)
        Me.TS01_CMD_QueryFromDB.ToolTipText = "Abfrage von Datenbank in DWG"
        '
        'TS01_CMD_SaveToDB
        '
        Me.TS01_CMD_SaveToDB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS01_CMD_SaveToDB.Image = Global.TORTERIO.My.Resources.Resources.DATA_SaveToDB_64x64
        Me.TS01_CMD_SaveToDB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS01_CMD_SaveToDB.Name = "TS01_CMD_SaveToDB"
        Me.TS01_CMD_SaveToDB.Size = New System.Drawing.Size(35, 28)
        Me.TS01_CMD_SaveToDB.ToolTipText = "Speichern geänderter Daten in DB"
        '
        'TS02_SelectEntity
        '
        Me.TS02_SelectEntity.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS02_SelectEntity.Image = Global.TORTERIO.My.Resources.Resources.TORTERIO_SelEntity_64x64
        Me.TS02_SelectEntity.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS02_SelectEntity.Name = "TS02_SelectEntity"
        Me.TS02_SelectEntity.Size = New System.Drawing.Size(35, 28)
        Me.TS02_SelectEntity.Text = "ToolStripButton1"
        '
        'CMD_PlotViewGeomDetails_SqlStatement
        '
        Me.CMD_PlotViewGeomDetails_SqlStatement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PlotViewGeomDetails_SqlStatement.BackgroundImage = Global.TORTERIO.My.Resources.Resources.File
        Me.CMD_PlotViewGeomDetails_SqlStatement.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CMD_PlotViewGeomDetails_SqlStatement.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PlotViewGeomDetails_SqlStatement.Location = New System.Drawing.Point(461, 61)
        Me.CMD_PlotViewGeomDetails_SqlStatement.Name = "CMD_PlotViewGeomDetails_SqlStatement"
        Me.CMD_PlotViewGeomDetails_SqlStatement.Size = New System.Drawing.Size(28, 21)
        Me.CMD_PlotViewGeomDetails_SqlStatement.TabIndex = 31
        Me.TT_Main.SetToolTip(Me.CMD_PlotViewGeomDetails_SqlStatement, "Edit SQL-Statement to update the PlotView-GeomDetails")
        Me.CMD_PlotViewGeomDetails_SqlStatement.UseVisualStyleBackColor = True
        '
        'CMD_PlotViewGeomDetailsRefresh
        '
        Me.CMD_PlotViewGeomDetailsRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PlotViewGeomDetailsRefresh.BackgroundImage = Global.TORTERIO.My.Resources.Resources.update
        Me.CMD_PlotViewGeomDetailsRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CMD_PlotViewGeomDetailsRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PlotViewGeomDetailsRefresh.Location = New System.Drawing.Point(432, 61)
        Me.CMD_PlotViewGeomDetailsRefresh.Name = "CMD_PlotViewGeomDetailsRefresh"
        Me.CMD_PlotViewGeomDetailsRefresh.Size = New System.Drawing.Size(28, 21)
        Me.CMD_PlotViewGeomDetailsRefresh.TabIndex = 30
        Me.TT_Main.SetToolTip(Me.CMD_PlotViewGeomDetailsRefresh, "Update list of PlotView-GeomDetails from Database")
        Me.CMD_PlotViewGeomDetailsRefresh.UseVisualStyleBackColor = True
        '
        'CMD_PlotViewTables_SqlStatement
        '
        Me.CMD_PlotViewTables_SqlStatement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PlotViewTables_SqlStatement.BackgroundImage = Global.TORTERIO.My.Resources.Resources.File
        Me.CMD_PlotViewTables_SqlStatement.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CMD_PlotViewTables_SqlStatement.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PlotViewTables_SqlStatement.Location = New System.Drawing.Point(461, 19)
        Me.CMD_PlotViewTables_SqlStatement.Name = "CMD_PlotViewTables_SqlStatement"
        Me.CMD_PlotViewTables_SqlStatement.Size = New System.Drawing.Size(28, 21)
        Me.CMD_PlotViewTables_SqlStatement.TabIndex = 33
        Me.TT_Main.SetToolTip(Me.CMD_PlotViewTables_SqlStatement, "Edit SQL-Statement to update the PlotViews")
        Me.CMD_PlotViewTables_SqlStatement.UseVisualStyleBackColor = True
        '
        'CMD_PlotViewTablesRefresh
        '
        Me.CMD_PlotViewTablesRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PlotViewTablesRefresh.BackgroundImage = Global.TORTERIO.My.Resources.Resources.update
        Me.CMD_PlotViewTablesRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CMD_PlotViewTablesRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PlotViewTablesRefresh.Location = New System.Drawing.Point(432, 19)
        Me.CMD_PlotViewTablesRefresh.Name = "CMD_PlotViewTablesRefresh"
        Me.CMD_PlotViewTablesRefresh.Size = New System.Drawing.Size(28, 21)
        Me.CMD_PlotViewTablesRefresh.TabIndex = 32
        Me.TT_Main.SetToolTip(Me.CMD_PlotViewTablesRefresh, "Update list of PlotViews from Database")
        Me.CMD_PlotViewTablesRefresh.UseVisualStyleBackColor = True
        '
        'CHK_03_PanVisible_DbConnectionDetails
        '
        Me.CHK_03_PanVisible_DbConnectionDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CHK_03_PanVisible_DbConnectionDetails.Appearance = System.Windows.Forms.Appearance.Button
        Me.CHK_03_PanVisible_DbConnectionDetails.BackColor = System.Drawing.SystemColors.ControlDark
        Me.CHK_03_PanVisible_DbConnectionDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CHK_03_PanVisible_DbConnectionDetails.FlatAppearance.BorderSize = 0
        Me.CHK_03_PanVisible_DbConnectionDetails.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.CHK_03_PanVisible_DbConnectionDetails.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CHK_03_PanVisible_DbConnectionDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_03_PanVisible_DbConnectionDetails.Image = Global.TORTERIO.My.Resources.Resources.PANVisible
        Me.CHK_03_PanVisible_DbConnectionDetails.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CHK_03_PanVisible_DbConnectionDetails.Location = New System.Drawing.Point(466, -4)
        Me.CHK_03_PanVisible_DbConnectionDetails.Name = "CHK_03_PanVisible_DbConnectionDetails"
        Me.CHK_03_PanVisible_DbConnectionDetails.Size = New System.Drawing.Size(28, 20)
        Me.CHK_03_PanVisible_DbConnectionDetails.TabIndex = 14
        Me.CHK_03_PanVisible_DbConnectionDetails.UseVisualStyleBackColor = False
        '
        'CHK_04_PanVisible_AsciiConfigDetails
        '
        Me.CHK_04_PanVisible_AsciiConfigDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CHK_04_PanVisible_AsciiConfigDetails.Appearance = System.Windows.Forms.Appearance.Button
        Me.CHK_04_PanVisible_AsciiConfigDetails.BackColor = System.Drawing.SystemColors.ControlDark
        Me.CHK_04_PanVisible_AsciiConfigDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CHK_04_PanVisible_AsciiConfigDetails.FlatAppearance.BorderSize = 0
        Me.CHK_04_PanVisible_AsciiConfigDetails.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.CHK_04_PanVisible_AsciiConfigDetails.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CHK_04_PanVisible_AsciiConfigDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_04_PanVisible_AsciiConfigDetails.Image = Global.TORTERIO.My.Resources.Resources.PANVisible
        Me.CHK_04_PanVisible_AsciiConfigDetails.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CHK_04_PanVisible_AsciiConfigDetails.Location = New System.Drawing.Point(466, -4)
        Me.CHK_04_PanVisible_AsciiConfigDetails.Name = "CHK_04_PanVisible_AsciiConfigDetails"
        Me.CHK_04_PanVisible_AsciiConfigDetails.Size = New System.Drawing.Size(28, 20)
        Me.CHK_04_PanVisible_AsciiConfigDetails.TabIndex = 33
        Me.CHK_04_PanVisible_AsciiConfigDetails.UseVisualStyleBackColor = False
        '
        'CMD_04_ShowErrMsg
        '
        Me.CMD_04_ShowErrMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_04_ShowErrMsg.BackgroundImage = Global.TORTERIO.My.Resources.Resources.TORTERIO_MsgErrShow
        Me.CMD_04_ShowErrMsg.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CMD_04_ShowErrMsg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_04_ShowErrMsg.Location = New System.Drawing.Point(463, 19)
        Me.CMD_04_ShowErrMsg.Name = "CMD_04_ShowErrMsg"
        Me.CMD_04_ShowErrMsg.Size = New System.Drawing.Size(28, 24)
        Me.CMD_04_ShowErrMsg.TabIndex = 32
        Me.TT_Main.SetToolTip(Me.CMD_04_ShowErrMsg, "Show Error Message Dialog" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.CMD_04_ShowErrMsg.UseVisualStyleBackColor = True
        '
        'CHK_01_PanVisible_DbSelect
        '
        Me.CHK_01_PanVisible_DbSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CHK_01_PanVisible_DbSelect.Appearance = System.Windows.Forms.Appearance.Button
        Me.CHK_01_PanVisible_DbSelect.BackColor = System.Drawing.SystemColors.ControlDark
        Me.CHK_01_PanVisible_DbSelect.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CHK_01_PanVisible_DbSelect.FlatAppearance.BorderSize = 0
        Me.CHK_01_PanVisible_DbSelect.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.CHK_01_PanVisible_DbSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CHK_01_PanVisible_DbSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_01_PanVisible_DbSelect.Image = Global.TORTERIO.My.Resources.Resources.PANVisible
        Me.CHK_01_PanVisible_DbSelect.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CHK_01_PanVisible_DbSelect.Location = New System.Drawing.Point(466, -4)
        Me.CHK_01_PanVisible_DbSelect.Name = "CHK_01_PanVisible_DbSelect"
        Me.CHK_01_PanVisible_DbSelect.Size = New System.Drawing.Size(28, 20)
        Me.CHK_01_PanVisible_DbSelect.TabIndex = 45
        Me.CHK_01_PanVisible_DbSelect.UseVisualStyleBackColor = False
        '
        'CMD_01_DbSelect_SqlStatement
        '
        Me.CMD_01_DbSelect_SqlStatement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_01_DbSelect_SqlStatement.BackgroundImage = Global.TORTERIO.My.Resources.Resources.File
        Me.CMD_01_DbSelect_SqlStatement.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CMD_01_DbSelect_SqlStatement.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_01_DbSelect_SqlStatement.Location = New System.Drawing.Point(463, 19)
        Me.CMD_01_DbSelect_SqlStatement.Name = "CMD_01_DbSelect_SqlStatement"
        Me.CMD_01_DbSelect_SqlStatement.Size = New System.Drawing.Size(28, 20)
        Me.CMD_01_DbSelect_SqlStatement.TabIndex = 30
        Me.TT_Main.SetToolTip(Me.CMD_01_DbSelect_SqlStatement, "Edit SQL-Statement to update the PlotViews")
        Me.CMD_01_DbSelect_SqlStatement.UseVisualStyleBackColor = True
        '
        'CMD_01_DbSelect_Refresh
        '
        Me.CMD_01_DbSelect_Refresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_01_DbSelect_Refresh.BackgroundImage = Global.TORTERIO.My.Resources.Resources.update
        Me.CMD_01_DbSelect_Refresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CMD_01_DbSelect_Refresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_01_DbSelect_Refresh.Location = New System.Drawing.Point(434, 19)
        Me.CMD_01_DbSelect_Refresh.Name = "CMD_01_DbSelect_Refresh"
        Me.CMD_01_DbSelect_Refresh.Size = New System.Drawing.Size(28, 20)
        Me.CMD_01_DbSelect_Refresh.TabIndex = 29
        Me.TT_Main.SetToolTip(Me.CMD_01_DbSelect_Refresh, "Update list of PlotViews from Database")
        Me.CMD_01_DbSelect_Refresh.UseVisualStyleBackColor = True
        '
        'UC_ValisMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PAN_01ALL)
        Me.Name = "UC_ValisMain"
        Me.Size = New System.Drawing.Size(496, 874)
        Me.PAN_01ALL.ResumeLayout(False)
        Me.PAN_02_ObjectTreeAndProperties.ResumeLayout(False)
        Me.PAN_02_ObjectProperties.Panel1.ResumeLayout(False)
        Me.PAN_02_ObjectProperties.Panel1.PerformLayout()
        Me.PAN_02_ObjectProperties.Panel2.ResumeLayout(False)
        CType(Me.PAN_02_ObjectProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PAN_02_ObjectProperties.ResumeLayout(False)
        Me.PAN_02a_TreeAndProperties.Panel1.ResumeLayout(False)
        Me.PAN_02a_TreeAndProperties.Panel2.ResumeLayout(False)
        CType(Me.PAN_02a_TreeAndProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PAN_02a_TreeAndProperties.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.TS01_Main.ResumeLayout(False)
        Me.TS01_Main.PerformLayout()
        Me.PAN_04_PlotViewGeomDetails.ResumeLayout(False)
        Me.PAN_04_PlotViewGeomDetails.PerformLayout()
        CType(Me.DGV_04_PlotViewGeomDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PAN_03_DbConnectionDetails.ResumeLayout(False)
        Me.PAN_03_DbConnectionDetails.PerformLayout()
        Me.PAN_04_AsciiConfigDetails.ResumeLayout(False)
        Me.PAN_04_AsciiConfigDetails.PerformLayout()
        Me.PAN_01_DbSelect.ResumeLayout(False)
        Me.PAN_01_DbSelect.PerformLayout()
        Me.PAN_03_PlotViewSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PAN_01ALL As System.Windows.Forms.Panel
    Friend WithEvents PAN_03_DbConnectionDetails As System.Windows.Forms.Panel
    Friend WithEvents L_03_DbConnectionDetails As System.Windows.Forms.Label
    Friend WithEvents TXT_IPSID As System.Windows.Forms.TextBox
    Friend WithEvents TXT_IPPort As System.Windows.Forms.TextBox
    Friend WithEvents TXT_UserPwd As System.Windows.Forms.TextBox
    Friend WithEvents TXT_UserName As System.Windows.Forms.TextBox
    Friend WithEvents TXT_IP As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CMD_04_ConnectionCheck As System.Windows.Forms.Button
    Friend WithEvents CHK_03_PanVisible_DbConnectionDetails As System.Windows.Forms.CheckBox
    Friend WithEvents PAN_01_DbSelect As System.Windows.Forms.Panel
    Friend WithEvents L_01_DbSelect As System.Windows.Forms.Label
    Friend WithEvents CMD_01_DbSelect_Refresh As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PAN_03_PlotViewSelect As System.Windows.Forms.Panel
    Friend WithEvents COMB_01_DbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents CMD_01_DbSelect_SqlStatement As System.Windows.Forms.Button
    Friend WithEvents TT_Main As System.Windows.Forms.ToolTip
    Friend WithEvents CMD_PlotViewTables_SqlStatement As System.Windows.Forms.Button
    Friend WithEvents CMD_PlotViewTablesRefresh As System.Windows.Forms.Button
    Friend WithEvents PAN_04_AsciiConfigDetails As System.Windows.Forms.Panel
    Friend WithEvents CMD_11_OpenConfigDialog As System.Windows.Forms.Button
    Friend WithEvents L_04_AsciiConfigDetails As System.Windows.Forms.Label
    Friend WithEvents CHK_11_OpenConfigDialog_ForceReset As System.Windows.Forms.CheckBox
    Friend WithEvents PAN_04_PlotViewGeomDetails As System.Windows.Forms.Panel
    Friend WithEvents L_04_PlotViewGeomDetails As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DGV_04_PlotViewGeomDetails As System.Windows.Forms.DataGridView
    Friend WithEvents CMD_PlotViewGeomDetails_SqlStatement As System.Windows.Forms.Button
    Friend WithEvents CMD_PlotViewGeomDetailsRefresh As System.Windows.Forms.Button
    Friend WithEvents TXT_03_PlotViewTables_DrawScale As System.Windows.Forms.TextBox
    Friend WithEvents CMD_04_ShowErrMsg As System.Windows.Forms.Button
    Friend WithEvents TXT_01_DbSelect_Filter As System.Windows.Forms.TextBox
    Friend WithEvents CMD_04_PlotViews_DRAWSingleEntity As System.Windows.Forms.Button
    Friend WithEvents CMD_ImportSqlFiles As System.Windows.Forms.Button
    Friend WithEvents CHK_01_PanVisible_DbSelect As System.Windows.Forms.CheckBox
    Friend WithEvents PAN_Dist02 As System.Windows.Forms.Panel
    Friend WithEvents PAN_Dist00 As System.Windows.Forms.Panel
    Friend WithEvents PAN_02a_TreeAndProperties As System.Windows.Forms.SplitContainer
    Friend WithEvents TREE_02_ObjectTypes As System.Windows.Forms.TreeView
    Friend WithEvents PG_02_ObjectProperties As System.Windows.Forms.PropertyGrid
    Friend WithEvents L_02_ObjectAndProperties As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents COMB_02_SelectedObjects As System.Windows.Forms.ComboBox
    Friend WithEvents PAN_02_ObjectTreeAndProperties As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PAN_02_ObjectProperties As System.Windows.Forms.SplitContainer
    Friend WithEvents TS01_Main As System.Windows.Forms.ToolStrip
    Friend WithEvents TS01_CMD_Refresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents CHK_04_PanVisible_AsciiConfigDetails As System.Windows.Forms.CheckBox
    Friend WithEvents TS01_ModelSpacePaperSpace As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TS01_MSy_PSn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS01_MSn_PSy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS01_MSy_PSy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS01_GIS_CAD As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TS01_GISy_CADn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS01_GISy_CADy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS01_CMD_QueryFromDB As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS02_SelectEntity As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS01_CMD_SaveToDB As System.Windows.Forms.ToolStripButton

End Class
End Namespace
