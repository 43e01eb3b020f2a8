Module modWholeBlogProcesses

    ''' <summary>
    ''' Separator written before each heading and between joined items of one feed, and carried into
    ''' the whole-feed files. At 7 characters it never passes the longer-than-14 heading test.
    ''' </summary>
    Public Const ITEM_END_STRING As String = "itemend"

    'Description: Processes each feed (typically a blog) at a time reconstructing its feed items in date order.
    'While the time series records for individual feeds, for optimal reading-writing performance one is viewed
    'as different times sections per file. In fact each time section represents a day, and the information
    'represented on that day within each blog can be considered as a form of microblog - all the entries that
    'the blogger wished to publish on that day. A whole "blog", including all of its items, can be extracted
    'by reading the microblogs day by day and can be looked at as a unit which represents a series of topics
    'that the blogger considered sufficiently interesting over a period of time, it is therefore suitable for
    'categorisation and holds far more information about the author's interest of the time than a single entry.
    Sub ConvertAllNewIndividualFeedsToAggregatedDailyFeeds()

        Dim iIndex As Integer
        Dim iFeedID As Integer
        Dim sActiveWholeFeedFolder As String
        Dim iLastwholeFeedID As Integer 'this is the ID of the feed in the complete blog, not the individual feed

        ' Drops the project folder's trailing separator before appending, e.g. "Blogs\" becomes
        ' "Blogs.Whole Feeds\". sgActiveProject must therefore end in a backslash.
        sActiveWholeFeedFolder = Left(sgActiveProject, Len(sgActiveProject) - 1) & ".Whole Feeds\"
        If System.IO.Directory.Exists(sgRSSDataFolder & sActiveWholeFeedFolder) Then
            ' Any answer but Yes, including No, leaves the existing project untouched.
            If MsgBox("The project " & sActiveWholeFeedFolder & " already exists! Do you wish me to update it with new feed data since it was last created?", vbYesNoCancel) <> vbYes Then Exit Sub
        Else
            System.IO.Directory.CreateDirectory(sgRSSDataFolder & Left(sActiveWholeFeedFolder, Len(sActiveWholeFeedFolder) - 1))
            ' rssindex.txt is copied unconditionally, so it must exist in the source project. The
            ' other two files are copied only if present.
            FileCopy(sgRSSDataFolder & sgActiveProject & "rssindex.txt", sgRSSDataFolder & sActiveWholeFeedFolder & "rssindex.txt")
            If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "indexing options.txt") Then FileCopy(sgRSSDataFolder & sgActiveProject & "indexing options.txt", sgRSSDataFolder & sActiveWholeFeedFolder & "indexing options.txt")
            If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt") Then FileCopy(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", sgRSSDataFolder & sActiveWholeFeedFolder & "Banned TimeSeries.txt")
            System.IO.Directory.CreateDirectory(sgRSSDataFolder & sActiveWholeFeedFolder & "time series plain text")
        End If

        Dim sFullDayFeedsFileNames() As String
        Dim sWholeFeedsFileNames() As String
        Dim dWholeFeedsModified() As Double
        Dim iLastFeedIndexAnalysedBefore As Integer
        Dim dFullDayFeedsModified() As Double
        Dim iLastFeedIndexAnalysed As Integer

        'Name the time series in order, removing all tags etc. from the blog dayfiles too
        Call MakeTagFreeFeedSeriesAndRemoveNonAscii(sgRSSDataFolder & sgActiveProject & "\time series\", sgRSSDataFolder & sgActiveProject & "time series plain text\", 0)
        Call LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sgActiveProject & "time series plain text\", sFullDayFeedsFileNames, dFullDayFeedsModified, iLastFeedIndexAnalysed)
        Call LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sActiveWholeFeedFolder & "time series plain text\", sWholeFeedsFileNames, dWholeFeedsModified, iLastFeedIndexAnalysedBefore)

        'Check that the two sets of time series are in step

        If iLastFeedIndexAnalysedBefore > 0 Then

            If MsgBox("Some blog feeds have already been processed! Do you wish to redo the last one? Click 'yes' if you think the last one was incomplete, e.g. because the indexing program crashed", vbYesNo) = vbYes Then
                ' Deleting the last whole-feed file and stepping the count back makes the loop
                ' below rebuild that day.
                System.IO.File.Delete(sgRSSDataFolder & sActiveWholeFeedFolder & "time series plain text\" & sWholeFeedsFileNames(iLastFeedIndexAnalysedBefore) & ".xml")
                iLastFeedIndexAnalysedBefore = iLastFeedIndexAnalysedBefore - 1
            End If

            ' Seeds the running record ID with the last ID in the previous whole-feed file, where
            ' the records are written, so new records continue from it.
            iLastwholeFeedID = i_GetLastFeedIDInTimeSeriesFile(sgRSSDataFolder & sActiveWholeFeedFolder & "time series plain text\" & sWholeFeedsFileNames(iLastFeedIndexAnalysedBefore) & ".xml")

            ' Position-by-position check that the first iLastFeedIndexAnalysedBefore source days
            ' are the days already converted. Otherwise new days would be appended out of step.
            For iIndex = 1 To iLastFeedIndexAnalysedBefore
                If sFullDayFeedsFileNames(iIndex) <> sWholeFeedsFileNames(iIndex) Then
                    If MsgBox("The list of whole blog feeds does not match the list of raw data feeds!" & vbCrLf & sFullDayFeedsFileNames(iIndex) & " <> " & sWholeFeedsFileNames(iIndex) & vbCrLf & "Do you wish to continue anyway?", vbYesNoCancel) <> vbYes Then Exit Sub
                End If
            Next iIndex
        End If

        If iLastFeedIndexAnalysedBefore >= iLastFeedIndexAnalysed Then Exit Sub 'all fully analysed

        If iLastFeedIndexAnalysedBefore > 0 Then
            FileOpen(1, sgRSSDataFolder & sActiveWholeFeedFolder & "about.txt", OpenMode.Append)
            PrintLine(1, "Updated [" & sActiveWholeFeedFolder & "] from [" & sgActiveProject & "] by adding time series [" & sFullDayFeedsFileNames(iLastFeedIndexAnalysedBefore + 1) & "] to [" & sFullDayFeedsFileNames(iLastFeedIndexAnalysed) & "] on " & Format(Now, "long date"))
            FileClose(1)
        Else
            FileOpen(1, sgRSSDataFolder & sActiveWholeFeedFolder & "about.txt", OpenMode.Output)
            PrintLine(1, "Made [" & s_Chop(sActiveWholeFeedFolder) & "] from [" & s_Chop(sgActiveProject) & "] by adding time series [" & sFullDayFeedsFileNames(iLastFeedIndexAnalysedBefore + 1) & "] to [" & sFullDayFeedsFileNames(iLastFeedIndexAnalysed) & "] on " & Format(Now, "long date"))
            FileClose(1)
        End If

        'We now know which whole blog feeds need to be analysed

        For iFeedID = (iLastFeedIndexAnalysedBefore + 1) To iLastFeedIndexAnalysed
            ' Share of days done before this one. With 10 done and 20 in total, day 11 shows 0.0%
            ' and day 20 shows 90.0%.
            mdiMain.DefInstance.Text = Format((iFeedID - iLastFeedIndexAnalysedBefore - 1) / (iLastFeedIndexAnalysed - iLastFeedIndexAnalysedBefore), "#0.0%") & " " & sFullDayFeedsFileNames(iFeedID)
            System.Windows.Forms.Application.DoEvents()

            ' iLastwholeFeedID is passed ByRef and advanced for each whole-feed record, so IDs
            ' stay consecutive across day files.
            Call ConvertItemsToAggregatedDailyFeeds(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sFullDayFeedsFileNames(iFeedID) & ".xml", sgRSSDataFolder & sActiveWholeFeedFolder & "time series plain text\" & sFullDayFeedsFileNames(iFeedID) & ".xml", iLastwholeFeedID)
        Next iFeedID

    End Sub

    ''' <summary>Extracts each individual feed item from a big file (presumed already ordered), reorders them into chunks in another bunch of temp files for each blog, then reorders it all back into one big file. This means that each chunk can be de-mangled without having to load the file into memory and that while it still will not all be in memory at once it will be sequential reads and writes on each blog. The indexes are not changed because each blog will only be temporarily created. (It's faster to make the files sequentially from big file depending on the blog ID, but they are not so easy to make in RAM)</summary>
    Sub ConvertItemsToAggregatedDailyFeeds(ByRef sSourceFileName As String, ByRef sTargetFileName As String, ByRef iLastWholeFeedIDPrinted As Integer)

        On Error GoTo LocalErr

        Dim sLine As String
        Dim iIndex As Integer
        Dim dDate As Date
        Dim sAllDayDescription As String
        Dim lFeedID As Integer
        Dim iItemIDOnDay As Integer
        Dim iTempFileID As Integer
        Dim iHeadingTempFileID As Integer
        Dim lLastFeedIDFound As Integer
        Dim iItemsInTempFile(11) As Integer
        Dim iWholeFeedID() As Integer
        Dim iTotalItemsPrinted As Integer
        Dim iPrintingItem As Integer
        Dim sReprintTitle() As String

        Dim b_ItemIsSpam As Boolean
        Dim sSpamText As String

        lLastFeedIDFound = -1

        ReDim iWholeFeedID(igFeedCount)

        FileOpen(1, sSourceFileName, OpenMode.Input)

        'Empty the gigantic temp file for import into 10 chunks
        For iIndex = 2 To 11
            ' Handles 2 to 11 are the ten bucket files and handle 1 stays on the source. Output
            ' mode overwrites leftovers from an interrupted run.
            FileOpen(iIndex, sTargetFileName & ".temp" & Format(iIndex) & ".xml", OpenMode.Output)
        Next iIndex

        iTempFileID = 0

        Do Until EOF(1)

            sLine = LineInput(1)

            ' The heading marker is 14 characters long, so only longer lines can be headings.
            ' Itemend lines and short body lines go straight to the current bucket.
            If Len(sLine) > 14 Then
                If Left(sLine, 14) = "<!--itemstart " Then
                    b_ItemIsSpam = False
                    sSpamText = ""

                    Call ExtractDataFromFeedItemHeading(sLine, dDate, iItemIDOnDay, lFeedID, iHeadingTempFileID, b_ItemIsSpam, sAllDayDescription, sSpamText)


                    ' Only a change from the previous heading starts a new record. Further items
                    ' of the same feed that follow directly lose their own heading and are joined
                    ' to the current record after an itemend line.
                    If lLastFeedIDFound <> lFeedID Then

                        ' Sorts feed IDs 1..igFeedCount into bucket files 2 to 11. VB evaluates *
                        ' before \ and \ before +. With 1000 feeds, feed 1 gives 2 + 0 \ 1000 = 2
                        ' and feed 1000 gives 2 + 9990 \ 1000 = 11. A feed always lands in the
                        ' same bucket, so its run count and its buffer stay within one temp file.
                        iTempFileID = 2 + 10 * (lFeedID - 1) \ igFeedCount
                        iItemsInTempFile(iTempFileID) = iItemsInTempFile(iTempFileID) + 1 'We already use the feed list to convert feed IDs to 1 to g_RSSfeedCount, we now convert item IDs to 1 to lItemCount, to do both at once would has equated to a single very large array
                        ' Holds the run number of this feed's latest run within its bucket, so if
                        ' a feed appears in several separate runs the value points at the last
                        ' one. For example, feeds 5, 7, 5 in one bucket give runs 1, 2, 3 and
                        ' iWholeFeedID(5) = 3.
                        iWholeFeedID(lFeedID) = iItemsInTempFile(iTempFileID)
                        lLastFeedIDFound = lFeedID

                        PrintLine(iTempFileID, ITEM_END_STRING)
                        PrintLine(iTempFileID, sLine)
                    Else
                        PrintLine(iTempFileID, ITEM_END_STRING)
                    End If
                Else
                    ' iTempFileID stays 0 until the first heading, so lines before it are only
                    ' reported in the title bar, not written.
                    If iTempFileID > 1 And iTempFileID <= 11 Then
                        PrintLine(iTempFileID, sLine)
                    Else
                        mdiMain.DefInstance.Text = "Error ConvertDailyFeedsToWholeBlogFeeds, iTempfile=" & Str(iTempFileID)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            Else

                If iTempFileID > 1 And iTempFileID <= 11 Then
                    PrintLine(iTempFileID, sLine)
                Else
                    mdiMain.DefInstance.Text = "Error ConvertDailyFeedsToWholeBlogFeeds, iTempfile=" & Str(iTempFileID)
                    System.Windows.Forms.Application.DoEvents()
                End If

            End If
        Loop

        For iIndex = 1 To 11
            FileClose(iIndex)
        Next iIndex

        'Now read from the 10 temp files into the target file
        FileOpen(1, sTargetFileName, OpenMode.Output)

        ' One buffer per feed ID, emptied once printed. A feed lives in only one bucket, so the
        ' buffers need no reset between buckets.
        ReDim sReprintTitle(igFeedCount)

        For iIndex = 2 To 11

            iTotalItemsPrinted = 0

            FileOpen(iIndex, sTargetFileName & ".temp" & Format(iIndex) & ".xml", OpenMode.Input)

            Do While Not EOF(iIndex)

                sLine = LineInput(iIndex)

                If Len(sLine) > 14 Then
                    If Left(sLine, 14) = "<!--itemstart " Then
                        b_ItemIsSpam = False
                        sSpamText = ""

                        Call ExtractDataFromFeedItemHeading(sLine, dDate, iItemIDOnDay, lFeedID, iHeadingTempFileID, b_ItemIsSpam, sAllDayDescription, sSpamText)

                        iTotalItemsPrinted = iTotalItemsPrinted + 1

                        ' Only the feed's last run gets a heading. Earlier runs were buffered in
                        ' sReprintTitle and are printed straight after it, so all of a feed's text
                        ' for the day ends up in one record with the next consecutive ID.
                        If iWholeFeedID(lFeedID) = iTotalItemsPrinted Then
                            ' iLastWholeFeedIDPrinted is ByRef, so the numbering carries on from
                            ' one day file to the next.
                            iLastWholeFeedIDPrinted = iLastWholeFeedIDPrinted + 1
                            PrintLine(1, s_MakeFeedItemHeading(dDate, iLastWholeFeedIDPrinted, lFeedID, iHeadingTempFileID, sAllDayDescription, ""))

                            ' Print, not PrintLine, because every buffered line already ends in
                            ' vbCrLf.
                            Print(1, sReprintTitle(lFeedID))

                            sReprintTitle(lFeedID) = ""
                            iPrintingItem = -1
                        Else
                            iPrintingItem = 0
                        End If
                    Else
                        ' iPrintingItem is -1 while the current run is written out and 0 while it
                        ' is held back for the feed's later heading.
                        If iPrintingItem Then
                            PrintLine(1, sLine)
                        Else
                            sReprintTitle(lFeedID) = sReprintTitle(lFeedID) & sLine & vbCrLf
                        End If
                    End If
                Else
                    If iPrintingItem Then
                        PrintLine(1, sLine)
                    Else
                        sReprintTitle(lFeedID) = sReprintTitle(lFeedID) & sLine & vbCrLf
                    End If
                End If
            Loop

            FileClose(iIndex)
            System.IO.File.Delete(sTargetFileName & ".temp" & Format(iIndex) & ".xml")
        Next iIndex

        FileClose(1)

        Exit Sub

LocalErr:
        MsgBox("Error in ConvertDailyFeedsToWholeBlogFeeds " & Err.Description & vbCrLf & sLine)

        ' Resume Next continues at the statement after the failing one, so a bad line is reported
        ' with its text and the day file carries on.
        Resume Next

    End Sub


    Private Function i_GetLastFeedIDInTimeSeriesFile(ByRef sTimeSeriesFileName As String) As Integer

        Dim sLine As String
        Dim lFeedIDFound As Integer
        Dim lPreviousFeedIDFound As Integer
        Dim iFirstNonOrderedItemFound As Integer

        If Dir(sTimeSeriesFileName) = "" Then Return (0)

        FileOpen(1, sTimeSeriesFileName, OpenMode.Input)
        Do Until EOF(1)
            sLine = LineInput(1)
            If InStr(sLine, "<!--itemstart ") > 0 Then
                Dim lOffset As Integer

                ' Reads the number after the 14-character marker. In "<!--itemstart 123 ..." the
                ' next space is at 18, so Mid(sLine, 15, 3) gives "123".
                lOffset = InStr(16, sLine, " ")
                lFeedIDFound = Val(Mid(sLine, 15, lOffset - 15))

                ' A zero ID stops the whole program with End, not just this function.
                If lFeedIDFound = 0 Then
                    MsgBox("i_GetLastFeedIDInFile: Feed item ID error! Zero ID at:" & vbCrLf & sLine & vbCrLf & "in " & sTimeSeriesFileName)
                    End
                End If
                ' lPreviousFeedIDFound is 0 until the first heading, so the gap check starts at
                ' the second one. A gap is only shown in the title bar, and only once per file.
                If lPreviousFeedIDFound Then
                    If lPreviousFeedIDFound + 1 <> lFeedIDFound Then
                        If Not iFirstNonOrderedItemFound Then mdiMain.DefInstance.Text = "Feed item IDs non-consecutive in " & sTimeSeriesFileName
                        iFirstNonOrderedItemFound = -1
                    End If
                End If
                lPreviousFeedIDFound = lFeedIDFound
            End If
        Loop
        FileClose(1)
        ' Returns the last ID read, not the largest; 0 if the file has no headings.
        Return (lFeedIDFound)

    End Function

    ''' <summary>Counts the items of each feed on each day of the time series and saves four tab-separated files:
    ''' sOutputFileName.daily feed totals.txt lists the number of items of each feed on each day.
    ''' sOutputFileName.overall feed totals.txt lists the total number of items of each feed.
    ''' sOutputFileName.items per day.txt lists the total number of items on each day.
    ''' sOutputFileName.active feeds per day.txt lists the number of feeds with at least one item on each day.</summary>
    Sub GenerateItemsPerDayStatisticsForFeeds(ByRef sOutputFileName As String, ByVal iNumberOfMostRecentFilesToIgnore As Integer)

        mdiMain.DefInstance.Text = "Initialising..."
        System.Windows.Forms.Application.DoEvents()

        Dim iTempFileID As Integer
        Dim lFeedID As Integer
        Dim sLine As String
        Dim lFeedItemID As Integer
        Dim sAllDayDescription As String
        Dim dDate As Date
        Dim iFileIndex As Integer

        Dim lTotalItemsForDay As Integer
        Dim lActiveFeedsForDay As Integer

        Dim lActiveFeedsTotal As Integer

        Dim sFileList() As String

        Dim iFileCount As Integer
        Dim aTimeSeriesFileDate() As Double
        Dim iItemSeries(,) As Integer

        Dim e As Exception

        Dim b_ItemIsSpam As Boolean
        Dim sSpamText As String


        'Name the time series in order, removing all tags etc. from the blog dayfiles too
        Call MakeTagFreeFeedSeriesAndRemoveNonAscii(sgRSSDataFolder & sgActiveProject & "\time series\", sgRSSDataFolder & sgActiveProject & "time series plain text\", iNumberOfMostRecentFilesToIgnore)
        Call LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sgActiveProject & "time series plain text\", sFileList, aTimeSeriesFileDate, iFileCount)

        Try
            ' Rows are feed IDs and columns are day files, both counted from 1, so row and column
            ' 0 stay unused.
            ReDim iItemSeries(igFeedCount, iFileCount)
        Catch e
            MsgBox("Sorry, not enough memory to calculate these statistics! About " & Format(igFeedCount * iFileCount, "") & " bytes needed")
            Exit Sub
        End Try

        'For each file
        For iFileIndex = 1 To iFileCount
            mdiMain.DefInstance.Text = Format(iFileIndex, "") & "/" & Format(iFileCount, "")
            System.Windows.Forms.Application.DoEvents()

            FileOpen(1, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sFileList(iFileIndex) & ".xml", OpenMode.Input)

            'For each line in the file - do day by day tallies with an array of feeds vs. number of items, then sum for each feed and produce daily summaries
            Do While Not EOF(1)

                sLine = LineInput(1)


                If Len(sLine) > 14 Then

                    'If the very beginning of the line contains the unique feed item identifier, then
                    If Left(sLine, 14) = "<!--itemstart " Then

                        b_ItemIsSpam = False
                        sSpamText = ""

                        Call ExtractDataFromFeedItemHeading(sLine, dDate, lFeedItemID, lFeedID, iTempFileID, b_ItemIsSpam, sAllDayDescription, sSpamText)

                        ' The spam flag from ExtractDataFromFeedItemHeading is not consulted, so
                        ' every item is counted.
                        iItemSeries(lFeedID, iFileIndex) = iItemSeries(lFeedID, iFileIndex) + 1

                    End If

                End If
            Loop
            FileClose(1)
        Next iFileIndex

        FileOpen(2, sOutputFileName & ".daily feed totals.txt", OpenMode.Output)
        Print(2, "Feed" & vbTab & "FeedURL" & vbTab & "FeedName" & vbTab)
        For iFileIndex = 1 To iFileCount - 1
            Print(2, sFileList(iFileIndex) & vbTab)
        Next iFileIndex
        ' The last column uses PrintLine so the row ends without a trailing tab; the data rows
        ' below do the same.
        PrintLine(2, sFileList(iFileCount))

        FileOpen(3, sOutputFileName & ".overall feed totals.txt", OpenMode.Output)
        PrintLine(3, "Feed" & vbTab & "FeedURL" & vbTab & "FeedName" & vbTab & "TotalItems")

        For lFeedID = 1 To igFeedCount

            lActiveFeedsForDay = 0

            Print(2, Format(lFeedID, "") & vbTab & sgFeedURL(lFeedID) & vbTab & sgFeedName(lFeedID) & vbTab)

            For iFileIndex = 1 To iFileCount - 1
                Print(2, Format(iItemSeries(lFeedID, iFileIndex), "") & vbTab)
                ' Here lActiveFeedsForDay sums one feed's items over all days and is written out
                ' as TotalItems.
                lActiveFeedsForDay = lActiveFeedsForDay + iItemSeries(lFeedID, iFileIndex)
            Next iFileIndex
            PrintLine(2, Format(iItemSeries(lFeedID, iFileCount), ""))
            ' The last day is printed on its own above, and counts towards the total too.
            lActiveFeedsForDay = lActiveFeedsForDay + iItemSeries(lFeedID, iFileCount)

            PrintLine(3, Format(lFeedID, "") & vbTab & sgFeedURL(lFeedID) & vbTab & sgFeedName(lFeedID) & vbTab & Format(lActiveFeedsForDay, ""))
        Next lFeedID
        FileClose(2, 3)

        FileOpen(4, sOutputFileName & ".items per day.txt", OpenMode.Output)
        PrintLine(4, "Total Items" & vbTab & "Day")
        FileOpen(5, sOutputFileName & ".active feeds per day.txt", OpenMode.Output)
        PrintLine(5, "Active Feeds" & vbTab & "Day")

        lActiveFeedsForDay = 0
        For iFileIndex = 1 To iFileCount

            lTotalItemsForDay = 0
            lActiveFeedsTotal = 0

            For lFeedID = 1 To igFeedCount
                ' A feed counts as active on a day when it has at least one item in that day file.
                If iItemSeries(lFeedID, iFileIndex) > 0 Then

                    lTotalItemsForDay = lTotalItemsForDay + iItemSeries(lFeedID, iFileIndex)
                    lActiveFeedsTotal = lActiveFeedsTotal + 1

                End If
            Next lFeedID

            PrintLine(4, Format(lTotalItemsForDay, "") & vbTab & sFileList(iFileIndex))
            PrintLine(5, Format(lActiveFeedsTotal, "") & vbTab & sFileList(iFileIndex))
        Next iFileIndex

        FileClose(4, 5)

        mdiMain.DefInstance.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name

    End Sub

    ''' <summary>Creates a new project that holds only the items of the feeds listed in sNumberListFileName (or, if iIgnoreSelectedFeeds is set, of the feeds not listed). If iConsolidateFeedIDsAndItemIDs is set, the feed IDs and item IDs are renumbered consecutively.</summary>
    Sub CreateNewProjectFromSelectedFeeds(ByRef sNumberListFileName As String, ByRef iIgnoreSelectedFeeds As Integer, Optional ByRef iConsolidateFeedIDsAndItemIDs As Integer = 0, Optional ByRef sNewFolderName As String = "")

        mdiMain.DefInstance.Text = "Initialising..."
        System.Windows.Forms.Application.DoEvents()

        Dim iFileID As Integer
        Dim sActiveTimeSeries() As String
        Dim fActiveDates() As Double

        Dim sNewProjectFolder As String
        Dim iTotalFiles As Integer

        Dim lFeedID As Integer
        Dim sLine As String
        Dim lFeedItemID As Integer
        Dim sAllDayDescription As String
        Dim dDate As Date
        Dim iIndex As Integer
        Dim sNewFileName As String
        Dim lNewFeedItemID As Integer
        Dim bFileOpen As Integer
        Dim iTempFileID As Integer
        Dim lOffset As Integer

        Dim lNewFeedID() As Integer

        Dim sxFileIndexSaved As Integer

        Dim b_ItemIsSpam As Boolean
        Dim sSpamText As String

        'Name the time series in order, removing all tags etc. from the blog dayfiles too
        Call MakeTagFreeFeedSeriesAndRemoveNonAscii(sgRSSDataFolder & sgActiveProject & "\time series\", sgRSSDataFolder & sgActiveProject & "time series plain text\", 0)
        Call LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sgActiveProject & "time series plain text\", sActiveTimeSeries, fActiveDates, iTotalFiles)

        ReDim lNewFeedID(igFeedCount)
        ' lNewFeedID maps each old feed ID to its new consecutive ID, or to 0 when the feed is
        ' left out.
        ReadAndNumberListOfIntegersOnePerLine(sNumberListFileName, lNewFeedID, igFeedCount, iIgnoreSelectedFeeds)

        ' Tries folder names 1 to 1000 and takes the first that does not exist. With
        ' sNewFolderName set, every try uses that name.
        For iIndex = 1 To 1000
            If sNewFolderName <> "" Then
                sNewProjectFolder = sNewFolderName
            Else
                sNewProjectFolder = Format(iIndex, "")
            End If

            If Dir(sgRSSDataFolder & sNewProjectFolder, vbDirectory) = "" Then

                sNewProjectFolder = sNewProjectFolder & "\"
                Call CreateNewBlankProjectFromExistingProject(sNewProjectFolder, "Restricted feed list, feed list in " & sNumberListFileName)

                If iConsolidateFeedIDsAndItemIDs Then

                    ' Renumbering happens only when consolidating; otherwise the headings below
                    ' keep their old feed and item IDs, and the index keeps them too.
                    Rename(sgRSSDataFolder & sNewProjectFolder & "rssindex.txt", sgRSSDataFolder & sNewProjectFolder & "rssindex.temp")
                    FileOpen(1, sgRSSDataFolder & sNewProjectFolder & "rssindex.temp", OpenMode.Input)
                    'careful here to import into a project with extra line breaks only between feeds, that way importing files here is not so difficult (if it is tagged out the delimiters each side should be enough to detect the feed start and stop)
                    FileOpen(2, sgRSSDataFolder & sNewProjectFolder & "rssindex.txt", OpenMode.Output)
                    Do Until EOF(1)
                        sLine = LineInput(1)

                        ' Rewrites each "ID<tab>rest" line with the new ID, e.g. "17<tab>..." with
                        ' lNewFeedID(17) = 3 becomes "3<tab>...". Lines for dropped feeds and
                        ' lines without a tab are not copied.
                        lOffset = InStr(sLine, vbTab)
                        If lOffset > 0 Then
                            lFeedID = Val(Left(sLine, lOffset - 1))
                            If lNewFeedID(lFeedID) > 0 Then
                                PrintLine(2, Format(lNewFeedID(lFeedID), "") & Mid(sLine, lOffset))
                            End If
                        End If
                    Loop
                    FileClose(1, 2)

                    Kill(sgRSSDataFolder & sNewProjectFolder & "rssindex.temp")
                End If

                Exit For
            End If
        Next iIndex

        If iIndex > 1000 Then
            MsgBox("Fatal error! Can't create a new project folder!")
            Exit Sub
        End If


        For iFileID = 1 To iTotalFiles

            mdiMain.DefInstance.Text = Format(iFileID, "") & "/" & Format(iTotalFiles, "")
            System.Windows.Forms.Application.DoEvents()

            FileOpen(1, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sActiveTimeSeries(iFileID) & ".xml", OpenMode.Input)

            sNewFileName = sgRSSDataFolder & sNewProjectFolder & "time series plain text\" & sActiveTimeSeries(iFileID) & ".xml"

            ' Reset for each day file, so lines before its first heading are skipped. Body lines
            ' follow the decision made at the last heading.
            sxFileIndexSaved = 0
            bFileOpen = 0


            Do While Not EOF(1)

                sLine = LineInput(1)

                If Len(sLine) > 14 Then

                    'If the very beginning of the line contains the unique feed item identifier, then
                    If Left(sLine, 14) = "<!--itemstart " Then
                        b_ItemIsSpam = False
                        sSpamText = ""

                        Call ExtractDataFromFeedItemHeading(sLine, dDate, lFeedItemID, lFeedID, iTempFileID, b_ItemIsSpam, sAllDayDescription, sSpamText)

                        sxFileIndexSaved = lNewFeedID(lFeedID)

                        If iConsolidateFeedIDsAndItemIDs And sxFileIndexSaved > 0 Then
                            ' lNewFeedItemID is never reset, so new item IDs of the kept items
                            ' run on from one day file to the next in date-list order.
                            ' sSpamText holds the heading's own date text, so the time of day is kept.
                            lNewFeedItemID = lNewFeedItemID + 1
                            sLine = s_MakeFeedItemHeading(dDate, lNewFeedItemID, lNewFeedID(lFeedID), iTempFileID, sAllDayDescription, sSpamText)
                        End If

                    End If
                End If

                If sxFileIndexSaved > 0 Then
                    ' The output file is created only at the first kept line, so a day with no
                    ' kept items gets no file in the new project.
                    If Not bFileOpen Then
                        FileOpen(2, sNewFileName, OpenMode.Output)
                        bFileOpen = -1
                    End If

                    PrintLine(2, sLine)

                End If

            Loop

            FileClose(1)

            If bFileOpen Then
                FileClose(2)
                bFileOpen = 0
            End If
        Next iFileID

    End Sub

    Sub SaveFileOFEmptyOrOldFeeds(ByRef sOutputFileName As String, ByRef iDays As Integer, Optional ByRef iRecordActiveFeedsInstead As Integer = 0)

        Dim sFileList() As String
        Dim sLine As String
        Dim dFileDate() As Double
        Dim iTotalFiles As Integer

        Dim lFeedID As Integer
        Dim lFeedItemID As Integer
        Dim iTempFileID As Integer
        Dim sAllDayDescription As String
        Dim dDate As Date

        Dim alActiveFeeds() As Integer
        Dim mTotalFiles As Integer

        Dim iFileIndex As Integer

        Call MakeTagFreeFeedSeriesAndRemoveNonAscii(sgRSSDataFolder & sgActiveProject & "\time series\", sgRSSDataFolder & sgActiveProject & "time series plain text\", 0)

        'Name the time series in order
        Call LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sgActiveProject & "time series plain text\", sFileList, dFileDate, iTotalFiles)

        ReDim alActiveFeeds(igFeedCount)

        For mTotalFiles = 1 To iTotalFiles

            mdiMain.DefInstance.Text = "Recording active feeds: " & Format(mTotalFiles, "") & "/" & Format(iTotalFiles, "")
            System.Windows.Forms.Application.DoEvents()

            FileOpen(1, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sFileList(mTotalFiles) & ".xml", OpenMode.Input)

            Do While Not EOF(1)

                sLine = LineInput(1)

                If Len(sLine) > 14 Then

                    'If the very beginning of the line contains the unique feed item identifier, then
                    If Left(sLine, 14) = "<!--itemstart " Then
                        Dim b_ItemIsSpam As Boolean = False
                        Dim sSpamText As String = ""

                        Call ExtractDataFromFeedItemHeading(sLine, dDate, lFeedItemID, lFeedID, iTempFileID, b_ItemIsSpam, sAllDayDescription, sSpamText)

                        ' The marker is -1 because Not on an Integer is bitwise: Not -1 is 0 and
                        ' Not 0 is -1, whereas Not 1 would be -2 and still count as true.
                        alActiveFeeds(lFeedID) = -1
                    End If
                End If
            Loop

            FileClose(1)

        Next mTotalFiles


        FileOpen(1, sOutputFileName, OpenMode.Output)

        ' Writes the IDs of feeds with at least one item in any day file or, by default, those
        ' with none.
        If iRecordActiveFeedsInstead Then

            For iFileIndex = 1 To igFeedCount
                If alActiveFeeds(iFileIndex) Then
                    PrintLine(1, Format(iFileIndex))
                End If
            Next iFileIndex

        Else

            For iFileIndex = 1 To igFeedCount
                If Not alActiveFeeds(iFileIndex) Then
                    PrintLine(1, Format(iFileIndex))
                End If
            Next iFileIndex

        End If
        FileClose(1)

    End Sub

    Sub ReadAndSortListOfIntegersOnePerLine(ByRef sNumberListFileName As String, ByRef iNumberArray() As Integer, ByRef iTotalNumbers As Integer)

        FileOpen(1, sNumberListFileName, OpenMode.Input)

        Dim lValue As Integer
        Dim lTotalGoodNumbers As Integer

        Dim sLine As String

        Do Until EOF(1)
            sLine = LineInput(1)
            If sLine <> "" Then
                lTotalGoodNumbers = lTotalGoodNumbers + 1
            End If
        Loop
        FileClose(1)

        ' Sized by the count of non-empty lines, which covers every positive value the second pass
        ' can store.
        ReDim iNumberArray(lTotalGoodNumbers)

        FileOpen(1, sNumberListFileName, OpenMode.Input)
        Do Until EOF(1)
            sLine = LineInput(1)
            If sLine <> "" Then
                lValue = Val(sLine)
                If lValue > 0 Then
                    ' iTotalNumbers is added to, not reset, so it must be 0 on entry to match the
                    ' array size. Zero, negative and non-numeric lines are skipped.
                    iTotalNumbers = iTotalNumbers + 1
                    iNumberArray(iTotalNumbers) = lValue
                End If
            End If
        Loop
        FileClose(1)

        Call QuickSortNumbers(iNumberArray, 1, iTotalNumbers)

    End Sub

    ''' <summary>Reads a file of numbers, one per line, and marks the listed numbers (or, if iIgnoreListedNumbers is set, the numbers not listed) from 1 to iTotalNumbers. The marked numbers are then given consecutive new IDs in iNumberIDs; the others get 0.</summary>
    Sub ReadAndNumberListOfIntegersOnePerLine(ByRef sNumberListFileName As String, ByRef iNumberIDs() As Integer, ByRef iTotalNumbers As Integer, ByRef iIgnoreListedNumbers As Integer)

        Dim lIndex As Integer
        Dim lValue As Integer

        ' Starting state: every number is kept when ignoring the list, and none otherwise.
        For lIndex = 1 To iTotalNumbers
            If iIgnoreListedNumbers Then
                iNumberIDs(lIndex) = 1
            Else
                iNumberIDs(lIndex) = 0
            End If
        Next lIndex

        Dim sLine As String

        FileOpen(1, sNumberListFileName, OpenMode.Input)
        Do Until EOF(1)
            sLine = LineInput(1)
            If sLine <> "" Then
                lIndex = Val(sLine)
                If lIndex > 0 Then
                    ' Values outside 1..iTotalNumbers are ignored, and repeats just set the same
                    ' mark again.
                    If lIndex <= iTotalNumbers Then
                        If iIgnoreListedNumbers Then
                            iNumberIDs(lIndex) = 0
                        Else
                            iNumberIDs(lIndex) = 1
                        End If
                    End If
                End If
            End If
        Loop
        FileClose(1)

        ' Turns the marks into consecutive IDs in ascending order. For 5 numbers with 2 and 4
        ' listed this gives 0,1,0,2,0; with iIgnoreListedNumbers set it gives 1,0,2,0,3.
        For lIndex = 1 To iTotalNumbers
            If iNumberIDs(lIndex) > 0 Then
                lValue = lValue + 1
                iNumberIDs(lIndex) = lValue
            End If
        Next lIndex

    End Sub

    ''' <summary>Create new time series files that remove all items containing spam (defined as sSpamText) from the time series. sSpamText is optional only because it is easier to recompile. I.e. you have to include it. There is an optional parameter for the start day which is only really used when something causes this process to be interrupted.</summary>
    Sub RemoveAllSpamFeedsFromPlainTextTimeSeries(Optional ByRef sSpamText As String = "", Optional ByRef iStartDay As Integer = 0)

        If sSpamText = "" Then sSpamText = "time for the best of the Weblogs"

        mdiMain.DefInstance.Text = "Initialising..."
        System.Windows.Forms.Application.DoEvents()


        Dim sTimeSeriesFileNames() As String
        Dim dTimeSeriesDates() As Double
        Dim iTotalFiles As Integer

        Dim iFileID As Integer
        Dim sLine As String

        Call LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sgActiveProject & "time series plain text\", sTimeSeriesFileNames, dTimeSeriesDates, iTotalFiles)


        'Set up an initial array at this point, and increase it if the size gets too big
        Dim iTotalItemsInFile As Integer
        Dim lItemsToDeleteArraySize As Integer = 100000
        Dim lItemsToDeleteArray(lItemsToDeleteArraySize) As Integer

        Dim iTotalItemsDeleted As Integer

        ' 0 means start from the first day; a later start resumes an interrupted run.
        If iStartDay = 0 Then iStartDay = 1

        For iFileID = iStartDay To iTotalFiles

            mdiMain.DefInstance.Text = Format(iFileID, "") & "/" & Format(iTotalFiles, "")
            System.Windows.Forms.Application.DoEvents()

            FileOpen(1, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml", OpenMode.Input)

            'in this file of plain text only time series records (microblogs) read the xml file to find the items to delete checking for the text in sSpamText

            iTotalItemsDeleted = 0
            iTotalItemsInFile = 0

            Do While Not EOF(1)
                sLine = LineInput(1)

                ' Only non-heading lines longer than 14 characters are searched, so text in a
                ' heading or in a short line never marks an item.
                If Len(sLine) > 14 Then
                    If Left(sLine, 14) = "<!--itemstart " Then
                        'if the very beginning of the line contains the unique feed item identifier, then increment the count of items in this file
                        iTotalItemsInFile = iTotalItemsInFile + 1
                    Else
                        'is this sLine is spam? If so store in this array and flag that the file must be reconstructed
                        If InStr(sLine, sSpamText) > 0 Then
                            'Note items to delete array might not be big enough
                            If iTotalItemsInFile > lItemsToDeleteArraySize Then
                                'increase the array if necessary to accomodate twice the current number of items
                                lItemsToDeleteArraySize = lItemsToDeleteArraySize + iTotalItemsInFile
                                ' Grows by the current item count, roughly doubling: 100000 slots
                                ' and item 100001 give 200001. Preserve keeps the flags already
                                ' set.
                                ReDim Preserve lItemsToDeleteArray(lItemsToDeleteArraySize)
                            End If

                            'Flag the item at position iTotalItemsInFile as having to be deleted
                            lItemsToDeleteArray(iTotalItemsInFile) = -1
                            'update iTotalItemsDeleted
                            iTotalItemsDeleted = iTotalItemsDeleted + 1
                        End If
                    End If
                End If
            Loop

            FileClose(1)

            ' Only days with at least one match are rewritten; the others are left as they are.
            If iTotalItemsDeleted > 0 Then
                If iTotalItemsInFile > lItemsToDeleteArraySize Then
                    'increase the array if necessary to accomodate twice the current number of items
                    lItemsToDeleteArraySize = lItemsToDeleteArraySize + iTotalItemsInFile
                    ReDim Preserve lItemsToDeleteArray(lItemsToDeleteArraySize)
                End If

                'now we know which file lines to delete - so copy the file directly from the original to the output but remove those items
                Rename(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml", sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml.temp")
                FileOpen(1, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml.temp", OpenMode.Input)
                FileOpen(2, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml", OpenMode.Output)
                ' Removed lines are appended, so spamitems.xml collects them across all days and
                ' runs.
                FileOpen(3, sgRSSDataFolder & sgActiveProject & "spamitems.xml", OpenMode.Append)


                iTotalItemsDeleted = 0
                iTotalItemsInFile = 0
                ' Starts at -1 so lines before the first heading are kept.
                Dim iTempCurrentlyCopying As Integer = -1

                Do While Not EOF(1)

                    sLine = LineInput(1)

                    If Len(sLine) > 14 Then
                        If Left(sLine, 14) = "<!--itemstart " Then
                            'if the very beginning of the line contains the unique feed item identifier, then increment the count of items in this file
                            iTotalItemsInFile = iTotalItemsInFile + 1
                            If lItemsToDeleteArray(iTotalItemsInFile) Then
                                'set iTempCurrentlyCopying to zero if the line must be deleted
                                iTempCurrentlyCopying = 0

                                'clear the flag ready for the next file
                                lItemsToDeleteArray(iTotalItemsInFile) = 0

                            Else
                                'set iTempCurrentlyCopying to -1 if you are copying the line to the file
                                iTempCurrentlyCopying = -1
                            End If
                        End If
                    End If

                    If iTempCurrentlyCopying Then
                        'print the line if we are currently copying
                        PrintLine(2, sLine)
                    Else
                        'write spam feeds to a separate file in case there is a problem with preventing the right ones being deleted
                        PrintLine(3, sLine)
                    End If

                Loop

                FileClose(1, 2, 3)
                System.IO.File.Delete(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml.temp")

            End If


        Next iFileID


    End Sub


    'Remove every item published by any banned feed
    Sub RemoveAllItemsFromBannedFeedsFromPlainTextTimeSeries(Optional ByRef iStartDay As Integer = 0)

        ' Nothing is done unless bgSomeFeedsBanned is set. When it is, every day file from
        ' iStartDay on is rewritten, even one with no banned items.
        If Not bgSomeFeedsBanned Then Exit Sub

        mdiMain.DefInstance.Text = "Initialising..."
        System.Windows.Forms.Application.DoEvents()

        Dim sTimeSeriesFileNames() As String
        Dim dTimeSeriesDates() As Double
        Dim iTotalFiles As Integer

        Dim iFileID As Integer
        Dim sLine As String
        Dim lFeedID As Integer
        Dim lFeedItemID As Integer
        Dim iTempFileID As Integer
        Dim sAllDayDescription As String
        Dim dDate As Date

        Dim iTotalItemsInFile As Integer
        Dim iTotalItemsDeleted As Integer


        Dim b_ItemIsSpam As Boolean

        Dim sSpamText As String

        b_ItemIsSpam = False

        Call LoadTimeSeriesFilesIntoOrderedList(sgRSSDataFolder & sgActiveProject & "time series plain text\", sTimeSeriesFileNames, dTimeSeriesDates, iTotalFiles)

        If iStartDay = 0 Then iStartDay = 1

        For iFileID = iStartDay To iTotalFiles
            mdiMain.DefInstance.Text = Format(iFileID, "") & "/" & Format(iTotalFiles, "")
            System.Windows.Forms.Application.DoEvents()

            Rename(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml", sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml.temp")
            FileOpen(1, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml.temp", OpenMode.Input)
            FileOpen(2, sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml", OpenMode.Output)
            FileOpen(3, sgRSSDataFolder & sgActiveProject & "bannedfeeditems.xml", OpenMode.Append)

            iTotalItemsDeleted = 0
            iTotalItemsInFile = 0

            Do While Not EOF(1)
                sLine = LineInput(1)
                If Len(sLine) > 14 Then
                    If Left(sLine, 14) = "<!--itemstart " Then
                        iTotalItemsInFile = iTotalItemsInFile + 1
                        b_ItemIsSpam = False
                        sSpamText = ""

                        Call ExtractDataFromFeedItemHeading(sLine, dDate, lFeedItemID, lFeedID, iTempFileID, b_ItemIsSpam, sAllDayDescription, sSpamText)

                        ' The flag set at a heading stays in force for the body lines that follow
                        ' it.
                        If bgFeedBanned(lFeedID) Then
                            b_ItemIsSpam = -1
                        Else
                            b_ItemIsSpam = 0
                        End If

                    End If
                End If

                If Not b_ItemIsSpam Then
                    PrintLine(2, sLine)
                Else
                    PrintLine(3, sLine) 'append this spam item out
                End If

            Loop

            FileClose(1, 2, 3)
            System.IO.File.Delete(sgRSSDataFolder & sgActiveProject & "time series plain text\" & sTimeSeriesFileNames(iFileID) & ".xml.temp")

        Next iFileID

    End Sub

    ''' <summary>Keeps only the first item of each feed on each day in the item ID list; the other items of the same feed on that day are removed.</summary>
    Sub AllowOnlyOneItemPerFeedPerDay(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)

        LoadAllItemFeedIndexes()

        If Not i_ArrayIsInAscendingOrder(iItemID, 1, iItemIDCount) Then QuickSortNumbers(iItemID, 1, iItemIDCount)

        Dim iItemIDIndex As Integer
        Dim lItemID As Integer
        Dim lFeedID As Integer
        Dim iLastDay As Integer
        Dim iDay As Integer
        Dim iSaveCount As Integer
        Dim iIDsTemp() As Integer
        Dim lFeedIDsAlreadyUsed() As Integer
        Dim iIDCount As Integer
        Dim iIDsUsed As Integer

        Dim e As Exception

        Try
            ReDim iIDsTemp(igFeedCount)
            ReDim lFeedIDsAlreadyUsed(igFeedCount)
        Catch e
            MsgBox("Fatal error trying to set up two integer arrays for feeds of size: " & igFeedCount.ToString & " Try again without the one item per day restriction." & vbCrLf & Err.Description, vbOKOnly, "AllowOnlyOneItemPerFeedPerDay")
            End
        End Try

        For iItemIDIndex = 1 To iItemIDCount

            lItemID = iItemID(iItemIDIndex)
            iDay = i_DayOfItem(lItemID)

            ' The used-feed marks are cleared whenever the day changes between neighbouring IDs.
            ' This limits a feed to one item per day only if ascending IDs keep each day's items
            ' together; a day split into separate runs lets each feed through once per run.
            If iDay <> iLastDay Then
                'reset the id's used every time a new day is reached
                If iIDsUsed > 0 Then
                    ' Clears only the feeds recorded for this day rather than the whole array, so
                    ' the reset costs the number of feeds seen, not igFeedCount.
                    For iIDCount = 1 To iIDsUsed
                        iIDsTemp(lFeedIDsAlreadyUsed(iIDCount)) = 0
                    Next iIDCount
                    iIDsUsed = 0
                End If
                iLastDay = iDay
            End If

            lFeedID = igFeedOfItem(lItemID)

            If lFeedID > 0 Then
                ' The first item of each feed on a day is kept; after the sort that is its lowest
                ' item ID.
                If iIDsTemp(lFeedID) Then
                    iItemID(iItemIDIndex) = 0
                    iSaveCount = iSaveCount + 1
                Else
                    iIDsUsed = iIDsUsed + 1
                    lFeedIDsAlreadyUsed(iIDsUsed) = lFeedID
                    iIDsTemp(lFeedID) = -1
                End If
            Else
                ' Items with no feed (ID 0 or below) are dropped too.
                iItemID(iItemIDIndex) = 0
                iSaveCount = iSaveCount + 1
            End If

        Next iItemIDIndex

        ' Entries are only zeroed in the loop and removed at the end, so the loop indexes stay
        ' valid.
        If iSaveCount > 0 Then Call PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)

    End Sub


    ''' <summary>Removes from the item ID list every item that has no entry in the complete binary items index of the active project.</summary>
    Public Sub RemoveBlankResults(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)

        On Error GoTo LocalErr

        LoadAllItemFeedIndexes()

        If Not i_ArrayIsInAscendingOrder(iItemID, 1, iItemIDCount) Then
            QuickSortNumbers(iItemID, 1, iItemIDCount)
        End If

        Dim iKeyIndex As Integer
        Dim lKey As Integer
        Dim iAllLocations(0) As Integer
        Dim ipos As Integer
        Dim iTotalLocations As Integer

        Dim iSaveCount As Integer


        For iKeyIndex = 1 To iItemIDCount

            lKey = iItemID(iKeyIndex)

            ' The title is updated every 1000 keys to keep the window responsive without slowing
            ' the loop.
            If iKeyIndex Mod 1000 = 0 Then
                mdiMain.DefInstance.Text = Format(iKeyIndex, "") & "/" & Format(iItemIDCount, "")
                System.Windows.Forms.Application.DoEvents()
            End If


            Call LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(sgRSSDataFolder & sgActiveProject & "complete binary items\index", iAllLocations, iTotalLocations, ipos, 3, lKey, 0, 0, False, False)

            ' Zero locations means the item has no entry in the complete binary items index.
            If iTotalLocations = 0 Then
                iItemID(iKeyIndex) = 0
                iSaveCount = iSaveCount + 1
            Else
                ' Reset so the next key's test starts from zero.
                iTotalLocations = 0
            End If

        Next iKeyIndex

        If iSaveCount > 0 Then
            Call PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
        End If

        Exit Sub

LocalErr:
        MsgBox("System error [RemoveBlankResults]: results will probably be incorrect." & vbCrLf & Err.Description)

    End Sub

    Function s_StripLfCrTab(ByVal sText As String) As String

        ' Each character becomes one space, so vbCrLf becomes two spaces and the length is
        ' unchanged.
        If sText.IndexOf(vbLf) >= 0 Then sText = sText.Replace(vbLf, " ")
        If sText.IndexOf(vbCr) >= 0 Then sText = sText.Replace(vbCr, " ")
        If sText.IndexOf(vbTab) >= 0 Then sText = sText.Replace(vbTab, " ")

        Return (sText)

    End Function
End Module
