Partial Class FormWebPad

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

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FontDlg As System.Windows.Forms.FontDialog
    Friend WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDlg As System.Windows.Forms.PrintDialog
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRecentSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExitSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFindReplace As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWordWrap As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFont As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileAssoc As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.Tabs = New System.Windows.Forms.TabControl
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.FontDlg = New System.Windows.Forms.FontDialog
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument
        Me.PrintDlg = New System.Windows.Forms.PrintDialog
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuClose = New System.Windows.Forms.MenuItem
        Me.mnuRecentSeparator = New System.Windows.Forms.MenuItem
        Me.mnuPrintSeparator = New System.Windows.Forms.MenuItem
        Me.mnuPrint = New System.Windows.Forms.MenuItem
        Me.mnuExitSeparator = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuFindReplace = New System.Windows.Forms.MenuItem
        Me.mnuFormat = New System.Windows.Forms.MenuItem
        Me.mnuWordWrap = New System.Windows.Forms.MenuItem
        Me.mnuFont = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuFileAssoc = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuFormat, Me.mnuTools})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuClose, Me.mnuRecentSeparator, Me.mnuPrintSeparator, Me.mnuPrint, Me.mnuExitSeparator, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuNew.Text = "&New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuOpen.Text = "&Open..."
        '
        'mnuSave
        '
        Me.mnuSave.Index = 2
        Me.mnuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuSave.Text = "&Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 3
        Me.mnuSaveAs.Text = "Save &As..."
        '
        'mnuClose
        '
        Me.mnuClose.Index = 4
        Me.mnuClose.Shortcut = System.Windows.Forms.Shortcut.CtrlW
        Me.mnuClose.Text = "&Close"
        '
        'mnuRecentSeparator
        '
        Me.mnuRecentSeparator.Index = 5
        Me.mnuRecentSeparator.Text = "-"
        '
        'mnuPrintSeparator
        '
        Me.mnuPrintSeparator.Index = 6
        Me.mnuPrintSeparator.Text = "-"
        '
        'mnuPrint
        '
        Me.mnuPrint.Index = 7
        Me.mnuPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuPrint.Text = "&Print..."
        '
        'mnuExitSeparator
        '
        Me.mnuExitSeparator.Index = 8
        Me.mnuExitSeparator.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 9
        Me.mnuExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFindReplace})
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuFindReplace
        '
        Me.mnuFindReplace.Index = 0
        Me.mnuFindReplace.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mnuFindReplace.Text = "&Find/Replace..."
        '
        'mnuFormat
        '
        Me.mnuFormat.Index = 2
        Me.mnuFormat.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWordWrap, Me.mnuFont})
        Me.mnuFormat.Text = "F&ormat"
        '
        'mnuWordWrap
        '
        Me.mnuWordWrap.Index = 0
        Me.mnuWordWrap.Text = "&Word Wrap"
        '
        'mnuFont
        '
        Me.mnuFont.Index = 1
        Me.mnuFont.Text = "&Font..."
        '
        'mnuTools
        '
        Me.mnuTools.Index = 3
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileAssoc})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuFileAssoc
        '
        Me.mnuFileAssoc.Index = 0
        Me.mnuFileAssoc.Text = "File &Associations..."
        '
        'Tabs
        '
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Name = "Tabs"
        Me.Tabs.TabIndex = 0
        '
        'OpenDialog
        '
        Me.OpenDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        '
        'SaveDialog
        '
        Me.SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        '
        'PrintDlg
        '
        Me.PrintDlg.Document = Me.PrintDoc
        '
        'FormWebPad
        '
        Me.ClientSize = New System.Drawing.Size(632, 446)
        Me.Controls.Add(Me.Tabs)
        Me.Menu = Me.MainMenu1
        Me.Name = "FormWebPad"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "webPAD"
        Me.ResumeLayout(False)

    End Sub

End Class
