' Stand-in for Redemption's RDOMail, the item classes that are RDOMail too, their recipients and
' attachments, and the enumerations that the program uses (see README.md). Save writes the item
' into its folder in the store file: each property that was given a value, its recipients, and
' each attachment's file name and contents in base64.
Public Class RDOMail
    Friend Folder As RDOFolder
    Public Property MessageClass As String
    Public Property Subject As String
    Public Property ConversationTopic As String
    Public Property Body As String
    Public Property HTMLBody As String
    Public Property RTFBody As String
    ''' <summary>
    ''' To is stored apart from Recipients and never touches them, unlike Redemption, where To
    ''' reflects the item's To recipients.
    ''' </summary>
    Public Property [To] As String
    Public Property CC As String
    Public Property BCC As String
    Public Property SenderName As String
    Public Property SenderEmailAddress As String
    Public Property SentOnBehalfOfName As String
    Public Property SentOnBehalfOfEmailAddress As String
    Public Property SentOn As Date?
    Public Property ReceivedTime As Date?
    Public Property Sent As Boolean?
    Public Property UnRead As Boolean?
    Public ReadOnly Property Recipients As New RDORecipients
    Public ReadOnly Property Attachments As New RDOAttachments

    ''' <summary>
    ''' Each call appends a new item element to the folder, so saving one object twice stores it
    ''' twice, unlike Redemption, where Save writes back to the one message.
    ''' </summary>
    Public Sub Save()
        Dim folderElement As XElement = Nothing
        Dim document As XDocument = Folder.Open(folderElement)
        Dim item As New XElement("item")
        For Each itemProperty As Reflection.PropertyInfo In Me.GetType().GetProperties()
            Dim value As Object = itemProperty.GetValue(Me)
            If itemProperty.CanWrite AndAlso value IsNot Nothing Then
                item.Add(New XElement(itemProperty.Name, value))
            End If
        Next
        item.Add(Recipients.Saved, Attachments.Saved)
        folderElement.Add(item)
        Folder.Store(document)
    End Sub

    ''' <summary>
    ''' Fills the item from a file: Format 1024 is an RFC 822 message (.eml), 3 an Outlook .msg
    ''' file. Any other format throws.
    ''' </summary>
    Public Sub Import(FilePath As String, Format As Integer)
        ' Only RFC 822 and MSG are read and every other format throws here, unlike Redemption,
        ' whose Import also takes formats such as plain text, RTF, HTML and vCard.
        If Format = 1024 Then
            Dim message As MsgReader.Mime.Message = MsgReader.Mime.Message.Load(New FileInfo(FilePath))
            Subject = message.Headers.Subject
            If message.Headers.From IsNot Nothing Then
                SenderName = message.Headers.From.DisplayName
                SenderEmailAddress = message.Headers.From.Address
            End If
            For Each address As MsgReader.Mime.Header.RfcMailAddress In message.Headers.To
                Recipients.Add(address.Address, 1)
            Next
            For Each address As MsgReader.Mime.Header.RfcMailAddress In message.Headers.Cc
                Recipients.Add(address.Address, 2)
            Next
            SentOn = message.Headers.DateSent.LocalDateTime
            Body = message.TextBody?.GetBodyAsText()
            HTMLBody = message.HtmlBody?.GetBodyAsText()
        ElseIf Format = 3 Then
            Using message As New MsgReader.Outlook.Storage.Message(FilePath)
                Subject = message.Subject
                If message.Sender IsNot Nothing Then
                    SenderName = message.Sender.DisplayName
                    SenderEmailAddress = message.Sender.Email
                End If
                For Each recipient As MsgReader.Outlook.Storage.Recipient In message.Recipients
                    If recipient.Type = MsgReader.Outlook.RecipientType.To Then
                        Recipients.Add(recipient.Email, 1)
                    ElseIf recipient.Type = MsgReader.Outlook.RecipientType.Cc Then
                        Recipients.Add(recipient.Email, 2)
                    End If
                Next
                SentOn = message.SentOn?.LocalDateTime
                Body = message.BodyText
                HTMLBody = message.BodyHtml
            End Using
        Else
            Throw New ArgumentException("No import for format " & Format)
        End If
    End Sub
End Class

Public Class RDORecipients
    Friend ReadOnly Saved As New List(Of XElement)

    ''' <summary>Adds a To recipient.</summary>
    Public Sub Add(Name As String)
        Add(Name, 1)
    End Sub

    ''' <summary>Type is Outlook's recipient type: 1 To, 2 CC.</summary>
    Friend Sub Add(Name As String, Type As Integer)
        Saved.Add(<Recipient Type=<%= Type %>><%= Name %></Recipient>)
    End Sub
End Class

Public Class RDOAttachments
    Friend ReadOnly Saved As New List(Of XElement)

    ''' <summary>Reads the file now; a file that is not there throws.</summary>
    Public Sub Add(Source As String)
        Saved.Add(<Attachment FileName=<%= Path.GetFileName(Source) %>><%= Convert.ToBase64String(File.ReadAllBytes(Source)) %></Attachment>)
    End Sub
End Class

Public Class RDOAppointmentItem
    Inherits RDOMail
    Public Property Location As String
    Public Property Start As Date?
    Public Property [End] As Date?
    Public Property Duration As Integer?
    Public Property BusyStatus As rdoBusyStatus?
End Class

Public Class RDOJournalItem
    Inherits RDOMail
    Public Property Start As Date?
    Public Property Duration As Integer?
End Class

Public Class RDOTaskItem
    Inherits RDOMail
    Public Property StartDate As Date?
    Public Property DueDate As Date?
    Public Property TotalWork As Integer?
    Public Property ActualWork As Integer?
    Public Property Status As Integer?
    Public Property Complete As Boolean?
    Public Property ReminderOverrideDefault As Boolean?
End Class

Public Class RDONoteItem
    Inherits RDOMail
End Class

Public Class RDOMeetingItem
    Inherits RDOMail
End Class

Public Class RDOContactItem
    Inherits RDOMail
    Public Property Gender As rdoGender?
    Public Property Birthday As Date?
    Public Property Anniversary As Date?
    Public Property FullName As String
    Public Property FirstName As String
    Public Property Initials As String
    Public Property LastName As String
    Public Property Title As String
    Public Property Suffix As String
    Public Property CallbackTelephoneNumber As String
    Public Property PrimaryTelephoneNumber As String
    Public Property HomeTelephoneNumber As String
    Public Property MobileTelephoneNumber As String
    Public Property CompanyName As String
    Public Property JobTitle As String
    Public Property OfficeLocation As String
    Public Property Department As String
    Public Property HomeAddress As String
    Public Property HomeAddressCountry As String
    Public Property HomeAddressStreet As String
    Public Property BusinessTelephoneNumber As String
    Public Property Business2TelephoneNumber As String
    Public Property BusinessFaxNumber As String
    Public Property Email1Address As String
    Public Property Email2Address As String
    Public Property Email3Address As String
    Public Property RadioTelephoneNumber As String
    Public Property CarTelephoneNumber As String
    Public Property OtherTelephoneNumber As String
    Public Property PagerNumber As String
    Public Property OtherFaxNumber As String
    Public Property HomeFaxNumber As String
    Public Property TelexNumber As String
    Public Property ISDNNumber As String
    Public Property AssistantTelephoneNumber As String
    Public Property Home2TelephoneNumber As String
    Public Property CustomerID As String
    Public Property Hobby As String
    Public Property MiddleName As String
    Public Property Language As String
    Public Property AssistantName As String
    Public Property Profession As String
    Public Property Spouse As String
    Public Property CompanyMainTelephoneNumber As String
    Public Property HomeAddressCity As String
    Public Property ManagerName As String
    Public Property NickName As String
    Public Property PersonalHomePage As String
    Public Property BusinessHomePage As String
    Public Property HomeAddressPostalCode As String
    Public Property HomeAddressState As String
    Public Property OtherAddressCity As String
    Public Property OtherAddressCountry As String
    Public Property OtherAddressPostalCode As String
    Public Property OtherAddressState As String
    Public Property OtherAddressStreet As String
    Public Property TTYTDDTelephoneNumber As String
    Public Property GovernmentIDNumber As String
    Public Property OrganizationalIDNumber As String
    Public Property BusinessAddressStreet As String
    Public Property BusinessAddressState As String
    Public Property BusinessAddressPostalCode As String
    Public Property BusinessAddressCity As String
    Public Property MailingAddressCountry As String
    Public Property MailingAddressCity As String
    Public Property MailingAddressStreet As String
    Public Property MailingAddressState As String
    Public Property MailingAddressPostalCode As String
    Public Property MailingAddressPostOfficeBox As String
End Class

Public Enum rdoBusyStatus
    olFree = 0
    olTentative = 1
    olBusy = 2
    olOutOfOffice = 3
End Enum

Public Enum rdoGender
    olUnspecified = 0
    olFemale = 1
    olMale = 2
End Enum
