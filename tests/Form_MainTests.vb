''' <summary>
''' One test a job of the program, through Form_Main as the program joins it, then the error paths
''' that the jobs rest on. The tests share Dictionary.ini and the Dictionaries folder, so they run
''' in one class, one at a time.
''' </summary>
Public Class Form_MainTests
    Implements IDisposable

    ''' <summary>
    ''' Dictionary.ini and the Dictionaries folder are both kept beside the assembly that holds
    ''' Form_Main, so the tests and the form share these files.
    ''' </summary>
    Private AFolder As String = System.IO.Path.GetDirectoryName(GetType(Form_Main).Assembly.Location)
    Private AFilePath As String = AFolder & "/Dictionaries"
    Private AForms As New List(Of Form_Main)

    ''' <summary>
    ''' Runs before every test, so each test starts with no remembered dictionary and a Dictionaries
    ''' folder holding only Animals. File.Delete does not throw when Dictionary.ini is missing.
    ''' </summary>
    Public Sub New()
        System.IO.File.Delete(AFolder & "/Dictionary.ini")
        If System.IO.Directory.Exists(AFilePath) Then System.IO.Directory.Delete(AFilePath, True)
        System.IO.Directory.CreateDirectory(AFilePath)
        WriteDictionary("Animals", "able=having the skill", "cat=a small pet", "catch=to take hold", "cattle=cows on a farm", "dog=a loyal pet")
    End Sub

    ''' <summary>
    ''' Disposes every form made through Open, including forms from tests that failed partway.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each AForm In AForms
            AForm.Dispose()
        Next
    End Sub

    ' Writes a dictionary in the .ev2 layout; each entry is "word=definition", in sorted order.
    Private Sub WriteDictionary(ByVal AName As String, ByVal ParamArray AEntries() As String)
        ' A word is the text before the first '=' in its entry.
        Dim AWords = AEntries.Select(Function(AEntry) AEntry.Split("="c)(0)).ToList()
        Dim ALists As New System.IO.MemoryStream, ATable As New System.IO.MemoryStream, ADefinitions As New System.IO.MemoryStream
        Dim AIndex As New System.IO.BinaryWriter(New System.IO.MemoryStream)
        Dim ARecord As Integer = 0

        ' Builds 676 buckets, one per two-letter prefix: bX = 27 gives 27 \ 26 = 1 and 27 Mod 26 =
        ' 1, so the key is "bb". A word whose first two letters are not both lowercase falls in no
        ' bucket.
        For bX = 0 To 675
            Dim AKey = ChrW(AscW("a") + bX \ 26) & ChrW(AscW("a") + bX Mod 26)
            Dim ABucket = AWords.Where(Function(AWord) AWord.StartsWith(AKey)).ToArray()
            ' Each index pair holds the number of words in earlier buckets and the byte offset of
            ' this bucket's list. For Animals, "ca" gets record 1 (only "able" comes before it)
            ' and the list "cat`catch`cattle".
            AIndex.Write(ARecord)
            AIndex.Write(CInt(ALists.Length))
            Dim AList = System.Text.Encoding.ASCII.GetBytes(String.Join("`", ABucket))
            ALists.Write(AList, 0, AList.Length)
            ' Record numbers match the order of the definition table only if the entries were
            ' given in sorted order.
            ARecord += ABucket.Length
        Next
        ' A closing pair after "zz" means bucket n ends where pair n + 1 begins, so 677 pairs of 8
        ' bytes are written.
        AIndex.Write(ARecord)
        AIndex.Write(CInt(ALists.Length))

        Dim ATableWriter As New System.IO.BinaryWriter(ATable)
        ' Each table row is a 4-byte offset into the definitions block and a 2-byte length, both
        ' little-endian from BinaryWriter, written in the order the entries were given.
        For Each AEntry In AEntries
            Dim ADefinition = System.Text.Encoding.ASCII.GetBytes(AEntry.Split("="c)(1))
            ATableWriter.Write(CInt(ADefinitions.Length))
            ATableWriter.Write(CShort(ADefinition.Length))
            ADefinitions.Write(ADefinition, 0, ADefinition.Length)
        Next

        ' The file holds 220 zero bytes, the entry count, the total list size, the index, the
        ' lists, the table and then the definitions.
        Using AFile As New System.IO.BinaryWriter(System.IO.File.Create(AFilePath & "/" & AName & ".ev2"))
            AFile.Write(New Byte(219) {})
            AFile.Write(AEntries.Length)
            AFile.Write(CInt(ALists.Length))
            AFile.Write(CType(AIndex.BaseStream, System.IO.MemoryStream).ToArray())
            AFile.Write(ALists.ToArray())
            AFile.Write(ATable.ToArray())
            AFile.Write(ADefinitions.ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Keeps each form so that Dispose frees it.
    ''' </summary>
    Private Function Open() As Form_Main
        Dim AForm As New Form_Main
        AForms.Add(AForm)
        AForm.Show()
        Return AForm
    End Function

    ''' <summary>
    ''' Single throws when no item has this name or more than one does, so a missing or doubled menu
    ''' entry fails the test.
    ''' </summary>
    Private Sub Pick(ByVal AForm As Form_Main, ByVal AName As String)
        AForm.Menu_Dictionaries.MenuItems.Cast(Of MenuItem)().Single(Function(AItem) AItem.Text = AName).PerformClick()
    End Sub

    Private Sub Search(ByVal AForm As Form_Main, ByVal AText As String)
        AForm.Edit_Search.Text = AText
        AForm.Button_Search.PerformClick()
    End Sub

    ' Raises an event the way the control itself does, through its protected On... method.
    Private Sub Raise(ByVal ATarget As Object, ByVal AMethod As String)
        ' The NonPublic and Instance flags are needed to reach protected methods such as OnClick
        ' and OnPopup.
        ATarget.GetType().GetMethod(AMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ATarget, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub StartAsksForADictionaryAndListsOnlyDictionaryFiles()
        WriteDictionary("Birds", "owl=a night bird")
        ' A file without the .ev2 extension must not show up in the menu.
        System.IO.File.WriteAllText(AFilePath & "/notes.txt", "")

        Dim AForm = Open()

        Assert.Contains("Please tap Menu->Dictionaries to select a working dictionary.", AForm.Web.DocumentText)
        Assert.Equal({"Animals", "Birds"}, AForm.Menu_Dictionaries.MenuItems.Cast(Of MenuItem)().Select(Function(AItem) AItem.Text).OrderBy(Function(AText) AText))
    End Sub

    <Fact>
    Public Sub PickLoadsTheDictionaryRemembersAndChecksIt()
        WriteDictionary("Birds", "owl=a night bird")
        Dim AForm = Open()

        Pick(AForm, "Animals")

        Assert.Contains("Loaded <font color=blue>Animals</font> dictionary which contains 5 definitions.", AForm.Web.DocumentText)
        Assert.Equal("Animals", System.IO.File.ReadAllLines(AFolder & "/Dictionary.ini")(0))
        ' Check marks are read only after Popup is raised, as happens when the menu opens.
        Raise(AForm.Menu_Dictionaries, "OnPopup")
        Assert.Equal({True, False}, AForm.Menu_Dictionaries.MenuItems.Cast(Of MenuItem)().OrderBy(Function(AItem) AItem.Text).Select(Function(AItem) AItem.Checked))
    End Sub

    <Fact>
    Public Sub SearchShowsEachMatchWithItsOwnDefinition()
        Dim AForm = Open()
        Pick(AForm, "Animals")

        ' The search text is capitalised while the words are lowercase, so this match shows the
        ' search ignores case.
        Search(AForm, "Cat")

        Assert.Contains("<b>cat</b> = a small pet<br>", AForm.Web.DocumentText)
        Assert.Contains("<b>catch</b> = to take hold<br>", AForm.Web.DocumentText)
        Assert.Contains("<b>cattle</b> = cows on a farm<br>", AForm.Web.DocumentText)
        Assert.DoesNotContain("dog", AForm.Web.DocumentText)
        Assert.StartsWith("Records: 1-3 ", AForm.Label_Info.Text)
        ' The search has let go of the file.
        System.IO.File.Open(AFilePath & "/Animals.ev2", IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()

        Search(AForm, "cow")

        Assert.Contains("No results for <font color=blue>cow</font>.", AForm.Web.DocumentText)
        Assert.Equal("", AForm.Label_Info.Text)
    End Sub

    <Fact>
    Public Sub ArrowsPageThroughMatchesAHundredAtATime()
        ' The three-digit numbers keep the 250 words in sorted order, and all of them fall in the
        ' "pa" bucket.
        WriteDictionary("Many", Enumerable.Range(0, 250).Select(Function(bX) "pa" & bX.ToString("000") & "=definition " & bX).ToArray())
        Dim AForm = Open()
        Pick(AForm, "Many")

        Search(AForm, "pa")
        Assert.StartsWith("Records: 1-100 ", AForm.Label_Info.Text)
        Assert.Contains("<b>pa099</b> = definition 99<br>", AForm.Web.DocumentText)
        ' The first page hides the left arrow, and the last page (201-250) hides the right one.
        Assert.False(AForm.Picture_Left.Visible)
        Assert.True(AForm.Picture_Right.Visible)

        Raise(AForm.Picture_Right, "OnClick")
        Assert.StartsWith("Records: 101-200 ", AForm.Label_Info.Text)
        Assert.Contains("<b>pa100</b> = definition 100<br>", AForm.Web.DocumentText)
        Assert.DoesNotContain("pa099", AForm.Web.DocumentText)
        Assert.True(AForm.Picture_Left.Visible)
        Assert.True(AForm.Picture_Right.Visible)

        Raise(AForm.Picture_Right, "OnClick")
        Assert.StartsWith("Records: 201-250 ", AForm.Label_Info.Text)
        Assert.Contains("<b>pa249</b> = definition 249<br>", AForm.Web.DocumentText)
        Assert.True(AForm.Picture_Left.Visible)
        Assert.False(AForm.Picture_Right.Visible)

        Raise(AForm.Picture_Left, "OnClick")
        Assert.StartsWith("Records: 101-200 ", AForm.Label_Info.Text)
    End Sub

    <Fact>
    Public Sub HelpShowsTheHelpTextWithTheVersion()
        Dim AForm = Open()

        AForm.Menu_Help.PerformClick()

        Assert.Contains("<b>Pocket Dictionary 2.4</b>", AForm.Web.DocumentText)
        Assert.Contains("Thank you for using Pocket Dictionary.", AForm.Web.DocumentText)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Dim AForm = Open()

        AForm.Menu_Exit.PerformClick()

        Assert.False(AForm.Visible)
    End Sub

    <Fact>
    Public Sub RestartLoadsTheRememberedDictionaryOrSaysItIsGone()
        ' This form writes Dictionary.ini. Each later Open starts from that file.
        Pick(Open(), "Animals")

        Assert.Contains("Loaded <font color=blue>Animals</font> dictionary", Open().Web.DocumentText)

        System.IO.File.Delete(AFilePath & "/Animals.ev2")
        Assert.Contains("Dictionary file 'Animals' does not exist.", Open().Web.DocumentText)
    End Sub

    <Fact>
    Public Sub SearchNeedsAReadableDictionaryAndTwoLetters()
        Dim AForm = Open()

        Search(AForm, "cat")
        Assert.Contains("No dictionary selected.", AForm.Web.DocumentText)

        Pick(AForm, "Animals")
        ' "a " has two characters, yet the form still asks for two, so the trailing space does not
        ' count.
        Search(AForm, "a ")
        Assert.Contains("Please enter at least two characters in the search box.", AForm.Web.DocumentText)

        ' The dictionary is already picked, so this search reaches the read step and fails there.
        ' It also clears the record label.
        System.IO.File.Delete(AFilePath & "/Animals.ev2")
        Search(AForm, "cat")
        Assert.Contains("Could not read dictionary file.", AForm.Web.DocumentText)
        Assert.Equal("", AForm.Label_Info.Text)
    End Sub

End Class
