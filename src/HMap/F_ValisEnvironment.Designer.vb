Namespace HMap
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_ValisEnvironment
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TREE_Environment = New System.Windows.Forms.TreeView()
        Me.CMD_Close = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TREE_Environment
        '
        Me.TREE_Environment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TREE_Environment.Location = New System.Drawing.Point(12, 12)
        Me.TREE_Environment.Name = "TREE_Environment"
        Me.TREE_Environment.Size = New System.Drawing.Size(460, 300)
        Me.TREE_Environment.TabIndex = 0
        '
        'CMD_Close
        '
        Me.CMD_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CMD_Close.Location = New System.Drawing.Point(382, 320)
        Me.CMD_Close.Name = "CMD_Close"
        Me.CMD_Close.Size = New System.Drawing.Size(90, 24)
        Me.CMD_Close.TabIndex = 1
        Me.CMD_Close.Text = "Close"
        '
        'F_ValisEnvironment
        '
        Me.AcceptButton = Me.CMD_Close
        Me.CancelButton = Me.CMD_Close
        Me.ClientSize = New System.Drawing.Size(484, 356)
        Me.Controls.Add(Me.TREE_Environment)
        Me.Controls.Add(Me.CMD_Close)
        Me.Name = "F_ValisEnvironment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Valis Environment"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TREE_Environment As System.Windows.Forms.TreeView
    Friend WithEvents CMD_Close As System.Windows.Forms.Button
End Class
End Namespace
