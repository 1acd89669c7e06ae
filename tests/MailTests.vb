''' <summary>The mail and import jobs.</summary>
Public Class MailTests
    Inherits SavingRun

    <Fact>
    Public Sub MailSavesOneSentMessage()
        Create()
        ' Written with a bare LF and no trailing newline, yet the saved HTMLBody has CRLF after
        ' each line: the mail job rewrites the line ends, and the CR survives the store only as a
        ' character reference.
        File.WriteAllText(InFolder("body.txt"), "first" & vbLf & "second")
        Write("attached.txt", "attached")
        Write("mailsaving.txt", "FolderPath: \\Store\Deleted Items", "SUBJECT: Hello", "TO: to@example.com", "CC: cc@example.com", "BCC: bcc@example.com", "TYPE: html",
              "ATTA: " & InFolder("attached.txt") & ";" & InFolder("missing.txt"), "DATE: 2024-01-02 10:30:00", "Flag: Unread", "BODYPATH: " & InFolder("body.txt"))
        Run("mail")
        ' The space in the folder path becomes a hyphen in the stored folder name.
        Dim item As XElement = Assert.Single(Items("\\Store\Deleted-Items"))
        Assert.Equal("Hello", item.<Subject>.Value)
        ' TO goes into the recipient list, while CC and BCC set their own properties.
        Assert.Equal("to@example.com", item.<Recipient>.Value)
        Assert.Equal("cc@example.com", item.<CC>.Value)
        Assert.Equal("bcc@example.com", item.<BCC>.Value)
        Assert.Equal("first" & vbCrLf & "second" & vbCrLf, item.<HTMLBody>.Value)
        Dim attachment As XElement = Assert.Single(item.<Attachment>)
        Assert.Equal("attached.txt", attachment.@FileName)
        ' The attachment holds the base64 of the file as written, trailing line feed included.
        Assert.Equal("attached" & vbLf, Text.Encoding.UTF8.GetString(Convert.FromBase64String(attachment.Value)))
        Assert.Equal("2024-01-02T10:30:00", item.<SentOn>.Value)
        Assert.Equal("true", item.<UnRead>.Value)
        Assert.Equal("true", item.<Sent>.Value)
    End Sub

    <Fact>
    Public Sub MailFillsTheBodyOfItsTypeFallsBackToNowAndImportsTheSender()
        Create()
        Write("body.txt", "text")
        File.WriteAllText(InFolder("sent.eml"), "From: Ann Sender <ann@example.com>" & vbCrLf & "Subject: Imported" & vbCrLf & vbCrLf & "eml body")
        ' txt and any unknown type fill Body and rtf fills RTFBody; a DATE that does not parse
        ' falls back to the time of the run.
        For Each type As String In {"txt", "rtf", "other"}
            Write("mailsaving.txt", "FolderPath: \\Store\Inbox", "SUBJECT: Mine", "TYPE: " & type, "DATE: not a date", "PATH: " & InFolder("sent.eml"), "BODYPATH: " & InFolder("body.txt"))
            Run("mail")
        Next
        Dim saved As List(Of XElement) = Items("\\Store\Inbox")
        Assert.Equal("text" & vbCrLf, saved(0).<Body>.Value)
        Assert.Equal("text" & vbCrLf, saved(1).<RTFBody>.Value)
        Assert.Equal("text" & vbCrLf, saved(2).<Body>.Value)
        Assert.InRange(Date.Parse(saved(0).<SentOn>.Value), Now.AddMinutes(-1), Now)
        ' The .eml named by PATH supplies the sender's name and address, but the record's SUBJECT
        ' wins over the imported "Imported".
        Assert.Equal("Ann Sender", saved(0).<SenderName>.Value)
        Assert.Equal("ann@example.com", saved(0).<SenderEmailAddress>.Value)
        Assert.Equal("Mine", saved(0).<Subject>.Value)
    End Sub

    <Fact>
    Public Sub ImportBringsTheMsgFileIntoARead()
        Create()
        Write("mailsaving.txt", "FolderPath: \\Store\Inbox", "SUBJECT: Mine", "Flag: Seen", "File: " & Path.Combine(AppContext.BaseDirectory, "imported.msg"))
        Run("import")
        Dim item As XElement = Assert.Single(Items("\\Store\Inbox"))
        Assert.Equal("Mine", item.<Subject>.Value)
        Assert.Equal("Imported body", item.<Body>.Value.Trim())
        Assert.Equal("Dora Sender", item.<SenderName>.Value)
        Assert.Equal("dora@example.com", item.<SenderEmailAddress>.Value)
        ' Flag Seen saves UnRead as false; body, sender and address come from imported.msg beside
        ' the test binaries.
        Assert.Equal("false", item.<UnRead>.Value)
    End Sub

    <Fact>
    Public Sub ImportOfAMissingFileSavesTheSubjectInAFolderOfItsType()
        Create()
        ' A file that is not there still saves an item holding only the subject, in a folder made
        ' with the journal type 11.
        Write("mailsaving.txt", "FolderPath: \\Store\Log", "SUBJECT: Only", "File: " & InFolder("missing.msg"), "tempFolderType: journal")
        Run("import")
        Assert.Equal("11", StoreFolder("\\Store\Log").@type)
        Dim item As XElement = Assert.Single(Items("\\Store\Log"))
        Assert.Equal("Only", item.<Subject>.Value)
        Assert.Empty(item.<Body>)
    End Sub
End Class
