Option Explicit On 
Option Strict Off
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Security
Imports System.Runtime.Remoting
Imports System.Reflection
Imports System.Threading


Module modMain
    Public appset As Settings = Settings.Manager

    Private MainForm As FormWebPad
    <STAThread()> _
    Sub Main(ByVal args() As String)
        If SingleInstance.IsFirstInstance Then
            'first instance
            MainForm = New FormWebPad

            GetMyConfig()
            ' first instance, so system listen to commands from 
            ' other instances that will be executed by this one.
            SingleInstance.SetMainForm(MainForm)

            'process arguments
            MainForm.HandleCommand(args)

            Application.Run(MainForm)
        Else
            ' not the first instance, so send the arguments to the
            ' first instance in a WM_COPYDATA message. It will handle them
            ' in the right thread without creating a new instance
            ' with a window.
            SingleInstance.NotifyPreviousWindow(args)
        End If
    End Sub

    Public WordWrap As Boolean = True
    Public DocFont As Font
    Private fc As New FontConverter
    Public WithEvents Finder As New FindReplace.FindReplaceDialog

    Public Function GetMyConfig()
        Dim s As String
        s = appset.GetValue("StartUp", "top") : MainForm.Top = Integer.Parse(s)
        s = appset.GetValue("StartUp", "left") : MainForm.Left = Integer.Parse(s)
        s = appset.GetValue("StartUp", "height") : MainForm.Height = Integer.Parse(s)
        s = appset.GetValue("StartUp", "width") : MainForm.Width = Integer.Parse(s)
        s = appset.GetValue("StartUp", "font") : DocFont = fc.ConvertFromInvariantString(s)
        WordWrap = Boolean.Parse(appset.GetValue("StartUp", "wrap"))
    End Function

    Public Function SetMyConfig()
        appset.AddValue("StartUp", "top", MainForm.Top.ToString)
        appset.AddValue("StartUp", "left", MainForm.Left.ToString)
        appset.AddValue("StartUp", "height", (MainForm.Height - 20).ToString)
        appset.AddValue("StartUp", "width", MainForm.Width.ToString)
        appset.AddValue("StartUp", "wrap", WordWrap.ToString)
        appset.AddValue("StartUp", "font", fc.ConvertToInvariantString(DocFont))
        appset.Save()
    End Function

    Public Class MarginInfo
        'http://www.codeproject.com/KB/cpp/print_margins.aspx

        Private _leftMargin As Single = 0.0
        Private _topMargin As Single = 0.0
        Private _rightMargin As Single = 0.0
        Private _bottomMargin As Single = 0.0

        Private Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer

        Private Shared Index_HORZSIZE As Short = 4
        Private Shared Index_VERTSIZE As Short = 6
        Private Shared Index_HORZRES As Short = 8
        Private Shared Index_VERTRES As Short = 10
        Private Shared Index_PHYSICALOFFSETX As Short = 112
        Private Shared Index_PHYSICALOFFSETY As Short = 113

        Public Sub New(ByVal deviceHandle As Integer)

            Dim offsetX As Single = Convert.ToSingle(MarginInfo.GetDeviceCaps(deviceHandle, Index_PHYSICALOFFSETX))
            Dim offsetY As Single = Convert.ToSingle(MarginInfo.GetDeviceCaps(deviceHandle, Index_PHYSICALOFFSETY))
            Dim HORZRES As Single = Convert.ToSingle(MarginInfo.GetDeviceCaps(deviceHandle, Index_HORZRES))
            Dim VERTRES As Single = Convert.ToSingle(MarginInfo.GetDeviceCaps(deviceHandle, Index_VERTRES))
            Dim HORZSIZE As Single = CType(Convert.ToSingle(MarginInfo.GetDeviceCaps(deviceHandle, Index_HORZSIZE)) / 25.4, Single)
            Dim VERTSIZE As Single = CType(Convert.ToSingle(MarginInfo.GetDeviceCaps(deviceHandle, Index_VERTSIZE)) / 25.4, Single)

            Dim scaleX As Single = HORZRES / HORZSIZE
            Dim scaleY As Single = VERTRES / VERTSIZE
            _leftMargin = offsetX / scaleX * 100.0
            _topMargin = offsetY / scaleY * 100.0

            _bottomMargin = _topMargin + VERTSIZE * 100.0
            _rightMargin = _leftMargin + HORZSIZE * 100.0

        End Sub

        Public ReadOnly Property Left() As Single
            Get
                Return _leftMargin
            End Get
        End Property

        Public ReadOnly Property Right() As Single
            Get
                Return _rightMargin
            End Get
        End Property

        Public ReadOnly Property Top() As Single
            Get
                Return _topMargin
            End Get
        End Property

        Public ReadOnly Property Bottom() As Single
            Get
                Return _bottomMargin
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "left=" & _leftMargin.ToString() & ", top=" & _topMargin.ToString() & ", right=" & _rightMargin.ToString() & _
            ", bottom=" & _bottomMargin.ToString()
        End Function

    End Class

    Public Class SerialHelper
        'http://www.codeproject.com/cs/library/Serialization.asp
        Public Shared Function SerializeToBase64String(ByVal o As Object) As String
            Dim Data As Byte()
            Dim m As New BinaryFormatter
            Dim stream As New MemoryStream
            m.Serialize(stream, o)
            Data = stream.ToArray()
            Return Convert.ToBase64String(Data).Trim()
        End Function
        Public Shared Function DeserializeFromBase64String(ByVal base64String As String) As Object
            Dim Data As Byte()
            Dim m As New BinaryFormatter
            Dim stream As MemoryStream
            base64String = base64String.Trim(ChrW(0))
            Data = Convert.FromBase64String(base64String)
            stream = New MemoryStream(Data)
            Return m.Deserialize(stream)
        End Function

    End Class

    Private Sub Finder_ReplaceClick() Handles Finder.ReplaceClick
        Finder.ReplaceString(ActiveRichTextBox, False)
    End Sub

    Private Sub Finder_FindNextClick() Handles Finder.FindNextClick
        Finder.FindString(ActiveRichTextBox)
    End Sub

    Private Sub Finder_ReplaceAllClick() Handles Finder.ReplaceAllClick
        Finder.ReplaceString(ActiveRichTextBox, True)
    End Sub

    Private ActiveRTB As RichTextBox
    Public Property ActiveRichTextBox() As RichTextBox
        Get
            Return ActiveRTB
        End Get

        Set(ByVal Value As RichTextBox)
            ActiveRTB = Value
        End Set
    End Property

    Private Sub finder_SearchFailed(ByVal eventArguments As FindReplace.FindReplaceEventArgs) Handles Finder.SearchFailed
        Dim msg As String = "No more instances of '" + eventArguments.FindWhat + "' were found."
        msg = msg + vbCr + "Continue from the beginning of the document?"
        Dim iAnswer As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
        If iAnswer = MsgBoxResult.Yes Then
            ActiveRichTextBox.Select(0, 0)
            Finder.FindString(ActiveRichTextBox)
        End If
    End Sub

    Private Sub Finder_TextFound(ByVal eventArguments As FindReplace.FindReplaceEventArgs) Handles Finder.TextFound
    End Sub

    Private Sub Finder_DialogTerminate() Handles Finder.DialogTerminate
    End Sub
    'Singleton Makes applicaions only have one instance - Vb6 style
    'http://www.codeproject.com/KB/cs/singleinstance.aspx 
    Public Class SingleInstance

#Region " Structures "

        Private Delegate Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

        'Interprocess Communication using the WM_COPYDATA message
        Private Structure COPYDATASTRUCT
            Public dwData As Integer
            Public cbData As Integer
            Public lpData As Integer
        End Structure
#End Region
#Region " API "
        Private Const WM_COPYDATA As Integer = &H4A
        Private Declare Auto Function GetProp Lib "user32" (ByVal hWnd As Int32, _
           ByVal lpString As String) As Int32

        Private Declare Auto Function SetProp Lib "user32" (ByVal hWnd As Int32, _
           ByVal lpString As String, ByVal hData As Int32) As Int32

        Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Integer

        Private Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As Integer, ByVal wMsg As Integer, _
                                            ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
#End Region
#Region " Private objects "
        Private Shared WithEvents MainForm As ISingleInstanceForm

        ' Callback delegate for EnumWindows
        Private Shared _EWP As New EnumWindowsProc(AddressOf SingleInstance.EWP)
        Private Shared _hWnd As Integer = -1
        Private Shared _mcThisAppID As String
        ' The mutex object protected by this singleton
        Private Shared oMutex As Mutex
        Private Shared _MutexOwned As Boolean = False

#End Region
#Region " Private Constructors "
        Shared Sub New()

            ' Create or install the mutex if it does not exist. This is unique
            ' for each application.

            _mcThisAppID = Assembly.GetExecutingAssembly.FullName
            oMutex = New Mutex(True, _mcThisAppID + "_APPLICATION_MUTEX", _
                               _MutexOwned)
            If Not _MutexOwned Then

                ' Someone else installed the mutex, check if the window property is registered
                ' in one instance. If it is, then the application is already started
                If Not SingleInstance.FindWindow() Then _MutexOwned = True

            End If

            ' Register an event handler for the process exit event
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf OnExit
        End Sub
#End Region
#Region " Private Shared Functions "

        Private Shared Sub OnExit(ByVal sender As Object, ByVal e As EventArgs)
            ' Cleanup. It is not necessary to execute the Mutex.Close
            'method, the shutdown of the process will release the Mutex.
            Try
                If Not oMutex Is Nothing Then
                    oMutex.ReleaseMutex()
                    oMutex.Dispose()
                    oMutex = Nothing
                End If
            Catch
            End Try
        End Sub


        ' Callback for EnumWindows
        Private Shared Function EWP(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
            ' Does this window have the property?
            Try

                If SingleInstance.IsThisApp(hWnd) Then

                    ' Store the handle and stop further enumeration
                    _hWnd = hWnd
                    Return 0

                Else
                    ' Continue enumeration
                    Return 1
                End If

            Catch
                ' This might happen under hosting scenarios
                Return 0
            End Try
        End Function

        Private Shared Function IsThisApp(ByVal hWnd As Long) As Boolean
            Dim lhWnd As Integer = CType(hWnd, Integer)
            If GetProp(lhWnd, _mcThisAppID + "_APPLICATION") = 1 Then
                Return True
            Else
            End If
        End Function

        Private Shared Function FindWindow() As Boolean
            If _hWnd = -1 Then
                ' Enumerate windows to find the message WINDOW
                EnumWindows(_EWP, 0)
                If _hWnd = -1 Then
                    Return False
                Else
                    Return True
                End If
            Else
                ' Been there, done that, the window is already known
                Return True
            End If
        End Function

        Private Shared Function SendCDSToWindow( _
                    ByVal CD As COPYDATASTRUCT) As Boolean
            Try
                Dim lHGlobal As IntPtr = _
                    Marshal.AllocHGlobal(Len(CD))
                Marshal.StructureToPtr(CD, lHGlobal, False)
                SendMessage(_hWnd, WM_COPYDATA, _hWnd, lHGlobal)
                Marshal.FreeHGlobal(lHGlobal)
                Return True
            Catch
                Return False
            End Try
        End Function

        ' Send a command string to first instance
        Private Shared Function SendMessageToWindow( _
                ByVal strCmd As String) As Boolean

            ' Send command to the first instance
            If _hWnd = -1 Then Return False

            If Len(strCmd) = 0 Then
                ' sending some empty message
                Try
                    Dim CD As COPYDATASTRUCT
                    With CD
                        .dwData = 0
                        .cbData = 0
                        .lpData = 0
                    End With

                    Return SendCDSToWindow(CD)
                Catch
                    Return False
                End Try
            Else
                ' Sending a command to the previous instance
                Try
                    Dim b() As Byte
                    ' Turn the string into a byte array.
                    b = System.Text.Encoding.Default.GetBytes(strCmd)

                    Dim CD As COPYDATASTRUCT
                    Dim lHGlobal As IntPtr = _
                        Marshal.AllocHGlobal(b.Length)
                    ' Copy the byte array.
                    Marshal.Copy(b, 0, lHGlobal, b.Length)

                    With CD
                        .dwData = 0
                        .cbData = b.Length
                        .lpData = lHGlobal.ToInt32()
                    End With
                    b = Nothing
                    Try
                        If SendCDSToWindow(CD) Then
                            Return True
                        Else
                            Return False
                        End If
                    Catch
                        Return False
                    Finally
                        ' Be sure that the allocated memory is always freed
                        Marshal.FreeHGlobal(lHGlobal)
                    End Try
                Catch
                    Return False
                End Try
            End If
        End Function

        ' Send a structure to first instance
        Private Shared Function SendMessageToWindow(ByVal oCmd As Object) As Boolean

            Try
                ' Serialize the object to a base64 string
                Dim str As String = SerialHelper.SerializeToBase64String(oCmd)

                ' Finally send the message
                Return SendMessageToWindow(str)
            Catch
                Return False
            End Try
        End Function

#End Region
#Region " Public Shared Functions "

        ' True when this process owns the application mutex
        Public Shared ReadOnly Property IsFirstInstance() As Boolean
            Get
                Return _MutexOwned
            End Get
        End Property

        ' Send notification to the previous instance of this application.
        ' Returns True when the command was sent.
        Public Shared Overloads Function NotifyPreviousWindow( _
            ByVal oCmd As Object) As Boolean
            Return SendMessageToWindow(oCmd)
        End Function


        ' This method should be called when the application main window has
        ' been created to allow commands from other instances to be handled in the right thread.
        Public Shared Sub SetMainForm(ByVal frm As ISingleInstanceForm)
            MainForm = frm

            ' Mark the main window with a window property so that
            ' other instances can find it.
            Try

                SetProp(frm.Handle.ToInt32(), _
                        _mcThisAppID + "_APPLICATION", 1)

            Catch
                MainForm = Nothing
            End Try
        End Sub


        Private Shared Sub MainForm_WndProc(ByVal m As Message, _
                                            ByRef handled As Boolean) Handles MainForm.WndProc
            Dim b() As Byte
            Select Case m.Msg
                Case WM_COPYDATA
                    Try
                        Dim CD As COPYDATASTRUCT = CType(m.GetLParam( _
                            GetType(COPYDATASTRUCT)), COPYDATASTRUCT)

                        ReDim b(CD.cbData)

                        Dim lpData As New System.IntPtr(CD.lpData)

                        Marshal.Copy(lpData, b, 0, CD.cbData)
                        Dim s As String = System.Text.Encoding.Default.GetString(b)
                        MainForm.HandleCommand(s)
                        handled = True
                    Catch
                        handled = False
                    Finally
                        b = Nothing
                    End Try

                Case Else
                    handled = False
            End Select
        End Sub
#End Region

        Public Interface ISingleInstanceForm
            ReadOnly Property Handle() As IntPtr
            Event WndProc As _WndProc
            Sub HandleCommand(ByVal strCmd As String)

            Delegate Sub _WndProc(ByVal m As Message, ByRef handled As Boolean)
        End Interface
    End Class
End Module
