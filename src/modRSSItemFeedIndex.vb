Option Strict Off
Option Explicit On
Module modRSSItemFeedIndex
    ''' <summary>
    ''' Indexed by item ID from 0 to igLastFeedItemIDUsed. 0 means the item ID was not met in any
    ''' time series file.
    ''' </summary>
    Public igFeedOfItem() As Integer ' The RSS feed ID, ie iFeedID, for an RSS Item,ie iItemID. ie., the source of iItemID
    Public igFeedIndexItemList() As Integer              'A list of RSS Item IDs, ie iItemID, sorted into FeedID order
    ''' <summary>
    ''' The items of feed f sit at positions igFeedIndexEndPosOfFeedItemIDs(f - 1) + 1 to
    ''' igFeedIndexEndPosOfFeedItemIDs(f) of igFeedIndexItemList. Entry 0 is the number of feed-0
    ''' items (unused item IDs), which fill the first positions. An empty feed has the same end as
    ''' the feed before it.
    ''' </summary>
    Public igFeedIndexEndPosOfFeedItemIDs() As Integer   'e.g. if igFeedIndexItemList(igFeedIndexEndPosOfFeedItemIDs(100))=8209398 then
    ''' <summary>
    ''' Indexed by item ID and filled by LoadSentimentStrengths, which also sets bgEmoLoaded.
    ''' </summary>
    Public igItemPosEmo() As Integer 'alinks sentiment strengths for each item
    Public igItemNegEmo() As Integer
    Public bgEmoLoaded As Boolean

    ''' <summary>
    ''' Indexed by item ID 1 to igLastFeedItemIDUsed; slot 0 stays 0.
    ''' </summary>
    Public igItemLength() As Integer
    Public bgItemLengthsLoaded As Boolean

    ''' <summary>
    ''' Number of items in the feed divided by the number of ordered time series files. Example: end
    ''' positions 120 for this feed and 90 for the one before, over 30 files, give 1.0. iFeedID must
    ''' be at least 1 and the index loaded. With no files the Double division gives Infinity or NaN
    ''' rather than an error.
    ''' </summary>
    Public Function f_PostsPerDay(ByRef iFeedID As Integer) As Double
        f_PostsPerDay = CDbl((igFeedIndexEndPosOfFeedItemIDs(iFeedID) - igFeedIndexEndPosOfFeedItemIDs(iFeedID - 1))) / igOrderedTimeSeriesFileCount
    End Function
    ''' <summary>
    ''' Needs igFeedOfItem and both index arrays loaded. Feed-0 positions are skipped, so for a
    ''' consistent index the check count plus the feed-0 count equals igLastFeedItemIDUsed.
    ''' </summary>
    Public Sub CheckSavedIndex()
        'checks saved FeedOfItem() and Index() to see if the Feed firstly is actually different, i.e. does not include the same itemID in two or more feeds,  as it should for all feedIDs. So check FeedOfItem(Index(i+1))=FeedOfItem(FeedIndexEndPosOfFeedIDs(j) - each Index(i) for each Feed j
        'and it includes all itemIDs 1 ... up to the end of the last feed...
        'then it goes through the file System in a directory, checks each Feed and Item
        Dim iItemPos As Integer
        Dim iFeedID As Integer
        Dim icount As Integer

        ' Output mode overwrites this listing on every run.
        FileOpen(1, "C:\feedcheck.txt", OpenMode.Output)
        PrintLine(1, "FeedID" & vbTab & "igFeedOfItem(igFeedIndexItemList(iItemPos))" & vbTab & "ItemPos" & vbTab & "igFeedIndexItemList(iItemPos)")
        For iFeedID = 1 To igFeedCount
            For iItemPos = igFeedIndexEndPosOfFeedItemIDs(iFeedID - 1) + 1 To igFeedIndexEndPosOfFeedItemIDs(iFeedID)
                PrintLine(1, Str(iFeedID) & vbTab & Str(igFeedOfItem(igFeedIndexItemList(iItemPos))) & vbTab & Str(iItemPos) & vbTab & Str(igFeedIndexItemList(iItemPos)))
                If igFeedOfItem(igFeedIndexItemList(iItemPos)) <> iFeedID Then
                    ' Cancel stops at this mismatch; OK goes on checking.
                    If MsgBox("CheckSavedIndex Feed/Item error! igFeedOfItem(igFeedIndexItemList(iItemPos)) <> iFeedID" & vbCrLf & Str(igFeedOfItem(igFeedIndexItemList(iItemPos))) & " <>" & Str(iFeedID) & vbCrLf & "Itempos=" & Str(iItemPos) & " igfeedindexitemlist(itempos)=" & Str(igFeedIndexItemList(iItemPos)) & vbCrLf & "FeedID=" & Str(iFeedID) & vbCrLf & "FeedItemPosStart=" & Str(igFeedIndexEndPosOfFeedItemIDs(iFeedID - 1) + 1) & vbCrLf & "FeedItemPosEnd=" & Str(igFeedIndexEndPosOfFeedItemIDs(iFeedID)) & vbCrLf & "TotalChecksSoFar=" & Str(icount), MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        FileClose(1)
                        Exit Sub
                    End If
                End If
                icount += 1
            Next iItemPos
        Next iFeedID
        FileClose(1)

        MsgBox("Index checked!" & Str(icount) & " checks out of" & Str(igLastFeedItemIDUsed) & vbCrLf & "Feeds of ID zero (i.e. unused Item IDs): " & Str(igFeedIndexEndPosOfFeedItemIDs(0)), MsgBoxStyle.OkOnly)
    End Sub
    Public Sub LoadFeedIDsOfAllItemsFromTimeSeriesPlainTextFiles()
        'reads from ordered plain text time series files to link ItemID to FeedID
        Dim sPlainText As String
        Dim sFilename As String
        Dim dtPublicationDateUTC As Date
        Dim iItemID As Integer
        Dim iFeedID As Integer
        Dim iFileNum As Integer
        Dim iItemLength As Integer
        Dim sLine As String
        Dim xmlRSSFeedItemsRead As System.IO.StreamReader

        On Error GoTo LoadFeedIDsOfAllItemsFromFile_Error

        sPlainText = sgRSSDataFolder & sgActiveProject & "time series plain text\"
        'get filenames of time series files
        LoadTimeSeriesFileListIntoGlobalVariables(0)

        ' Item IDs index igFeedOfItem directly, so igLastFeedItemIDUsed must already hold the
        ' highest item ID.
        If igLastFeedItemIDUsed = 0 Then
            MsgBox("System error! igLastFeedItemIDUsed=0")
            Exit Sub
        End If
        ' ReDim drops earlier contents and zero-fills, so every ID not found in the files ends
        ' with feed 0.
        ReDim igFeedOfItem(igLastFeedItemIDUsed)

        For iFileNum = 1 To igOrderedTimeSeriesFileCount
            'update window title
            mdiMain.DefInstance.Text = Format(iFileNum, "") & "/" & Format(igOrderedTimeSeriesFileCount, "")
            System.Windows.Forms.Application.DoEvents()

            xmlRSSFeedItemsRead = New System.IO.StreamReader(sPlainText & sgOrderedTimeSeriesFileName(iFileNum) & ".xml")
            sFilename = xmlRSSFeedItemsRead.ReadLine
            Do While sFilename IsNot Nothing
                If InStr(sFilename, "<!--itemstart ") > 0 Then
                    ExtractDataFromFeedItemHeading(sFilename, dtPublicationDateUTC, iItemID, iFeedID, iItemLength, False, sLine, "")
                    ' Stops at the first ID beyond the array. igFeedOfItem then holds only what
                    ' was read so far.
                    If iItemID > igLastFeedItemIDUsed Then
                        MsgBox("LoadFeedIDsOfAllItems fatal error! Item ID" & Str(iItemID) & " in file" & sPlainText & sgOrderedTimeSeriesFileName(iFileNum) & ".xml is bigger than the assumed max value from time series file: " & Str(igLastFeedItemIDUsed))
                        xmlRSSFeedItemsRead.Close()
                        Exit Sub
                    Else
                        ' A later heading with the same item ID overwrites the earlier feed ID.
                        igFeedOfItem(iItemID) = iFeedID
                    End If
                End If
                sFilename = xmlRSSFeedItemsRead.ReadLine
            Loop
            xmlRSSFeedItemsRead.Close()
        Next iFileNum
        Exit Sub

LoadFeedIDsOfAllItemsFromFile_Error:
        MsgBox("LoadFeedIDsOfAllItems fatal error! Perhaps can't find or open " & sPlainText & sgOrderedTimeSeriesFileName(iFileNum) & ".xml" & vbCrLf & Err.Description)
        If xmlRSSFeedItemsRead IsNot Nothing Then xmlRSSFeedItemsRead.Close()
    End Sub
    Public Sub SaveFeedIDsOfAllItems()
        'save igFeedOfItems() to file System
        Dim iItemID As Integer
        Dim sFilename As String
        Dim sFolder As String

        sFolder = sgRSSDataFolder & sgActiveProject & "Item and Feed IDs"
        If Not System.IO.Directory.Exists(sFolder) Then
            Try
                System.IO.Directory.CreateDirectory(sFolder)
            Catch excep As Exception
                MsgBox("System error - cannot create folder: " & sFolder & "", MsgBoxStyle.Critical, "SaveFeedIDsOfAllItems")
                Exit Sub
            End Try
        End If

        sFilename = sFolder & "\ListOfFeedIDsOfAllItems.dat"
        ' Deleted first because Binary-mode FileOpen does not truncate an existing file.
        If System.IO.File.Exists(sFilename) Then
            System.IO.File.Delete(sFilename)
        End If
        ' Layout is one Integer count N, then N + 1 Integer feed IDs for item IDs 0 to N.
        ' LoadFeedIDsOfAllItemsFromFile reads it back the same way.
        FileOpen(2, sFilename, OpenMode.Binary, OpenAccess.Write)
        FilePut(2, igLastFeedItemIDUsed)
        If igFeedOfItem Is Nothing Then
            FilePut(2, 0)
        Else
            For iItemID = 0 To igLastFeedItemIDUsed
                FilePut(2, igFeedOfItem(iItemID))
            Next iItemID
        End If
        FileClose(2)
    End Sub
    Public Sub MakeOrLoadItemLengths()
        Dim sFilename As String
        ' Lengths are built or read only once per run unless bgItemLengthsLoaded is reset.
        If bgItemLengthsLoaded Then Exit Sub 'already loaded
        sFilename = sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\ItemLengths.txt"
        ' Building reads every item, so the result is cached in ItemLengths.txt and later runs
        ' load that file. The cache is used as is until the file is removed.
        If Not System.IO.File.Exists(sFilename) Then
            MakeItemLengths()
            Call SaveItemLengths(sFilename)
        Else
            LoadLengthsOfAllItemsFromFile(sFilename)
        End If
    End Sub
    Public Sub MakeItemLengths()
        Dim igItemID As Integer

        ReDim igItemLength(igLastFeedItemIDUsed)
        For igItemID = 1 To igLastFeedItemIDUsed
            igItemLength(igItemID) = i_GetRSSItemFromIDFastForwardSequentialJustLength(igItemID)
        Next igItemID
        bgItemLengthsLoaded = True
    End Sub
    Public Sub SaveItemLengths(ByRef sLengthFileName As String)
        'just saves time series exact line versions as plain text; no XML wrapper
        Dim xmllengths As System.IO.StreamWriter
        Dim iItemID As Integer

        xmllengths = New System.IO.StreamWriter(sLengthFileName, False)
        ' This header is the line the loader discards first.
        xmllengths.WriteLine("ItemID" & vbTab & "Length")
        For iItemID = 1 To igLastFeedItemIDUsed
            xmllengths.WriteLine(CStr(iItemID) & vbTab & CStr(igItemLength(iItemID)))
        Next iItemID
        xmllengths.Close()
    End Sub
    Private Sub LoadLengthsOfAllItemsFromFile(ByRef sLengthFileName As String)
        'read lengths of all items from time series file
        Dim xmIDs As System.IO.StreamReader
        Dim sLine As String
        Dim sParts() As String
        Dim iID As Integer

        If igLastFeedItemIDUsed < 1 Then
            MsgBox("No items loaded! Last ID is 0!", MsgBoxStyle.OkOnly, "LoadLengthsOfAllItemsFromFile")
            Exit Sub
        End If

        Try
            xmIDs = New System.IO.StreamReader(sLengthFileName)
            ' The array is only replaced after the file opened, so a missing file leaves earlier
            ' lengths untouched.
            ReDim igItemLength(igLastFeedItemIDUsed)
        Catch excep As Exception
            MsgBox("Error loading file " & sLengthFileName & vbCrLf & excep.Message)
            Exit Sub
        End Try

        sLine = xmIDs.ReadLine
        ' The first line is a header and is discarded. An empty file leaves all lengths 0 but
        ' still marks them loaded.
        If sLine IsNot Nothing Then sLine = xmIDs.ReadLine 'wrapper line

        Do While sLine IsNot Nothing
            If sLine <> "" Then
                sParts = sLine.Split(vbTab)
                iID = CInt(sParts(0))
                ' IDs above igLastFeedItemIDUsed are out of the array's range, so the write fails
                ' inside the Try and the line is ignored. Val gives 0 for a non-numeric length.
                If iID > igLastFeedItemIDUsed Then
                    'i.e. time series file contains zeroes and standard Twitter time series file version
                    Try
                        igItemLength(iID) = CInt(Val(sParts(1)))
                    Catch ex As Exception
                    End Try
                Else
                    igItemLength(iID) = CInt(Val(sParts(1)))
                End If
            End If
            sLine = xmIDs.ReadLine
        Loop
        bgItemLengthsLoaded = True
        xmIDs.Close()
    End Sub
    Public Sub LoadFeedIDsOfAllItemsFromFile()
        'read from file feed to which each item in the collection belongs
        Dim iTemp As Integer
        Dim sFilename As String
        Dim iItemID As Integer
        Dim iPrevArraySize As Integer

        ' A missing array counts as size 0. Loading is skipped when the upper bound already equals
        ' igLastFeedItemIDUsed, so setting igFeedOfItem to Nothing forces a reread. With
        ' igLastFeedItemIDUsed at 0, nothing is ever loaded.
        If igFeedOfItem IsNot Nothing Then iPrevArraySize = UBound(igFeedOfItem)
        If igLastFeedItemIDUsed = iPrevArraySize Then Exit Sub 'already loaded

        sFilename = sgRSSDataFolder + sgActiveProject + "Item and Feed IDs\ListOfFeedIDsOfAllItems.dat"

        If Not System.IO.File.Exists(sFilename) Then
            ' Only Yes builds the index. No or Cancel leaves igFeedOfItem as it was, possibly
            ' Nothing.
            If MsgBox("System message: Feed[Label]/Item index does not exist, and should be created now?", MsgBoxStyle.YesNoCancel, sFilename) = MsgBoxResult.Yes Then
                Call BuildNewItemFeedIndex()
            End If
        Else
            FileOpen(1, sFilename, OpenMode.Binary, OpenAccess.Read)
            FileGet(1, iTemp)
            ' Count mismatches only change the window title and beep; loading goes on with the
            ' saved count.
            If iTemp > igLastFeedItemIDUsed Then
                mdiMain.DefInstance.Text = "Item label records > #items " & CStr(iTemp) & " " & CStr(igLastFeedItemIDUsed)
                Beep()
            End If
            If iTemp < igLastFeedItemIDUsed Then
                mdiMain.DefInstance.Text = "Last " & CStr(igLastFeedItemIDUsed - iTemp) & " label records not saved in " & sFilename
                Beep()
            End If
            Try
                ' WaitForPendingFinalizers only waits for finalizers already queued and does not
                ' itself start a collection.
                GC.WaitForPendingFinalizers()
                ' Sized to the saved count, which may differ from igLastFeedItemIDUsed. End in the
                ' Catch stops the whole program.
                ReDim igFeedOfItem(iTemp) 'igFeedOfItem is the last itemID stored or, if not all stored, igLastFeedItemIDUsed
            Catch excep As Exception
                MsgBox("System error. Can't create array for " & Format(iTemp, "#,###,###") & " numbers. Please try again on a compuer with more memory.", MsgBoxStyle.OkOnly, "LoadFeedIDsOfAllItemsFromFile")
                End
            End Try
            ' Reads iTemp + 1 Integers, matching the layout written by SaveFeedIDsOfAllItems.
            FileGet(1, igFeedOfItem)
            FileClose(1)
            ' A zero for the last item ID triggers the offer to shift. The loop runs downward so
            ' each value is copied before it is overwritten: stored values 5, 7, 0 become 5, 5, 7,
            ' moving every feed ID up by one item ID while slot 0 keeps its value.
            If igFeedOfItem(iTemp) = 0 Then
                If iTemp = 0 Then
                    MsgBox("No items found to index or indexing error.")
                    End
                End If
                If MsgBox("[igFeedOfItem(iTotalItems) = 0] Adjust for old feed IDs?", MsgBoxStyle.YesNoCancel, "Say yes only if index created before 27 July, 2006") = MsgBoxResult.Yes Then
                    For iItemID = iTemp To 1 Step -1
                        igFeedOfItem(iItemID) = igFeedOfItem(iItemID - 1)
                    Next iItemID
                    If MsgBox("Save the new data? Say yes unless you are running from a DVD or CD", MsgBoxStyle.YesNoCancel, "Feed Index potentially a problem") = MsgBoxResult.Yes Then
                        Call SaveFeedIDsOfAllItems()
                    End If
                End If
            End If
            'let's assume no array index files are being saved in the same feed !
            'if iTemp < startscreen!cmbitemid.maxvalue then fill up the rest of the array so no error when checking later
            If iTemp < igLastFeedItemIDUsed Then
                Try
                    GC.WaitForPendingFinalizers()
                    ' ReDim Preserve keeps the loaded values and zero-fills the new slots, so IDs
                    ' not yet saved read as feed 0 instead of going out of range. If the saved
                    ' count was larger, the array stays larger and the next call reloads because
                    ' the sizes differ.
                    ReDim Preserve igFeedOfItem(igLastFeedItemIDUsed)
                Catch excep As Exception
                    MsgBox("System error. Can't extend array for " & Format(igLastFeedItemIDUsed, "#,###,###") & " numbers. Please try again using the high memory version of Mozdeh available at:" & vbCrLf & twitter.sgMozdehUrl & "installation.html" & vbCrLf & vbCrLf & excep.Message, MsgBoxStyle.OkOnly, "LoadFeedIDsOfAllItemsFromFile")
                    End
                End Try
            End If
        End If
    End Sub
    Public Sub SaveIndexOfFeedsOfAllItems()
        'index all items into feed number order
        'aim: so that for FeedID = 1 to igFeedCount
        '   the list of Items that are in this feed can be obtained very quickly
        '   from Index(igFeedIndexEndPosOfFeedIDs(FeedID-1)+1 TO igFeedIndexEndPosOfFeedIDs(FeedID))
        Dim iItemID As Integer
        Dim sParentFile As String
        Dim sFile As String
        Dim iPriorFeedID As Integer
        Dim i As Integer
        Dim iFeedIndexItemList(igLastFeedItemIDUsed) As Integer

        For iItemID = 1 To igLastFeedItemIDUsed
            iFeedIndexItemList(iItemID) = iItemID
        Next iItemID
        ' Sorts positions 1 to igLastFeedItemIDUsed by feed ID. The list written below is then the
        ' item IDs grouped by feed, with unused IDs (feed 0) first.
        Sort.QuickSortNumbersWithNumbers(igFeedOfItem, iFeedIndexItemList, 1, igLastFeedItemIDUsed)

        sFile = sgRSSDataFolder + sgActiveProject + "Item and Feed IDs\ListOfItemIDsOfAllFeeds.dat"
        ' Binary-mode FileOpen does not truncate an existing file, so the old files are deleted
        ' first to keep stale trailing values out of a shorter new file.
        If System.IO.File.Exists(sFile) Then System.IO.File.Delete(sFile)

        sParentFile = sgRSSDataFolder + sgActiveProject + "Item and Feed IDs\ListOfItemIDsOfAllFeeds_FeedPtrs.dat"
        If System.IO.File.Exists(sParentFile) Then System.IO.File.Delete(sParentFile)

        FileOpen(2, sFile, OpenMode.Binary, OpenAccess.Write)
        ' Each file starts with a count: igLastFeedItemIDUsed for the item list, igFeedCount for
        ' the pointer file.
        FilePut(2, igLastFeedItemIDUsed)
        FileOpen(3, sParentFile, OpenMode.Binary, OpenAccess.Write)
        FilePut(3, igFeedCount)

        iPriorFeedID = -1

        For iItemID = 1 To igLastFeedItemIDUsed
            FilePut(2, iFeedIndexItemList(iItemID))
            'write an index into array above on each change in igFeedOfItem()... so 0s are skipped easily and all items of a feed can be gotten easily and quickly
            'for each itempos get the item
            'the array is presorted so that igFeedOfItem() has all 0s in pos zero then all feed0 items then fill0 then feed 1 items, etc...
            If igFeedOfItem(iItemID) <> igFeedOfItem(iItemID - 1) Then
                If igFeedOfItem(iItemID) <> 0 Then
                    ' On a change of feed, this writes the position just before the change for
                    ' every feed index from the last one written up to one below the new feed. So
                    ' pointer f holds the end position of feed f, and a feed with no items repeats
                    ' the previous end. Example: sorted feeds 0,0,1,2,2,3 with igFeedCount 4 give
                    ' pointers 2,3,5,6,6, so feed 2 spans positions 4 to 5 and feed 4 is the empty
                    ' range 7 to 6.
                    For i = iPriorFeedID + 1 To igFeedOfItem(iItemID) - 1
                        FilePut(3, iItemID - 1)
                    Next i
                    iPriorFeedID = igFeedOfItem(iItemID) - 1
                End If
            End If
        Next iItemID
        ' Gives the last feed with items, and every higher feed ID, the final position. When no
        ' feed ID exceeds igFeedCount, the pointer file thus holds igFeedCount + 1 values (0 to
        ' igFeedCount) after its count, which is what LoadIndexOfFeedsOfAllItemsFromFile reads.
        For i = iPriorFeedID + 1 To igFeedCount
            FilePut(3, igLastFeedItemIDUsed)
        Next i
        FileClose(2, 3)

        ' The loop above relies on igFeedOfItem being in feed order after the sort, so the array
        ' is cleared and reloaded from ListOfFeedIDsOfAllItems.dat to get back item-ID order.
        ' Clearing it also gets past the already-loaded check in LoadFeedIDsOfAllItemsFromFile.
        ' That file must be saved before this method runs.
        igFeedOfItem = Nothing 'igFeedIndexItemList() and igFeedOfItem are the same size
        LoadFeedIDsOfAllItemsFromFile()
    End Sub
    Public Sub LoadIndexOfFeedsOfAllItemsFromFile()
        Dim iTemp As Integer
        Dim iTempFeedCount As Integer
        Dim iItemID As Integer
        Dim iFeed As Integer
        Dim iListSize As Integer
        Dim sFilename As String
        Dim sParentFilename As String

        Try
            ' UBound on a Nothing array raises, and the empty Catch lets the first call go on to
            ' load. The list counts as loaded whenever it is at least igLastFeedItemIDUsed long,
            ' so rewritten index files are only reread after igFeedIndexItemList is cleared.
            iListSize = UBound(igFeedIndexItemList)
            If igLastFeedItemIDUsed <= iListSize Then Exit Sub 'already loaded
        Catch excep As Exception
        End Try

        sFilename = sgRSSDataFolder + sgActiveProject + "Item and Feed IDs\ListOfItemIDsOfAllFeeds.dat"
        If Not System.IO.File.Exists(sFilename) Then Exit Sub 'index not built, e.g. the offer to build it was declined
        FileOpen(1, sFilename, OpenMode.Binary, OpenAccess.Read)
        FileGet(1, iTemp)
        If iTemp <> igLastFeedItemIDUsed Then
            mdiMain.DefInstance.Text = "Warning: #tweets in Tweeter/Tweetee list <> #tweets loaded " & CStr(iTemp) & " <> " & CStr(igLastFeedItemIDUsed)
        End If
        Do
            Try
                ReDim igFeedIndexItemList(iTemp)
            Catch excep As Exception
                MsgBox("System error - can't find enough memory to store all " & CStr(iTemp) & " results, sorry." & vbCrLf & excep.Message, MsgBoxStyle.OkOnly, "LoadIndexOfFeedsOfAllItemsFromFile")
                ' Halves the request after a failed allocation and retries. With Option Strict Off
                ' the Double result is rounded to an Integer, e.g. 15 / 2 = 7.5 becomes 8. Below
                ' 10 the whole program ends. After a reduction only the first iTemp positions are
                ' read from the file.
                iTemp = iTemp / 2
                If iTemp < 10 Then End
                Continue Do
            End Try
            Exit Do
        Loop
        For iItemID = 1 To iTemp
            FileGet(1, igFeedIndexItemList(iItemID))
        Next iItemID
        FileClose(1)

        sParentFilename = sgRSSDataFolder + sgActiveProject + "Item and Feed IDs\ListOfItemIDsOfAllFeeds_FeedPtrs.dat"
        FileOpen(1, sParentFilename, OpenMode.Binary, OpenAccess.Read)
        FileGet(1, iTempFeedCount)
        If iTempFeedCount <> igFeedCount Then
            mdiMain.DefInstance.Text = "Error! iTotalFeeds<>TotalFeeds saved in " & sParentFilename
        End If
        ' Sized to the larger of the saved and current feed counts so any current feed ID is in
        ' range. Slots beyond the saved count stay 0.
        If iTempFeedCount < igFeedCount Then
            ReDim igFeedIndexEndPosOfFeedItemIDs(igFeedCount)
        Else
            ReDim igFeedIndexEndPosOfFeedItemIDs(iTempFeedCount)
        End If

        ' Reads the saved count + 1 pointers, entries 0 to the saved count, as
        ' SaveIndexOfFeedsOfAllItems writes them.
        For iFeed = 0 To iTempFeedCount
            FileGet(1, igFeedIndexEndPosOfFeedItemIDs(iFeed))
        Next iFeed
        FileClose(1)
    End Sub
    Public Sub CheckSavedFeedIDsForItemIDsInPlainTextFile()
        'check saved ids in item feed database with those in the plain text files
        Dim iItemID As Integer
        Dim iFeedID As Integer
        Dim sPlainText As String
        Dim iFileNum As Integer
        Dim sLine As String
        Dim dtPublicationDateUTC As Date
        Dim DatePart As String
        Dim iItemLength As Integer

        On Error GoTo CheckSavedIndex_Error

        sPlainText = sgRSSDataFolder & sgActiveProject & "time series plain text\"
        'get filenames of time series files
        LoadTimeSeriesFileListIntoGlobalVariables(0)

        If igLastFeedItemIDUsed = 0 Then
            MsgBox("Error! igLastFeedItemIDUsed=0")
            Exit Sub
        End If

        ' igFeedOfItem must be loaded. A Nothing array makes UBound raise and jumps to the error
        ' handler.
        If UBound(igFeedOfItem) <> igLastFeedItemIDUsed Then
            MsgBox("Warning! UBound(igFeedOfItem()) <> igLastFeedItemIDUsed:" & Str(UBound(igFeedOfItem)) & " <>" & Str(igLastFeedItemIDUsed))
        End If

        ' Output mode overwrites this listing on every run.
        FileOpen(2, "C:\itemfeedlist.txt", OpenMode.Output)
        PrintLine(2, "ItemID" & vbTab & "FeedID")
        For iFileNum = 1 To igOrderedTimeSeriesFileCount
            'update window title
            mdiMain.DefInstance.Text = Format(iFileNum, "") & "/" & Format(igOrderedTimeSeriesFileCount, "")
            System.Windows.Forms.Application.DoEvents()

            FileOpen(1, sPlainText & sgOrderedTimeSeriesFileName(iFileNum) & ".xml", OpenMode.Input)
            Do While Not EOF(1)
                sLine = LineInput(1)
                If InStr(sLine, "<!--itemstart ") > 0 Then
                    ExtractDataFromFeedItemHeading(sLine, dtPublicationDateUTC, iItemID, iFeedID, iItemLength, False, DatePart, "")
                    If iItemID > igLastFeedItemIDUsed Then
                        MsgBox("LoadFeedIDsOfAllItems fatal error! Item ID" & Str(iItemID) & " in file" & sPlainText & sgOrderedTimeSeriesFileName(iFileNum) & ".xml is bigger than the assumed max value from time series file: " & Str(igLastFeedItemIDUsed))
                        FileClose(1, 2)
                        Exit Sub
                    Else
                        PrintLine(2, Str(iItemID) & vbTab & Str(iFeedID))
                        ' Shows one message per mismatching item, with no way to stop early.
                        If igFeedOfItem(iItemID) <> iFeedID Then
                            MsgBox("Error! igFeedOfItem(iItemID) <> iFeedID:" & Str(igFeedOfItem(iItemID)) & " <>" & Str(iFeedID))
                        End If
                    End If
                End If
            Loop
            FileClose(1)
        Next iFileNum
        FileClose(2)
        Exit Sub

CheckSavedIndex_Error:
        MsgBox("CheckSavedIndex fatal error! Perhaps can't find or open " & sPlainText & sgOrderedTimeSeriesFileName(iFileNum) & ".xml" & vbCrLf & Err.Description)
        FileClose(1, 2)
    End Sub
    Public Sub BuildNewItemFeedIndex()
        'this is the main item label index builder
        'adsource index is always loaded; no point in including it as an option here
        mdiMain.DefInstance.Text = "Building new item/feed index"
        System.Windows.Forms.Application.DoEvents()
        If Not System.IO.Directory.Exists(sgRSSDataFolder + sgActiveProject + "\Item and Feed IDs") Then
            System.IO.Directory.CreateDirectory(sgRSSDataFolder + sgActiveProject + "\Item and Feed IDs")
        End If
        'ItemIDs are the same as used in ordered time series plain text files
        Call LoadFeedIDsOfAllItemsFromTimeSeriesPlainTextFiles()
        'igFeedOfItem() now contains all the info needed...
        Call SaveFeedIDsOfAllItems()
        ' Needs ListOfFeedIDsOfAllItems.dat just saved, because it sorts igFeedOfItem and then
        ' restores it from that file.
        Call SaveIndexOfFeedsOfAllItems()
        ' Returns at once here, since the array was just reloaded at full size.
        Call LoadFeedIDsOfAllItemsFromFile()
        ' Reads the two index files just written, unless igFeedIndexItemList is already loaded at
        ' full size.
        Call LoadIndexOfFeedsOfAllItemsFromFile()
    End Sub
    Public Sub LoadAllItemFeedIndexes()
        'Collects all the posts into order by the feed they belong to
        Call LoadFeedIDsOfAllItemsFromFile()
        Call LoadIndexOfFeedsOfAllItemsFromFile()
    End Sub
    Public Sub DeleteItemFeedIndex()
        ' Any error is ignored. The wildcard removes every .dat file in the folder, FeedStats.dat
        ' included; ItemLengths.txt is kept.
        On Error Resume Next
        If Dir(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\" & "*.dat") <> "" Then
            Kill(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\" & "*.dat")
        End If
    End Sub
    Public Sub GetFeedStats(ByRef fMeanPostLength() As Double, ByRef fStdDevPostLength() As Double)
        'get the number of published items in an feed, and the mean length of items.
        Dim iItemCount() As Integer
        Dim iItemID As Integer
        Dim iFeedID As Integer
        Dim iItemLength As Integer
        Dim iText() As Integer
        Dim dSumSq() As Double

        On Error GoTo GetFeedStats_Error
        Call LoadFeedIDsOfAllItemsFromFile()
        ReDim iItemCount(igFeedCount)
        ReDim dSumSq(igFeedCount)
        ReDim fMeanPostLength(igFeedCount)
        ReDim fStdDevPostLength(igFeedCount)
        ' Once FeedStats.dat exists it is read back without recomputing or checking that
        ' igFeedCount still matches. Deleting it, e.g. with DeleteItemFeedIndex, forces a recount.
        If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\FeedStats.dat") Then
            FileOpen(1, sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\FeedStats.dat", OpenMode.Binary, OpenAccess.Read)
            For iFeedID = 1 To igFeedCount
                ' Each record is Double mean, Integer count, Double standard deviation, in the
                ' order written below; reader and writer must change together.
                FileGet(1, fMeanPostLength(iFeedID))
                FileGet(1, iItemCount(iFeedID))
                FileGet(1, fStdDevPostLength(iFeedID))
            Next iFeedID
            FileClose(1)
        Else
            For iItemID = 1 To igLastFeedItemIDUsed
                ' Each feed ID must be from 0 to igFeedCount. Feed-0 items are counted in slot 0,
                ' which is never saved.
                iFeedID = igFeedOfItem(iItemID)
                iItemCount(iFeedID) += 1
                ' Reset so that a length left from the previous item is not reused if the call
                ' does not set it.
                iItemLength = 0
                GetRSSItemFromIDFastForwardSequential_Array(iItemID, iText, iItemLength, 0, False)
                ' fMeanPostLength holds the running sum of lengths until the division below.
                fMeanPostLength(iFeedID) += iItemLength
                dSumSq(iFeedID) += iItemLength ^ 2
            Next iItemID

            For iFeedID = 1 To igFeedCount
                If iItemCount(iFeedID) > 0 Then
                    fMeanPostLength(iFeedID) = fMeanPostLength(iFeedID) / iItemCount(iFeedID)
                    If iItemCount(iFeedID) > 1 Then
                        ' Sample standard deviation from running sums: sqrt((sum of squares - n *
                        ' mean^2) / (n - 1)). Lengths 2, 4, 6 give mean 4, sum of squares 56, and
                        ' (56 - 48) / 2 = 4, so 2. A feed with one item gets -1; a feed with none
                        ' keeps mean and deviation 0.
                        fStdDevPostLength(iFeedID) = Math.Sqrt((dSumSq(iFeedID) - iItemCount(iFeedID) * (fMeanPostLength(iFeedID) ^ 2)) / (iItemCount(iFeedID) - 1))
                    Else
                        fStdDevPostLength(iFeedID) = -1
                    End If
                End If
            Next iFeedID

            FileOpen(1, sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\FeedStats.dat", OpenMode.Binary, OpenAccess.Write)
            For iFeedID = 1 To igFeedCount
                FilePut(1, fMeanPostLength(iFeedID))
                FilePut(1, iItemCount(iFeedID))
                FilePut(1, fStdDevPostLength(iFeedID))
            Next iFeedID
            FileClose(1)

            FileOpen(1, sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\FeedStats.txt", OpenMode.Output)
            PrintLine(1, "Feed" & vbTab & "MeanPostLength" & vbTab & "ItemCount" & vbTab & "StdDevPostLength")
            For iFeedID = 1 To igFeedCount
                PrintLine(1, Format(iFeedID, "") & vbTab & Format(fMeanPostLength(iFeedID), "0.0") & vbTab & Format(iItemCount(iFeedID), "") & vbTab & Format(fStdDevPostLength(iFeedID), "0.00"))
            Next iFeedID
            FileClose(1)
        End If
        Exit Sub

GetFeedStats_Error:
        MsgBox("GetFeedStats system error, probably fatal!" & vbCrLf & vbCrLf & Err.Description, MsgBoxStyle.Critical)
    End Sub
    ''' <summary>
    ''' Compares sURLPart, case-insensitively, as a substring of each item's feed URL. "|" separates
    ''' alternatives, and any match counts. Positions 1 to iItemIDCount are used, and igFeedOfItem
    ''' must be loaded.
    ''' </summary>
    Public Sub RemoveItemsWithWrongURLs(ByVal sURLPart As String, ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByVal bExcludeMatchingParts As Boolean)
        'This removal reduces an item list by sURL. Set iitemids to zero 
        'if its URL does NOT contain sURL, remove zeroes already present in iItemID 
        'if bExcludeSelectedParts is true, remove items for which the URL DOES contain sURL..
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        sURLPart = sURLPart.ToLower.Trim
        If sURLPart = "" Then Exit Sub

        If Not bExcludeMatchingParts Then
            'only include matching urls
            If sURLPart.IndexOf("|") >= 0 Then
                ' Outer bars are trimmed, but "||" yields an empty alternative that is found in
                ' every URL, since IndexOf("") is 0.
                sURLPart = sURLPart.Trim("|"c)
                Dim sFeedURL As String
                Dim sURLParts() As String = sURLPart.Split("|"c)
                Dim i As Integer
                Dim bSpotted As Boolean
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    sFeedURL = sgFeedURL(igFeedOfItem(iItemID(iItem))).ToLower
                    bSpotted = False
                    For i = 0 To UBound(sURLParts)
                        If sFeedURL.IndexOf(sURLParts(i)) >= 0 Then
                            bSpotted = True
                            Exit For
                        End If
                    Next i
                    If Not bSpotted Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            Else
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If sgFeedURL(igFeedOfItem(iItemID(iItem))).ToLower.IndexOf(sURLPart) < 0 Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            End If
        Else
            'only include non-matching urls
            If sURLPart.IndexOf("|") >= 0 Then
                sURLPart = sURLPart.Trim("|"c)
                Dim sFeedURL As String
                Dim sURLParts() As String = sURLPart.Split("|"c)
                Dim i As Integer
                Dim bSpotted As Boolean
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    sFeedURL = sgFeedURL(igFeedOfItem(iItemID(iItem))).ToLower
                    bSpotted = False
                    For i = 0 To UBound(sURLParts)
                        If sFeedURL.IndexOf(sURLParts(i)) >= 0 Then
                            bSpotted = True
                            Exit For
                        End If
                    Next i
                    If bSpotted Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            Else
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If sgFeedURL(igFeedOfItem(iItemID(iItem))).ToLower.IndexOf(sURLPart) >= 0 Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            End If
        End If
        ' Pruning runs only when this call zeroed something. Zeros already in the list stay when
        ' nothing was zeroed.
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    ''' <summary>
    ''' Matching is case-sensitive. A part with "*" after its first character loses its outer stars
    ''' and matches countries starting with the rest, e.g. "United*" keeps "United Kingdom" and
    ''' "United States". A leading "*" is not a wildcard and stays part of the text.
    ''' </summary>
    Public Sub RemoveItemsWithWrongCountry(ByVal sCountry As String, ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)
        'This removal reduces an feed list by country. Set feedids to zero 
        'if its country is not in sCountry, remove zeroes already present in iFeedID ..
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        sCountry = sCountry.Trim
        If sCountry = "" Then Exit Sub

        If sCountry.IndexOf("|") >= 0 Then
            'multiple countries
            Dim sCountryParts() As String = sCountry.Split("|"c)
            Dim i As Integer
            Dim bSpotted As Boolean
            Dim bStartsMatching() As Boolean
            ReDim bStartsMatching(UBound(sCountryParts))
            For i = 0 To UBound(sCountryParts)
                sCountryParts(i) = sCountryParts(i).Trim()
                If sCountryParts(i).IndexOf("*") > 0 Then
                    sCountryParts(i) = sCountryParts(i).Trim("*"c)
                    bStartsMatching(i) = True
                Else
                    bStartsMatching(i) = False
                End If
            Next i
            For iItem = 1 To iItemIDCount
                'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                bSpotted = False
                For i = 0 To UBound(sCountryParts)
                    If bStartsMatching(i) Then
                        If sgFeedCountry(igFeedOfItem(iItemID(iItem))).IndexOf(sCountryParts(i)) = 0 Then
                            bSpotted = True
                            Exit For
                        End If
                    Else
                        If sgFeedCountry(igFeedOfItem(iItemID(iItem))) = sCountryParts(i) Then
                            bSpotted = True
                            Exit For
                        End If
                    End If
                Next i
                If Not bSpotted Then
                    iItemID(iItem) = 0
                    iRemoveCount += 1
                End If
            Next iItem
        Else
            If sCountry.IndexOf("*") > 0 Then
                sCountry = sCountry.Trim("*"c)
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If sgFeedCountry(igFeedOfItem(iItemID(iItem))).IndexOf(sCountry) <> 0 Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            Else
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If sgFeedCountry(igFeedOfItem(iItemID(iItem))) <> sCountry Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            End If
        End If
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    ''' <summary>
    ''' Same matching rules as RemoveItemsWithWrongCountry, applied to sgFeedTopic.
    ''' </summary>
    Public Sub RemoveItemsWithWrongTopic(ByVal sTopic As String, ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)
        'This removal reduces an feed list by topic. Set feedids to zero 
        'if its topic is not in sTopic, remove zeroes already present in iFeedID ..
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        sTopic = sTopic.Trim
        If sTopic = "" Then Exit Sub

        If sTopic.IndexOf("|") >= 0 Then
            'multiple topics
            Dim sTopicParts() As String = sTopic.Split("|"c)
            Dim i As Integer
            Dim bSpotted As Boolean
            Dim bStartsMatching() As Boolean
            ReDim bStartsMatching(UBound(sTopicParts))
            For i = 0 To UBound(sTopicParts)
                sTopicParts(i) = sTopicParts(i).Trim()
                If sTopicParts(i).IndexOf("*") > 0 Then
                    sTopicParts(i) = sTopicParts(i).Trim("*"c)
                    bStartsMatching(i) = True
                Else
                    bStartsMatching(i) = False
                End If
            Next i
            For iItem = 1 To iItemIDCount
                'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                bSpotted = False
                For i = 0 To UBound(sTopicParts)
                    If bStartsMatching(i) Then
                        If sgFeedTopic(igFeedOfItem(iItemID(iItem))).IndexOf(sTopicParts(i)) = 0 Then
                            bSpotted = True
                            Exit For
                        End If
                    Else
                        If sgFeedTopic(igFeedOfItem(iItemID(iItem))) = sTopicParts(i) Then
                            bSpotted = True
                            Exit For
                        End If
                    End If
                Next i
                If Not bSpotted Then
                    iItemID(iItem) = 0
                    iRemoveCount += 1
                End If
            Next iItem
        Else
            If sTopic.IndexOf("*") > 0 Then
                sTopic = sTopic.Trim("*"c)
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If sgFeedTopic(igFeedOfItem(iItemID(iItem))).IndexOf(sTopic) <> 0 Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            Else
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If sgFeedTopic(igFeedOfItem(iItemID(iItem))) <> sTopic Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            End If
        End If
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    Public Sub RemoveSpamItems(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)
        'remove spam items from a list; a referenced item ID referencing an indexed item that is within the feed but not in the collection returns a zero reference
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        ' With no spam flags loaded the list is returned unchanged. Item IDs index bgItemIsSpam
        ' directly.
        If bgItemIsSpam Is Nothing Then Exit Sub

        For iItem = 1 To iItemIDCount
            If bgItemIsSpam(iItemID(iItem)) = True Then
                iItemID(iItem) = 0
                iRemoveCount = iRemoveCount + 1
            End If
        Next iItem
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    Public Sub RemoveNonSpamItems(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)
        'remove non-spam items from a list; a referenced item ID referencing an indexed item that is within the feed but not in the collection returns a zero reference
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        If bgItemIsSpam Is Nothing Then Exit Sub

        For iItem = 1 To iItemIDCount
            If bgItemIsSpam(iItemID(iItem)) = False Then
                iItemID(iItem) = 0
                iRemoveCount += 1
            End If
        Next iItem
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    Public Sub RemoveDuplicateItems(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)
        'Chattering journalism remover
        'Given that story is the first = minimum feedID !
        Dim iItem As Integer
        Dim iMinFeedID As Integer
        Dim sText As String
        Dim TrieChildKeys() As String
        Dim TrieKeyChar() As Integer
        Dim TrieParentNodeStartPos() As Integer
        Dim iRemoveCount As Integer

        ReDim TrieChildKeys(iItemIDCount + 2)
        ReDim TrieKeyChar(iItemIDCount + 2)
        ReDim TrieParentNodeStartPos(iItemIDCount + 2)

        For iItem = 1 To iItemIDCount
            GetRSSItemFromIDFastForwardSequential(iItemID(iItem), sText, 0, 0, 0)
            If iMinFeedID >= Trie.i_GetTriePositionForString(sText, TrieChildKeys, TrieKeyChar, TrieParentNodeStartPos, iMinFeedID, False) Then
                iItemID(iItem) = 0
                iRemoveCount = iRemoveCount + 1
            End If
        Next iItem
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    Public Sub RemoveItemsWithWrongCitations(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByVal iMinCitations As Integer, ByVal iMaxCitations As Integer)
        'This removal reduces an item list by citation count. Set itemids to zero 
        'if its citation count is out of range, then remove zeroes from iItemID ..
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        For iItem = 1 To iItemIDCount
            'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
            If igFeedItemCitations(iItemID(iItem)) < iMinCitations OrElse igFeedItemCitations(iItemID(iItem)) > iMaxCitations Then
                iItemID(iItem) = 0
                iRemoveCount += 1
            End If
        Next iItem
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    Public Sub RemoveItemsWithWrongSentiment(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByVal iMinPos As Integer, ByVal iMinNeg As Integer, ByVal iMaxPos As Integer, ByVal iMaxNeg As Integer)
        'This removal reduces an item list by sentiment strength. Set itemids to zero 
        'if its sentiment is out of range, then remove zeroes from iItemID ..
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        For iItem = 1 To iItemIDCount
            'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
            If igItemPosEmo(iItemID(iItem)) < iMinPos Or igItemPosEmo(iItemID(iItem)) > iMaxPos OrElse igItemNegEmo(iItemID(iItem)) < iMinNeg OrElse igItemNegEmo(iItemID(iItem)) > iMaxNeg Then
                iItemID(iItem) = 0
                iRemoveCount = iRemoveCount + 1
            End If
        Next iItem
        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub

    Public Sub RemoveItemsWithWrongGender(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByVal iGender As Integer)
        'requires (possibly user entered) Feeds file and the Feedgender.txt file to have been loaded from disk into arrays in mdlrssdata.
        'iGender is 0 = no gender (business etc), 1=male, 2=Female, etc...
        Dim iItem As Integer
        Dim iRemoveCount As Integer

        LoadGenderInformation(False, "", "", False)
        ' Without gender data the list is returned unchanged.
        If bgFeedGenderLoaded = False Then Exit Sub

        ' MALEorFEMALEorNONBINARY keeps every gender except NOGENDER. Any other iGender value
        ' removes nothing.
        Select Case iGender
            Case MALE, FEMALE, NONBINARY, NOGENDER
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If igFeedGender(igFeedOfItem(iItemID(iItem))) <> iGender Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            Case MALEorFEMALE
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If igFeedGender(igFeedOfItem(iItemID(iItem))) <> MALE AndAlso igFeedGender(igFeedOfItem(iItemID(iItem))) <> FEMALE Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
            Case MALEorFEMALEorNONBINARY
                For iItem = 1 To iItemIDCount
                    'Note that since iItemID() and iIndex()  store zeroes for spam in initial feed, they may well contain repeats, so they are modified in place
                    If igFeedGender(igFeedOfItem(iItemID(iItem))) = NOGENDER Then
                        iItemID(iItem) = 0
                        iRemoveCount += 1
                    End If
                Next iItem
        End Select

        If iRemoveCount > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)
    End Sub
    Public Sub LoadSentimentStrengths(ByRef sSentimentClassificationsFileName As String)
        'read sentiment classifictions from file
        Dim srSentiment As System.IO.StreamReader
        Dim sLine As String
        Dim sParts() As String
        Dim iID As Integer

        If igLastFeedItemIDUsed < 1 Then
            MsgBox("No items loaded! Last ID is 0!", MsgBoxStyle.OkOnly, "LoadSentimentStrengths")
            Exit Sub
        End If

        Try
            srSentiment = New System.IO.StreamReader(sSentimentClassificationsFileName)
            ' The arrays are only replaced after the file opened, so a missing file keeps earlier
            ' scores. Each line after the header is ID, positive and negative, tab separated.
            ReDim igItemPosEmo(igLastFeedItemIDUsed)
            ReDim igItemNegEmo(igLastFeedItemIDUsed)
        Catch excep As Exception
            MsgBox("Error loading file " & sSentimentClassificationsFileName & vbCrLf & excep.Message)
            Exit Sub
        End Try

        sLine = srSentiment.ReadLine
        If sLine IsNot Nothing Then sLine = srSentiment.ReadLine 'skip the wrapper line

        Do While sLine IsNot Nothing
            If sLine <> "" Then
                sParts = sLine.Split(vbTab)
                iID = CInt(sParts(0))
                ' IDs above igLastFeedItemIDUsed fail inside the Try and are ignored.
                If iID > igLastFeedItemIDUsed Then
                    'i.e. emo file contains zeroes and standard Twitter time series file version
                    Try
                        igItemPosEmo(iID) = CInt(Val(sParts(1)))
                        igItemNegEmo(iID) = CInt(Val(sParts(2)))
                    Catch ex As Exception
                    End Try
                Else
                    igItemPosEmo(iID) = CInt(Val(sParts(1)))
                    igItemNegEmo(iID) = CInt(Val(sParts(2)))
                End If
            End If
            sLine = srSentiment.ReadLine
        Loop
        ' Set even when the file held only a header, leaving every score 0.
        bgEmoLoaded = True
        srSentiment.Close()
    End Sub
    Public Sub CheckForHashtagsAndAts(ByRef sText As String)
        'add a little code here to warn user that # and @ characters have been identified and so are removed or bigram random forest generation will not work...
        Dim sChangedText As String

        ' Turns tagged forms back into plain @, # and $, then asks before changing sText.
        If sText Is Nothing Then Exit Sub
        If sText = "" Then Exit Sub

        sChangedText = sText
        DeFormatHashtagsAndAtsAndDollars(sChangedText)

        ' sText changes only on a Yes answer.
        If sText <> sChangedText Then
            If MsgBox("Change" & vbCrLf & sText & vbCrLf & " to " & vbCrLf & sChangedText & "    ?" & vbCrLf & "This is needed for effective searches", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                sText = sChangedText
            End If
        End If
    End Sub
    Public Sub FormatHashtagsAndAtsAndDollars(ByRef sText As String)
        'change # and @ to h# and a@, etc. as this replacement text is more conveneint for storage and transfer
        If sText Is Nothing Then Exit Sub
        If sText = "" Then Exit Sub

        If sText.IndexOf("@") >= 0 Then
            sText = sText.Replace("(@", "(a@")
            sText = sText.Replace(" @", " a@")
            If sText.IndexOf("@") = 0 Then sText = "a" & sText
        End If
        If sText.IndexOf("#") >= 0 Then
            sText = sText.Replace("(#", "(h#")
            sText = sText.Replace(" #", " h#")
            If sText.IndexOf("#") = 0 Then sText = "h" & sText
        End If
        If sText.IndexOf("$") >= 0 Then
            'dollar signs are ignored by System.Windows.Forms....; this ad hoc approach is only for keeping data future-proof...
            sText = sText.Replace("($", "(s$")
            sText = sText.Replace(" $", " s$")
            If sText.IndexOf("$") = 0 Then sText = "s" & sText
        End If
    End Sub
    Public Sub DeFormatHashtagsAndAtsAndDollars(ByRef sText As String)
        'change # to h# and @ to a@ earlier so now change replacement text back again...
        If sText Is Nothing Then Exit Sub
        If sText = "" Then Exit Sub

        ' Reverses FormatHashtagsAndAtsAndDollars, but a text that already began with "a@", "h#"
        ' or "s$" before formatting also loses its first letter.
        If sText.IndexOf("a@") >= 0 Then
            sText = sText.Replace("(a@", "(@")
            sText = sText.Replace(" a@", " @")
            If sText.IndexOf("a@") = 0 Then sText = sText.Substring(1)
        End If
        If sText.IndexOf("#") >= 0 Then
            sText = sText.Replace("(h#", "(#")
            sText = sText.Replace(" h#", " #")
            If sText.IndexOf("h#") = 0 Then sText = sText.Substring(1)
        End If
        If sText.IndexOf("$") >= 0 Then
            sText = sText.Replace("(s$", "($")
            sText = sText.Replace(" s$", " $")
            If sText.IndexOf("s$") = 0 Then sText = sText.Substring(1)
        End If
    End Sub
    Public Sub RemoveHBeforeHashtagsABeforeAtSBeforeDollar(ByRef sItemText As String)
        'transform tagged text into plain, readable text
        If sItemText.IndexOf(" a@") >= 0 Then
            sItemText = sItemText.Replace(" a@", " @")
        End If
        If sItemText.IndexOf("a@") = 0 Then sItemText = sItemText.Substring(1)

        If sItemText.IndexOf(" h#") >= 0 Then
            sItemText = sItemText.Replace(" h#", " #")
        End If
        If sItemText.IndexOf("h#") = 0 Then sItemText = sItemText.Substring(1)

        'dollar signs are ignored by System.Windows.Forms....; this ad hoc approach is only for keeping data future-proof...
        If sItemText.IndexOf(" s$") >= 0 Then
            sItemText = sItemText.Replace(" s$", " $")
        End If
        If sItemText.IndexOf("s$") = 0 Then sItemText = sItemText.Substring(1)
    End Sub
    Public Sub RemoveHashtagsAndAtsAndDollars(ByRef sText As String, Optional ByVal bRemoveHashtags As Boolean = True, Optional ByVal bRemoveAts As Boolean = True, Optional ByVal bRemoveDollars As Boolean = True)
        'remove the words tagged as h#, a@ or s$ from the text
        Dim sTextParts() As String
        Dim i As Integer
        Dim bFirstEntry As Boolean

        If sText Is Nothing Then Exit Sub
        If sText = "" Then Exit Sub

        ' A word is dropped when a tag appears anywhere in it, not only at its start. Words are
        ' split on single spaces and rejoined with single spaces, so runs of spaces survive as
        ' empty words. "hi h#tag there" becomes "hi there", and if every word is dropped the
        ' result is "".
        If (bRemoveHashtags AndAlso sText.IndexOf("h#") >= 0) OrElse (bRemoveAts AndAlso sText.IndexOf("a@") >= 0) OrElse (bRemoveDollars AndAlso sText.IndexOf("s$") >= 0) Then
            'contains at least these
            sTextParts = sText.Split(" "c)
            sText = ""
            bFirstEntry = True
            For i = 0 To UBound(sTextParts)
                If (bRemoveHashtags AndAlso sTextParts(i).IndexOf("h#") >= 0) OrElse (bRemoveAts AndAlso sTextParts(i).IndexOf("a@") >= 0) OrElse (bRemoveDollars AndAlso sTextParts(i).IndexOf("s$") >= 0) Then
                Else
                    If bFirstEntry Then
                        sText = sTextParts(i)
                        bFirstEntry = False
                    Else
                        sText = sText & " " & sTextParts(i)
                    End If
                End If
            Next i
            If bFirstEntry Then sText = "" 'still on the first entry therefore no valid text remaining
        End If
    End Sub

End Module
