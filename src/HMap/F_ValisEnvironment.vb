Namespace HMap
''' <summary>
''' Shows the Valis environment in use, read-only: the folder and each file read with its count of
''' definitions.
''' </summary>
Public Class F_ValisEnvironment

    Friend Sub showContent(ByVal Folder As String, ByVal FileSummary As List(Of String))
        TREE_Environment.Nodes.Clear()

        Dim SettingsNode As TreeNode = TREE_Environment.Nodes.Add(AppConstants.TREE_SETTINGS_DisplayName)
        SettingsNode.Nodes.Add(Folder)

        Dim FilesNode As TreeNode = TREE_Environment.Nodes.Add(AppConstants.TREE_FILES_DisplayName)
        For Each FileText As String In FileSummary
            FilesNode.Nodes.Add(FileText)
        Next

        TREE_Environment.ExpandAll()
    End Sub

End Class
End Namespace
