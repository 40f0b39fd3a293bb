''' <summary>
''' Gives each test run a fresh temporary folder and points Mono's registry into it. The user's
''' home (HKCU, the trial and licence data) is read by Mono once at start, so the test command sets
''' HOME to a temporary folder before it starts the runner (README); tests refuse to run without.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestHome
    Private folder As String = Nothing

    Public Function init() As String
        If folder Is Nothing Then
            If Not Environment.GetFolderPath(Environment.SpecialFolder.Personal).StartsWith(Path.GetTempPath()) Then
                Throw New InvalidOperationException("Run the tests with HOME set to a temporary folder, as the README's test command does.")
            End If
            folder = Path.Combine(Path.GetTempPath(), "vbdoc-tests-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(folder, "registry"))
        End If
        Return folder
    End Function
End Module
