' Sorts search results in the order chosen on screen, takes a bracketed day or day range out of a
' search string, samples random data lines from a file under its header, flags or clears spam,
' builds new project folders from matching items, and writes a token frequency list. Every item
' array here is 1-based, with element 0 unused. The methods read and write form-wide globals such
' as the per-item arrays, the data folder and the active project name. When building a project
' without empty feeds, MakeListOfUsedFeedsInOrder must run first. Its feed renumbering is then
' shared by CopyUsedRSSFeeds and the indexed-feed printer.
Imports System.Text
Imports System.IO


Partial Friend Class frmSearch

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' iMatchingItemID is never reordered. Only iResultsIndex is filled, with positions 1..count,
    ''' so callers read the k-th result as iMatchingItemID(iResultsIndex(k)). iResultsIndex needs at
    ''' least count + 1 elements.
    ''' </summary>
    Private Sub SortResultsAsSpecifiedOnScreen(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer, ByRef iResultsIndex() As Integer)

        'Reorders the array iMatchingItemID based on the type of ordering selected on the screen
        'This function assumes that the feeds and items have already been indexed.

        If iMatchingItemIDCount < 1 Then Exit Sub
        'Start with the data in order
        Dim i As Integer
        ' The order starts as identity. It stays that way when no Case matches the combo text, or
        ' when a retweet sort exits early for lack of counts.
        For i = 1 To iMatchingItemIDCount
            iResultsIndex(i) = i
        Next i

        'then sort it
        Select Case cboSortBy.Text
            Case "Retweets/rating (descending)"
                If igFeedItemCitations Is Nothing Then
                    MsgBox("No retweet counts to sort!")
                    Exit Sub
                End If
                ' The array is declared with upper bound count, so it has count + 1 elements with
                ' slot 0 unused. Each key is copied to the same position as its item, which lets
                ' the sort permute positions held in iResultsIndex.
                Dim iCitationCount(iMatchingItemIDCount) As Integer
                For i = 1 To iMatchingItemIDCount
                    iCitationCount(i) = igFeedItemCitations(iMatchingItemID(i))
                Next i
                ' The keys are sorted together with iResultsIndex over positions 1..count. The
                ' sentiment and author cases below follow the same pattern with different keys.
                QuickSortNumbersDescendingViaIndex(iCitationCount, iResultsIndex, 1, iMatchingItemIDCount)
            Case "Retweets/rating (ascending)"
                If igFeedItemCitations Is Nothing Then
                    MsgBox("No retweet counts to sort!")
                    Exit Sub
                End If
                Dim iCitationCount(iMatchingItemIDCount) As Integer
                For i = 1 To iMatchingItemIDCount
                    iCitationCount(i) = igFeedItemCitations(iMatchingItemID(i))
                Next i
                QuickSortNumbersViaIndex(iCitationCount, iResultsIndex, 1, iMatchingItemIDCount)
            Case "Date (descending)"
                For i = 1 To iMatchingItemIDCount
                    ' This only reverses the input order, for example count 3 gives 3, 2, 1. The
                    ' result is date-descending only if iMatchingItemID is already in ascending
                    ' date order.
                    iResultsIndex(i) = iMatchingItemIDCount - i + 1
                Next i
            Case "Positive sentiment (descending)"
                Dim iItemPosEmo(iMatchingItemIDCount) As Integer
                For i = 1 To iMatchingItemIDCount
                    iItemPosEmo(i) = igItemPosEmo(iMatchingItemID(i))
                Next i
                QuickSortNumbersDescendingViaIndex(iItemPosEmo, iResultsIndex, 1, iMatchingItemIDCount)
            Case "Positive sentiment (ascending)"
                Dim iItemPosEmo(iMatchingItemIDCount) As Integer
                For i = 1 To iMatchingItemIDCount
                    iItemPosEmo(i) = igItemPosEmo(iMatchingItemID(i))
                Next i
                QuickSortNumbersViaIndex(iItemPosEmo, iResultsIndex, 1, iMatchingItemIDCount)
            Case "Negative sentiment (descending)"
                Dim iItemNegEmo(iMatchingItemIDCount) As Integer
                For i = 1 To iMatchingItemIDCount
                    iItemNegEmo(i) = igItemNegEmo(iMatchingItemID(i))
                Next i
                QuickSortNumbersDescendingViaIndex(iItemNegEmo, iResultsIndex, 1, iMatchingItemIDCount)
            Case "Negative sentiment (ascending)"
                Dim iItemNegEmo(iMatchingItemIDCount) As Integer
                For i = 1 To iMatchingItemIDCount
                    iItemNegEmo(i) = igItemNegEmo(iMatchingItemID(i))
                Next i
                QuickSortNumbersViaIndex(iItemNegEmo, iResultsIndex, 1, iMatchingItemIDCount)
            Case "Author (alphabetical)"
                Dim sFeedName(iMatchingItemIDCount) As String
                For i = 1 To iMatchingItemIDCount
                    ' The key is the name of the feed the item belongs to, found through
                    ' igFeedOfItem.
                    sFeedName(i) = sgFeedName(igFeedOfItem(iMatchingItemID(i)))
                Next i
                QuickSortStringsViaIndex(sFeedName, iResultsIndex, 1, iMatchingItemIDCount)
            Case "Random"
                Dim dRandomNumber(iMatchingItemIDCount) As Double
                ' Randomize seeds Rnd from the system timer, so sorting on these random keys gives
                ' a different shuffle on each call.
                Randomize()
                For i = 1 To iMatchingItemIDCount
                    dRandomNumber(i) = Rnd()
                Next i
                QuickSortDoubleViaIndex(dRandomNumber, iResultsIndex, 1, iMatchingItemIDCount)
        End Select
    End Sub

    ''' <summary>
    ''' Returns the number inside the first [..] pair and removes that bracketed text from sSearch.
    ''' If there is no "[" or no later "]", it returns 0 and leaves sSearch unchanged.
    ''' </summary>
    Private Function i_GetLastDayFromSearch(ByRef sSearch As String) As Integer

        'If the specified date syntax is in the search return it as an integer.
        'Remove any date syntax from search (UI and other functions only need search terms with no dates syntax)

        Dim iStart As Integer
        iStart = sSearch.IndexOf("[")

        If iStart < 0 Then
            i_GetLastDayFromSearch = 0
            Exit Function
        End If

        Dim iEnd As Integer = sSearch.IndexOf("]", iStart)
        If iEnd < 0 Then
            i_GetLastDayFromSearch = 0
            Exit Function
        End If

        Try
            Dim iLastDay As Integer
            ' The substring length iEnd - iStart includes the closing "]". Val stops reading at
            ' the first non-numeric character, so it ignores the bracket. For "cat [12] dog",
            ' iStart is 4 and iEnd is 7, so Val("12]") gives 12. The search then becomes "cat
            ' dog", with two spaces.
            iLastDay = Val(sSearch.Substring(iStart + 1, iEnd - iStart))
            If iEnd < sSearch.Length Then
                If iStart > 0 Then
                    sSearch = sSearch.Substring(0, iStart) & sSearch.Substring(iEnd + 1)
                Else
                    sSearch = sSearch.Substring(iEnd + 1)
                End If
            Else
                If iStart > 0 Then
                    sSearch = sSearch.Substring(0, iStart)
                Else
                    sSearch = ""
                End If
            End If
            i_GetLastDayFromSearch = iLastDay
        Catch ex As Exception
            ' An exception before the reassignment, such as an Integer overflow from Val, leaves
            ' sSearch unchanged and returns 0.
            i_GetLastDayFromSearch = 0
        End Try

    End Function

    Private Sub GetDateRangeFromSearch(ByRef sSearch As String, ByRef iFirstDay As Integer, ByRef iLastDay As Integer)

        'This function assumes that both date and other search terms are present in the search string
        'Remove any date syntax from search (UI and other functions only need search terms with no dates syntax)
        'If the first day is negative, returns 1 as the first day.

        iFirstDay = 1
        ' These defaults, day 1 to the last ordered time-series file, are returned whenever no
        ' complete bracket pair is found.
        iLastDay = igOrderedTimeSeriesFileCount

        Dim iStart As Integer
        iStart = sSearch.IndexOf("[")

        If iStart < 0 Then
            Exit Sub
        End If

        Dim iEnd As Integer = sSearch.IndexOf("]", iStart)
        If iEnd < 0 Then
            Exit Sub
        End If

        Try
            Dim sDates() As String
            Dim sDateString As String
            sDateString = sSearch.Substring(iStart + 1, iEnd - iStart)
            ' For "[3-7] cat", the text "3-7]" becomes "3 7]". Splitting it gives "3" and "7]", so
            ' Val returns 3 and 7. The search then becomes " cat".
            sDateString = sDateString.Replace("-", " ") 'gets rid of the dash between the first and last days
            sDates = sDateString.Split(" "c)
            iFirstDay = Val(sDates(0))
            ' Only negative values are raised to 1. A first day of 0 is kept.
            If iFirstDay < 0 Then
                iFirstDay = 1
            End If

            ' A single value such as "[5]" sets both days to 5, and that value is not capped at
            ' the file count.
            If UBound(sDates) = 0 Then
                iLastDay = iFirstDay
            Else
                iLastDay = Val(sDates(1))
                ' Any value outside [first, file count] falls back to the file count. "[3 - 7]"
                ' splits on each space, so sDates(1) is empty and Val gives 0. That value is below
                ' 3, so the last day becomes the file count.
                If iLastDay < iFirstDay OrElse iLastDay > igOrderedTimeSeriesFileCount Then iLastDay = igOrderedTimeSeriesFileCount
            End If

            If iEnd < sSearch.Length Then
                If iStart > 0 Then
                    sSearch = sSearch.Substring(0, iStart) & sSearch.Substring(iEnd + 1)
                Else
                    sSearch = sSearch.Substring(iEnd + 1)
                End If
            Else
                If iStart > 0 Then
                    sSearch = sSearch.Substring(0, iStart)
                Else
                    sSearch = ""
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' The line count minus one is the number of data lines below the header.
    ''' </summary>
    Private Sub ExtractRandomLinesOfFilePlusHeader(ByRef sSourceFile As String, ByVal iLinesToSelect As Integer, ByRef sTargetFile As String)

        'Selects iLinesToSelect at random from a file.
        'Retains the first line (the header) in the file.
        'Use this for creating test files where you compare two or more files skipping the header in each case

        Dim iSourceLineCount As Integer
        iSourceLineCount = i_CountLinesInFile(sSourceFile, False) - 1  'take header into account 
        Application.DoEvents()

        'if you're selecting everthing just copy the descriptions
        If iLinesToSelect >= iSourceLineCount Then
            ' File.Copy with overwrite replaces a target that already exists.
            System.IO.File.Copy(sSourceFile, sTargetFile, True)
            ' When all data lines are asked for, the whole file, header included, is copied
            ' instead of sampled.
            Exit Sub
        End If


        Dim i As Integer
        Dim iLineNumber(iSourceLineCount) As Integer
        Dim bSelectLine(iSourceLineCount) As Boolean
        Dim fRandomNumber(iSourceLineCount) As Single

        Randomize()
        For i = 1 To iSourceLineCount
            iLineNumber(i) = i
            ' Each data line number gets a random key. Sorting keys and line numbers together
            ' shuffles the line numbers, and the first iLinesToSelect of them are then flagged.
            fRandomNumber(i) = Rnd()
        Next i

        QuickSortNumbersWithNumbers(fRandomNumber, iLineNumber, 1, iSourceLineCount)
        Application.DoEvents()

        For i = 1 To iLinesToSelect
            ' A count of zero or less flags nothing, so only the header is written.
            bSelectLine(iLineNumber(i)) = True
        Next i

        Dim srSourceFile As StreamReader
        Dim swNewFile As StreamWriter
        Dim sThisLine As String
        srSourceFile = New StreamReader(sSourceFile)

        ' The writer opens in overwrite mode, so an existing target file is replaced rather than
        ' added to.
        swNewFile = New StreamWriter(sTargetFile, False, System.Text.Encoding.UTF8)
        sThisLine = srSourceFile.ReadLine()
        If sThisLine Is Nothing Then
            'do nothing
        Else
            'print out the header
            swNewFile.WriteLine(sThisLine)
            sThisLine = srSourceFile.ReadLine()
            ' i is reused here as the data-line counter. Lines are written in source order, so the
            ' sample keeps the original line order even though the choice is random.
            i = 0
        End If

        Do Until sThisLine Is Nothing
            i = i + 1
            If bSelectLine(i) Then
                swNewFile.WriteLine(sThisLine)
                Application.DoEvents()
            End If

            sThisLine = srSourceFile.ReadLine()
        Loop

        swNewFile.Close()
        srSourceFile.Close()
    End Sub

    ''' <summary>
    ''' iSpam 2 marks every listed item as spam, and -2 clears the flag. Any other value leaves
    ''' bgItemIsSpam untouched.
    ''' </summary>
    Private Sub MarkResultsAsSpam(ByRef iItemID() As Integer, ByVal iItemIDCount As Integer, ByVal iSpam As Integer)
        Dim i As Integer
        If iSpam = 2 Then
            For i = 1 To iItemIDCount
                bgItemIsSpam(iItemID(i)) = True
            Next i
        ElseIf iSpam = -2 Then
            For i = 1 To iItemIDCount
                bgItemIsSpam(iItemID(i)) = False
            Next i
        End If
    End Sub

    ''' <summary>
    ''' One trailing backslash is trimmed before the existence check. If the folder already exists,
    ''' the cursor is reset and nothing is created. The whole rssindex.txt is copied, so every feed
    ''' of the source project is kept, including feeds with no matching items.
    ''' </summary>
    Private Sub MakeNewProjectFromItemsMatchingSearch_IncludeEmptyFeeds(ByRef sNewProjectName As String, ByRef sSearch As String, ByRef iMatchingFeedID() As Integer, ByVal iMatchingFeedIDCount As Integer)


        If sNewProjectName.LastIndexOf("\") = sNewProjectName.Length - 1 Then
            sNewProjectName = sNewProjectName.Substring(0, Len(sNewProjectName) - 1)
        End If

        If Directory.Exists(sgRSSDataFolder & sNewProjectName) Then
            MsgBox("Error! Project already exists!")
            Me.Cursor = Cursors.Default
            Exit Sub
        Else
            Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName)
        End If

        'Copy in the index and Banned TimeSeries.
        sNewProjectName = sNewProjectName & "\"
        ' The backslash added above lets each later concatenation form a path inside the new
        ' project folder.
        FileCopy(sgRSSDataFolder & sgActiveProject & "rssindex.txt", sgRSSDataFolder & sNewProjectName & "rssindex.txt")

        If File.Exists(sgRSSDataFolder & sgActiveProject & "indexing options.txt") Then
            FileCopy(sgRSSDataFolder & sgActiveProject & "indexing options.txt", sgRSSDataFolder & sNewProjectName & "indexing options.txt")
        End If

        If File.Exists(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt") Then
            FileCopy(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", sgRSSDataFolder & sNewProjectName & "Banned TimeSeries.txt")
        End If

        'Create directories.
        Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName & "time series plain text")


        Dim iStartDay As Integer
        Dim wFile As System.IO.StreamWriter
        Dim sOldProjectAbout As String
        'Make the about file.
        Try
            ' If about.txt cannot be read, the exception is swallowed and sOldProjectAbout stays
            ' Nothing. WriteLine then writes an empty line for it.
            sOldProjectAbout = s_GetContentsOfFile(sgRSSDataFolder & sgActiveProject & "about.txt")
        Catch ex As Exception

        End Try
        ' The writer opens in append mode. The folder was just created, so the file normally
        ' starts empty.
        wFile = New StreamWriter(sgRSSDataFolder & sNewProjectName & "about.txt", True, System.Text.Encoding.UTF8)
        ' Str puts a leading space before a non-negative number, so 25 gives " 25". That is why
        ' "with" has no trailing space.
        wFile.WriteLine("Made [" & s_Chop(sNewProjectName) & "] from [" & s_Chop(sgActiveProject) & "] from results of search [" & sSearch & "] with" & Str(iMatchingFeedIDCount) & " matching " & sgItemName & "s.")
        wFile.WriteLine("Information about project used to form this one:")
        wFile.WriteLine(sOldProjectAbout)
        wFile.Close()


        'copy in TimeSeries with those in range and print out those that exist
        FindIDofFirstItemInDateRange(iMatchingFeedID, iMatchingFeedIDCount, iStartDay)
        ' iStartDay receives the item ID returned through FindIDofFirstItemInDateRange, and that
        ' ID is passed on to the printer.
        PrintAllItemsToDateFolders(iMatchingFeedID, iStartDay, iMatchingFeedIDCount, sgRSSDataFolder & sNewProjectName & "time series plain text\")

        Application.DoEvents()

        'create an item ids not consecutive in [project name] file
        wFile = New StreamWriter(sgRSSDataFolder & sNewProjectName & "item ids not consecutive.txt", False)
        ' The marker file is written in overwrite mode and holds only this notice.
        wFile.WriteLine("The item IDs are not consecutive in this project. This will be rectified and this file deleted when the project is indexed.")
        wFile.Close()

        Me.Text = "New project made:" & sNewProjectName
    End Sub
    ''' <summary>
    ''' Only feeds that own at least one matching item are kept, and they are renumbered in
    ''' first-seen order. Items are printed into a "time series" folder using the new feed numbers.
    ''' The "time series plain text" folder is created but is not written to in this method. No
    ''' "Banned TimeSeries.txt" is copied.
    ''' </summary>
    Private Sub MakeNewProjectFromItemsMatchingSearch_ExcludeEmptyFeeds(ByRef sNewProjectName As String, ByRef sSearch As String, ByRef iItemID() As Integer, ByVal iItemIDCount As Integer)

        If sNewProjectName.LastIndexOf("\") = sNewProjectName.Length - 1 Then
            sNewProjectName = sNewProjectName.Substring(0, Len(sNewProjectName) - 1)
        End If

        If Directory.Exists(sgRSSDataFolder & sNewProjectName) Then
            MsgBox("Error! Project already exists!")
            Me.Cursor = Cursors.Default
            Exit Sub
        Else
            Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName)
        End If

        'Get an index of the feeds used and copy the used feeds.
        sNewProjectName = sNewProjectName & "\"
        Dim iFeedIndex() As Integer
        Dim iFeedsUsed As Integer
        ' iFeedIndex starts unallocated and iFeedsUsed starts at 0. MakeListOfUsedFeedsInOrder
        ' sizes the index array and counts from zero.
        MakeListOfUsedFeedsInOrder(iItemID, iItemIDCount, iFeedIndex, iFeedsUsed)
        CopyUsedRSSFeeds(sgRSSDataFolder & sgActiveProject & "rssindex.txt", iFeedIndex, iFeedsUsed, sgRSSDataFolder & sNewProjectName & "rssindex.txt")


        If File.Exists(sgRSSDataFolder & sgActiveProject & "indexing options.txt") Then
            FileCopy(sgRSSDataFolder & sgActiveProject & "indexing options.txt", sgRSSDataFolder & sNewProjectName & "indexing options.txt")
        End If

        'Create directories.
        Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName & "time series plain text")


        Dim iStartDay As Integer
        Dim wFile As System.IO.StreamWriter
        Dim sOldProjectAbout As String
        'Make the about file.
        Try
            sOldProjectAbout = s_GetContentsOfFile(sgRSSDataFolder & sgActiveProject & "about.txt")
        Catch ex As Exception

        End Try
        'Make time series directory
        Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName & "time series")
        ' Unlike the include-empty variant, about.txt is opened in overwrite mode.
        wFile = New StreamWriter(sgRSSDataFolder & sNewProjectName & "about.txt", False, System.Text.Encoding.UTF8)
        wFile.WriteLine("Made [" & s_Chop(sNewProjectName) & "] from [" & s_Chop(sgActiveProject) & "] from results of search [" & sSearch & "] with" & Str(iItemIDCount) & " matching " & sgItemName & "s [no empty].")
        wFile.WriteLine("Information about project used to form this one:")
        wFile.WriteLine(sOldProjectAbout)
        wFile.Close()

        'copy in TimeSeries with those in range and print out those that exist
        FindIDofFirstItemInDateRange(iItemID, iItemIDCount, iStartDay)
        PrintAllItemsToDateFoldersWithIndexedFeeds(iItemID, iStartDay, iItemIDCount, iFeedIndex, sgRSSDataFolder & sNewProjectName & "time series\")

        Application.DoEvents()

        'create an item ids not consecutive in [project name] file
        wFile = New StreamWriter(sgRSSDataFolder & sNewProjectName & "item ids not consecutive.txt", False)
        wFile.WriteLine("The item IDs are not consecutive in this project. This will be rectified and this file deleted when the project is indexed.")
        ' This marker file also carries the old project's about text below the notice.
        wFile.WriteLine(sOldProjectAbout)
        wFile.Close()

        Me.Text = "New project made:" & sNewProjectName
    End Sub
    ''' <summary>
    ''' Each source line is read as "number&lt;tab&gt;rest". Lines whose old feed number maps to a
    ''' new number greater than 0 are rebuilt with the new number and stored in the slot of that
    ''' number. For example, with iFeedIndex(17) = 2, the line "17&lt;tab&gt;x" becomes
    ''' "2&lt;tab&gt;x" in slot 2.
    ''' </summary>
    Public Sub CopyUsedRSSFeeds(ByRef sSourceFile As String, ByRef iFeedIndex() As Integer, ByRef iFeedsUsed As Integer, ByRef sTargetFile As String)

        'Copies only the feeds specified in the array items from
        'the sSourceFile list.

        Dim sThisLine As String
        Dim iTabPlace As Integer
        Dim iFileNumber As Integer
        Dim sNewFileLine(iFeedsUsed + 1) As String
        Dim i As Integer

        Dim rArchive As StreamReader

        rArchive = New StreamReader(sSourceFile)
        sThisLine = rArchive.ReadLine()

        Do Until sThisLine Is Nothing
            ' Empty lines are skipped without being parsed.
            If sThisLine = "" Then GoTo nextline
            iTabPlace = sThisLine.IndexOf(vbTab)
            iFileNumber = Val(sThisLine.Substring(0, iTabPlace))
            If iFeedIndex(iFileNumber) > 0 Then
                ' Substring from the tab keeps the tab and everything after it, so only the
                ' leading number changes.
                sNewFileLine(iFeedIndex(iFileNumber)) = iFeedIndex(iFileNumber) & sThisLine.Substring(sThisLine.IndexOf(vbTab))
            End If
nextline:
            sThisLine = rArchive.ReadLine()
        Loop

        rArchive.Close()

        'write it out in new order
        Dim wFile As StreamWriter
        wFile = New StreamWriter(sTargetFile)
        ' Slots are written in new-number order. A used feed number with no matching source line
        ' leaves its slot Nothing, which writes an empty line.
        For i = 1 To iFeedsUsed
            wFile.WriteLine(sNewFileLine(i))
        Next i

        wFile.Close()

    End Sub

    Public Sub MakeListOfUsedFeedsInOrder(ByRef iItemID() As Integer, ByVal iItemIDCount As Integer, ByRef iFeedIndex() As Integer, ByRef iFeedsUsed As Integer)

        Dim i As Integer
        Dim iFileNumber As Integer
        ' ReDim Preserve keeps any existing values. New numbers continue from the incoming
        ' iFeedsUsed, so callers pass an unallocated array and 0 to start fresh.
        ReDim Preserve iFeedIndex(igFeedCount + 1)
        For i = 1 To iItemIDCount
            iFileNumber = igFeedOfItem(iItemID(i))
            If iFeedIndex(iFileNumber) = 0 Then
                iFeedsUsed = iFeedsUsed + 1
                ' Feeds are numbered in order of first appearance. For item feeds 5, 3, 5, 9, this
                ' gives iFeedIndex(5) = 1, iFeedIndex(3) = 2, iFeedIndex(9) = 3, and iFeedsUsed =
                ' 3.
                iFeedIndex(iFileNumber) = iFeedsUsed
            End If
        Next i

    End Sub

    Private Sub FindIDofFirstItemInDateRange(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer, ByRef iFirstItem As Integer)
        'Finds the item id of the first item for the day index cboFirstDate.SelectedIndex + 1 
        'in the combobox.
        'This function assumes that the feeds and items have already been indexed.

        Dim iFirstDay As Integer
        ' SelectedIndex is 0-based while days are 1-based. With no selection, SelectedIndex is -1,
        ' which gives day 0.
        iFirstDay = cboFirstDate.SelectedIndex + 1
        iFirstItem = i_GetIDOfFirstItemOnOrBeforeDay(iMatchingItemID, iMatchingItemIDCount, iFirstDay)
    End Sub
    Private Sub MakeListOfItemMatchFrequencies(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer, ByVal iMinFreq As Integer, ByRef sItemFrequencyFileName As String, ByVal bGetFullText As Boolean, ByRef frmForm As Form)

        'Makes a list of terms and frequencies using the tokens across all feeds.
        'The output is a text frequency file. 
        Dim i, j As Integer
        ' At most one new trie entry is possible per item, so count + 2 slots are enough for every
        ' table.
        Dim sTokenList(iMatchingItemIDCount + 1) As String
        Dim sItemText As String
        Dim iItemDay As Integer
        Dim iFrequency(iMatchingItemIDCount + 1) As Integer
        Dim iLessPointer(iMatchingItemIDCount + 1) As Integer
        Dim iMorePointer(iMatchingItemIDCount + 1) As Integer
        Dim iFirstSeenDay(iMatchingItemIDCount + 1) As Integer
        Dim iTokenCount As Integer
        Dim iFrequenciesReturned As Integer
        Dim iPrintedFrequencies As Integer
        Dim iSortedListPosition() As Integer
        Dim wFile As StreamWriter


        For i = 1 To iMatchingItemIDCount

            ' Every 1000 items the caller's form title shows progress. For example, 3000 of 12000
            ' shows "25.0%".
            If i Mod 1000 = 0 Then
                frmForm.Text = Format(100 * i / iMatchingItemIDCount, "0.0") & "% matching items counted " & i & "/" & iMatchingItemIDCount
                Application.DoEvents()
            End If

            iItemDay = i_DayOfItem(iMatchingItemID(i))

            If bGetFullText Then

                sItemText = s_GetFeedItem(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iItemDay) & ".xml", iMatchingItemID(i))
                'remove any headers
                j = sItemText.IndexOf("-->")
                ' The cut skips the three "-->" characters and one more character. A marker at
                ' position 0 is not stripped, because the test is > 0.
                If j > 0 Then
                    sItemText = sItemText.Substring(j + 4)
                End If
            Else
                GetRSSItemFromIDFastForwardSequential(iMatchingItemID(i), sItemText, 0, 0, 0)
            End If

            ' The whole item text is passed as one token. The returned trie position j is the slot
            ' whose count was recorded for this text.
            iTokenCount = 1

            j = i_GetTriePositionForStringAndRecordCount(sItemText, iTokenCount, sTokenList, iFrequency, iLessPointer, iMorePointer, iFrequenciesReturned)
            ' A first-seen day of 0 means unset. Otherwise the earliest day is kept, so a text
            ' seen on day 8 and then on day 5 ends with 5.
            If iFirstSeenDay(j) = 0 OrElse iItemDay < iFirstSeenDay(j) Then iFirstSeenDay(j) = iItemDay
        Next i

        'sort result.
        'using descending pointer sort
        ReDim iSortedListPosition(iFrequenciesReturned)
        For i = 1 To iFrequenciesReturned
            'start with everything in place
            iSortedListPosition(i) = i
        Next i

        ' The positions are sorted by frequency, and the loop below reads them from the end to
        ' print the most frequent first.
        QuickSortNumbersViaIndex(iFrequency, iSortedListPosition, 1, iFrequenciesReturned)

        'Get the results out.
        wFile = New System.IO.StreamWriter(sItemFrequencyFileName, False, System.Text.Encoding.UTF8)
        wFile.WriteLine("Frequency" & vbTab & "First seen" & vbTab & "Text")
        For i = iFrequenciesReturned To 1 Step -1
            ' Only texts with at least iMinFreq occurrences are written and counted in
            ' iPrintedFrequencies.
            If iFrequency(iSortedListPosition(i)) >= iMinFreq Then
                DeFormatHashtagsAndAtsAndDollars(sTokenList(iSortedListPosition(i)))
                iPrintedFrequencies = iPrintedFrequencies + 1
                ' The first-seen day indexes sgOrderedTimeSeriesFileName, and that file name is
                ' converted to a date and time for output.
                wFile.WriteLine(iFrequency(iSortedListPosition(i)) & vbTab & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(iFirstSeenDay(iSortedListPosition(i)))) & vbTab & sTokenList(iSortedListPosition(i)))
            End If
        Next i
        wFile.Close()
        Dim sTempString As String
        If bGetFullText Then
            sTempString = "List of " & iPrintedFrequencies & " text frequencies out of " & iFrequenciesReturned & " made and saved to: " & sItemFrequencyFileName
        Else
            sTempString = "List of " & iPrintedFrequencies & " text frequencies out of " & iFrequenciesReturned & " (in the condensed Mozdeh form) made and saved to: " & sItemFrequencyFileName
        End If
        If MsgBox(sTempString & vbNewLine & "Open this file now?", vbYesNoCancel) = vbYes Then
            ' The path is wrapped in quotes so that file names with spaces open correctly in
            ' Notepad.
            Shell("Notepad.exe """ & sItemFrequencyFileName & """", AppWinStyle.NormalFocus)
        End If

    End Sub

End Class
