''' <summary>
''' Starts the built CreateGUPpolicy.exe under mono in the temp folder and passes only if it is
''' still running after five seconds; otherwise the test fails with the program's standard error.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub ProgramStartsAndKeepsRunning()
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CreateGUPpolicy.exe") & """") With {
            .UseShellExecute = False, .WorkingDirectory = Path.GetTempPath(), .RedirectStandardError = True}
        Using program As Process = Process.Start(info)
            Dim exited As Boolean = program.WaitForExit(5000)
            If Not exited Then program.Kill()
            Assert.False(exited, program.StandardError.ReadToEnd())
        End Using
    End Sub
End Class
