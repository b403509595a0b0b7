#Region " Imports "

Imports System
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing

#End Region


''' <summary>
''' Settings stores user settings and also controls application behavior by permitting users
''' to set certain options.  Settings provides control
''' and editing capabilities for elements in the application's .cfg file.
''' </summary>
Public Class Settings

#Region " Singleton "

    'Implement as singleton.
    Private Shared instance As Settings
    ''' <summary>
    ''' Created on first access, so the file loading in the constructor, and any exit on
    ''' failure, happens then.
    ''' </summary>
    Public Shared ReadOnly Property Manager() As Settings
        Get
            If instance Is Nothing Then
                instance = New Settings
                Return instance
            Else
                Return instance
            End If
        End Get
    End Property

#End Region


#Region " Constructors "

    ' Create a new Settings and read from the configuration file.
    Private Sub New()
        'Determine the location of the configuration file
        configFileName = Path.GetFileName(Path.ChangeExtension(Application.ExecutablePath, ".cfg"))

        ' Check for the config file in special folder where it should be.
        Dim filePath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        If filePath.EndsWith("\") Then
            filePath.Remove(filePath.Length - 1, 1)
        End If

        'Set config filename
        configFileName = filePath & "\" & configFileName

        ' Create new XML document based on file.
        If File.Exists(configFileName) Then

            Try
                ' Create a new XMLDocument
                xml = New XmlDocument
                ' A configuration file is used only when this Load succeeds.
                xml.Load(configFileName)

                ' Find appSettings
                appSettingsElement = xml.SelectSingleNode("config")

                ' Create if missing.
                If appSettingsElement Is Nothing Then
                    appSettingsElement = xml.CreateElement("config")
                    ' SelectSingleNode on the document only finds config when it is the root
                    ' element; otherwise a new config element is added under the existing
                    ' root.
                    xml.DocumentElement.AppendChild(appSettingsElement)
                End If

            Catch ex As Exception
                ' End stops the whole application after the message, so no caller sees a
                ' half-built Settings.
                MsgBox("Unable to load configurations file" & Chr(13) & ex.ToString(), MsgBoxStyle.Critical, "Error")
                End
            End Try
            'If the file was missing in the special folder load the default.cfg file.
        Else
            ' The default file is read from the program's own folder, not the user folder.
            defaultCFG = Path.GetDirectoryName(Application.ExecutablePath) & "\default.cfg"
            If File.Exists(defaultCFG) Then
                Try
                    ' Create a new XMLDocument
                    xml = New XmlDocument
                    xml.Load(defaultCFG)

                    ' Find appSettings
                    appSettingsElement = xml.SelectSingleNode("config")

                    ' Create if missing.
                    If appSettingsElement Is Nothing Then
                        appSettingsElement = xml.CreateElement("config")
                        xml.DocumentElement.AppendChild(appSettingsElement)
                    End If
                    ' The default was loaded, not the user's file, so it is marked dirty; the
                    ' first Save writes it to configFileName in the user folder and leaves
                    ' default.cfg untouched.
                    dirty = True
                Catch ex As Exception
                    MsgBox("Unable to load configurations file" & Chr(13) & ex.ToString(), MsgBoxStyle.Critical, "Error")
                    End
                End Try
            Else
                MsgBox("This application (" & Application.ExecutablePath & " has no default configuration file.", MsgBoxStyle.Critical, "Error")
                End
            End If
        End If

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets a KeyValue.
    ''' </summary>
    ''' <param name="keyName">The name of the key to get the value for.</param>
    ''' <returns>The KeyValue requested.</returns>
    Public Function GetValue(ByVal keyName As String, ByVal value As String) As String
        ' GetCatagory creates the category if it is missing, so even a read can add a node and
        ' set dirty.
        Dim keyCat As XmlElement = GetCatagory()
        ' keyName is used as an XPath expression relative to the category, so it must be a
        ' valid XML element name.
        keyCat = keyCat.SelectSingleNode(keyName)
        If Not keyCat Is Nothing Then
            Return keyCat.GetAttribute(value)
        Else

        End If
    End Function
    ''' <summary>
    ''' Reads an attribute on the category element itself, not on a key, and unlike GetValue
    ''' never creates the category.
    ''' </summary>
    Public Function GetCatValue(ByVal value As String) As String
        Dim keyCat As XmlElement = appSettingsElement.SelectSingleNode(Cat)
        If Not keyCat Is Nothing Then
            Return keyCat.GetAttribute(value)
        Else

        End If
    End Function


    ''' <summary>
    ''' Gets or sets the category.
    ''' </summary>
    ''' <value>The category. <see cref="Cat"/></value>
    ''' <remarks>Defaults to <c>AppSettings.</c></remarks>
    Public Property Category() As String
        Get
            Return Cat
        End Get
        Set(ByVal Value As String)
            ' An empty category name falls back to AppSettings, so Cat is never empty.
            If Value = "" Then Value = DefaultCategory
            Cat = Value
        End Set

    End Property

    ''' <summary>
    ''' Gets the path to the CFG file
    ''' </summary>
    ''' <value>The Config file. <see cref="configFileName"/></value>
    ''' <remarks>Typically in the local application data folder.</remarks>
    Public ReadOnly Property ConfigFile() As String
        Get
            Return configFileName
        End Get
    End Property

    ''' <summary>
    ''' Determines if a key exists in the configuration file.
    ''' </summary>
    ''' <param name="keyName">THe keyname to search for.</param>
    ''' <returns><c>True</c> if the key exists</returns>
    Private ReadOnly Property KeyExists(ByVal keyName As String) As Boolean
        Get
            ' Goes through GetCatagory, so checking a key also creates a missing category.
            Dim keyCat As XmlElement = GetCatagory()
            keyCat = keyCat.SelectSingleNode(keyName)
            If Not keyCat Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Determines if a catagory exists in the configuration file.
    ''' </summary>
    ''' <returns><c>True</c> if the catagory exists</returns>
    Private ReadOnly Property CatExists() As Boolean
        Get
            Dim keyCat As XmlElement = appSettingsElement.SelectSingleNode(Cat)
            If keyCat Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Checks if a value has been set to the KeyverValue passed to it.
    ''' </summary>
    ''' <param name="keyName">The keyname to get the attribute from.</param>
    ''' <param name="KeyValue">The KeyValue to check for.</param>
    ''' <param name="NewValue">The KeyValue to change the attribute to.</param>
    ''' <returns><c>True</c> if NewValue changes the exists</returns>
    ''' <remarks>Typically used to see if a change is needed in a configuration file.</remarks>

    Private ReadOnly Property ValueExists(ByVal keyName As String, ByVal KeyValue As String, _
                                        ByVal NewValue As String) As Boolean
        Get
            ' GetValue returns Nothing for a missing key, and VB string comparison treats
            ' Nothing as "", so a missing key or attribute counts as already holding an empty
            ' NewValue.
            If GetValue(keyName, KeyValue) = NewValue Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Checks if the value requested in a catagory already has the NewValue.
    ''' </summary>
    ''' <param name="catValueName">The category attribute to look up.</param>
    ''' <param name="NewValue">The new value to compare to.</param>
    ''' <returns><c>True</c> if it does.</returns>

    Private ReadOnly Property CatValueExists(ByVal catValueName As String, ByVal NewValue As String) As Boolean
        Get
            ' GetCatValue returns Nothing when the category is missing and "" when the
            ' attribute is absent; both compare equal to an empty NewValue.
            If GetCatValue(catValueName) = NewValue Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Makes sure a value exists.
    ''' </summary>
    ''' <param name="keyName">The keyname for the attribute.</param>
    ''' <param name="KeyValue">The attribute to evaluate.</param>
    ''' <param name="newValue">The value to store if the value changes.</param>
    Public Sub AddValue(ByVal keyName As String, ByVal keyValue As String, ByVal newValue As String)
        ' A missing category is created before the key is added to it.
        If CatExists Then
            If Me.KeyExists(keyName) Then
                Dim element As XmlElement = GetElement(keyName)

                'Check if it already exists
                If Me.ValueExists(keyName, keyValue, newValue) Then Exit Sub

                'Otherwise add it
                element.SetAttribute(keyValue, newValue.Trim)
                dirty = True
            Else
                ' CreateElement sets dirty itself.
                CreateElement(keyName, keyValue, newValue.Trim)
            End If
        Else
            CreateCatagory()
            ' CreateCatagory adds the category under the current Cat name, then the key goes
            ' into it.
            CreateElement(keyName, keyValue, newValue.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Adds a value to the current catagory
    ''' </summary>
    ''' <param name="catValue">The KeyCatagory to add.</param>
    ''' <param name="newValue">The value to set it to.</param>
    Public Sub AddCatValue(ByVal catValue As String, ByVal newValue As String)
        Dim keyCat As XmlElement
        If CatExists Then
            keyCat = GetCatagory()
            'Check if it already exists
            If Me.CatValueExists(catValue, newValue) Then Exit Sub
            keyCat.SetAttribute(catValue, newValue.Trim)
            dirty = True
        Else
            ' CreateCatagory already set dirty, so only the attribute is written here.
            keyCat = CreateCatagory()
            keyCat.SetAttribute(catValue, newValue.Trim)

        End If
    End Sub

    ''' <summary>
    ''' Deletes a configuration element.
    ''' </summary>
    ''' <param name="keyName">The keename to delete.</param>
    Public Sub RemoveKey(ByVal keyName As String)
        ' Goes through GetElement, so the current category must already exist.
        Dim element As XmlElement = GetElement(keyName)
        If Not element Is Nothing Then
            element.ParentNode.RemoveChild(element)
            dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the current catagory.
    ''' </summary>
    Public Sub RemoveCat()
        ' GetCatagory creates a missing category first, so this check never sees Nothing;
        ' removing an absent category still sets dirty.
        Dim element As XmlElement = GetCatagory()
        If Not element Is Nothing Then
            element.ParentNode.RemoveChild(element)
            dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Removes an Element by value.
    ''' </summary>
    ''' <param name="keyName">The keyname to remove.</param>
    Public Sub RemoveValue(ByVal keyName As String, ByVal keyValueName As String, ByVal keyValue As Object)
        Dim element As XmlElement = GetElement(keyName)
        If Not element Is Nothing Then
            ' RemoveAttribute does nothing for an absent attribute, but dirty is still set.
            element.RemoveAttribute(keyValueName)
            dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the configuration.
    ''' </summary>
    Public Sub Save()
        Try
            ' Nothing is written when there are no changes, so an unchanged default never
            ' creates the user file.
            If dirty Then
                ' Always writes to the user file, whatever file was loaded.
                xml.Save(configFileName)
                dirty = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sees if there are pending changes in the configuration file.
    ''' </summary>
    Public ReadOnly Property HasPendingChanges() As Boolean
        Get
            Return dirty
        End Get
    End Property

    ''' <summary>
    ''' Erases all changes saves.  The config file will now be changed
    ''' to the state of the last save.
    ''' </summary>
    Public Sub AbandonChanges()
        ' Loads into a separate document first, so a failed load throws and leaves the current
        ' settings in place.
        Dim results As New XmlDocument
        Try
            ' Reads configFileName in the user folder; if only default.cfg was loaded and
            ' nothing has been saved yet, that file does not exist and Load throws.
            results.Load(configFileName)
        Catch ex As Exception
            Throw ex
        End Try
        xml = results
        appSettingsElement = xml.SelectSingleNode("config")
        dirty = False
    End Sub

    ''' <summary>
    ''' Creates an element.
    ''' </summary>
    ''' <param name="keyName">The keyname.</param>
    ''' <param name="keyValueName">The KeyValueName.</param>
    ''' <param name="keyValue">The KeyValue.</param>
    ''' <returns>The Element added in an XmlElement.</returns>
    Private Function CreateElement(ByVal keyName As String, ByVal keyValueName As String, _
                                    ByVal keyValue As String) As XmlElement

        ' Get the current catagory.
        Dim myCat As XmlElement = CType(appSettingsElement.SelectSingleNode(Cat), XmlElement)
        ' The element must come from the same document to be appended to it.
        Dim myElement As XmlElement = xml.CreateElement(keyName)
        myElement.SetAttribute(keyValueName, keyValue)

        'Add the element to the current catagory.
        myCat.AppendChild(myElement)
        dirty = True
        Return myElement
    End Function


    ''' <summary>
    ''' Creates the current catagory.
    ''' </summary>
    ''' <returns>The XmlElement created.</returns>
    Private Function CreateCatagory() As XmlElement
        Dim myCat As XmlElement = xml.CreateElement(Cat)
        xml.DocumentElement.AppendChild(myCat)
        ' AppendChild moves a node that already has a parent, so the category ends up under
        ' the config element rather than the document root.
        appSettingsElement.AppendChild(myCat)
        dirty = True
        Return myCat
    End Function

    ''' <summary>
    ''' Gets or Creates if not found a catagory.
    ''' </summary>
    ''' <returns>The XmlElement for the CatVal object</returns>
    Private Function GetCatagory() As XmlElement
        ' Same fallback as the Category setter, in case Cat was emptied.
        If Cat = "" Then Cat = DefaultCategory
        If CatExists Then
            Return CType(appSettingsElement.SelectSingleNode(Cat), XmlElement)
        Else
            CreateCatagory()
            Return CType(appSettingsElement.SelectSingleNode(Cat), XmlElement)
        End If
    End Function

    ''' <summary>
    ''' Gets the specified element.
    ''' </summary>
    ''' <param name="keyName">The keyname.</param>
    ''' <returns>The element asked for.</returns>
    Private Function GetElement(ByVal keyName As String) As XmlElement
        ' The current category must exist; otherwise keyCat is Nothing and the lookup throws.
        Dim keyCat As XmlElement = appSettingsElement.SelectSingleNode(Cat)
        Return CType(keyCat.SelectSingleNode(keyName), XmlElement)
    End Function



#End Region

#Region " Fields "
    Private configFileName As String = String.Empty
    Private defaultCFG As String = String.Empty
    Private xml As XmlDocument
    Private appSettingsElement As XmlElement
    ''' <summary>
    ''' Every key lookup and change acts on the category named here until Category is set.
    ''' </summary>
    Private Cat As String = DefaultCategory
    Private Const DefaultCategory As String = "AppSettings"
    ''' <summary>
    ''' Set by every change, cleared by Save and AbandonChanges.
    ''' </summary>
    Private dirty As Boolean = False
#End Region

End Class
