Imports System.Windows.Forms

Public Class clsError

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Private Const SW_SHOW As Short = 1

    ''' <summary>
    ''' Format an exception for display to the user
    ''' </summary>
    ''' <param name="ex">An exception object</param>
    ''' <param name="sCustomMessage">A message to be displayed ABOVE the technical stuff in case of any exception</param>
    ''' <remarks>Returns true if the user cancels the error report</remarks>
    Public Shared Function FormatErrorText(ByVal ex As System.Exception, Optional ByVal sCustomMessage As String = "") As Boolean

        Dim stx As String = ""
        Dim sWholeText As String = ""
        Dim mailExec As String
        'Always log error
        If sCustomMessage <> "" Then
            sWholeText = sCustomMessage & vbNewLine
            stx = sCustomMessage & vbNewLine
        End If
        stx = stx & "Type: " & ex.GetType.ToString
        stx = stx & vbNewLine & "Exception Source: " & ex.Source
        stx = stx & vbNewLine & "Description: " & ex.ToString
        If ex.InnerException IsNot Nothing Then
            stx = stx & vbNewLine & "Inner Exception"
            stx = stx & vbNewLine & GetFullStackTrace(ex)
        End If
        ' The error is logged before asking, so every error reaches the log whatever the mail
        ' client or the user's answer.
        clsLogToFile.WriteToErrorLog(clsLogToFile.Title.Exception, stx, "")
        'Ask the user if they want to send an error report
        mailExec = DefaultEmailClient()
        ' Only these two registry names lead to a prompt. For any other client the function ends
        ' without a Return and yields False, so the caller carries on.
        If mailExec = "Microsoft Outlook" Or mailExec = "Outlook Express" Then
            sWholeText = sWholeText & "Error description: " & ex.Message _
            & vbNewLine & vbNewLine & "Type: " & ex.GetType.ToString _
            & vbNewLine & vbNewLine & "Please notify the IT department about this error." & vbNewLine & "An e-mail will be automatically created." & vbNewLine & vbNewLine & "(Cancel button will exit the application.)"
            Select Case MessageBox.Show(sWholeText, "Unexpected error", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                Case DialogResult.OK
                    'Compose an email
                    Dim stTo As String = "support@helpdesk.example"
                    ' The subject carries only the major and minor version numbers.
                    Dim stSubject As String = "Unexpected error, " & My.Application.Info.AssemblyName & " ~ Ver." & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString
                    OpenEmail(stTo, stSubject, stx)
                    Return False
                ' Cancel, or closing the dialog, returns True, which tells the caller to exit the
                ' application.
                Case Else
                    Return True
            End Select
        End If

    End Function


    ''' <summary>
    ''' Composes a string with the entire stack trace including ALL inner exceptions
    ''' </summary>
    Private Shared Function GetFullStackTrace(ByVal ex As System.Exception) As String

        If ex Is Nothing Then Throw New ArgumentException("ex can not be null", "ex")
        ' we want to include information about all inner exceptions as well,
        ' otherwise it just doesn't replace the totality of information that
        ' an exception is carrying.
        Dim stblr As New System.Text.StringBuilder
        stblr.Append(ex.StackTrace)
        Dim innerEx As Exception = ex.InnerException
        Dim i As Byte = 0
        While Not innerEx Is Nothing AndAlso i < 50
            ' Inserting at position 0 puts the innermost trace first, and at most 50 inner levels
            ' are added.
            stblr.Insert(0, innerEx.StackTrace)
            innerEx = innerEx.InnerException
            i += 1
        End While
        Return stblr.ToString

    End Function


    Public Shared Sub OpenEmail(ByVal mail_to As String, Optional ByVal mail_subject As String = "", Optional ByVal mail_body As String = "")
        Dim sb As New System.Text.StringBuilder
        sb.Capacity = 10000

        sb.Append("mailto:" & mail_to)
        sb.Append("?subject=" & mail_subject)
        ' Long bodies keep the first and last 700 characters around a dashed line. On Windows a
        ' 2000-character body becomes 1416 characters before escaping.
        If mail_body.Length > 1590 Then
            mail_body = Left(mail_body, 700) & Environment.NewLine & "------------" & Environment.NewLine & Right(mail_body, 700)
        End If
        sb.Append("&body=" & ReplaceSpecialCharacters(mail_body))

        ExecuteFile(sb.ToString)

    End Sub 'OpenEmail


    Private Shared Function ReplaceSpecialCharacters(ByVal txt As String) As String
        Dim ch As String
        Dim UrlString As String
        Dim i As Integer '=======================================================
        '===
        '=== Browse supplied string to replace special characters
        '===
        '=======================================================
        UrlString = ""
        For i = 1 To Len(txt)
            ch = Mid(txt, i, 1)
            ' Control characters, non-ASCII characters, "&", "%" and "#" are percent-encoded so the
            ' body cannot start another mailto field or end the link. A carriage return (13)
            ' becomes "%0D".
            If ch < Chr(32) Or ch > Chr(126) Or ch = "&" Or ch = "%" Or ch = "#" Then 'special chars
                ch = Right("00" & Hex(Asc(ch)), 2) 'replace with their hex values
                UrlString = UrlString & "%" & ch
            Else
                UrlString = UrlString & ch
            End If
        Next i
        ReplaceSpecialCharacters = UrlString
        Exit Function
    End Function 'ReplaceSpecialCharacters


    Private Shared Function ExecuteFile(ByVal FileName As String) As Boolean
        Dim l_process As New Process
        l_process.StartInfo.FileName = FileName
        l_process.StartInfo.UseShellExecute = True
        l_process.StartInfo.RedirectStandardOutput = False
        l_process.Start()
        ' Dispose frees only this Process object, and the launched mail client keeps running.
        l_process.Dispose()
    End Function

    Private Shared Function DefaultEmailClient() As String
        Dim sKeyName As String, _
         RegObj As Object
        sKeyName = "HKEY_LOCAL_MACHINE\SOFTWARE\Clients\Mail\"
        ' If the registry read fails, sKeyName keeps the key path, which matches neither Outlook
        ' name, so no report is offered.
        On Error Resume Next
        RegObj = CreateObject("WScript.Shell")
        With RegObj
            sKeyName = .RegRead(sKeyName)
        End With
        DefaultEmailClient = sKeyName
        Exit Function
    End Function

End Class
