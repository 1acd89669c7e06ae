''' <summary>The create and folder jobs, and the default for an unknown word.</summary>
Public Class FolderTests
    Inherits SavingRun

    ''' <summary>
    ''' The leaf folders take the type of their word (contact 10, task 13) and an empty word gives
    ''' 6, while the folders above them get other values (Work 18, Calendar 9), so the word types
    ''' only the last folder on each path.
    ''' </summary>
    <Fact>
    Public Sub CreateMakesTheStoreAndTypesOnlyTheLastFolderByItsTypeWord()
        Create("FOLDERNAME: \\Store\Work\People<br>type: contact<br>",
               "FOLDERNAME: \\Store\Calendar\Trips<br>type: task<br>",
               "FOLDERNAME: \\Store\Inbox<br>type: <br>")
        Assert.Equal("10", StoreFolder("\\Store\Work\People").@type)
        Assert.Equal("18", StoreFolder("\\Store\Work").@type)
        Assert.Equal("13", StoreFolder("\\Store\Calendar\Trips").@type)
        Assert.Equal("9", StoreFolder("\\Store\Calendar").@type)
        Assert.Equal("6", StoreFolder("\\Store\Inbox").@type)
    End Sub

    <Fact>
    Public Sub CreateStopsAtAFolderLineBeforeItsStore()
        ' The folder record comes before the record that names its store, so the run has to stop
        ' before Store.pst is ever created.
        Write("saving.txt", "FOLDERNAME: \\Store\Inbox<br>type: mail<br>", "PSTFILENAME: " & InFolder("Store.pst") & "<br>PSTFILENAME: Store<br>")
        Run("create")
        Assert.False(File.Exists(InFolder("Store.pst")))
    End Sub

    <Fact>
    Public Sub FolderCreatesMailsavingsFolderOnceWithItsType()
        Create()
        Write("mailsaving.txt", "FolderPath: \\Store\Projects\Mine", "tempFolderType: journal")
        Run("folder")
        ' Running an unknown job word after folder must not add the folder a second time; each
        ' Single below counts exactly one child.
        Run("unknown")
        Assert.Equal("11", StoreFolder("\\Store\Projects\Mine").@type)
        Assert.Single(StoreFolder("\\Store").Elements())
        Assert.Single(StoreFolder("\\Store\Projects").Elements())
    End Sub
End Class
