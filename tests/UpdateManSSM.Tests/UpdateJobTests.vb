Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class UpdateJobTests

    Private ReadOnly here As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The stubs folder is found by climbing five levels above the test binaries' folder.
    ''' </summary>
    Private ReadOnly stubs As String = Path.GetFullPath(Path.Combine(here, "..", "..", "..", "..", "..", "stubs"))

    <Fact>
    Public Sub UpdateCopiesEachListedFileIntoPlace()
        ' The update is given at most 40 seconds for both files to arrive.
        Assert.True(Arrived(RunUpdate("/c StaffSetup", 40)))
    End Sub

    <Fact>
    Public Sub OtherSwitchCopiesNothing()
        ' Because nothing should arrive, the run waits out all 12 seconds before checking.
        Dim folder As String = RunUpdate("/x StaffSetup", 12)
        Assert.Equal("older", File.ReadAllText(Path.Combine(folder, "Data", "StaffSetup.ini")))
        Assert.False(File.Exists(Path.Combine(folder, "Data", "Help", "StaffHelp.txt")))
    End Sub

    'Runs UpdateManSSM.exe from a new folder, which holds an older StaffSetup.ini, against the stand-in
    'update server until the files have arrived or the seconds are up; then ends both processes.
    Private Function RunUpdate(ByVal arguments As String, ByVal seconds As Integer) As String
        ' Each run gets its own fresh folder, so runs share no files. The folder is returned for
        ' the checks and is not deleted.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Path.Combine(folder, "Data"))
        File.WriteAllText(Path.Combine(folder, "Data", "StaffSetup.ini"), "older")
        File.Copy(Path.Combine(here, "UpdateManSSM.exe"), Path.Combine(folder, "UpdateManSSM.exe"))
        ' Port 0 lets the system choose a free port. The listener is stopped before the server
        ' starts, so the server can bind that port.
        Dim portFinder As New TcpListener(IPAddress.Loopback, 0)
        portFinder.Start()
        Dim port As Integer = CType(portFinder.LocalEndpoint, IPEndPoint).Port
        portFinder.Stop()
        ' The server takes PORT then FOLDER, and the folder is quoted in case its path has spaces.
        Dim server As Process = StartMono(Path.Combine(here, "UpdateServer.exe"), port & " """ & stubs & """", port)
        Dim program As Process = StartMono(Path.Combine(folder, "UpdateManSSM.exe"), arguments, port)
        Try
            Dim watch As Stopwatch = Stopwatch.StartNew()
            ' The loop polls every half second until both files match or the time limit passes.
            Do Until Arrived(folder) OrElse watch.Elapsed.TotalSeconds > seconds
                Thread.Sleep(500)
            Loop
        Finally
            ' The Finally block ends both processes even if polling throws, since neither process
            ' is expected to stop on its own.
            program.Kill()
            server.Kill()
        End Try
        Return folder
    End Function

    Private Function StartMono(ByVal exe As String, ByVal arguments As String, ByVal port As Integer) As Process
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & arguments) With {.UseShellExecute = False}
        ' MONO_IOMAP=all lets Mono map Windows-style paths, such as the backslash folders
        ' GetDirectoryName builds.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        ' http_proxy sends the program's requests for updates.example to the server on the chosen
        ' local port.
        info.EnvironmentVariables("http_proxy") = "http://127.0.0.1:" & port
        Return Process.Start(info)
    End Function

    'Both files of the stand-in's StaffSetup update stand in their folders with its contents.
    Private Function Arrived(ByVal folder As String) As Boolean
        ' Both files must exist and match the update's contents; one file alone is not enough.
        Return Same(Path.Combine(folder, "Data", "StaffSetup.ini"), Path.Combine(stubs, "StaffSetup", "StaffSetup.ini")) AndAlso
               Same(Path.Combine(folder, "Data", "Help", "StaffHelp.txt"), Path.Combine(stubs, "StaffSetup", "StaffHelp.txt"))
    End Function

    Private Function Same(ByVal copy As String, ByVal original As String) As Boolean
        ' If the copy is missing, AndAlso returns False before either file is read.
        Return File.Exists(copy) AndAlso File.ReadAllText(copy) = File.ReadAllText(original)
    End Function

End Class
