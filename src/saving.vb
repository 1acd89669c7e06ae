' Recreates mailbox content through Redemption's RDO session. Main takes the last command-line
' word and runs one reader. The reader loads label-prefixed values from a fixed text file in the
' startup folder, plus body.txt for the item text, and hands them to a matching save routine. Each
' save routine opens its own session and looks the folder up by path. When that lookup throws, it
' calls createfolder and looks again, then adds and saves one item. The module fields carry state
' between these steps, and the create command builds stores and folders from saving.txt instead.
Imports Redemption
Imports System.IO

Module saving
    ''' <summary>
    ''' Declared without a type, so it is a late-bound Object. Main assigns it first. createfolder
    ''' and createstore each replace it with a new session before logging on, so no earlier session
    ''' is reused by them.
    ''' </summary>
    Dim rdoSession
    ''' <summary>
    ''' All three are Strings. tempFolderType is set by the readers and used by createfolder when it
    ''' gets an empty type. messageFlag is set by mail and import and read by emailsaving and
    ''' ImportMsg. MailBoxName is the running path that createfolder extends part by part and that
    ''' createstore sets to a new store root.
    ''' </summary>
    Dim MailBoxName, tempFolderType, messageFlag As String

    Sub Main()

        Try
            ' This only checks that the Redemption session class can be created. If it cannot, the
            ' message box appears and execution still goes on to the dispatch below.
            rdoSession = New RDOSession
        Catch ex As Exception
            MsgBox("Redemption.dll File is not register. Please Register Now....")
        End Try

        Dim temp As String = ""
        ' Command() gives the arguments without the program name. After the loop, temp holds only
        ' the last space-separated word, so arguments 'extra mail' select mail. An empty command
        ' line splits into one empty string, which reaches the final Else.
        Dim s As String() = Split(Command(), " ")
        tempFolderType = ""

        Dim i As Integer
        For i = 0 To UBound(s)
            temp = s(i)
        Next


        ' Each word runs one reader, and every reader takes its inputs from fixed files in the
        ' startup folder rather than from the command line. Any word not listed, including an
        ' empty one, runs folder, which only makes sure the folder named in mailsaving.txt exists.
        If temp = "create" Then
            create()
        ElseIf temp = "mail" Then
            mail()
        ElseIf temp = "import" Then
            import()
        ElseIf temp = "contact" Then
            contact()
        ElseIf temp = "appointment" Then
            appointment()
        ElseIf temp = "journal" Then
            journal()
        ElseIf temp = "notes" Then
            notes()
        ElseIf temp = "task" Then
            task()
        ElseIf temp = "meeting" Then
            meeting()
        ElseIf temp = "folder" Then
            folder()
        Else
            folder()
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the folder named by the FolderPath: line of mailsaving.txt exists, and adds no
    ''' item. When the lookup succeeds nothing changes; when it throws, createfolder builds the path
    ''' using the file's tempFolderType. The result is 'save' even when the file, the session or the
    ''' creation fails, because each step's exceptions are caught and ignored.
    ''' </summary>
    Public Function folder()
        Dim filename As String
        Dim value As String
        Dim folderpath As String = ""
        ' This local hides the module field of the same name. The type read here therefore reaches
        ' createfolder only through the explicit argument on the catch path below, and the module
        ' field is left as it was.
        Dim tempFolderType As String
        Try
            ' Paths are built from the executable's folder, not the current directory. The same
            ' holds for every settings and body file in this module.
            filename = System.Windows.Forms.Application.StartupPath() & "\mailsaving.txt"


            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                ' Peek returns -1 only at end of file, so every line is read, including empty
                ' ones, which simply match no label.
                Do While objReader1.Peek() <> -1
                    value = objReader1.ReadLine()
                    ' Fixed-length label test: 'FolderPath:' is 11 characters, so the line
                    ' 'FolderPath:  \\Store\Inbox' yields '\\Store\Inbox' after Trim. If the file
                    ' has several FolderPath lines, the last one read wins.
                    If Left(value, 11) = "FolderPath:" Then
                        folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + 11))
                    ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                        tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                    End If
                Loop
                objReader1.Close()
            End If

        Catch ex As Exception
        End Try


        Try
            Dim rdoFolder As RDOFolder
            Dim mySessionApp As RDOSession
            ' A session separate from the module rdoSession. It is logged off only inside the
            ' branch where logon reports success.
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Try
                    ' A throwing GetFolderFromPath is the only signal that the path is missing.
                    ' After createfolder runs, the second lookup has to succeed or the outer Catch
                    ' discards the error.
                    rdoFolder = mySessionApp.GetFolderFromPath(folderpath)
                Catch ex As Exception
                    createfolder(folderpath, tempFolderType)
                    rdoFolder = mySessionApp.GetFolderFromPath(folderpath)
                End Try
                mySessionApp.Logoff()
            End If
        Catch ex As Exception

        End Try

        Return "save"

    End Function

    ''' <summary>
    ''' Reads body.txt as the whole item text and journalsaving.txt as one label per line, then
    ''' calls JournalSave. There is no local tempFolderType here, so a tempFolderType: line sets the
    ''' module field. createfolder falls back to that field when JournalSave passes it an empty
    ''' type.
    ''' </summary>
    Public Function journal()
        Dim filename As String
        Dim value As String
        Dim attachment As String
        Dim body As String
        Dim bodyformat As String
        Dim emailSenderName As String
        Dim emailSenderEmailAddress As String
        Dim emaildate As String
        Dim folderpath As String
        Dim Subject As String
        Dim JournalEntryType, StartTime As String
        Dim Duration As String
        Dim szTo As String
        Try
            filename = System.Windows.Forms.Application.StartupPath() & "\body.txt"


            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                ' ReadToEnd keeps the file exactly, line breaks included. If body.txt is absent,
                ' body stays unassigned and JournalSave receives Nothing for the text.
                body = objReader1.ReadToEnd()
                objReader1.Close()
            End If
        Catch ex As Exception
        End Try

        Try
            filename = System.Windows.Forms.Application.StartupPath() & "\journalsaving.txt"


            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                Do While objReader1.Peek() <> -1
                    value = objReader1.ReadLine()
                    ' Each line is tested against the labels in order, and only the first label it
                    ' starts with is used. The value is the text after the label, trimmed. A later
                    ' line with the same label overwrites the earlier value, and lines with no
                    ' known label are ignored.
                    If Left(value, Len("FolderPath:")) = "FolderPath:" Then
                        folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + Len("FolderPath:")))
                    ElseIf Left(value, Len("SUBJECT:")) = "SUBJECT:" Then
                        Subject = Trim(Mid(value, InStr(value, "SUBJECT:") + Len("SUBJECT:")))
                    ElseIf Left(value, Len("SenderName:")) = "SenderName:" Then
                        emailSenderName = Trim(Mid(value, InStr(value, "SenderName:") + Len("SenderName:")))

                    ElseIf Left(value, Len("SenderEmailAddress:")) = "SenderEmailAddress:" Then
                        emailSenderEmailAddress = Trim(Mid(value, InStr(value, "SenderEmailAddress:") + Len("SenderEmailAddress:")))

                    ElseIf Left(value, Len("Date:")) = "Date:" Then
                        emaildate = Trim(Mid(value, InStr(value, "Date:") + Len("Date:")))
                    ElseIf Left(value, Len("bodytype:")) = "bodytype:" Then
                        bodyformat = Trim(Mid(value, InStr(value, "bodytype:") + Len("bodytype:")))
                    ElseIf Left(value, Len("Attachment:")) = "Attachment:" Then
                        attachment = Trim(Mid(value, InStr(value, "Attachment:") + Len("Attachment:")))
                    ElseIf Left(value, Len("szTo:")) = "szTo:" Then
                        szTo = Trim(Mid(value, InStr(value, "szTo:") + Len("szTo:")))

                    ElseIf Left(value, Len("Duration:")) = "Duration:" Then
                        Duration = Trim(Mid(value, InStr(value, "Duration:") + Len("Duration:")))
                    ElseIf Left(value, Len("JournalEntryType:")) = "JournalEntryType:" Then
                        JournalEntryType = Trim(Mid(value, InStr(value, "JournalEntryType:") + Len("JournalEntryType:")))
                    ElseIf Left(value, Len("StartTime:")) = "StartTime:" Then
                        StartTime = Trim(Mid(value, InStr(value, "StartTime:") + Len("StartTime:")))
                    ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                        tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                    End If

                Loop
                objReader1.Close()

            End If
        Catch ex As Exception
            ' Only errors from reading journalsaving.txt are shown here. The save below still runs
            ' with whatever values were read before the failure.
            MsgBox(ex.Message)
        End Try
        ' Every occurrence of 'Deleted Items' in the path is rewritten, so '\\Store\Deleted
        ' Items\Old' becomes '\\Store\Deleted-Items\Old'. The lookup and any folder creation in
        ' JournalSave both use the hyphenated name.
        folderpath = Replace(folderpath, "Deleted Items", "Deleted-Items")
        JournalSave(folderpath, Subject, emailSenderName, emailSenderEmailAddress, emaildate, bodyformat, body, attachment, szTo, Duration, JournalEntryType, StartTime)

    End Function
    ''' <summary>
    ''' Creates one journal entry from string values, and an empty string leaves the matching
    ''' property unset. Duration goes through CInt, and StartTime and SentDate go through CDate. A
    ''' value that does not convert throws before Save, so the catch shows its message and no item
    ''' is stored.
    ''' </summary>
    Public Function JournalSave(ByVal MailboxFolderPath As String, _
                       ByVal Subject As String, _
                       ByVal SenderName As String, _
                       ByVal SenderEmailAddress As String, _
                       ByVal SentDate As String, _
                       ByVal bodytype As String, _
                       ByVal bodydata As String, _
                       ByVal attachment As String, _
                       ByVal szTo As String, _
                       ByVal Duration As String, _
                       ByVal JournalEntryType As String, _
                       ByVal StartTime As String)

        Try
            Dim rdoFolder As RDOFolder
            Dim mySessionApp As RDOSession
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Dim strAttach As String
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    ' An empty type makes createfolder use the module tempFolderType that journal
                    ' read from its file.
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)

                End Try
                ' The item is built only when the folder's ToString gives non-empty text.
                ' Otherwise the routine ends with nothing saved and no message.
                If rdoFolder.ToString <> "" Then
                    Dim item1 As RDOJournalItem
                    ' The new item is held as RDOJournalItem, and every property set below is set
                    ' through that type.
                    item1 = rdoFolder.Items.Add(4)
                    If Subject <> "" Then
                        item1.Subject = Subject
                    End If

                    If Duration <> "" Then
                        item1.Duration = CInt(Duration)
                    End If
                    If StartTime <> "" Then
                        item1.Start = CDate(StartTime)
                    End If
                    If SenderName <> "" Then
                        item1.SenderName = SenderName
                    End If
                    If SentDate <> "" Then
                        item1.SentOn = CDate(SentDate)
                    End If


                    If szTo <> "" Then
                        ' szTo is passed as one string in a single Recipients.Add call, whatever
                        ' it contains.
                        item1.Recipients.Add(szTo)
                    End If

                    ' The body format choice repeated in every save routine: 'html' fills
                    ' HTMLBody, 'rtf' fills RTFBody, and any other value, including empty, stores
                    ' plain Body.
                    If bodytype = "html" Then
                        item1.HTMLBody = bodydata
                    ElseIf bodytype = "rtf" Then
                        item1.RTFBody = bodydata
                    Else
                        item1.Body = bodydata
                    End If


                    Dim strAttachmentsToAdd As String
                    Dim lngPos, lngLastPos, lngStrLen As Integer
                    lngLastPos = 1
                    strAttachmentsToAdd = attachment
                    If strAttachmentsToAdd <> "" Then
                        lngStrLen = Len(strAttachmentsToAdd)

                        ' Splits the semicolon list by hand. For 'a.txt;b.txt' (length 11), InStr
                        ' finds ';' at 6, so 'a.txt' is added and the start moves to 7. The next
                        ' search returns 0, so Mid from 7 gives 'b.txt' and the start becomes 11,
                        ' ending the loop. Names are added here without a File.Exists check, so a
                        ' missing file throws and the entry is not saved.
                        Do While lngLastPos < lngStrLen
                            lngPos = InStr(lngLastPos, strAttachmentsToAdd, ";")

                            If lngPos <> 0 Then
                                strAttach = Mid(strAttachmentsToAdd, lngLastPos, lngPos - lngLastPos)
                                lngLastPos = lngPos + 1
                                item1.Attachments.Add(strAttach)
                            Else
                                strAttach = Mid(strAttachmentsToAdd, lngLastPos)
                                lngLastPos = lngStrLen
                                item1.Attachments.Add(strAttach)
                            End If
                        Loop
                    End If
                    ' Every saved journal entry is marked unread. Save is the call that stores the
                    ' item, so an exception anywhere above it means nothing is stored.
                    item1.UnRead = True
                    item1.Save()
                    item1 = Nothing
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads body.txt and notessaving.txt, rewrites the folder path and calls NotesSave. Missing
    ''' files leave the values at their empty-string defaults. Any exception is written to the
    ''' console, and the method still returns an empty string.
    ''' </summary>
    Public Function notes()
        Dim filename As String
        Dim value As String
        Dim body As String
        Dim bodyformat As String
        Dim emaildate As String
        Dim folderpath As String = ""
        Dim Subject As String = ""
        bodyformat = ""
        emaildate = ""
        body = ""

        Try
            filename = System.Windows.Forms.Application.StartupPath() & "\body.txt"
            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                body = objReader1.ReadToEnd()
                objReader1.Close()
            End If

            filename = System.Windows.Forms.Application.StartupPath() & "\notessaving.txt"

            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                Do While objReader1.Peek() <> -1
                    value = objReader1.ReadLine()
                    If Left(value, Len("FolderPath:")) = "FolderPath:" Then
                        folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + Len("FolderPath:")))
                    ElseIf Left(value, Len("SUBJECT:")) = "SUBJECT:" Then
                        Subject = Trim(Mid(value, InStr(value, "SUBJECT:") + Len("SUBJECT:")))
                    ElseIf Left(value, Len("Date:")) = "Date:" Then
                        emaildate = Trim(Mid(value, InStr(value, "Date:") + Len("Date:")))
                    ElseIf Left(value, Len("bodytype:")) = "bodytype:" Then
                        bodyformat = Trim(Mid(value, InStr(value, "bodytype:") + Len("bodytype:")))
                    ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                        tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                    End If

                Loop
                objReader1.Close()

            End If

            ' Same "Deleted Items" rewrite as in journal.
            folderpath = Replace(folderpath, "Deleted Items", "Deleted-Items")
            NotesSave(folderpath, Subject, emaildate, bodyformat, body)

        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return ""

    End Function
    ''' <summary>
    ''' Adds one item of message class IPM.StickyNote, held as RDONoteItem. SentOn and ReceivedTime
    ''' are both set from SentDate with no empty check. The note is therefore saved only when
    ''' notessaving.txt gives a Date: value that CDate accepts. Otherwise the conversion throws, the
    ''' message goes to the console and Save is never reached.
    ''' </summary>
    Public Function NotesSave(ByVal MailboxFolderPath As String, _
                       ByVal Subject As String, _
                       ByVal SentDate As String, _
                       ByVal bodytype As String, _
                       ByVal bodydata As String)

        Try
            Dim rdoFolder As RDOFolder
            Dim mySessionApp As RDOSession
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)

                End Try
                If rdoFolder.ToString <> "" Then
                    Dim item1 As RDONoteItem
                    ' This routine passes a message class string to Items.Add, where the journal,
                    ' task, contact and appointment routines pass a number.
                    item1 = rdoFolder.Items.Add("IPM.StickyNote")
                    If Subject <> "" Then
                        item1.Subject = Subject
                    End If

                    ' Subject is set only when non-empty, and the body text always goes into
                    ' exactly one of the three body properties.
                    If bodytype = "html" Then
                        item1.HTMLBody = bodydata
                    ElseIf bodytype = "rtf" Then
                        item1.RTFBody = bodydata
                    Else
                        item1.Body = bodydata
                    End If

                    item1.SentOn = CDate(SentDate)
                    item1.ReceivedTime = CDate(SentDate)

                    item1.UnRead = True
                    item1.Save()
                    item1 = Nothing
                End If
            End If

        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return ""

    End Function
    ''' <summary>
    ''' Same two-file read as notes, using meetingsaving.txt, followed by MeetingSave. Every value
    ''' starts as an empty string, so a label missing from the file arrives as empty rather than
    ''' Nothing.
    ''' </summary>
    Public Function meeting()
        Try
            Dim filename As String
            Dim value As String
            Dim attachment As String
            Dim body As String = ""
            Dim bodyformat As String
            Dim emailSenderName As String = ""
            Dim emailSenderEmailAddress As String = ""
            Dim scDate As String = ""
            Dim folderpath As String = ""
            Dim Subject As String = ""
            Dim szTo As String = ""
            Dim szCC As String = ""
            Dim szBCC As String = ""

            attachment = ""
            bodyformat = ""
            body = ""
            filename = System.Windows.Forms.Application.StartupPath() & "\body.txt"

            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                body = objReader1.ReadToEnd()
                objReader1.Close()
            End If
            filename = System.Windows.Forms.Application.StartupPath() & "\meetingsaving.txt"

            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                Do While objReader1.Peek() <> -1
                    value = objReader1.ReadLine()
                    If Left(value, Len("FolderPath:")) = "FolderPath:" Then
                        folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + Len("FolderPath:")))
                    ElseIf Left(value, Len("SUBJECT:")) = "SUBJECT:" Then
                        Subject = Trim(Mid(value, InStr(value, "SUBJECT:") + Len("SUBJECT:")))
                    ElseIf Left(value, Len("SenderName:")) = "SenderName:" Then
                        emailSenderName = Trim(Mid(value, InStr(value, "SenderName:") + Len("SenderName:")))
                    ElseIf Left(value, Len("Date:")) = "Date:" Then
                        scDate = Trim(Mid(value, InStr(value, "Date:") + Len("Date:")))
                    ElseIf Left(value, Len("szTo:")) = "szTo:" Then
                        szTo = Trim(Mid(value, InStr(value, "szTo:") + Len("szTo:")))
                    ElseIf Left(value, Len("szCC:")) = "szCC:" Then
                        szCC = Trim(Mid(value, InStr(value, "szCC:") + Len("szCC:")))
                    ElseIf Left(value, Len("szBCC:")) = "szBCC:" Then
                        szBCC = Trim(Mid(value, InStr(value, "szBCC:") + Len("szBCC:")))
                    ElseIf Left(value, Len("Attachment:")) = "Attachment:" Then
                        attachment = Trim(Mid(value, InStr(value, "Attachment:") + Len("Attachment:")))
                    ElseIf Left(value, Len("bodytype:")) = "bodytype:" Then
                        bodyformat = Trim(Mid(value, InStr(value, "bodytype:") + Len("bodytype:")))
                    ElseIf Left(value, Len("SenderEmailAddress:")) = "SenderEmailAddress:" Then
                        emailSenderEmailAddress = Trim(Mid(value, InStr(value, "SenderEmailAddress:") + Len("SenderEmailAddress:")))


                    ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                        tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                    End If
                Loop
                objReader1.Close()

            End If

            ' Same "Deleted Items" rewrite as in journal.
            folderpath = Replace(folderpath, "Deleted Items", "Deleted-Items")
            MeetingSave(folderpath, Subject, emailSenderName, scDate, szTo, szCC, szBCC, attachment, bodyformat, body, emailSenderEmailAddress)
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Builds an item with message class IPM.Schedule.Meeting.Request, held as RDOMeetingItem. To,
    ''' CC and BCC are assigned even when empty, while subject and sender fields are set only when
    ''' given. The sender name goes into both SenderName and SentOnBehalfOfName.
    ''' </summary>
    Public Function MeetingSave(ByVal MailboxFolderPath As String, _
                               ByVal Subject As String, _
                               ByVal SenderName As String, _
                               ByVal scDate As String, _
                               ByVal szTo As String, _
                               ByVal szCC As String, _
                               ByVal szBCC As String, _
                               ByVal attachment As String, _
                               ByVal bodytype As String, _
                               ByVal bodydata As String, _
                               ByVal SenderEmailAddress As String)

        Try
            Dim strAttach As String
            Dim lngPos
            Dim lngStrLen, index As Integer
            Dim mySessionApp As RDOSession
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Dim myMeetingItem As RDOMeetingItem
                Dim rdoFolder As RDOFolder
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                End Try
                If rdoFolder.ToString <> "" Then
                    myMeetingItem = rdoFolder.Items.Add("IPM.Schedule.Meeting.Request")
                    If Subject <> "" Then
                        myMeetingItem.Subject = Subject
                        myMeetingItem.ConversationTopic = Subject
                    End If
                    ' Assigned without a check, so an empty value from the file is written as an
                    ' empty string.
                    myMeetingItem.To = szTo
                    myMeetingItem.CC = szCC
                    myMeetingItem.BCC = szBCC

                    If SenderName <> "" Then
                        myMeetingItem.SenderName = SenderName
                        myMeetingItem.SentOnBehalfOfName = SenderName
                    End If
                    If SenderEmailAddress <> "" Then
                        myMeetingItem.SentOnBehalfOfEmailAddress = SenderEmailAddress
                    End If
                    If bodytype = "html" Then
                        myMeetingItem.HTMLBody = bodydata
                    ElseIf bodytype = "rtf" Then
                        myMeetingItem.RTFBody = bodydata
                    Else
                        myMeetingItem.Body = bodydata
                    End If

                    Dim strAttachmentsToAdd As String
                    strAttachmentsToAdd = attachment
                    ' Same semicolon split as in JournalSave, but each piece is added only if
                    ' File.Exists finds it. A missing attachment is skipped rather than stopping
                    ' the save.
                    If strAttachmentsToAdd <> "" Then
                        lngStrLen = Len(strAttachmentsToAdd)
                        index = 1
                        Do While index < lngStrLen
                            lngPos = InStr(index, strAttachmentsToAdd, ";")
                            If lngPos <> 0 Then
                                strAttach = Mid(strAttachmentsToAdd, index, lngPos - index)
                                index = lngPos + 1
                                If File.Exists(strAttach) Then
                                    myMeetingItem.Attachments.Add(strAttach)
                                End If
                            Else
                                strAttach = Mid(strAttachmentsToAdd, index)
                                index = lngStrLen
                                If File.Exists(strAttach) Then
                                    myMeetingItem.Attachments.Add(strAttach)
                                End If
                            End If
                        Loop
                    End If
                    ' The Date: value is required here. An empty or unparseable value makes CDate
                    ' throw, the catch writes the message and the item is not saved. Sent and
                    ' received times get the same value.
                    myMeetingItem.SentOn = CDate(scDate)
                    myMeetingItem.ReceivedTime = CDate(scDate)
                    myMeetingItem.UnRead = True
                    myMeetingItem.Save()
                    myMeetingItem = Nothing
                End If
            End If
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return ""


    End Function

    ''' <summary>
    ''' Reads tasksaving.txt through a nested If chain. Each line still takes only the first label
    ''' it starts with, so the nesting gives the same result as one flat ElseIf chain. The PATH:
    ''' value is read into emailFromPath and passed on to TasksSave.
    ''' </summary>
    Public Function task()
        Try
            Dim body, value, filename As String
            Dim attachment As String = ""
            Dim bodyformat As String = ""
            Dim emailFromPath As String = ""
            Dim emailSenderName As String = ""
            Dim folderpath As String = ""
            Dim Subject As String = ""
            Dim StartDate As String = ""
            Dim DueDate As String = ""
            Dim itemStatus As String = ""
            Dim IsComplete As String = ""
            Dim ActualEffort As String = ""
            Dim TotalEffort As String = ""
            Dim Duration As String = ""
            body = ""
            filename = System.Windows.Forms.Application.StartupPath() & "\body.txt"

            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                body = objReader1.ReadToEnd()
                objReader1.Close()
            End If
            filename = System.Windows.Forms.Application.StartupPath() & "\tasksaving.txt"
            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                Do While objReader1.Peek() <> -1
                    value = objReader1.ReadLine()
                    If Left(value, Len("FolderPath:")) = "FolderPath:" Then
                        folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + Len("FolderPath:")))
                    ElseIf Left(value, Len("SUBJECT:")) = "SUBJECT:" Then
                        Subject = Trim(Mid(value, InStr(value, "SUBJECT:") + Len("SUBJECT:")))
                    ElseIf Left(value, Len("SenderName:")) = "SenderName:" Then
                        emailSenderName = Trim(Mid(value, InStr(value, "SenderName:") + Len("SenderName:")))
                    ElseIf Left(value, Len("StartDate:")) = "StartDate:" Then
                        StartDate = Trim(Mid(value, InStr(value, "StartDate:") + Len("StartDate:")))
                    ElseIf Left(value, Len("DueDate:")) = "DueDate:" Then
                        DueDate = Trim(Mid(value, InStr(value, "DueDate:") + Len("DueDate:")))
                    Else
                        If Left(value, Len("Duration:")) = "Duration:" Then
                            Duration = Trim(Mid(value, InStr(value, "Duration:") + Len("Duration:")))
                        ElseIf Left(value, Len("Status:")) = "Status:" Then
                            itemStatus = Trim(Mid(value, InStr(value, "Status:") + Len("Status:")))
                        ElseIf Left(value, Len("ActualEffort:")) = "ActualEffort:" Then
                            ActualEffort = Trim(Mid(value, InStr(value, "ActualEffort:") + Len("ActualEffort:")))
                        ElseIf Left(value, Len("TotalEffort:")) = "TotalEffort:" Then
                            TotalEffort = Trim(Mid(value, InStr(value, "TotalEffort:") + Len("TotalEffort:")))
                        ElseIf Left(value, Len("IsComplete:")) = "IsComplete:" Then
                            IsComplete = Trim(Mid(value, InStr(value, "IsComplete:") + Len("IsComplete:")))
                        ElseIf Left(value, Len("Attachment:")) = "Attachment:" Then
                            attachment = Trim(Mid(value, InStr(value, "Attachment:") + Len("Attachment:")))
                        ElseIf Left(value, Len("bodytype:")) = "bodytype:" Then
                            bodyformat = Trim(Mid(value, InStr(value, "bodytype:") + Len("bodytype:")))
                        ElseIf Left(value, Len("PATH:")) = "PATH:" Then
                            emailFromPath = Trim(Mid(value, InStr(value, "PATH:") + Len("PATH:")))
                        ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                            tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                        End If
                    End If

                Loop
                objReader1.Close()
            End If

            ' Same "Deleted Items" rewrite as in journal.
            folderpath = Replace(folderpath, "Deleted Items", "Deleted-Items")
            TasksSave(folderpath, Subject, emailSenderName, StartDate, DueDate, itemStatus, ActualEffort, TotalEffort, IsComplete, attachment, bodyformat, body, emailFromPath)
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return ""

    End Function



    ''' <summary>
    ''' Creates a task held as RDOTaskItem. Subject also fills ConversationTopic, and the effort and
    ''' Status values go through CInt. Complete is True only when IsComplete equals 'yes'; any other
    ''' value, including empty, sets it to False.
    ''' </summary>
    Public Function TasksSave(ByVal MailboxFolderPath As String, _
                           ByVal Subject As String, _
                           ByVal SenderName As String, _
                           ByVal StartDate As String, _
                           ByVal DueDate As String, _
                           ByVal Status As String, _
                           ByVal ActualEffort As String, _
                           ByVal TotalEffort As String, _
                           ByVal IsComplete As String, _
                           ByVal attachment As String, _
                           ByVal bodytype As String, _
                           ByVal bodydata As String, _
                           ByVal emailFromPath As String)

        ' Any failure, including a value that does not convert, writes its message, and the task
        ' is not saved.
        Try
            Dim rdoFolder As RDOFolder
            Dim mySessionApp As RDOSession
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)

                End Try
                If rdoFolder.ToString <> "" Then
                    Dim item1 As RDOTaskItem

                    item1 = rdoFolder.Items.Add(3)
                    If Subject <> "" Then
                        item1.Subject = Subject
                        item1.ConversationTopic = Subject
                    End If

                    If SenderName <> "" Then
                        item1.SenderName = SenderName
                    End If
                    If StartDate <> "" Then
                        item1.StartDate = CDate(StartDate)
                        ' A start date sets both StartDate and ReceivedTime, so the item's
                        ' received time matches the task start.
                        item1.ReceivedTime = CDate(StartDate)
                    Else

                        ' Fallback that keeps ReceivedTime always set; StartDate itself stays
                        ' unset in this branch.
                        item1.ReceivedTime = Now()
                    End If
                    ' Set on every task, whether or not the file had any reminder-related line.
                    item1.ReminderOverrideDefault = True

                    If TotalEffort <> "" Then
                        item1.TotalWork = CInt(TotalEffort)
                    End If
                    If ActualEffort <> "" Then
                        item1.ActualWork = CInt(ActualEffort)
                    End If

                    If IsComplete = "yes" Then
                        item1.Complete = True
                    Else
                        item1.Complete = False
                    End If
                    If DueDate <> "" Then
                        item1.DueDate = CDate(DueDate)

                    End If

                    If bodytype = "html" Then
                        item1.HTMLBody = bodydata
                    ElseIf bodytype = "rtf" Then
                        item1.RTFBody = bodydata
                    Else
                        item1.Body = bodydata
                    End If
                    If Status <> "" Then
                        ' Status holds whatever integer CInt gives, so 'Status: 2' stores 2, and
                        ' non-numeric text throws before Save.
                        item1.Status = CInt(Status)
                    End If
                    item1.UnRead = True
                    item1.Save()
                    item1 = Nothing
                End If
            End If
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Reads body.txt and appointmentsaving.txt and calls appointmentSave, echoing each raw
    ''' settings line to the console. There is no Try here, so an exception while reading leaves
    ''' this method without the folder rewrite or the save.
    ''' </summary>
    Public Function appointment()

        Dim body, value, filename As String
        Dim attachment As String = ""
        Dim bodyformat As String = ""
        Dim folderpath As String = ""
        Dim StartTime As String = ""
        Dim EndTime As String = ""
        Dim Duration As String = ""
        Dim Location As String = ""
        Dim RecurrencePattern As String = ""
        Dim FirstEffectiveTime As String = ""
        Dim LastEffectiveTime As String = ""
        Dim BusyStatus As String = ""
        Dim Subject As String = ""
        body = ""
        filename = System.Windows.Forms.Application.StartupPath() & "\body.txt"

        If File.Exists(filename) Then
            Dim objReader1 As New StreamReader(filename)
            body = objReader1.ReadToEnd()
            objReader1.Close()
        End If
        filename = System.Windows.Forms.Application.StartupPath() & "\appointmentsaving.txt"
        If File.Exists(filename) Then
            Dim objReader1 As New StreamReader(filename)
            Do While objReader1.Peek() <> -1
                value = objReader1.ReadLine()
                Console.WriteLine(value)
                If Left(value, Len("FolderPath:")) = "FolderPath:" Then
                    folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + Len("FolderPath:")))
                ElseIf Left(value, Len("SUBJECT:")) = "SUBJECT:" Then
                    Subject = Trim(Mid(value, InStr(value, "SUBJECT:") + Len("SUBJECT:")))
                ElseIf Left(value, Len("StartTime:")) = "StartTime:" Then
                    StartTime = Trim(Mid(value, InStr(value, "StartTime:") + Len("StartTime:")))
                ElseIf Left(value, Len("EndTime:")) = "EndTime:" Then
                    EndTime = Trim(Mid(value, InStr(value, "EndTime:") + Len("EndTime:")))
                ElseIf Left(value, Len("Duration:")) = "Duration:" Then
                    Duration = Trim(Mid(value, InStr(value, "Duration:") + Len("Duration:")))
                ElseIf Left(value, Len("Location:")) = "Location:" Then
                    Location = Trim(Mid(value, InStr(value, "Location:") + Len("Location:")))
                ElseIf Left(value, Len("RecurrencePattern:")) = "RecurrencePattern:" Then
                    RecurrencePattern = Trim(Mid(value, InStr(value, "RecurrencePattern:") + Len("RecurrencePattern:")))
                ElseIf Left(value, Len("FirstEffectiveTime:")) = "FirstEffectiveTime:" Then
                    FirstEffectiveTime = Trim(Mid(value, InStr(value, "FirstEffectiveTime:") + Len("FirstEffectiveTime:")))
                ElseIf Left(value, Len("LastEffectiveTime:")) = "LastEffectiveTime:" Then
                    LastEffectiveTime = Trim(Mid(value, InStr(value, "LastEffectiveTime:") + Len("LastEffectiveTime:")))
                ElseIf Left(value, Len("BusyStatus:")) = "BusyStatus:" Then
                    BusyStatus = Trim(Mid(value, InStr(value, "BusyStatus:") + Len("BusyStatus:")))
                ElseIf Left(value, Len("Attachment:")) = "Attachment:" Then
                    attachment = Trim(Mid(value, InStr(value, "Attachment:") + Len("Attachment:")))
                ElseIf Left(value, Len("bodytype:")) = "bodytype:" Then
                    bodyformat = Trim(Mid(value, InStr(value, "bodytype:") + Len("bodytype:")))
                ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                    tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                End If

            Loop
            objReader1.Close()
        End If
        ' Same "Deleted Items" rewrite as in journal.
        folderpath = Replace(folderpath, "Deleted Items", "Deleted-Items")
        appointmentSave(folderpath, Subject, StartTime, EndTime, Duration, Location, RecurrencePattern, FirstEffectiveTime, LastEffectiveTime, BusyStatus, attachment, bodyformat, body)

        Return ""
    End Function
    ''' <summary>
    ''' Creates an item held as RDOAppointmentItem. Subject, which is also copied into
    ''' ConversationTopic and SenderName, and Location are set only when non-empty. Attachments are
    ''' added only for files that exist. Start, end, duration and busy state are each set only when
    ''' a value was read.
    ''' </summary>
    Public Function appointmentSave(ByVal MailboxFolderPath As String, _
                               ByVal Subject As String, _
                               ByVal StartTime As String, _
                               ByVal EndTime As String, _
                               ByVal Duration As String, _
                               ByVal Location As String, _
                               ByVal RecurrencePattern As String, _
                               ByVal FirstEffectiveTime As String, _
                               ByVal LastEffectiveTime As String, _
                               ByVal BusyStatus As String, _
                               ByVal attachment As String, _
                               ByVal bodytype As String, _
                               ByVal bodydata As String)

        Try
            Dim strAttach As String
            Dim lngPos
            Dim lngStrLen, index As Integer
            Dim mySessionApp As RDOSession
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Dim myapptitem As RDOAppointmentItem
                Dim rdoFolder As RDOFolder
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                End Try
                If rdoFolder.ToString <> "" Then
                    ' The new item is held as RDOAppointmentItem, and every property set below
                    ' goes through that type.
                    myapptitem = rdoFolder.Items.Add(1)
                    If Subject <> "" Then

                        myapptitem.Subject = Subject
                        myapptitem.ConversationTopic = Subject
                        myapptitem.SenderName = Subject
                    End If
                    If Location <> "" Then

                        myapptitem.Location = Location
                    End If

                    Dim strAttachmentsToAdd As String
                    strAttachmentsToAdd = attachment
                    If strAttachmentsToAdd <> "" Then
                        lngStrLen = Len(strAttachmentsToAdd)
                        index = 1
                        Do While index < lngStrLen
                            lngPos = InStr(index, strAttachmentsToAdd, ";")
                            If lngPos <> 0 Then
                                strAttach = Mid(strAttachmentsToAdd, index, lngPos - index)
                                index = lngPos + 1
                                If File.Exists(strAttach) Then
                                    myapptitem.Attachments.Add(strAttach)
                                End If
                            Else
                                strAttach = Mid(strAttachmentsToAdd, index)
                                index = lngStrLen
                                If File.Exists(strAttach) Then
                                    myapptitem.Attachments.Add(strAttach)
                                End If
                            End If
                        Loop
                    End If
                    If StartTime <> "" Then
                        myapptitem.Start = CDate(StartTime)
                        ' The start time also becomes SentOn, so the item's sent time equals the
                        ' appointment start.
                        myapptitem.SentOn = CDate(StartTime)

                    End If
                    If EndTime <> "" Then
                        myapptitem.End = CDate(EndTime)

                    End If
                    ' Duration is written after Start and End, so when all three are present it is
                    ' the last timing property assigned.
                    If Duration <> "" Then
                        myapptitem.Duration = CInt(Duration)
                    End If
                    ' Maps exact text to rdoBusyStatus values, for example 'Out of Office' to out
                    ' of office. Any other non-empty text is stored as busy, and an empty value
                    ' leaves the item's own default.
                    If BusyStatus <> "" Then
                        If BusyStatus = "Free" Then
                            myapptitem.BusyStatus = rdoBusyStatus.olFree
                        ElseIf BusyStatus = "Tentative" Then
                            myapptitem.BusyStatus = rdoBusyStatus.olTentative
                        ElseIf BusyStatus = "Busy" Then
                            myapptitem.BusyStatus = rdoBusyStatus.olBusy
                        ElseIf BusyStatus = "Out of Office" Then
                            myapptitem.BusyStatus = rdoBusyStatus.olOutOfOffice
                        Else
                            myapptitem.BusyStatus = rdoBusyStatus.olBusy
                        End If
                    End If
                    If bodytype = "html" Then
                        myapptitem.HTMLBody = bodydata
                    ElseIf bodytype = "rtf" Then
                        myapptitem.RTFBody = bodydata
                    Else
                        myapptitem.Body = bodydata
                    End If
                    myapptitem.UnRead = True
                    myapptitem.Save()
                    myapptitem = Nothing
                End If
            End If

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Unlike the line-based readers, contactsaving.txt is read whole as one record whose fields
    ''' are separated by '&lt;br&gt;' at fixed positions. body.txt becomes the contact's body text.
    ''' Any exception makes the method return an empty string without a message.
    ''' </summary>
    Public Function contact()
        Dim filename As String
        Dim Body As String = ""
        Dim contentBody As String = ""

        Try
            filename = System.Windows.Forms.Application.StartupPath() & "\contactsaving.txt"
            Dim folderpath As String
            If File.Exists(filename) Then
                Dim objReader As New StreamReader(filename)
                Body = objReader.ReadToEnd()
                objReader.Close()
            End If

            filename = System.Windows.Forms.Application.StartupPath() & "\body.txt"
            If File.Exists(filename) Then
                Dim objReader As New StreamReader(filename)
                contentBody = objReader.ReadToEnd()
                objReader.Close()
            End If
            ' findspr takes the folder path from slot 0, so it has to be the first
            ' '<br>'-separated field of the record.
            folderpath = findspr(Body, "FolderPath:")
            SaveContact(folderpath, Body, contentBody)
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Fills one item held as RDOContactItem, taking every value from the record through findspr,
    ''' one fixed slot per property. Plain text properties are assigned even when their slot is
    ''' empty, so empty slots write empty strings. Dates and gender are tested before they are set.
    ''' </summary>
    Public Function SaveContact(ByVal MailboxFolderPath As String, _
                           ByVal Body As String, _
                           ByVal bodydata As String)

        Try

            tempFolderType = findspr(Body, "tempFolderType:")
            Dim rdoFolder As RDOFolder
            Dim s As String
            Dim mySessionApp As RDOSession
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                ' The Deleted Items rewrite happens here, after a successful logon, rather than in
                ' the reader as for the other item kinds.
                MailboxFolderPath = Replace(MailboxFolderPath, "Deleted Items", "Deleted-Items")
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                End Try
                If rdoFolder.ToString <> "" Then
                    Dim item1 As RDOContactItem
                    item1 = rdoFolder.Items.Add(2)
                    s = findspr(Body, "Creationtime:")
                    If s <> "" Then
                        ' The creation time is parsed with the current culture and turned back
                        ' into text before CDate, which reads it with the current culture as well.
                        ' Text the culture cannot parse throws, and the contact is not saved.
                        s = DateTime.Parse(s, Globalization.CultureInfo.CurrentCulture).ToString
                        item1.SentOn = CDate(s)
                        item1.ReceivedTime = CDate(s)
                    End If

                    item1.Subject = findspr(Body, "Subject:")
                    item1.ConversationTopic = findspr(Body, "Subject:")
                    item1.FullName = findspr(Body, "FileUnder:")
                    item1.FirstName = findspr(Body, "GivenName:")
                    item1.Initials = findspr(Body, "Initials:")
                    item1.LastName = findspr(Body, "Surname:")
                    item1.Title = findspr(Body, "Title:")
                    item1.Suffix = findspr(Body, "GenerationalAbbreviation:")
                    item1.CallbackTelephoneNumber = findspr(Body, "CallbackPhoneNumber:")
                    item1.PrimaryTelephoneNumber = findspr(Body, "PrimaryPhoneNumber:")
                    item1.HomeTelephoneNumber = findspr(Body, "HomePhoneNumber:")
                    item1.MobileTelephoneNumber = findspr(Body, "MobilePhoneNumber:")
                    item1.CompanyName = findspr(Body, "CompanyName:")
                    item1.JobTitle = findspr(Body, "JobTitle:")
                    item1.OfficeLocation = findspr(Body, "OfficeLocation:")
                    item1.Department = findspr(Body, "DepartmentName:")
                    item1.HomeAddress = findspr(Body, "PostalAddress:")
                    ' HomeAddressCountry and HomeAddressStreet are each assigned twice in this
                    ' list. The later assignment is the one that is saved.
                    item1.HomeAddressCountry = findspr(Body, "Country:")
                    item1.HomeAddressStreet = findspr(Body, "Locality:")
                    item1.BusinessTelephoneNumber = findspr(Body, "BusinessPhoneNumber1:")
                    item1.Business2TelephoneNumber = findspr(Body, "BusinessPhoneNumber2:")
                    item1.BusinessFaxNumber = findspr(Body, "BusinessFaxNumber:")
                    item1.Email1Address = findspr(Body, "EmailAddress1:")
                    item1.Email2Address = findspr(Body, "EmailAddress2:")
                    item1.Email3Address = findspr(Body, "EmailAddress3:")
                    item1.RadioTelephoneNumber = findspr(Body, "radio_telephone_number:")
                    item1.CarTelephoneNumber = findspr(Body, "car_telephone_number:")
                    item1.OtherTelephoneNumber = findspr(Body, "other_telephone_number:")
                    item1.PagerNumber = findspr(Body, "pager_telephone_number:")
                    item1.OtherFaxNumber = findspr(Body, "primary_fax_number:")
                    item1.HomeFaxNumber = findspr(Body, "home_fax_number:")
                    item1.TelexNumber = findspr(Body, "telex_number:")
                    item1.ISDNNumber = findspr(Body, "isdn_number:")
                    item1.AssistantTelephoneNumber = findspr(Body, "assistant_telephone_number:")
                    item1.Home2TelephoneNumber = findspr(Body, "home2_telephone_number:")
                    item1.CustomerID = findspr(Body, "customer_id:")
                    item1.Hobby = findspr(Body, "contact_hobbies:")
                    item1.HomeAddressStreet = findspr(Body, "home_address_street:")
                    Dim value As String
                    ' Empty gives unspecified and 'Female' gives female. Any other non-empty text,
                    ' not only 'Male', is stored as male.
                    value = findspr(Body, "gender:")
                    If value = "" Then
                        item1.Gender = rdoGender.olUnspecified
                    ElseIf value = "Female" Then
                        item1.Gender = rdoGender.olFemale
                    Else
                        item1.Gender = rdoGender.olMale
                    End If
                    item1.MiddleName = findspr(Body, "middle_name:")
                    item1.Language = findspr(Body, "languages:")
                    item1.AssistantName = findspr(Body, "assistant_name:")
                    item1.Profession = findspr(Body, "profession:")
                    item1.Spouse = findspr(Body, "spouse_name:")
                    item1.CompanyMainTelephoneNumber = findspr(Body, "company_main_phone_number:")
                    item1.HomeAddressCity = findspr(Body, "address_city:")
                    value = findspr(Body, "wedding_anniversary:")
                    If value <> "" Then
                        ' Anniversary and birthday are converted only when present. A present
                        ' value that CDate rejects throws, and the contact is not saved.
                        item1.Anniversary = CDate(value)
                    End If
                    value = findspr(Body, "birthday:")
                    If value <> "" Then
                        item1.Birthday = CDate(value)
                    End If
                    item1.ManagerName = findspr(Body, "manager_name:")
                    item1.NickName = findspr(Body, "nickname:")
                    item1.PersonalHomePage = findspr(Body, "personal_home_page:")
                    item1.BusinessHomePage = findspr(Body, "business_home_page:")
                    item1.HomeAddressCountry = findspr(Body, "home_address_country:")
                    item1.HomeAddressPostalCode = findspr(Body, "address_postal_code:")
                    item1.HomeAddressState = findspr(Body, "home_address_state:")
                    item1.OtherAddressCity = findspr(Body, "other_address_city:")
                    item1.OtherAddressCountry = findspr(Body, "other_address_country:")
                    item1.OtherAddressPostalCode = findspr(Body, "other_address_postal_code:")
                    item1.OtherAddressState = findspr(Body, "other_address_state:")
                    item1.OtherAddressStreet = findspr(Body, "other_address_street:")
                    item1.TTYTDDTelephoneNumber = findspr(Body, "ttytdd_phone_number:")
                    item1.GovernmentIDNumber = findspr(Body, "government_id_number:")
                    item1.OrganizationalIDNumber = findspr(Body, "organizational_id_number:")
                    item1.BusinessAddressStreet = findspr(Body, "business_street:")
                    item1.BusinessAddressState = findspr(Body, "business_state:")
                    item1.BusinessAddressPostalCode = findspr(Body, "business_postalcode:")
                    item1.BusinessAddressCity = findspr(Body, "business_city:")
                    item1.MailingAddressCountry = findspr(Body, "work_country:")
                    item1.MailingAddressCity = findspr(Body, "work_city:")
                    item1.MailingAddressStreet = findspr(Body, "work_street:")
                    item1.MailingAddressState = findspr(Body, "work_state:")
                    item1.MailingAddressPostalCode = findspr(Body, "work_postalcode:")
                    item1.MailingAddressPostOfficeBox = findspr(Body, "work_postofficebox:")
                    ' The body format comes from slot 76 of the record, with the same html, rtf or
                    ' plain choice as the other save routines.
                    value = findspr(Body, "bodytype:")
                    If value = "html" Then
                        item1.HTMLBody = bodydata
                    ElseIf value = "rtf" Then
                        item1.RTFBody = bodydata
                    Else
                        item1.Body = bodydata
                    End If
                    item1.UnRead = True
                    item1.Save()
                    item1 = Nothing
                End If
            End If

        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return "save"
    End Function
    ''' <summary>
    ''' Returns a contact field by fixed position, not by search. The record is split on
    ''' '&lt;br&gt;' and each label maps to one slot, from FolderPath: at 0 to bodytype: at 76. The
    ''' label text is used only to find where the value starts inside its own slot. Any label not
    ''' listed returns an empty string.
    ''' </summary>
    Public Function findspr(ByVal record As String, ByVal finds As String) As String
        Dim Length As Integer = Len(finds)
        Dim Result As String = ""
        Try
            Dim values As Object = Split(record, "<br>")
            ' At least three slots are needed to go on. A label whose slot lies beyond the end of
            ' a shorter record throws on the index; the catch prints the exception and the result
            ' stays empty.
            If UBound(values) > 1 Then
                If finds = "FolderPath:" Then
                    ' Worked example: slot 0 'FolderPath: \\PST\Contacts' gives InStr 1, so Mid
                    ' starts at 12 and Trim yields '\\PST\Contacts'. If the label is absent from
                    ' its slot, InStr gives 0, and Mid starts at the label's length within that
                    ' slot's text.
                    Result = Trim(Mid(values(0), InStr(values(0), finds) + Length))
                ElseIf finds = "Creationtime:" Then
                    Result = Trim(Mid(values(1), InStr(values(1), finds) + Length))
                ElseIf finds = "Subject:" Then
                    Result = Trim(Mid(values(2), InStr(values(2), finds) + Length))
                ElseIf finds = "FileUnder:" Then
                    Result = Trim(Mid(values(3), InStr(values(3), finds) + Length))
                ElseIf finds = "GivenName:" Then
                    Result = Trim(Mid(values(4), InStr(values(4), finds) + Length))
                ElseIf finds = "Initials:" Then
                    Result = Trim(Mid(values(5), InStr(values(5), finds) + Length))
                ElseIf finds = "Surname:" Then
                    Result = Trim(Mid(values(6), InStr(values(6), finds) + Length))
                ElseIf finds = "Title:" Then
                    Result = Trim(Mid(values(7), InStr(values(7), finds) + Length))
                ElseIf finds = "GenerationalAbbreviation:" Then
                    Result = Trim(Mid(values(8), InStr(values(8), finds) + Length))
                ElseIf finds = "CallbackPhoneNumber:" Then
                    Result = Trim(Mid(values(9), InStr(values(9), finds) + Length))
                ElseIf finds = "PrimaryPhoneNumber:" Then
                    Result = Trim(Mid(values(10), InStr(values(10), finds) + Length))
                ElseIf finds = "HomePhoneNumber:" Then
                    Result = Trim(Mid(values(11), InStr(values(11), finds) + Length))
                ElseIf finds = "MobilePhoneNumber:" Then
                    Result = Trim(Mid(values(12), InStr(values(12), finds) + Length))
                ElseIf finds = "CompanyName:" Then
                    Result = Trim(Mid(values(13), InStr(values(13), finds) + Length))
                ElseIf finds = "JobTitle:" Then
                    Result = Trim(Mid(values(14), InStr(values(14), finds) + Length))
                ElseIf finds = "OfficeLocation:" Then
                    Result = Trim(Mid(values(15), InStr(values(15), finds) + Length))
                ElseIf finds = "DepartmentName:" Then
                    Result = Trim(Mid(values(16), InStr(values(16), finds) + Length))
                ElseIf finds = "PostalAddress:" Then
                    Result = Trim(Mid(values(17), InStr(values(17), finds) + Length))
                ElseIf finds = "Country:" Then
                    Result = Trim(Mid(values(18), InStr(values(18), finds) + Length))
                ElseIf finds = "Locality:" Then
                    Result = Trim(Mid(values(19), InStr(values(19), finds) + Length))
                ElseIf finds = "BusinessPhoneNumber1:" Then
                    Result = Trim(Mid(values(20), InStr(values(20), finds) + Length))
                ElseIf finds = "BusinessPhoneNumber2:" Then
                    Result = Trim(Mid(values(21), InStr(values(21), finds) + Length))
                ElseIf finds = "BusinessFaxNumber:" Then
                    Result = Trim(Mid(values(22), InStr(values(22), finds) + Length))
                ElseIf finds = "EmailAddress1:" Then
                    Result = Trim(Mid(values(23), InStr(values(23), finds) + Length))
                ElseIf finds = "EmailAddress2:" Then
                    Result = Trim(Mid(values(24), InStr(values(24), finds) + Length))
                ElseIf finds = "EmailAddress3:" Then
                    Result = Trim(Mid(values(25), InStr(values(25), finds) + Length))
                ElseIf finds = "radio_telephone_number:" Then
                    Result = Trim(Mid(values(26), InStr(values(26), finds) + Length))
                ElseIf finds = "car_telephone_number:" Then
                    Result = Trim(Mid(values(27), InStr(values(27), finds) + Length))
                ElseIf finds = "other_telephone_number:" Then
                    Result = Trim(Mid(values(28), InStr(values(28), finds) + Length))
                ElseIf finds = "pager_telephone_number:" Then
                    Result = Trim(Mid(values(29), InStr(values(29), finds) + Length))
                ElseIf finds = "primary_fax_number:" Then
                    Result = Trim(Mid(values(30), InStr(values(30), finds) + Length))
                ElseIf finds = "home_fax_number:" Then
                    Result = Trim(Mid(values(31), InStr(values(31), finds) + Length))
                ElseIf finds = "telex_number:" Then
                    Result = Trim(Mid(values(32), InStr(values(32), finds) + Length))
                ElseIf finds = "isdn_number:" Then
                    Result = Trim(Mid(values(33), InStr(values(33), finds) + Length))
                ElseIf finds = "assistant_telephone_number:" Then
                    Result = Trim(Mid(values(34), InStr(values(34), finds) + Length))
                ElseIf finds = "home2_telephone_number:" Then
                    Result = Trim(Mid(values(35), InStr(values(35), finds) + Length))
                ElseIf finds = "customer_id:" Then
                    Result = Trim(Mid(values(36), InStr(values(36), finds) + Length))
                ElseIf finds = "contact_hobbies:" Then
                    Result = Trim(Mid(values(37), InStr(values(37), finds) + Length))
                ElseIf finds = "home_address_street:" Then
                    Result = Trim(Mid(values(38), InStr(values(38), finds) + Length))
                ElseIf finds = "gender:" Then
                    Result = Trim(Mid(values(39), InStr(values(39), finds) + Length))
                ElseIf finds = "middle_name:" Then
                    Result = Trim(Mid(values(40), InStr(values(40), finds) + Length))
                ElseIf finds = "languages:" Then
                    Result = Trim(Mid(values(41), InStr(values(41), finds) + Length))
                ElseIf finds = "assistant_name:" Then
                    Result = Trim(Mid(values(42), InStr(values(42), finds) + Length))
                ElseIf finds = "profession:" Then
                    Result = Trim(Mid(values(43), InStr(values(43), finds) + Length))
                ElseIf finds = "spouse_name:" Then
                    Result = Trim(Mid(values(44), InStr(values(44), finds) + Length))
                ElseIf finds = "company_main_phone_number:" Then
                    Result = Trim(Mid(values(45), InStr(values(45), finds) + Length))
                ElseIf finds = "address_city:" Then
                    Result = Trim(Mid(values(46), InStr(values(46), finds) + Length))
                ElseIf finds = "wedding_anniversary:" Then
                    Result = Trim(Mid(values(47), InStr(values(47), finds) + Length))
                ElseIf finds = "birthday:" Then
                    Result = Trim(Mid(values(48), InStr(values(48), finds) + Length))
                ElseIf finds = "manager_name:" Then
                    Result = Trim(Mid(values(49), InStr(values(49), finds) + Length))
                ElseIf finds = "nickname:" Then
                    Result = Trim(Mid(values(50), InStr(values(50), finds) + Length))
                ElseIf finds = "personal_home_page:" Then
                    Result = Trim(Mid(values(51), InStr(values(51), finds) + Length))
                ElseIf finds = "business_home_page:" Then
                    Result = Trim(Mid(values(52), InStr(values(52), finds) + Length))
                ElseIf finds = "home_address_country:" Then
                    Result = Trim(Mid(values(53), InStr(values(53), finds) + Length))
                ElseIf finds = "address_postal_code:" Then
                    Result = Trim(Mid(values(54), InStr(values(54), finds) + Length))
                ElseIf finds = "home_address_state:" Then
                    Result = Trim(Mid(values(55), InStr(values(55), finds) + Length))
                ElseIf finds = "other_address_city:" Then
                    Result = Trim(Mid(values(56), InStr(values(56), finds) + Length))
                ElseIf finds = "other_address_country:" Then
                    Result = Trim(Mid(values(57), InStr(values(57), finds) + Length))
                ElseIf finds = "other_address_postal_code:" Then
                    Result = Trim(Mid(values(58), InStr(values(58), finds) + Length))
                ElseIf finds = "other_address_state:" Then
                    Result = Trim(Mid(values(59), InStr(values(59), finds) + Length))
                ElseIf finds = "other_address_street:" Then
                    Result = Trim(Mid(values(60), InStr(values(60), finds) + Length))
                ElseIf finds = "account:" Then
                    Result = Trim(Mid(values(61), InStr(values(61), finds) + Length))
                ElseIf finds = "ttytdd_phone_number:" Then
                    Result = Trim(Mid(values(62), InStr(values(62), finds) + Length))
                ElseIf finds = "government_id_number:" Then
                    Result = Trim(Mid(values(63), InStr(values(63), finds) + Length))
                ElseIf finds = "organizational_id_number:" Then
                    Result = Trim(Mid(values(64), InStr(values(64), finds) + Length))
                ElseIf finds = "original_display_name:" Then
                    Result = Trim(Mid(values(65), InStr(values(65), finds) + Length))
                ElseIf finds = "business_street:" Then
                    Result = Trim(Mid(values(66), InStr(values(66), finds) + Length))
                ElseIf finds = "business_state:" Then
                    Result = Trim(Mid(values(67), InStr(values(67), finds) + Length))
                ElseIf finds = "business_postalcode:" Then
                    Result = Trim(Mid(values(68), InStr(values(68), finds) + Length))
                ElseIf finds = "business_city:" Then
                    Result = Trim(Mid(values(69), InStr(values(69), finds) + Length))
                ElseIf finds = "work_country:" Then
                    Result = Trim(Mid(values(70), InStr(values(70), finds) + Length))
                ElseIf finds = "work_city:" Then
                    Result = Trim(Mid(values(71), InStr(values(71), finds) + Length))
                ElseIf finds = "work_street:" Then
                    Result = Trim(Mid(values(72), InStr(values(72), finds) + Length))
                ElseIf finds = "work_state:" Then
                    Result = Trim(Mid(values(73), InStr(values(73), finds) + Length))
                ElseIf finds = "work_postalcode:" Then
                    Result = Trim(Mid(values(74), InStr(values(74), finds) + Length))
                ElseIf finds = "work_postofficebox:" Then
                    Result = Trim(Mid(values(75), InStr(values(75), finds) + Length))
                ElseIf finds = "bodytype:" Then
                    Result = Trim(Mid(values(76), InStr(values(76), finds) + Length))
                End If
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Builds stores and folders from saving.txt, one instruction per line, in file order. A
    ''' PSTFILENAME: line adds a store and a FOLDERNAME: line builds a folder path. Using closes the
    ''' reader even when a call throws, and the catch then skips the remaining lines.
    ''' </summary>
    Public Function create()

        Try
            Dim filename As String
            Dim value As String
            filename = System.Windows.Forms.Application.StartupPath() & "\saving.txt"
            Dim foldername, foldertype, storepath, storename As String
            Dim values As String()
            If File.Exists(filename) Then
                Using objReader As New StreamReader(filename)
                    Do While objReader.Peek() <> -1
                        value = objReader.ReadLine()
                        If Left(value, 12) = "PSTFILENAME:" Then
                            values = Split(value, "<br>")
                            If UBound(values) > 1 Then
                                ' UBound > 1 requires three pieces, so the line needs two '<br>'
                                ' separators. The +13 skips the 12-character label and one further
                                ' character, so 'PSTFILENAME: store.pst' gives 'store.pst'. The
                                ' first piece is the store file path and the second is the display
                                ' name.
                                storepath = Trim(Mid(values(0), InStr(values(0), "PSTFILENAME:") + 13))
                                storename = Trim(Mid(values(1), InStr(values(1), "PSTFILENAME:") + 13))
                                ' Arguments go in createstore's declared order: name first, then
                                ' path.
                                createstore(storename, storepath)
                            End If
                        ElseIf Left(value, 11) = "FOLDERNAME:" Then
                            values = Split(value, "<br>")
                            If UBound(values) > 1 Then
                                foldername = Trim(Mid(values(0), InStr(values(0), "FOLDERNAME:") + 12))
                                ' The second piece carries the type after 'type:'. The +6 skips
                                ' those five characters and one more, so 'type: task' gives
                                ' 'task', which createfolder matches against its type words for
                                ' the last path part.
                                foldertype = Trim(Mid(values(1), InStr(values(1), "type:") + 6))
                                createfolder(foldername, foldertype)
                            End If
                        End If

                    Loop
                End Using
            End If


        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
        End Try
        Return ""

    End Function
    ''' <summary>
    ''' Reads message fields from mailsaving.txt using short fixed-length labels, loads the body
    ''' from the file named by BODYPATH:, and calls emailsaving. Reading errors are ignored
    ''' silently, so a missing or unreadable file passes empty fields on.
    ''' </summary>
    Public Function mail()
        Dim filename As String
        Dim value As String
        Dim folderpath, emailto, cc, bcc, emailtype, attachment, bodyPath, emaildate, importFrom, body As String
        Dim Subject As String = ""
        folderpath = ""
        bodyPath = ""
        body = ""
        bcc = ""
        cc = ""
        emailto = ""
        emailtype = ""
        attachment = ""
        emaildate = ""
        importFrom = ""
        Try
            filename = System.Windows.Forms.Application.StartupPath() & "\mailsaving.txt"

            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                Do While objReader1.Peek() <> -1
                    value = objReader1.ReadLine()
                    ' Each count matches its label's length, and order matters because a line
                    ' takes only the first label it starts with. For example, 'BCC: x' fails the
                    ' three-character 'CC:' test and reaches the BCC branch.
                    If Left(value, 11) = "FolderPath:" Then
                        folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + 11))
                    ElseIf Left(value, 8) = "SUBJECT:" Then
                        Subject = Trim(Mid(value, InStr(value, "SUBJECT:") + 8))
                    ElseIf Left(value, 3) = "TO:" Then
                        emailto = Trim(Mid(value, InStr(value, "TO:") + 3))
                    ElseIf Left(value, 3) = "CC:" Then
                        cc = Trim(Mid(value, InStr(value, "CC:") + 3))
                    ElseIf Left(value, 4) = "BCC:" Then
                        bcc = Trim(Mid(value, InStr(value, "BCC:") + 4))
                    ElseIf Left(value, 5) = "TYPE:" Then
                        emailtype = Trim(Mid(value, InStr(value, "TYPE:") + 5))
                    ElseIf Left(value, 5) = "ATTA:" Then
                        attachment = Trim(Mid(value, InStr(value, "ATTA:") + 5))
                    ElseIf Left(value, 5) = "DATE:" Then
                        emaildate = Trim(Mid(value, InStr(value, "DATE:") + 5))
                    ElseIf Left(value, 5) = "PATH:" Then
                        importFrom = Trim(Mid(value, InStr(value, "PATH:") + 5))
                    ElseIf Left(value, 9) = "BODYPATH:" Then
                        bodyPath = Trim(Mid(value, InStr(value, "BODYPATH:") + 9))
                    ElseIf Left(value, 5) = "Flag:" Then
                        ' Flag: is stored in the module field, where emailsaving reads it rather
                        ' than receiving it as a parameter.
                        messageFlag = Trim(Mid(value, InStr(value, "Flag:") + 5))
                    ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                        tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                    End If
                Loop
                objReader1.Close()
            End If

        Catch ex As Exception

        End Try
        Try
            If bodyPath <> "" Then
                If File.Exists(bodyPath) Then
                    Dim objReader As New StreamReader(bodyPath)
                    Do While objReader.Peek() <> -1
                        ' Reads line by line with a CRLF after each line, so a body file with
                        ' lines 'a' and 'b' becomes 'a' CRLF 'b' CRLF, ending in a line break even
                        ' if the file did not.
                        body = body & objReader.ReadLine() & vbCrLf
                    Loop
                    objReader.Close()
                End If
            End If
        Catch ex As Exception

        End Try
        If messageFlag = "" & Not messageFlag = "UnRead" Then
            messageFlag = "Read"
        End If
        ' Same "Deleted Items" rewrite as in journal.
        folderpath = Replace(folderpath, "Deleted Items", "Deleted-Items")
        emailsaving(folderpath, Subject, emailto, cc, bcc, emailtype, attachment, emaildate, importFrom, body)

        Return "save"

    End Function

    ''' <summary>
    ''' Reads FolderPath:, SUBJECT:, Flag:, File: and tempFolderType: from mailsaving.txt, the same
    ''' file mail uses, and hands the message file path to ImportMsg.
    ''' </summary>
    Public Function import()
        Dim filename As String
        Dim value As String
        ' tempFolderType is the module variable, as in the other readers, so createfolder, which
        ' gets "" from ImportMsg, uses the type read from the file.
        Dim folderpath, FilePath, subject As String

        folderpath = ""
        FilePath = ""

        Try
            filename = System.Windows.Forms.Application.StartupPath() & "\mailsaving.txt"
            If File.Exists(filename) Then
                Dim objReader1 As New StreamReader(filename)
                Do While objReader1.Peek() <> -1
                    value = objReader1.ReadLine()
                    If Left(value, 11) = "FolderPath:" Then
                        folderpath = Trim(Mid(value, InStr(value, "FolderPath:") + 11))
                    ElseIf Left(value, 8) = "SUBJECT:" Then
                        subject = Trim(Mid(value, InStr(value, "SUBJECT:") + 8))
                    ElseIf Left(value, 5) = "Flag:" Then
                        messageFlag = Trim(Mid(value, InStr(value, "Flag:") + 5))
                    ElseIf Left(value, 5) = "File:" Then
                        FilePath = Trim(Mid(value, InStr(value, "File:") + 5))
                    ElseIf Left(value, Len("tempFolderType:")) = "tempFolderType:" Then
                        tempFolderType = Trim(Mid(value, InStr(value, "tempFolderType:") + Len("tempFolderType:")))
                    End If
                Loop
                objReader1.Close()
            End If
        Catch ex As Exception

        End Try

        If messageFlag = "" & Not messageFlag = "UnRead" Then
            messageFlag = "Read"
        End If
        ' Same "Deleted Items" rewrite as in journal.
        folderpath = Replace(folderpath, "Deleted Items", "Deleted-Items")
        ImportMsg(folderpath, FilePath, subject)
        Return "save"
    End Function

    ''' <summary>
    ''' Creates a message in the folder, fills it from the file at importFrom when that file
    ''' exists, then sets the subject and read state. A missing file still saves an item carrying
    ''' only the subject. An exception also returns "true", so the result does not tell success from
    ''' failure.
    ''' </summary>
    Public Function ImportMsg(ByVal MailboxFolderPath As String, _
                       ByVal importFrom As String, _
                       ByVal Subject As String) As String


        Dim rdoFolder As RDOFolder
        Dim mySessionApp As New RDOSession
        Try
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                End Try
                If rdoFolder.ToString <> "" Then

                    Dim rdoMail As RDOMail = rdoFolder.Items.Add
                    rdoMail.Sent = True
                    If importFrom <> "" Then
                        If File.Exists(importFrom) Then
                            ' Import runs before Subject is assigned, so the subject from
                            ' mailsaving.txt replaces whatever subject the imported file brought,
                            ' even when that subject is empty.
                            rdoMail.Import(importFrom, 3)
                        End If
                    End If

                    ' Only "Unread", in any casing, in messageFlag makes the item unread. Every
                    ' other value, including an empty one, saves it as read.
                    If LCase(messageFlag) = "unread" Then
                        rdoMail.UnRead = True
                    Else
                        rdoMail.UnRead = False
                    End If
                    rdoMail.Subject = Subject
                    rdoMail.ConversationTopic = Subject
                    rdoMail.Save()

                End If
                mySessionApp.Logoff()

            End If

        Catch ex As Exception
            Return "true"
        End Try

        Return "true"

    End Function

    ''' <summary>
    ''' Creates one message with Sent set and takes its read state from the module messageFlag. It
    ''' may import a file, then writes subject, recipients, body, attachments and times from the
    ''' parameters. Both the normal path and the catch return 'true', so callers cannot tell whether
    ''' the message was saved.
    ''' </summary>
    Public Function emailsaving(ByVal MailboxFolderPath As String, _
                               ByVal Subject As String, _
                               ByVal emailto As String, _
                               ByVal cc As String, _
                               ByVal bcc As String, _
                               ByVal emailtype As String, _
                               ByVal attachment As String, _
                               ByVal emaildate As String, _
                               ByVal importFrom As String, _
                               ByVal body As String) As String


        Dim strAttachFile As String
        Dim rdoFolder As RDOFolder
        Dim mySessionApp As New RDOSession
        Try
            mySessionApp = CreateObject("Redemption.RDOSession", "")
            mySessionApp.Logon()
            If mySessionApp.LoggedOn = True Then
                Try
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                Catch ex As Exception
                    createfolder(MailboxFolderPath, "")
                    rdoFolder = mySessionApp.GetFolderFromPath(MailboxFolderPath)
                End Try
                If rdoFolder.ToString <> "" Then
                    Dim rdoMail As RDOMail = rdoFolder.Items.Add
                    rdoMail.Sent = True
                    ' Compared in lower case, so 'UnRead' and 'unread' both give an unread
                    ' message, and any other flag gives a read one.
                    If LCase(messageFlag) = "unread" Then
                        rdoMail.UnRead = True
                    Else
                        rdoMail.UnRead = False
                    End If
                    If importFrom <> "" Then
                        If File.Exists(importFrom) Then

                            ' The import comes before the assignments below. Subject and body from
                            ' the parameters therefore always replace the imported ones, while CC,
                            ' BCC and the recipient are added only when given.
                            rdoMail.Import(importFrom, 1024)
                        End If
                    End If
                    rdoMail.Subject = Subject
                    rdoMail.ConversationTopic = Subject
                    If cc <> "" Then
                        rdoMail.CC = cc
                    End If
                    If bcc <> "" Then
                        rdoMail.BCC = bcc
                    End If
                    If emailto <> "" Then
                        rdoMail.Recipients.Add(emailto)
                    End If
                    ' 'txt' and any unlisted type both store plain Body; only 'html' and 'rtf'
                    ' choose another property.
                    If emailtype = "txt" Then
                        rdoMail.Body = body
                    ElseIf emailtype = "html" Then
                        rdoMail.HTMLBody = body
                    ElseIf emailtype = "rtf" Then
                        rdoMail.RTFBody = body
                    Else
                        rdoMail.Body = body
                    End If

                    Dim strAttachmentsToAdd As String
                    Dim lngPos, lngLastPos, lngStrLen As Integer
                    lngLastPos = 1
                    strAttachmentsToAdd = attachment
                    If strAttachmentsToAdd <> "" Then
                        lngStrLen = Len(strAttachmentsToAdd)

                        ' Same semicolon split as JournalSave, with two extra checks: empty pieces
                        ' are skipped, and only existing files are attached. For 'x.pdf;;y.pdf'
                        ' the middle piece is empty and is skipped, so x.pdf and y.pdf are
                        ' attached.
                        Do While lngLastPos < lngStrLen
                            lngPos = InStr(lngLastPos, strAttachmentsToAdd, ";")

                            If lngPos <> 0 Then
                                strAttachFile = Mid(strAttachmentsToAdd, lngLastPos, lngPos - lngLastPos)
                                lngLastPos = lngPos + 1
                                If strAttachFile <> "" Then
                                    If File.Exists(strAttachFile) Then
                                        rdoMail.Attachments.Add(strAttachFile)
                                    End If
                                End If
                            Else
                                strAttachFile = Mid(strAttachmentsToAdd, lngLastPos)
                                lngLastPos = lngStrLen
                                If strAttachFile <> "" Then
                                    If File.Exists(strAttachFile) Then
                                        rdoMail.Attachments.Add(strAttachFile)
                                    End If
                                End If
                            End If
                        Loop
                    End If

                    If emaildate <> "" Then
                        Try
                            ' The date is parsed with the current culture. If parsing or
                            ' conversion fails, both times fall back to now, the same as when no
                            ' date was given, so the message still reaches Save.
                            emaildate = DateTime.Parse(emaildate, Globalization.CultureInfo.CurrentCulture).ToString
                            rdoMail.SentOn = CDate(emaildate)
                            rdoMail.ReceivedTime = CDate(emaildate)
                        Catch ex As Exception
                            rdoMail.SentOn = Now()
                            rdoMail.ReceivedTime = Now()
                        End Try
                    Else
                        rdoMail.SentOn = Now()
                        rdoMail.ReceivedTime = Now()
                    End If
                    rdoMail.Save()

                End If
                mySessionApp.Logoff()

            End If

        Catch ex As Exception
            Return "true"
        End Try

        Return "true"

    End Function

    ''' <summary>
    ''' Walks a path such as '\\Store\A\B' one part at a time and creates each missing folder under
    ''' its parent. Splitting on '\' gives '', '', 'Store', 'A', 'B'. Part 3 sets MailBoxName to
    ''' '\\Store', and each later part looks up its parent, appends itself and is created only if
    ''' its own lookup throws. A path with three parts or fewer creates nothing.
    ''' </summary>
    Public Function createfolder(ByVal folderpath As String, ByVal ItemType As String) As String

        Dim name As String
        Dim flag As Integer

        ' The save routines pass an empty type, so the module field set by the last reader decides
        ' the type of the final folder.
        If ItemType = "" Then
            ItemType = tempFolderType
        End If

        ' Replaces the module session on every call. There is no Try around creation and logon
        ' here, so a failure propagates to the caller.
        rdoSession = CreateObject("Redemption.RDOSession")
        rdoSession.Logon()
        If rdoSession.LoggedOn = True Then
            Dim iCountLevel As Integer
            iCountLevel = 0
            Dim pathParts() As String

            pathParts = folderpath.Split("\")

            For Each name In pathParts
                iCountLevel = iCountLevel + 1
                If iCountLevel = 3 Then
                    MailBoxName = "\\" & name
                End If
                If iCountLevel > 3 Then
                    Dim parentFolder As RDOFolder
                    ' The parent is looked up before MailBoxName is extended, so it is always the
                    ' path one level up. If that lookup throws, the exception leaves createfolder.
                    parentFolder = rdoSession.GetFolderFromPath(MailBoxName)
                    MailBoxName = MailBoxName & "\" & name
                    Dim DestinationFolder As RDOFolder
                    Try
                        DestinationFolder = rdoSession.GetFolderFromPath(MailBoxName)
                        flag = 1
                        Console.WriteLine("Already created folder successfully")
                    Catch ex As Exception
                        flag = 0
                    End Try
                    If flag = 0 Then
                        If iCountLevel = pathParts.Length Then
                            Try

                                If name = "Inbox" Then
                                    parentFolder.Folders.Add(name, 6)
                                ElseIf name = "Calendar" Or ItemType = "calendar" Then
                                    parentFolder.Folders.Add(name, 9)
                                ElseIf name = "Contacts" Or ItemType = "contact" Then
                                    parentFolder.Folders.Add(name, 10)
                                ElseIf name = "Journal" Or ItemType = "journal" Then
                                    parentFolder.Folders.Add(name, 11)
                                ElseIf name = "Notes" Or ItemType = "note" Then
                                    parentFolder.Folders.Add(name, 12)
                                ElseIf name = "Tasks" Or ItemType = "task" Then
                                    parentFolder.Folders.Add(name, 13)
                                Else
                                    ' Any name that matches no listed folder, and at the last
                                    ' level no listed type word, gets this code.
                                    parentFolder.Folders.Add(name, 18)
                                End If
                                Console.WriteLine("create folder successfully" & MailBoxName)
                            Catch ex As Exception
                                ' A failing Add prints the same text as an existing folder, so the
                                ' console does not tell the two apart. MailBoxName has already
                                ' been extended, so the next part still looks under this path.
                                Console.WriteLine("Already created folder successfully")
                            End Try
                        Else
                            Try
                                If name = "Inbox" Then
                                    parentFolder.Folders.Add(name, 6)
                                ElseIf name = "Calendar" Then
                                    parentFolder.Folders.Add(name, 9)
                                ElseIf name = "Contacts" Then
                                    parentFolder.Folders.Add(name, 10)
                                ElseIf name = "Journal" Then
                                    parentFolder.Folders.Add(name, 11)
                                ElseIf name = "Notes" Then
                                    parentFolder.Folders.Add(name, 12)
                                ElseIf name = "Tasks" Then
                                    parentFolder.Folders.Add(name, 13)
                                Else
                                    parentFolder.Folders.Add(name, 18)
                                End If
                                Console.WriteLine("create folder successfully" & MailBoxName)
                            Catch ex As Exception
                                Console.WriteLine("Already created folder successfully")
                            End Try
                        End If

                    End If
                End If
            Next
            rdoSession.Logoff()
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Adds a store file with AddPSTStore at storepath, sets its Name to storename and points
    ''' MailBoxName at its root. The value assigned from storename is replaced by the final Return,
    ''' so every path returns an empty string.
    ''' </summary>
    Public Function createstore(ByVal storename As String, ByVal storepath As String) As String

        Try
            rdoSession = CreateObject("Redemption.RDOSession")
            rdoSession.Logon()
            If rdoSession.LoggedOn = True Then

                Dim rdoStore As RDOStore
                rdoStore = rdoSession.Stores.AddPSTStore(storepath, 2, storename)
                rdoStore.Name = storename
                createstore = storename
                MailBoxName = "\\" & storename
                Console.WriteLine("Add Strore successfully" & MailBoxName)
                rdoSession.Logoff()

            Else
                ' Shown when logon returns without a logged-on session; no store is added in that
                ' case.
                MsgBox("Unable to create Outlook session! Please check MS Outlook is installed on your computer.." & vbNewLine & "(Recommended MS Outlook 2003 (32-bit) or Outlook 2007 (32-bit) supported version.", , "Outlook COM Lib")
            End If
        Catch excep As Exception
            ' Err.Description holds the caught exception's text, and these checks pick a message
            ' by substring. After the chosen message, the description is shown again in a second
            ' box, so every failure here produces two message boxes.
            If InStr(Err.Description, "MAPI_E_NO_ACCESS") <> 0 Then
                MsgBox("Outlook profile is not configure please configure at list 1 pop email account.", , "Outlook COM Lib")

            ElseIf InStr(Err.Description, "Automation error") <> 0 Then
                MsgBox("Unable to create Outlook session! Please check MS Outlook is installed on your computer.." & vbNewLine & "(Recommended MS Outlook 2003 (32-bit) or Outlook 2007 (32-bit) supported version.", , "Outlook COM Lib")
            Else
                MsgBox(Err.Description)
            End If

            MsgBox(Err.Description)
        End Try
        Return ""
    End Function

End Module
