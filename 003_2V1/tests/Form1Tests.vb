Imports System.Drawing
Imports System.IO
Imports System.Threading
Imports Xunit

' Runs 2V1.exe as the README starts it, with the HandWrite stand-in beside it, and uses its window
' as a user would: xdotool for the mouse, screenshots of the window for what it shows.
Public Class Form1Tests
    Shared ReadOnly Bin As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/bin/Debug/net48"))
    Shared ReadOnly InputBox As New Rectangle(29, 33, 124, 145)
    Shared ReadOnly ResultBox As New Rectangle(182, 31, 129, 149)
    Private Window As String

    Shared Function Start(folder As String) As Process
        Dim info As New ProcessStartInfo("mono", Path.Combine(Bin, "2V1.exe")) With {.WorkingDirectory = folder, .UseShellExecute = False}
        info.EnvironmentVariables("LANG") = "ja_JP.UTF-8"
        info.EnvironmentVariables("MONO_HELP_VIEWER") = "xchm"
        Return Process.Start(info)
    End Function

    ' Starts the program from its own folder, answers the open box and waits for the form.
    Function Open() As Process
        Dim p = Start(Bin)
        Answer()
        Window = Run("xdotool", "search --sync --onlyvisible --name VER1.0").Split(ChrW(10))(0)
        Return p
    End Function

    Shared Function Run(command As String, args As String) As String
        Using p = Process.Start(New ProcessStartInfo(command, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(20000), command & " " & args)
            Return output
        End Using
    End Function

    ' Waits for a message box and presses its OK button.
    Shared Sub Answer()
        Dim ok = Run("xdotool", "search --sync --onlyvisible --name ^OK$").Split(ChrW(10))(0)
        Run("xdotool", "mousemove --window " & ok & " 10 10 click 1")
        Assert.True(SpinWait.SpinUntil(Function() Not Run("xdotool", "search --onlyvisible --name ^OK$").Contains(ok), 20000))
    End Sub

    ' Closes the window through the window manager and waits for the program to end.
    Shared Function Close(p As Process) As Boolean
        Run("wmctrl", "-c VER1.0")
        Return p.WaitForExit(20000)
    End Function

    Sub Click(x As Integer, y As Integer, Optional button As Integer = 1)
        Run("xdotool", "mousemove --window " & Window & " " & x & " " & y & " click " & button)
    End Sub

    ' Draws one stroke in the input box with the left button, through the given form points.
    Sub Stroke(ParamArray points() As Integer)
        Run("xdotool", "mousemove --window " & Window & " " & points(0) & " " & points(1) & " mousedown 1")
        For i = 2 To points.Length - 1 Step 2
            Thread.Sleep(50)
            Run("xdotool", "mousemove --window " & Window & " " & points(i) & " " & points(i + 1))
        Next
        Run("xdotool", "mouseup 1")
    End Sub

    ' Whether a screenshot of the window comes to meet the condition within ten seconds.
    Function Shows(condition As Func(Of Bitmap, Boolean)) As Boolean
        Dim file = Path.Combine(Path.GetTempPath(), "2V1.png")
        Return SpinWait.SpinUntil(Function()
                                      Run("import", "-window " & Window & " " & file)
                                      Using shot As New Bitmap(file)
                                          Return condition(shot)
                                      End Using
                                  End Function, 10000)
    End Function

    ' Whether the first candidate in the result box is ch, drawn in red as the form draws it with its font.
    Shared Function FirstCandidate(shot As Bitmap, ch As String) As Boolean
        Dim expected As New Bitmap(ResultBox.Width, ResultBox.Height)
        Using g = Graphics.FromImage(expected)
            g.Clear(SystemColors.GradientActiveCaption)
            g.DrawString(ch, New Font("MS UI Gothic", 12), Brushes.Red, 22, 8)
        End Using
        Dim ink = 0, wrong = 0
        For y = 8 To 26
            For x = 0 To 75
                Dim e = expected.GetPixel(x, y), s = shot.GetPixel(ResultBox.X + x, ResultBox.Y + y)
                If Distance(e, SystemColors.GradientActiveCaption) > 100 Then ink += 1
                If Distance(e, s) > 100 Then wrong += 1
            Next
        Next
        Return ink > 0 AndAlso wrong * 5 < ink
    End Function

    Shared Function Distance(a As Color, b As Color) As Integer
        Return Math.Abs(CInt(a.R) - b.R) + Math.Abs(CInt(a.G) - b.G) + Math.Abs(CInt(a.B) - b.B)
    End Function

    ' Whether every pixel of the area of the screenshot has the color.
    Shared Function Plain(shot As Bitmap, area As Rectangle, color As Color) As Boolean
        For y = area.Top To area.Bottom - 1
            For x = area.Left To area.Right - 1
                If Distance(shot.GetPixel(x, y), color) > 30 Then Return False
            Next
        Next
        Return True
    End Function

    <Fact>
    Public Sub ShowsTheSampleRecognisedAsChoFirstInRed()
        Dim p = Open()
        Try
            Assert.True(Shows(Function(s) FirstCandidate(s, "丁") AndAlso Not Plain(s, New Rectangle(ResultBox.X, ResultBox.Y + 27, 75, 19), SystemColors.GradientActiveCaption)))
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub RecognisesStrokesDrawnWithTheMouse()
        Dim p = Open()
        Try
            Stroke(40, 100, 70, 100, 100, 100, 140, 100)
            Stroke(90, 45, 90, 80, 90, 120, 90, 170)
            Click(70, 210)
            Answer()
            Assert.True(Shows(Function(s) FirstCandidate(s, "十")))
            Stroke(90, 40, 60, 100, 35, 170)
            Stroke(75, 100, 110, 140, 150, 175)
            Click(90, 100, 3)
            Assert.True(Shows(Function(s) FirstCandidate(s, "人")))
            Stroke(40, 100, 70, 100, 100, 100, 140, 100)
            Stroke(90, 140, 95, 140)
            Click(90, 100, 3)
            Assert.True(Shows(Function(s) FirstCandidate(s, "一")))
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub RecognisesAStrokeOfMorePointsThanTheFormHolds()
        Dim p = Open()
        Try
            Click(168, 210)
            ' 6000 mouse positions, one at a time so that none is merged, where the form holds 5001.
            Dim moves As New System.Text.StringBuilder("mousemove --window " & Window & " 40 100 mousedown 1")
            For i = 1 To 6000
                moves.Append(" mousemove --window " & Window & " " & (40 + i Mod 100) & " " & (100 + i \ 100 Mod 2) & " sleep 0.001")
            Next
            Run("xdotool", moves.Append(" mouseup 1").ToString())
            Click(90, 100, 3)
            Assert.False(p.WaitForExit(1000))
            Assert.True(Shows(Function(s) Not Plain(s, ResultBox, SystemColors.GradientActiveCaption)))
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub ClearEmptiesBothBoxes()
        Dim p = Open()
        Try
            Click(168, 210)
            Assert.True(Shows(Function(s) Plain(s, InputBox, SystemColors.ControlLightLight) AndAlso Plain(s, ResultBox, SystemColors.GradientActiveCaption)))
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub HelpOpensTheSpecInTheHelpViewer()
        Dim p = Open()
        Try
            Assert.True(File.Exists(Path.Combine(Bin, "HandWrite_dll仕様書.chm")))
            Click(263, 210)
            Assert.Contains("HandWrite stand-in", Run("xdotool", "search --sync --onlyvisible --name stand-in getwindowname"))
        Finally
            Run("pkill", "-x xchm")
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub EndsWhereThereIsNoDictionary()
        Dim p = Start(Path.GetTempPath())
        Assert.True(p.WaitForExit(20000))
        Assert.Equal(0, p.ExitCode)
    End Sub

    <Fact>
    Public Sub EndsWithCodeZeroWhenTheWindowIsClosed()
        Dim p = Open()
        Assert.True(Close(p))
        Assert.Equal(0, p.ExitCode)
    End Sub
End Class
