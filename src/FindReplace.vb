Namespace FindReplace

    ''' <summary>
    ''' Carries the text that was sought to the SearchFailed and TextFound handlers.
    ''' </summary>
    Public Class FindReplaceEventArgs
        Inherits EventArgs
        Private _findWhat As String

        Public Sub New(ByVal findWhat As String)
            _findWhat = findWhat
        End Sub

        Public ReadOnly Property FindWhat() As String
            Get
                Return _findWhat
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A modeless Find and Replace window. Its buttons only raise events; the handlers then
    ''' call FindString or ReplaceString on the document they act on.
    ''' </summary>
    Public Class FindReplaceDialog
        Inherits System.Windows.Forms.Form

        Public Event FindNextClick()
        Public Event ReplaceClick()
        Public Event ReplaceAllClick()
        Public Event SearchFailed(ByVal eventArguments As FindReplaceEventArgs)
        Public Event TextFound(ByVal eventArguments As FindReplaceEventArgs)
        Public Event DialogTerminate()

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ' Searches from the end of the current selection and selects the match.
        Public Sub FindString(ByVal box As RichTextBox)
            Dim index As Integer = Search(box, box.SelectionStart + box.SelectionLength)
            If index >= 0 Then
                box.Select(index, txtFindWhat.Text.Length)
                RaiseEvent TextFound(New FindReplaceEventArgs(txtFindWhat.Text))
            Else
                RaiseEvent SearchFailed(New FindReplaceEventArgs(txtFindWhat.Text))
            End If
        End Sub

        ' Replaces the selection when it is the text sought and finds the next one, or, with
        ' all, replaces every occurrence in the text.
        Public Sub ReplaceString(ByVal box As RichTextBox, ByVal all As Boolean)
            If all Then
                Dim count As Integer = 0
                Dim index As Integer = Search(box, 0)
                While index >= 0
                    box.Select(index, txtFindWhat.Text.Length)
                    box.SelectedText = txtReplaceWith.Text
                    count += 1
                    index = Search(box, index + txtReplaceWith.Text.Length)
                End While
                If count = 0 Then RaiseEvent SearchFailed(New FindReplaceEventArgs(txtFindWhat.Text))
            Else
                If String.Compare(box.SelectedText, txtFindWhat.Text, Not chkMatchCase.Checked) = 0 Then
                    box.SelectedText = txtReplaceWith.Text
                End If
                FindString(box)
            End If
        End Sub

        Private Function Search(ByVal box As RichTextBox, ByVal start As Integer) As Integer
            Dim options As RichTextBoxFinds = RichTextBoxFinds.None
            If chkMatchCase.Checked Then options = RichTextBoxFinds.MatchCase
            Return box.Find(txtFindWhat.Text, start, options)
        End Function

        Private Sub btnFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFindNext.Click
            If txtFindWhat.Text <> "" Then RaiseEvent FindNextClick()
        End Sub

        Private Sub btnReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReplace.Click
            If txtFindWhat.Text <> "" Then RaiseEvent ReplaceClick()
        End Sub

        Private Sub btnReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReplaceAll.Click
            If txtFindWhat.Text <> "" Then RaiseEvent ReplaceAllClick()
        End Sub

        ' There is one dialog for the whole program, so closing only hides it.
        Private Sub FindReplaceDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
                RaiseEvent DialogTerminate()
            End If
        End Sub
    End Class

End Namespace
