' Builds a form that lists file extensions registered under HKEY_CLASSES_ROOT and lets the user
' point the checked ones at this application's own ProgID. LoadListbox rebuilds the shared
' FileTypes list through SetFileTypes, which reads each extension's ProgID, display name, open and
' edit commands and saved previous ProgID from the registry. Selecting an item looks up that list
' to fill the text boxes, and checking an item sets its associate flag. Apply calls
' setAssociations, which first ensures the application's ProgID keys exist, then rewrites the
' default value of each extension that is both checked and flagged, and reloads the list.
Imports Microsoft.Win32
Public Class FormAssoc
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds one extension's registry data; fUseOpenCmd carries the 1/0 flag from extensionsToAdd,
    ''' and associate carries the list box check.
    ''' </summary>
    Public Structure FileType
        Dim fExt As String
        Dim fName As String
        Dim fPrevious As String
        Dim fOpenCmd As String
        Dim fEditCmd As String
        Dim fExistsOnSys As Boolean
        Dim fUseOpenCmd As Boolean
        Dim associate As Boolean
    End Structure
    Public MyType As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

	''' <summary>
	''' Holds boxed FileType values, so changing a field needs the copy to be written back into the
	''' list.
	''' </summary>
	Private FileTypes As New ArrayList
	''' <summary>
	''' Scans linearly; when no entry matches, the default FileType is returned with Nothing strings
	''' and False flags.
	''' </summary>
	Private Function getFileType(ByVal extString As String) As FileType
		Dim UseType As FileType
		Dim FileTypeIndex As Integer
		While Not FileTypeIndex = FileTypes.Count
			UseType = CType(FileTypes(FileTypeIndex), FileType)
			If UseType.fExt = extString Then
				getFileType = UseType
				Exit Function
			End If
			FileTypeIndex += 1
		End While

	End Function

	''' <summary>
	''' Returns the ProgID in the default value of ".ext"; a missing key throws
	''' NullReferenceException, which is swallowed, so the result is Nothing.
	''' </summary>
	Private Function getExtName(ByVal extString As String) As String

		Try
			Dim myExtName As RegistryKey = Registry.ClassesRoot.OpenSubKey("." & extString)
			Dim thisExtName As String = CType(myExtName.GetValue(""), String)
			getExtName = thisExtName
		Catch ex As Exception
		End Try
	End Function

	''' <summary>
	''' Uses the ProgID key's default value as the display name, falling back to the ProgID itself
	''' when that value is empty; any registry error is shown and "unknown" is returned.
	''' </summary>
	Private Function getFileName(ByVal extString As String) As String
		Dim thisExtName As String = getExtName(extString)
		Dim thisFilename As String

		Try
			Dim thisExtensionKeyFileName As RegistryKey = Registry.ClassesRoot.OpenSubKey(thisExtName)
			thisFilename = CType(thisExtensionKeyFileName.GetValue(""), String)
			If thisFilename = "" Then
				thisFilename = thisExtName
			End If
			getFileName = thisFilename
		Catch ex As Exception
			MsgBox("Extension Name" & vbCr & ex.ToString)
			getFileName = "unknown"
		End Try
	End Function

	''' <summary>
	''' The command key is read only after doesCmdExist confirms a shell verb named "open", so a
	''' ProgID without that verb returns "" silently.
	''' </summary>
	Private Function getFileOpenCmd(ByVal extString As String) As String
		Dim thisCommand As String
		Dim thisExtName As String = getExtName(extString)
		If doesCmdExist(extString, "open") Then
			Try
				Dim thisCommandKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(thisExtName & "\shell\open\command")
				thisCommand = CType(thisCommandKey.GetValue(""), String)
				getFileOpenCmd = thisCommand
			Catch ex As Exception
				MsgBox("OpenCmd Failed: " & thisExtName & vbCr & ex.ToString)
				getFileOpenCmd = ""
			End Try
		Else
			getFileOpenCmd = ""
		End If
	End Function
	''' <summary>
	''' Same as getFileOpenCmd for the "edit" verb, except a read error returns "" without a
	''' message.
	''' </summary>
	Private Function getFileEditCmd(ByVal extString As String) As String
		Dim thisCommand As String
		Dim thisExtName As String = getExtName(extString)
		If doesCmdExist(extString, "edit") Then
			Try
				Dim thisCommandKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(thisExtName & "\shell\edit\command")
				thisCommand = CType(thisCommandKey.GetValue(""), String)
				getFileEditCmd = thisCommand
			Catch ex As Exception
				getFileEditCmd = ""
			End Try
		Else
			getFileEditCmd = ""
		End If
	End Function

	''' <summary>
	''' Reads the PreviousAssociation value that setAssociations writes; when the key is missing the
	''' caught exception yields "".
	''' </summary>
	Private Function getFilePrev(ByVal extString As String) As String
		Dim thisPrevKey As RegistryKey
		Dim thisPrev As String
		Dim thisExt As String = "." & extString

		Try
			thisPrevKey = Registry.ClassesRoot.OpenSubKey(thisExt)
			thisPrev = CType(thisPrevKey.GetValue("PreviousAssociation"), String)
			getFilePrev = thisPrev
		Catch ex As Exception
			getFilePrev = ""
		End Try
	End Function

	''' <summary>
	''' Compares the subkey names under ProgID\shell without regard to case, so "Open" matches
	''' "open"; a missing shell key shows a message and returns False.
	''' </summary>
	Private Function doesCmdExist(ByVal extstring As String, ByVal cmd As String) As Boolean
		Dim doesexist As Boolean = False
		Dim extName As String = getExtName(extstring)
		Try
			Dim thisCommand As String
			Dim cmdIndex As Integer = 0
			Dim shellKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(extName & "\shell")
			Dim shellStr() As String = shellKey.GetSubKeyNames

			While Not cmdIndex = shellStr.GetLength(0)
				thisCommand = CType(shellStr.GetValue(cmdIndex), String)
				If thisCommand.ToLower = cmd.ToLower Then
					doesexist = True
				End If
				cmdIndex += 1
			End While
		Catch ex As Exception
			MsgBox("Can't Verify" & vbCr & ex.ToString)
		End Try
		doesCmdExist = doesexist
	End Function

	''' <summary>
	''' OpenSubKey returns Nothing for a missing key, so reading Name throws NullReferenceException
	''' and the result is False; other errors are shown and also leave False.
	''' </summary>
	Private Function doesExtExist(ByVal extString As String) As Boolean
		Dim thisExtString As String = "." & extString
		Try
			Dim thisDefaultValue As String = "HKEY_CLASSES_ROOT\"
			Dim thisGetExtensionKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(thisExtString)
			' A found key's Name is its full path, for example "HKEY_CLASSES_ROOT\.txt" for "txt".
			If thisGetExtensionKey.Name.ToString = thisDefaultValue & thisExtString Then
				doesExtExist = True
			End If
		Catch ex As Exception
			If TypeOf ex Is NullReferenceException Then
				doesExtExist = False
			Else
				MsgBox("Can't Verify Extension: " & thisExtString & vbCr & ex.Message)
			End If

		End Try
	End Function

	''' <summary>
	''' Returns the stored fExistsOnSys of the first matching entry, or False when none matches.
	''' </summary>
	Private Function ExistsOnSys(ByVal extstring As String) As Boolean
		Dim TypeIndex As Integer
		Dim mySysType As FileType
		While Not TypeIndex = FileTypes.Count
			mySysType = CType(FileTypes(TypeIndex), FileType)
			If mySysType.fExt = extstring Then
				ExistsOnSys = mySysType.fExistsOnSys
				Exit Function
			End If
			TypeIndex += 1
		End While
	End Function

	Private Function extensionsToAdd() As ArrayList
		' The list order here sets the order of the entries in FileTypes and in the list box.
		Dim myExts As New ArrayList
		'Each entry: 1 = assoc, 0 = don't, then "," and the extension
		myExts.Add("1" & "," & "txt")
		myExts.Add("0" & "," & "html")
		myExts.Add("0" & "," & "htm")
		myExts.Add("1" & "," & "css")
		myExts.Add("0" & "," & "asp")
		myExts.Add("0" & "," & "aspx")
		myExts.Add("1" & "," & "cfg")
		myExts.Add("0" & "," & "ini")
		myExts.Add("0" & "," & "js")
		myExts.Add("0" & "," & "reg")
		myExts.Add("1" & "," & "webpad")
		myExts.Add("0" & "," & "bat")
		myExts.Add("1" & "," & "log")
		myExts.Add("0" & "," & "xml")
		myExts.Add("0" & "," & "eml")
		myExts.Add("0" & "," & "dic")
		myExts.Add("0" & "," & "inf")
		Return myExts
	End Function

	''' <summary>
	''' Rebuilds FileTypes from scratch, so any earlier associate flags and setPreviousAssociation
	''' changes are lost.
	''' </summary>
	Private Function SetFileTypes()
		FileTypes.Clear()
		Dim exts As ArrayList = extensionsToAdd()
		Dim extIndex As Integer
		' One structure is reused for every entry; Add stores a boxed copy, so later changes do
		' not alter entries already added, and associate is never set here so it stays False.
		Dim thisFileType As New FileType
		Dim extStr As String
		While Not extIndex = exts.Count
			extStr = CStr(exts(extIndex))
			' The first character is the flag: "1" parses to 1 and converts to True, "0" to False.
			Dim findAssoc As Boolean = Integer.Parse(extStr.Substring(0, 1))
			' Skips the flag and comma, so "1,css" becomes "css".
			extStr = extStr.Substring(2)
			' An extension with no key under HKEY_CLASSES_ROOT is left out of the list entirely.
			If doesExtExist(extStr) Then
				thisFileType.fExt = extStr

				If doesExtExist(extStr) Then
					thisFileType.fExistsOnSys = True
					thisFileType.fName = getFileName(extStr)
					thisFileType.fPrevious = getFilePrev(extStr)
					thisFileType.fOpenCmd = getFileOpenCmd(extStr)
					thisFileType.fEditCmd = getFileEditCmd(extStr)
					thisFileType.fUseOpenCmd = findAssoc
				Else
					thisFileType.fExistsOnSys = False
					thisFileType.fName = "Not Registered"
					thisFileType.fPrevious = ""
					thisFileType.fOpenCmd = ""
					thisFileType.fEditCmd = ""
				End If
				FileTypes.Add(thisFileType)
			End If
			extIndex += 1
		End While

	End Function

	''' <summary>
	''' Sets MyType to the application title followed by ".Text" and creates that ProgID with its
	''' shell open and edit command keys when it is missing.
	''' </summary>
	Private Function checkMyFileType()
		Dim ExtAppInfo As New AppInfo
		Dim TypeString As String = ExtAppInfo.Title & "." & "Text"
		MyType = TypeString
		Dim thisCommandKey, thisEditCmd, thisOpenCmd, thisShell, thisExt As RegistryKey
		If Not doesExtExist(TypeString) Then
			Registry.ClassesRoot.CreateSubKey(TypeString)
			' CreateSubKey's returned key is not kept; the key is reopened with write access so
			' values can be set.
			thisExt = Registry.ClassesRoot.OpenSubKey(TypeString, True)
			thisExt.SetValue("", "webPAD Text File")
			thisExt.Flush()

			If Not doesExtExist(TypeString & "\shell") Then
				thisShell = thisExt.CreateSubKey("shell")
				thisShell.Flush()
			End If

			If Not doesExtExist(TypeString & "\shell\open") Then
				thisOpenCmd = thisShell.CreateSubKey("open")
				thisOpenCmd.Flush()
			End If

			If Not doesExtExist(TypeString & "\shell\open\command") Then
				thisCommandKey = thisOpenCmd.CreateSubKey("command")
				' %1 is replaced by the file path when Windows runs the command; both are quoted so a
				' path with spaces stays one argument.
				thisCommandKey.SetValue("", """" & System.Windows.Forms.Application.ExecutablePath.ToString & """ ""%1""")
				thisCommandKey.Flush()
			End If

			If Not doesExtExist(TypeString & "\shell\edit") Then
				thisEditCmd = thisShell.CreateSubKey("edit")
				thisEditCmd.Flush()
			End If

			If Not doesExtExist(TypeString & "\shell\edit\command") Then
				thisCommandKey = thisEditCmd.CreateSubKey("command")
				thisCommandKey.SetValue("", """" & System.Windows.Forms.Application.ExecutablePath.ToString & """ ""%1""")
				thisCommandKey.Flush()
			End If
		End If
	End Function
	''' <summary>
	''' Must run after LoadListbox has filled FileTypes and the user has checked items, since only
	''' the in-memory associate flags decide what changes.
	''' </summary>
	Private Function setAssociations()
		Dim TypeIndex As Integer
		Dim thisType As FileType
		' The ProgID keys are ensured first so the extensions never point at a ProgID that has no
		' keys.
		checkMyFileType()
		While Not TypeIndex = FileTypes.Count
			thisType = CType(FileTypes(TypeIndex), FileType)
			' An extension is changed only when it is both checked and flagged 1 in
			' extensionsToAdd. A registry error is shown and the next extension is tried.
			If thisType.associate = True Then
				If thisType.fUseOpenCmd = True Then
					Try
						Dim thisExt As RegistryKey = Registry.ClassesRoot.OpenSubKey("." & thisType.fExt, True)
						' The current ProgID is saved before the default value is overwritten.
						' After the overwrite, getExtName would return MyType instead, so it is
						' not saved again when the extension already points here.
						If getExtName(thisType.fExt) <> MyType Then
							thisExt.SetValue("PreviousAssociation", getExtName(thisType.fExt))
							thisExt.Flush()
						End If
						thisExt.SetValue("", MyType)
						thisExt.Flush()
					Catch ex As Exception
						MsgBox("Can't Associate: " & thisType.fExt & vbCr & ex.Message)
					End Try
				Else
					'Use Open Cmd Off
				End If
			End If
			' Logs every entry with its two flags, whether or not it was changed.
			txtDebug.AppendText(thisType.fExt & "  | A: " & thisType.associate & " Opn: " & thisType.fUseOpenCmd & vbCr)
			TypeIndex += 1
		End While
		' The list is reloaded from the registry, so every associate flag and check goes back to False.
		LoadListbox()
	End Function
	''' <summary>
	''' Changing a field of UseType alters only the copy, so it is stored back into the list; the
	''' text box shows the new value for each match.
	''' </summary>
	Public Sub setPreviousAssociation(ByVal previousCmd As String, ByVal extString As String)
		Dim UseType As FileType
		Dim FileTypeIndex As Integer
		While Not FileTypeIndex = FileTypes.Count
			UseType = CType(FileTypes(FileTypeIndex), FileType)
			If UseType.fExt = extString Then
				UseType.fPrevious = previousCmd
				FileTypes(FileTypeIndex) = UseType
				txtPrevAssocProg.Text = previousCmd
			End If
			FileTypeIndex += 1
		End While
	End Sub
	''' <summary>
	''' Writes the copy back so the check survives until the next reload of the list.
	''' </summary>
	Private Function setAssociate(ByVal extString As String, ByVal checked As Boolean)
		Dim UseType As FileType
		Dim FileTypeIndex As Integer
		While Not FileTypeIndex = FileTypes.Count
			UseType = CType(FileTypes(FileTypeIndex), FileType)
			If UseType.fExt = extString Then
				UseType.associate = checked
				FileTypes(FileTypeIndex) = UseType
			End If
			FileTypeIndex += 1
		End While
	End Function
	''' <summary>
	''' Items are added in FileTypes order, so a list box index matches the same index in FileTypes.
	''' </summary>
	Private Sub LoadListbox()
		SetFileTypes()
		Dim fileExtension As String
		Dim thisType As FileType
		Dim FileTypeIndex As Integer = 0
		Me.ExtListBox.Items.Clear()
		While Not FileTypeIndex = FileTypes.Count
			thisType = CType(FileTypes(FileTypeIndex), FileType)
			fileExtension = thisType.fExt
			ExtListBox.Items.Add(fileExtension)
			FileTypeIndex += 1
		End While

	End Sub

	Private Sub FormAssoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		LoadListbox()
	End Sub

	''' <summary>
	''' Each field is looked up again by the selected extension; an extension not found gives
	''' Nothing in every box.
	''' </summary>
	Private Sub ExtListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtListBox.SelectedIndexChanged
		lblFileName.Text = getFileType(CType(ExtListBox.SelectedItem, String)).fName
		txtAssocProg.Text = getFileType(CType(ExtListBox.SelectedItem, String)).fOpenCmd
		txtAssocEdit.Text = getFileType(CType(ExtListBox.SelectedItem, String)).fEditCmd
		txtPrevAssocProg.Text = getFileType(CType(ExtListBox.SelectedItem, String)).fPrevious
	End Sub

	Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
		setAssociations()
	End Sub

	''' <summary>
	''' NewValue is a CheckState: Unchecked converts to False, while Checked and Indeterminate
	''' convert to True. The flag goes to the selected item's extension.
	''' </summary>
	Private Sub ExtListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ExtListBox.ItemCheck
		setAssociate(CType(ExtListBox.SelectedItem, String), CType(e.NewValue, Boolean))
	End Sub

	''' <summary>
	''' Does the same as btnTest_Click.
	''' </summary>
	Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
		setAssociations()
	End Sub

End Class
