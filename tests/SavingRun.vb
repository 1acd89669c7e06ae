''' <summary>
''' A folder of the test's own holding the built saving.exe, the input files that the test writes
''' and the store file Store.pst, with a profile of its own. Each test class inherits it, so each
''' test gets a new one.
''' </summary>
Public Class SavingRun
    Implements IDisposable

    Public ReadOnly Folder As String = Directory.CreateTempSubdirectory("saving").FullName

    Public Sub New()
        Dim binFolder As New DirectoryInfo(AppContext.BaseDirectory)
        Dim programFolder As String = Path.Combine(binFolder.Parent.Parent.Parent.Parent.FullName, "src", "bin", binFolder.Parent.Name, "net48")
        For Each programFile As String In Directory.GetFiles(programFolder)
            File.Copy(programFile, Path.Combine(Folder, Path.GetFileName(programFile)))
        Next
    End Sub

    Public Function InFolder(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    Public Sub Write(name As String, ParamArray lines As String())
        File.WriteAllLines(InFolder(name), lines)
    End Sub

    ''' <summary>Runs "mono saving.exe word" in the folder and returns what it printed.</summary>
    Public Function Run(word As String) As String
        Dim start As New ProcessStartInfo("mono", "saving.exe " & word) With {.WorkingDirectory = Folder, .RedirectStandardOutput = True}
        start.Environment("MONO_IOMAP") = "all"
        start.Environment("HOME") = Folder
        start.Environment("XDG_CONFIG_HOME") = InFolder("config")
        Using program As Process = Process.Start(start)
            Dim output As String = program.StandardOutput.ReadToEnd()
            program.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>Runs "saving.exe create" on a saving.txt that adds the store Store and then these lines.</summary>
    Public Sub Create(ParamArray lines As String())
        Write("saving.txt", {"PSTFILENAME: " & InFolder("Store.pst") & "<br>PSTFILENAME: Store<br>"}.Concat(lines).ToArray())
        Run("create")
    End Sub

    ''' <summary>The folder element at a path such as "\\Store\A\B", or Nothing where it is missing.</summary>
    Public Function StoreFolder(folderPath As String) As XElement
        Dim found As XElement = XElement.Load(InFolder("Store.pst"))
        For Each name As String In folderPath.Split("\"c).Skip(3)
            found = found?.Elements("folder").FirstOrDefault(Function(f) f.@name = name)
        Next
        Return found
    End Function

    ''' <summary>The items saved in a folder, in the order they were saved.</summary>
    Public Function Items(folderPath As String) As List(Of XElement)
        Return StoreFolder(folderPath).Elements("item").ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
