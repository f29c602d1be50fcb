' Stand-in for ODP.NET (Oracle.DataAccess.Client): only the members DbConnect calls, each handing
' its work on to PostgreSQL through Npgsql. Where the two differ it answers as Oracle would for what
' the callers rely on: unquoted column names come back in upper case, number arrays (VARRAY) as
' Integer(), Double() or Decimal(), and "<connected user>." before a name is the user's own table.
Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Implements IDisposable

        Private ReadOnly pConnStr As String
        Private pPgConn As NpgsqlConnection = Nothing

        ''' <summary>
        ''' Takes the connect string as DbConnect.getConnStr builds it; it is read on Open, so a
        ''' wrong value fails there, as with Oracle.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            pConnStr = ConnectionString
        End Sub

        Private Function connPart(ByVal Pattern As String) As String
            Dim tMatch As Match = Regex.Match(pConnStr, Pattern, RegexOptions.IgnoreCase)
            Return If(tMatch.Success, tMatch.Groups(1).Value.Trim, "")
        End Function

        ''' <summary>
        ''' Connects to PostgreSQL with HOST, PORT, SID (the database), User Id and Password of the
        ''' connect string.
        ''' </summary>
        Public Sub Open()
            If pPgConn Is Nothing Then
                Dim tBuilder As New NpgsqlConnectionStringBuilder
                tBuilder.Host = connPart("\(HOST=([^)]*)\)")
                tBuilder.Port = CInt(connPart("\(PORT=([^)]*)\)"))
                tBuilder.Database = connPart("\(SID=([^)]*)\)")
                tBuilder.Username = connPart("User Id=([^;]*)")
                tBuilder.Password = connPart("Password=([^;]*)")
                pPgConn = New NpgsqlConnection(tBuilder.ConnectionString)
            End If
            pPgConn.Open()
        End Sub

        Public Sub Close()
            If pPgConn IsNot Nothing Then pPgConn.Close()
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(pPgConn Is Nothing, ConnectionState.Closed, pPgConn.State)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If pPgConn IsNot Nothing Then pPgConn.Dispose()
            pPgConn = Nothing
        End Sub

        Public Function CreateCommand() As OracleCommand
            Return New OracleCommand("", Me)
        End Function

        ''' <summary>
        ''' The session language, read from the session's DateStyle (see SetSessionInfo).
        ''' </summary>
        Public Function GetSessionInfo() As OracleGlobalization
            Using tCmd As NpgsqlCommand = pgCommand("SELECT current_setting('DateStyle')")
                Return New OracleGlobalization With {.Language = If(CStr(tCmd.ExecuteScalar).StartsWith("German"), "GERMAN", "AMERICAN")}
            End Using
        End Function

        ''' <summary>
        ''' Hands the language on to the session as its DateStyle (GERMAN: dd.mm.yyyy). Other
        ''' languages are refused.
        ''' </summary>
        Public Sub SetSessionInfo(ByVal SessionInfo As OracleGlobalization)
            Dim tDateStyle As String
            Select Case SessionInfo.Language.ToUpperInvariant
                Case "GERMAN" : tDateStyle = "German, DMY"
                Case "AMERICAN" : tDateStyle = "ISO, MDY"
                Case Else : Throw New NotSupportedException("Language not supported: '" & SessionInfo.Language & "'")
            End Select
            Using tCmd As NpgsqlCommand = pgCommand("SELECT set_config('DateStyle', @style, false)")
                tCmd.Parameters.AddWithValue("style", tDateStyle)
                tCmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' A PostgreSQL command for Oracle SQL: "&lt;user&gt;." before a name (any case, outside
        ''' string literals) is dropped, as the user's own tables are found without it.
        ''' </summary>
        Friend Function pgCommand(ByVal Sql As String) As NpgsqlCommand
            Dim tUser As String = connPart("User Id=([^;]*)")
            If tUser <> "" Then
                Sql = Regex.Replace(Sql, "'(?:[^']|'')*'|(?<![\w#$""])" & Regex.Escape(tUser) & "\.",
                                    Function(m As Match) If(m.Value.StartsWith("'"), m.Value, ""), RegexOptions.IgnoreCase)
            End If
            Return New NpgsqlCommand(Sql, pPgConn)
        End Function

    End Class

    Public Class OracleGlobalization
        Public Property Language As String

        Friend Sub New()
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Private ReadOnly pConn As OracleConnection
        Private pPgCmd As NpgsqlCommand = Nothing

        Public Property CommandText As String

        Public Sub New(ByVal CommandText As String, ByVal Connection As OracleConnection)
            Me.CommandText = CommandText
            pConn = Connection
        End Sub

        Private Function newPgCommand() As NpgsqlCommand
            If pPgCmd IsNot Nothing Then pPgCmd.Dispose()
            pPgCmd = pConn.pgCommand(CommandText)
            Return pPgCmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return newPgCommand().ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(newPgCommand().ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If pPgCmd IsNot Nothing Then pPgCmd.Dispose()
            pPgCmd = Nothing
        End Sub

    End Class

    Public Class OracleDataAdapter
        Implements IDisposable

        Private ReadOnly pSql As String
        Private ReadOnly pConn As OracleConnection

        Public Sub New(ByVal SelectCommandText As String, ByVal Connection As OracleConnection)
            pSql = SelectCommandText
            pConn = Connection
        End Sub

        ''' <summary>
        ''' Adds one column per result column, without rows. Unquoted (lower-case) names are
        ''' upper-cased, int4[]/float8[]/numeric[] become Integer()/Double()/Decimal(), and a
        ''' repeated name gets a number appended, so column i stays the reader's field i.
        ''' </summary>
        Public Function FillSchema(ByVal DataTable As DataTable, ByVal SchemaType As SchemaType) As DataTable
            Using tCmd As NpgsqlCommand = pConn.pgCommand(pSql), tReader As NpgsqlDataReader = tCmd.ExecuteReader(CommandBehavior.SchemaOnly)
                For tIdx As Integer = 0 To tReader.FieldCount - 1
                    Dim tName As String = tReader.GetName(tIdx)
                    If tName = tName.ToLowerInvariant Then tName = tName.ToUpperInvariant
                    Dim tType As Type
                    Select Case tReader.GetDataTypeName(tIdx)
                        Case "integer[]" : tType = GetType(Integer())
                        Case "double precision[]" : tType = GetType(Double())
                        Case "numeric[]" : tType = GetType(Decimal())
                        Case Else : tType = tReader.GetFieldType(tIdx)
                    End Select
                    Dim tColName As String = tName
                    Dim tCnt As Integer = 0
                    Do While DataTable.Columns.Contains(tColName)
                        tCnt += 1
                        tColName = tName & tCnt.ToString
                    Loop
                    DataTable.Columns.Add(tColName, tType)
                Next
            End Using
            Return DataTable
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class OracleDataReader
        Implements IDisposable

        Private ReadOnly pReader As NpgsqlDataReader

        Friend Sub New(ByVal Reader As NpgsqlDataReader)
            pReader = Reader
        End Sub

        Public Function Read() As Boolean
            Return pReader.Read()
        End Function

        ''' <summary>
        ''' The field's value; number arrays come as Integer(), Double() or Decimal(), NULL as DBNull.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return pReader.GetValue(Index)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            pReader.Dispose()
        End Sub

    End Class

End Namespace
