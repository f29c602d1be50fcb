Namespace HMap
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_SqlStatement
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
        Me.TXT_SqlStatement = New System.Windows.Forms.TextBox()
        Me.TXT_HelpText = New System.Windows.Forms.TextBox()
        Me.CMD_Default = New System.Windows.Forms.Button()
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.CMD_Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TXT_SqlStatement
        '
        Me.TXT_SqlStatement.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_SqlStatement.Location = New System.Drawing.Point(12, 12)
        Me.TXT_SqlStatement.Multiline = True
        Me.TXT_SqlStatement.Name = "TXT_SqlStatement"
        Me.TXT_SqlStatement.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_SqlStatement.Size = New System.Drawing.Size(560, 150)
        Me.TXT_SqlStatement.TabIndex = 0
        '
        'TXT_HelpText
        '
        Me.TXT_HelpText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_HelpText.Location = New System.Drawing.Point(12, 168)
        Me.TXT_HelpText.Multiline = True
        Me.TXT_HelpText.Name = "TXT_HelpText"
        Me.TXT_HelpText.ReadOnly = True
        Me.TXT_HelpText.Size = New System.Drawing.Size(560, 60)
        Me.TXT_HelpText.TabIndex = 1
        '
        'CMD_Default
        '
        Me.CMD_Default.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CMD_Default.Location = New System.Drawing.Point(12, 236)
        Me.CMD_Default.Name = "CMD_Default"
        Me.CMD_Default.Size = New System.Drawing.Size(90, 24)
        Me.CMD_Default.TabIndex = 2
        Me.CMD_Default.Text = "Default"
        '
        'CMD_OK
        '
        Me.CMD_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CMD_OK.Location = New System.Drawing.Point(386, 236)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(90, 24)
        Me.CMD_OK.TabIndex = 3
        Me.CMD_OK.Text = "OK"
        '
        'CMD_Cancel
        '
        Me.CMD_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CMD_Cancel.Location = New System.Drawing.Point(482, 236)
        Me.CMD_Cancel.Name = "CMD_Cancel"
        Me.CMD_Cancel.Size = New System.Drawing.Size(90, 24)
        Me.CMD_Cancel.TabIndex = 4
        Me.CMD_Cancel.Text = "Cancel"
        '
        'F_SqlStatement
        '
        Me.AcceptButton = Me.CMD_OK
        Me.CancelButton = Me.CMD_Cancel
        Me.ClientSize = New System.Drawing.Size(584, 272)
        Me.Controls.Add(Me.TXT_SqlStatement)
        Me.Controls.Add(Me.TXT_HelpText)
        Me.Controls.Add(Me.CMD_Default)
        Me.Controls.Add(Me.CMD_OK)
        Me.Controls.Add(Me.CMD_Cancel)
        Me.Name = "F_SqlStatement"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SQL Statement"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TXT_SqlStatement As System.Windows.Forms.TextBox
    Friend WithEvents TXT_HelpText As System.Windows.Forms.TextBox
    Friend WithEvents CMD_Default As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
End Class
End Namespace
