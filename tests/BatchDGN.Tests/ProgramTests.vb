''' <summary>
''' The program run as the start command runs it (mono BatchDGN.exe), its windows used with xdotool.
''' </summary>
<TestFixture>
Public Class ProgramTests

    Private Shared Function XDoTool(ByVal sArguments As String) As String
        Using oTool As Process = Process.Start(New ProcessStartInfo("xdotool", sArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim sOutput As String = oTool.StandardOutput.ReadToEnd()
            oTool.WaitForExit()
            Return sOutput.Trim()
        End Using
    End Function

    ''' <summary>
    ''' Clicks the window (a form, or a control Mono gives a window of its own) of that exact name,
    ''' near its top left corner.
    ''' </summary>
    Private Shared Sub Click(ByVal sName As String)
        Dim sWindow As String = ""
        ' This process pumps no messages meanwhile: the program's windows are left to the program.
        For iTry As Integer = 1 To 60
            sWindow = XDoTool("search --onlyvisible --name ""^" & sName & "$""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault()
            If sWindow <> "" Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.That(sWindow, [Is].Not.Null.And.Not.Empty, "window " & sName)
        Dim sPlace As String = ""
        Using oInfo As Process = Process.Start(New ProcessStartInfo("xwininfo", "-id " & sWindow) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            sPlace = oInfo.StandardOutput.ReadToEnd()
            oInfo.WaitForExit()
        End Using
        Dim iLeft As Integer = CInt(Text.RegularExpressions.Regex.Match(sPlace, "Absolute upper-left X:\s*(-?\d+)").Groups(1).Value)
        Dim iTop As Integer = CInt(Text.RegularExpressions.Regex.Match(sPlace, "Absolute upper-left Y:\s*(-?\d+)").Groups(1).Value)
        XDoTool("mousemove " & (iLeft + 10) & " " & (iTop + 8) & " click 1")
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' Clicks the button until the condition holds: a click while the splash screen is still up is lost.
    ''' </summary>
    Private Shared Sub ClickUntil(ByVal sButton As String, ByVal oDone As Func(Of Boolean))
        For iTry As Integer = 1 To 20
            Click(sButton)
            If oDone() Then Return
            Threading.Thread.Sleep(1000)
        Next
        Assert.Fail("pressing " & sButton & " did nothing")
    End Sub

    ''' <summary>
    ''' The program's log file in the user's application data folder, "" while there is none.
    ''' </summary>
    Private Shared Function ProgramLog() As String
        Dim sLogs() As String = Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "BatchDGN log.txt", SearchOption.AllDirectories)
        Return If(sLogs.Length = 0, "", File.ReadAllText(sLogs.Single()))
    End Function

    <Test>
    Public Sub Program_LogsAnUnhandledErrorAndGoesOn_AndExitLogsTheEnd()
        ' The tests' own main window goes first: a click on the screen meant for the program could land
        ' on it, and would be handled when a later test lets messages through.
        Batch_DGN.My.MyProject.Forms.Form1 = Nothing
        Application.DoEvents()
        Dim sProgram As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "BatchDGN.exe")
        Using oProgram As Process = Process.Start(New ProcessStartInfo("mono", """" & sProgram & """") With {.UseShellExecute = False})
            Try
                ClickUntil("Cancel", Function() XDoTool("search --onlyvisible --name ""^Help$""") <> "")
                ' Help hands a web address to the desktop, which fails on this machine.
                ClickUntil("Help", Function() ProgramLog().Contains("System.ComponentModel.Win32Exception"))
                Assert.That(oProgram.HasExited, [Is].False)
                ClickUntil("Exit", Function() oProgram.WaitForExit(2000))
            Finally
                If Not oProgram.HasExited Then oProgram.Kill()
            End Try
        End Using

        Dim sLog As String = ProgramLog()
        Dim sEntries As String() = {"Log Type: Start Program", "System.ComponentModel.Win32Exception", "Log Type: End"}
        Dim iLast As Integer = -1
        For Each sEntry As String In sEntries
            Dim iAt As Integer = sLog.IndexOf(sEntry, iLast + 1)
            Assert.That(iAt, [Is].GreaterThan(iLast), sEntry)
            iLast = iAt
        Next
        Assert.That(Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "user.config", SearchOption.AllDirectories).Any(Function(sFile) File.ReadAllText(sFile).Contains("Form1WinSize")), [Is].True)
    End Sub

End Class
