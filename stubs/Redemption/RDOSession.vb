' Stand-in for Redemption's RDOSession, RDOStores and RDOStore (see README.md). The default profile is
' a text file in the application-data folder with one "name<Tab>file" line for each open store.
Public Class RDOSession
    Private ProfileStores As RDOStores

    Public ReadOnly Property LoggedOn As Boolean
        Get
            Return ProfileStores IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property Stores As RDOStores
        Get
            Return ProfileStores
        End Get
    End Property

    Public Sub Logon()
        ProfileStores = New RDOStores(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Redemption", "profile.txt"))
    End Sub

    Public Sub Logoff()
        ProfileStores = Nothing
    End Sub

    ''' <summary>
    ''' "\\Store\A\B" is folder B below A in the store named Store; "\\Store" alone is its root. A
    ''' store or folder that is not there throws.
    ''' </summary>
    Public Function GetFolderFromPath(FolderPath As String) As RDOFolder
        Dim parts As String() = FolderPath.Split({"\"c}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 0 Then
            Throw New ArgumentException("No store in the folder path " & FolderPath)
        End If
        Dim folder As New RDOFolder(Stores.FileOf(parts(0)), parts.Skip(1).ToArray())
        folder.Open(Nothing)
        Return folder
    End Function
End Class

Public Class RDOStores
    Private ReadOnly ProfilePath As String
    Private ReadOnly Entries As New List(Of String())

    Friend Sub New(ProfilePath As String)
        Me.ProfilePath = ProfilePath
        If File.Exists(ProfilePath) Then
            For Each line As String In File.ReadAllLines(ProfilePath)
                If line <> "" Then
                    Entries.Add(line.Split(ControlChars.Tab))
                End If
            Next
        End If
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Entries.Count
        End Get
    End Property

    ''' <summary>
    ''' Opens the store file at StorePath in the profile, creating the file where it is missing.
    ''' A file that the profile already holds keeps its entry.
    ''' </summary>
    Public Function AddPSTStore(StorePath As String, Format As Integer, DisplayName As String) As RDOStore
        Dim storeFile As String = Path.GetFullPath(StorePath)
        If Not File.Exists(storeFile) Then
            Call New XDocument(New XElement("store")).Save(storeFile)
        End If
        Dim entry As String() = Entries.Find(Function(e) e(1) = storeFile)
        If entry Is Nothing Then
            entry = {DisplayName, storeFile}
            Entries.Add(entry)
            Save()
        End If
        Return New RDOStore(Me, entry)
    End Function

    Friend Function FileOf(StoreName As String) As String
        Dim entry As String() = Entries.Find(Function(e) e(0) = StoreName)
        If entry Is Nothing Then
            Throw New ArgumentException("No store named " & StoreName & " in the profile")
        End If
        Return entry(1)
    End Function

    Friend Sub Save()
        Directory.CreateDirectory(Path.GetDirectoryName(ProfilePath))
        File.WriteAllLines(ProfilePath, Entries.Select(Function(e) String.Join(ControlChars.Tab, e)))
    End Sub
End Class

Public Class RDOStore
    Private ReadOnly Stores As RDOStores
    Private ReadOnly Entry As String()

    Friend Sub New(Stores As RDOStores, Entry As String())
        Me.Stores = Stores
        Me.Entry = Entry
    End Sub

    Public Property Name As String
        Get
            Return Entry(0)
        End Get
        Set(value As String)
            Entry(0) = value
            Stores.Save()
        End Set
    End Property
End Class
