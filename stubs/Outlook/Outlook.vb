' Stand-in for Microsoft Outlook (ProgId "Outlook.Application") and the Redemption library
' (ProgIds "Redemption.SafeMailItem" and "Redemption.MAPIUtils"), for machines without them. It is
' not a mail client: Send writes the message (recipients by type, subject, attachments and body)
' to standard output, where a run can read it.
Imports System.Runtime.InteropServices

Namespace Outlook

    <ProgId("Outlook.Application")>
    Public Class Application
        ''' <summary>
        ''' Item type 0 is a mail item, the only type the stand-in makes.
        ''' </summary>
        Public Function CreateItem(ByVal ItemType As Integer) As MailItem
            If ItemType <> 0 Then Throw New COMException("Only mail items can be created.")
            Return New MailItem
        End Function
    End Class

    Public Class MailItem
        Public Property Subject As String = ""
        Public Property Body As String = ""
    End Class

End Namespace

Namespace Redemption

    <ProgId("Redemption.SafeMailItem")>
    Public Class SafeMailItem
        Public Property Item As Outlook.MailItem
        Public ReadOnly Property Recipients As New Recipients
        Public ReadOnly Property Attachments As New Attachments

        Public Property Subject As String
            Get
                Return Item.Subject
            End Get
            Set(ByVal value As String)
                Item.Subject = value
            End Set
        End Property

        Public Property Body As String
            Get
                Return Item.Body
            End Get
            Set(ByVal value As String)
                Item.Body = value
            End Set
        End Property

        ''' <summary>
        ''' Fails with no recipient or with one that is not resolved.
        ''' </summary>
        Public Sub Send()
            If Recipients.Count = 0 Then Throw New COMException("There must be at least one name in the To, Cc, or Bcc box.")
            For Each oRecipient As Recipient In Recipients
                If Not oRecipient.Resolved Then Throw New COMException("Outlook does not recognize one or more names: " & oRecipient.Name)
            Next
            Dim oMessage As New Text.StringBuilder
            oMessage.AppendLine("mail: send")
            For Each oRecipient As Recipient In Recipients
                oMessage.AppendLine({"", "To", "Cc", "Bcc"}(oRecipient.Type) & ": " & oRecipient.Name)
            Next
            oMessage.AppendLine("Subject: " & Subject)
            For Each sAttachment As String In Attachments
                oMessage.AppendLine("Attachment: " & sAttachment)
            Next
            oMessage.AppendLine()
            oMessage.AppendLine(Body)
            oMessage.AppendLine("mail: end")
            Console.Write(oMessage.ToString)
        End Sub
    End Class

    Public Class Recipients
        Inherits List(Of Recipient)

        Public Overloads Function Add(ByVal Name As String) As Recipient
            Dim oRecipient As New Recipient With {.Name = Name}
            MyBase.Add(oRecipient)
            Return oRecipient
        End Function

        ''' <summary>
        ''' A recipient resolves when it is an e-mail address; True when all of them do.
        ''' </summary>
        Public Function ResolveAll() As Boolean
            For Each oRecipient As Recipient In Me
                oRecipient.Resolved = Text.RegularExpressions.Regex.IsMatch(oRecipient.Name, "^[^@\s]+@[^@\s]+$")
            Next
            Return TrueForAll(Function(oRecipient) oRecipient.Resolved)
        End Function
    End Class

    Public Class Recipient
        Public Property Name As String
        ''' <summary>
        ''' 1 is To, 2 is Cc and 3 is Bcc.
        ''' </summary>
        Public Property Type As Integer = 1
        Public Property Resolved As Boolean
    End Class

    Public Class Attachments
        Inherits List(Of String)

        Public Overloads Sub Add(ByVal Source As String)
            If Not IO.File.Exists(Source) Then Throw New COMException("Cannot find the attachment: " & Source)
            MyBase.Add(Source)
        End Sub
    End Class

    <ProgId("Redemption.MAPIUtils")>
    Public Class MAPIUtils
        Public Sub CleanUp()
        End Sub
    End Class

End Namespace
