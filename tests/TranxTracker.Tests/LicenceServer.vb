Imports System.IO

''' <summary>
''' Runs the licence server stand-in of stubs/ on its default port (the one the settings name) for
''' the whole run, and counts the SOAP calls it has refused.
''' </summary>
<SetUpFixture>
Public Class LicenceServer
    Private Shared server As Process
    Private Shared ReadOnly output As New List(Of String)

    <OneTimeSetUp>
    Public Sub StartForTheRun()
        Start()
    End Sub

    <OneTimeTearDown>
    Public Sub StopAfterTheRun()
        [Stop]()
    End Sub

    Public Shared Sub Start()
        Dim exe As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "stubs", "LicenseServer", "bin", "Debug", "net48", "LicenseServer.exe"))
        ' Output is redirected because the refusal count is read from it.
        server = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler server.OutputDataReceived, Sub(sender, e)
                                                   SyncLock output
                                                       If e.Data IsNot Nothing Then output.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        server.BeginOutputReadLine()
        Dim limit As Date = Date.Now.AddSeconds(20)
        Do Until Lines().Any(Function(l) l.Contains("listening"))
            If Date.Now > limit Then Throw New TimeoutException("The licence server stand-in did not start.")
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Public Shared Sub [Stop]()
        server.Kill()
        server.WaitForExit()
        SyncLock output
            ' Clearing the lines restarts Refused from zero, so a test compares only counts taken
            ' within one server run.
            output.Clear()
        End SyncLock
    End Sub

    ''' <summary>The SOAP calls refused so far.</summary>
    Public Shared Function Refused() As Integer
        Return Lines().Where(Function(l) l.EndsWith(": refused")).Count()
    End Function

    Private Shared Function Lines() As List(Of String)
        SyncLock output
            ' Returns a copy, so callers can enumerate it while the handler is still adding lines.
            Return output.ToList()
        End SyncLock
    End Function
End Class
