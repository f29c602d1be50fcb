Namespace LandaRio
Public Class DbConnect

    ''' <summary>
    ''' Name of the column getData appends for converted geometry. A queried column with this name
    ''' would be taken for it.
    ''' </summary>
    Public Const ColumnName_TORTERIOSpatialObject As String = "TORTERIO_SpatialObject"
    Public Const tableName_OBJEKTTYP As String = "V_<ID>_OBJEKTTYP"

#Region "Constructor"
    ''' <summary>
    ''' pOraConn stays Nothing, so an instance made here is not valid; getDbConn builds usable ones.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region "Properties"
    Private pOraConn As Oracle.DataAccess.Client.OracleConnection = Nothing

    ''' <summary>
    ''' The one connection reused by all shared methods. It is set to Nothing after a failed connect
    ''' or test.
    ''' </summary>
    Private Shared pSharedInstance As DbConnect = Nothing

    ''' <summary>
    ''' Every property reads and writes My.Settings directly. Instances hold no copy of their own,
    ''' so any DbConnect shows the currently stored values.
    ''' </summary>
    Friend Property DBConnIP As String
        Get
            Return My.Settings.ORA_ConnIP
        End Get
        Set(value As String)
            My.Settings.ORA_ConnIP = value
        End Set
    End Property

    Friend Property DBConnPort As String
        Get
            Return My.Settings.ORA_ConnPort
        End Get
        Set(value As String)
            My.Settings.ORA_ConnPort = value
        End Set
    End Property

    Friend Property DBSID As String
        Get
            Return My.Settings.ORA_SID
        End Get
        Set(value As String)
            My.Settings.ORA_SID = value
        End Set
    End Property

    Friend Property DBLoginUser As String
        Get
            Return My.Settings.ORA_LoginUser
        End Get
        Set(value As String)
            My.Settings.ORA_LoginUser = value
        End Set
    End Property

    Friend Property DBLoginPwd As String
        Get
            Return My.Settings.ORA_LoginPwd
        End Get
        Set(value As String)
            My.Settings.ORA_LoginPwd = value
        End Set
    End Property

    ''' <summary>
    ''' True as soon as the connection object exists. It does not tell whether the connection is
    ''' open or the database can be reached.
    ''' </summary>
    Friend ReadOnly Property isValid As Boolean
        'connection is valid, when oracle-Connection-Object exists
        Get
            Return (pOraConn IsNot Nothing)
        End Get
    End Property

#End Region 'Properties




#Region "Basic"


    'Gets the TORTERIOMap-OracleDB-Connection
    Friend Shared Function getDbConn(ByVal SendMsgBox As Boolean, ByVal ResetConnection As Boolean) As DbConnect
        ' Passes the stored settings, so once a shared instance exists this returns it unless a
        ' reset is asked for.
        Return getDbConn(SendMsgBox, My.Settings.ORA_LoginUser, My.Settings.ORA_LoginPwd,
                                     My.Settings.ORA_ConnIP, My.Settings.ORA_ConnPort, My.Settings.ORA_SID, ResetConnection)

    End Function

    ''' <summary>
    ''' Hands out one shared DbConnect. A new one is built only when ResetConnection is set, no
    ''' valid one exists, or any of the five values differs from the stored settings. The connection
    ''' is created but not opened; each caller opens and closes it.
    ''' </summary>
    Friend Shared Function getDbConn(ByVal SendMsgBox As Boolean, ByVal UserName As String, ByVal Pwd As String,
                                   ByVal IP As String, ByVal Port As String, ByVal SID As String, ByVal ResetConnection As Boolean) As DbConnect


        'prepare result as nothing
        Dim tResult As DbConnect = Nothing

        'first check if shared-connection already exists (and matching settings)
        If (Not ResetConnection) _
                AndAlso (pSharedInstance IsNot Nothing) _
                AndAlso (pSharedInstance.isValid) _
                AndAlso UserName = pSharedInstance.DBLoginUser _
                AndAlso Pwd = pSharedInstance.DBLoginPwd _
                AndAlso IP = pSharedInstance.DBConnIP _
                AndAlso Port = pSharedInstance.DBConnPort _
                AndAlso SID = pSharedInstance.DBSID Then

            'if shared-connection valid, and matching settings, then use shared-Connection
            tResult = pSharedInstance

        Else

            'create a new connection
            Try
                'get connection-string
                Dim tConnStr As String = getConnStr(UserName, Pwd, IP, Port, SID)

                'create the connection
                Dim tConn As New Oracle.DataAccess.Client.OracleConnection(tConnStr)

                'check result
                If tConn IsNot Nothing Then
                    'success

                    'create new DbConnect
                    Dim tDbConnect As New DbConnect()
                    'save the connection
                    tDbConnect.pOraConn = tConn
                    'save parameters as Properties
                    tDbConnect.DBLoginUser = UserName
                    ' These setters write My.Settings, so the new values replace the stored ones
                    ' for every instance, and Save below makes them persist.
                    tDbConnect.DBLoginPwd = Pwd
                    tDbConnect.DBConnIP = IP
                    tDbConnect.DBConnPort = Port
                    tDbConnect.DBSID = SID
                    'save settings
                    My.Settings.Save()

                    'save instance in module-variable, as shard-connection
                    pSharedInstance = tDbConnect

                    'prepare result
                    tResult = tDbConnect
                Else
                    'failed to open connection to db
                    'report error
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Error connecting to OracleDB",
                                                          msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                    'send msgbox
                    If SendMsgBox Then MsgBox("Error connecting to OracleDB")

                    'reset shared instance
                    pSharedInstance = Nothing
                End If

            Catch ex As Exception
                'report error
                Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Error connecting to OracleDB (2)",
                                                      msgExcp:=ex,
                                                      msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)

                'reset shared instance
                pSharedInstance = Nothing
            End Try
        End If

        ' Nothing when creating the connection threw. The reason is in the messages, and no
        ' message box is shown on that path.
        Return tResult
    End Function

    ''' <summary>
    ''' Testing values other than the stored ones saves them to My.Settings through getDbConn before
    ''' the test runs, whether or not the test succeeds.
    ''' </summary>
    Friend Shared Function connectionCheck(ByVal ShowErr As Boolean, ByVal UserName As String, ByVal Pwd As String,
                                   ByVal IP As String, ByVal Port As String, ByVal SID As String) As Boolean

        connectionCheck = False

        'get last error-nummer
        Dim tLastMsgID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
        'get a new connection: the bound text boxes have already put the values into the settings,
        'so the shared connection would always match them and the check would test the old one
        Dim tDbConn As DbConnect = getDbConn(SendMsgBox:=False, UserName:=UserName, Pwd:=Pwd, IP:=IP, Port:=Port, SID:=SID, ResetConnection:=True)

        'check result
        If (tDbConn IsNot Nothing) AndAlso (tDbConn.isValid) Then

            'test connectionsetting
            Try
                ' Opening is the actual test. The session language is set for this session only,
                ' and the connection is closed again right after.
                tDbConn.pOraConn.Open()
                Dim tSessionInfo As Oracle.DataAccess.Client.OracleGlobalization = tDbConn.pOraConn.GetSessionInfo
                tSessionInfo.Language = "GERMAN"
                tDbConn.pOraConn.SetSessionInfo(tSessionInfo)
                tDbConn.pOraConn.Close()
                'success
                MsgBox("Connection successful")
                connectionCheck = True

            Catch ex As Exception
                'report error
                TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Connection failed", msgExcp:=ex, msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)

                'remove connection
                If tDbConn.pOraConn IsNot Nothing Then
                    ' After a failed test the connection object is dropped and the shared instance
                    ' cleared, so the next getDbConn builds a new one.
                    tDbConn.pOraConn.Dispose()
                    tDbConn.pOraConn = Nothing
                End If

                'remove shared connection
                pSharedInstance = Nothing

            End Try

        Else
            'if connection not valid
            'report error
            TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Connection failed", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
        End If

        'show errors if desired
        If (tLastMsgID < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)) AndAlso ShowErr Then
            ' Only messages added since tLastMsgID are shown, so earlier ones are not repeated.
            Call TORTERIOTools.TORTERIOMessaging.MessagesShow(tLastMsgID, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, True, False)
        End If

    End Function

    ''' <summary>
    ''' Values are inserted unescaped, e.g. User "u", PWD "p", host "h", port "1521", SID "s" give
    ''' "User Id=u;Password=p;Data
    ''' Source=(DESCRIPTION=(ADDRESS=(PROTOCOL=TCP)(HOST=h)(PORT=1521))(CONNECT_DATA=(SID=s)));". A
    ''' ';' or a parenthesis in any value changes the structure of the string.
    ''' </summary>
    Private Shared Function getConnStr(ByVal User As String, ByVal PWD As String, ByVal HostIP As String, ByVal Port As String, ByVal SID As String) As String

        getConnStr = ""
        getConnStr = getConnStr & "User Id=" & User & ";"
        getConnStr = getConnStr & "Password=" & PWD & ";"
        getConnStr = getConnStr & "Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL=TCP)(HOST=" & HostIP & ")(PORT=" & Port & "))(CONNECT_DATA=(SID=" & SID & ")));"

    End Function

    ''' <summary>
    ''' Runs every line starting with INSERT from each .sql file in the folder. Other lines are
    ''' skipped, and failed inserts show up only as a per-file count in the debug output.
    ''' </summary>
    Public Shared Sub importSQLs()

        'get last error-nummer
        Dim tLastMsgID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
        'get connection
        Dim tDbConn As DbConnect = getDbConn(SendMsgBox:=True, ResetConnection:=False)
        tDbConn.pOraConn.Open()
        Try
            Try
                Dim tSqlFiles() As String = System.IO.Directory.GetFiles("E:\Data\SqlExport\DATA_TABLE", "*.sql")

                For Each tImportFile As String In tSqlFiles
                    Debug.Print(tImportFile)

                    Dim fileStream As New System.IO.FileStream(tImportFile, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
                    Dim tSTM As New System.IO.StreamReader(fileStream)
                    Try
                        tSTM.BaseStream.Seek(0, IO.SeekOrigin.Begin)

                        Dim tRecCount As Integer = 0
                        Dim tErrCount As Integer = 0
                        Do While tSTM.Peek() > -1
                            tRecCount += 1

                            'every 500 command commit
                            If (tRecCount Mod 500) = 0 Then
                                Dim tComm As Oracle.DataAccess.Client.OracleCommand = tDbConn.pOraConn.CreateCommand
                                tComm.CommandText = "commit"
                                tComm.ExecuteNonQuery()
                            End If

                            'read next line
                            Dim tCurLine As String = tSTM.ReadLine()

                            ' Each INSERT must fit on one line and end in exactly one ';', since the
                            ' last character is cut off below. Every "VALIS." in the line, including
                            ' inside values, becomes "C##VALIS.".
                            If tCurLine.ToUpper.StartsWith("INSERT") Then
                                'change SchemaName in insert-sql-command
                                tCurLine = tCurLine.Replace("VALIS.", "C##VALIS.")
                                'remove last character (";")
                                tCurLine = tCurLine.Substring(0, tCurLine.Length - 1)


                                'execute insert-statement
                                Dim tComm As Oracle.DataAccess.Client.OracleCommand = tDbConn.pOraConn.CreateCommand
                                tComm.CommandText = tCurLine
                                Try
                                    tComm.ExecuteNonQuery()
                                Catch ex As Exception
                                    ' A failing insert is only counted, and the loop goes on with the
                                    ' next line.
                                    tErrCount += 1
                                End Try


                            End If


                        Loop

                        Debug.Print("ErrCount: " & tErrCount.ToString & " in file: " & tImportFile)
                    Finally
                        ' The file is closed also when a commit or a read throws.
                        tSTM.Close()
                        fileStream.Close()
                        fileStream.Dispose()
                    End Try

                Next
                Debug.Print("X")
            Catch ex As Exception
                'report error
                TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Error importing data from SQL-files", msgExcp:=ex, msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
            End Try
        Finally
            ' Runs even when a file fails, so the connection opened above is closed.
            If tDbConn.pOraConn.State = ConnectionState.Open Then pSharedInstance.pOraConn.Close() 'close connection

        End Try


        'show errors if desired
        If (TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All) > tLastMsgID) Then
            Call TORTERIOTools.TORTERIOMessaging.MessagesShow(tLastMsgID, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False)
        End If

    End Sub

    'Shared Functions for connection and getting Data and tables
    ''' <summary>
    ''' Function for opening and returning a DataTable out of an Oracle tableName
    ''' </summary>
    ''' <param name="TablePrefix"></param>
    ''' <returns>Data from SQL as DataTable</returns>
    ''' <remarks></remarks>
    Shared pTableCached_PUNKT As DataTable = Nothing 'opened version
    Shared pTableCached_PUNKT_TableName As String = "" 'we need this, because not all DataRows have/need a TablePrefix (e.g. "TEST_123_") when called so the cashing is only useful, when there is only one Table
    ''' <summary>
    ''' Caches one PUNKT table at a time, keyed only by its full name, and a different prefix
    ''' discards the cached table and reloads. An empty or failed load is not cached and gives
    ''' Nothing, so the next call queries again.
    ''' </summary>
    Private Shared Function getTableCached_PUNKT(ByVal TablePrefix As String) As DataTable

        'get correct points-table-name
        Dim tTableName = getPointTableName(TablePrefix)
        'check if the requested table is allready cached
        If pTableCached_PUNKT_TableName <> tTableName Then

            'we should never have a open table, when we have a different tablename here
            If pTableCached_PUNKT IsNot Nothing Then
                pTableCached_PUNKT.Dispose()
                pTableCached_PUNKT = Nothing
                pTableCached_PUNKT_TableName = ""
            End If

            'open the dataTable
            Dim tTable As DataTable = getData(("SELECT * FROM " & tTableName), False, True, tTableName)
            'did we get a valid result?
            If (tTable IsNot Nothing) AndAlso (tTable.Rows.Count > 0) Then
                'Create Primary key
                tTable.PrimaryKey = {tTable.Columns.Item("ID")}
                'accept changes adding the new index
                tTable.AcceptChanges()
                'save the results in the cached variables
                pTableCached_PUNKT = tTable
                ' The name is stored only together with a loaded table. IDs must be unique and
                ' non-null, as setting the primary key above throws otherwise.
                pTableCached_PUNKT_TableName = tTableName
            End If
        End If

        'return result
        Return pTableCached_PUNKT
    End Function

    Shared pTableCached_SYMBOL As DataTable = Nothing 'opened version
    Shared pTableCached_SYMBOL_TableName As String = "" 'we need this, because not all DataRows have/need a TablePrefix (e.g. "TEST_123_") when called so the cashing is only useful, when there is only one Table
    ''' <summary>
    ''' Same caching rules as getTableCached_PUNKT, for the SYMBOL table.
    ''' </summary>
    Private Shared Function getTableCached_SYMBOL(ByVal TablePrefix As String) As DataTable

        'get correct table-name
        Dim tTableName = getSymbolTableName(TablePrefix)
        'check if the requested table is allready cached
        If pTableCached_SYMBOL_TableName <> tTableName Then

            'we should never have a open table, when we have a different tablename here
            If pTableCached_SYMBOL IsNot Nothing Then
                pTableCached_SYMBOL.Dispose()
                pTableCached_SYMBOL = Nothing
                pTableCached_SYMBOL_TableName = ""
            End If

            'open the dataTable
            Dim tTable As DataTable = getData(("SELECT * FROM " & tTableName), False, True, tTableName)
            'did we get a valid result?
            If (tTable IsNot Nothing) AndAlso (tTable.Rows.Count > 0) Then
                'Create Primary key
                tTable.PrimaryKey = {tTable.Columns.Item("ID")}
                'accept changes adding the new index
                tTable.AcceptChanges()
                'save the results in the cached variables
                pTableCached_SYMBOL = tTable
                pTableCached_SYMBOL_TableName = tTableName
            End If
        End If

        'return result
        Return pTableCached_SYMBOL
    End Function


    Shared pTableCached_GRAPHIC As DataTable = Nothing 'opened version
    Shared pTableCached_GRAPHIC_TableName As String = "" 'we need this, because not all DataRows have/need a TablePrefix (e.g. "TEST_123_") when called so the cashing is only useful, when there is only one Table
    ''' <summary>
    ''' Same caching rules as getTableCached_PUNKT, for the GRAFIK table.
    ''' </summary>
    Private Shared Function getTableCached_GRAPHIC(ByVal TablePrefix As String) As DataTable

        'get correct table-name
        Dim tTableName = getGraphicTableName(TablePrefix)
        'check if the requested table is allready cached
        If pTableCached_GRAPHIC_TableName <> tTableName Then

            'we should never have a open table, when we have a different tablename here
            If pTableCached_GRAPHIC IsNot Nothing Then
                pTableCached_GRAPHIC.Dispose()
                pTableCached_GRAPHIC = Nothing
                pTableCached_GRAPHIC_TableName = ""
            End If

            'open the dataTable
            Dim tTable As DataTable = getData(("SELECT * FROM " & tTableName), False, True, tTableName)
            'did we get a valid result?
            If (tTable IsNot Nothing) AndAlso (tTable.Rows.Count > 0) Then
                'Create Primary key
                tTable.PrimaryKey = {tTable.Columns.Item("ID")}
                'accept changes adding the new index
                tTable.AcceptChanges()
                'save the results in the cached variables
                pTableCached_GRAPHIC = tTable
                pTableCached_GRAPHIC_TableName = tTableName
            End If
        End If

        'return result
        Return pTableCached_GRAPHIC
    End Function


    Shared pTableCached_POLYGON As DataTable = Nothing 'opened version
    Shared pTableCached_POLYGON_TableName As String = "" 'we need this, because not all DataRows have/need a TablePrefix (e.g. "TEST_123_") when called so the cashing is only useful, when there is only one Table
    ''' <summary>
    ''' Same caching rules as getTableCached_PUNKT, for the FLAECHE table.
    ''' </summary>
    Private Shared Function getTableCached_POLYGON(ByVal TablePrefix As String) As DataTable

        'get correct table-name
        Dim tTableName = getPolygonTableName(TablePrefix)
        'check if the requested table is allready cached
        If pTableCached_POLYGON_TableName <> tTableName Then
            'we should never have a open table, when we have a different tablename here
            If pTableCached_POLYGON IsNot Nothing Then
                pTableCached_POLYGON.Dispose()
                pTableCached_POLYGON = Nothing
                pTableCached_POLYGON_TableName = ""
            End If

            'open the dataTable
            Dim tTable As DataTable = getData(("SELECT * FROM " & tTableName), False, True, tTableName)
            'did we get a valid result?
            If (tTable IsNot Nothing) AndAlso (tTable.Rows.Count > 0) Then
                'Create Primary key
                tTable.PrimaryKey = {tTable.Columns.Item("ID")}
                'accept changes adding the new index
                tTable.AcceptChanges()
                'save the results in the cached variables
                pTableCached_POLYGON = tTable
                pTableCached_POLYGON_TableName = tTableName
            End If
        End If

        'return result
        Return pTableCached_POLYGON
    End Function

    Shared pTableCached_BESCHRIFTUNG As DataTable = Nothing 'opened version
    Shared pTableCached_BESCHRIFTUNG_TableName As String = "" 'we need this, because not all DataRows have/need a TablePrefix (e.g. "TEST_123_") when called so the cashing is only useful, when there is only one Table
    ''' <summary>
    ''' Same caching rules as getTableCached_PUNKT, for the BESCH table.
    ''' </summary>
    Private Shared Function getTableCached_BESCHRIFTUNG(ByVal TablePrefix As String) As DataTable

        'get correct table-name
        Dim tTableName = getBeschriftungTableName(TablePrefix)
        'check if the requested table is allready cached
        If pTableCached_BESCHRIFTUNG_TableName <> tTableName Then

            'we should never have a open table, when we have a different tablename here
            If pTableCached_BESCHRIFTUNG IsNot Nothing Then
                pTableCached_BESCHRIFTUNG.Dispose()
                pTableCached_BESCHRIFTUNG = Nothing
                pTableCached_BESCHRIFTUNG_TableName = ""
            End If

            'open the dataTable
            Dim tTable As DataTable = getData(("SELECT * FROM " & tTableName), False, True, tTableName)
            'did we get a valid result?
            If (tTable IsNot Nothing) AndAlso (tTable.Rows.Count > 0) Then
                'Create Primary key
                tTable.PrimaryKey = {tTable.Columns.Item("ID")}
                'accept changes adding the new index
                tTable.AcceptChanges()
                'save the results in the cached variables
                pTableCached_BESCHRIFTUNG = tTable
                pTableCached_BESCHRIFTUNG_TableName = tTableName
            End If
        End If

        'return result
        Return pTableCached_BESCHRIFTUNG
    End Function


    ''' <summary>
    ''' Function returning a Row of a Points-table by given ID
    ''' </summary>
    ''' <param name="PntID"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getPoint(ByVal PntID As Integer,
                                    ByVal TablePrefix As String) As DataRow

        Dim FoundPnt As DataRow = Nothing

        'get data
        Dim tPntTable As DataTable = getTableCached_PUNKT(TablePrefix)

        If tPntTable IsNot Nothing Then
            ' First throws when no row has this ID, and Field(Of Long) requires ID to be read as
            ' Int64. Only an empty or missing table gives Nothing.
            FoundPnt = (From T In pTableCached_PUNKT
                         Where T.Field(Of Long)("ID") = PntID
                         Select T).First
        End If

        Return FoundPnt

    End Function

    ''' <summary>
    ''' Function returning a Rows of a Points-table by given IDs
    ''' </summary>
    ''' <param name="PntIDs"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getPoints(ByVal PntIDs() As Integer,
                                    ByVal TablePrefix As String) As DataRow()
        ' Joined as "4,8,6". An empty array gives "ID IN ()", which DataTable.Select rejects.
        Return getPoints(String.Join(",", PntIDs), TablePrefix)
    End Function

    Friend Shared Function getPoints(ByVal PntIDsStr As String,
                                    ByVal TablePrefix As String) As DataRow()

        Dim FoundGrpPnt As DataRow() = Nothing

        'get data
        Dim tPntTable As DataTable = getTableCached_PUNKT(TablePrefix)

        'check result
        If tPntTable IsNot Nothing Then

            'select grouppoints
            Dim PntIDstr4Sel As String = "(" & PntIDsStr & ")"
            ' Select with IN returns each matching row once, in table order, so sortRows below
            ' restores the requested order and any repeated IDs.
            Dim tFoundGrpPnt() As DataRow = pTableCached_PUNKT.Select("ID IN " & PntIDstr4Sel)
            'check result
            If (tFoundGrpPnt IsNot Nothing) AndAlso (tFoundGrpPnt.Count > 0) Then
                'success

                'sort rows by element-sequence
                'We need to sort the Points, becaues the order defines the outline of the polygon
                'prepare array
                Dim SeqArr() As String = PntIDsStr.Split(","c)
                FoundGrpPnt = sortRows(tFoundGrpPnt, SeqArr)

            End If
        End If

        Return FoundGrpPnt

    End Function

    ''' <summary>
    ''' Function returning a Row of a Symbol-table by given ID
    ''' </summary>
    ''' <param name="SymbID"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getSymbol(ByVal SymbID As Integer,
                                    ByVal TablePrefix As String) As DataRow

        Dim FoundSymbol As DataRow = Nothing

        'get data
        Dim tSymbolTable As DataTable = getTableCached_SYMBOL(TablePrefix)

        If tSymbolTable IsNot Nothing Then
            ' Same lookup rules as getPoint: a missing ID throws.
            FoundSymbol = (From T In pTableCached_SYMBOL
                         Where T.Field(Of Long)("ID") = SymbID
                         Select T).First
        End If

        Return FoundSymbol

    End Function

    ''' <summary>
    ''' Function returning a Row of a Segment-table by given ID
    ''' </summary>
    ''' <param name="LineID"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getSegment(ByVal LineID As Integer,
                                    ByVal TablePrefix As String) As DataRow

        Dim FoundSegment As DataRow = Nothing

        'get data
        Dim tSegmentTable As DataTable = getTableCached_GRAPHIC(TablePrefix)

        If tSegmentTable IsNot Nothing Then
            ' Same lookup rules as getPoint: a missing ID throws.
            FoundSegment = (From T In pTableCached_GRAPHIC
                         Where T.Field(Of Long)("ID") = LineID
                         Select T).First
        End If

        Return FoundSegment

    End Function

    ''' <summary>
    ''' Function returning Rows of a Segment-table by given IDs and TableName
    ''' </summary>
    ''' <param name="LineIDs"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getSegments(ByVal LineIDs() As Integer,
                                    ByVal TablePrefix As String) As DataRow()
        ' Same ID-list rules as getPoints.
        Return getSegments(String.Join(",", LineIDs), TablePrefix)
    End Function

    ''' <summary>
    ''' Function returning Rows of a Segment-table by given IDs and TableName
    ''' </summary>
    ''' <param name="LineIDsStr"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getSegments(ByVal LineIDsStr As String,
                                    ByVal TablePrefix As String) As DataRow()

        Dim FoundSegments As DataRow() = Nothing

        'get data
        Dim tSegmentTable As DataTable = getTableCached_GRAPHIC(TablePrefix)

        'check result
        If tSegmentTable IsNot Nothing Then
            'select segments
            Dim LinIDstr4Sel As String = "(" & LineIDsStr & ")"
            Dim tFoundGrpLn() As DataRow = pTableCached_GRAPHIC.Select("ID IN " & LinIDstr4Sel)
            'check result
            If (tFoundGrpLn IsNot Nothing) AndAlso (tFoundGrpLn.Count > 0) Then
                'success

                'sort rows by element-sequence
                'We need to sort the Points, becaues the order defines the outline of the polygon
                'prepare array
                Dim SeqArr() As String = LineIDsStr.Split(","c)
                FoundSegments = sortRows(tFoundGrpLn, SeqArr)

            End If
        End If

        'return result
        Return FoundSegments

    End Function


    ''' <summary>
    ''' Function returning Rows of a FLaeche-table by given IDs and TableName
    ''' </summary>
    ''' <param name="LineIDsStr"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getPolygons(ByVal LineIDsStr As String,
                                    ByVal TablePrefix As String) As DataRow()

        Dim FoundPolygons As DataRow() = Nothing

        'get data
        Dim tPolygonTable As DataTable = getTableCached_POLYGON(TablePrefix)

        'check result
        If tPolygonTable IsNot Nothing Then


            'select Polygons
            Dim PolyIDstr4Sel As String = "(" & LineIDsStr & ")"
            Dim tFoundGrpPoly() As DataRow = pTableCached_POLYGON.Select("ID IN " & PolyIDstr4Sel)
            'check result
            If (tFoundGrpPoly IsNot Nothing) AndAlso (tFoundGrpPoly.Count > 0) Then
                'success

                'sort rows by element-sequence
                'We need to sort the Points, becaues the order defines the outline of the polygon
                'prepare array
                Dim SeqArr() As String = LineIDsStr.Split(","c)
                FoundPolygons = sortRows(tFoundGrpPoly, SeqArr)

            End If
        End If

        'return result
        Return FoundPolygons

    End Function

    ''' <summary>
    ''' Function returning a Row of a Beschriftung-table by given ID
    ''' </summary>
    ''' <param name="BeschID"></param>
    ''' <param name="TablePrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getBeschriftung(ByVal BeschID As Integer,
                                    ByVal TablePrefix As String) As DataRow

        Dim FoundBeschriftung As DataRow = Nothing

        'get data
        Dim tBeschriftungTable As DataTable = getTableCached_BESCHRIFTUNG(TablePrefix)

        If tBeschriftungTable IsNot Nothing Then
            ' Same lookup rules as getPoint: a missing ID throws.
            FoundBeschriftung = (From T In pTableCached_BESCHRIFTUNG
                         Where T.Field(Of Long)("ID") = BeschID
                         Select T).First
        End If

        Return FoundBeschriftung

    End Function

    ''' <summary>
    ''' Functions returns the same DataRow as given, but in a sorted order accoring to a sorted array like "4", "8", "6", "2"
    ''' </summary>
    ''' <param name="SourceRows"></param>
    ''' <param name="IDStrArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function sortRows(ByRef SourceRows() As DataRow, ByRef IDStrArr() As String) As DataRow()
        ' One result slot per requested ID, so a repeated ID appears once per occurrence, e.g.
        ' "4","8","4" gives three rows.
        Dim tResultRows(IDStrArr.GetUpperBound(0)) As DataRow

        ' The returned rows belong to this copy, not to the cached table, so edits to them never
        ' reach the cache.
        Dim tResultTable As DataTable = SourceRows.CopyToDataTable

        For tIdx As Integer = IDStrArr.GetLowerBound(0) To IDStrArr.GetUpperBound(0)
            Dim tID As String = IDStrArr(tIdx)
            ' IDs go into the filter as text, so each must be a plain number.
            Dim tSingleRows As DataRow() = tResultTable.Select("ID =" & tID)
            ' Every requested ID must be among SourceRows, otherwise tSingleRows is empty and
            ' indexing it throws.
            tResultRows(tIdx) = tSingleRows(0)
        Next

        Return tResultRows

    End Function

    ''' <summary>
    ''' Table names are the prefix plus a fixed suffix, e.g. "TEST_123_" gives "TEST_123_PUNKT".
    ''' </summary>
    Private Shared Function getPointTableName(ByVal TablePrefix As String) As String
        Return TablePrefix & "PUNKT"
    End Function

    Private Shared Function getSymbolTableName(ByVal TablePrefix As String) As String
        Return TablePrefix & "SYMBOL"
    End Function

    Private Shared Function getGraphicTableName(ByVal TablePrefix As String) As String
        Return TablePrefix & "GRAFIK"
    End Function

    Private Shared Function getPolygonTableName(ByVal TablePrefix As String) As String
        Return TablePrefix & "FLAECHE"
    End Function

    Private Shared Function getBeschriftungTableName(ByVal TablePrefix As String) As String
        Return TablePrefix & "BESCH"
    End Function

    ''' <summary>
    ''' Function returning the Tableprefix of a given DataRow
    ''' </summary>
    ''' <param name="Row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getTablePrefix(ByRef Row As DataRow) As String
        ' Keeps the first two underscore-separated parts, e.g. "TEST_123_PUNKT" gives "TEST_123_".
        ' A table name without an underscore throws.
        Return getTablePrefix(Row.Table)
    End Function

    ''' <summary>
    ''' Function returning the Tableprefix of a given DataTable
    ''' </summary>
    ''' <param name="TB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getTablePrefix(ByRef TB As DataTable) As String
        'get Table-Name
        Dim tTableName As String = TB.TableName
        'split Tablename by underscore
        Dim tTableNmElms As String() = tTableName.Split(New Char() {"_"c})
        'prepare result
        getTablePrefix = tTableNmElms(0) & "_" & tTableNmElms(1) & "_"
    End Function

    ''' <summary>
    ''' Returns the second underscore-separated part, e.g. "TEST_123_PUNKT" gives "123". A name
    ''' without an underscore throws.
    ''' </summary>
    Friend Shared Function getTableID(ByRef TableName As String) As String

        'split Tablename by underscore
        Dim tTableNmElms As String() = TableName.Split(New Char() {"_"c})
        'prepare result
        getTableID = tTableNmElms(1)
    End Function

    'Get data in a datatable via sql-statement
    Public Shared Function getData(ByVal SqlStr As String, ByVal EvalSpatialGeom As Boolean, ByVal convertVARRAY As Boolean, ByVal ReturnTableName As String) As DataTable

        ' Returns Nothing on any failure. An empty result set still gives a table with its columns
        ' and no rows.
        getData = Nothing

        Dim tConn As DbConnect = Nothing
        Dim tDataAdapter As Oracle.DataAccess.Client.OracleDataAdapter = Nothing
        Dim tOraReader As Oracle.DataAccess.Client.OracleDataReader = Nothing
        Dim tOraCommand As Oracle.DataAccess.Client.OracleCommand = Nothing

        Try

            'get connection
            tConn = getDbConn(False, ResetConnection:=False)

            'check result
            If (tConn IsNot Nothing) AndAlso (tConn.isValid) Then

                'open connection
                tConn.pOraConn.Open()

                'get adapter
                tDataAdapter = New Oracle.DataAccess.Client.OracleDataAdapter(SqlStr, tConn.pOraConn)

                'check result
                If tDataAdapter IsNot Nothing Then

                    'Fill schema
                    Dim tResultTable As New DataTable(ReturnTableName)
                    ' FillSchema only creates the columns with their provider types. Rows are read
                    ' by hand below so the geometry and array columns can be converted per value.
                    tDataAdapter.FillSchema(tResultTable, SchemaType.Mapped)

                    'search for geometry-column
                    Dim tGeomColName As String = ""
                    If EvalSpatialGeom Then
                        For Each tmpCol As DataColumn In tResultTable.Columns
                            ' Only the first SdoGeometry column gets a converted companion; later
                            ' ones stay raw.
                            If tmpCol.DataType.IsAssignableFrom(GetType(SdoGeometry)) Then
                                'found SdoGeometry-column
                                'save name
                                tGeomColName = tmpCol.ColumnName

                                'add new column for Spatial representation and data-type
                                Dim tNewColumn As New DataColumn(ColumnName_TORTERIOSpatialObject, GetType(List(Of TORTERIOGisGeom.GisGeomBase)))
                                ' The companion column is appended last. For every other column
                                ' tFldIdx therefore still matches the reader's field index, and
                                ' the geometry column is always read before the companion within
                                ' the same row.
                                tResultTable.Columns.Add(tNewColumn)

                                Exit For
                            End If
                        Next
                    End If

                    'search for VARRAYs
                    Dim tVArrayCols As List(Of String) = Nothing
                    If convertVARRAY Then
                        tVArrayCols = New List(Of String)
                        For Each tmpCol As DataColumn In tResultTable.Columns
                            ' The type is switched to String while the table is still empty. Array
                            ' values are then stored as joined text below.
                            If tmpCol.DataType.BaseType.Equals(GetType(Array)) Then
                                'found Array-column
                                'save name
                                tmpCol.DataType = GetType(String)
                                tVArrayCols.Add(tmpCol.ColumnName)

                            End If
                        Next
                    End If

                    'create command
                    tOraCommand = New Oracle.DataAccess.Client.OracleCommand(SqlStr, tConn.pOraConn)
                    'execute command
                    tOraReader = tOraCommand.ExecuteReader()

                    'read reader
                    Do While tOraReader.Read

                        'get values
                        Dim ValuesArr(tResultTable.Columns.Count - 1) As Object
                        Dim tGeomObj As SdoGeometry = Nothing
                        For tFldIdx As Integer = 0 To tResultTable.Columns.Count - 1
                            Try
                                Dim tColName As String = tResultTable.Columns(tFldIdx).ColumnName
                                Select Case tColName
                                    Case tGeomColName
                                        tGeomObj = tOraReader(tFldIdx)
                                        ValuesArr(tFldIdx) = tOraReader(tFldIdx)
                                    Case ColumnName_TORTERIOSpatialObject
                                        ' The companion column's index lies beyond the reader's
                                        ' fields, so it is filled only from tGeomObj and never
                                        ' read from tOraReader.
                                        If tGeomObj IsNot Nothing Then ValuesArr(tFldIdx) = SDOtoTORTERIOGeom(tGeomObj)
                                    Case Else
                                        If convertVARRAY AndAlso (tVArrayCols.Contains(tColName)) Then
                                            'Get representation of Array-column
                                            Dim tVal As Object = Nothing
                                            Try
                                                tVal = tOraReader(tFldIdx)
                                                If tVal Is Nothing Then
                                                    ValuesArr(tFldIdx) = Nothing
                                                Else
                                                    'represent the array-categories
                                                    If TypeOf tVal Is Double() Then
                                                        ' Arrays become comma-joined text, e.g. {3, 7, 12}
                                                        ' gives "3,7,12". Other array types are stored as
                                                        ' returned.
                                                        ValuesArr(tFldIdx) = String.Join(",", TryCast(tVal, Double()))
                                                    ElseIf TypeOf tVal Is Integer() Then
                                                        ValuesArr(tFldIdx) = String.Join(",", TryCast(tVal, Integer()))
                                                    Else
                                                        ValuesArr(tFldIdx) = tVal
                                                    End If
                                                End If

                                            Catch ex As Exception
                                                ValuesArr(tFldIdx) = Nothing
                                            End Try
                                        Else
                                            ValuesArr(tFldIdx) = tOraReader(tFldIdx)
                                        End If
                                End Select
                            Catch ex As Exception
                                ' A field that fails to read is stored as Nothing and the row is
                                ' still added.
                                ValuesArr(tFldIdx) = Nothing
                            End Try

                        Next tFldIdx

                        'add data to results
                        tResultTable.Rows.Add(ValuesArr)
                        ' Cleared per row so a row without geometry never gets the previous row's
                        ' shape.
                        tGeomObj = Nothing

                    Loop

                    'reset searcesults
                    getData = tResultTable

                Else
                    'failed to open connection to db
                    'report error
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Connection to database failed (3)",
                                                          msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                End If

            Else
                'failed to open connection to db
                'report error
                Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Error getting connection to database",
                                                      msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
            End If

        Catch ex As Exception
            'report error
            If UC_ValisMain.pIsInitializing Then
                ' During UC_ValisMain initialisation the same failure is logged as Info instead of
                ' Err. The SQL text is part of the message in both cases.
                Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Connection to database failed (2)" & vbNewLine & "SqlStr: " & SqlStr,
                                                      msgExcp:=ex,
                                                      msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Info)
            Else
                Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Connection to database failed (2)" & vbNewLine & "SqlStr: " & SqlStr,
                                                      msgExcp:=ex,
                                                      msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
            End If

        Finally

            'dispose commands
            If tOraCommand IsNot Nothing Then
                tOraCommand.Dispose()
            End If

            'dispose reader
            If tOraReader IsNot Nothing Then
                tOraReader.Dispose()
            End If

            'dispose adapter
            If tDataAdapter IsNot Nothing Then
                tDataAdapter.Dispose()
            End If

            'close connection
            If (tConn IsNot Nothing) AndAlso (tConn.pOraConn IsNot Nothing) AndAlso (tConn.pOraConn.State = ConnectionState.Open) Then
                ' The shared connection is opened per call and closed here whenever it is open,
                ' including after an error.
                tConn.pOraConn.Close()
            End If


        End Try

    End Function

    Public Shared Function getTableColumns(ByVal TableName As String, ByVal toUpper As Boolean) As List(Of String)

        Dim tTemplateCols As New List(Of String)
        ' Single quotes are doubled for the literal. USER_TAB_COLUMNS lists only the connected
        ' user's tables, with names as stored, so TableName must match that case.
        Dim tSQLStr = "SELECT column_name FROM USER_TAB_COLUMNS WHERE table_name = '" & Replace(TableName, "'", "''") & "'"
        Dim tTabData As DataTable = getData(tSQLStr, False, False, "COLUMNS")
        If tTabData IsNot Nothing Then
            For Each tRow As DataRow In tTabData.Rows
                If toUpper Then
                    tTemplateCols.Add(tRow.Item("column_name").ToString.ToUpper)
                Else
                    tTemplateCols.Add(tRow.Item("column_name").ToString)
                End If
            Next
        End If

        ' No columns, an unknown table and a failed query all return Nothing rather than an empty
        ' list.
        If (tTemplateCols IsNot Nothing) AndAlso (tTemplateCols.Count = 0) Then
            tTemplateCols = Nothing
        End If

        Return tTemplateCols

    End Function

#End Region 'Basic

    ''' <summary>
    ''' Returns False on any error, including when getData gives Nothing, since the column loop then
    ''' fails.
    ''' </summary>
    Friend Shared Function fillDGV(ByVal SqlStr As String, ByRef DestDGV As DataGridView, ByVal ReturnTableName As String) As Boolean

        fillDGV = True

        Try

            ' Layout stays suspended while the columns are rebuilt and is resumed in Finally, even
            ' on error.
            DestDGV.SuspendLayout()
            'Destroy existing columns and rows
            DestDGV.DataSource = Nothing
            DestDGV.Rows.Clear()
            DestDGV.Columns.Clear()

            'fill data
            Dim tDataTab As DataTable = getData(SqlStr, EvalSpatialGeom:=False, convertVARRAY:=True, ReturnTableName:=ReturnTableName)

            ' The first binding lets the grid generate its own columns. Table columns it did not
            ' generate are then inserted as DGVTextBoxColumn.
            DestDGV.AutoGenerateColumns = True
            DestDGV.DataSource = tDataTab
            Dim tCols = DestDGV.Columns
            Dim tInsPos As Integer = 0

            For Each tmpDataColumn As DataColumn In tDataTab.Columns
                If Not tCols.Contains(tmpDataColumn.ColumnName) Then
                    DestDGV.Columns.Insert(tInsPos, New DGVTextBoxColumn(tmpDataColumn))
                End If
                ' tInsPos counts every table column, so an inserted column lands at the index it
                ' has in the DataTable.
                tInsPos += 1
            Next

            'Autogenerate columns to false
            ' The grid stays bound to the table: setting DataSource again would drop the generated
            ' columns (Mono's grid does so even with autogeneration off), leaving no columns to show.
            DestDGV.AutoGenerateColumns = False

        Catch ex As Exception
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Error filling DataGridView", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
            fillDGV = False

        Finally
            DestDGV.ResumeLayout()
        End Try


    End Function

    Private Shared Function SDOtoTORTERIOGeom(ByRef SdoObject As SdoGeometry) As List(Of TORTERIOGisGeom.GisGeomBase)

        SDOtoTORTERIOGeom = New List(Of TORTERIOGisGeom.GisGeomBase)

        If SdoObject IsNot Nothing Then
            Dim tGtype As String = SdoObject.Sdo_Gtype.ToString
            ' SDO_GTYPE is a four-digit number whose first digit is the dimension and last two
            ' digits the geometry type, so 2003 is a 2D polygon and 3001 a 3D point. Types that
            ' are only logged return an empty list, not Nothing.
            Select Case Right(tGtype, 2) 'Geometry
                Case "00" 'unknown
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geomtrytype not supported (yet): unknown Gtype: " & tGtype, msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                Case "01" 'point
                    Select Case Left(tGtype, 1)
                        Case "2"
                            '2D
                            Dim tPoint As TORTERIOGisGeom.GisGeomBase = New TORTERIOGisGeom.GisPoint(SdoObject.Point.X.Value, SdoObject.Point.Y.Value)
                            If tPoint IsNot Nothing Then
                                SDOtoTORTERIOGeom.Add(tPoint)
                            End If
                        Case "3"
                            '3D
                            Dim tPoint As TORTERIOGisGeom.GisGeomBase = New TORTERIOGisGeom.GisPoint(SdoObject.Point.X.Value, SdoObject.Point.Y.Value, SdoObject.Point.Z.Value)
                            If tPoint IsNot Nothing Then
                                SDOtoTORTERIOGeom.Add(tPoint)
                            End If
                        Case "4"
                            Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Invalid Geometrytype: unknown Gtype: " & tGtype, msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                    End Select
                Case "02" 'linestring
                    Dim tElemArr As Decimal() = SdoObject.ElemArray
                    ' For a line the third value of the first triplet is the interpretation: 1
                    ' means straight segments, and 2 or 3 produce no geometry and no message.
                    Select Case Decimal.ToInt32(tElemArr(2))
                        Case 1 'is 'Line String' or 'Point cluster'
                            ' Ordinates are read in pairs, or in triplets for a 3D line (first digit 3).
                            Dim tPntArr As List(Of TORTERIOGisGeom.GisPoint) = SDOtoTORTERIOPoints(SdoObject, tElemArr, Left(tGtype, 1) <> "3")
                            If tPntArr IsNot Nothing Then
                                Dim tPolyLines As New List(Of TORTERIOGisGeom.GisPolylineItem)
                                tPolyLines.Add(New TORTERIOGisGeom.GisPolylineItem(tPntArr))
                                Dim tPolyline As New TORTERIOGisGeom.GisPolyline(tPolyLines)
                                SDOtoTORTERIOGeom.Add(tPolyline)
                            End If
                        Case 2, 3 'is 'Arc or 'Spline'
                        Case Else
                            Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geomtrytype not supported: linestring with object interpretation = " & Decimal.ToInt32(tElemArr(2)).ToString & "'", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)

                        End Select
                Case "03" 'polygon
                    Select Case Left(tGtype, 1)
                        Case "2"
                            '2D
                            Dim tElemArr As Decimal() = SdoObject.ElemArray
                            Dim tOuterPolyLine As TORTERIOGisGeom.GisPolylineItem = Nothing
                            Dim tInnerPolyLines As New List(Of TORTERIOGisGeom.GisPolylineItem)
                            'split ElemArray in single Polygon-sections if numpolygons greater 0
                            While tElemArr.GetUpperBound(0) >= 0 'Numpolygons > 0


                                ' Each pass reads the type of the leading triplet, then passes
                                ' tElemArr ByRef to SDOtoTORTERIOPoints, which removes the
                                ' triplets it handled. The loop ends only when that call leaves
                                ' the array empty, so every branch taken there has to shorten it.
                                Dim EType As Integer = Decimal.ToInt32(tElemArr(1))

                                'Now ist is exactly one polygon
                                Dim tPntArr As List(Of TORTERIOGisGeom.GisPoint) = SDOtoTORTERIOPoints(SdoObject, tElemArr, True)

                                Select Case EType
                                    ' Both 1003 and 1005 fill the one outer outline. A second
                                    ' outer ring throws, so at most one GisPolygon comes out per
                                    ' geometry.
                                    Case 1003, 1005 'exterior polygon ring
                                        If tOuterPolyLine IsNot Nothing Then Throw New Exception("Multiple Outlines not supported (yet)")
                                        tOuterPolyLine = New TORTERIOGisGeom.GisPolylineItem(tPntArr)
                                    Case 2003 'interior polygon ring
                                        Dim tInnerPoly As New TORTERIOGisGeom.GisPolylineItem(tPntArr)
                                        tInnerPolyLines.Add(tInnerPoly)
                                    Case Else
                                        Throw New Exception("EType not supported (yet): '" & EType.ToString & "'")
                                End Select

                            End While

                            'create TorterioPolygon by outer and inner rings
                            If tOuterPolyLine IsNot Nothing Then
                                Dim tPolygon As New TORTERIOGisGeom.GisPolygon(tOuterPolyLine, tInnerPolyLines)
                                If tPolygon IsNot Nothing Then
                                    SDOtoTORTERIOGeom.Add(tPolygon)
                                End If
                            Else
                                ' The full ElemArray goes into the message so the rejected
                                ' geometry can be identified.
                                Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Error creating polygon from '" & String.Join(";", SdoObject.ElemArray) & "'", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)

                            End If
                        ' 3D polygons produce no geometry and no message; the same holds for
                        ' multipoints below.
                        Case "3"
                            '3D
                    End Select
                Case "04" 'Collection of Any Geometry
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geometrytype not supported: Collection of Any Geometry", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                Case "05" 'Multipoint
                Case "06" 'Multiline or multicurve
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geometrytype not supported: Multiline or Multicurve", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                Case "07" 'Multipolygon or multisurface
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geometrytype not supported: Multipolygon or Multisurface", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                Case "08" 'solid
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geometrytype not supported: Solid", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                Case "09" 'multisolids
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geometrytype not supported: Multisolid", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                Case Else 'Reserved
                    Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Geometrytype not supported: <reserved>", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
            End Select
        End If

    End Function

    Private Shared Function SDOtoTORTERIOPoints(ByRef SdoObject As SdoGeometry, ByRef tElemArr() As Decimal, ByVal is2D As Boolean) As List(Of TORTERIOGisGeom.GisPoint)

        SDOtoTORTERIOPoints = New List(Of TORTERIOGisGeom.GisPoint)

        ' The leading triplet holds the starting offset, the element type (2 for a line, 1003/2003
        ' for a ring, 1005 for a compound ring) and the interpretation, which for 1005 is the
        ' sub-element count.
        Dim tOffset As Integer = Decimal.ToInt32(tElemArr(0))
        Dim tEtype As Integer = Decimal.ToInt32(tElemArr(1))
        Dim tInterpretation As Integer = Decimal.ToInt32(tElemArr(2))

        'get all coordinates
        Dim tCoordArr As Decimal() = SdoObject.OrdinatesArray
        Dim tCoordIdx As Integer = 0

        Select Case tEtype
            Case 2 'is 'Line String' or 'Point cluster'
                Select Case tInterpretation
                    Case 1 ' this is just a point-cluster or a single line-string
                        Dim tPntArr As New List(Of TORTERIOGisGeom.GisPoint)
                        If is2D Then '2D
                            ' Ordinates are read pairwise from index 0, e.g. {10,20,30,40} gives
                            ' (10,20) and (30,40). The count must be even (a multiple of 3 in the
                            ' 3D branch), or the last read runs past the end of the array.
                            For tCoordIdx = tCoordArr.GetLowerBound(0) To tCoordArr.GetUpperBound(0) Step 2
                                Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)))
                                tPntArr.Add(pt)

                            Next
                        Else '3D
                            For tCoordIdx = tCoordArr.GetLowerBound(0) To tCoordArr.GetUpperBound(0) Step 3
                                Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)), Convert.ToDouble(tCoordArr(tCoordIdx + 2)))
                                tPntArr.Add(pt)
                            Next
                        End If
                        'Return
                        SDOtoTORTERIOPoints = tPntArr

                        'remove points that just got elaborated
                        Dim tRestArr() As Decimal = {}
                        ' Drops the triplet just handled by keeping everything after its first
                        ' three values, e.g. {1,1003,1,19,2003,1} becomes {19,2003,1}. When
                        ' nothing is left, tElemArr becomes an empty array, which ends the
                        ' caller's ring loop.
                        Dim tRestCnt As Integer = tElemArr.GetLength(0) - 3
                        If tRestCnt > 0 Then
                            ReDim tRestArr(tRestCnt - 1)
                            Array.Copy(tElemArr, tElemArr.GetUpperBound(0) - tRestCnt + 1, tRestArr, 0, tRestCnt)
                        End If
                        tElemArr = tRestArr

                    ' The arc, spline and unknown branches only log. They return Nothing and leave
                    ' tElemArr unchanged.
                    Case 2 'arc
                        Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Not supported Geometrytype (yet): 'ARC'", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                    Case 3 'spline
                        Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Not supported Geometrytype (yet): 'SPLINE'", msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                    Case Else
                        Call TORTERIOTools.TORTERIOMessaging.MessageAdd2(strMsg:="Invalid Geometrytype: unknown Gtype: " & tEtype, msgType:=TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                End Select
            Case 1003, 2003 'exterior polygon ring or interior polygon ring
                ' A ring's ordinates start at its 1-based offset and end before the next
                ' element's offset, or at the last ordinate when no element follows.
                Dim tCoordFirst As Integer = tOffset - 1
                Dim tCoordLast As Integer = tCoordArr.GetUpperBound(0)
                If tElemArr.GetLength(0) > 3 Then tCoordLast = Decimal.ToInt32(tElemArr(3)) - 2
                Select Case tInterpretation
                    Case 1 'is 'Line String' or 'Point cluster'
                        Dim tPntArr As New List(Of TORTERIOGisGeom.GisPoint)
                        If is2D Then '2D
                            For tCoordIdx = tCoordFirst To tCoordLast Step 2
                                Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)))
                                tPntArr.Add(pt)

                            Next
                        Else '3D
                            For tCoordIdx = tCoordFirst To tCoordLast Step 3
                                Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)), Convert.ToDouble(tCoordArr(tCoordIdx + 2)))
                                tPntArr.Add(pt)
                            Next
                        End If
                        'Return
                        SDOtoTORTERIOPoints = tPntArr

                        'remove points that just got elaborated
                        Dim tRestArr() As Decimal = {}
                        Dim tRestCnt As Integer = tElemArr.GetLength(0) - 3
                        If tRestCnt > 0 Then
                            ReDim tRestArr(tRestCnt - 1)
                            Array.Copy(tElemArr, tElemArr.GetUpperBound(0) - tRestCnt + 1, tRestArr, 0, tRestCnt)
                        End If
                        tElemArr = tRestArr
                    Case 2 'is either arc or spline
                        Dim tPntArr As New List(Of TORTERIOGisGeom.GisPoint)
                        If is2D Then '2D
                            For tCoordIdx = tCoordFirst To tCoordLast Step 2
                                Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)))
                                tPntArr.Add(pt)

                            Next
                        Else '3D
                            For tCoordIdx = tCoordFirst To tCoordLast Step 3
                                Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)), Convert.ToDouble(tCoordArr(tCoordIdx + 2)))
                                tPntArr.Add(pt)
                            Next
                        End If
                        'Return
                        SDOtoTORTERIOPoints = tPntArr

                        'remove points that just got elaborated
                        Dim tRestArr() As Decimal = {}
                        Dim tRestCnt As Integer = tElemArr.GetLength(0) - 3
                        If tRestCnt > 0 Then
                            ReDim tRestArr(tRestCnt - 1)
                            Array.Copy(tElemArr, tElemArr.GetUpperBound(0) - tRestCnt + 1, tRestArr, 0, tRestCnt)
                        End If
                        tElemArr = tRestArr

                    Case 3 'single polygon, based on rectangle
                        Throw New Exception("Not supported yet: 'single polygon, based on rectangle'")

                    Case 4 'single polygon, based on circle
                        Throw New Exception("Not supported yet: 'single polygon, based on circle'")
                End Select
            Case 1005 ' exterior polygon ring

                ' For 1005 the third header value counts the sub-elements. Each sub-element has
                ' its own triplet after the header, so their offsets sit at index 3, 6, … up to
                ' n*3.
                Dim tSubElmCount As Integer = tInterpretation

                Dim tPntArr As New List(Of TORTERIOGisGeom.GisPoint)
                For tArrIdx As Integer = 3 To tSubElmCount * 3 Step 3

                    ' SDO_ELEM_INFO offsets are 1-based, so subtracting 1 gives the OrdinatesArray
                    ' index, e.g. offset 5 gives index 4. For the final sub-element the end
                    ' defaults to the last ordinate index.
                    Dim tCurPointStart As Integer = Decimal.ToInt32(tElemArr(tArrIdx)) - 1
                    Dim tCurPointNextStart As Integer = SdoObject.OrdinatesArray.GetUpperBound(0) 'default

                    If tArrIdx < tElemArr.GetUpperBound(0) - 3 Then
                        tCurPointNextStart = Decimal.ToInt32(tElemArr(tArrIdx + 3)) - 1
                    End If

                    If is2D Then '2D
                        For tCoordIdx = tCurPointStart To tCurPointNextStart Step 2
                            Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)))
                            tPntArr.Add(pt)
                        Next

                    Else '3D
                        For tCoordIdx = tCurPointStart To tCurPointNextStart Step 3
                            Dim pt As New TORTERIOGisGeom.GisPoint(Convert.ToDouble(tCoordArr(tCoordIdx)), Convert.ToDouble(tCoordArr(tCoordIdx + 1)), Convert.ToDouble(tCoordArr(tCoordIdx + 2)))
                            tPntArr.Add(pt)
                        Next

                    End If

                Next

                'Return
                SDOtoTORTERIOPoints = tPntArr

                'remove points that just got elaborated
                Dim tRestArr() As Decimal = {}
                ' Removes the header plus one triplet per sub-element, e.g. with 2 sub-elements 3
                ' + 2*3 = 9 values.
                Dim tRestCnt As Integer = tElemArr.GetLength(0) - (3 + tSubElmCount * 3)
                If tRestCnt > 0 Then
                    ReDim tRestArr(tRestCnt - 1)
                    Array.Copy(tElemArr, tElemArr.GetUpperBound(0) - tRestCnt + 1, tRestArr, 0, tRestCnt)
                End If
                tElemArr = tRestArr


            Case Else
                Throw New Exception("Elemtype not suppoerted yet: '" & tEtype.ToString & "'")

        End Select

        ' An empty result is returned as Nothing, so callers test a single value.
        If (SDOtoTORTERIOPoints IsNot Nothing) AndAlso (SDOtoTORTERIOPoints.Count = 0) Then SDOtoTORTERIOPoints = Nothing

    End Function


#Region "Temp Acces new API"

#End Region

End Class

End Namespace
