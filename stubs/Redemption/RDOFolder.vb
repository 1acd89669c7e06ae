' Stand-in for Redemption's RDOFolder, RDOFolders and RDOItems (see README.md). A store is one XML
' file: its root element holds the top folders, and each <folder name="" type=""> its subfolders and
' saved <item> elements.
Public Class RDOFolder
    Friend ReadOnly StoreFile As String
    Friend ReadOnly FolderNames As String()

    Friend Sub New(StoreFile As String, FolderNames As String())
        Me.StoreFile = StoreFile
        Me.FolderNames = FolderNames
    End Sub

    Public ReadOnly Property Folders As RDOFolders
        Get
            Return New RDOFolders(Me)
        End Get
    End Property

    Public ReadOnly Property Items As RDOItems
        Get
            Return New RDOItems(Me)
        End Get
    End Property

    ''' <summary>
    ''' Loads the store file and finds this folder's element in it; a folder on the path that is
    ''' not there throws.
    ''' </summary>
    Friend Function Open(ByRef FolderElement As XElement) As XDocument
        Dim document As XDocument = XDocument.Load(StoreFile)
        FolderElement = document.Root
        For Each name As String In FolderNames
            FolderElement = FolderElement.Elements("folder").FirstOrDefault(Function(f) f.@name = name)
            If FolderElement Is Nothing Then
                Throw New ArgumentException("No folder " & name & " in " & StoreFile)
            End If
        Next
        Return document
    End Function

    ' Carriage returns are written as character references, so that bodies keep their CRLF.
    Friend Sub Store(document As XDocument)
        Using writer As XmlWriter = XmlWriter.Create(StoreFile, New XmlWriterSettings With {.Indent = True, .NewLineHandling = NewLineHandling.Entitize})
            document.Save(writer)
        End Using
    End Sub
End Class

Public Class RDOFolders
    Private ReadOnly Parent As RDOFolder

    Friend Sub New(Parent As RDOFolder)
        Me.Parent = Parent
    End Sub

    Public Function Add(Name As String, FolderType As Integer) As RDOFolder
        Dim parentElement As XElement = Nothing
        Dim document As XDocument = Parent.Open(parentElement)
        If parentElement.Elements("folder").Any(Function(f) f.@name = Name) Then
            Throw New ArgumentException("A folder named " & Name & " is already there")
        End If
        parentElement.Add(<folder name=<%= Name %> type=<%= FolderType %>/>)
        Parent.Store(document)
        Return New RDOFolder(Parent.StoreFile, Parent.FolderNames.Concat({Name}).ToArray())
    End Function
End Class

Public Class RDOItems
    Private ReadOnly Parent As RDOFolder

    Friend Sub New(Parent As RDOFolder)
        Me.Parent = Parent
    End Sub

    ''' <summary>
    ''' Type is Outlook's item type (none or 0 mail, 1 appointment, 2 contact, 3 task, 4 journal)
    ''' or a message class.
    ''' </summary>
    Public Function Add(Optional Type As Object = Nothing) As RDOMail
        Dim messageClass As String
        If Type Is Nothing Then
            messageClass = "IPM.Note"
        ElseIf TypeOf Type Is String Then
            messageClass = Type
        Else
            messageClass = {"IPM.Note", "IPM.Appointment", "IPM.Contact", "IPM.Task", "IPM.Activity"}(Type)
        End If
        Dim item As RDOMail
        Select Case messageClass
            Case "IPM.Appointment"
                item = New RDOAppointmentItem
            Case "IPM.Contact"
                item = New RDOContactItem
            Case "IPM.Task"
                item = New RDOTaskItem
            Case "IPM.Activity"
                item = New RDOJournalItem
            Case "IPM.StickyNote"
                item = New RDONoteItem
            Case "IPM.Schedule.Meeting.Request"
                item = New RDOMeetingItem
            Case Else
                item = New RDOMail
        End Select
        item.MessageClass = messageClass
        item.Folder = Parent
        Return item
    End Function
End Class
