Namespace FindReplace

    Partial Class FindReplaceDialog
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents txtFindWhat As System.Windows.Forms.TextBox
        Friend WithEvents txtReplaceWith As System.Windows.Forms.TextBox
        Friend WithEvents chkMatchCase As System.Windows.Forms.CheckBox
        Friend WithEvents btnFindNext As System.Windows.Forms.Button
        Friend WithEvents btnReplace As System.Windows.Forms.Button
        Friend WithEvents btnReplaceAll As System.Windows.Forms.Button
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.txtFindWhat = New System.Windows.Forms.TextBox
            Me.txtReplaceWith = New System.Windows.Forms.TextBox
            Me.chkMatchCase = New System.Windows.Forms.CheckBox
            Me.btnFindNext = New System.Windows.Forms.Button
            Me.btnReplace = New System.Windows.Forms.Button
            Me.btnReplaceAll = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 12)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(80, 16)
            Me.Label1.Text = "Fi&nd what:"
            '
            'txtFindWhat
            '
            Me.txtFindWhat.Location = New System.Drawing.Point(88, 8)
            Me.txtFindWhat.Name = "txtFindWhat"
            Me.txtFindWhat.Size = New System.Drawing.Size(176, 20)
            Me.txtFindWhat.TabIndex = 0
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 40)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(80, 16)
            Me.Label2.Text = "Re&place with:"
            '
            'txtReplaceWith
            '
            Me.txtReplaceWith.Location = New System.Drawing.Point(88, 36)
            Me.txtReplaceWith.Name = "txtReplaceWith"
            Me.txtReplaceWith.Size = New System.Drawing.Size(176, 20)
            Me.txtReplaceWith.TabIndex = 1
            '
            'chkMatchCase
            '
            Me.chkMatchCase.Location = New System.Drawing.Point(8, 68)
            Me.chkMatchCase.Name = "chkMatchCase"
            Me.chkMatchCase.Size = New System.Drawing.Size(120, 20)
            Me.chkMatchCase.TabIndex = 2
            Me.chkMatchCase.Text = "Match &case"
            '
            'btnFindNext
            '
            Me.btnFindNext.Location = New System.Drawing.Point(272, 8)
            Me.btnFindNext.Name = "btnFindNext"
            Me.btnFindNext.Size = New System.Drawing.Size(88, 23)
            Me.btnFindNext.TabIndex = 3
            Me.btnFindNext.Text = "&Find Next"
            '
            'btnReplace
            '
            Me.btnReplace.Location = New System.Drawing.Point(272, 36)
            Me.btnReplace.Name = "btnReplace"
            Me.btnReplace.Size = New System.Drawing.Size(88, 23)
            Me.btnReplace.TabIndex = 4
            Me.btnReplace.Text = "&Replace"
            '
            'btnReplaceAll
            '
            Me.btnReplaceAll.Location = New System.Drawing.Point(272, 64)
            Me.btnReplaceAll.Name = "btnReplaceAll"
            Me.btnReplaceAll.Size = New System.Drawing.Size(88, 23)
            Me.btnReplaceAll.TabIndex = 5
            Me.btnReplaceAll.Text = "Replace &All"
            '
            'FindReplaceDialog
            '
            Me.AcceptButton = Me.btnFindNext
            Me.ClientSize = New System.Drawing.Size(368, 96)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnReplaceAll, Me.btnReplace, Me.btnFindNext, Me.chkMatchCase, Me.txtReplaceWith, Me.Label2, Me.txtFindWhat, Me.Label1})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.Name = "FindReplaceDialog"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Find / Replace"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
