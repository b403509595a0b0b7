Option Explicit On 
Option Strict Off
Imports System.ComponentModel

Namespace TorteTix
    ''' <summary>
    ''' Keeps a list of the five most recently used files and shows it
    ''' as a Recent Files drop down on the menu passed to the constructor.
    ''' Clicking an entry raises the mru_click event with the full path.
    ''' </summary>
    Public Class MruList

        Private WithEvents mruMenu As MenuItem
        Private WithEvents mruItem1 As MenuItem
        Private WithEvents mruItem2 As MenuItem
        Private WithEvents mruItem3 As MenuItem
        Private WithEvents mruItem4 As MenuItem
        Private WithEvents mruItem5 As MenuItem
        Public Event mru_click(ByVal mruPath As String)
        Private mruPath_1 As String = ""
        Private mruPath_2 As String = ""
        Private mruPath_3 As String = ""
        Private mruPath_4 As String = ""
        Private mruPath_5 As String = ""

        ''' <summary>
        '''  Variable to hold maximum size of each item
        ''' </summary>
        Private mruMaxLen As Integer = 35 ' 100 ' 75; // 75 is good for 800 x 600 

        ''' <summary>
        '''  ArrayList to keep track of  mru_list internally
        ''' </summary>
        Private mruFileList As New ArrayList(5)

        Private components As System.ComponentModel.IContainer
        ' initializes the components for the list

        ''' <summary>
        '''  Property to hold maximum size of each item
        ''' <remarks> Defaulted to 35
        ''' </remarks>
        ''' </summary>
        Public Property MruItemLength() As Integer
            Get
                'Return the private variable.
                Return mruMaxLen
            End Get
            Set(ByVal Value As Integer)
                'Assign the passed value to the private variable.
                mruMaxLen = Value
            End Set

        End Property
        ''' <summary>
        '''   Property to access current live  mru_list 
        ''' </summary>

        Public ReadOnly Property MruListArray() As ArrayList
            Get
                Return mruFileList
            End Get
        End Property
        ''' <summary>
        '''   Properties to access current List 
        ''' Note:  these can be null strings if one has not been defined
        ''' </summary>
        Public ReadOnly Property MruPath1() As String
            Get
                Return mruPath_1
            End Get
        End Property
        Public ReadOnly Property MruPath2() As String
            Get
                Return mruPath_2
            End Get
        End Property
        Public ReadOnly Property MruPath3() As String
            Get
                Return mruPath_3
            End Get
        End Property
        Public ReadOnly Property MruPath4() As String
            Get
                Return mruPath_4
            End Get
        End Property
        Public ReadOnly Property MruPath5() As String
            Get
                Return mruPath_5
            End Get
        End Property
        ''' <summary>
        '''  Property to access the main Menu tree of the calling object 
        ''' </summary>
        Public ReadOnly Property menuList() As MenuItem
            Get
                'Return the private variable.
                Return mruMenu
            End Get
        End Property

        ' define a constructor that takes a MenuItem parameter
        Public Sub New(ByVal mruMenuItem As MenuItem)
            ' set up the MenuItemList
            InitializeMru()
            mruMenuItem.MergeMenu(mruMenu)
        End Sub

        Private Sub InitializeMru()
            Me.components = New System.ComponentModel.Container()

            ' Setup mruMenu etc
            '***** added this to create a dropdown mru for recently opened files
            mruMenu = New System.Windows.Forms.MenuItem(System.Windows.Forms.MenuMerge.Replace, 0, System.Windows.Forms.Shortcut.None, "&Recent Files", Nothing, Nothing, Nothing, Nothing)
            mruItem1 = New System.Windows.Forms.MenuItem()
            mruItem2 = New System.Windows.Forms.MenuItem()
            mruItem3 = New System.Windows.Forms.MenuItem()
            mruItem4 = New System.Windows.Forms.MenuItem()
            mruItem5 = New System.Windows.Forms.MenuItem()
            'Add all the mruItems to the mruMenu
            Me.mruMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {mruItem1, mruItem2, mruItem3, mruItem4, mruItem5})

            Me.mruMenu.Enabled = False
            '
            Me.mruItem1.Index = 0
            Me.mruItem1.Text = "&1. "
            Me.mruItem1.Visible = False
            Me.mruItem1.Enabled = True
            Me.mruItem2.Index = 1
            Me.mruItem2.Text = "&2. "
            Me.mruItem2.Visible = False
            Me.mruItem2.Enabled = True
            Me.mruItem3.Index = 2
            Me.mruItem3.Text = "&3. "
            Me.mruItem3.Visible = False
            Me.mruItem3.Enabled = True
            Me.mruItem4.Index = 3
            Me.mruItem4.Text = "&4. "
            Me.mruItem4.Visible = False
            Me.mruItem4.Enabled = True
            Me.mruItem5.Index = 4
            Me.mruItem5.Text = "&5. "
            Me.mruItem5.Visible = False
            Me.mruItem5.Enabled = True
        End Sub
        ' End of Mru list setup

        ''' <summary>
        ''' AddNewFile - subroutine to keep track of  mruList 
        ''' - adds a new file to the existing mruList and sets/resets  mruMenu values
        ''' - requires the full path variable newFile to add to the list
        ''' <remarks> If the file is already the last entry on the list, no action is taken
        '''</remarks>
        ''' </summary>
        ''' <param name="newFile">string</param>
        ''' 

        Public Sub AddNewFile(ByVal newFile As String)
            ' Sub to add new files for tracking into the Mru

            Dim nCount As Integer = mruFileList.Count
            Dim lastFile As String = ""
            If nCount > 0 Then lastFile = mruFileList.Item(nCount - 1)

            ' If the file is already at the top of the list, take no action
            If lastFile <> newFile Then

                ' Move an entry already on the list to the top, and keep only five
                mruFileList.Remove(newFile)
                ' Add to file using  mruList array
                mruFileList.Add(newFile)
                If mruFileList.Count > 5 Then mruFileList.RemoveAt(0)
                ' Update  mruMenu with names matching  mruList 
                performMru()
            Else
                MsgBox("Already The last entry")
            End If
        End Sub

        ''' <summary>
        ''' performMru - subroutine to set  mruMenu values to the mruList Array 
        '''  - redraws mruMenu with names matching current  mruList 
        ''' </summary>
        Private Sub performMru()
            Dim tList, iCnt As Integer

            If mruFileList.Count > 0 Then
                ' Enable  mruMenu if at least one file to opened.
                ' Must be enabled to add anything
                '
                mruMenu.Enabled = True

                ' Set last item in array as first value on  mruList to file
                tList = mruFileList.Count - 1
                iCnt = 0
                Do Until iCnt > 4 Or iCnt > mruFileList.Count - 1

                    ' Add data from  mruList to each MenuItem control as needed
                    ' methods are iterating top down, but list is built/displayed bottom up 
                    Select Case iCnt
                        Case 0
                            Me.mruItem1.Text = "&1. " & shortUrl(mruFileList.Item(tList))
                            ' Save the path in order to allow the user to open the file
                            Me.mruPath_1 = mruFileList.Item(tList)
                            Me.mruItem1.Visible = True
                        Case 1
                            Me.mruItem2.Text = "&2. " & shortUrl(mruFileList.Item(tList))
                            ' Save the path in order to allow the user to open the file
                            Me.mruPath_2 = mruFileList.Item(tList)
                            Me.mruItem2.Visible = True
                        Case 2
                            Me.mruItem3.Text = "&3. " & shortUrl(mruFileList.Item(tList))
                            ' Save the path in order to allow the user to open the file
                            Me.mruPath_3 = mruFileList.Item(tList)
                            Me.mruItem3.Visible = True
                        Case 3
                            Me.mruItem4.Text = "&4. " & shortUrl(mruFileList.Item(tList))
                            ' Save the path in order to allow the user to open the file
                            Me.mruPath_4 = mruFileList.Item(tList)
                            Me.mruItem4.Visible = True
                        Case 4
                            Me.mruItem5.Text = "&5. " & shortUrl(mruFileList.Item(tList))
                            ' Save the path in order to allow the user to open the file
                            Me.mruPath_5 = mruFileList.Item(tList)
                            Me.mruItem5.Visible = True
                    End Select

                    tList = tList - 1
                    iCnt = iCnt + 1
                Loop
            End If
        End Sub

        Private Function shortUrl(ByVal mruValue As String) As String
            ' shortURL - takes Mru menu items that are too long to display on
            '   the available menu space and splits the string in the middle  
            ' Roughly 3/4 of the allowed length is taken from the end of the string

            Dim FirstLenght, LastLenght As Integer
            Dim ExtraLength As Integer
            Dim LastString As String
            Dim FirstString As String
            Dim CombinedString As String
            FirstLenght = CInt(Math.Round(mruMaxLen * 0.25, 0))
            LastLenght = CInt(Math.Round(mruMaxLen * 0.75, 0))
            ' how much is over the length kept from the end
            ExtraLength = mruValue.Length - LastLenght
            ' only if required
            If ExtraLength > 0 Then
                ' take the last portion of the file string
                LastString = mruValue.Substring(((mruValue.Length - LastLenght)))
                ' take the first 1/4 of the allowed length to combine with
                FirstString = mruValue.Substring(0, FirstLenght)
                CombinedString = FirstString & " .. " & LastString
                Return CombinedString
            Else
                ' always return something
                Return mruValue
            End If
        End Function

        Private Sub mruItem1_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mruItem1.Click
            ' mruItem_click - MenuItem.Click event handler 
            ' Raises the mru_click event and passes the Mru file from the list index location
            RaiseEvent mru_click(Me.MruPath1)
        End Sub
        Private Sub mruItem2_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mruItem2.Click
            RaiseEvent mru_click(Me.MruPath2)
        End Sub
        Private Sub mruitem3_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mruItem3.Click
            RaiseEvent mru_click(Me.MruPath3)
        End Sub
        Private Sub mruItem4_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mruItem4.Click
            RaiseEvent mru_click(Me.MruPath4)
        End Sub
        Private Sub mruItem5_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mruItem5.Click
            RaiseEvent mru_click(Me.MruPath5)
        End Sub

    End Class
End Namespace
