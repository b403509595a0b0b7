<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the user folder and Mono's registry at a temporary folder before the first
''' Settings or registry call of the process, and makes the files the tests open.
''' </summary>
Module TestEnv
    Private root As String

    Sub Init()
        If Not root Is Nothing Then Return
        root = NewFolder(IO.Path.GetTempPath())
        Environment.SetEnvironmentVariable("HOME", root)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", NewFolder(root))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewFolder(root))
    End Sub

    Function NewFolder(ByVal parent As String) As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(parent, "webPAD." & Guid.NewGuid().ToString("N"))).FullName
    End Function

    Function WriteFile(ByVal name As String, ByVal text As String) As String
        Dim fileName As String = IO.Path.Combine(NewFolder(root), name)
        IO.File.WriteAllText(fileName, text)
        Return fileName
    End Function

    Function BoxOf(ByVal page As TabPage) As RichTextBox
        Return page.Controls(0)
    End Function
End Module
