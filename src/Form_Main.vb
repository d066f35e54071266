''' <summary>
''' Looks up words in a binary .ev2 dictionary file chosen from the Dictionaries folder beside the
''' executable, and shows matching definitions as HTML in the Web control. On load the form reads
''' the last dictionary name from Dictionary.ini, lists the .ev2 files as menu items and calls
''' LoadIndex, which reads two counts from the file and, on success, writes the name back to the ini
''' file. Search maps the first two typed letters to an index slot, reads that slot's word list into
''' List_Words, caches it under the key ALastSearch, and reads the definition of each prefix match.
''' Results come in pages of 100, with ALimit holding the page number; the arrow pictures and arrow
''' keys change the page, and each page is produced by a fresh Search call.
''' </summary>
Public Class Form_Main

    ' Buffer for storing dictionary words
    Public List_Words() As String
    ' Is dictionary loaded ?
    Public bDictionaryLoaded As Boolean = False

    ' Application
    ' Folder where dictionaries are stored.
    Public AFilePath As String
    ' Dictionary filename (without extension).
    Public AFileName As String
    Public AHTMLContent As String
    ''' <summary>
    ''' Word count read by LoadIndex; Search multiplies it by 6 to step past the per-word record
    ''' table to the start of the definition text.
    ''' </summary>
    Public ADictionaryWords As Integer
    ''' <summary>
    ''' Offset read by LoadIndex; Search adds it to 5644 to reach the per-word record table.
    ''' </summary>
    Public ADictionaryDefinition As Integer
    ''' <summary>
    ''' Zero-based results page; Search skips ALimit*100 matches before it shows any, and
    ''' Picture_Right_Click keeps it at 9 or below.
    ''' </summary>
    Public ALimit As Integer = 0
    ''' <summary>
    ''' Two-letter key of the word list now held in List_Words; empty means nothing is cached.
    ''' </summary>
    Public ALastSearch As String = ""
    Public ADictionaryVersion As String = "Pocket Dictionary 2.4"
    Public ADictionaryHeader As String = "<html><body><center><b>Pocket Dictionary</b></center><br>"

    ' Application startup
    Private Sub Form_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set current path for searching dictionaries
        AFilePath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Dictionaries"

        ' The label shows the version until LoadIndex or Search replaces it.
        Label_Info.Text = ADictionaryVersion

        ' Starting empty means that, with no readable ini file, LoadIndex shows the
        ' select-a-dictionary prompt.
        AFileName = ""

        ' Read application settings (if available)
        SettingsRead()

        ' Enumerate dictionaries
        EnumerateDictionaries()

        ' Load dictionary
        LoadIndex()

    End Sub

    ' Read settings
    Private Sub SettingsRead()
        Dim AFile As String
        Dim ARead As System.IO.StreamReader
        Dim AException As Exception

        ' Any read failure is swallowed, leaving AFileName as it was, which is empty at startup.
        Try
            AFile = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Dictionary.ini"

            If System.IO.File.Exists(AFile) = False Then
                Exit Sub
            End If

            ' If "dictionary.ini" file exists, read the settings from that file.
            ARead = System.IO.File.OpenText(AFile)

            ' Only the first line is used because the loop exits after one read; an empty file
            ' leaves AFileName unchanged.
            While ARead.Peek <> -1
                AFileName = ARead.ReadLine()
                Exit While
            End While

            ARead.Close()
        Catch AException
        End Try

    End Sub

    ' Save application settings
    Private Sub SettingsWrite()
        Dim AFile As String
        Dim AWrite As System.IO.StreamWriter
        Dim AException As Exception

        Try
            AFile = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Dictionary.ini"

            ' Deleting and then recreating the file leaves it holding only the current name;
            ' errors are ignored, so a failed write does not stop a load.
            If System.IO.File.Exists(AFile) = True Then
                System.IO.File.Delete(AFile)
            End If

            AWrite = System.IO.File.CreateText(AFile)

            AWrite.WriteLine(AFileName)
            AWrite.Close()
        Catch AException
        End Try

    End Sub

    ' Display help screen
    Private Sub DisplayHelp()
        ' This replaces any results on screen; the next search or dictionary load redraws the
        ' page.
        Web.DocumentText = "<html><body><center><b>" & ADictionaryVersion & "</b></center><br>Thank you for using Pocket Dictionary. Pocket Dictionary it's a freeware PocketPC software which runs on Windows Mobile 2003, 5, 6 and greather. <br><br><br><b>Copyright</b>: John Sample<br><b>Website</b>: <a href='http://www.sample-apps.example/pocket-dictionary/pocketpc.html'>http://www.sample-apps.example</a></div></body></html>"
    End Sub


    ' Load dictionary file and read dictionary index.
    Private Sub LoadIndex()
        Dim ABinaryRead As System.IO.BinaryReader
        Dim AFileStream As System.IO.FileStream = Nothing
        Dim AException As Exception


        ' Empty filename ?
        If AFileName = "" Then
            ' Returns before any state is reset, so bDictionaryLoaded keeps its previous value.
            Web.DocumentText = ADictionaryHeader & "Please tap Menu->Dictionaries to select a working dictionary."
            Exit Sub
        End If

        If System.IO.File.Exists(AFilePath & "\" & AFileName & ".ev2") = False Then
            Web.DocumentText = ADictionaryHeader & "<font color=red>ERROR</font>: Dictionary file '" & AFileName & "' does not exist. Please tap Menu->Dictionaries to select another dictionary."
            Exit Sub
        End If


        ' Reset search status
        ALastSearch = ""

        ' The cached word list may belong to another file, so the cache key was just cleared; the
        ' arrows are hidden because the old paging no longer applies.
        Picture_Left.Visible = False
        Picture_Right.Visible = False

        ' The flag stays false if any read below throws, and Search then refuses to run.
        bDictionaryLoaded = False

        Try

            AFileStream = New System.IO.FileStream(AFilePath & "\" & AFileName & ".ev2", System.IO.FileMode.Open, System.IO.FileAccess.Read)

            ' BinaryReader reads little-endian, so the two counts come from bytes 220–223 and
            ' 224–227.
            AFileStream.Seek(220, System.IO.SeekOrigin.Begin)

            ABinaryRead = New System.IO.BinaryReader(AFileStream)

            ' The UInt32 is converted to Integer; a value above Integer.MaxValue throws during
            ' conversion and ends up in the Catch.
            ADictionaryWords = ABinaryRead.ReadUInt32()

            ADictionaryDefinition = ABinaryRead.ReadUInt32()

            bDictionaryLoaded = True

        Catch AException
            ' The version label is cleared so the error message is the only status shown.
            Label_Info.Text = ""
            Web.DocumentText = ADictionaryHeader & "<font color=red>ERROR</font>: Could not read dictionary file.<br>Possible causes:<br>-Dictionary database is corupted<br>-You don't have enough RAM memory free space."
            Exit Sub
        Finally
            ' Finally closes the stream on both paths, including the Exit Sub inside Catch.
            If AFileStream IsNot Nothing Then
                AFileStream.Close()
            End If
        End Try


        ' Dictionary loaded 
        bDictionaryLoaded = True

        Label_Info.Text = ADictionaryVersion
        Web.DocumentText = ADictionaryHeader & "Loaded <font color=blue>" & AFileName & "</font> dictionary which contains " & ADictionaryWords & " definitions." & "<br><br><font color=blue>Searching Tips</font><br>- Enter at least two characters to start searching. You will get results starting with provided keyword.<br>- You can use Left, Right, Up, Down and Enter keys to navigate in dicionary results."

        ' The name is saved only after a successful load, so an unreadable file is not remembered
        ' for the next start.
        SettingsWrite()

    End Sub


    ' Enumerate dictionaries from dictionaries directory.
    Public Sub EnumerateDictionaries()
        Dim AMenuItem As System.Windows.Forms.MenuItem
        Dim AFileDirectory As System.IO.DirectoryInfo
        Dim AFiles() As System.IO.FileInfo
        Dim AFile As System.IO.FileInfo

        ' A DirectoryInfo can be built before the folder exists, because GetFiles reads the disk
        ' only when it is called.
        AFileDirectory = New System.IO.DirectoryInfo(AFilePath)

        ' Creating the folder on first run lets GetFiles return an empty array instead of
        ' throwing.
        If System.IO.Directory.Exists(AFilePath) = False Then
            System.IO.Directory.CreateDirectory(AFilePath)
        End If

        ' Clearing first keeps repeated calls from duplicating entries.
        Menu_Dictionaries.MenuItems.Clear()

        AFiles = AFileDirectory.GetFiles()

        For Each AFile In AFiles

            ' A name shorter than five characters cannot hold both a name and ".ev2".
            If Len(AFile.Name) < 5 Then
                Continue For
            End If

            ' Mid from position Len-3 gives the last four characters; the comparison is
            ' case-sensitive, so "X.EV2" is skipped.
            If Mid(AFile.Name, Len(AFile.Name) - 3) <> ".ev2" Then
                Continue For
            End If

            AMenuItem = New System.Windows.Forms.MenuItem
            ' The text is the name without its extension; Menu_Dict_Click stores it in AFileName
            ' and Menu_Dictionaries_Popup compares against it.
            AMenuItem.Text = Mid(AFile.Name, 1, Len(AFile.Name) - 4)
            Me.Menu_Dictionaries.MenuItems.Add(AMenuItem)
            AddHandler AMenuItem.Click, AddressOf Menu_Dict_Click

        Next

    End Sub

    ' Menu item "select dictionary".
    Private Sub Menu_Dict_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Dict.Click
        Dim AMenuItem As System.Windows.Forms.MenuItem

        ' sender is the clicked item; this handler is shared by every enumerated entry and by
        ' Menu_Dict.
        AMenuItem = sender

        ' Set new dictionary name
        AFileName = AMenuItem.Text

        ' Load dictionary index
        LoadIndex()

    End Sub


    ' Search button clicked
    Private Sub Button_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Search.Click
        ' Check that user provided 2 or more characters.
        If Len(Me.Edit_Search.Text) < 2 Then
            ' Search repeats this check after trimming; this one stops before the page number is
            ' reset.
            MsgBox("Please enter at least two characters in the search box.")
            Exit Sub
        End If

        ' Search from the beginning.
        Me.ALimit = 0

        ' Search runs synchronously on the UI thread, so the button stays disabled until it
        ' returns.
        Me.Button_Search.Enabled = False

        Search()

        Me.Button_Search.Enabled = True

    End Sub

    ' Searching dictionary.
    Private Sub Search()
        Dim bIndex As UInt32
        Dim bDefinitionSize As UInt16
        ' Position in index.
        Dim bNextFirstRecord, bListEnd As UInt32
        Dim bLength As Integer
        Dim bDictionaryText As String
        Dim bDictionaryDefinition As String
        Dim bTextHTML As String
        Dim bX As Integer
        Dim bCount As Integer = 0
        Dim bLoop As Integer = 0
        Dim bTicks As Long

        ' Flags
        Dim bChar1, bChar2 As Char
        Dim bFirstRecord, bListStart As UInt32
        Dim AFileStream As System.IO.FileStream = Nothing

        ' This flag is set only by a successful LoadIndex.
        If bDictionaryLoaded = False Then
            Web.DocumentText = ADictionaryHeader & "<font color=red>ERROR</font>: No dictionary selected. Please tap Menu->Dictionaries to select a dictionary."
            Exit Sub
        End If

        ' Trim spaces from search
        Dim ASearch As String

        ' Trimming happens before the length check, so "  a " counts as one character.
        ASearch = Trim(Me.Edit_Search.Text)

        ' Check that user provided 2 or more characters.
        If Len(ASearch) < 2 Then
            Web.DocumentText = ADictionaryHeader & "Please enter at least two characters in the search box."
            Exit Sub
        End If

        ' LCase all characters
        ASearch = ASearch.ToLower()

        ' Length of term provided by user
        bLength = Len(ASearch)

        ' Hide LEFT and RIGHT buttons.
        Picture_Left.Visible = False
        Picture_Right.Visible = False

        Me.Label_Info.Text = "Searching..."

        Try

            ' Buffer for storing word position.
            bFirstRecord = 0
            bNextFirstRecord = 0
            bListStart = 0
            bListEnd = 0


            ' Start definition search.
            bTextHTML = "<center><b>" & AFileName & "</b></center><br>"

            ' Read dictionary
            AFileStream = New System.IO.FileStream(AFilePath & "\" & AFileName & ".ev2", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim ABinaryRead As New System.IO.BinaryReader(AFileStream)

            ' Number of records displayed
            bCount = 0

            ' Position
            bLoop = 0

            ' Record time
            bTicks = Environment.TickCount


            ' POSITION: Seek to position 

            ' Get first 2 characters
            bChar1 = ASearch.Chars(0)
            bChar2 = ASearch.Chars(1)


            ' Maps the two letters to a slot in base 26: "ab" gives 0*26+1 = 1, and "zz" gives
            ' 25*26+25 = 675.
            bX = (Asc(bChar1) - Asc("a")) * 26 + Asc(bChar2) - Asc("a")

            ' Outside the 676 entries no word is indexed, so nothing can match.
            If bX < 0 Or bX > 675 Then
                Me.Label_Info.Text = ""
                Web.DocumentText = bTextHTML & "No results for <font color=blue>" & ASearch & "</font>."
                Exit Sub
            End If

            ' Each slot is 8 bytes. Reading 16 bytes takes this slot's first record and list start
            ' plus the next slot's two values, which mark where this list ends; for "ab" the seek
            ' is to 228+8 = 236.
            AFileStream.Seek(228 + bX * 8, System.IO.SeekOrigin.Begin)

            bFirstRecord = ABinaryRead.ReadUInt32()
            bListStart = ABinaryRead.ReadUInt32()

            bNextFirstRecord = ABinaryRead.ReadUInt32()
            bListEnd = ABinaryRead.ReadUInt32()


            ' HEADER. Start definition list


            ' Read definition list if not already done.
            If ALastSearch <> Mid(ASearch, 1, 2) Then

                ' The list spans bListEnd-bListStart characters starting at 5644+bListStart;
                ' ReadChars counts characters under the reader's default UTF-8 decoding.
                AFileStream.Seek(5644 + bListStart, System.IO.SeekOrigin.Begin)

                Dim ABuffer As String

                ABuffer = New String(ABinaryRead.ReadChars(bListEnd - bListStart))

                ' Words are separated by "`"; a word's place in this array plus bFirstRecord gives
                ' its record number.
                List_Words = ABuffer.Split("`")

                ' The array now holds the words, so the joined text is dropped.
                ABuffer = ""

            End If

            ' The key is stored after the read, so a later search or page change with the same two
            ' letters reuses List_Words.
            ALastSearch = Mid(ASearch, 1, 2)


            For bX = 0 To List_Words.Length - 1

                bDictionaryText = Me.List_Words(bX)

                ' A word shorter than the search text cannot start with it, and Substring would
                ' throw on it.
                If Len(bDictionaryText) < bLength Then
                    Continue For
                End If

                If bDictionaryText.Substring(0, bLength) <> ASearch Then
                    Continue For
                End If

                ' Determine current position in definition.
                If ALimit > 0 And bLoop < ALimit * 100 Then
                    ' Fast forward
                    bLoop += 1
                    ' The first ALimit*100 matches are counted in bLoop and skipped without
                    ' reading their definitions; on page 2 (ALimit=1), matches 1–100 are passed
                    ' over.
                    Continue For
                End If

                ' Read definition offset, definitions size and definition from dictionary.
                AFileStream.Seek(5644 + ADictionaryDefinition + (bX + bFirstRecord) * 6, System.IO.SeekOrigin.Begin)

                ' Each word's record is 6 bytes, a UInt32 offset followed by a UInt16 length, at
                ' index bX+bFirstRecord; for example, bFirstRecord 500 and bX 3 seek to
                ' 5644+ADictionaryDefinition+3018.
                bIndex = ABinaryRead.ReadUInt32()
                bDefinitionSize = ABinaryRead.ReadUInt16()

                ' Read definition from dictionary.
                AFileStream.Seek(5644 + ADictionaryDefinition + ADictionaryWords * 6 + bIndex, System.IO.SeekOrigin.Begin)

                ' The offset is relative to the end of all ADictionaryWords records, where the
                ' definition text begins.
                bDictionaryDefinition = New String(ABinaryRead.ReadChars(bDefinitionSize))

                ' The definition is placed into the page as it was read, so any markup in it is
                ' rendered.
                bTextHTML += "<b>" & bDictionaryText & "</b> = " & bDictionaryDefinition & "<br>" & vbCrLf

                bCount += 1

                ' A full page of 100 ends the scan, and reaching exactly 100 is what shows the
                ' next-page arrow.
                If bCount = 100 Then
                    ' Stop search after 100 words.
                    Exit For
                End If

            Next '/This record

            Me.Label_Info.Text = ""

            ' Anything found ?
            If bCount > 0 Then
                ' For ALimit=2 and 37 hits, the label reads "Records: 201-237" followed by the
                ' elapsed ticks.
                Me.Label_Info.Text = "Records: " & (ALimit * 100) + 1 & "-" & (ALimit * 100) + bCount & " Time: " & Environment.TickCount - bTicks & "ms"
            End If


            ' Nothing found ?
            If bCount = 0 Then
                ' The right arrow shows only after a full page, and the left arrow only when the
                ' page is above 0.
                bTextHTML += "No results for <font color=blue>" & ASearch & "</font>."
            End If

            ' Hide/show ">" button
            Picture_Right.Visible = (bCount = 100)

            ' Hide/show "<" button
            Picture_Left.Visible = (ALimit > 0)

            Web.DocumentText = bTextHTML

        Catch AException As Exception
            ' Any I/O or decoding failure discards the partial HTML and shows a single error line.
            Me.Label_Info.Text = ""
            Web.DocumentText = ADictionaryHeader & "<font color=red>ERROR</font>: Could not read dictionary file."
            Exit Sub
        Finally
            ' The stream is closed on every exit from the Try, including the early no-results
            ' return.
            If AFileStream IsNot Nothing Then
                AFileStream.Close()
            End If
        End Try
    End Sub

    ' Previous
    Private Sub Picture_Left_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picture_Left.Click

        ALimit -= 1

        ' The clamp keeps the page at 0 if the handler runs while the first page is shown.
        If ALimit < 0 Then
            ALimit = 0
        End If

        Search()

    End Sub

    ' Next
    Private Sub Picture_Right_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picture_Right.Click

        ALimit += 1

        ' Limit Maximum definitions to 1000 in order to avoid system slowdown.
        If ALimit > 9 Then
            ' Page 9 covers records 901–1000; a tenth step is undone and Search is not rerun, so
            ' the shown page stays.
            ALimit = 9
            MsgBox("Only first 1000 records are displayed. Please redefine your search.")
            Exit Sub
        End If

        Search()

    End Sub

    ' Keys pressed
    Private Sub Form_Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Up Then
        End If

        If e.KeyCode = Keys.Down Then
        End If

        If e.KeyCode = Keys.Left Then
            ' Arrow keys act only while the matching picture is visible, so key paging follows the
            ' same limits as tapping.
            If Picture_Left.Visible = True Then
                Picture_Left_Click(sender, e)
            End If
        End If

        If e.KeyCode = Keys.Right Then
            If Picture_Right.Visible = True Then
                Picture_Right_Click(sender, e)
            End If
        End If

        If e.KeyCode = Keys.Enter Then
            ' Enter starts a new search from page 0 through the button handler, including its
            ' two-character check.
            Button_Search_Click(sender, e)
        End If

    End Sub

    ' Exit program
    Private Sub Menu_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Exit.Click
        Application.Exit()
    End Sub

    ' Display help
    Private Sub Menu_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Help.Click
        DisplayHelp()
    End Sub
    
    ' Update menu as needed.
    Private Sub Menu_Dictionaries_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Dictionaries.Popup
        Dim bX As Integer

        For bX = 0 To Menu_Dictionaries.MenuItems.Count - 1
            ' Each time the menu opens, the item whose text equals the current dictionary name is
            ' checked and every other item is unchecked.
            Menu_Dictionaries.MenuItems(bX).Checked = (Menu_Dictionaries.MenuItems(bX).Text = AFileName)
        Next

    End Sub

End Class
