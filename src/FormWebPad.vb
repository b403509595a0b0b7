''' <summary>
''' The main window: one tab per document, each holding a RichTextBox.
''' </summary>
Friend Class FormWebPad
    Inherits System.Windows.Forms.Form
    Implements SingleInstance.ISingleInstanceForm

    ''' <summary>
    ''' Raised from WndProc before default processing; a handler that sets handled to True keeps
    ''' that message from the base form.
    ''' </summary>
    Public Event SingleInstanceWndProc As SingleInstance.ISingleInstanceForm._WndProc Implements SingleInstance.ISingleInstanceForm.WndProc
    ''' <summary>
    ''' WithEvents lets Mru_mru_click receive mru_click; the constructor puts its menuList into the
    ''' File menu.
    ''' </summary>
    Private WithEvents Mru As TorteTix.MruList
    ''' <summary>
    ''' Snapshot of the active document taken when printing starts, so later edits don't change the
    ''' pages in progress.
    ''' </summary>
    Private printText As String
    ''' <summary>
    ''' Index of the first character of printText not yet printed; reset to 0 per job and advanced
    ''' by each PrintPage.
    ''' </summary>
    Private printPos As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Mono's MergeMenu copies MruList's items once, so the menu shows menuList itself, not the item handed in.
        Mru = New TorteTix.MruList(New MenuItem)
        ' Placed right after the separator; the tests find it there by the text "&Recent Files".
        mnuFile.MenuItems.Add(mnuRecentSeparator.Index + 1, Mru.menuList)
    End Sub

    Private ReadOnly Property SingleInstanceHandle() As IntPtr Implements SingleInstance.ISingleInstanceForm.Handle
        Get
            Return Handle
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim handled As Boolean = False
        ' Handlers may claim the message through handled; only unclaimed messages reach the base
        ' form.
        RaiseEvent SingleInstanceWndProc(m, handled)
        If Not handled Then MyBase.WndProc(m)
    End Sub

    ' The command a second instance sends: its arguments serialized to base64.
    Public Sub HandleCommand(ByVal strCmd As String) Implements SingleInstance.ISingleInstanceForm.HandleCommand
        ' The decoded object must be a string array, or the cast throws.
        HandleCommand(CType(SerialHelper.DeserializeFromBase64String(strCmd), String()))
    End Sub

    ''' <summary>
    ''' Each file gets its own tab, and OpenFile reports and skips failures. If nothing opened,
    ''' because there were no arguments or every file failed, an untitled tab is made so there is
    ''' always a document.
    ''' </summary>
    Public Sub HandleCommand(ByVal args() As String)
        For Each fileName As String In args
            OpenFile(fileName)
        Next
        If Tabs.TabPages.Count = 0 Then NewDocument(Nothing)
    End Sub

    ''' <summary>
    ''' Tag holds the full path, or Nothing for a document never saved, which mnuSave uses to choose
    ''' Save As. Selecting the page and calling ShowActive makes the new box active, and returning
    ''' it lets OpenFile fill it.
    ''' </summary>
    Private Function NewDocument(ByVal fileName As String) As RichTextBox
        Dim box As New RichTextBox
        box.Dock = DockStyle.Fill
        box.Font = DocFont
        box.WordWrap = WordWrap
        ' Keeps a match selected by the find dialog visible while focus is in that dialog.
        box.HideSelection = False
        Dim page As New TabPage("Untitled")
        If Not fileName Is Nothing Then page.Text = IO.Path.GetFileName(fileName)
        page.Tag = fileName
        page.Controls.Add(box)
        Tabs.TabPages.Add(page)
        Tabs.SelectedTab = page
        ShowActive()
        Return box
    End Function

    Private Sub OpenFile(ByVal fileName As String)
        Try
            ' Makes Tag and the recent entries absolute; a relative command-line name resolves
            ' against the current directory.
            fileName = IO.Path.GetFullPath(fileName)
            Dim text As String = IO.File.ReadAllText(fileName)
            ' The text is read before the tab is made, so an unreadable file leaves no empty tab
            ' and never reaches the recent list.
            NewDocument(fileName).Text = text
            Mru.AddNewFile(fileName)
        Catch ex As Exception
            MsgBox("Unable to open " & fileName & vbCr & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the active box, then sets Tag and the tab title so a later Save goes to this file.
    ''' Write errors propagate to the caller.
    ''' </summary>
    Friend Sub SaveFile(ByVal fileName As String)
        IO.File.WriteAllText(fileName, ActiveRichTextBox.Text)
        Tabs.SelectedTab.Tag = fileName
        Tabs.SelectedTab.Text = IO.Path.GetFileName(fileName)
    End Sub

    ' modMain.ActiveRichTextBox is always the selected tab's box.
    Private Sub ShowActive()
        ' Controls(0) is the box NewDocument added, the only control on each page.
        ActiveRichTextBox = Tabs.SelectedTab.Controls(0)
    End Sub

    ''' <summary>
    ''' WordWrap and DocFont are program-wide values, so they go to every open tab and the menu
    ''' check.
    ''' </summary>
    Private Sub ApplyFormat()
        mnuWordWrap.Checked = WordWrap
        For Each page As TabPage In Tabs.TabPages
            Dim box As RichTextBox = page.Controls(0)
            box.WordWrap = WordWrap
            box.Font = DocFont
        Next
    End Sub

    Private Sub FormWebPad_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ApplyFormat()
    End Sub

    Private Sub FormWebPad_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Writes the settings on close; the startup test reads wrap and font back from the StartUp
        ' element.
        SetMyConfig()
    End Sub

    Private Sub Tabs_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Tabs.SelectedIndexChanged
        ' With no pages left there is no selected tab to read a box from.
        If Tabs.TabPages.Count > 0 Then ShowActive()
    End Sub

    Private Sub mnuNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNew.Click
        NewDocument(Nothing)
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpen.Click
        If OpenDialog.ShowDialog(Me) = DialogResult.OK Then OpenFile(OpenDialog.FileName)
    End Sub

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSave.Click
        ' No Tag means the document was never saved, so it needs a name first.
        If Tabs.SelectedTab.Tag Is Nothing Then
            mnuSaveAs_Click(sender, e)
        Else
            SaveFile(Tabs.SelectedTab.Tag)
        End If
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveAs.Click
        If SaveDialog.ShowDialog(Me) = DialogResult.OK Then SaveFile(SaveDialog.FileName)
    End Sub

    Private Sub mnuClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClose.Click
        Dim page As TabPage = Tabs.SelectedTab
        ' Mono leaves the page selected after a removal blank, and fails when the last page goes,
        ' so another page is selected first: a new untitled one in place of the last.
        If Tabs.TabPages.Count = 1 Then NewDocument(Nothing) Else Tabs.SelectedIndex = If(Tabs.SelectedIndex = 0, 1, Tabs.SelectedIndex - 1)
        ' Another page is already selected, and disposing the page removes it from Tabs. Example:
        ' with pages A and B and A selected, index 1 is chosen first; with B selected, index 0.
        page.Dispose()
        ' Points ActiveRichTextBox away from the disposed box.
        ShowActive()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        Close()
    End Sub

    Private Sub Mru_mru_click(ByVal mruPath As String) Handles Mru.mru_click
        OpenFile(mruPath)
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPrint.Click
        If PrintDlg.ShowDialog(Me) = DialogResult.OK Then
            printText = ActiveRichTextBox.Text
            printPos = 0
            ' Print raises PrintPage again for as long as the handler sets HasMorePages.
            PrintDoc.Print()
        End If
    End Sub

    Private Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage
        ' The printer's hard margins, from its device context.
        Dim hdc As IntPtr = e.Graphics.GetHdc()
        Dim margins As New MarginInfo(hdc.ToInt32())
        e.Graphics.ReleaseHdc(hdc)
        ' The graphics' origin stands at the hard margin, so the margin bounds move by it.
        Dim area As New RectangleF(e.MarginBounds.Left - margins.Left, e.MarginBounds.Top - margins.Top, _
                                   e.MarginBounds.Width, e.MarginBounds.Height)
        ' Only the part not yet printed is laid out on this page.
        Dim text As String = printText.Substring(printPos)
        Dim chars, lines As Integer
        ' chars receives how many characters fit the area. Example: 5000 characters with 3000
        ' fitting on page one gives printPos 3000 and another page; page two fits the other 2000,
        ' printPos reaches 5000 and printing stops.
        e.Graphics.MeasureString(text, DocFont, area.Size, StringFormat.GenericDefault, chars, lines)
        e.Graphics.DrawString(text.Substring(0, chars), DocFont, Brushes.Black, area, StringFormat.GenericDefault)
        printPos += chars
        e.HasMorePages = printPos < printText.Length
    End Sub

    Private Sub mnuFindReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFindReplace.Click
        ' Refreshed first so the find dialog acts on the selected tab's box.
        ShowActive()
        ' Finder is one shared dialog; Show and Activate bring it forward even when it is already
        ' open.
        Finder.Show()
        Finder.Activate()
    End Sub

    Private Sub mnuWordWrap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWordWrap.Click
        WordWrap = Not WordWrap
        ApplyFormat()
    End Sub

    Private Sub mnuFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFont.Click
        ' Starts the dialog at the current font; Cancel leaves DocFont unchanged.
        FontDlg.Font = DocFont
        If FontDlg.ShowDialog(Me) = DialogResult.OK Then
            DocFont = FontDlg.Font
            ApplyFormat()
        End If
    End Sub

    Private Sub mnuFileAssoc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileAssoc.Click
        Dim assoc As New FormAssoc
        assoc.ShowDialog(Me)
        ' A form shown with ShowDialog isn't disposed by closing, so it is disposed here.
        assoc.Dispose()
    End Sub

End Class
