Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property UI_DbSelect_PanelMinimized() As Boolean
            Get
                Return CType(Me("UI_DbSelect_PanelMinimized"), Boolean)
            End Get
            Set
                Me("UI_DbSelect_PanelMinimized") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property UI_DbConnectionDetails_PanelMinimized() As Boolean
            Get
                Return CType(Me("UI_DbConnectionDetails_PanelMinimized"), Boolean)
            End Get
            Set
                Me("UI_DbConnectionDetails_PanelMinimized") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property UI_AsciiConfigDetails_PanelMinimized() As Boolean
            Get
                Return CType(Me("UI_AsciiConfigDetails_PanelMinimized"), Boolean)
            End Get
            Set
                Me("UI_AsciiConfigDetails_PanelMinimized") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")> _
        Public Property DRAW_ScaleTemp() As String
            Get
                Return CType(Me("DRAW_ScaleTemp"), String)
            End Get
            Set
                Me("DRAW_ScaleTemp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("2")> _
        Public Property QRY_Geom_ModelSpacePaperSpace() As Integer
            Get
                Return CType(Me("QRY_Geom_ModelSpacePaperSpace"), Integer)
            End Get
            Set
                Me("QRY_Geom_ModelSpacePaperSpace") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property QRY_Geom_GIS_CAD() As Integer
            Get
                Return CType(Me("QRY_Geom_GIS_CAD"), Integer)
            End Get
            Set
                Me("QRY_Geom_GIS_CAD") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property SQL_DbLastSelectedID() As Integer
            Get
                Return CType(Me("SQL_DbLastSelectedID"), Integer)
            End Get
            Set
                Me("SQL_DbLastSelectedID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT ID, NAME FROM V_DATENBANK ORDER BY NAME")> _
        Public Property SQL_DbTablesQueryUser() As String
            Get
                Return CType(Me("SQL_DbTablesQueryUser"), String)
            End Get
            Set
                Me("SQL_DbTablesQueryUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT ID, NAME FROM V_DATENBANK ORDER BY NAME")> _
        Public Property SQL_DbTablesQueryDefault() As String
            Get
                Return CType(Me("SQL_DbTablesQueryDefault"), String)
            End Get
            Set
                Me("SQL_DbTablesQueryDefault") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Project list: the query must return the columns ID and NAME, one row per Valis project (database version).")> _
        Public Property SQL_QueryHelptext() As String
            Get
                Return CType(Me("SQL_QueryHelptext"), String)
            End Get
            Set
                Me("SQL_QueryHelptext") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT * FROM V_<ID>_OBJEKTTYPFELD ORDER BY OBJTYP_ID, ROW, COL")> _
        Public Property SQL_DbTable_ObjectDataFields() As String
            Get
                Return CType(Me("SQL_DbTable_ObjectDataFields"), String)
            End Get
            Set
                Me("SQL_DbTable_ObjectDataFields") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT ID, NAME, NAME_V, LAGE FROM V_<ID>_OBJEKTTYP ORDER BY NAME")> _
        Public Property SQL_DbTables_Objects_QueryUser() As String
            Get
                Return CType(Me("SQL_DbTables_Objects_QueryUser"), String)
            End Get
            Set
                Me("SQL_DbTables_Objects_QueryUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT ID, NAME, NAME_V, LAGE FROM V_<ID>_OBJEKTTYP ORDER BY NAME")> _
        Public Property SQL_DbTables_Objects_QueryDefault() As String
            Get
                Return CType(Me("SQL_DbTables_Objects_QueryDefault"), String)
            End Get
            Set
                Me("SQL_DbTables_Objects_QueryDefault") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Object types: the query must return the columns ID, NAME and NAME_V (the table name with its version prefix); <ID> is replaced by the ID of the selected project.")> _
        Public Property SQL_PlotViewTablesQueryHelptext() As String
            Get
                Return CType(Me("SQL_PlotViewTablesQueryHelptext"), String)
            End Get
            Set
                Me("SQL_PlotViewTablesQueryHelptext") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT DISTINCT TABLE_NAME FROM USER_TAB_COLUMNS WHERE TABLE_NAME LIKE 'V\_<ID>\_%' ESCAPE '\' AND COLUMN_NAME = 'LAYER' ORDER BY TABLE_NAME")> _
        Public Property SQL_DbTables_Graphics_QueryUser() As String
            Get
                Return CType(Me("SQL_DbTables_Graphics_QueryUser"), String)
            End Get
            Set
                Me("SQL_DbTables_Graphics_QueryUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("NAME_V")> _
        Public Property SQL_QueryFieldName_NAME_V() As String
            Get
                Return CType(Me("SQL_QueryFieldName_NAME_V"), String)
            End Get
            Set
                Me("SQL_QueryFieldName_NAME_V") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT * FROM <TABLENAME> ORDER BY ID")> _
        Public Property SQL_TableQueryUser() As String
            Get
                Return CType(Me("SQL_TableQueryUser"), String)
            End Get
            Set
                Me("SQL_TableQueryUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("localhost")> _
        Public Property ORA_ConnIP() As String
            Get
                Return CType(Me("ORA_ConnIP"), String)
            End Get
            Set
                Me("ORA_ConnIP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("5432")> _
        Public Property ORA_ConnPort() As String
            Get
                Return CType(Me("ORA_ConnPort"), String)
            End Get
            Set
                Me("ORA_ConnPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("VALIS")> _
        Public Property ORA_SID() As String
            Get
                Return CType(Me("ORA_SID"), String)
            End Get
            Set
                Me("ORA_SID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("C##VALIS")> _
        Public Property ORA_LoginUser() As String
            Get
                Return CType(Me("ORA_LoginUser"), String)
            End Get
            Set
                Me("ORA_LoginUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("valis")> _
        Public Property ORA_LoginPwd() As String
            Get
                Return CType(Me("ORA_LoginPwd"), String)
            End Get
            Set
                Me("ORA_LoginPwd") = value
            End Set
        End Property

    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.TORTERIO.My.MySettings
            Get
                Return Global.TORTERIO.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
