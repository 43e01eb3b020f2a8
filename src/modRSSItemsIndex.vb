Option Explicit On

Imports System.IO
Imports MozdehTwitterTimeSeriesAnalysis.modRSSData
Imports MozdehTwitterTimeSeriesAnalysis.TextProcessing
Imports MozdehTwitterTimeSeriesAnalysis.modRSSTimeSeries
Imports MozdehTwitterTimeSeriesAnalysis.modSubProject
Imports MozdehTwitterTimeSeriesAnalysis.modSingleFeedAnalysis
Imports MozdehTwitterTimeSeriesAnalysis.modBinaryFileSaveAndLoad
Imports MozdehTwitterTimeSeriesAnalysis.modDynamicVocabulary
Imports MozdehTwitterTimeSeriesAnalysis.modRSSItemFeedIndex
Imports MozdehTwitterTimeSeriesAnalysis.modSiteNameExtractionAndSiteADMs
''' <summary>
''' Builds and searches the word index, exports items, and saves and loads indexing options.
''' </summary>
Module modRSSItemsIndex

    ''' <summary>
    ''' Files written with one setting are combined only by the matching routine, so this must not
    ''' change between indexing runs of a project.
    ''' </summary>
    Public bg32bit As Boolean = True 'This determines whether created files will be compatible with 32 or 64 bit
    Public bgAddNewIndexToMainIndexWhenCreated As Boolean = False 'experimental... this option allows only 'index.rev' to need rebuilding when you add new material, but it takes ages to build and search speed suffers
    ''' <summary>
    ''' This is negative, so it can never equal a vocabulary ID, since the searches only use IDs
    ''' above 0. Phrase lists use it to mean "any word in this position".
    ''' </summary>
    Public igWordCodeWildcard As Integer = -999

    ''' <summary>
    ''' The per-word frequency argument and the save type are passed on unchanged. The forward index
    ''' always goes to "complete binary items\index", shared by all days. The reverse index goes to
    ''' sSaveFileName.rev with the two arrays swapped.
    ''' </summary>
    Public Sub IndexLoadedItemsAgainstStandardVocabulary(ByRef sSaveFileName As String, ByRef iWordFrequencyToRecordInVocabulary As Integer, ByRef iSaveArrayType As Integer, ByRef iTotalUniqueWordsSaved As Integer)
        'Some of the feeds maybe empty - index loaded items against standard vocabulary

        Dim i As Integer

        Dim strIndexedFeed(10000) As Integer
        Dim strIndexedItem(10000) As Integer
        iTotalUniqueWordsSaved = 0
        Dim iTotalFeedsSaved As Integer
        Dim iMostWordsPerFeedItem As Integer = 10000

        ' Empty texts, including any blanked before this call, get no index entries.
        For i = 1 To igSingleFeedItemCount
            'The next instruction checks the item is not blank and then adds it to the feed index file
            If sgFeedItemText(i) <> "" Then AddPlainTextWordListToVocabularyAndBuildIndex(sgFeedItemText(i), igFeedItemID(i), strIndexedFeed, strIndexedItem, iTotalFeedsSaved, iMostWordsPerFeedItem, iWordFrequencyToRecordInVocabulary)
        Next


        ' M:\index\Item IDs.dat, M:\index\Time Item IDs.dat, M:\index\index.dat
        SaveArrayAsBinaryFilesInPages(sgRSSDataFolder & sgActiveProject & "complete binary items\index", strIndexedFeed, strIndexedItem, iTotalFeedsSaved, -1, 0, -1, iTotalUniqueWordsSaved, 0)


        'Save the reverse index as M:\index\index.rev.dat
        SaveArrayAsBinaryFilesInPages(sSaveFileName & ".rev", strIndexedItem, strIndexedFeed, iTotalFeedsSaved, iSaveArrayType, 0, 0, 0, -1)


        ' The paged count is CInt(INDEX_LOG_MULTIPLIER * natural log of vocabulary size). For
        ' example, a multiplier of 10 and 100000 words give 115, so pages 0 to 115. An empty
        ' vocabulary gives a log of negative infinity, which CInt cannot convert.
        If bgAddNewIndexToMainIndexWhenCreated Then
            'At this stage, the index.rev paged files contain day0/day1/day2/.../daynow
            'Must add day(n+1) to day0
            'Work through 0 to log (igVocabTotalWords)
            'add daily reverse index to main reverse index pages
            mdiMain.DefInstance.Text = mdiMain.DefInstance.Text & " + merging main and daily indexes in" & Str(CInt(INDEX_LOG_MULTIPLIER * Math.Log(igVocabTotalWords))) & " files"
            ' The title is repainted before the long merge starts.
            Application.DoEvents()
            AddNewIndexToMainIndexInPages(sSaveFileName & ".rev", CInt(INDEX_LOG_MULTIPLIER * Math.Log(igVocabTotalWords)))

            If Not File.Exists(sSaveFileName & ".done.dat") Then File.Create(sSaveFileName & ".done.dat").Close()
        End If
    End Sub
    ''' <summary>
    ''' Each day page is combined into the main page with the same number. A day with no page for a
    ''' given number leaves that main page as it was.
    ''' </summary>
    Public Sub AddNewIndexToMainIndexInPages(ByRef sIndexBaseFileName As String, ByRef iLastPossiblePageFileID As Integer)
        Dim i As Integer
        Dim sFileName As String
        Dim sDayFileName As String
        ' The title is captured once, so each progress suffix replaces the last one instead of
        ' piling up.
        Dim sMainText As String = mdiMain.DefInstance.Text

        For i = 0 To iLastPossiblePageFileID
            sDayFileName = sIndexBaseFileName & ".page" & Format(i) & ".dat"
            If File.Exists(sDayFileName) Then
                mdiMain.DefInstance.Text = sMainText & i & "/" & iLastPossiblePageFileID
                Application.DoEvents()

                sFileName = sgRSSDataFolder & sgActiveProject & "complete index\index.rev.page" & Format(i) & ".dat"
                ' Files must be combined with the same 32- or 64-bit layout they were written
                ' with.
                If bg32bit Then
                    CombineTwoBinaryPagedFiles32(sFileName, sDayFileName, True)
                Else
                    CombineTwoBinaryPagedFiles64(sFileName, sDayFileName, True)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Any failure here ends the program, because nothing can be indexed without these folders.
    ''' </summary>
    Private Sub CreateFoldersNeededForIndex()
        Try
            If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "\daily index") Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "\daily index")
            If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "\complete binary items") Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "\complete binary items")
            If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "\complete index") Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "\complete index")
            If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "\time series date sorted") Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "\time series date sorted")
            If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs") Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs")
            If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "\subprojects") Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "\subprojects")
            If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "\time series") Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "\time series")
        Catch e As Exception
            MsgBox("Error creating folders in which to store files! Index will not be created/updated!" & vbCrLf & vbCrLf & e.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' This finds the first day not yet indexed and renumbers items from that day onward. If it is
    ''' day 1, the whole project is renumbered.
    ''' </summary>
    Private Sub EnsureFeedNumbersAreConsecutive(ByRef iPlainTextOrderedTimeSeriesFileCount As Integer, ByRef iLastIndexedID As Integer)
        Dim i As Integer

        For i = 1 To iPlainTextOrderedTimeSeriesFileCount
            If Not b_FeedIndexed(i) Then
                If i = 1 Then
                    CorrectFeedNumbers(True, True, 0)
                Else
                    CorrectFeedNumbers(True, False, i - 1)
                End If

                If File.Exists(sgRSSDataFolder & sgActiveProject & "item ids not consecutive.txt") Then File.Delete(sgRSSDataFolder & sgActiveProject & "item ids not consecutive.txt")
                ' One call renumbers all later days from the file contents, so the scan stops at
                ' the first unindexed day.
                Exit For 'As we use file contents to assign correct feed numbers!
            End If
        Next

    End Sub

    Private Sub ProcessRawTextFilesToProduceIndexablePlainTextFiles(ByVal bFilterFeedsByDate As Boolean, ByRef iMostRecentFilesToIgnore As Integer, ByRef frmCalling As Form)
        Dim sFromDirectory As String
        'Ensures that all items are the in the correct feed and file, after this processing stage.
        'Then processes them to make plain text feeds so stripped of unnecessary code.
        If bFilterFeedsByDate And Not bgNeverFilterFeedsByDate Then
            frmCalling.Text = "Copying all items to file with correct date -> time series date sorted"
            Application.DoEvents()
            sFromDirectory = sgTimeSeriesDateSortedDirectory
            CopyAllRSSItemsInFolderToNewFolderWithFilesWithCorrectDateAndDeleteOriginals(sgTimeSeriesDirectory, sgTimeSeriesDateSortedDirectory, igDaysBeforeFeedToCollect, igDaysAfterFeedToCollect, "")
        Else
            sFromDirectory = sgTimeSeriesDirectory
        End If

        ' Unless indexing up to the last day, the newest days are left out of plain-text
        ' conversion. A window of 2 days before and 1 after leaves out the 3 newest files. The
        ' count is returned to the caller through ByRef.
        If bgIndexUpToLastDay Then iMostRecentFilesToIgnore = 0 Else iMostRecentFilesToIgnore = igDaysBeforeFeedToCollect + igDaysAfterFeedToCollect

        ' Without date filtering, the files are read straight from the time series folder.
        MakeTagFreeFeedSeriesAndRemoveNonAscii(sFromDirectory, sgRSSDataFolder & sgActiveProject & "time series plain text\", iMostRecentFilesToIgnore)
    End Sub

    ''' <summary>
    ''' Indexes each day that is not yet indexed, in date order, then merges the daily indexes and
    ''' recounts users per day when anything new was indexed.
    ''' </summary>
    Public Sub IndexWholeProject(ByRef frmCalling As Form, Optional ByVal bFilterFeedsByDate As Boolean = True)

        Dim i, iAllUniqueWordsSaved, iPlainTextOrderedTimeSeriesFileCount, iMostRecentFilesToIgnore, iPreviousLastItemID, iFeedID As Integer
        Dim sOrderedTimeSeriesFileName() As String
        Dim bCalculateUserCount As Boolean
        Dim sDoneList As String = ""
        Dim dAllDayFeedItemCount() As Double
        Dim dStartDate As Date
        Dim dFinishDate As Date
        Dim tsTime As TimeSpan

        dStartDate = Now()
        iPreviousLastItemID = igLastFeedItemIDUsed
        igLastFeedItemIDUsed = 0

        CreateFoldersNeededForIndex()
        RegisterFeedsAsBanned()

        frmCalling.Text = "Initialising"
        Application.DoEvents()

        ProcessRawTextFilesToProduceIndexablePlainTextFiles(bFilterFeedsByDate, iMostRecentFilesToIgnore, frmCalling)

        'Load the file
        LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sgActiveProject & "time series plain text\", sOrderedTimeSeriesFileName, dAllDayFeedItemCount, iPlainTextOrderedTimeSeriesFileCount)

        LoadTimeSeriesFileListIntoGlobalVariables(0)

        EnsureFeedNumbersAreConsecutive(iPlainTextOrderedTimeSeriesFileCount, iFeedID)

        igLastFeedItemIDUsed = 0

        dStartDate = Now()

        ' End stops the whole program, not just this sub.
        If iPlainTextOrderedTimeSeriesFileCount = 0 Then
            MsgBox("No texts found! Your queries might have generated no hits. (If you used a data import option, then this has not worked).")
            End
        Else
            'For each date and with new or deleted feed items, reindex the feed
            For i = 1 To iPlainTextOrderedTimeSeriesFileCount
                If Not b_FeedIndexed(i) Then
                    WaitSplashScreen.lblTechnical.Text = "Date " & i & "/" & iPlainTextOrderedTimeSeriesFileCount
                    Application.DoEvents()
                    dFinishDate = Now()
                    tsTime = dFinishDate.Subtract(dStartDate)
                    sDoneList &= Format(i) & "/" & Format(iPlainTextOrderedTimeSeriesFileCount) & ": " & sOrderedTimeSeriesFileName(i)
                    ' Users per day are only recounted when at least one day was indexed in this
                    ' run.
                    bCalculateUserCount = True

                    'Index this feed
                    frmCalling.Text = sDoneList & " Loading all daily items"
                    Application.DoEvents()
                    LoadItemsIntoGlobalArrays(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sOrderedTimeSeriesFileName(i) & ".xml", iFeedID, 0, 0)

                    frmCalling.Text = sDoneList & " Setting to empty duplicate items"
                    Application.DoEvents()
                    If bgFilterOutDuplicateItems Then SetToEmptyDuplicateItemsInGlobalArray()

                    'check day directory exists
                    Try
                        If Not Directory.Exists(sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(i)) Then Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(i))
                    Catch ex As Exception
                        MsgBox("Cannot create folder " & sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(i) & vbCrLf & ex.Message)
                        ' Returning here stops at this day. Later days, the merge and the closing
                        ' call at the end are all skipped.
                        Exit Sub
                    End Try

                    frmCalling.Text = sDoneList & " Indexing feed"
                    Application.DoEvents()

                    ' Each day's reverse index is written into that day's own folder, as "daily
                    ' index\<day>\index.rev".
                    IndexLoadedItemsAgainstStandardVocabulary(sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(i) & "\index", 1, 3, iAllUniqueWordsSaved)

                    igOrderedTimeSeriesItemCount(i) = igSingleFeedItemCount

                    igOrderedTimeSeriesUniqueWordsInEachFeedCount(i) = iAllUniqueWordsSaved
                    igOrderedTimeSeriesLastWordTodayID(i) = igVocabTotalWords
                    igOrderedTimeSeriesLastItemTodayID(i) = igFeedItemID(igSingleFeedItemCount)
                    frmCalling.Text = sDoneList & " Saving results"
                    Application.DoEvents()
                    ' The vocabulary and day arrays are saved after every day, not once at the
                    ' end, so each finished day is on disk before the next one starts.
                    SaveVocabulary()
                    SaveTimeSeriesGlobalArrays("")

                    ' The elapsed time is formatted as a time of day, so only the part under 24
                    ' hours shows. A day taking 25 hours logs as 01:00:00.
                    WriteToIndexBuildRecord(Format(Now(), "General Date") & vbTab & Format(Date.FromOADate(Now.ToOADate - dFinishDate.ToOADate), "Long Time") & vbTab & sgOrderedTimeSeriesFileName(i))

                    tsTime = Now.Subtract(dFinishDate)
                    ' The estimate assumes every remaining day takes as long as this one. 0.5 h
                    ' with 80 days left gives "40.0 h left". This becomes the prefix of the next
                    ' status text.
                    sDoneList = Format(tsTime.TotalHours * (iPlainTextOrderedTimeSeriesFileCount - i), "0.0") & " h left "
                Else
                    ' Already-indexed days only carry their last item ID forward.
                    igLastFeedItemIDUsed = igOrderedTimeSeriesLastItemTodayID(i)
                End If
            Next

            frmCalling.Text = "Index built - Starting to count feeds per day [may crash if lots of feeds - then can't use per tweeter stats]"
            Application.DoEvents()

#If True Then
            If Not bgAddNewIndexToMainIndexWhenCreated Then
                WaitSplashScreen.lblTechnical.Text = "Combining daily indexes..."  'First all daily files; Then merge with main Index.rev
                frmCalling.Text = "Combining daily indexes"
                Application.DoEvents()
                MergeAllFilesWithSameNameInSourceSubfolders(sgRSSDataFolder & sgActiveProject & "daily index\", sgRSSDataFolder & sgActiveProject & "complete index\", frmCalling)
            End If
#End If
            If bCalculateUserCount Then
                WaitSplashScreen.lblTechnical.Text = "Counting users per day..."
                frmCalling.Text = "Index built - Starting to count users per day [may crash if lots of data - then can't use per poster stats]"
                Application.DoEvents()
                'Now can calculate the number of unique users per day. [ which allows user_gender data to be extracted from the project gender file]
                BuildNewItemFeedIndex()
                bgSubProjectSelected = False
                CountActiveFeedsInSubprojectPerDay(igOrderedTimeSeriesActiveFeedCount)
                SaveTimeSeriesGlobalArrays("")
            End If

            WaitSplashScreen.lblTechnical.Text = "Index built..."
            frmCalling.Text = "Index built, please wait..."
        End If

        ' Open paged files are closed even when no day needed indexing.
        CloseAllOpenFilesInThisModule()
    End Sub

    ''' <summary>
    ''' This appends one line per call. Write errors are ignored, so logging never stops indexing.
    ''' </summary>
    Public Sub WriteToIndexBuildRecord(ByRef sText As String)
        Try

            Dim sw As New StreamWriter(sgRSSDataFolder & sgActiveProject & "index build record.txt", True)
            sw.WriteLine(sText)
            sw.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' This is a linear estimate from the average time per finished step. 2 h for 4 of 10 steps
    ''' gives 2 / 4 * 6 = "3.0 h left".
    ''' </summary>
    Public Function s_TimeLeftHrs(ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal iDone As Integer, ByVal iTotal As Integer) As String

        If iDone = 0 Then
            s_TimeLeftHrs = "Unknown"
            Exit Function
        ElseIf iDone = iTotal Then
            s_TimeLeftHrs = "0 h left"
            Exit Function
        End If

        s_TimeLeftHrs = Format(dEndDate.Subtract(dStartDate).TotalHours / iDone * (iTotal - iDone), "0.0") & " h left "


    End Function
    Public Sub GetRSSItemFromID(ByRef iItemID As Integer, ByRef sFeedItem As String, Optional ByRef iMaxWords As Integer = Nothing, Optional ByRef iWordIDToHighlight As Integer = Nothing, Optional ByRef iWordIDToIgnore As Integer = Nothing)
        'Gets the faithful reproduction of the feed in terms of words and returns it as a string, with the options of highlighting a particular word (marked by *) and ignoring all but the first iMaxWords. (Maybe in future upgrades you want to ignore stopwords in the output.)
        Dim iItemWordArray() As Integer, iItemWordCount, iItemMaxWordCount As Integer

        LoadYValuesFromBinaryFilesInPages(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemMaxWordCount, 3, iItemID, 0, 0)

        sFeedItem = s_ConvertArrayToStringUsingVocabulary(iItemWordArray, 1, iItemWordCount, iMaxWords, iWordIDToHighlight, iWordIDToIgnore)
    End Sub
    ''' <summary>
    ''' The forward-sequential loader is called with its file left open between calls.
    ''' </summary>
    Public Sub GetRSSItemFromIDFastForwardSequential(ByRef iItemID As Integer, ByRef sFeedItem As String, Optional ByRef iMaxWords As Integer = Nothing, Optional ByRef iWordIDToHighlight As Integer = Nothing, Optional ByRef iWordIDToIgnore As Integer = Nothing)
        'Gets the faithful reproduction of the feed in terms of words and returns it as a string, with the options of highlighting a particular word (marked by *) and ignoring all but the first iMaxWords. (Maybe in future upgrades you want to ignore stopwords in the output.)
        Dim iItemWordArray() As Integer, iItemWordCount, iItemMaxWordCount As Integer

        LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemMaxWordCount, 3, iItemID, 0, 0, False, False)

        sFeedItem = s_ConvertArrayToStringUsingVocabulary(iItemWordArray, 1, iItemWordCount, iMaxWords, iWordIDToHighlight, iWordIDToIgnore)
    End Sub
    ''' <summary>
    ''' Only the word count is returned, and no text is built.
    ''' </summary>
    Public Function i_GetRSSItemFromIDFastForwardSequentialJustLength(ByRef iItemID As Integer) As Integer
        'Gets the length of the text of an item quickly.
        Dim iItemWordArray() As Integer, iItemWordCount, iItemMaxWordCount As Integer

        LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemMaxWordCount, 3, iItemID, 0, 0, False, False)

        Return iItemWordCount
    End Function
    ''' <summary>
    ''' This overload also hands back the word ID array and its count, so the caller can reuse them.
    ''' </summary>
    Public Sub GetRSSItemFromIDFastForwardSequential(ByRef iItemID As Integer, ByRef sFeedItem As String, ByRef iItemWordArray() As Integer, ByRef iItemWordCount As Integer, Optional ByRef iMaxWords As Integer = Nothing, Optional ByRef iWordIDToHighlight As Integer = Nothing, Optional ByRef iWordIDToIgnore As Integer = Nothing)
        'Gets the faithful reproduction of the feed in terms of words and returns it as a string, with the options of highlighting a particular word (marked by *) and ignoring all but the first iMaxWords. (Maybe in future upgrades you want to ignore stopwords in the output.)
        Dim iItemWordArrayMax As Integer

        LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemWordArrayMax, 3, iItemID, 0, 0, False, False)

        sFeedItem = s_ConvertArrayToStringUsingVocabulary(iItemWordArray, 1, iItemWordCount, iMaxWords, iWordIDToHighlight, iWordIDToIgnore)
    End Sub
    Public Sub GetRSSItemFromIDFastForwardSequential_JustWordCount_old(ByRef iItemID As Integer, ByRef iItemWordCount As Integer)
        'Gets the total length of an RSS item
        Dim iItemWordArrayMax As Integer = 10000
        Dim iItemWordArray(iItemWordArrayMax) As Integer

        LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemWordArrayMax, 3, iItemID, 0, 0, False, False)
    End Sub
    Public Sub GetRSSItemFromIDFastForwardSequential_Array(ByRef iItemID As Integer, ByRef iItemWordArray() As Integer, ByRef iItemWordCount As Integer, Optional ByRef iItemWordArrayMax As Integer = Nothing, Optional ByVal bCloseFileAndDoNothing As Boolean = False)
        'Gets the faithful reproduction of the feed in terms of words and returns it as a string, with the options of highlighting a particular word (marked by *) and ignoring all but the first iMaxWords. (Maybe in future upgrades you want to ignore stopwords in the output.)

        If bCloseFileAndDoNothing Then
            ' No file name or array is passed, so iItemWordArray and iItemWordCount keep their
            ' values.
            LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen("", Nothing, 0, iItemWordArrayMax, 3, iItemID, 0, 0, False, True)
        Else
            LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemWordArrayMax, 3, iItemID, 0, 0, False, False)
        End If

    End Sub
    ''' <summary>
    ''' The result is the 1-based position in the item where the phrase starts, or 0 if there is no
    ''' match. It is also 0 when the list is empty, because the function's default value is
    ''' returned.
    ''' </summary>
    Public Function i_RSSItemContainsWordList(ByRef iItemID As Integer, ByRef iWordIDList() As Integer, ByRef iWordIDListLen As Integer) As Integer
        'returns 0 if like no match and the element number of the first match, so can be used as Boolean
        Dim iItemWordArray() As Integer
        Dim iItemWordCount, iItemMaxWordCount As Integer
        Dim i, iStart, iWordToSearchForID, iWordPos As Integer

        If iWordIDListLen = 0 Then Exit Function

        LoadYValuesFromBinaryFilesInPages(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemMaxWordCount, 3, iItemID, 0, 0)

        ' Only start positions where the whole phrase still fits are tried. A 10-word item and a
        ' 3-word phrase give starts 1 to 8.
        iStart = iItemWordCount - iWordIDListLen + 1
        ' The first word is compared directly, so a phrase that begins with the wildcard never
        ' matches.
        iWordToSearchForID = iWordIDList(1)
        For i = 1 To iStart
            If iItemWordArray(i) = iWordToSearchForID Then
                ' If no word fails, the loop ends with iWordPos = iWordIDListLen + 1, and that is
                ' the test for a full match. A one-word list skips the loop and matches on its
                ' first word alone.
                For iWordPos = 2 To iWordIDListLen
                    If iWordIDList(iWordPos) <> igWordCodeWildcard Then
                        'Bug the next line can give an error if array start index >iarraymax (can be fixed by loading vocabulary first)
                        '  System.IndexOutOfRangeException: 'Index was outside the bounds of the array.'
                        If iItemWordArray(i + iWordPos - 1) <> iWordIDList(iWordPos) Then Exit For
                    End If
                Next
                ' all matched
                If iWordPos = iWordIDListLen + 1 Then Return i
            End If
        Next

    End Function

    ''' <summary>
    ''' This writes each word followed by a space, with no line break. The caller ends the line.
    ''' </summary>
    Public Sub PrintRSSItemFromID(ByRef iItemID As Integer, ByRef swOut As StreamWriter)
        'Gets the faithful reproduction of the feed in terms of words and returns it as a string, with the options of highlighting a particular word (marked by *) and ignoring all but the first iMaxWords. (Maybe in future upgrades you want to ignore stopwords in the output.)
        Dim iItemWordArray() As Integer, iItemWordCount, iItemMaxWordCount, i As Integer

        LoadYValuesFromBinaryFilesInPages(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemMaxWordCount, 3, iItemID, 0, 0)

        For i = 1 To iItemWordCount
            swOut.Write(sgVocab(iItemWordArray(i)) & " ")
        Next

    End Sub
    Public Sub GetListOfWordIDsFromItemID(ByRef iItemID As Integer, ByRef iItemWordArray() As Integer, ByRef iItemWordCount As Integer, ByRef iItemMaxWordCount As Integer)
        'Gets the faithful reproduction of the feed in terms of words and returns it as a string, with the options of highlighting a particular word (marked by *) and ignoring all but the first iMaxWords. (Maybe in future upgrades you want to ignore stopwords in the output.)

        LoadYValuesFromBinaryFilesInPages(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, iItemWordCount, iItemMaxWordCount, 3, iItemID, 0, 0)

    End Sub

    ''' <summary>
    ''' This reads the complete reverse index with no feed or subproject filter, unlike the next
    ''' sub.
    ''' </summary>
    Public Sub GetArrayOfRSSItemsContainingWord(ByRef iWordID As Integer, ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef iItemIDMaxCount As Integer)
        LoadYValuesFromBinaryFilesInPages(sgRSSDataFolder & sgActiveProject & "complete index\index.rev", iItemID, iItemIDCount, iItemIDMaxCount, -1, iWordID, 0, -1)
    End Sub

    Public Sub GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(ByRef iWordID As Integer, ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef iItemIDMaxCount As Integer, Optional ByRef iFeedIDToMatch As Integer = Nothing)
        'just gets the index values of words, so e.g. does not find discounted terms or wildcard search matchs.
        LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete index\index.rev", iItemID, iItemIDCount, iItemIDMaxCount, -1, iWordID, 0, 0, True, False)
        If iFeedIDToMatch > 0 Then
            SetZeroAllItemIDsInArrayButNotInFeed(iFeedIDToMatch, iItemID, iItemIDCount)
            PruneZeroElementsOutOfArray(iItemID, iItemIDCount)
        End If
        If bgSubProjectSelected Then SetZeroAllItemIDsInArrayButNotInSubProject(iItemID, iItemIDCount, True)
    End Sub

    ''' <summary>
    ''' Entries outside the feed are zeroed instead of removed, so one PruneZeroElementsOutOfArray
    ''' pass can compact them. Every ID must be a valid index into igFeedOfItem.
    ''' </summary>
    Public Sub SetZeroAllItemIDsInArrayButNotInFeed(ByRef iFeedIDToMatch As Integer, ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)
        Dim i As Integer

        For i = 1 To iItemIDCount
            If igFeedOfItem(iItemID(i)) <> iFeedIDToMatch Then iItemID(i) = 0
        Next

    End Sub

    Public Sub DeleteVocabularyAndAllIndex()
        Dim sDailyFile As String

        ' Missing files are skipped silently from here on.
        On Error Resume Next
        Kill(sgRSSDataFolder & sgActiveProject & "vocabulary.txt")
        Kill(sgRSSDataFolder & sgActiveProject & "vocabulary.left.dat")
        Kill(sgRSSDataFolder & sgActiveProject & "vocabulary.right.dat")
        Kill(sgRSSDataFolder & sgActiveProject & "vocabulary.left.dat.bak")
        Kill(sgRSSDataFolder & sgActiveProject & "vocabulary.right.dat.bak")
        Kill(sgRSSDataFolder & sgActiveProject & "complete index\*.*")
        Kill(sgRSSDataFolder & sgActiveProject & "daily index\*.*")
        ' Kill with a wildcard does not reach subfolders, so each daily folder is emptied
        ' separately.
        sDailyFile = Dir(sgRSSDataFolder & sgActiveProject & "daily index\*.*", vbDirectory)
        Do While sDailyFile <> ""
            On Error Resume Next
            Kill(sgRSSDataFolder & sgActiveProject & "daily index\" & sDailyFile & "\*.*")
            ' From here on, any error shows a message and Resume Next carries on with the next
            ' delete.
            On Error GoTo ErrorHandler
            sDailyFile = Dir()
        Loop

        Kill(sgRSSDataFolder & sgActiveProject & "complete binary items\*.*")
        File.Delete(sgRSSDataFolder & sgActiveProject & "TimeSeries.txt")

        Exit Sub
ErrorHandler:
        MsgBox("Non-fatal file delete error! Please close program and delete index again. " & vbCrLf & Err.Description)
        Resume Next
    End Sub
    Public Sub RenameVocabularyAndAllIndexFileExtensions(ByRef sFromExt As String, ByRef sToExt As String)
        Dim sDailyFile As String
        Dim sDailyIndexFile(10000) As String
        Dim iDailyIndexFileCount As Integer

        ' Each failed rename shows a message and continues with the next one. This includes .bak
        ' files that do not exist.
        On Error GoTo ErrorHandler

        'Rename all files in in folders/subfolders M:\index\, M:\index\day 1\,  M:\index\day 2\, M:\index\day 3\ etc

        Rename(sgRSSDataFolder & sgActiveProject & "vocabulary.left." & sFromExt, sgRSSDataFolder & sgActiveProject & "vocabulary.left." & sToExt)
        Rename(sgRSSDataFolder & sgActiveProject & "vocabulary.right." & sFromExt, sgRSSDataFolder & sgActiveProject & "vocabulary.right." & sToExt)

        Rename(sgRSSDataFolder & sgActiveProject & "vocabulary.left." & sFromExt & ".bak", sgRSSDataFolder & sgActiveProject & "vocabulary.left." & sToExt & ".bak")
        Rename(sgRSSDataFolder & sgActiveProject & "vocabulary.right." & sFromExt & ".bak", sgRSSDataFolder & sgActiveProject & "vocabulary.right." & sToExt & ".bak")

        RenameAllFileExtensionsInFolder(sgRSSDataFolder & sgActiveProject & "complete index\", sFromExt, sToExt)
        RenameAllFileExtensionsInFolder(sgRSSDataFolder & sgActiveProject & "complete binary items\", sFromExt, sToExt)

        ' All folder names are collected first, because RenameAllFileExtensionsInFolder calls Dir
        ' itself, and that would restart this listing. Up to 10000 entries fit.
        sDailyFile = Dir(sgRSSDataFolder & sgActiveProject & "daily index\*.*", vbDirectory)
        Do While sDailyFile <> ""
            iDailyIndexFileCount += 1
            sDailyIndexFile(iDailyIndexFileCount) = sgRSSDataFolder & sgActiveProject & "daily index\" & sDailyFile & "\"
            sDailyFile = Dir() 'Std VB6 function - get next file.
        Loop

        Do While iDailyIndexFileCount > 0
            RenameAllFileExtensionsInFolder(sDailyIndexFile(iDailyIndexFileCount), sFromExt, sToExt)
            iDailyIndexFileCount -= 1
        Loop

        Exit Sub
ErrorHandler:
        MsgBox("Non-fatal file renaming error! Please close program and rename index again. " & vbCrLf & Err.Description, , "RenameVocabularyAndAllIndexFileExtensions")
        Resume Next
    End Sub

    Public Sub RenameAllFileExtensionsInFolder(ByRef sFolder As String, ByRef sFromExt As String, ByRef sToExt As String)
        Dim sFullFileName As String
        Dim sFullFileNames(100000) As String
        Dim iFiles As Integer

        On Error GoTo ErrorHandler

        ' The pattern only matches names ending in "." & sFromExt.
        sFullFileName = Dir(sFolder & "*." & sFromExt, vbNormal)

        ' The full listing is finished before any file changes name. Up to 100000 names fit.
        Do While sFullFileName <> ""
            iFiles += 1
            sFullFileNames(iFiles) = sFolder & sFullFileName

            sFullFileName = Dir() 'Std VB6 function - get next file.
        Loop

        Do While iFiles > 0
            ' This keeps everything but the last Len(sFromExt) characters. "index.rev.page3.dat"
            ' with "dat" to "bak" becomes "index.rev.page3.bak".
            Rename(sFullFileNames(iFiles), Left(sFullFileNames(iFiles), Len(sFullFileNames(iFiles)) - Len(sFromExt)) & sToExt)
            iFiles -= 1
        Loop

        Exit Sub
ErrorHandler:
        MsgBox("Non-fatal rename error! Please close program and rename again. Filecount=" & Str(iFiles) & vbCrLf & Err.Description, , "RenameAllFileExtensionsInFolder")
        Resume Next
    End Sub


    Public Sub PrintListOfItemIDsToFile(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef sOutputFileName As String, Optional ByRef iMaxWords As Integer = Nothing)
        Dim i, iDay As Integer
        Dim swOutput As StreamWriter

        Try
            swOutput = New StreamWriter(sOutputFileName, False, System.Text.Encoding.UTF8)
            swOutput.WriteLine("ItemID" & vbTab & "Date")
            For i = 1 To iItemIDCount
                iDay = i_DayOfItem(iItemID(i))
                ' IDs are padded to six digits: 42 becomes "000042". Larger IDs print in full.
                swOutput.WriteLine(Format(iItemID(i), "000000") & vbTab & sgOrderedTimeSeriesFileName(iDay))
                PrintRSSItemFromID(iItemID(i), swOutput)
                swOutput.WriteLine()
            Next
            swOutput.Close()
        Catch ex As Exception
            CloseQuietly(swOutput)
            ' Yes ends the whole program.
            If MsgBox("[PrintListOfIndexedFeedWordsToFile] Can't write to file " & sOutputFileName & vbCrLf & Err.Description & vbCrLf & "Finish and close program?", MsgBoxStyle.YesNo) = vbYes Then End
        End Try

    End Sub

    ''' <summary>
    ''' All lines are built first and then written in random order, not in the order of iItemID.
    ''' </summary>
    Public Sub PrintAllItemsText(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef sOutputFileName As String)
        Dim i, i3, j, k As Integer
        Dim iDay As Integer
        Dim sItemTextFull As String
        Dim sLabel As String
        Dim sPriorUserLabel As String = ""
        Dim dCreationDate As Date
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iDayActual As Integer
        Dim bIsWeekend As Boolean
        Dim sAdditionalNotes As String
        Dim iFeed As Integer
        Dim sFeedTopicTemp As String
        Dim sFeedCountryTemp As String
        ' Elements 1 to iItemIDCount are used, and element 0 is unused.
        Dim sItemLine(iItemIDCount + 1) As String
        Dim iItemIDinRandomorder(iItemIDCount + 1) As Integer
        Dim dItemRandom(iItemIDCount + 1) As Double

        Dim bCitationExists As Boolean = False

        LoadGenderInformation(bCitationExists, "", "", False) 'essential! otherwise have different code in this sub

        ' M:\index\Item IDs.dat, M:\index\Time Item IDs.dat, M:\index\index.dat
        For i = 1 To iItemIDCount
            iDay = i_DayOfItem(iItemID(i))
            iItemIDinRandomorder(i) = i
            dItemRandom(i) = Rnd()
            sItemTextFull = s_GetFeedItemFastSequentialForwardAccess(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iDay) & ".xml", iItemID(i), False, Nothing)

            If sItemTextFull = "" Then sAdditionalNotes = "" Else ExtractDataFromFeedItemHeading(sItemTextFull, dCreationDate, iYear, iMonth, iDayActual, bIsWeekend, sAdditionalNotes, "")

            'print text date label
            If sItemTextFull.IndexOf("&amp;") >= 0 Then
                ' "&amp;" is decoded before the heading is split, so the positions below count
                ' decoded text.
                sItemTextFull = sItemTextFull.Replace("&amp;", "&")
            End If


            ' j is the first "-->", which ends the label. k is the first "--> ", which is followed
            ' by the item text.
            j = sItemTextFull.IndexOf("-->")
            k = sItemTextFull.IndexOf("--> ")

            Try

                If j > 0 Then
                    ' The label runs from the fixed offset 14 up to "-->". If j is below 14,
                    ' Substring throws, and the Catch skips the rest of this Try.
                    sLabel = sItemTextFull.Substring(14, j - 14)
                    i3 = sLabel.IndexOf("/")
                    If i3 > 0 Then
                        ' The label starts two characters before the first "/". "date 03/07 10:00"
                        ' becomes "03/07 10:00".
                        sLabel = sLabel.Substring(i3 - 2).Trim
                    End If
                Else
                    sLabel = ""
                End If

                If k > 0 Then
                    ' The text after "--> " is kept, so the heading is left out of the item
                    ' column.
                    sItemTextFull = sItemTextFull.Substring(k + 4)
                End If

            Catch ex As Exception

            End Try

            iFeed = igFeedOfItem(iItemID(i))
            sFeedTopicTemp = sgFeedTopic(iFeed)
            TidyLabel(sFeedTopicTemp)

            ' This column stays empty when no citation array is loaded.
            If igFeedItemCitations IsNot Nothing Then sPriorUserLabel = CStr(igFeedItemCitations(iItemID(i)))

            sItemLine(i) = Format(iItemID(i), "000000") & vbTab & sgFeedName(igFeedOfItem(iItemID(i))) & vbTab & sgFeedURL(igFeedOfItem(iItemID(i))) & vbTab & sLabel & vbTab & sItemTextFull & vbTab & s_GenderCodeShort(igFeedGender(igFeedOfItem(iItemID(i)))) & vbTab & sFeedTopicTemp & vbTab & sPriorUserLabel & vbTab & sAdditionalNotes

            'Next 6 lines just add one more column. To make it easier to adapt, just copy the last two lines, add in your code line instead of sFeedCountryTemp. It can call functions etc in the project, no problem, within reason of course.
            Try
                If sgFeedCountry IsNot Nothing Then
                    sItemLine(i) &= vbTab & sgFeedCountry(igFeedOfItem(iItemID(i)))
                End If
            Catch ex As Exception

            End Try

        Next

        ' Sorting the random keys carries the index array along, which gives a random order of
        ' positions 1 to iItemIDCount.
        QuickSortDoubleViaIndex(dItemRandom, iItemIDinRandomorder, 1, iItemIDCount)

        Try

            ' The file is opened for appending, so an existing file keeps its content and gets
            ' another header.
            Dim swOutput As New StreamWriter(sOutputFileName, True, System.Text.Encoding.UTF8)
            '********************** Instructions *******************************************
            ' If you want to add extra content, either edit the last line of next line. 
            ' 1. Edit the header line as I have done (external info is optional).
            ' 2. Add any extra data as shown in the two lines after I have coded.
            ' 3. Only edit one of the two places, depending on whether you want simple extra info or extra computed values.


            sFeedCountryTemp = vbTab & "Country"

            swOutput.WriteLine("ItemID" & vbTab & "Creator" & vbTab & "Username/URL" & vbTab & "IndexDate (not actual date)" & vbTab & "Item" & vbTab & "Gender" & vbTab & "Label" & vbTab & sgRetweetsName & vbTab & "Extra Info" & sFeedCountryTemp)
            For i = 1 To iItemIDCount
                swOutput.WriteLine(sItemLine(iItemIDinRandomorder(i)))

            Next

            swOutput.Close()

        Catch ex As Exception
            MsgBox("Could not save texts to " & sOutputFileName & vbCrLf & "Please try again with a different filename" & vbCrLf & vbCrLf & vbCrLf & ex.Message)
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' This picks Math.Min(iItemIDCount, iItemsToGet) random items but lists them in their order in
    ''' iItemID. sItemLine(0) is the header, and the rows are 1 to iItemLineCount.
    ''' </summary>
    Public Sub GetRandomItems(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef iItemsToGet As Integer, ByRef sItemLine() As String, ByRef iItemLineCount As Integer)
        Dim i As Integer
        Dim iDay As Integer
        Dim sItemTextFull As String
        Dim sLabel As String
        Dim dCreationDate As Date
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iDayActual As Integer
        Dim bIsWeekend As Boolean
        Dim sAdditionalNotes As String
        Dim sPriorUserLabel As String
        Dim iFeed As Integer
        Dim sFeedTopicTemp As String
        Dim bCitationExists As Boolean = False

        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer


        iItemLineCount = 0

        ' The array is only resized when too small. ReDim without Preserve clears it.
        If sItemLine Is Nothing OrElse UBound(sItemLine) < iItemsToGet + 1 Then
            ReDim sItemLine(iItemsToGet + 1)
        End If

        Dim iItemIDinRandomorder(iItemIDCount + 1) As Integer
        Dim dItemRandom(iItemIDCount + 1) As Double
        Dim bIncludeItem(iItemIDCount + 1) As Boolean

        For i = 1 To iItemIDCount
            iItemIDinRandomorder(i) = i
            dItemRandom(i) = Rnd()
        Next

        QuickSortDoubleViaIndex(dItemRandom, iItemIDinRandomorder, 1, iItemIDCount)

        ' Asking for 50 of 1000 items marks the positions of the 50 smallest random keys.
        n = Math.Min(iItemIDCount, iItemsToGet)
        For i = 1 To n
            bIncludeItem(iItemIDinRandomorder(i)) = True
        Next

        sPriorUserLabel = ""
        LoadGenderInformation(bCitationExists, "", "", False) 'essential! otherwise have different code in this sub

        ' M:\index\Item IDs.dat, M:\index\Time Item IDs.dat, M:\index\index.dat
        sItemLine(0) = "ItemID" & vbTab & "Creator" & vbTab & "Username/URL" & vbTab & "IndexDate (not actual date)" & _
                            vbTab & "Item" & vbTab & "Gender" & vbTab & "Label" & vbTab & sgRetweetsName & vbTab & _
                            "Extra Info"
        For i = 1 To iItemIDCount
            If bIncludeItem(i) = True Then
                iDay = i_DayOfItem(iItemID(i))
                sItemTextFull = s_GetFeedItemFastSequentialForwardAccess(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iDay) & ".xml", iItemID(i), False, Nothing)

                If sItemTextFull = "" Then sAdditionalNotes = "" Else ExtractDataFromFeedItemHeading(sItemTextFull, dCreationDate, iYear, iMonth, iDayActual, bIsWeekend, sAdditionalNotes, "")

                'print text date label
                If sItemTextFull.IndexOf("&amp;") >= 0 Then
                    sItemTextFull = sItemTextFull.Replace("&amp;", "&")
                End If

                j = sItemTextFull.IndexOf("-->")
                k = sItemTextFull.IndexOf("--> ")

                Try

                    If j > 0 Then
                        sLabel = sItemTextFull.Substring(14, j - 14)
                        m = sLabel.IndexOf("/")
                        If m > 0 Then
                            sLabel = sLabel.Substring(m - 2).Trim
                        End If
                    Else
                        sLabel = ""
                    End If

                    If k > 0 Then
                        sItemTextFull = sItemTextFull.Substring(k + 4)
                    End If

                Catch ex As Exception

                End Try

                iFeed = igFeedOfItem(iItemID(i))
                sFeedTopicTemp = sgFeedTopic(iFeed)
                TidyLabel(sFeedTopicTemp)

                If igFeedItemCitations IsNot Nothing Then sPriorUserLabel = CStr(igFeedItemCitations(iItemID(i)))

                iItemLineCount += 1
                sItemLine(iItemLineCount) = Format(iItemID(i), "000000") & vbTab & sgFeedName(igFeedOfItem(iItemID(i))) & vbTab & sgFeedURL(igFeedOfItem(iItemID(i))) & vbTab & sLabel & vbTab & sItemTextFull & vbTab & s_GenderCodeShort(igFeedGender(igFeedOfItem(iItemID(i)))) & vbTab & sFeedTopicTemp & vbTab & sPriorUserLabel & vbTab & sAdditionalNotes
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only "%20" and "%22" are decoded, to a space and a single quote.
    ''' </summary>
    Public Sub TidyLabel(ByRef sLabel As String)
        If sLabel.IndexOf("%20") >= 0 Then sLabel = sLabel.Replace("%20", " ")
        If sLabel.IndexOf("%22") >= 0 Then sLabel = sLabel.Replace("%22", "'")
    End Sub
    ''' <summary>
    ''' Nothing is returned as Nothing. The parameter is ByVal, so the caller's string is not
    ''' changed.
    ''' </summary>
    Public Function s_TidyLabel(sLabel As String) As String
        If sLabel IsNot Nothing Then
            TidyLabel(sLabel)
        End If
        Return sLabel
    End Function
    ''' <summary>
    ''' Columns: Count is igVocabCount for the whole collection, Matching is the number of
    ''' occurrences in the matching items, and MatchingItems is how many matching items contain the
    ''' word.
    ''' </summary>
    Public Sub PrintWordFreqs(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef sOutputFileName As String, ByRef frmForm As Form)
        'S0 creates an array of all words and the number of items they occur in which matches the search criteria
        Dim i, j As Integer
        Dim iItemWordCount As Integer
        Dim iItemMaxWordCount As Integer = 10000
        Dim iItemWordArray(iItemMaxWordCount) As Integer
        Dim sFormtext As String = frmForm.Text
        ' Every word ID loaded must be at most igVocabTotalWords, or these arrays overflow.
        Dim iWordFreqs(igVocabTotalWords) As Integer
        Dim iItemFreqs(igVocabTotalWords) As Integer

        For i = 1 To iItemIDCount
            If i Mod 100 = 0 Then
                frmForm.Text = Format((100 * i) / iItemIDCount, "0.00") & "% " & i
                Application.DoEvents()
            End If
            ' The count is reset so an empty load is not mistaken for the previous item's count.
            iItemWordCount = 0
            GetRSSItemFromIDFastForwardSequential_Array(iItemID(i), iItemWordArray, iItemWordCount)
            If iItemWordCount > 0 Then
                ' Sorting puts repeats of a word next to each other, so each item counts once per
                ' word. [5,3,5] sorts to [3,5,5] and gives occurrences 3:1 and 5:2, and items 3:1
                ' and 5:1.
                QuickSortNumbers(iItemWordArray, 1, iItemWordCount)
                For j = 1 To iItemWordCount
                    iWordFreqs(iItemWordArray(j)) += 1
                    ' The first word is compared with element 0, so the item count is right only
                    ' while element 0 holds no valid word ID.
                    If iItemWordArray(j) <> iItemWordArray(j - 1) Then iItemFreqs(iItemWordArray(j)) += 1
                Next
            End If
        Next


        'These word freqs also need the basic vocabulary knock out - less than 10 words in feed? Then delete.
        Dim sw As New StreamWriter(sOutputFileName, False, System.Text.Encoding.UTF8)   'Use UTF-8 encoding.
        sw.WriteLine("Term" & vbTab & "Count" & vbTab & "Matching" & vbTab & "MatchingItems")
        For i = 1 To igVocabTotalWords
            sw.WriteLine(sgVocab(i) & vbTab & igVocabCount(i) & vbTab & iWordFreqs(i) & vbTab & iItemFreqs(i))
        Next
        sw.Close()

        'Next two lines not essential - just to convert to things like eXcel more easily
        'Save as relative path (same folder as full) but chop off file extension, as the _non0.txt version needs it removing anyway
        Dim swb As New StreamWriter(s_ChopFileNameExtension(sOutputFileName) & "_non0.txt", False, System.Text.Encoding.UTF8)   'Use UTF-8 encoding.
        swb.WriteLine("Term" & vbTab & "Count" & vbTab & "Matching" & vbTab & "MatchingItems")
        For i = 1 To igVocabTotalWords
            ' This file has the same rows, keeping only words that occur in the matching items.
            If iWordFreqs(i) > 0 Then
                swb.WriteLine(sgVocab(i) & vbTab & igVocabCount(i) & vbTab & iWordFreqs(i) & vbTab & iItemFreqs(i))
            End If
        Next
        swb.Close()

        frmForm.Text = sFormtext

        MsgBox("Word frequency files saved to " & sOutputFileName)
    End Sub
    ''' <summary>
    ''' A first position of 0 is taken as 1, and the caller's variable changes too. A new day file
    ''' is opened whenever the day changes. Files are opened for appending, so a day seen again
    ''' later is added to rather than overwritten.
    ''' </summary>
    Public Sub PrintAllItemsToDateFolders(ByRef iItemID() As Integer, ByRef iFirstItemID As Integer, ByRef iItemIDCount As Integer, ByRef sOutputFolder As String)
        If iFirstItemID = 0 Then iFirstItemID = 1
        Dim i As Integer
        Dim iDay As Integer
        Dim sLastFeedDateOutput As String
        Dim swOutput As StreamWriter

        For i = iFirstItemID To iItemIDCount
            iDay = i_DayOfItem(iItemID(i))
            If sLastFeedDateOutput <> sgOrderedTimeSeriesFileName(iDay) Then
                mdiMain.DefInstance.Text = Format(i) & "/" & Format(iItemIDCount) & " Making " & sLastFeedDateOutput
                Application.DoEvents()
                If sLastFeedDateOutput <> "" Then
                    swOutput.Close()
                End If

                sLastFeedDateOutput = sgOrderedTimeSeriesFileName(iDay)


                Try
                    swOutput = New StreamWriter(sOutputFolder & sLastFeedDateOutput & ".xml", True, System.Text.Encoding.UTF8)
                Catch ex As Exception
                    MsgBox("[PrintAllFeedsToFolders] Can't open file " & sOutputFolder & sLastFeedDateOutput & ".xml" & vbCrLf & ex.Message)
                End Try
            End If
            Try

                swOutput.WriteLine(s_GetFeedItemFastSequentialForwardAccess(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iDay) & ".xml", iItemID(i), True, Nothing))
            Catch ex As Exception
                MsgBox("[PrintAllFeedsToFolders] Can't write to file " & sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iDay) & ".xml" & vbCrLf & ex.Message)
            End Try


        Next
        If sLastFeedDateOutput <> "" Then
            swOutput.Close()
        End If
        ' A name that is not a file closes the day file the item reader keeps open, so that
        ' later FileOpen calls on it are not refused.
        s_GetFeedItemFastSequentialForwardAccess("", 0)
    End Sub
    ''' <summary>
    ''' This is the same as PrintAllItemsToDateFolders, but passes iFeedIndex to the item reader.
    ''' </summary>
    Public Sub PrintAllItemsToDateFoldersWithIndexedFeeds(ByRef iItemID() As Integer, ByRef iFirstItemID As Integer, ByRef iItemIDCount As Integer, ByRef iFeedIndex() As Integer, ByRef sOutputFolder As String)
        If iFirstItemID = 0 Then iFirstItemID = 1
        Dim i As Integer
        Dim iDay As Integer
        Dim sLastFeedDateOutput As String
        Dim swOutput As StreamWriter

        For i = iFirstItemID To iItemIDCount
            iDay = i_DayOfItem(iItemID(i))
            If sLastFeedDateOutput <> sgOrderedTimeSeriesFileName(iDay) Then
                mdiMain.DefInstance.Text = Format(i) & "/" & Format(iItemIDCount) & " Making " & sLastFeedDateOutput
                Application.DoEvents()
                If sLastFeedDateOutput <> "" Then
                    swOutput.Close()
                End If

                sLastFeedDateOutput = sgOrderedTimeSeriesFileName(iDay)


                Try
                    swOutput = New StreamWriter(sOutputFolder & sLastFeedDateOutput & ".xml", True, System.Text.Encoding.UTF8)
                Catch ex As Exception
                    MsgBox("[PrintAllItemsToDateFoldersWithIndexedFeeds] Can't open file " & sOutputFolder & sLastFeedDateOutput & ".xml" & vbCrLf & ex.Message)
                End Try
            End If
            Try

                swOutput.WriteLine(s_GetFeedItemFastSequentialForwardAccess(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iDay) & ".xml", iItemID(i), True, iFeedIndex))
            Catch ex As Exception
                MsgBox("[PrintAllItemsToDateFoldersWithIndexedFeeds] Can't write to file " & sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iDay) & ".xml" & vbCrLf & ex.Message)
            End Try


        Next
        If sLastFeedDateOutput <> "" Then
            swOutput.Close()
        End If
        ' A name that is not a file closes the day file the item reader keeps open, so that
        ' later FileOpen calls on it are not refused.
        s_GetFeedItemFastSequentialForwardAccess("", 0)
    End Sub

    ''' <summary>
    ''' This lists every item ID, or only the selected subproject items, then applies the feed and
    ''' subproject filters. iMaxArraySize is not used.
    ''' </summary>
    Public Sub ListItemsInIndex(ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer, ByRef iMaxArraySize As Integer, Optional ByRef iFeedIDToMatch As Integer = Nothing)
        Dim i As Integer

        If bgSubProjectSelected Then


            iMatchingItemIDCount = igSubProjectItemsCount

            If igSubProjectItemsCount = 0 Then
                MsgBox("Subproject " & sgSubProjectName & " seems to be empty!", MsgBoxStyle.Exclamation, "ListItemsInIndex")
            Else
                Do
                    Try
                        ReDim iMatchingItemID(0 To iMatchingItemIDCount)
                        Exit Do
                    Catch ex As Exception
                        If iMatchingItemIDCount = igSubProjectItemsCount Then
                            MsgBox("System error - not enough memory to load all " & igSubProjectItemsCount & " results, loading the first part instead. Please try again with a more restricted search to get all results." & vbCrLf & ex.Message)
                        End If
                        ' If allocation fails, the size halves and the allocation is retried.
                        ' Integer /= rounds to even, so 7 becomes 4. The message only shows on the
                        ' first failure, while the count still equals the full total.
                        iMatchingItemIDCount /= 2
                        ' Below 10 elements the program ends.
                        If iMatchingItemIDCount < 10 Then
                            MsgBox("Fatal error" & vbCrLf & ex.Message)
                            End
                        End If
                    End Try
                Loop

                Dim iMatchingItemIDCountMax As Integer = iMatchingItemIDCount
                iMatchingItemIDCount = 0

                ' IDs are scanned in ascending order, so the list comes out sorted. It stops once
                ' the allocated size is full.
                For i = 1 To igLastFeedItemIDUsed
                    If igSubProjectItemSelected(i) Then
                        If iMatchingItemIDCount < igSubProjectItemsCount Then
                            iMatchingItemIDCount += 1
                            iMatchingItemID(iMatchingItemIDCount) = i
                            If iMatchingItemIDCount = iMatchingItemIDCountMax Then Exit For
                        Else
                            MsgBox("System error in GetArrayOfRSSItemsContainingBooleanString iMatchingItemIDCount > igSubProjectItemsCount.")
                            Exit Sub
                        End If
                    End If
                Next
            End If


        Else


            iMatchingItemIDCount = igLastFeedItemIDUsed

            Do
                Try
                    ReDim iMatchingItemID(0 To iMatchingItemIDCount)
                    Exit Do
                Catch ex As Exception
                    If iMatchingItemIDCount = igLastFeedItemIDUsed Then
                        MsgBox("System error - not enough memory to load all " & igLastFeedItemIDUsed & " results, loading the first part instead. Please try again with a more restricted search to get all results." & vbCrLf & ex.Message)
                    End If
                    iMatchingItemIDCount /= 2
                    If iMatchingItemIDCount < 10 Then
                        MsgBox("Fatal error" & vbCrLf & ex.Message)
                        End
                    End If
                End Try
            Loop

            ' All IDs from 1 to the count are assumed to exist, which relies on the consecutive
            ' numbering from CorrectFeedNumbers.
            For i = 1 To iMatchingItemIDCount
                iMatchingItemID(i) = i
            Next
        End If

        If iFeedIDToMatch > 0 Then
            SetZeroAllItemIDsInArrayButNotInFeed(iFeedIDToMatch, iMatchingItemID, iMatchingItemIDCount)
            PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount)
        End If
        If bgSubProjectSelected Then
            SetZeroAllItemIDsInArrayButNotInSubProject(iMatchingItemID, iMatchingItemIDCount, True)
            PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount)
        End If
    End Sub
    ''' <summary>
    ''' Results come back in iMatchingItemID(1 To iMatchingItemIDCount). iWordID holds the
    ''' vocabulary IDs of the words that counted as hits. Both counts are reset here, so a branch
    ''' that searches nothing returns empty.
    ''' </summary>
    Public Sub GetArrayOfRSSItemsContainingBooleanString(ByVal sSearchString As String, ByRef iWordID() As Integer, ByRef iWordIDCount As Integer, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer, ByRef iMaxArraySize As Integer, Optional ByRef iFeedIDToMatch As Integer = Nothing, Optional ByRef frmSearchForm As frmSearch = Nothing)
        'For now, choose a basic approach - do not allow brackets or nested queries, which are difficult to understand and maintain.

        Dim iMaxArraySizeOriginal As Integer = iMaxArraySize
        Dim iQuotesStart, iQuotesEnd, iBracketsStart, iBracketsEnd As Integer
        Dim iAndPosition, iNextWordID As Integer
        Dim sFirstLargerWord, sPhrase As String
        Dim sSearchStringLatest, sSecondLargerWord As String
        Dim bAndNotOrFirst As Boolean
        Dim iTempWordID() As Integer
        Dim iTempWordIDCount As Integer
        Dim iTempMatchingItemID() As Integer
        Dim iTempMatchingItemIDCount As Integer
        sSearchString = sSearchString.Trim.ToLower
        iMatchingItemIDCount = 0
        iWordIDCount = 0
        ' If no quote is found, iQuotesEnd keeps its initial 0. The test two lines down only fires
        ' when an opening quote has no closing one, and the unmatched quote is then treated as
        ' absent.
        iQuotesStart = sSearchString.IndexOf("""") 'converting a string to an integer for just one test will be slow
        If iQuotesStart >= 0 Then iQuotesEnd = sSearchString.IndexOf("""", iQuotesStart + 1)
        If iQuotesEnd < 0 Then iQuotesStart = -1 'convenient to do
        iBracketsStart = sSearchString.IndexOf("(")
        If iBracketsStart >= 0 Then iBracketsEnd = sSearchString.IndexOf(")", iBracketsStart + 1)
        If iBracketsEnd < 0 Then iBracketsStart = -1

        ' Trailing exclusions are tested before any quote or bracket test. A query like a "x y"
        ' -"b c" therefore splits at the minus first, and the quote branches never see it.
        If sSearchString.IndexOf("-""") > 0 AndAlso sSearchString.LastIndexOf("""") = sSearchString.Length - 1 Then
            'ONLY DO Minus quote - bracket commands for now!
            ' .. at end of search eg a -"b c" means as at start print -(b c) 

            'eg "R.A. Jones AND police law court" -"b c" should not be done

            ' a -"b c" can be treated as a -(b and c) 
            ' but this is incorrect if "b c" occurs but b or c do not occur separately
            ' a OR b -"c d" should give a or b not containing c d
            ' a AND b -"c d" should give a or b containing c d but not c or d alone (anything containing c or d matches either c -d or c d)
            ' a -"b c" d is not permitted

            iNextWordID = sSearchString.IndexOf("-""")
            ' Substring(0, pos - 1) also drops the character just before the minus. For cat -"big
            ' dog", pos is 4 and the kept part is "cat".
            sFirstLargerWord = sSearchString.Substring(0, iNextWordID - 1).Trim
            ' The quotes are kept so the recursive call treats the excluded part as a phrase. Here
            ' that is "big dog" with its quotes.
            sPhrase = sSearchString.Substring(iNextWordID + 1).Trim

            GetArrayOfRSSItemsContainingBooleanString(sFirstLargerWord, iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
            ' iMaxArraySizeOriginal is passed because the first call can change iMaxArraySize
            ' through ByRef.
            GetArrayOfRSSItemsContainingBooleanString(sPhrase, iTempWordID, iTempWordIDCount, iTempMatchingItemID, iTempMatchingItemIDCount, iMaxArraySizeOriginal, iFeedIDToMatch)
            'originalmatches - phrasematches = original not containing the phrase - tempstorage
            SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)

        ElseIf sSearchString.IndexOf("-(") > 0 AndAlso sSearchString.LastIndexOf(")") = sSearchString.Length - 1 Then
            'pattern is A-(B C e) where A,B,C are boolean phrases with and/or operators and e,f decimals
            ' .. at end of search eg a -"b c" means as at start print -(b c) 

            iNextWordID = sSearchString.IndexOf("-(")
            sFirstLargerWord = sSearchString.Substring(0, iNextWordID - 1).Trim
            sPhrase = sSearchString.Substring(iNextWordID + 2).Trim
            ' For a -(b c), sPhrase is "b c)" at this point, and the closing bracket is cut here.
            If sPhrase.Length > 0 Then sPhrase = sPhrase.Substring(0, sPhrase.Length - 1)

            GetArrayOfRSSItemsContainingBooleanString(sFirstLargerWord, iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
            GetArrayOfRSSItemsContainingBooleanString(sPhrase, iTempWordID, iTempWordIDCount, iTempMatchingItemID, iTempMatchingItemIDCount, iMaxArraySizeOriginal, iFeedIDToMatch)
            'originalmatches - phrasematches = original not containing the phrase - tempstorage
            SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)


        ElseIf iQuotesStart < 0 And iBracketsStart < 0 Then
            'It is just a simple string - normal condition of recursion
            GetArrayOfRSSItemsContainingSimpleBooleanString(sSearchString, iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)

        ElseIf iQuotesStart = 0 Then
            'As before the only options here are -"...", "...", "..." AND "...", "..." OR "...", "... ..." AND "... ..." OR ... etc
            If iQuotesEnd = sSearchString.Length - 1 Then 'check the end strings ... 'No longer malformed! "
                'End of option "..."

                sPhrase = sSearchString.Trim(""""c).Trim
                sPhrase = sPhrase.Replace(" * ", " ")
                InsertAndsBetweenAllWords(sPhrase)

                If frmSearchForm IsNot Nothing Then
                    frmSearchForm.Text = sPhrase
                    Application.DoEvents()
                End If

                GetArrayOfRSSItemsContainingSimpleBooleanString(sPhrase, iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)

                'remove quoted phrases for matching items - not as simple as one would like, might expand later
                'think about "a AND b AND c" - (a AND b) AND c; "a AND b OR c"; etc
                'As this would expand the processing required (eg *big* file created for "a b AND i) do not do yet!
                'Also *very* slow - like last quoted option but worse - save for later version
                sSearchString = sSearchString.Trim(""""c)
                If frmSearchForm IsNot Nothing Then
                    frmSearchForm.Text = sSearchString & ": removing non-string matches from " & iMatchingItemIDCount
                    Application.DoEvents()
                End If

                ' For "big dog", every item containing both words is found first. This keeps only
                ' those where "dog" directly follows "big".
                RemoveItemsNotMatchingQuotedPhrase(sSearchString, iMatchingItemID, iMatchingItemIDCount)

            Else
                sPhrase = sSearchString.Substring(1, iQuotesEnd - 1).Trim
                InsertAndsBetweenAllWords(sPhrase)

                sSearchStringLatest = sSearchString.Substring(iQuotesEnd + 1).Trim
                ' This strips a leading "and " from sSearchStringLatest through ByRef. Any other
                ' joiner, such as "or", is left in place. The simple search skips "or" later, and
                ' the union is the default.
                bAndNotOrFirst = b_FirstWordInStringIsAnd(sSearchStringLatest)

                GetArrayOfRSSItemsContainingSimpleBooleanString(sPhrase, iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
                'remove quoted phrases for matching items - not as simple as one would like, might expand later
                sPhrase = sSearchString.Substring(1, iQuotesEnd - 1)
                RemoveItemsNotMatchingQuotedPhrase(sPhrase, iMatchingItemID, iMatchingItemIDCount)
                ' The remainder is searched on its own, then intersected after "and" or merged
                ' otherwise. There is no precedence: "x y" or a and b is (phrase) OR (a and b).
                GetArrayOfRSSItemsContainingBooleanString(sSearchStringLatest, iTempWordID, iTempWordIDCount, iTempMatchingItemID, iTempMatchingItemIDCount, iMaxArraySizeOriginal, iFeedIDToMatch)

                If bAndNotOrFirst Then
                    SetIntersection(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
                Else
                    AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
                End If
            End If
        ElseIf iBracketsStart = 0 Then 'not -( as already filtered out
            'These options are -(...), (...), (...) AND (...), (...) OR (...), (...)...
            If iBracketsEnd = sSearchString.Length - 1 Then 'check the end strings ...
                ' Empty brackets "()" give no search, so the counts set to 0 at the top stay 0.
                If iBracketsEnd > iBracketsStart + 1 Then
                    ' Only the outer pair is stripped, and only when the first ")" is the last
                    ' character. Nested brackets are not parsed.
                    GetArrayOfRSSItemsContainingBooleanString(sSearchString.Substring(1, sSearchString.Length - 2), iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
                End If
            Else 'X AND (...), X OR (...), etc
                sFirstLargerWord = sSearchString.Substring(1, iBracketsEnd - 1).Trim
                sSearchStringLatest = sSearchString.Substring(iBracketsEnd + 1).Trim
                bAndNotOrFirst = b_FirstWordInStringIsAnd(sSearchStringLatest)
                GetArrayOfRSSItemsContainingBooleanString(sFirstLargerWord, iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
                GetArrayOfRSSItemsContainingBooleanString(sSearchStringLatest, iTempWordID, iTempWordIDCount, iTempMatchingItemID, iTempMatchingItemIDCount, iMaxArraySizeOriginal, iFeedIDToMatch)
                If bAndNotOrFirst Then
                    SetIntersection(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
                Else
                    AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
                End If
            End If
        ElseIf sSearchString.IndexOf("-""") = 0 AndAlso sSearchString.Length > 4 AndAlso sSearchString.IndexOf("""", 2) = sSearchString.Length - 1 Then
            'query is just -"..." so start with all items and remove the matches
            ListItemsInIndex(iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
            ' Substring(1) keeps the quotes or brackets, so the recursive call still sees a phrase
            ' or group. Queries of four characters or fewer, such as -"a", fall to the final Else
            ' instead.
            sSecondLargerWord = sSearchString.Substring(1).Trim
            GetArrayOfRSSItemsContainingBooleanString(sSecondLargerWord, iTempWordID, iTempWordIDCount, iTempMatchingItemID, iTempMatchingItemIDCount, iMaxArraySizeOriginal, iFeedIDToMatch)
            SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
            ' No word of an exclusion is a hit, so iWordID is cleared and iWordIDCount stays 0.
            ReDim iWordID(2)
        ElseIf sSearchString.IndexOf("-(") = 0 AndAlso sSearchString.Length > 4 AndAlso sSearchString.IndexOf(")", 2) = sSearchString.Length - 1 Then
            'query is just -(...) so start with all items and remove the matches
            ListItemsInIndex(iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
            sSecondLargerWord = sSearchString.Substring(1).Trim
            GetArrayOfRSSItemsContainingBooleanString(sSecondLargerWord, iTempWordID, iTempWordIDCount, iTempMatchingItemID, iTempMatchingItemIDCount, iMaxArraySizeOriginal, iFeedIDToMatch)
            SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
            ReDim iWordID(2)
        Else
            ' A leading exclusion that did not match the forms above is reported and not searched,
            ' so the result stays empty.
            If sSearchString.IndexOf("-""") = 0 OrElse sSearchString.IndexOf("-(") = 0 Then
                MsgBox("Can't have minus brackets -(..) in query except at the end, sorry. This part of the query has been ignored")
            Else
                'now must be none of the X options, so all options left are X AND (...), X AND "...", x AND (...), x AND "...", (...) AND (...) etc
                'as all other options weeded out above. It also IMPLIES iQuotesStart > 0 And iBracketsStart > 0, so use this, not iiBrackets.
                'For quotedphrase AND (...), the quoted part must be at the start, such as "x y" but "x y" AND (...) as it means NOT x OR y
                iAndPosition = sSearchString.IndexOf(" ")
                ' A query with no space here, such as cat"dog", returns with no matches.
                If iAndPosition < 0 Then Exit Sub
                ' The first word goes to the simple search. The rest, such as and "big dog", is
                ' searched by recursion and then intersected or merged.
                sFirstLargerWord = sSearchString.Substring(0, iAndPosition).Trim
                sSearchStringLatest = sSearchString.Substring(iAndPosition).Trim
                bAndNotOrFirst = b_FirstWordInStringIsAnd(sSearchStringLatest)
                GetArrayOfRSSItemsContainingSimpleBooleanString(sFirstLargerWord, iWordID, iWordIDCount, iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
                GetArrayOfRSSItemsContainingBooleanString(sSearchStringLatest, iTempWordID, iTempWordIDCount, iTempMatchingItemID, iTempMatchingItemIDCount, iMaxArraySizeOriginal, iFeedIDToMatch)
                If bAndNotOrFirst Then
                    SetIntersection(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
                Else
                    AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iMatchingItemID, iMatchingItemIDCount, iTempMatchingItemID, iTempMatchingItemIDCount)
                End If
            End If
        End If
    End Sub
    Private Function b_LastWordInStringIsAnd(ByRef sStringLcase As String) As Boolean
        Dim iFound As Integer
        If sStringLcase = "and" Then
            sStringLcase = ""
            Return True
        Else
            iFound = sStringLcase.LastIndexOf(" and")
            If iFound > 0 And iFound = sStringLcase.Length - 4 Then
                sStringLcase = sStringLcase.Substring(0, iFound)
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Only "and" followed by a space counts, so "android phone" returns False. A matching "and "
    ''' is removed from the caller's string.
    ''' </summary>
    Private Function b_FirstWordInStringIsAnd(ByRef sStringLcase As String) As Boolean
        Dim iFound As Integer
        If sStringLcase = "and" Then
            sStringLcase = ""
            Return True
        Else
            iFound = sStringLcase.IndexOf("and ")
            If iFound = 0 Then
                sStringLcase = sStringLcase.Substring(iFound + 4)
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' "big dog" becomes "big and dog", so every word of a phrase is required.
    ''' </summary>
    Private Sub InsertAndsBetweenAllWords(ByRef sWordList As String)
        sWordList = sWordList.Replace(" ", " and ")
    End Sub
    ''' <summary>
    ''' Terms are applied strictly left to right with no precedence: "cat and dog or fish" gives
    ''' (cat ∩ dog) ∪ fish. A plain word unions, "and" makes the next word intersect, and a leading
    ''' "-" subtracts. "or" and "*" are skipped.
    ''' </summary>
    Private Sub GetArrayOfRSSItemsContainingSimpleBooleanString(ByRef sSearchString As String, ByRef iWordID() As Integer, ByRef iWordIDCount As Integer, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer, ByRef iMaxArraySize As Integer, Optional ByRef iFeedIDToMatch As Integer = Nothing)
        'WARNING Must use Or 'and'
        'If the first non-and action is to exclude items, then the full items are first included and only the difference returned!
        'If the first non-and action is to include items and first item as and, then the full items are included and only the intersection is returned (same as keep the first non-and)
        'or if the first non-and part is an include, then its added to the include list.

        Dim iWordIdTemp() As Integer
        Dim iWordIDTempCount As Integer
        Dim sSearchStringLcaseCopy, sNextWord As String
        Dim bNotFirst As Boolean = False
        Dim bAnd As Boolean
        Dim iVocabBuffer As Integer = 10
        ' This allows one slot per word plus a margin. "a b c" has 2 spaces, so the arrays get 12
        ' elements.
        Dim iSearcharraylength As Integer = iVocabBuffer + i_CountCharsInString(sSearchString, " ")
        ReDim iWordID(iSearcharraylength)
        iMatchingItemIDCount = 0
        iWordIDCount = 0
        'Lcase Search array - actually doesn't work, cos storing in same order as entered
        'ie always put things which are easiest to do first, but the order gives inefficiency in the matching algorithm
        If sSearchString = "" Then
            ' An empty query selects every item, within the current feed and subproject filters.
            ListItemsInIndex(iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
            Exit Sub
        End If

        sSearchStringLcaseCopy = LCase(sSearchString)
        sSearchStringLcaseCopy = Replace(sSearchStringLcaseCopy, """", "")

        ' Resizing without Preserve discards whatever the caller passed in.
        ReDim iMatchingItemID(iMaxArraySize)

        Do Until sSearchStringLcaseCopy = ""
            sNextWord = s_GetFirstWordFromPhrase(sSearchStringLcaseCopy)

            If sNextWord <> "" And sNextWord <> "or" And sNextWord <> "*" Then
                bNotFirst = False
                bAnd = False
                If sNextWord = "and" Then
                    bAnd = True
                    ' A trailing "and" ends the search with the results built so far.
                    If sSearchStringLcaseCopy = "" Then 'if end then don't add and; if !=and, must be at least 1 word after it!
                        Exit Sub
                    Else
                        sNextWord = s_GetFirstWordFromPhrase(sSearchStringLcaseCopy)
                        If sNextWord = "" Then
                            Exit Sub 'Just to be sure - if added cos one space then exit the procedure
                        End If
                    End If
                Else
                    ' A lone "-" is too short to be an exclusion and is looked up as a word.
                    If sNextWord.Length > 1 Then
                        If sNextWord.Substring(0, 1) = "-" Then
                            sNextWord = sNextWord.Substring(1)
                            bNotFirst = True
                            ' An exclusion as the first term needs something to subtract from, so
                            ' all items are loaded first.
                            If iWordIDCount = 0 Then ListItemsInIndex(iMatchingItemID, iMatchingItemIDCount, iMaxArraySize, iFeedIDToMatch)
                        End If
                    End If
                End If


                iWordIDCount += 1

                iWordID(iWordIDCount) = i_FindWordInVocabularyOrAddIt(sNextWord, 0)

                ' An ID of 0 or less is taken as a word not in the index. After "and" it empties
                ' the results, because nothing can contain it. Otherwise it is ignored, and its
                ' slot in iWordID is reused.
                If iWordID(iWordIDCount) > 0 Then
                    ' With no matches yet, a plain word loads its items directly. An "and" word or
                    ' an exclusion is skipped, because nothing is left to intersect or subtract from.
                    If iMatchingItemIDCount = 0 Then
                        If Not bAnd And Not bNotFirst Then GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iWordID(iWordIDCount), iMatchingItemID, iMatchingItemIDCount, iMaxArraySize)
                    Else
                        ReDim iWordIdTemp(iMaxArraySize)
                        GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iWordID(iWordIDCount), iWordIdTemp, iWordIDTempCount, iMaxArraySize)

                        If bAnd Then
                            SetIntersection(iMatchingItemID, iMatchingItemIDCount, iWordIdTemp, iWordIDTempCount)
                        ElseIf bNotFirst Then
                            SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder(iMatchingItemID, iMatchingItemIDCount, iWordIdTemp, iWordIDTempCount)
                        Else
                            AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iMatchingItemID, iMatchingItemIDCount, iWordIdTemp, iWordIDTempCount)
                        End If
                        ' The temporary list is dropped after each word, so at most two result
                        ' lists are in memory at once.
                        iWordIDTempCount = 0
                        iWordIdTemp = Nothing

                    End If
                Else
                    If bAnd Then iMatchingItemIDCount = 0 'empty the matching item list - paranoid test, as no item will match non-dictionary word
                    iWordIDCount -= 1
                End If
            End If
        Loop
        ' The feed and subproject filters zero entries first and then compact the list in one
        ' pass.
        If iFeedIDToMatch > 0 Then
            SetZeroAllItemIDsInArrayButNotInFeed(iFeedIDToMatch, iMatchingItemID, iMatchingItemIDCount)
            PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount)
        End If
        If bgSubProjectSelected Then
            SetZeroAllItemIDsInArrayButNotInSubProject(iMatchingItemID, iMatchingItemIDCount, True)
            PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount)
        End If

    End Sub
    ''' <summary>
    ''' sQuotedPhrase is passed ByVal, so the caller's string survives ConvertWordListIntoIDList
    ''' consuming its copy. At most 100 words fit in iWordIDList.
    ''' </summary>
    Private Sub RemoveItemsNotMatchingQuotedPhrase(sQuotedPhrase As String, iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer)
        Dim i As Integer
        Dim iWordIDList(100) As Integer, iWordIDListLen As Integer
        If sQuotedPhrase.Length = 0 Then Exit Sub

        ConvertWordListIntoIDList(sQuotedPhrase, iWordIDList, iWordIDListLen)
        ' A one-word phrase is already an exact index hit, so no position check is needed.
        If iWordIDListLen > 1 Then 'if =1 then already dealt with by matching items
            For i = 1 To iMatchingItemIDCount
                If iMatchingItemID(i) Then
                    If i_RSSItemContainsWordList(iMatchingItemID(i), iWordIDList, iWordIDListLen) < 1 Then iMatchingItemID(i) = 0
                End If
            Next
        End If
        PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount)
    End Sub
    ''' <summary>
    ''' This compacts the list in place and keeps the order. [5,0,7,0,9] with count 5 becomes
    ''' [5,7,9] with count 3. If there are no zeros, i ends at iArrayCount + 1 and the count is
    ''' unchanged.
    ''' </summary>
    Public Sub PruneZeroElementsOutOfArray(ByRef iArray() As Integer, ByRef iArrayCount As Integer, Optional ByVal bStartAtZero As Boolean = Nothing)
        'Removes all elements containing 0 from the array
        Dim i As Integer
        Dim iLastSmallest As Integer
        Dim j, iFirstItemElementNum As Integer

        If bStartAtZero Then iFirstItemElementNum = 0 Else iFirstItemElementNum = 1

        For i = iFirstItemElementNum To iArrayCount 'find the 1st item with ID=0
            If iArray(i) = 0 Then Exit For
        Next

        iLastSmallest = i 'last small number is the first empty element

        ' Copying starts just after the first zero. Elements before it are already in place.
        For j = i + 1 To iArrayCount
            If iArray(j) <> 0 Then
                'copy the element...
                iArray(iLastSmallest) = iArray(j)
                iLastSmallest += 1
            End If
        Next

        iArrayCount = iLastSmallest - 1 'one past last smallest element as it is incremented past the end of the largest number array
    End Sub
    ''' <summary>
    ''' This works like PruneZeroElementsOutOfArray but drops every value below iMinWordsToKeepItem.
    ''' With the default of 1, it also drops negatives.
    ''' </summary>
    Public Sub PruneSmallElementsOutOfArray(ByRef iArray() As Integer, ByRef iArrayCount As Integer, Optional ByRef iMinWordsToKeepItem As Integer = 1, Optional ByVal bStartAtZero As Boolean = Nothing)
        'Removes all elements containing less than iMinWordsToKeepItem from the array
        Dim i As Integer
        Dim iLastSmallest As Integer
        Dim j, iFirstItemElementNum As Integer

        If bStartAtZero Then iFirstItemElementNum = 0 Else iFirstItemElementNum = 1

        For i = iFirstItemElementNum To iArrayCount 'find the 1st item with ID=0
            If iArray(i) < iMinWordsToKeepItem Then Exit For
        Next

        iLastSmallest = i 'last small number is the first empty element

        For j = i + 1 To iArrayCount
            If iArray(j) >= iMinWordsToKeepItem Then
                'copy the element...
                iArray(iLastSmallest) = iArray(j)
                iLastSmallest += 1
            End If
        Next

        iArrayCount = iLastSmallest - 1 'one past last smallest element as it is incremented past the end of the largest number array
    End Sub

    ''' <summary>
    ''' For a "b c" d, the result is sQuotedPhrase = "b c" and sPhrase = "a ". Text after the last
    ''' quote is dropped.
    ''' </summary>
    Public Sub GetLastQuotedPhraseFromText(ByRef sPhrase As String, ByRef sQuotedPhrase As String)
        Dim iQuoteStart As Integer

        iQuoteStart = InStrRev(sPhrase, """")
        ' With no usable closing quote, or only one quote, sPhrase is cleared and sQuotedPhrase is
        ' left unchanged.
        If iQuoteStart < 2 Then
            sPhrase = ""
            Exit Sub
        End If
        sPhrase = Left$(sPhrase, iQuoteStart - 1)

        iQuoteStart = InStrRev(sPhrase, """")
        If iQuoteStart < 1 Then
            sPhrase = ""
            Exit Sub
        End If

        sQuotedPhrase = Mid$(sPhrase, iQuoteStart + 1)
        sPhrase = Left$(sPhrase, iQuoteStart - 1)

    End Sub
    ''' <summary>
    ''' This consumes sWordList, which is empty on return. Empty tokens from repeated spaces are
    ''' skipped. The caller's array must be large enough for every word.
    ''' </summary>
    Public Sub ConvertWordListIntoIDList(ByRef sWordList As String, ByRef iWordIDList() As Integer, ByRef iWordIDListLen As Integer)

        Dim iFoundSpace As Integer
        Dim sWord As String

        iWordIDListLen = 0

        Do While sWordList <> ""

            iFoundSpace = InStr(sWordList, " ")
            If iFoundSpace > 0 Then
                sWord = Left$(sWordList, iFoundSpace - 1)
                sWordList = Mid$(sWordList, iFoundSpace + 1)
            Else
                sWord = sWordList
                sWordList = ""
            End If

            If sWord = "*" Then
                iWordIDListLen += 1
                iWordIDList(iWordIDListLen) = igWordCodeWildcard
            ElseIf sWord <> "" Then
                iWordIDListLen += 1
                iWordIDList(iWordIDListLen) = i_FindWordInVocabularyOrAddIt(sWord, 0)
            End If
        Loop

    End Sub

    Public Function s_GetLastWordFromPhrase(ByRef sPhrase As String) As String
        'Similar to the java function in my database modules. Input is a string with a phrase. 
        'Output is the last word in the phrase and the phrase truncated by that word. So gets the last word of "cats like cheese" as "cheese" leaves short="cats like "
        Dim i As Integer

        sPhrase = sPhrase.Trim

        For i = Len(sPhrase) To 1 Step -1

            If Mid$(sPhrase, i, 1) = " " Then
                s_GetLastWordFromPhrase = Mid$(sPhrase, i + 1)
                ' sPhrase keeps everything before the last space, without that space.
                sPhrase = Left$(sPhrase, i - 1)
                Exit Function
            End If
        Next
        s_GetLastWordFromPhrase = sPhrase
        sPhrase = ""

    End Function
    ''' <summary>
    ''' Trim drops leading spaces, so "  cat dog" returns "cat" and leaves "dog". Empty input
    ''' returns "" and leaves "".
    ''' </summary>
    Public Function s_GetFirstWordFromPhrase(ByRef sPhrase As String) As String
        'Similar to s_GetLastWordFromPhrase, but any spaces are ignored.
        Dim i As Integer


        sPhrase = sPhrase.Trim

        For i = 1 To Len(sPhrase)
            If Mid$(sPhrase, i, 1) = " " Then
                ' i is the 1-based position of the space from Mid$. Substring(0, i - 1) is the
                ' text before it, and Substring(i) is the text after it.
                s_GetFirstWordFromPhrase = sPhrase.Substring(0, i - 1)
                sPhrase = sPhrase.Substring(i)
                Exit Function
            End If
        Next
        s_GetFirstWordFromPhrase = sPhrase
        sPhrase = ""

    End Function

    ''' <summary>
    ''' Key names and the lowercase "true"/"false" must match the Select Case in
    ''' LoadRSSIndexingOptionsFile exactly.
    ''' </summary>
    Public Sub SaveRSSIndexingOptionsFile()
        Dim sFileName As String
        Dim swOutput As StreamWriter

        sFileName = sgRSSDataFolder & sgActiveProject & "indexing options.txt"

        Try
            swOutput = New StreamWriter(sFileName)
            swOutput.Write("BasicStemmingNoPlurals" & vbTab)
            If TextProcessing.bgBasicStemmingNoPlurals Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("PorterWordStemming" & vbTab)
            If TextProcessing.bgPorterWordStemming Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("SplitWordsAtApostrophes" & vbTab)
            If modSingleFeedAnalysis.bgSplitWordsAtApostrophes Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("IgnoreWordsContainingNumbers" & vbTab)
            If TextProcessing.bgIgnoreWordsContainingNumbers Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("IgnoreEscapedWords" & vbTab)
            If TextProcessing.bgIgnoreEscapedWords Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("RemovePunctuationFromWords" & vbTab)
            If TextProcessing.bgRemovePunctuationFromWords Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("IgnoreWordsContainingURLs" & vbTab)
            If TextProcessing.bgIgnoreWordsContainingURLs Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("OnlyIndexWordsContainingASCIICharacters" & vbTab)
            If TextProcessing.bgOnlyIndexWordsContainingASCIICharacters Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("IndexWordsContainingNonUKASCIICharacters" & vbTab)
            If TextProcessing.bgIndexWordsContainingNonUKASCIICharacters Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            ' The key name is not the variable name. Both save and load use this spelling, so
            ' existing files stay readable.
            swOutput.Write("IncludeHashAtAtWordStart" & vbTab)
            If TextProcessing.bgIncludeAtAndHashAtWordStart Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("modBinaryFileSaveAndLoad.DEFAULT_SAVE_PAGE_SIZE" & vbTab)
            swOutput.WriteLine(Format(modBinaryFileSaveAndLoad.DEFAULT_SAVE_PAGE_SIZE))
            ' The loader treats a file without this line as unusable and deletes it.
            swOutput.WriteLine("LogIndex" & vbTab & Format(INDEX_LOG_MULTIPLIER))
            swOutput.WriteLine("SplitDataByMinutes" & vbTab & CStr(igSplitDataByMinutes))
            swOutput.Write("SplitDataByHour" & vbTab)
            If bgSplitDataByHour Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Write("UseRealSentimentAnalysis" & vbTab)
            If bgUseRealSentimentAnalysis Then swOutput.WriteLine("true") Else swOutput.WriteLine("false")
            swOutput.Close()
            Application.DoEvents()
        Catch ex As Exception
            MsgBox("Error - can't save index file " & sFileName & vbCrLf & ex.Message, , "SaveRSSIndexingOptionsFile")
            GoTo CleanupAndExit
        End Try
        Exit Sub

CleanupAndExit:
        Try
            If Not swOutput Is Nothing Then swOutput.Close()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Settings missing from the file keep their current values, except the two split settings,
    ''' which are reset first. bEurpoeanNonEnglish is only read when bUKEnglish is False.
    ''' </summary>
    Public Sub LoadRSSIndexingOptionsFile(Optional ByVal bUKEnglish As Boolean = True, Optional ByVal bEurpoeanNonEnglish As Boolean = Nothing)

        Dim iLoop As Integer = 0
        Dim sSettingName As String
        Dim sFileName As String
        Dim sInputLine As String
        Dim iTabLocation As Integer
        Dim sSetting As String
        Dim srInput As StreamReader

        sFileName = sgRSSDataFolder & sgActiveProject & "indexing options.txt"

        bgSplitDataByHour = False
        igSplitDataByMinutes = 0

        If File.Exists(sgRSSDataFolder & sgActiveProject & "indexing options.txt") Then

            Do
                Try
                    srInput = New StreamReader(sFileName)
                    Exit Do
                Catch ex As Exception

                    ' Yes retries. No returns with the settings as they stand, apart from the two
                    ' reset above. Cancel ends the program.
                    Select Case MsgBox("Can't open file" & vbCrLf & sFileName & vbCrLf & ex.Message & vbCrLf & "Try again? Click No to use default indexing options, Cancel to stop processing altogether.", MsgBoxStyle.YesNoCancel, "LoadRSSIndexingOptionsFile")
                        Case MsgBoxResult.No
                            Exit Sub
                        Case MsgBoxResult.Cancel
                            End
                    End Select
                End Try
            Loop

            sInputLine = srInput.ReadLine
            Do While Not sInputLine Is Nothing
                iTabLocation = InStr(sInputLine, vbTab)   ' Find the TAB character.
                If iTabLocation > 0 Then 'If it has not went past the end of the string without finding vbtab it returns 0. If it was one eg instr("abcde",""b)=2, the instr("abcde",vbtab)=0.
                    sSettingName = Left$(sInputLine, iTabLocation - 1)
                    sSetting = Mid$(sInputLine, iTabLocation + 1)
                    Select Case sSettingName
                        Case "SplitDataByHour"
                            If sSetting = "true" Then bgSplitDataByHour = True Else bgSplitDataByHour = False
                        Case "SplitDataByMinutes"
                            igSplitDataByMinutes = Val(sSetting)
                        Case "BasicStemmingNoPlurals"
                            If sSetting = "true" Then bgBasicStemmingNoPlurals = True Else bgBasicStemmingNoPlurals = False
                        Case "SplitWordsAtApostrophes"
                            If sSetting = "true" Then bgSplitWordsAtApostrophes = True Else bgSplitWordsAtApostrophes = False
                        Case "PorterWordStemming"
                            If sSetting = "true" Then bgPorterWordStemming = True Else bgPorterWordStemming = False
                        Case "IgnoreWordsContainingNumbers"
                            If sSetting = "true" Then bgIgnoreWordsContainingNumbers = True Else bgIgnoreWordsContainingNumbers = False
                        Case "IgnoreEscapedWords"
                            If sSetting = "true" Then bgIgnoreEscapedWords = True Else bgIgnoreEscapedWords = False
                        Case "RemovePunctuationFromWords"
                            If sSetting = "true" Then bgRemovePunctuationFromWords = True Else bgRemovePunctuationFromWords = False
                        Case "IgnoreWordsContainingURLs"
                            If sSetting = "true" Then bgIgnoreWordsContainingURLs = True Else bgIgnoreWordsContainingURLs = False
                        Case "OnlyIndexWordsContainingASCIICharacters"
                            If sSetting = "true" Then bgOnlyIndexWordsContainingASCIICharacters = True Else bgOnlyIndexWordsContainingASCIICharacters = False
                        Case "IncludeHashAtAtWordStart"
                            If sSetting = "true" Then bgIncludeAtAndHashAtWordStart = True Else bgIncludeAtAndHashAtWordStart = False
                        Case "IndexWordsContainingNonUKASCIICharacters"
                            If sSetting = "true" Then bgIndexWordsContainingNonUKASCIICharacters = True Else bgIndexWordsContainingNonUKASCIICharacters = False
                        Case "modBinaryFileSaveAndLoad.DEFAULT_SAVE_PAGE_SIZE"
                            ' A page size mismatch only warns, and loading continues.
                            If DEFAULT_SAVE_PAGE_SIZE <> Val(sSetting) Then MsgBox("System warning! This index will not work! It was created with a different page size to this version of Mozdeh! You will need to delete the index and rebuild it!")
                        Case "LogIndex"
                            iLoop = 1
                            INDEX_LOG_MULTIPLIER = Val(sSetting)
                            ' Val of a non-number is 0. Reading stops here, so later lines in the
                            ' file are not applied.
                            If INDEX_LOG_MULTIPLIER < 1 Then
                                MsgBox("Illegal log multiplier! Must be an integer >0")
                                srInput.Close()
                                Exit Sub
                            End If

                        Case "UseRealSentimentAnalysis"
                            If sSetting = "true" Then bgUseRealSentimentAnalysis = True Else bgUseRealSentimentAnalysis = False
                        ' This key is accepted and ignored.
                        Case "ProcessAtomFeeds"

                        ' An unknown key is reported, and reading continues.
                        Case Else
                            MsgBox("Error! Unknown indexing option " & sSettingName & " in " & sgRSSDataFolder & sgActiveProject & "indexing options.txt")
                    End Select
                End If
                sInputLine = srInput.ReadLine()
            Loop


            srInput.Close() ' Close the file.
            Application.DoEvents()

            ' Deleting the file makes the next load fall back to the defaults below and write a
            ' fresh file.
            If iLoop = 0 Then
                MsgBox("Fatal error (not log index)! This project needs to have its index deleted and be reindexed!")
                File.Delete(sgRSSDataFolder & sgActiveProject & "indexing options.txt")
            End If

        Else


            'Set to using standard word processing if file does not exist (old version which works but with no special word processing)
            'Or with a file created as default plus the NoPlurals word stemmer and no ASCII exclusions for Danish/Norwegian, and no stopword algorithm.

            If bUKEnglish Then
                ' One of three word-handling presets is chosen. The settings after it are shared.
                ' bgSplitWordsAtApostrophes and bgUseRealSentimentAnalysis keep their current
                ' values.
                TextProcessing.bgBasicStemmingNoPlurals = True
                TextProcessing.bgOnlyIndexWordsContainingASCIICharacters = True
                TextProcessing.bgIndexWordsContainingNonUKASCIICharacters = False
            ElseIf bEurpoeanNonEnglish Then
                TextProcessing.bgBasicStemmingNoPlurals = False
                TextProcessing.bgOnlyIndexWordsContainingASCIICharacters = True
                TextProcessing.bgIndexWordsContainingNonUKASCIICharacters = True
            Else
                'index everything
                TextProcessing.bgBasicStemmingNoPlurals = False
                TextProcessing.bgOnlyIndexWordsContainingASCIICharacters = False
                TextProcessing.bgIndexWordsContainingNonUKASCIICharacters = True
            End If

            TextProcessing.bgIncludeAtAndHashAtWordStart = True

            TextProcessing.bgRemovePunctuationFromWords = True

            TextProcessing.bgIgnoreWordsContainingNumbers = False
            TextProcessing.bgIgnoreEscapedWords = False


            TextProcessing.bgPorterWordStemming = False
            TextProcessing.bgIgnoreWordsContainingURLs = True


            ' The defaults are written out so later loads read them from the file.
            SaveRSSIndexingOptionsFile()

        End If
    End Sub
    ''' <summary>
    ''' sNewProjectNameWithSlash must end with a separator. "proj2\" creates the folder "proj2".
    ''' "rssindex.txt" must exist in the active project. Any failure ends the program.
    ''' </summary>
    Public Sub CreateNewBlankProjectFromExistingProject(ByRef sNewProjectNameWithSlash As String, Optional ByRef sTextForAboutFile As String = "")
        Try
            MkDir(sgRSSDataFolder & Left(sNewProjectNameWithSlash, Len(sNewProjectNameWithSlash) - 1))
            FileCopy(sgRSSDataFolder & sgActiveProject & "rssindex.txt", sgRSSDataFolder & sNewProjectNameWithSlash & "rssindex.txt")

            If File.Exists(sgRSSDataFolder & sgActiveProject & "about.txt") Then
                FileCopy(sgRSSDataFolder & sgActiveProject & "about.txt", sgRSSDataFolder & sNewProjectNameWithSlash & "about.txt")
            End If

            If File.Exists(sgRSSDataFolder & sgActiveProject & "indexing options.txt") Then
                FileCopy(sgRSSDataFolder & sgActiveProject & "indexing options.txt", sgRSSDataFolder & sNewProjectNameWithSlash & "indexing options.txt")
            End If

            If File.Exists(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt") Then
                FileCopy(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", sgRSSDataFolder & sNewProjectNameWithSlash & "Banned TimeSeries.txt")
            End If


            MkDir(sgRSSDataFolder & sNewProjectNameWithSlash & "time series plain text")

            If sTextForAboutFile <> "" Then
                ' Opened for appending, so the new text follows any copied about text.
                Dim sw As New StreamWriter(sgRSSDataFolder & sNewProjectNameWithSlash & "about.txt", True)
                sw.WriteLine(sTextForAboutFile)
                sw.Close()
                Application.DoEvents()
            End If
        Catch ex As Exception
            MsgBox("Fatal system error! Can't create new project!" & vbCrLf & ex.Message)
            End
        End Try
    End Sub
    ''' <summary>
    ''' This rewrites every "&lt;!--itemstart" line from day iLastCorrectDay + 1 onward with new
    ''' consecutive IDs. Other lines are copied unchanged.
    ''' </summary>
    Public Sub CorrectFeedNumbers(ByRef bUsePlainTextFolder As Boolean, Optional ByRef bAutomaticallyRenumberWholeProject As Boolean = Nothing, Optional ByRef iLastCorrectDay As Integer = Nothing)
        On Error GoTo ErrorHandler

        Dim iSpaceAfterOldIDLoc As Integer
        Dim iDay As Integer
        Dim sLine As String
        Dim sFilePath As String
        Dim swOutput As StreamWriter
        Dim srInput As StreamReader

        If bUsePlainTextFolder Then sFilePath = sgRSSDataFolder & sgActiveProject & "time series plain text\" Else sFilePath = sgRSSDataFolder & sgActiveProject & "time series\"


        'load file list and take all feeds up to the day before the current day as correct, assuming feeds are in correct time sequence order (except for feed missing/new additions).
        LoadTimeSeriesFileListIntoGlobalVariables(If(bUsePlainTextFolder, 0, -1))

        ' With bAutomaticallyRenumberWholeProject set, no prompt appears and iLastCorrectDay is
        ' used as given.
        If Not bAutomaticallyRenumberWholeProject Then
            If iLastCorrectDay = 0 Then
                ' Val of empty or non-numeric input is 0, so Cancel or a blank entry renumbers
                ' every day.
                iLastCorrectDay = CInt(Val(InputBox("Enter 0 to renumber all, otherwise the number of the last correctly numbered day, from 1 to" & Str(igOrderedTimeSeriesFileCount), "", "", -1, -1)))
                If iLastCorrectDay < 0 Then
                    MsgBox("Operation aborted as last correct day < 0")
                    Exit Sub
                End If
            End If
        End If


        If iLastCorrectDay > 0 Then
            SetMostRecentFeedItemID(iLastCorrectDay, If(bUsePlainTextFolder, 0, -1))
        Else
            igLastFeedItemIDUsed = 0
        End If
        ' Numbering continues from igLastFeedItemIDUsed, so every day after iLastCorrectDay is
        ' renumbered in file order with no gaps.
        For iDay = iLastCorrectDay + 1 To igOrderedTimeSeriesFileCount
            mdiMain.DefInstance.Text = Format(iDay) & "/" & Format(igOrderedTimeSeriesFileCount)
            Application.DoEvents()
            'read and rewrite file, renumbering feeds (taking care only to renumber item start items)
            Rename(sFilePath & sgOrderedTimeSeriesFileName(iDay) & ".xml", sFilePath & "temp")
            ' The day file is renamed to "temp" in the same folder before it is rewritten. A
            ' "temp" file left by an earlier failed run makes that Rename fail and sends control
            ' to ErrorHandler.
            srInput = New StreamReader(sFilePath & "temp")
            ' No byte order mark, as in MakeTagFreeFeedSeriesAndRemoveNonAscii.
            swOutput = New StreamWriter(sFilePath & sgOrderedTimeSeriesFileName(iDay) & ".xml", False, New System.Text.UTF8Encoding(False))
            sLine = srInput.ReadLine()

            Do Until sLine Is Nothing
                If InStr(sLine, "<!--itemstart ") > 0 Then

                    ' The marker "<!--itemstart " is 14 characters long, so the search starts at
                    ' character 15 and finds the space after the old number. This assumes the
                    ' marker starts the line.
                    iSpaceAfterOldIDLoc = InStr(15, sLine, " ")
                    If iSpaceAfterOldIDLoc < 1 Then
                        MsgBox("Error parsing stats in file" & sFilePath & sgOrderedTimeSeriesFileName(iDay) & ".xml at line " & vbCrLf & sLine & vbCrLf & "Continuing anyway")
                        iSpaceAfterOldIDLoc = Len(sLine) + 1
                    End If
                    igLastFeedItemIDUsed += 1
                    ' Str adds a leading space to a positive number, which puts back the separator
                    ' after "itemstart". For example, "<!--itemstart 57 rest" renumbered to 12
                    ' becomes "<!--itemstart 12 rest".
                    swOutput.WriteLine("<!--itemstart" & Str(igLastFeedItemIDUsed) & Mid(sLine, iSpaceAfterOldIDLoc))
                Else
                    swOutput.WriteLine(sLine)
                End If
                sLine = srInput.ReadLine()
            Loop

            swOutput.Close()
            srInput.Close()
            Kill(sFilePath & "temp")
            Application.DoEvents()
        Next

        'ensure itemtofeed list is removed
        If File.Exists(sgRSSDataFolder & sgActiveProject & "TimeSeries.txt") Then File.Delete(sgRSSDataFolder & sgActiveProject & "TimeSeries.txt")

        Exit Sub
ErrorHandler:
        CloseQuietly(swOutput)
        CloseQuietly(srInput)
        MsgBox("CorrectFeedNumbers file error! Probably a temp file found in " & sgTimeSeriesDirectory & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    Private Sub CloseQuietly(ByVal oStream As IDisposable)
        Try
            If oStream IsNot Nothing Then oStream.Dispose()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The binary file is one Integer with the item count, a 0 for element 0, then one count per
    ''' item. 3 items with 5, 0 and 7 words give 3, 0, 5, 0, 7, which is 20 bytes. The text file has
    ''' one count per line.
    ''' </summary>
    Public Sub CountWordsPerItem(ByRef sFileNameToSave As String, ByRef frmHostForm As System.Windows.Forms.Form)

        'count how many words each item (feed) has. This isn't related to a vocabulary as an individual item might use a word once, so is not related to DF or TF
        ' You need this number so that if a search is selective at item level e.g. 90% of items have word x up to intNoOfItemsToConsider() occurrences of word x do you have to consider an item IF all matches were due
        'to the same word then do you have to consider the item at all? y items have z words (out of the a-z vocabulary) or less, so no gt23 word always matches with a bt10 word.

        Dim i, j As Integer
        Dim iItemWordArray() As Integer
        Dim iItemWordArrayMax As Integer

        On Error GoTo ErrorHandler
        'open two files one for binary output, one for text output to check it is working.

        'format of binary file is intNoOfItemsIt
        'format of text file is FeedID instance, tab, NoOfWordsInFeedID on each line but NO LONGER, but column 0 for skipped ID's.
        FileOpen(2, sFileNameToSave & ".dat", OpenMode.Binary, OpenAccess.Write)
        ' Record -1 writes at the current position, so the values follow each other in order.
        FilePut(2, igLastFeedItemIDUsed, -1)
        FilePut(2, 0, -1)

        FileOpen(3, sFileNameToSave & ".txt", OpenMode.Output)

        For i = 1 To igLastFeedItemIDUsed
            ' j is reset for every item, so an item that loads nothing records 0.
            j = 0 'All feed instances are complete binary item feeds, so no skip paramater will ever be set.
            LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iItemWordArray, j, iItemWordArrayMax, 3, i, 0, 0, False, False)
            FilePut(2, j, -1)
            PrintLine(3, Format(j))

            If i Mod 1000 = 0 Then
                frmHostForm.Text = Format(i) & "/" & Format(igLastFeedItemIDUsed) & " counting words per item"
                Application.DoEvents()
            End If
        Next

        FileClose(2, 3)
        Exit Sub
ErrorHandler:
        FileClose(2, 3)
        MsgBox("Error saving file - do you have permission to save the file to the directory chosen?" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' The stored count must equal iArraySize, or nothing is loaded.
    ''' </summary>
    Public Sub LoadCountOfWordsPerItem(ByRef sFileNameToLoad As String, ByRef iItemWordCount() As Integer, ByRef iArraySize As Integer)


        Dim iAllocatedArraySize As Integer


        If Not File.Exists(sFileNameToLoad) Then
            MsgBox("Error, file does not exist! " & sFileNameToLoad)
        Else
            FileOpen(1, sFileNameToLoad, OpenMode.Binary, OpenAccess.Read)
            FileGet(1, iAllocatedArraySize, -1)
            If iAllocatedArraySize <> iArraySize Then
                MsgBox("LoadCountOfWordsPerItem Error! Saved array size <> current item count!" & Str(iAllocatedArraySize) & " <>" & Str(iArraySize))
                FileClose(1)
                Exit Sub
            End If

            ReDim iItemWordCount(iAllocatedArraySize)
            ' For a fixed-size array, FileGet reads UBound + 1 Integers, so element 0 gets the
            ' stored 0 and element i gets item i's count.
            FileGet(1, iItemWordCount)
            FileClose(1)

            Application.DoEvents()

        End If
    End Sub


End Module
