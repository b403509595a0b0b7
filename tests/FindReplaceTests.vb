''' <summary>
''' Tests the find dialog twice: through the shared Finder wired to the main form's active document,
''' and alone against a bare RichTextBox with SearchFailed recorded.
''' </summary>
Public Class FindReplaceTests
    Public Sub New()
        TestEnv.Init()
    End Sub

    <Fact>
    Public Sub ButtonsFindReplaceAndReplaceAllInTheActiveDocument()
        Using form As New FormWebPad
            form.HandleCommand(New String() {WriteFile("a.txt", "one two one two one")})
            form.mnuFindReplace.PerformClick()
            Try
                ' With nothing to find the button raises no event, so the selection stays at 0.
                Finder.btnFindNext.PerformClick()
                Assert.Equal(0, ActiveRichTextBox.SelectionStart)
                Finder.txtFindWhat.Text = "one"
                Finder.txtReplaceWith.Text = "1"
                Finder.btnFindNext.PerformClick()
                Assert.Equal(0, ActiveRichTextBox.SelectionStart)
                Assert.Equal(3, ActiveRichTextBox.SelectionLength)

                Finder.btnReplace.PerformClick()
                Assert.Equal("1 two one two one", ActiveRichTextBox.Text)
                ' "one" at 0 becomes "1", then the search starts from the end of the new
                ' selection, position 1, and finds the next "one" at 6.
                Assert.Equal(6, ActiveRichTextBox.SelectionStart)

                Finder.btnReplaceAll.PerformClick()
                Assert.Equal("1 two 1 two 1", ActiveRichTextBox.Text)
            Finally
                Finder.Close()
            End Try
            ' Closing must leave the shared dialog hidden.
            Assert.False(Finder.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub MissesRaiseSearchFailedWithTheTextSought()
        Dim box As New RichTextBox
        box.Text = "aXa"
        Using dialog As New FindReplace.FindReplaceDialog
            Dim failed As New List(Of String)
            AddHandler dialog.SearchFailed, Sub(e) failed.Add(e.FindWhat)
            dialog.txtFindWhat.Text = "x"
            dialog.chkMatchCase.Checked = True
            dialog.FindString(box)
            ' "x" with match case misses "aXa", so FindString and Replace All each raise
            ' SearchFailed once.
            dialog.ReplaceString(box, True)
            Assert.Equal(New String() {"x", "x"}, failed)

            dialog.chkMatchCase.Checked = False
            dialog.txtReplaceWith.Text = "xx"
            ' Without match case the "X" at 1 becomes "xx"; the next search starts at 1 + 2 = 3,
            ' past the inserted text, so it isn't matched again. One replacement means no new
            ' SearchFailed.
            dialog.ReplaceString(box, True)
            Assert.Equal("axxa", box.Text)
            Assert.Equal(2, failed.Count)
        End Using
    End Sub
End Class
