' Holds the current subproject selection as module-wide flag arrays (item flags and feed flags,
' indexed by ID from 1) and moves it to and from disk. A selection is read either as item IDs or
' as feed IDs; a feed list is then expanded into item flags through the per-feed index of item
' IDs. After any successful load, per-day item and feed counts are read from ".perday.da1" and
' ".perday.da2" files next to the list, or computed and saved there when missing. The save
' routines write the same binary layout the loaders read (an Integer count followed by that many
' Integer IDs) and then reload the file, so the globals always match what was saved. A spam flag
' list kept as "Spam.dat" in the subproject folder uses the same layout.
Option Strict Off
Option Explicit On
Imports System.IO
Module modSubProject
    ''' <summary>
    ''' Flag per item ID: nonzero (True stored as -1) when the item belongs to the subproject. The
    ''' item-list loader sizes it to igLastFeedItemIDUsed; the feed expansion sizes it to the item
    ''' total it is given.
    ''' </summary>
    Public igSubProjectItemSelected() As Integer
    ''' <summary>
    ''' Spam flag per item ID, resized to igLastFeedItemIDUsed by i_LoadSpamList and read back by
    ''' SaveSpamList.
    ''' </summary>
    Public bgItemIsSpam() As Boolean
    ''' <summary>
    ''' Number of selected items: distinct IDs for a text list, the header count for a binary list,
    ''' or the number of index positions visited during feed expansion.
    ''' </summary>
    Public igSubProjectItemsCount As Integer
    ''' <summary>
    ''' Gate for every counting routine; b_CheckSubProjectAndIndexesLoaded refuses to work while
    ''' this is False.
    ''' </summary>
    Public bgSubProjectSelected As Boolean
    ''' <summary>
    ''' Display name: the list file name without its folder and last extension, so "C:\sub\news.dat"
    ''' gives "news".
    ''' </summary>
    Public sgSubProjectName As String
    Public igSubProjectFeedSelected() As Integer
    Public igSubProjectFeedSelectedCount As Integer
    Public bgSubProjectFeedListSelected As Boolean 'If true then the sub-project was selected by a feedlist, else it was selected using an item list (tweets)
    Public igSubProjectDailyItemCount() As Integer 'Shows number of items in the current sub-project per day
    Public igSubProjectDailyFeedCount() As Integer 'Shows number of feeds in the current sub-project per day

    ''' <summary>
    ''' Delegates to CountItemsInCurrentSubProjectPerFeed, which re-dimensions the array passed
    ''' ByRef to igFeedCount + 1 entries and fills it by feed ID.
    ''' </summary>
    Public Sub FinishSubProjectCreation_notNeeded()
        CountItemsInCurrentSubProjectPerFeed(igSubProjectDailyItemCount)
    End Sub
    ''' <summary>
    ''' Passing True (-1) for iKeepSeparateFromItemList loads only the feed flags and leaves the
    ''' item selection and bgSubProjectSelected as they were; with the default 0 the item flags are
    ''' rebuilt from the loaded feeds.
    ''' </summary>
    Public Sub LoadSelectedSubprojectFeedIDsFromFile(ByRef sFileName As String, Optional ByRef iKeepSeparateFromItemList As Integer = 0)
        'Load IDs from a saved list.

        bgSubProjectFeedListSelected = b_LoadTextOrDatDataIntoArrays(sFileName, "feed", igFeedCount, igSubProjectFeedSelected, igSubProjectFeedSelectedCount)

        'Now register all items from that feedIDs
        If bgSubProjectFeedListSelected And Not iKeepSeparateFromItemList Then
            bgSubProjectSelected = b_RegisterItemsInSelectedFeeds(igSubProjectFeedSelected, igFeedCount, igLastFeedItemIDUsed, igSubProjectItemSelected, igSubProjectItemsCount)
        End If
        If bgSubProjectFeedListSelected = True Then
            ' The per-day sidecar names append to the full list name, e.g. "news.dat.perday.da1";
            ' each loader computes and writes its file when it is absent.
            modSubProject.LoadCountOfItemsInCurrentSubProjectPerDay(sFileName & ".perday.da1")

            modSubProject.LoadCountOfFeedsInCurrentSubProjectPerDay(sFileName & ".perday.da2")

            'Strip suggested filename from path
            sgSubProjectName = s_GetFileNameOfFile(sFileName)
            ' Requires a dot in the file name: "news.dat" has its last dot at 5, so Left keeps 4
            ' characters, "news".
            sgSubProjectName = Left(sgSubProjectName, InStrRev(sgSubProjectName, ".") - 1)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the item flags from the feed flags. Feed f's item IDs sit in igFeedIndexItemList at
    ''' positions igFeedIndexEndPosOfFeedItemIDs(f-1)+1 through igFeedIndexEndPosOfFeedItemIDs(f),
    ''' so the end array needs an entry at index 0. With ends (0)=0, (1)=3, (2)=5, feed 2 covers
    ''' positions 4 and 5. Always returns True.
    ''' </summary>
    Public Function b_RegisterItemsInSelectedFeeds(ByRef iFeedSelected() As Integer, ByRef iFeedCount As Integer, ByRef iTotalItems As Integer, ByRef iItemSelected() As Integer, ByRef iItemsSelectedCount As Integer) As Boolean
        Dim iCurrentItemID, iCurrentFeed As Integer
        Dim iFirstItemFeedIndex, iLastItemFeedIndex As Integer

        ' Called before the loop that reads igFeedIndexEndPosOfFeedItemIDs and
        ' igFeedIndexItemList.
        LoadIndexOfFeedsOfAllItemsFromFile()
        iItemsSelectedCount = 0
        ' ReDim discards the previous selection; item IDs stored in the index must not exceed
        ' iTotalItems.
        ReDim iItemSelected(iTotalItems)
        For iCurrentFeed = 1 To iFeedCount
            If iFeedSelected(iCurrentFeed) <> 0 Then
                iFirstItemFeedIndex = igFeedIndexEndPosOfFeedItemIDs(iCurrentFeed - 1) + 1
                iLastItemFeedIndex = igFeedIndexEndPosOfFeedItemIDs(iCurrentFeed)
                For iCurrentItemID = iFirstItemFeedIndex To iLastItemFeedIndex
                    ' Assigning True to an Integer element stores -1, the same flag value the file
                    ' loaders use.
                    iItemSelected(igFeedIndexItemList(iCurrentItemID)) = True
                    iItemsSelectedCount = iItemsSelectedCount + 1
                Next iCurrentItemID
            End If
        Next iCurrentFeed
        Return True
    End Function
    ''' <summary>
    ''' Reads a list of IDs into a flag array sized 0..iArraySize. A name ending in ".txt"
    ''' (case-sensitive) is read as text: one ID per line, optionally followed by a tab and further
    ''' fields. Any other name is read as binary: an Integer count, then that many Integer IDs. Any
    ''' ID above iArraySize aborts the load with False, leaving the array partly filled. In text
    ''' mode, IDs of 0 or below are skipped and duplicates are counted once. In binary mode the
    ''' count is taken from the header.
    ''' </summary>
    Public Function b_LoadTextOrDatDataIntoArrays(ByRef sFileName As String, ByRef sDataDescription As String, ByRef iArraySize As Integer, ByRef iArray() As Integer, Optional ByRef iTrueItemsLoadedCount As Integer = 0) As Boolean
        'Tries to load from file either txt or dat file where each line starts with item number and is followed by count and filename
        'Count can truly be set to zero (since it's just a count), BUT the item number must be one where the itemnumber<=iArraySize
        Dim iValue, iTabPos, bTextFile, iCounter As Integer
        Dim sLineOfText As String
        iTrueItemsLoadedCount = 0

        ' An empty name fails silently; a missing file shows a message. In both cases the array is
        ' left untouched, because the ReDim comes after these checks.
        If sFileName = "" Then
            Return False
        ElseIf Not File.Exists(sFileName) Then
            MsgBox("Fatal error! File not found." & vbCrLf & sFileName)
            Return False
        End If
        ' ReDim without Preserve clears every flag, so the loaded file fully replaces the previous
        ' selection.
        ReDim iArray(iArraySize)

        ' InStrRev returns the 1-based start of the last ".txt"; it equals Len-3 only when the
        ' name ends with it, e.g. "a.txt" gives 2 = 5-3.
        If InStrRev(sFileName, ".txt") = Len(sFileName) - 3 Then
            bTextFile = True 'Its a text file
        End If

        If bTextFile Then
            'Load text version
            FileOpen(1, sFileName, OpenMode.Input)
            Do While Not EOF(1)
                'Input a string line from the file


                sLineOfText = LineInput(1)
                ' Val reads only the leading number, so "12<tab>foo" gives 12 and a line with no
                ' leading number gives 0, which the check below ignores.
                iTabPos = InStr(sLineOfText, vbTab)
                If iTabPos <= 0 Then
                    iValue = Val(sLineOfText)
                Else
                    iValue = Val(Left(sLineOfText, iTabPos - 1))
                End If

                If iValue <= iArraySize Then
                    If iValue > 0 Then
                        ' Not on an Integer is bitwise: Not 0 is -1 (True) and Not -1 is 0, so
                        ' with flags that are only 0 or -1 this skips IDs already seen.
                        If Not iArray(iValue) Then
                            iArray(iValue) = True
                            iTrueItemsLoadedCount = iTrueItemsLoadedCount + 1
                        End If
                    End If
                Else
                    MsgBox("Fatal error when loading text feedlist for subproject! Saved list contains higher numbered items than currently loaded!" & vbCrLf & "Item #:" & Str(iValue) & "Max item is:" & Str(iArraySize) & vbCrLf & sFileName)
                    FileClose(1)
                    Return False
                End If
            Loop
            FileClose(1)
        Else

            'Load binary version
            FileOpen(1, sFileName, OpenMode.Binary, OpenAccess.Read)
            ' The first four bytes hold the count, written as an Integer by the save routines in
            ' this module.
            FileGet(1, iTrueItemsLoadedCount)

            ' A header count above the array size is rejected before any IDs are read.
            If iTrueItemsLoadedCount > iArraySize Then
                MsgBox("Fatal error! Saved list contains more items than currently loaded!" & vbCrLf & sFileName)
                FileClose(1)
                Return False
            End If
            ' Binary IDs are stored without a lower-bound check, and repeats are not removed from
            ' the count.
            For iCounter = 1 To iTrueItemsLoadedCount
                FileGet(1, iValue)
                If iValue <= iArraySize Then
                    iArray(iValue) = True
                Else
                    MsgBox("Error! Saved list contains higher numbered items than loaded list!" & vbCrLf & "Item #:" & Str(iValue) & "Max item is:" & Str(iArraySize) & vbCrLf & sFileName)
                    FileClose(1)
                    Return False
                End If
            Next iCounter
            FileClose(1)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Zeroes each entry of a list of item IDs (positions 1..size) whose item is not flagged in the
    ''' subproject; every ID must be a valid index into igSubProjectItemSelected. When asked, it
    ''' then compacts the list in place and shrinks the size passed ByRef. With no subproject
    ''' selected, it only shows the message and nothing is zeroed or compacted.
    ''' </summary>
    Public Sub SetZeroAllItemIDsInArrayButNotInSubProject(ByRef iItemIDArray() As Integer, ByRef iItemIDArraySize As Integer, Optional ByVal bReduceItemArraySize As Boolean = True)
        Dim iOriginalIndex, iSearchArrayIndex As Integer
        Dim bEntryWasZero As Boolean

        If bgSubProjectSelected = True Then
            For iOriginalIndex = 1 To iItemIDArraySize
                If Not igSubProjectItemSelected(iItemIDArray(iOriginalIndex)) Then
                    iItemIDArray(iOriginalIndex) = 0
                    bEntryWasZero = True
                End If
            Next
        Else
            MsgBox("System error in SetZeroAllItemIDsInArrayButNotInSubProject! Subproject not selected!")
        End If
        'Reduce the array size
        If bReduceItemArraySize = True Then
            ' Compaction runs only when this call zeroed something; it then also drops any zeros
            ' that were already in the list.
            If bEntryWasZero = True Then
                iSearchArrayIndex = 0
                ' Two-index compaction keeps order: [5,0,7,0,9] with size 5 becomes [5,7,9] with
                ' size 3. Positions after the new size keep their old values.
                For iOriginalIndex = 1 To iItemIDArraySize
                    If iItemIDArray(iOriginalIndex) > 0 Then
                        iSearchArrayIndex = iSearchArrayIndex + 1
                        If iSearchArrayIndex <> iOriginalIndex Then
                            iItemIDArray(iSearchArrayIndex) = iItemIDArray(iOriginalIndex)
                        End If
                    End If
                Next iOriginalIndex
                iItemIDArraySize = iSearchArrayIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Item-list counterpart of the feed loader. The flag array is sized by igLastFeedItemIDUsed,
    ''' the feed-list flag is cleared so GetSubProjectInfo reports an item list, and a failed load
    ''' also clears the name.
    ''' </summary>
    Public Sub LoadSelectedSubprojectItemIDsFromFile(ByRef sFileName As String)
        'Load item IDs from a saved list.
        bgSubProjectFeedListSelected = False
        ' The selection state comes straight from the loader, so a failed load leaves no
        ' subproject selected.
        bgSubProjectSelected = b_LoadTextOrDatDataIntoArrays(sFileName, "item", igLastFeedItemIDUsed, igSubProjectItemSelected, igSubProjectItemsCount)

        If bgSubProjectSelected = True Then
            modSubProject.LoadCountOfItemsInCurrentSubProjectPerDay(sFileName & ".perday.da1")

            modSubProject.LoadCountOfFeedsInCurrentSubProjectPerDay(sFileName & ".perday.da2")

            'Strip suggested filename from path
            sgSubProjectName = s_GetFileNameOfFile(sFileName)
            sgSubProjectName = Left(sgSubProjectName, InStrRev(sgSubProjectName, ".") - 1)
        Else
            sgSubProjectName = ""
        End If

    End Sub
    ''' <summary>
    ''' Writes a list of item IDs (positions 1..count, not flags) as a binary subproject and then
    ''' makes it the current subproject. Unless bUseSuggestedFileName is True, a save dialog repeats
    ''' until the user picks a usable name or chooses to quit. sSuggestedFileName is ByRef and
    ''' receives the full saved path.
    ''' </summary>
    Public Sub SaveSelectedSubprojectItemIDsToFile(ByRef iIDList() As Integer, ByRef iIDListCount As Integer, ByRef sSuggestedFileName As String, Optional ByRef bUseSuggestedFileName As Boolean = False)
        'Save file and path in one string filename
        Dim sFileNameAndPath As String
        Dim iIDCounter, iPosOfFolderSeparator, bValidFileName As Integer
        'Set default folder to current folder if it exists
        If Directory.Exists(sgSubprojectFolder) = False Then
            ' The folder is created before the dialog so it can be used as the initial directory.
            Directory.CreateDirectory(sgSubprojectFolder)
        End If
        If Directory.Exists(sgSubprojectFolder) = True Then
            mdiMain.DefInstance.sfdSaveFile.InitialDirectory = sgSubprojectFolder
        End If

        If bUseSuggestedFileName = True Then
            sFileNameAndPath = sSuggestedFileName
        Else
            mdiMain.DefInstance.sfdSaveFile.FileName = sSuggestedFileName
            mdiMain.DefInstance.sfdSaveFile.Filter = "Data (*.dat)|*.dat"
            mdiMain.DefInstance.sfdSaveFile.Title = "Enter a file name for saving your data (no file name extension)."
            While bValidFileName = 0
                If mdiMain.DefInstance.sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then sFileNameAndPath = mdiMain.DefInstance.sfdSaveFile.FileName Else sFileNameAndPath = ""
                ' The later of the two separator positions marks the folder end. A cancelled
                ' dialog gives "" and 0, which triggers the quit prompt; answering No reopens the
                ' dialog.
                iPosOfFolderSeparator = Math.Max(InStrRev(sFileNameAndPath, "\"), InStrRev(sFileNameAndPath, "/"))
                If iPosOfFolderSeparator < 1 Then
                    If MsgBox("No file name entered! Do you wish to quit without saving?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Exit Sub
                    End If
                Else
                    ' Case-insensitive folder comparison. Saving elsewhere makes that folder the
                    ' new sgSubprojectFolder for every later save and load, and a feedlists
                    ' subfolder is made there.
                    If LCase(sgSubprojectFolder) <> LCase(Left(sFileNameAndPath, iPosOfFolderSeparator - 1)) Then
                        MsgBox("The default subproject folder has now been changed to where you saved your file:" & vbCrLf & vbCrLf & "From" & vbCrLf & sgSubprojectFolder & vbCrLf & "To" & vbCrLf & Left(sFileNameAndPath, iPosOfFolderSeparator - 1))
                        sgSubprojectFolder = Left(sFileNameAndPath, iPosOfFolderSeparator - 1)
                        SafeMakeFolder(sgSubprojectFolder & "\feedlists")
                    End If
                    ' Same suffix test as for ".txt": "x.dat" is kept, while "x" and "x.DAT" get
                    ' ".dat" appended.
                    If InStrRev(sFileNameAndPath, ".dat") <> Len(sFileNameAndPath) - 3 Then
                        sFileNameAndPath = sFileNameAndPath & ".dat"
                    End If

                    If File.Exists(sFileNameAndPath) Then
                        ' No and Cancel both return to the dialog; only Yes accepts overwriting.
                        If MsgBox("File already exists! " & vbCrLf & sFileNameAndPath & vbCrLf & "Do you wish to overwrite?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                            bValidFileName = True
                        End If
                    Else
                        bValidFileName = True
                    End If
                End If
            End While
            mdiMain.DefInstance.sfdSaveFile.Filter = "Any file (*.*)|*.*"
        End If

        Try
            ' The old file is deleted first because Binary mode writes over an existing file
            ' without truncating it, so a shorter list would leave old bytes after its end.
            If File.Exists(sFileNameAndPath) Then
                File.Delete(sFileNameAndPath)
            End If
            FileOpen(2, sFileNameAndPath, OpenMode.Binary, OpenAccess.Write)
            FilePut(2, iIDListCount)
            For iIDCounter = 1 To iIDListCount
                FilePut(2, iIDList(iIDCounter))
            Next iIDCounter

            FileClose(2)

            ' Reloading sets the flags, count, name and per-day sidecars from the file just
            ' written.
            LoadSelectedSubprojectItemIDsFromFile(sFileNameAndPath)
            'Update suggested file name
            sSuggestedFileName = sFileNameAndPath
        Catch ex As Exception
            MsgBox("Fatal error! Could not save Subproject to file " & sFileNameAndPath & vbCrLf & "Perhaps the disk is full or you don't have persmission to save to this disk space?" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a feed list from the feeds of all selected items and saves it through the feed-list
    ''' dialog. Items 3, 4 and 8 in feeds 2, 2 and 5 flag feeds 2 and 5, giving the list [2,5] with
    ''' count 2. One pass counts the feeds to size the list and a second pass fills it in ascending
    ''' feed order.
    ''' </summary>
    Public Sub SaveFeedsOfCurrentlySelectedItemsAsFeedList(ByRef sFeedListFileName As String)
        Dim iFeedIsActive() As Integer
        Dim iMaxItemID As Integer
        Dim iFeedCounter As Integer
        Dim iFeedIDList() As Integer
        Dim iFeedIDListCount As Integer

        If igSubProjectItemsCount = 0 Then
            MsgBox("No items in current sub-project!", , "SaveFeedsOfCurrentlySelectedItemsAsFeedList")
        ElseIf Not bgSubProjectSelected Then
            MsgBox("No subproject selected!", , "SaveFeedsOfCurrentlySelectedItemsAsFeedList")
        Else
            ReDim iFeedIsActive(igFeedCount)
            ' The loop below walks item IDs up to the flag array's upper bound, despite its
            ' counter's name; each selected item's feed must be a valid index up to igFeedCount.
            iMaxItemID = UBound(igSubProjectItemSelected)
            For iFeedCounter = 1 To iMaxItemID
                If igSubProjectItemSelected(iFeedCounter) Then
                    iFeedIsActive(igFeedOfItem(iFeedCounter)) = True
                End If
            Next iFeedCounter

            For iFeedCounter = 1 To igFeedCount
                If iFeedIsActive(iFeedCounter) Then
                    iFeedIDListCount = iFeedIDListCount + 1
                End If
            Next iFeedCounter
            ReDim iFeedIDList(iFeedIDListCount)
            iFeedIDListCount = 0
            For iFeedCounter = 1 To igFeedCount
                If iFeedIsActive(iFeedCounter) Then
                    iFeedIDListCount = iFeedIDListCount + 1
                    iFeedIDList(iFeedIDListCount) = iFeedCounter
                End If
            Next iFeedCounter
            ' The save also reloads the file with the default argument, so the current item
            ' selection is rebuilt from these feeds.
            SaveSelectedSubprojectFeedIDsToFile(iFeedIDList, iFeedIDListCount, sFeedListFileName)
        End If
    End Sub
    ''' <summary>
    ''' Same dialog loop and binary layout as the item save, but it starts in the feedlists
    ''' subfolder, checks for an empty name directly and does not move sgSubprojectFolder. It then
    ''' reloads the saved file as a feed-list subproject.
    ''' </summary>
    Public Sub SaveSelectedSubprojectFeedIDsToFile(ByRef iFeedIDList() As Integer, ByRef iFeedIDListCount As Integer, ByRef sSuggestedFileName As String)


        Dim iIDCounter, bValidFileName As Integer
        'Set default folder to current folder if it exists
        If Directory.Exists(sgSubprojectFolder) = False Then Directory.CreateDirectory(sgSubprojectFolder)
        If Directory.Exists(sgSubprojectFolder & "\feedlists") = False Then Directory.CreateDirectory(sgSubprojectFolder & "\feedlists")
        ' The initial directory is set only when Dir finds an entry matching the feedlists
        ' pattern.
        If Dir(sgSubprojectFolder & "\feedlists\*.*", FileAttribute.Directory) <> "" Then
            mdiMain.DefInstance.sfdSaveFile.InitialDirectory = sgSubprojectFolder & "\feedlists"
        End If
        Dim sFileNameAndPath As String

        mdiMain.DefInstance.sfdSaveFile.FileName = sSuggestedFileName

        mdiMain.DefInstance.sfdSaveFile.Title = "Enter a file name for your data (don't enter a file name extension)."
        While bValidFileName = 0
            If mdiMain.DefInstance.sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then sFileNameAndPath = mdiMain.DefInstance.sfdSaveFile.FileName Else sFileNameAndPath = ""
            If sFileNameAndPath = "" Then
                If MsgBox("No file name entered! Do you wish to quit without saving?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Exit Sub
                End If
            Else
                ' ".dat" is appended unless the name already ends with it.
                If InStrRev(sFileNameAndPath, ".dat") <> Len(sFileNameAndPath) - 3 Then
                    sFileNameAndPath = sFileNameAndPath & ".dat"
                End If

                If File.Exists(sFileNameAndPath) Then
                    If MsgBox("File already exists! " & vbCrLf & sFileNameAndPath & vbCrLf & "Do you wish to overwrite?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                        bValidFileName = True
                    End If
                Else
                    bValidFileName = True
                End If
            End If

        End While

        Try
            ' Deleted first for the same reason as in the item save: Binary writes do not
            ' truncate.
            If File.Exists(sFileNameAndPath) Then
                File.Delete(sFileNameAndPath)
            End If
            FileOpen(2, sFileNameAndPath, OpenMode.Binary, OpenAccess.Write)
            FilePut(2, iFeedIDListCount)
            For iIDCounter = 1 To iFeedIDListCount
                FilePut(2, iFeedIDList(iIDCounter))
            Next iIDCounter
            FileClose(2)

            ' Called with the default argument, so items are re-registered from the saved feeds
            ' and the per-day sidecars are loaded or built.
            LoadSelectedSubprojectFeedIDsFromFile(sFileNameAndPath)
        Catch ex As Exception
            MsgBox("Fatal error! Could not save subproject feed list to file " & sFileNameAndPath & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads a tab-separated file whose first line is a header. For every row whose column
    ''' iColumnNumberForClassification (1-based) has the numeric value iNumberToMatchInCol, the
    ''' first column's number is appended to iIDList at positions 1..iIDCount. With column 3 and
    ''' match 1, the row "17&lt;tab&gt;x&lt;tab&gt;1" adds 17. The number of matching rows must not
    ''' exceed iMaxIDs.
    ''' </summary>
    Public Sub ExtractIDListFromFirstColumnOfFile(ByRef sFileName As String, ByRef iColumnNumberForClassification As Integer, ByRef iNumberToMatchInCol As Integer, ByRef iMaxIDs As Integer, ByRef iIDList() As Integer, ByRef iIDCount As Integer)
        'assumes IDs are in the FIRST column

        Dim sLine As String
        ReDim iIDList(iMaxIDs)
        Dim sSegments() As String
        Dim iSegmentNum As Integer
        ' Converts the 1-based column number into the 0-based index used by the Split result.
        iSegmentNum = iColumnNumberForClassification - 1
        iIDCount = 0
        FileOpen(1, sFileName, OpenMode.Input)
        ' The header is read unconditionally, so the file must contain at least one line.
        sLine = LineInput(1) 'titles
        While Not EOF(1)
            sLine = LineInput(1)
            sSegments = Split(sLine, vbTab)
            ' Rows with too few fields are skipped. Non-numeric fields read as 0, so a match value
            ' of 0 also picks up blank or text cells.
            If iSegmentNum <= UBound(sSegments) Then
                If Val(sSegments(iSegmentNum)) = iNumberToMatchInCol Then
                    iIDCount = iIDCount + 1
                    iIDList(iIDCount) = Val(sSegments(0))
                End If
            End If
        End While
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Item IDs are ordered by day: igOrderedTimeSeriesLastItemTodayID(d) is the last ID on day d,
    ''' so day d covers the IDs from the previous day's last ID + 1 to its own. With last IDs (0)=0,
    ''' (1)=4 and (2)=9, day 2 counts the flags of items 5 to 9. The results go into
    ''' igSubProjectDailyItemCount(1..day count).
    ''' </summary>
    Public Sub CountItemsInCurrentSubProjectPerDay()
        'Shows number of items on each day in sub-project
        Dim iTotalItems As Integer
        Dim iDayNum As Integer
        Dim iCounter As Integer
        Dim iDayCounter As Integer
        If b_CheckSubProjectAndIndexesLoaded() = False Then Exit Sub
        ReDim igSubProjectDailyItemCount(igOrderedTimeSeriesFileCount)
        For iDayNum = 1 To igOrderedTimeSeriesFileCount
            iDayCounter = 0
            For iCounter = igOrderedTimeSeriesLastItemTodayID(iDayNum - 1) + 1 To igOrderedTimeSeriesLastItemTodayID(iDayNum)
                If igSubProjectItemSelected(iCounter) Then
                    iDayCounter = iDayCounter + 1
                End If
            Next iCounter
            igSubProjectDailyItemCount(iDayNum) = iDayCounter
            iTotalItems = iTotalItems + iDayCounter
        Next iDayNum
    End Sub
    ''' <summary>
    ''' Writes the per-day item counts in the layout the loader reads: an Integer day count, then
    ''' one Integer per day. When the check fails, nothing is written and the file stays absent.
    ''' </summary>
    Public Sub SaveCountOfItemsInCurrentSubProjectPerDay(ByRef sFileName As String)


        Dim iDayNum As Integer
        If b_CheckSubProjectAndIndexesLoaded() = False Then
            Exit Sub
        End If
        If File.Exists(sFileName) Then
            ' Removed first so a shorter day series leaves no old bytes behind.
            Kill(sFileName)
        End If
        FileOpen(2, sFileName, OpenMode.Binary, OpenAccess.Write)
        FilePut(2, igOrderedTimeSeriesFileCount)
        For iDayNum = 1 To igOrderedTimeSeriesFileCount
            FilePut(2, igSubProjectDailyItemCount(iDayNum))
        Next iDayNum
        FileClose(2)
    End Sub
    ''' <summary>
    ''' Same layout as the item version, but it writes the per-day feed counts.
    ''' </summary>
    Public Sub SaveCountOfFeedsInCurrentSubProjectPerDay(ByRef sFileName As String)


        Dim iDayNum As Integer
        If b_CheckSubProjectAndIndexesLoaded() = False Then
            Exit Sub
        End If
        If File.Exists(sFileName) Then
            Kill(sFileName)
        End If
        FileOpen(2, sFileName, OpenMode.Binary, OpenAccess.Write)
        FilePut(2, igOrderedTimeSeriesFileCount)
        For iDayNum = 1 To igOrderedTimeSeriesFileCount
            FilePut(2, igSubProjectDailyFeedCount(iDayNum))
        Next iDayNum
        FileClose(2)
    End Sub
    ''' <summary>
    ''' Reads the cached per-day item counts, computing and saving them first when the file is
    ''' missing. A day count that differs from the project only triggers a warning. The array is
    ''' sized to the larger of the two counts, so indexes up to igOrderedTimeSeriesFileCount stay
    ''' valid: a 5-day file in a 7-day project gives entries 0..7 with days 6 and 7 left at 0.
    ''' </summary>
    Public Sub LoadCountOfItemsInCurrentSubProjectPerDay(ByRef sFileName As String)

        Dim iDayCount As Integer
        Dim iDayNum As Integer

        If Not File.Exists(sFileName) Then
            'Need to count it...

            CountItemsInCurrentSubProjectPerDay()
            SaveCountOfItemsInCurrentSubProjectPerDay(sFileName)
        End If
        ' With no subproject selected nothing is counted or saved.
        If Not File.Exists(sFileName) Then Exit Sub

        FileOpen(1, sFileName, OpenMode.Binary, OpenAccess.Read)
        FileGet(1, iDayCount)
        If iDayCount <> igOrderedTimeSeriesFileCount Then
            MsgBox("[LoadCountOfItemsInCurrentSubProjectPerDay] Error! Number of days in subproject is not the same as the number of days in the project! iDayCount <> igOrderedTimeSeriesFileCount" & Str(iDayCount) & " <>" & Str(igOrderedTimeSeriesFileCount))
        End If

        If iDayCount < igOrderedTimeSeriesFileCount Then
            ReDim igSubProjectDailyItemCount(igOrderedTimeSeriesFileCount)
        Else
            ReDim igSubProjectDailyItemCount(iDayCount)
        End If

        For iDayNum = 1 To iDayCount
            FileGet(1, igSubProjectDailyItemCount(iDayNum))
        Next iDayNum

        FileClose(1)

    End Sub
    ''' <summary>
    ''' Tallies the selected items per feed using igFeedOfItem. Items 2 and 7 in feed 3 give
    ''' iItemsPerFeed(3) = 2. Passing 1 to the check makes it confirm that the feed-of-item array
    ''' exists.
    ''' </summary>
    Public Sub CountItemsInCurrentSubProjectPerFeed(ByRef iItemsPerFeed() As Integer)
        'Counts how many items in the current subproject come from each feed
        Dim iItemNum As Integer
        Dim iFeedNum As Integer
        If b_CheckSubProjectAndIndexesLoaded(1) = False Then Exit Sub
        ReDim iItemsPerFeed(igFeedCount)
        For iItemNum = 1 To igLastFeedItemIDUsed
            If igSubProjectItemSelected(iItemNum) Then
                iFeedNum = igFeedOfItem(iItemNum)
                iItemsPerFeed(iFeedNum) = iItemsPerFeed(iFeedNum) + 1
            End If
        Next iItemNum
    End Sub
    ''' <summary>
    ''' Returns False, after a message, when no subproject is selected or no items are loaded. A
    ''' nonzero argument also requires igFeedOfItem to have an upper bound of at least 1.
    ''' </summary>
    Private Function b_CheckSubProjectAndIndexesLoaded(Optional ByRef iCheckFeedArrayLoaded As Integer = 0) As Boolean

        If bgSubProjectSelected = False Then
            MsgBox("Error - no subproject selected")
            Return False
        End If
        If igLastFeedItemIDUsed < 1 Then
            MsgBox("Error - igLastFeedItemIDUsed=0")
            Return False
        ElseIf iCheckFeedArrayLoaded Then
            Dim iTest As Integer
            ' UBound on an array that was never dimensioned raises an error; resuming past it
            ' leaves iTest at 0, which the test below reports as not loaded.
            On Error Resume Next
            iTest = UBound(igFeedOfItem)
            On Error GoTo 0
            If iTest < 1 Then
                MsgBox("Error - igFeedOfItem() array not loaded")
                Return False
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Counts the distinct feeds of subproject items per day and writes them into the array passed
    ''' ByRef, indexed by day. Items are walked in ID order and a new day starts whenever
    ''' i_DayOfItem changes, so a day's count is right only if its items form one contiguous run of
    ''' IDs. With no subproject selected, every item is counted. Any runtime error shows a message
    ''' and leaves the counts partly filled.
    ''' </summary>
    Public Sub CountActiveFeedsInSubprojectPerDay(ByRef iActiveFeedsPerDay() As Integer)
        'THIS COUNTS FEEDS IN CURRENT SUBPROJECT (ONLY)
        On Error GoTo ErrorHandler

        Dim iCurrentDayID As Integer
        Dim iThisDayID As Integer
        Dim iFeedCount As Integer
        Dim IsActiveFeed() As Integer
        Dim iFeedsToClear() As Integer
        Dim iFeedsToClearCount As Integer
        Dim iItemNum As Integer
        Dim iItemSubProjectStatus As Integer
        Dim iFeedNum As Integer

        If bgSubProjectSelected Then
            If Not b_CheckSubProjectAndIndexesLoaded() Then
                Exit Sub
            End If
        End If

        ' Sized by the project day count, so every day returned by i_DayOfItem must fall within
        ' 0..igOrderedTimeSeriesFileCount.
        ReDim iActiveFeedsPerDay(igOrderedTimeSeriesFileCount)

        ' Called before the loop reads igFeedOfItem and i_DayOfItem.
        LoadAllItemFeedIndexes()

        ReDim IsActiveFeed(igFeedCount)
        ' Records which flags were set, so only those are reset at each day change instead of the
        ' whole array. Feed IDs run 0..igFeedCount, which is at most igFeedCount+1 distinct
        ' values.
        ReDim iFeedsToClear(igFeedCount + 1)

        ' Stays -1 when no subproject is selected, so the item test below passes for every item.
        iItemSubProjectStatus = -1
        For iItemNum = 1 To igLastFeedItemIDUsed
            If bgSubProjectSelected Then iItemSubProjectStatus = igSubProjectItemSelected(iItemNum)
            If iItemSubProjectStatus Then 'Only count items in selected subproject
                iThisDayID = i_DayOfItem(iItemNum) 'Get day of item
                ' The starting day is 0, so the first change finds no feeds and records nothing.
                If iThisDayID <> iCurrentDayID Then
                    'New Day
                    If iFeedCount > 0 Then
                        ' Feed 0 is counted in the flags but excluded from the result: day 3 with
                        ' feeds 0, 2 and 5 records 2.
                        If IsActiveFeed(0) Then
                            iActiveFeedsPerDay(iCurrentDayID) = iFeedCount - 1
                        Else
                            iActiveFeedsPerDay(iCurrentDayID) = iFeedCount
                        End If
                        'Clear flags
                        For iFeedNum = 1 To iFeedCount
                            ' Clears the flags set for the finished day; feeds 2, 5 and 2 on one
                            ' day give iFeedCount 2 and reset only flags 2 and 5.
                            IsActiveFeed(iFeedsToClear(iFeedNum)) = 0
                        Next iFeedNum

                        iFeedCount = 0
                    End If

                    iCurrentDayID = iThisDayID
                End If

                iFeedNum = igFeedOfItem(iItemNum)

                If IsActiveFeed(iFeedNum) Then
                    'Already counted!
                Else
                    iFeedCount = iFeedCount + 1
                    iFeedsToClear(iFeedCount) = iFeedNum
                    IsActiveFeed(iFeedNum) = True

                End If
            End If
        Next iItemNum

        'Record last day
        If iFeedCount > 0 Then
            If IsActiveFeed(0) Then
                iActiveFeedsPerDay(iCurrentDayID) = iFeedCount - 1
            Else
                iActiveFeedsPerDay(iCurrentDayID) = iFeedCount
            End If
        End If

        Exit Sub


ErrorHandler:

        MsgBox("System error [CountActiveFeedsPerDay]: results will probably be incorrect." & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Feed counterpart of LoadCountOfItemsInCurrentSubProjectPerDay, with the same build-on-miss,
    ''' warning and sizing rules, applied to igSubProjectDailyFeedCount.
    ''' </summary>
    Public Sub LoadCountOfFeedsInCurrentSubProjectPerDay(ByRef sFileName As String)

        Dim iDayCount As Integer
        Dim iDayNum As Integer

        If Not File.Exists(sFileName) Then
            'Need to count it...

            CountActiveFeedsInSubprojectPerDay(igSubProjectDailyFeedCount)
            SaveCountOfFeedsInCurrentSubProjectPerDay(sFileName)
        End If
        ' With no subproject selected nothing is counted or saved.
        If Not File.Exists(sFileName) Then Exit Sub

        FileOpen(1, sFileName, OpenMode.Binary, OpenAccess.Read)
        FileGet(1, iDayCount)
        If iDayCount <> igOrderedTimeSeriesFileCount Then
            MsgBox("[LoadCountOfFeedsInCurrentSubProjectPerDay] Error! Number of days in subproject is not the same as the number of days in the project! iDayCount <> igOrderedTimeSeriesFileCount" & Str(iDayCount) & " <>" & Str(igOrderedTimeSeriesFileCount))
        End If

        If iDayCount < igOrderedTimeSeriesFileCount Then
            ReDim igSubProjectDailyFeedCount(igOrderedTimeSeriesFileCount)
        Else
            ReDim igSubProjectDailyFeedCount(iDayCount)
        End If

        For iDayNum = 1 To iDayCount
            FileGet(1, igSubProjectDailyFeedCount(iDayNum))
        Next iDayNum

        FileClose(1)

    End Sub

    ''' <summary>
    ''' Deletes a subproject file and its two per-day sidecars. If the main file exists and the user
    ''' declines, it returns 0 and deletes nothing. If the main file is missing, the sidecars are
    ''' still removed. Success returns True, which as an Integer is -1. An error shows a message and
    ''' leaves the function with its default 0.
    ''' </summary>
    Public Function i_DeleteSubprojectFilesIfAnyExist(ByRef sFileNameAndPath As String) As Integer
        On Error GoTo ErrorHandler

        If File.Exists(sFileNameAndPath) = False Then
        Else
            If MsgBox("Are you sure you wish to delete the subproject " & sFileNameAndPath & "? You will not be able to recover it, once deleted.", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Kill(sFileNameAndPath)
            Else
                Return 0
            End If

        End If
        If File.Exists(sFileNameAndPath & ".perday.da1") Then
            Kill(sFileNameAndPath & ".perday.da1")
        End If
        If File.Exists(sFileNameAndPath & ".perday.da2") Then
            Kill(sFileNameAndPath & ".perday.da2")
        End If

        Return True


ErrorHandler:

        MsgBox("Error attempting to delete subproject! Can't delete." & vbCrLf & Err.Description)

    End Function

    ''' <summary>
    ''' Resets bgItemIsSpam to igLastFeedItemIDUsed + 1 cleared flags, then reads Spam.dat (an
    ''' Integer count, then IDs) if it exists. Returns the header count on success, and 0 for a
    ''' missing file or any rejected file. A file rejected part way leaves the flags set so far.
    ''' </summary>
    Public Function i_LoadSpamList() As Integer
        Dim sSpamListFilename As String
        Dim iTempSpamCount, iCount, iTempItemNum As Integer
        sSpamListFilename = sgSubprojectFolder & "\Spam.dat"

        ReDim bgItemIsSpam(igLastFeedItemIDUsed)
        If File.Exists(sSpamListFilename) Then
            Try
                FileOpen(1, sSpamListFilename, OpenMode.Binary, OpenAccess.Read)

                FileGet(1, iTempSpamCount)
                If iTempSpamCount > igLastFeedItemIDUsed Then
                    MsgBox("Fatal error! Spam tweet list contains more items " & iTempSpamCount & " than currently loaded!" & igLastFeedItemIDUsed & vbCrLf & sSpamListFilename)
                    FileClose(1)
                    Return 0
                End If

                For iCount = 1 To iTempSpamCount

                    FileGet(1, iTempItemNum)
                    If iTempItemNum <= igLastFeedItemIDUsed Then
                        bgItemIsSpam(iTempItemNum) = True
                    Else
                        MsgBox("Fatal error! Spam tweet list contains higher numbered item " & iTempItemNum & " than currently loaded!" & igLastFeedItemIDUsed & vbCrLf & sSpamListFilename)
                        FileClose(1)
                        Return 0
                    End If
                Next iCount

                FileClose(1)
                Return iTempSpamCount
            Catch ex As Exception
                MsgBox("Failed to load spam list!" & vbCrLf & ex.Message, 0, "LoadSpamList")
            End Try

        End If
        Return 0
    End Function

    ''' <summary>
    ''' Writes bgItemIsSpam to Spam.dat as a count followed by the flagged IDs in ascending order.
    ''' If the array is missing or shorter than the item range, an empty list (count 0) is written
    ''' instead. The file is not deleted first, but i_LoadSpamList reads only as many IDs as the
    ''' header states, so leftover bytes after them are not read.
    ''' </summary>
    Public Sub SaveSpamList()
        Dim sSpamListFilename As String
        Dim iTempSpamCount, iCount As Integer
        sSpamListFilename = sgSubprojectFolder & "\Spam.dat"
        If Directory.Exists(sgSubprojectFolder) = False Then Directory.CreateDirectory(sgSubprojectFolder)

        If bgItemIsSpam Is Nothing OrElse UBound(bgItemIsSpam) < igLastFeedItemIDUsed Then
            Try
                FileOpen(2, sSpamListFilename, OpenMode.Binary, OpenAccess.Write)
                ' The literal 0 is an Integer, so this writes the same four-byte count header the
                ' loader expects.
                FilePut(2, 0)
                FileClose(2)
            Catch ex As Exception
                MsgBox("Cannot create or save to file " & sSpamListFilename & vbCrLf & ex.Message, 0, "SaveSpamList")
            End Try
        Else
            ' Counting comes first because the count header must precede the IDs.
            For iCount = 1 To igLastFeedItemIDUsed
                If bgItemIsSpam(iCount) Then iTempSpamCount = iTempSpamCount + 1
            Next iCount
            Try
                FileOpen(2, sSpamListFilename, OpenMode.Binary, OpenAccess.Write)
                FilePut(2, iTempSpamCount)
                For iCount = 1 To igLastFeedItemIDUsed
                    If bgItemIsSpam(iCount) Then FilePut(2, iCount)
                Next iCount
                FileClose(2)
            Catch ex As Exception
                MsgBox("Cannot create or save to file " & sSpamListFilename & vbCrLf & ex.Message, 0, "SaveSpamList")
            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Writes the current item flags in the binary subproject layout: the count of flagged items,
    ''' then their IDs in ascending order. It neither deletes an existing file first nor reloads the
    ''' result. Any error shows a message.
    ''' </summary>
    Public Sub SaveCurrentlySelectedItemsAsProject(ByRef sFileName As String)
        Dim iSelectedItemCount As Integer
        On Error GoTo ErrorHandler

        Dim iItemNum As Integer
        For iItemNum = 1 To igLastFeedItemIDUsed
            If igSubProjectItemSelected(iItemNum) Then
                iSelectedItemCount = iSelectedItemCount + 1
            End If
        Next iItemNum

        FileOpen(2, sFileName, OpenMode.Binary, OpenAccess.Write)
        'Write data to file by getting them from these vars, in order
        FilePut(2, iSelectedItemCount)
        For iItemNum = 1 To igLastFeedItemIDUsed
            If igSubProjectItemSelected(iItemNum) Then

                FilePut(2, iItemNum)

            End If
        Next iItemNum

        FileClose(2)

        Exit Sub


ErrorHandler:

        MsgBox("Cannot create file " & sFileName & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Builds a multi-line summary: name, list kind, item count, then one line per day with feed
    ''' count, item count and the day's file name. Str puts a leading space before non-negative
    ''' numbers, so 12 and 340 print as " 12 340" before the name. Both daily count arrays must
    ''' reach igOrderedTimeSeriesFileCount, which the per-day loaders ensure after a load.
    ''' </summary>
    Public Sub GetSubProjectInfo(ByRef sInfo As String)
        Dim iCount As Integer
        If bgSubProjectSelected Then
            sInfo = sgSubProjectName

            If bgSubProjectFeedListSelected Then
                sInfo = sInfo & vbCrLf & "Feed list subproject" & vbCrLf & Format(igSubProjectFeedSelectedCount) & " feeds selected."
            Else
                sInfo = sInfo & vbCrLf & "Item list subproject"
            End If
            sInfo = sInfo & vbCrLf & Format(igSubProjectItemsCount) & " items selected" & vbCrLf & "Feeds Items Day"
            For iCount = 1 To igOrderedTimeSeriesFileCount
                sInfo = sInfo & vbCrLf & Str(igSubProjectDailyFeedCount(iCount)) &
                Str(igSubProjectDailyItemCount(iCount)) & " " & sgOrderedTimeSeriesFileName(iCount)

            Next iCount
        Else
            sInfo = "No project selected"
        End If
    End Sub
    ''' <summary>
    ''' Writes a tab-separated text file with a header and one "ID&lt;tab&gt;URL" line for each
    ''' flagged feed. An existing file is replaced only after the user answers Yes; Output mode
    ''' truncates it.
    ''' </summary>
    Public Sub SaveURLsOfCurrentlySelectedFeeds(ByRef sFeedURLListFileName As String)
        Dim iCount As Integer
        If File.Exists(sFeedURLListFileName) Then
            If MsgBox("Are you sure you wish to overwrite the file ", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
        End If
        FileOpen(2, sFeedURLListFileName, OpenMode.Output)
        PrintLine(2, "Feed ID" & vbTab & "Feed URL")
        For iCount = 1 To igFeedCount
            If igSubProjectFeedSelected(iCount) Then
                PrintLine(2, Format(iCount) & vbTab & sgFeedURL(iCount))
            End If
        Next iCount
        FileClose(2)
    End Sub
End Module
