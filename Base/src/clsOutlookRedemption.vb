''' <summary>
''' Sends one e-mail through Outlook by wrapping a new Outlook mail item in a Redemption
''' SafeMailItem, adding To, CC and BCC recipients and file attachments from semicolon-separated
''' lists, then resolving recipients, setting subject and body, and sending. No exception leaves the
''' method: any failure comes back as the returned exception, and Nothing means the mail was sent.
''' The Finally block runs Redemption's MAPI cleanup and releases every late-bound COM reference on
''' both paths.
''' </summary>
Public Class clsOutlookRedemption
    Function Send_Mail(ByVal sSendToEmail As String, ByVal sCarbCopyMail As String, ByVal sBlindCarbCopy As String, ByVal sEmailSubject As String, _
                       ByVal sEmailBody As String, ByVal sAttachmentsPathAndFileNames As String) As System.Exception
        Dim oOA As Object
        Dim oNS As Object
        Dim objItems_Total As Object
        Dim oHelper As Object
        Dim oSafeMail As Object
        Try
            Dim asSend_Valid As String()
            Dim asCC_Valid As String()
            Dim asBCC_Valid As String()
            Dim asAttachments_Valid As String()
            Dim sMailRecipient As String
            Dim sCarbonCopyRecipient As String
            Dim sBlindCarbonCopyRecipient As String
            Dim sAttachment As String
            oSafeMail = CreateObject("Redemption.SafeMailItem")
            oOA = CreateObject("Outlook.Application")
            ' CreateItem(0) makes a new mail item in Outlook's object model, and assigning it to
            ' ITEM lets Redemption work on that item.
            oNS = oOA.CreateItem(0)
            oSafeMail.ITEM = oNS
            ' Split on ';' yields empty entries for doubled or trailing separators, so "a@x;;b@x;"
            ' gives "a@x", "", "b@x", "", and the empty check skips them; recipient entries are
            ' not trimmed. A Nothing argument makes Split throw, and that exception is returned.
            asSend_Valid = sSendToEmail.Split(";"c)
            For Each sMailRecipient In asSend_Valid
                If sMailRecipient <> "" Then
                    objItems_Total = oSafeMail.Recipients.ADD(sMailRecipient)
                    ' TYPE values 1, 2 and 3 are Outlook's recipient types for To, CC and BCC.
                    objItems_Total.TYPE = 1
                End If
            Next
            asCC_Valid = sCarbCopyMail.Split(";"c)
            For Each sCarbonCopyRecipient In asCC_Valid
                If sCarbonCopyRecipient <> "" Then
                    objItems_Total = oSafeMail.Recipients.ADD(sCarbonCopyRecipient)
                    objItems_Total.TYPE = 2
                End If
            Next
            asBCC_Valid = sBlindCarbCopy.Split(";"c)
            For Each sBlindCarbonCopyRecipient In asBCC_Valid
                If sBlindCarbonCopyRecipient <> "" Then
                    objItems_Total = oSafeMail.Recipients.ADD(sBlindCarbonCopyRecipient)
                    objItems_Total.TYPE = 3
                End If
            Next
            asAttachments_Valid = sAttachmentsPathAndFileNames.Split(";"c)
            For Each sAttachment In asAttachments_Valid
                ' Attachment entries are trimmed, so "a.txt ; b.txt" adds both paths without the
                ' spaces, and whitespace-only entries are skipped.
                If sAttachment.Trim <> "" Then
                    oSafeMail.Attachments.ADD(sAttachment.Trim)
                End If
            Next
            oSafeMail.Recipients.ResolveAll
            oSafeMail.Subject = sEmailSubject
            oSafeMail.Body = sEmailBody
            oSafeMail.SEND

            ' Nothing signals success, so callers check the return value instead of catching
            ' exceptions.
            Return Nothing
        Catch ex As System.Exception
            Return ex
        Finally
            ' This runs after both success and failure, so MAPI is cleaned up every time. Without
            ' Redemption there is nothing to clean up, and the answer above stands.
            Try
                oHelper = CreateObject("Redemption.MAPIUtils")
                'Cleanup MAPI
                oHelper.CleanUp
            Catch
            End Try

            ' Clearing the late-bound references releases this method's hold on the COM objects
            ' whether the send succeeded or failed.
            oSafeMail = Nothing
            oOA = Nothing
            oNS = Nothing
            objItems_Total = Nothing
            oHelper = Nothing
        End Try
    End Function
End Class
