''' <summary>The contact, appointment, journal, notes, task and meeting jobs.</summary>
Public Class ItemTests
    Inherits SavingRun

    ' findspr's fixed order of the contact record's segments.
    Private Shared ReadOnly ContactLabels As String() = Split("FolderPath Creationtime Subject FileUnder GivenName Initials Surname Title GenerationalAbbreviation CallbackPhoneNumber " &
        "PrimaryPhoneNumber HomePhoneNumber MobilePhoneNumber CompanyName JobTitle OfficeLocation DepartmentName PostalAddress Country Locality BusinessPhoneNumber1 " &
        "BusinessPhoneNumber2 BusinessFaxNumber EmailAddress1 EmailAddress2 EmailAddress3 radio_telephone_number car_telephone_number other_telephone_number " &
        "pager_telephone_number primary_fax_number home_fax_number telex_number isdn_number assistant_telephone_number home2_telephone_number customer_id " &
        "contact_hobbies home_address_street gender middle_name languages assistant_name profession spouse_name company_main_phone_number address_city " &
        "wedding_anniversary birthday manager_name nickname personal_home_page business_home_page home_address_country address_postal_code home_address_state " &
        "other_address_city other_address_country other_address_postal_code other_address_state other_address_street account ttytdd_phone_number " &
        "government_id_number organizational_id_number original_display_name business_street business_state business_postalcode business_city work_country " &
        "work_city work_street work_state work_postalcode work_postofficebox bodytype")

    ''' <summary>
    ''' Writes one contactsaving record in ContactLabels order, segments joined by &lt;br&gt;. Every
    ''' label not in values gets the text "label value", so each assert below can trace a saved
    ''' property back to the segment it came from: "FileUnder value", for example, has to end up in
    ''' FullName.
    ''' </summary>
    Private Sub WriteContact(gender As String)
        Dim values As New Dictionary(Of String, String) From {{"FolderPath", "\\Store\Contacts"}, {"Creationtime", "2024-01-02 08:00"}, {"gender", gender},
            {"wedding_anniversary", "2005-07-08"}, {"birthday", "1980-05-06"}, {"bodytype", "plain"}}
        Write("contactsaving.txt", String.Join("<br>", ContactLabels.Select(Function(label) label & ": " & values.GetValueOrDefault(label, label & " value"))))
    End Sub

    <Fact>
    Public Sub ContactSavesAFullRecord()
        Create()
        Write("body.txt", "notes")
        WriteContact("Female")
        Run("contact")
        Dim item As XElement = Assert.Single(Items("\\Store\Contacts"))
        Assert.Equal("IPM.Contact", item.<MessageClass>.Value)
        Assert.Equal("Subject value", item.<Subject>.Value)
        ' Several labels land in properties of another name: FileUnder in FullName, Surname in
        ' LastName, GenerationalAbbreviation in Suffix, primary_fax_number in OtherFaxNumber and
        ' work_postofficebox in MailingAddressPostOfficeBox.
        Assert.Equal("FileUnder value", item.<FullName>.Value)
        Assert.Equal("Surname value", item.<LastName>.Value)
        Assert.Equal("GenerationalAbbreviation value", item.<Suffix>.Value)
        Assert.Equal("PrimaryPhoneNumber value", item.<PrimaryTelephoneNumber>.Value)
        Assert.Equal("primary_fax_number value", item.<OtherFaxNumber>.Value)
        Assert.Equal("home_address_street value", item.<HomeAddressStreet>.Value)
        Assert.Equal("work_postofficebox value", item.<MailingAddressPostOfficeBox>.Value)
        Assert.Equal("EmailAddress3 value", item.<Email3Address>.Value)
        ' Date-only values are saved at midnight in the XML date form, and Creationtime is what
        ' fills SentOn.
        Assert.Equal("1980-05-06T00:00:00", item.<Birthday>.Value)
        Assert.Equal("2005-07-08T00:00:00", item.<Anniversary>.Value)
        Assert.Equal("2024-01-02T08:00:00", item.<SentOn>.Value)
        Assert.Equal("olFemale", item.<Gender>.Value)
        ' The body comes from body.txt and keeps a bare line feed after "notes", whereas the mail
        ' job saves CRLF line ends.
        Assert.Equal("notes" & vbLf, item.<Body>.Value)
    End Sub

    <Fact>
    Public Sub ContactGenderIsUnspecifiedOrMaleAndAShortRecordSavesNothing()
        Create()
        WriteContact("")
        Run("contact")
        WriteContact("M")
        Run("contact")
        ' An empty gender gave olUnspecified and "M" gave olMale, while this two-segment record is
        ' too short to save anything, so exactly two items are listed.
        Write("contactsaving.txt", "FolderPath: \\Store\Contacts<br>Subject: Short")
        Run("contact")
        Assert.Equal({"olUnspecified", "olMale"}, Items("\\Store\Contacts").Select(Function(item) item.<Gender>.Value))
    End Sub

    <Fact>
    Public Sub AppointmentSavesItsTimesAttachmentAndBusyStatus()
        Create()
        Write("attached.txt", "a")
        ' Each run appends one item, so saved(i) follows this order; "Away" is no known status and
        ' is saved as olBusy.
        For Each status As String In {"Free", "Tentative", "Busy", "Out of Office", "Away"}
            ' The missing second attachment is skipped while the first is kept, as the single
            ' Attachment below shows; StartTime also sets SentOn.
            Write("appointmentsaving.txt", "FolderPath: \\Store\Calendar", "SUBJECT: Talk", "Location: Room 1", "StartTime: 2024-02-03 09:00", "EndTime: 2024-02-03 10:00",
                  "Duration: 60", "Attachment: " & InFolder("attached.txt") & ";" & InFolder("missing.txt"), "BusyStatus: " & status)
            Run("appointment")
        Next
        Dim saved As List(Of XElement) = Items("\\Store\Calendar")
        Assert.Equal({"olFree", "olTentative", "olBusy", "olOutOfOffice", "olBusy"}, saved.Select(Function(item) item.<BusyStatus>.Value))
        Assert.Equal("IPM.Appointment", saved(0).<MessageClass>.Value)
        Assert.Equal("Talk", saved(0).<Subject>.Value)
        Assert.Equal("Room 1", saved(0).<Location>.Value)
        Assert.Equal("2024-02-03T09:00:00", saved(0).<Start>.Value)
        Assert.Equal("2024-02-03T09:00:00", saved(0).<SentOn>.Value)
        Assert.Equal("2024-02-03T10:00:00", saved(0).<End>.Value)
        Assert.Equal("60", saved(0).<Duration>.Value)
        Assert.Equal("attached.txt", Assert.Single(saved(0).<Attachment>).@FileName)
    End Sub

    <Fact>
    Public Sub JournalSavesAnEntry()
        Create()
        Write("a.txt", "a")
        Write("b.txt", "b")
        ' Here szTo goes into the recipient list (a Recipient element), while the meeting job puts
        ' szTo into To; Date sets SentOn apart from StartTime.
        Write("journalsaving.txt", "FolderPath: \\Store\Journal", "SUBJECT: Call", "Duration: 15", "StartTime: 2024-02-03 09:00", "SenderName: Ann",
              "Date: 2024-02-03 09:30", "szTo: bob@example.com", "Attachment: " & InFolder("a.txt") & ";" & InFolder("b.txt"))
        Run("journal")
        Dim item As XElement = Assert.Single(Items("\\Store\Journal"))
        Assert.Equal("IPM.Activity", item.<MessageClass>.Value)
        Assert.Equal("Call", item.<Subject>.Value)
        Assert.Equal("15", item.<Duration>.Value)
        Assert.Equal("2024-02-03T09:00:00", item.<Start>.Value)
        Assert.Equal("Ann", item.<SenderName>.Value)
        Assert.Equal("2024-02-03T09:30:00", item.<SentOn>.Value)
        Assert.Equal("bob@example.com", item.<Recipient>.Value)
        ' Attachments are saved in the order of the semicolon list.
        Assert.Equal({"a.txt", "b.txt"}, item.<Attachment>.Select(Function(attachment) attachment.@FileName))
    End Sub

    <Fact>
    Public Sub NotesSavesAStickyNoteAndNothingWithoutADate()
        Create()
        Write("body.txt", "milk")
        Write("notessaving.txt", "FolderPath: \\Store\Notes", "SUBJECT: Remember", "Date: 2024-02-03 09:00")
        Run("notes")
        ' A blank Date saves no item and makes Run's output name the Date field, which is why
        ' Single still finds only the first note.
        Write("notessaving.txt", "FolderPath: \\Store\Notes", "SUBJECT: Undated", "Date: ")
        Assert.Contains("Date", Run("notes"))
        Dim item As XElement = Assert.Single(Items("\\Store\Notes"))
        Assert.Equal("IPM.StickyNote", item.<MessageClass>.Value)
        Assert.Equal("Remember", item.<Subject>.Value)
        Assert.Equal("milk" & vbLf, item.<Body>.Value)
        Assert.Equal("2024-02-03T09:00:00", item.<SentOn>.Value)
        ' The one Date fills both SentOn and ReceivedTime.
        Assert.Equal("2024-02-03T09:00:00", item.<ReceivedTime>.Value)
    End Sub

    <Fact>
    Public Sub BodyTypeFillsTheBodyOfItsKind()
        Create()
        Write("body.txt", "text")
        ' bodytype picks the property that takes the body text: html gives HTMLBody, rtf RTFBody,
        ' plain Body; the runs append in this order.
        For Each type As String In {"html", "rtf", "plain"}
            Write("notessaving.txt", "FolderPath: \\Store\Notes", "Date: 2024-02-03", "bodytype: " & type)
            Run("notes")
        Next
        Dim saved As List(Of XElement) = Items("\\Store\Notes")
        Assert.Equal("text" & vbLf, saved(0).<HTMLBody>.Value)
        Assert.Equal("text" & vbLf, saved(1).<RTFBody>.Value)
        Assert.Equal("text" & vbLf, saved(2).<Body>.Value)
    End Sub

    <Fact>
    Public Sub TaskSavesItsDatesAndWork()
        Create()
        ' TotalEffort and ActualEffort become TotalWork and ActualWork, and StartDate also sets
        ' ReceivedTime.
        Write("tasksaving.txt", "FolderPath: \\Store\Tasks", "SUBJECT: Plan", "StartDate: 2024-02-03", "DueDate: 2024-02-05", "TotalEffort: 120", "ActualEffort: 30",
              "Status: 2", "IsComplete: yes")
        Run("task")
        Dim item As XElement = Assert.Single(Items("\\Store\Tasks"))
        Assert.Equal("IPM.Task", item.<MessageClass>.Value)
        Assert.Equal("Plan", item.<Subject>.Value)
        Assert.Equal("2024-02-03T00:00:00", item.<StartDate>.Value)
        Assert.Equal("2024-02-03T00:00:00", item.<ReceivedTime>.Value)
        Assert.Equal("2024-02-05T00:00:00", item.<DueDate>.Value)
        Assert.Equal("120", item.<TotalWork>.Value)
        Assert.Equal("30", item.<ActualWork>.Value)
        Assert.Equal("2", item.<Status>.Value)
        Assert.Equal("true", item.<Complete>.Value)
    End Sub

    <Fact>
    Public Sub TaskIsCompleteOnlyOnYesReceivedNowWithoutStartAndNotSavedWithBadEffort()
        Create()
        ' Only lowercase "yes" marks a task complete, so "Yes" saves false; with no StartDate,
        ' ReceivedTime is the time of the run, checked to lie within the last minute.
        Write("tasksaving.txt", "FolderPath: \\Store\Tasks", "SUBJECT: Open", "IsComplete: Yes")
        Run("task")
        ' An effort that is not a number stops the save, which leaves exactly one task.
        Write("tasksaving.txt", "FolderPath: \\Store\Tasks", "SUBJECT: Bad", "TotalEffort: lots")
        Run("task")
        Dim item As XElement = Assert.Single(Items("\\Store\Tasks"))
        Assert.Equal("false", item.<Complete>.Value)
        Assert.InRange(Date.Parse(item.<ReceivedTime>.Value), Now.AddMinutes(-1), Now)
    End Sub

    <Fact>
    Public Sub MeetingSavesARequestAndNothingWithoutADate()
        Create()
        Write("attached.txt", "a")
        ' SenderName fills both SenderName and SentOnBehalfOfName, but SenderEmailAddress fills
        ' only SentOnBehalfOfEmailAddress, so no SenderEmailAddress element is saved.
        Write("meetingsaving.txt", "FolderPath: \\Store\Inbox", "SUBJECT: Review", "szTo: to@example.com", "szCC: cc@example.com", "szBCC: bcc@example.com", "SenderName: Ann",
              "SenderEmailAddress: ann@example.com", "Date: 2024-02-03 09:00", "Attachment: " & InFolder("attached.txt") & ";" & InFolder("missing.txt"))
        Run("meeting")
        ' Without a Date the meeting is not saved.
        Write("meetingsaving.txt", "FolderPath: \\Store\Inbox", "SUBJECT: Undated")
        Run("meeting")
        Dim item As XElement = Assert.Single(Items("\\Store\Inbox"))
        Assert.Equal("IPM.Schedule.Meeting.Request", item.<MessageClass>.Value)
        Assert.Equal("Review", item.<Subject>.Value)
        Assert.Equal("to@example.com", item.<To>.Value)
        Assert.Equal("cc@example.com", item.<CC>.Value)
        Assert.Equal("bcc@example.com", item.<BCC>.Value)
        Assert.Equal("Ann", item.<SenderName>.Value)
        Assert.Equal("Ann", item.<SentOnBehalfOfName>.Value)
        Assert.Equal("ann@example.com", item.<SentOnBehalfOfEmailAddress>.Value)
        Assert.Empty(item.<SenderEmailAddress>)
        Assert.Equal("2024-02-03T09:00:00", item.<SentOn>.Value)
        Assert.Equal("attached.txt", Assert.Single(item.<Attachment>).@FileName)
    End Sub
End Class
