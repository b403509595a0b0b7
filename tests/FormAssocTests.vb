Imports Microsoft.Win32

''' <summary>
''' Checks FormAssoc against registry entries made in the temporary registry that TestEnv sets up.
''' </summary>
Public Class FormAssocTests
    Public Sub New()
        TestEnv.Init()
    End Sub

    ''' <summary>
    ''' Gives the extension a prior association: its key names progId, which has a description and
    ''' open and edit commands for FormAssoc to show and record.
    ''' </summary>
    Private Sub Register(ByVal ext As String, ByVal progId As String)
        Registry.ClassesRoot.CreateSubKey("." & ext).SetValue("", progId)
        Registry.ClassesRoot.CreateSubKey(progId).SetValue("", progId & " document")
        Registry.ClassesRoot.CreateSubKey(progId & "\shell\open\command").SetValue("", "viewer %1")
        Registry.ClassesRoot.CreateSubKey(progId & "\shell\edit\command").SetValue("", "editor %1")
    End Sub

    <Fact>
    Public Sub ListsRegisteredExtensionsAndAssociatesTheCheckedOnes()
        Register("txt", "txtfile")
        Register("css", "cssfile")
        Register("html", "htmlfile")
        Using assoc As New FormAssoc
            assoc.Show()
            ' Registered extensions are listed in sorted order.
            Assert.Equal(New String() {"css", "html", "txt"}, assoc.ExtListBox.Items.Cast(Of String)())
            For Each ext As String In New String() {"txt", "html"}
                assoc.ExtListBox.SelectedItem = ext
                assoc.ExtListBox.SetItemChecked(assoc.ExtListBox.SelectedIndex, True)
            Next
            assoc.ExtListBox.SelectedItem = "txt"
            ' Selecting an extension shows its current association's description and commands.
            Assert.Equal("txtfile document", assoc.lblFileName.Text)
            Assert.Equal("viewer %1", assoc.txtAssocProg.Text)
            Assert.Equal("editor %1", assoc.txtAssocEdit.Text)
            assoc.btnApply.PerformClick()
        End Using
        ' Applies .txt a second time; the checks below expect PreviousAssociation still to name
        ' txtfile.
        Using again As New FormAssoc
            again.Show()
            again.ExtListBox.SelectedItem = "txt"
            again.ExtListBox.SetItemChecked(again.ExtListBox.SelectedIndex, True)
            again.btnApply.PerformClick()
        End Using

        ' The program's own ProgID is its assembly title plus ".Text".
        Dim progId As String = New AppInfo().Title & ".Text"
        Dim txt As RegistryKey = Registry.ClassesRoot.OpenSubKey(".txt")
        Assert.Equal(progId, txt.GetValue(""))
        Assert.Equal("txtfile", txt.GetValue("PreviousAssociation"))
        ' The open command is the executable path and the file argument, each in quotes.
        Assert.Equal("""" & Application.ExecutablePath & """ ""%1""", Registry.ClassesRoot.OpenSubKey(progId & "\shell\open\command").GetValue(""))
        Dim html As RegistryKey = Registry.ClassesRoot.OpenSubKey(".html")
        ' The test expects .html unchanged after both applies, with no PreviousAssociation.
        Assert.Equal("htmlfile", html.GetValue(""))
        Assert.Null(html.GetValue("PreviousAssociation"))
    End Sub
End Class
