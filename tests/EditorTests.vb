''' <summary>
''' Drives FormWebPad through its startup, menus and command entry point, then checks the tabs, the
''' shared ActiveRichTextBox, the files on disk, the Recent Files menu and the settings written on
''' close. Each test makes its input files with WriteFile under the temporary folder that
''' TestEnv.Init sets up in the constructor. The startup test calls modMain.Main and asserts only
''' after it returns, so its checks run inside the message loop from a one-shot Application.Idle
''' handler that records what it sees and then closes the form. The other tests build the form
''' directly and use HandleCommand and PerformClick.
''' </summary>
Public Class EditorTests
    Public Sub New()
        TestEnv.Init()
    End Sub

    <Fact>
    Public Sub StartOpensTheFilesAndSavesFormatOnClose()
        Dim fileA As String = WriteFile("a.txt", "alpha")
        Dim fileB As String = WriteFile("b.txt", "beta")
        Dim texts As New List(Of String)
        Dim location As Point
        Dim activeIsSelected, formatApplied As Boolean
        Dim newFont As New Font(FontFamily.GenericSerif, 14)
        Dim onIdle As EventHandler = Nothing
        onIdle = Sub(sender, e)
                     ' Idle fires repeatedly, so the handler removes itself to run once.
                     RemoveHandler Application.Idle, onIdle
                     Dim form As FormWebPad = Application.OpenForms.OfType(Of FormWebPad)().First()
                     Try
                         texts.AddRange(form.Tabs.TabPages.Cast(Of TabPage)().Select(Function(p) BoxOf(p).Text))
                         location = form.Location
                         activeIsSelected = ActiveRichTextBox Is BoxOf(form.Tabs.SelectedTab)
                         DocFont = newFont
                         form.mnuWordWrap.PerformClick()
                         ' Word wrap was on from the loaded settings, so one click must turn it
                         ' off in every tab, and each tab must hold the very Font instance
                         ' assigned.
                         formatApplied = form.Tabs.TabPages.Cast(Of TabPage)().All(Function(p) Not BoxOf(p).WordWrap AndAlso BoxOf(p).Font Is newFont)
                     Finally
                         ' Closing in Finally lets Main return even when a check throws, so the
                         ' test ends instead of waiting.
                         form.Close()
                     End Try
                 End Sub
        AddHandler Application.Idle, onIdle

        modMain.Main(New String() {fileA, fileB})

        Assert.Equal(New String() {"alpha", "beta"}, texts)
        ' The default settings put the window at 100, 100.
        Assert.Equal(New Point(100, 100), location)
        Assert.True(activeIsSelected)
        Assert.True(formatApplied)
        Dim saved As New Xml.XmlDocument
        ' Closing wrote the settings file, so the format changed above must appear in it.
        saved.Load(appset.ConfigFile)
        Dim startUp As Xml.XmlElement = saved.SelectSingleNode("config/AppSettings/StartUp")
        Assert.Equal("False", startUp.GetAttribute("wrap"))
        ' The font is stored as the invariant string from FontConverter.
        Assert.Equal(New FontConverter().ConvertToInvariantString(newFont), startUp.GetAttribute("font"))
    End Sub

    <Fact>
    Public Sub NewOpenEditSaveSaveAsAndClose()
        Dim fileA As String = WriteFile("a.txt", "alpha")
        Dim fileB As String = IO.Path.Combine(IO.Path.GetDirectoryName(fileA), "b.txt")
        Using form As New FormWebPad
            form.Show()
            form.HandleCommand(New String() {fileA})
            Dim first As RichTextBox = ActiveRichTextBox
            Assert.Equal("alpha", first.Text)
            first.Text = "alpha edited"
            form.mnuSave.PerformClick()
            Assert.Equal("alpha edited", IO.File.ReadAllText(fileA))

            ' Stands in for Save As without its dialog; the following Save goes to b.txt and
            ' leaves a.txt as it was.
            form.SaveFile(fileB)
            first.Text = "beta"
            form.mnuSave.PerformClick()
            Assert.Equal("b.txt", form.Tabs.SelectedTab.Text)
            Assert.Equal("beta", IO.File.ReadAllText(fileB))
            Assert.Equal("alpha edited", IO.File.ReadAllText(fileA))

            form.mnuNew.PerformClick()
            Assert.Equal(2, form.Tabs.TabCount)
            Assert.Equal("", ActiveRichTextBox.Text)
            Assert.Same(BoxOf(form.Tabs.SelectedTab), ActiveRichTextBox)
            ' Changing the selection must move ActiveRichTextBox back to the first box.
            form.Tabs.SelectedIndex = 0
            Assert.Same(first, ActiveRichTextBox)
            ' Closing the first of two tabs selects index 1 before disposing, leaving only the
            ' Untitled tab.
            form.mnuClose.PerformClick()
            Assert.Equal(1, form.Tabs.TabCount)
            Assert.Equal("Untitled", form.Tabs.SelectedTab.Text)
            Assert.Same(BoxOf(form.Tabs.SelectedTab), ActiveRichTextBox)

            Dim last As RichTextBox = ActiveRichTextBox
            ' The focused last tab is closed; a fresh Untitled tab must take its place.
            last.Focus()
            form.mnuClose.PerformClick()
            Assert.Equal(1, form.Tabs.TabCount)
            Assert.NotSame(last, ActiveRichTextBox)
            Assert.Same(BoxOf(form.Tabs.SelectedTab), ActiveRichTextBox)
        End Using
    End Sub

    <Fact>
    Public Sub SecondInstanceCommandOpensItsFiles()
        Dim fileA As String = WriteFile("a.txt", "alpha")
        Using form As New FormWebPad
            form.HandleCommand(New String() {})
            ' Empty arguments leave one untitled tab; the base64 command then adds a.txt, for two
            ' tabs.
            form.HandleCommand(SerialHelper.SerializeToBase64String(New String() {fileA}))
            Assert.Equal(2, form.Tabs.TabCount)
            Assert.Equal("alpha", ActiveRichTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RecentFilesListNewestFirstAndReopen()
        Dim fileA As String = WriteFile("a.txt", "alpha")
        Dim fileB As String = WriteFile("b.txt", "beta")
        Using form As New FormWebPad
            form.HandleCommand(New String() {fileA, fileB})
            Dim recent As MenuItem = form.mnuFile.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "&Recent Files")
            ' Newest first: b.txt, opened after a.txt, is item 0 with the "&1. " prefix.
            Assert.StartsWith("&1. ", recent.MenuItems(0).Text)
            Assert.EndsWith("b.txt", recent.MenuItems(0).Text)
            Assert.EndsWith("a.txt", recent.MenuItems(1).Text)

            ' Reopening a.txt from the list adds a third tab even though a.txt is open, and moves
            ' it to the top; with only two distinct files the third item stays hidden.
            recent.MenuItems(1).PerformClick()
            Assert.Equal(3, form.Tabs.TabCount)
            Assert.Equal(fileA, form.Tabs.SelectedTab.Tag)
            Assert.Equal("alpha", ActiveRichTextBox.Text)
            Assert.EndsWith("a.txt", recent.MenuItems(0).Text)
            Assert.EndsWith("b.txt", recent.MenuItems(1).Text)
            Assert.False(recent.MenuItems(2).Visible)
        End Using
    End Sub
End Class
