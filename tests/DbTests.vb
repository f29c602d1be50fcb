Imports TORTERIO.TORTERIOTools.TORTERIOMessaging

''' <summary>
''' The database side: the SQL import, getData's array and error paths, and the message rules every
''' job reports through.
''' </summary>
Public Class DbTests

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each fact, so FreshStart runs before every
    ''' test in this class.
    ''' </summary>
    Public Sub New()
        FreshStart()
    End Sub

    ''' <summary>Runs a statement on the sample database through the Oracle stand-in.</summary>
    Private Sub Execute(ByVal sql As String)
        Using conn As New Oracle.DataAccess.Client.OracleConnection("User Id=C##VALIS;Password=valis;Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL=TCP)(HOST=localhost)(PORT=5432))(CONNECT_DATA=(SID=VALIS)));")
            conn.Open()
            ' CreateCommand starts with empty command text, so the text must be set before
            ' ExecuteNonQuery.
            Using cmd As Oracle.DataAccess.Client.OracleCommand = conn.CreateCommand
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Import_InsertsTheInsertLinesOfTheSqlFilesInTheImportFolder()
        ' Under Mono with MONO_IOMAP=all, listing takes "E:\Data\SqlExport\DATA_TABLE" as one folder
        ' name in the working folder while opening a file maps its backslashes to folders, so the
        ' files lie in E:/Data/SqlExport/DATA_TABLE and the one-name folder links to it.
        Dim work As String = IO.Path.Combine(IO.Path.GetTempPath, "torterio-import-" & Guid.NewGuid.ToString("N"))
        ' With forward slashes this creates nested folders under the temporary folder. "E:" is
        ' just an ordinary folder name here.
        IO.Directory.CreateDirectory(IO.Path.Combine(work, "E:/Data/SqlExport/DATA_TABLE"))
        ' The file holds a comment line, two INSERTs and a DELETE between them. The test name says
        ' only the insert lines are imported, so the DELETE must not wipe the sample rows.
        IO.File.WriteAllLines(IO.Path.Combine(work, "E:/Data/SqlExport/DATA_TABLE/punkte.sql"), {
            "-- Valis export",
            "INSERT INTO VALIS.V_2_PUNKT (ID, X, Y, Z, CODE, LAYER, PLAN, MARKER_ROT) VALUES (901, 5100, 8100, -999, 'PKS01', 1, 3, 0);",
            "DELETE FROM VALIS.V_2_PUNKT;",
            "INSERT INTO VALIS.V_2_PUNKT (ID, X, Y, Z, CODE, LAYER, PLAN, MARKER_ROT) VALUES (902, 5110, 8110, -999, 'PKS01', 1, 3, 0);"})
        ' The symbolic link gets the single backslash name and points at the nested folders.
        ' WaitForExit makes sure the link exists before the import lists the folder.
        Process.Start(New ProcessStartInfo("ln", "-s E:/Data/SqlExport/DATA_TABLE ""E:\Data\SqlExport\DATA_TABLE""") With {.WorkingDirectory = work, .UseShellExecute = False}).WaitForExit()

        Dim saved As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = work
            OnUI(Sub() DbConnect.importSQLs())
            ' The working folder is restored as soon as the import returns, and the Finally
            ' restores it again if the import throws.
            Environment.CurrentDirectory = saved
            Dim dt As DataTable = DbConnect.getData("SELECT ID FROM V_2_PUNKT ORDER BY ID", False, False, "V_2_PUNKT")
            ' Sample ids 1, 2 and 3 survive because the DELETE line was not run. Ids 901 and 902
            ' come from the two INSERT lines.
            Assert.Equal({1L, 2L, 3L, 901L, 902L}, dt.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("ID"))).ToArray)
        Finally
            Environment.CurrentDirectory = saved
            ' The imported rows are removed even when an assert fails, so later tests see the
            ' sample data unchanged.
            Execute("DELETE FROM V_2_PUNKT WHERE ID > 900")
            IO.Directory.Delete(work, True)
        End Try
    End Sub

    <Fact>
    Public Sub GetData_JoinsNumberArraysToTextWhenAsked_AFailedQueryGivesNothingAndAMessage()
        Dim sql As String = "SELECT ID, INSEL_ID, VERB_ID FROM V_1_FLAECHE ORDER BY ID"
        ' The third argument True turns array columns into comma-joined text.
        Dim joined As DataTable = DbConnect.getData(sql, False, True, "V_1_FLAECHE")
        Assert.Equal(GetType(String), joined.Columns("VERB_ID").DataType)
        ' VERB_ID holds the array {4, 5, 6, 7}, which joins to "4,5,6,7". INSEL_ID also comes back
        ' as text, while a NULL stays DBNull.
        Assert.Equal("4,5,6,7", joined.Rows(0)("VERB_ID"))
        Assert.Equal("2", joined.Rows(0)("INSEL_ID"))
        Assert.Equal(DBNull.Value, joined.Rows(1)("INSEL_ID"))

        Dim raw As DataTable = DbConnect.getData(sql, False, False, "V_1_FLAECHE")
        Assert.Equal({4, 5, 6, 7}, DirectCast(raw.Rows(0)("VERB_ID"), Integer()))

        Dim before As Long = MessagesLastID(MsgTypes.All)
        ' A failing query returns Nothing instead of throwing. The only trace it leaves is a new
        ' message, so the last message id must grow.
        Assert.Null(DbConnect.getData("SELECT * FROM V_1_NO_SUCH_TABLE", False, True, "V_1_NO_SUCH_TABLE"))
        Assert.True(MessagesLastID(MsgTypes.All) > before)
    End Sub

    <Fact>
    Public Sub PointLookup_AFailedLoadForAnotherProjectLeavesTheFirstProjectsPointsReadable()
        Assert.Equal(1010.0, CDbl(DbConnect.getPoints("1", "V_1_")(0)("X")))
        ' The V_9_ prefix names no tables, so this load fails with Nothing. The next line checks
        ' that the failure did not discard the points already loaded for V_1_.
        Assert.Null(DbConnect.getPoints("1", "V_9_"))
        Assert.Equal(1010.0, CDbl(DbConnect.getPoints("1", "V_1_")(0)("X")))
    End Sub

    <Fact>
    Public Sub Messages_IdsGrow_AllPassesEveryFilter_ShowListsOnlyNewerMessagesOfThatType()
        OnUI(Sub()
                 MessageAdd2("info one", Nothing, MsgTypes.Info, False, Nothing)
                 Dim infoId As Long = MessagesLastID(MsgTypes.Info)
                 MessageAdd2("err one", New InvalidOperationException("the cause"), MsgTypes.Err, False, Nothing)
                 Dim errId As Long = MessagesLastID(MsgTypes.Err)
                 Assert.True(errId > infoId)
                 ' Last ids are kept per type: the later Err message does not move the Info id.
                 Assert.Equal(infoId, MessagesLastID(MsgTypes.Info))
                 Assert.Equal(errId, MessagesLastID(MsgTypes.All))

                 ' A message of type All counts as the newest for every filter, so the Info and
                 ' Err ids both become its id.
                 MessageAdd2("to everyone", Nothing, MsgTypes.All, False, Nothing)
                 Dim allId As Long = MessagesLastID(MsgTypes.All)
                 Assert.Equal(allId, MessagesLastID(MsgTypes.Info))
                 Assert.Equal(allId, MessagesLastID(MsgTypes.Err))

                 ' Only messages newer than infoId that pass the Err filter are listed: the Err
                 ' message with its exception text, and the All message. The older Info message is
                 ' left out. Single requires exactly one dialog.
                 Dim shown As String = Dialogs(Sub() MessagesShow(infoId, MsgTypes.Err, Nothing, False, False)).Single
                 Assert.Contains("[Err] err one", shown)
                 Assert.Contains("the cause", shown)
                 Assert.Contains("to everyone", shown)
                 Assert.DoesNotContain("info one", shown)
             End Sub)
    End Sub

End Class
