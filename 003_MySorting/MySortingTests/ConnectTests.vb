Imports System.IO
Imports Extensibility
Imports Xunit

Public Class ConnectTests
    ''' <summary>The id of the running process whose command line ends with program, or 0.</summary>
    Private Function runningProgram(ByVal program As String) As Integer
        ' It polls up to 50 times, 100 ms apart, so the started process has about five seconds to
        ' appear.
        For tries As Integer = 1 To 50
            For Each folder As String In Directory.GetDirectories("/proc")
                Dim id As Integer
                ' Folders with non-numeric names are not processes. cmdline holds NUL-separated
                ' arguments ending in a NUL, and trimming it lets EndsWith match when the program
                ' is the last argument.
                If Integer.TryParse(Path.GetFileName(folder), id) AndAlso File.Exists(folder & "/cmdline") AndAlso File.ReadAllText(folder & "/cmdline").TrimEnd(ChrW(0)).EndsWith(program) Then Return id
            Next
            Threading.Thread.Sleep(100)
        Next
        Return 0
    End Function

    <Fact>
    Public Sub ButtonClickInWordStartsWsortingFromTheInstallFolder()
        Dim document As String = Path.GetTempFileName()
        File.WriteAllLines(document, {"ខ", "ក"})
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", document)
        Dim word As New Microsoft.Office.Interop.Word.Application
        Dim addIn As IDTExtensibility2 = New MySorting.Connect
        Dim custom As Array = New Object() {}
        addIn.OnConnection(word, ext_ConnectMode.ext_cm_AfterStartup, addIn, custom)
        ' The click changes the current directory. The Finally restores it even when an assertion
        ' fails, so later tests do not run from the install folder.
        Dim host As String = Environment.CurrentDirectory
        Try
            word.CommandBars("Standard").Controls(1).Execute()
            ' On Linux "C:/..." is not rooted, so Path.Combine appends it to host. The expected
            ' folder therefore lies inside the test's own folder.
            Assert.Equal(Path.Combine(host, "C:/Program Files/Common Files/Microsoft Shared/Tordaro"), Environment.CurrentDirectory)
            Dim tool As Integer = runningProgram("/Tordaro/Wsorting.exe")
            Assert.NotEqual(0, tool)
            ' The process is killed so it does not outlive the test.
            Process.GetProcessById(tool).Kill()
        Finally
            Environment.CurrentDirectory = host
        End Try
        ' OnDisconnection skips OnBeginShutdown in HostShutdown mode, so this explicit call is
        ' what removes the button. The count of 0 confirms it.
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Assert.Equal(0, word.CommandBars("Standard").Controls.Count)
    End Sub
End Class
