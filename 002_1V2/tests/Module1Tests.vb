Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Xunit

' Runs 1V2.exe as the README starts it, with the HandWrite stand-in beside it.
Public Class Module1Tests
    ''' <summary>
    ''' Resolves four folders up from the test output to the program's build folder, which holds
    ''' 1V2.exe and serves as the working folder of the first test.
    ''' </summary>
    Shared ReadOnly Bin As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/bin/Debug/net48"))

    Shared Function Start(folder As String) As Process
        Dim info As New ProcessStartInfo("mono", Path.Combine(Bin, "1V2.exe")) With {
            .WorkingDirectory = folder, .UseShellExecute = False,
            .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8}
        info.EnvironmentVariables("LANG") = "ja_JP.UTF-8"
        Return Process.Start(info)
    End Function

    Shared Function Xdotool(args As String) As String
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Reading all output before waiting keeps a full pipe from stalling xdotool before it
            ' exits.
            Dim output = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(20000), "xdotool " & args)
            Return output
        End Using
    End Function

    ' Waits for a message box and presses its OK button, as a user would.
    Shared Sub Answer()
        ' The search may list several windows, one id per line; only the first is pressed.
        Dim ok = Xdotool("search --sync --onlyvisible --name ^OK$").Split(ChrW(10))(0)
        Xdotool("mousemove --window " & ok & " 10 10 click 1")
        ' Polls until that window id no longer appears, failing after twenty seconds.
        Assert.True(SpinWait.SpinUntil(Function() Not Xdotool("search --onlyvisible --name ^OK$").Contains(ok), 20000))
    End Sub

    <Fact>
    Public Sub PrintsTheSampleCandidatesWithIchiFirst()
        Dim p = Start(Bin)
        ' Two message boxes are answered in turn before the program's output is read to its end.
        Answer()
        Answer()
        Dim output = p.StandardOutput.ReadToEnd()
        Assert.True(p.WaitForExit(20000))
        ' A line such as "第 1 候補    一  " yields group 2 "一".
        Dim candidates = Regex.Matches(output, "第 (\d+) 候補    (\S)  ")
        Assert.True(candidates.Count > 1, output)
        Assert.Equal("一", candidates(0).Groups(2).Value)
    End Sub

    <Fact>
    Public Sub EndsWithNoCandidateWhereThereIsNoDictionary()
        ' The temp folder has no dictionary, so no box is answered and the program must end by
        ' itself.
        Dim p = Start(Path.GetTempPath())
        Assert.True(p.WaitForExit(20000))
        Assert.DoesNotContain("候補", p.StandardOutput.ReadToEnd())
    End Sub
End Class
