''' <summary>
''' Runs Tests.exe under mono as a separate process with the "licence" argument, an answer and
''' optionally a name, user and key, then compares its standard output lines with the expected
''' sequence: a notice line carrying the FileVersion read from App.dll, "closed True", then
''' "previewed True". RunOwnProcess reads all output before waiting for exit, splits it on line
''' feeds, drops empty entries, and requires exit code 0. This way a key that does not unlock, and
''' answers through the web or mail label, must produce the same output as the plain ok answer.
''' </summary>
Public Class LicenceTest

    Private Shared ReadOnly Version As String = "notice Version: " & Diagnostics.FileVersionInfo.GetVersionInfo("App.dll").FileVersion

    <Fact>
    Public Sub WithoutALicenceTheNoticeShowsOnceBeforeTheFirstPreviewAndOkClosesIt()
        Assert.Equal({Version, "closed True", "previewed True"}, RunOwnProcess("ok"))
    End Sub

    <Fact>
    Public Sub AKeyThatDoesNotUnlockShowsTheNoticeToo()
        Assert.Equal({Version, "closed True", "previewed True"}, RunOwnProcess("ok", "Company", "user@company.example", "AAAAAAAAAAAAAAAAAAAAAAAAA"))
    End Sub

    <Fact>
    Public Sub TheWebAndMailLabelsCloseTheNoticeWithoutAnError()
        Assert.Equal({Version, "closed True", "previewed True"}, RunOwnProcess("web"))
        Assert.Equal({Version, "closed True", "previewed True"}, RunOwnProcess("mail"))
    End Sub

    Private Shared Function RunOwnProcess(ParamArray ByVal arguments As String()) As String()
        Dim start As New Diagnostics.ProcessStartInfo("mono", "Tests.exe licence " & String.Join(" ", arguments)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using process As Diagnostics.Process = Diagnostics.Process.Start(start)
            Dim lines As String() = process.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            process.WaitForExit()
            Assert.Equal(0, process.ExitCode)
            Return lines
        End Using
    End Function

End Class
