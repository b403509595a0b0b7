''' <summary>
''' Tests Settings on fresh instances, each made through its non-public constructor while
''' XDG_DATA_HOME briefly names a new empty folder, so no user config file exists yet. One test
''' follows a value from default.cfg through Save and AbandonChanges; the other checks that a
''' category keeps its keys apart from the default AppSettings category.
''' </summary>
Public Class SettingsTests
    Public Sub New()
        TestEnv.Init()
    End Sub

    ' A Settings of its own, made as Manager makes it, with the user folder at a new empty folder.
    Private Function NewSettings() As Settings
        Dim userFolder As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Try
            ' Restored in Finally, so only the construction sees the new folder.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", NewFolder(userFolder))
            Return CType(Activator.CreateInstance(GetType(Settings), True), Settings)
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", userFolder)
        End Try
    End Function

    <Fact>
    Public Sub DefaultIsReadThenSaveWritesTheUserFileAndAbandonGoesBackToIt()
        Dim defaultFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "default.cfg")
        Dim defaultText As String = IO.File.ReadAllText(defaultFile)
        Dim config As Settings = NewSettings()
        Assert.False(IO.File.Exists(config.ConfigFile))
        ' Without a user file, values come from default.cfg and count as unsaved.
        Assert.Equal("100", config.GetValue("StartUp", "top"))
        Assert.True(config.HasPendingChanges)

        config.AddValue("StartUp", "top", "5")
        config.Save()
        Assert.False(config.HasPendingChanges)
        Assert.Contains("top=""5""", IO.File.ReadAllText(config.ConfigFile))
        ' Save writes only the user file; default.cfg keeps its text.
        Assert.Equal(defaultText, IO.File.ReadAllText(defaultFile))

        config.AddValue("StartUp", "top", "7")
        config.RemoveKey("StartUp")
        Assert.Null(config.GetValue("StartUp", "top"))
        ' Both the new value and the removal are discarded, back to the saved "5".
        config.AbandonChanges()
        Assert.False(config.HasPendingChanges)
        Assert.Equal("5", config.GetValue("StartUp", "top"))
    End Sub

    <Fact>
    Public Sub CategoriesHoldTheirOwnKeys()
        Dim config As Settings = NewSettings()
        config.Category = "Recent"
        config.AddValue("File", "path", "a.txt")
        config.AddCatValue("count", "1")
        Assert.Equal("a.txt", config.GetValue("File", "path"))
        Assert.Equal("1", config.GetCatValue("count"))
        config.Category = ""
        ' An empty category name falls back to "AppSettings".
        Assert.Equal("AppSettings", config.Category)
        Assert.Null(config.GetValue("File", "path"))
        config.Category = "Recent"
        config.RemoveCat()
        Assert.Null(config.GetCatValue("count"))
    End Sub
End Class
