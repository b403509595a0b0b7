Partial Class FormAssoc

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPrevAssocProg As System.Windows.Forms.TextBox
    Friend WithEvents txtAssocProg As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAssocEdit As System.Windows.Forms.TextBox
	Friend WithEvents txtDebug As System.Windows.Forms.RichTextBox
    Friend WithEvents btnTest As System.Windows.Forms.Button
	Friend WithEvents btnApply As System.Windows.Forms.Button
	Friend WithEvents ExtListBox As System.Windows.Forms.CheckedListBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ExtListBox = New System.Windows.Forms.CheckedListBox
		Me.btnTest = New System.Windows.Forms.Button
		Me.txtAssocProg = New System.Windows.Forms.TextBox
		Me.lblFileName = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtPrevAssocProg = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.txtAssocEdit = New System.Windows.Forms.TextBox
		Me.txtDebug = New System.Windows.Forms.RichTextBox
		Me.btnApply = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'ExtListBox
		'
		Me.ExtListBox.CheckOnClick = True
		Me.ExtListBox.Location = New System.Drawing.Point(8, 8)
		Me.ExtListBox.Name = "ExtListBox"
		Me.ExtListBox.Size = New System.Drawing.Size(122, 94)
		Me.ExtListBox.Sorted = True
		Me.ExtListBox.TabIndex = 0
		'
		'btnTest
		'
		Me.btnTest.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnTest.Location = New System.Drawing.Point(72, 216)
		Me.btnTest.Name = "btnTest"
		Me.btnTest.Size = New System.Drawing.Size(72, 32)
		Me.btnTest.TabIndex = 1
		Me.btnTest.Text = "&TEST"
		'
		'txtAssocProg
		'
		Me.txtAssocProg.Location = New System.Drawing.Point(150, 46)
		Me.txtAssocProg.Name = "txtAssocProg"
		Me.txtAssocProg.ReadOnly = True
		Me.txtAssocProg.Size = New System.Drawing.Size(198, 20)
		Me.txtAssocProg.TabIndex = 2
		Me.txtAssocProg.Text = ""
		'
		'lblFileName
		'
		Me.lblFileName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblFileName.Location = New System.Drawing.Point(176, 10)
		Me.lblFileName.Name = "lblFileName"
		Me.lblFileName.Size = New System.Drawing.Size(168, 16)
		Me.lblFileName.TabIndex = 3
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(150, 10)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(24, 16)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "File:"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(150, 30)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(58, 14)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "Open Cmd:"
		'
		'txtPrevAssocProg
		'
		Me.txtPrevAssocProg.Location = New System.Drawing.Point(150, 130)
		Me.txtPrevAssocProg.Name = "txtPrevAssocProg"
		Me.txtPrevAssocProg.ReadOnly = True
		Me.txtPrevAssocProg.Size = New System.Drawing.Size(198, 20)
		Me.txtPrevAssocProg.TabIndex = 7
		Me.txtPrevAssocProg.Text = ""
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(150, 114)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(184, 14)
		Me.Label3.TabIndex = 8
		Me.Label3.Text = "Previous Associated Program ID:"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(150, 70)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(58, 14)
		Me.Label4.TabIndex = 10
		Me.Label4.Text = "Edit Cmd:"
		'
		'txtAssocEdit
		'
		Me.txtAssocEdit.Location = New System.Drawing.Point(150, 86)
		Me.txtAssocEdit.Name = "txtAssocEdit"
		Me.txtAssocEdit.ReadOnly = True
		Me.txtAssocEdit.Size = New System.Drawing.Size(198, 20)
		Me.txtAssocEdit.TabIndex = 9
		Me.txtAssocEdit.Text = ""
		'
		'txtDebug
		'
		Me.txtDebug.Location = New System.Drawing.Point(152, 160)
		Me.txtDebug.Name = "txtDebug"
		Me.txtDebug.ReadOnly = True
		Me.txtDebug.Size = New System.Drawing.Size(192, 96)
		Me.txtDebug.TabIndex = 12
		Me.txtDebug.Text = ""
		'
		'btnApply
		'
		Me.btnApply.Location = New System.Drawing.Point(8, 112)
		Me.btnApply.Name = "btnApply"
		Me.btnApply.TabIndex = 13
		Me.btnApply.Text = "&Associate"
		'
		'FormAssoc
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(356, 264)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnApply, Me.txtDebug, Me.Label4, Me.txtAssocEdit, Me.Label3, Me.txtPrevAssocProg, Me.Label2, Me.Label1, Me.lblFileName, Me.txtAssocProg, Me.btnTest, Me.ExtListBox})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "FormAssoc"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "File Association"
		Me.ResumeLayout(False)

	End Sub

End Class
