Namespace HMap
''' <summary>
''' Lets the user edit one SQL statement, take its default and read its help text. The caller reads
''' SQLStatementUser back only when the dialog ends with OK.
''' </summary>
Public Class F_SqlStatement

    Private pSQLStatementDefault As String = ""

    Public Property SQLStatementUser As String
        Get
            Return TXT_SqlStatement.Text
        End Get
        Set(value As String)
            TXT_SqlStatement.Text = value
        End Set
    End Property

    Public Property SQLStatementDefault As String
        Get
            Return pSQLStatementDefault
        End Get
        Set(value As String)
            pSQLStatementDefault = value
        End Set
    End Property

    Public Property SQLStatementHelpText As String
        Get
            Return TXT_HelpText.Text
        End Get
        Set(value As String)
            TXT_HelpText.Text = value
        End Set
    End Property

    Private Sub CMD_Default_Click(sender As Object, e As EventArgs) Handles CMD_Default.Click
        TXT_SqlStatement.Text = pSQLStatementDefault
    End Sub

End Class
End Namespace
