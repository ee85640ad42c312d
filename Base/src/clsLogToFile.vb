' Appends formatted entries to a per-application text log in the user's application data folder.
' WriteToErrorLog picks a block layout from the Title value and gets the file path from
' Get_LogPathAndFileName. Start-of-program entries also carry user, machine, OS and memory
' details, using FormatBytes and Get_Loaded_Assemblies. Each call opens and closes the file
' itself, so no stream stays open between calls. Failures are swallowed and show only as a False
' return.
Imports System.IO
<CLSCompliant(True)> Public Module clsLogToFile

    ''' <summary>
    ''' The value picks the entry layout; SingleLineOnly writes the message alone, with no header,
    ''' date or separator line.
    ''' </summary>
    Public Enum Title
        SingleLineOnly = -1
        Exception = 0
        StartProg = 1
        EndProg = 2
        Warn = 3
        Info = 4
        Trace = 5
    End Enum

    ''' <summary>
    ''' Returns True once the entry is written and False on any exception, such as an unreachable
    ''' path or a locked file; every layout is followed by one extra CRLF, so blocks are separated
    ''' by a blank line.
    ''' </summary>
    Public Function WriteToErrorLog(Optional ByVal iTitle As Title = Title.Exception, _
                                    Optional ByVal sMsg As String = "", _
                                    Optional ByVal stkTrace As String = "") As Boolean
        Try
            Dim LogFndPthFileNmStr As String = Get_LogPathAndFileName()

            ' check for the existense of the log file
            ' if it doesn't exist, create a new file
            Dim fsCrA As New FileStream(LogFndPthFileNmStr, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            ' Opening with OpenOrCreate and closing at once makes sure the file exists without
            ' touching what it already holds; the append below then always adds to the end.
            Dim sw1 As New StreamWriter(fsCrA)
            sw1.Close()
            fsCrA.Close()


            ' open the file to append the error contents
            Dim fs As New FileStream(LogFndPthFileNmStr, FileMode.Append, FileAccess.Write)
            Dim sw As New StreamWriter(fs)
            ' "u" is the universal sortable pattern (year-month-day hours:minutes:seconds with a Z
            ' suffix), applied here to local time as returned by DateTime.Now.
            Dim DateFmtStr As String = "u"
            Select Case iTitle
                ' StartProg opens a session with a line of "=" characters and EndProg closes one
                ' the same way, so a run's entries read as one bracketed group.
                Case Title.StartProg
                    sw.Write("==========================================================================================" & vbCrLf)
                    sw.Write("Log Type: Start Program" & vbCrLf)
                    sw.Write("User Name: " & clsUtil.GetUserName & vbCrLf)
                    sw.Write("Machine Name: " & clsUtil.GetMachineName & vbCrLf)
                    sw.Write("OS Name: " & My.Computer.Info.OSFullName & _
                             ". OS Version: " & My.Computer.Info.OSVersion & _
                             ". " & System.Environment.OSVersion.ServicePack & _
                             ". OS Platform: " & IIf(System.Environment.Is64BitOperatingSystem, "64", "32") & "-bit" & vbCrLf)
                    ' The memory counters are converted to Long before FormatBytes, so values
                    ' above Long's range would throw and make the whole call return False.
                    sw.Write("Physical Memory: " & FormatBytes(CLng(My.Computer.Info.AvailablePhysicalMemory)) & " / " & FormatBytes(CLng(My.Computer.Info.TotalPhysicalMemory)) & _
                                                                       " (Free / Total). Virtual Memory:    " & FormatBytes(CLng(My.Computer.Info.AvailableVirtualMemory)) & " / " & FormatBytes(CLng(My.Computer.Info.TotalVirtualMemory)) & _
                                                                       " (Free / Total)" & vbCrLf)
                    If sMsg <> String.Empty Then sw.Write("Message: " & sMsg & vbCrLf)
                    ' The returned text starts with its own CRLF, so the assembly lines begin on a
                    ' fresh line.
                    sw.Write(Get_Loaded_Assemblies)
                    sw.Write("Date/Time: " & DateTime.Now.ToString(DateFmtStr) & vbCrLf)
                    sw.Write("------------------------------------------------------------------------------------------" & vbCrLf)
                ' The message is written exactly as given; only the trailing CRLF below follows
                ' it, so a message without its own line break ends up on one line with that CRLF.
                Case Title.SingleLineOnly
                    sw.Write(sMsg)
                Case Title.Exception
                    sw.Write("Log Type: Exception" & vbCrLf)
                    If sMsg <> String.Empty Then sw.Write("Message: " & sMsg & vbCrLf)
                    If stkTrace <> String.Empty Then sw.Write("StackTrace: " & stkTrace & vbCrLf)
                    sw.Write("Date/Time: " & DateTime.Now.ToString(DateFmtStr) & vbCrLf)
                    sw.Write("------------------------------------------------------------------------------------------" & vbCrLf)
                Case Title.Info
                    sw.Write("Log Type: Info" & vbCrLf)
                    If sMsg <> String.Empty Then sw.Write("Message: " & sMsg & vbCrLf)
                    sw.Write("Date/Time: " & DateTime.Now.ToString(DateFmtStr) & vbCrLf)
                    sw.Write("------------------------------------------------------------------------------------------" & vbCrLf)
                Case Title.Warn
                    sw.Write("Log Type: Warn" & vbCrLf)
                    If sMsg <> String.Empty Then sw.Write("Message: " & sMsg & vbCrLf)
                    sw.Write("Date/Time: " & DateTime.Now.ToString(DateFmtStr) & vbCrLf)
                    sw.Write("------------------------------------------------------------------------------------------" & vbCrLf)
                Case Title.Trace
                    sw.Write("Log Type: Trace" & vbCrLf)
                    If sMsg <> String.Empty Then sw.Write("Message: " & sMsg & vbCrLf)
                    sw.Write("Date/Time: " & DateTime.Now.ToString(DateFmtStr) & vbCrLf)
                    sw.Write("------------------------------------------------------------------------------------------" & vbCrLf)
                Case Title.EndProg
                    sw.Write("Log Type: End" & vbCrLf)
                    If sMsg <> String.Empty Then sw.Write("Message: " & sMsg & vbCrLf)
                    sw.Write("Date/Time: " & DateTime.Now.ToString(DateFmtStr) & vbCrLf)
                    sw.Write("==========================================================================================" & vbCrLf)
            End Select

            ' finish the entry with an empty line
            sw.Write(vbCrLf)
            ' close the writer
            sw.Close()
            ' close the file
            fs.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gives "&lt;UserAppDataPath&gt;\&lt;AssemblyName&gt; log.txt", creating the folder first if
    ''' it is missing; an assembly named Tool logs to "Tool log.txt".
    ''' </summary>
    Public Function Get_LogPathAndFileName() As String
        ' decalre a string which will be returned as the file path
        Dim LogFndPthFileNmStr As String

        LogFndPthFileNmStr = Application.UserAppDataPath
        If Not Directory.Exists(LogFndPthFileNmStr) Then
            ' if folders not existed than create new ones
            Directory.CreateDirectory(LogFndPthFileNmStr)
        End If

        LogFndPthFileNmStr = LogFndPthFileNmStr & "\" & My.Application.Info.AssemblyName & " log.txt"

        Return LogFndPthFileNmStr
    End Function

    ''' <summary>
    ''' Thresholds are decimal but divisors binary: 999 gives "999B", 1500 gives 1500/1024 =
    ''' "1.46KB", and 1,000,000 moves to the MB branch as 1000000/1048576 = "0.95MB".
    ''' </summary>
    Private Function FormatBytes(ByVal bytes As Long) As String
        If bytes < 1000 Then
            Return bytes & "B"
        ElseIf bytes < 1000 * 1000 Then
            Return FormatNumber(bytes / 1024, 2) & "KB"
        ElseIf bytes < 1000 * 1000 * 1000 Then
            Return FormatNumber(bytes / (1024 * 1024), 2) & "MB"
        Else
            ' 1024*1024*1024 is 1,073,741,824, still within Integer range, so the divisor does not
            ' overflow.
            Return FormatNumber(bytes / (1024 * 1024 * 1024), 2) & "GB"
        End If
    End Function

    ''' <summary>
    ''' Lists each loaded assembly's full display name on its own line, skipping the running
    ''' executable; On Error Resume Next lets an error on one statement move on to the next instead
    ''' of aborting the list.
    ''' </summary>
    Public Function Get_Loaded_Assemblies() As String
        On Error Resume Next
        Dim LoadedAsms As New List(Of System.Reflection.Assembly)
        Dim result As String = ""

        ' Get the loaded assemblies.
        Dim asm As System.Reflection.Assembly
        ' The assemblies are copied into a list first, so the output loop works on a fixed
        ' snapshot.
        For Each asm In My.Application.Info.LoadedAssemblies
            LoadedAsms.Add(asm)
        Next asm

        result &= vbCrLf

        ' Display the results.
        Dim path As String
        For Each asm In LoadedAsms
            path = asm.Location
            ' Both paths are upper-cased so a difference only in letter case still matches the
            ' executable.
            If path.ToUpper = Application.ExecutablePath.ToUpper Then Continue For

            result &= "Loaded Assembly:   " & asm.ToString & vbCrLf
        Next asm

        Return result
    End Function

    ''' <summary>
    ''' Orders assemblies by their display string with String.Compare, which is case-sensitive and
    ''' uses the current culture.
    ''' </summary>
    Private Class AsmComparer
        Implements IComparer(Of System.Reflection.Assembly)

        Public Function Compare(ByVal x As System.Reflection.Assembly, ByVal y As System.Reflection.Assembly) As Integer _
            Implements IComparer(Of System.Reflection.Assembly).Compare
            Return String.Compare(x.ToString, y.ToString)
        End Function
    End Class
End Module
