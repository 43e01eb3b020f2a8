Imports System.Text
Imports System.IO
Module modRSSTimeSeries
    ''' <summary>
    ''' The day arrays are parallel and 1-based: index 0 is unused, and igOrderedTimeSeriesFileCount
    ''' is the last filled index.
    ''' </summary>
    Public sgTimeSeriesDirectory As String
    Public sgTimeSeriesDateSortedDirectory As String

    Public sgOrderedTimeSeriesFileName() As String
    Public fgOrderedTimeSeriesFileDate() As Double
    Public igOrderedTimeSeriesItemCount() As Integer
    Public igOrderedTimeSeriesUniqueWordsInEachFeedCount() As Integer
    Public igOrderedTimeSeriesLastItemTodayID() As Integer
    Public igOrderedTimeSeriesLastWordTodayID() As Integer
    Public igOrderedTimeSeriesActiveFeedCount() As Integer 'how many feeds have at least one hit...
    Public igOrderedTimeSeriesFileCount As Integer

    Public igLastFeedItemIDUsed As Integer
    Sub LoadTimeSeriesGlobalArrays(Optional ByRef iOverrideCurrentlyLoadedInformation As Integer = 0) 'it will autocount if the number of feeds currently loaded are different to the numnber of feeds to load
        '...arrays will be zero indexed, so that igOrderedTimeSeriesFileCount=0 means it's just the bare arrays

        'First we need to establish how many files are there...
        Dim bActiveFeedColumnFound As Integer

        Dim iTab1 As Integer
        Dim iTab2 As Integer
        Dim iTab3 As Integer
        Dim iTab4 As Integer
        Dim iTab5 As Integer
        Dim iTab6 As Integer

        Dim sLineIn As String
        ' Not on an Integer is bitwise, so only -1 switches this test off. Not 1 is -2, which
        ' still counts as true, so any other nonzero override returns here once the arrays are
        ' loaded.
        If igOrderedTimeSeriesFileCount > 0 And Not iOverrideCurrentlyLoadedInformation Then Exit Sub

        If File.Exists(sgRSSDataFolder & sgActiveProject & "TimeSeries.txt") Then

            ' The arrays are sized to the line count with index 0 unused. The count is then reset
            ' so it can serve as the running index of filled days.
            igOrderedTimeSeriesFileCount = i_CountLinesInFile(sgRSSDataFolder & sgActiveProject & "TimeSeries.txt", False) 'will NOT count the heading line so will equal the total days there are so far.
            ReDim sgOrderedTimeSeriesFileName(igOrderedTimeSeriesFileCount)
            ReDim fgOrderedTimeSeriesFileDate(igOrderedTimeSeriesFileCount)
            ReDim igOrderedTimeSeriesItemCount(igOrderedTimeSeriesFileCount)
            ReDim igOrderedTimeSeriesUniqueWordsInEachFeedCount(igOrderedTimeSeriesFileCount)
            ReDim igOrderedTimeSeriesLastItemTodayID(igOrderedTimeSeriesFileCount)
            ReDim igOrderedTimeSeriesLastWordTodayID(igOrderedTimeSeriesFileCount)
            ReDim igOrderedTimeSeriesActiveFeedCount(igOrderedTimeSeriesFileCount)
            igOrderedTimeSeriesFileCount = 0


8:
            Try
                FileOpen(1, sgRSSDataFolder & sgActiveProject & "TimeSeries.txt", OpenMode.Input)
            Catch exErr As Exception

                Select Case MsgBox("Could not open file" & sgRSSDataFolder & sgActiveProject & "TimeSeries.txt" & vbNewLine & "If you have it open in Excel, Word or another program, please close it and try again" & vbNewLine & "Try again?", MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                        GoTo 8
                    ' End closes the whole application; Yes retries the open.
                    Case MsgBoxResult.No : End
                End Select
                GoTo 8
            End Try
            sLineIn = LineInput(1) 'read past the header column

            'now we go thru the file list and count items...
            Do While Not EOF(1)
                sLineIn = LineInput(1)
                ' Blank lines jump to Loop without being counted, leaving unused slots at the end
                ' of the arrays.
                If sLineIn = "" Then GoTo 9
                igOrderedTimeSeriesFileCount += 1
                iTab1 = InStr(sLineIn, vbTab) 'end of filename
                iTab2 = InStr(iTab1 + 1, sLineIn, vbTab)  'end of date
                iTab3 = InStr(iTab2 + 1, sLineIn, vbTab)
                iTab4 = InStr(iTab3 + 1, sLineIn, vbTab)
                iTab5 = InStr(iTab4 + 1, sLineIn, vbTab)
                iTab6 = InStr(iTab5 + 1, sLineIn, vbTab)
                sgOrderedTimeSeriesFileName(igOrderedTimeSeriesFileCount) = Left(sLineIn, iTab1 - 1)
                ' Mid's length takes in the closing tab, and Val stops at the first character that
                ' cannot be part of a number, so the tab is dropped. Example: in "d", tab, "5",
                ' tab, the tabs are at 2 and 4, so Mid(s, 3, 2) is "5" plus a tab and Val gives 5.
                fgOrderedTimeSeriesFileDate(igOrderedTimeSeriesFileCount) = Val(Mid(sLineIn, iTab1 + 1, iTab2 - iTab1))
                igOrderedTimeSeriesItemCount(igOrderedTimeSeriesFileCount) = Val(Mid(sLineIn, iTab2 + 1, iTab3 - iTab2))
                igOrderedTimeSeriesUniqueWordsInEachFeedCount(igOrderedTimeSeriesFileCount) = Val(Mid(sLineIn, iTab3 + 1, iTab4 - iTab3))
                igOrderedTimeSeriesLastItemTodayID(igOrderedTimeSeriesFileCount) = Val(Mid(sLineIn, iTab4 + 1, iTab5 - iTab4))
                'Dec 2011: These columns may not exist because of older formats. Classic case is when Word save put in extra carraige returns in the xml files so it was unreadable.
                'the fix is to load up in excel and Save As to remove these tabs, changing txt to xml - ie load up the new xml files as txt or excel in notepad...

                If iTab6 < 1 Then 'still do the old version:
                    igOrderedTimeSeriesLastWordTodayID(igOrderedTimeSeriesFileCount) = Val(Mid(sLineIn, iTab5 + 1)) 'Mar 2013: so, if there is no igOrderedTimeSeriesActiveFeedCount value, ergo the headings line is old, what do we do?
                Else
                    igOrderedTimeSeriesLastWordTodayID(igOrderedTimeSeriesFileCount) = Val(Mid(sLineIn, iTab5 + 1, iTab6 - iTab5))
                    igOrderedTimeSeriesActiveFeedCount(igOrderedTimeSeriesFileCount) = Val(Mid(sLineIn, iTab6 + 1))
                    bActiveFeedColumnFound = True
                End If


9:          Loop
            FileClose(1)

            If igOrderedTimeSeriesFileCount > 0 Then
                ' Takes the last day's LastItemTodayID and only ever raises igLastFeedItemIDUsed
                ' here.
                If igOrderedTimeSeriesLastItemTodayID(igOrderedTimeSeriesFileCount) > igLastFeedItemIDUsed Then igLastFeedItemIDUsed = igOrderedTimeSeriesLastItemTodayID(igOrderedTimeSeriesFileCount)
            End If


            ' bActiveFeedColumnFound is set only when some line has all seven columns. A file
            ' with only older six-column lines, or with no data lines, gets its active-feed counts
            ' recomputed and TimeSeries.txt rewritten in the seven-column layout.
            If Not bActiveFeedColumnFound Then 'then there WAS a missing columns in the TimeSeries files to try to refill
                'Then we have at least found and fixed the problems what caused it automatically,
                'IF there were a small timeseries trying to fix, we now have to see whether we need to do the other big time series thing:
                bgSubProjectSelected = False
                CountActiveFeedsInSubprojectPerDay(igOrderedTimeSeriesActiveFeedCount)
                SaveTimeSeriesGlobalArrays("")
            End If

            If igLastFeedItemIDUsed = 0 Then
                ' FixBadItemIDsInTimeSeriesFile updates only the in-memory LastItemTodayID values,
                ' so the last day's is taken as the last ID used and the fix is saved before the
                ' reload, which gets the same override value.
                If MsgBox("System error in LoadTimeSeriesGlobalArrays? igLastFeedItemIDUsed = 0. Shall I automatically fix this?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    FixBadItemIDsInTimeSeriesFile("")
                    igLastFeedItemIDUsed = igOrderedTimeSeriesLastItemTodayID(igOrderedTimeSeriesFileCount)
                    SaveTimeSeriesGlobalArrays("")
                    LoadTimeSeriesGlobalArrays(iOverrideCurrentlyLoadedInformation)
                End If
            End If
        End If


        ' Runs even when TimeSeries.txt is missing, so the banned flags are always rebuilt for the
        ' active project.
        RegisterFeedsAsBanned()

    End Sub

    Sub RegisterFeedsAsBanned()
        On Error GoTo LoadBannedListErr

        Dim sInput As String
        Dim iFeedNum As Integer

        ' Clears every flag first. bgSomeFeedsBanned is never set back to False in this routine.
        For iFeedNum = 1 To igMaxNumberOfFeeds
            bgFeedBanned(iFeedNum) = False
        Next

        If File.Exists(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt") Then 'we do have a banned list - load it up
            FileOpen(1, sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", OpenMode.Input)
10:         Do While Not EOF(1)
                sInput = LineInput(1)
                ' GoTo 10 goes back to the Do test, so blank lines are skipped.
                If sInput = "" Then GoTo 10
                iFeedNum = Val(sInput)
                bgFeedBanned(iFeedNum) = True
                bgSomeFeedsBanned = True
            Loop
            FileClose(1)

        End If

        Exit Sub
LoadBannedListErr:
        ' An ID above igMaxNumberOfFeeds lands here. Yes resumes after the failing assignment and
        ' keeps reading; other answers leave the routine. Any other error, including a negative
        ' ID, gets the message below.
        If iFeedNum > igMaxNumberOfFeeds Then
            If MsgBox("Fatal error registering feeds as banned! Attempting to ban feed ID" & Str(iFeedNum) & " but there are only" & Str(igMaxNumberOfFeeds) & " feeds! Do you wish to ignore this and continue?" & vbNewLine & sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Resume Next
            Else
                Exit Sub
            End If
        Else
            MsgBox("Possibly fatal error opening or reading file " & sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt")
        End If
    End Sub


    Sub SaveBannedList()
        'save the current list of banned feeds:
        Dim sw As StreamWriter
        Dim iFeedNum As Integer
        Dim sBannedTimeSeries As String = sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt"
        Try
            ' The .bak copy is made only when none exists, so it keeps the first saved list and
            ' later saves never replace it.
            If File.Exists(sBannedTimeSeries) And Not File.Exists(sBannedTimeSeries & ".bak") Then
                File.Copy(sBannedTimeSeries, sBannedTimeSeries & ".bak")
            End If
            sw = New StreamWriter(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", False)
            For iFeedNum = 1 To igMaxNumberOfFeeds
                If bgFeedBanned(iFeedNum) Then
                    ' One ID per line, the form RegisterFeedsAsBanned reads back with Val.
                    sw.WriteLine(iFeedNum)
                End If
            Next iFeedNum
            sw.Close()
        Catch ex As Exception
            MsgBox("Couldn't save banned list!" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the day arrays to TimeSeries.txt, or to sSaveFileName, and always writes the citation
    ''' file as well.
    ''' </summary>
    Sub SaveTimeSeriesGlobalArrays(Optional ByVal sSaveFileName As String = "")
        If sSaveFileName = "" Then
            sSaveFileName = sgRSSDataFolder & sgActiveProject & "TimeSeries.txt"
        End If
        ' Encoding.UTF8 writes a byte order mark. It lands on the heading line, which the loader
        ' reads past without parsing.
        Dim swTimeSeries As New StreamWriter(sSaveFileName, False, Encoding.UTF8)
        '...arrays are zero indexed, so that igOrderedTimeSeriesFileCount=0 means it's just the bare arrays
        Dim iFileNum As Integer

        '...and write back to TimeSeries.txt  
        swTimeSeries.WriteLine("Day" & vbTab & "FileDate" & vbTab & "ItemCount" & vbTab & "UniqueWords" & vbTab & "LastItemTodayID" & vbTab & "LastWordTodayID" & vbTab & "ActiveFeeds")
        For iFileNum = 1 To igOrderedTimeSeriesFileCount
            ' "0.0000" keeps four decimals of a day, about 8.6 seconds (0.0001 x 86400). The
            ' column order must match the parse order in LoadTimeSeriesGlobalArrays.
            swTimeSeries.WriteLine(sgOrderedTimeSeriesFileName(iFileNum) & vbTab & Format(fgOrderedTimeSeriesFileDate(iFileNum), "0.0000") & vbTab & Format(igOrderedTimeSeriesItemCount(iFileNum), "") & vbTab & Format(igOrderedTimeSeriesUniqueWordsInEachFeedCount(iFileNum), "") & vbTab & Format(igOrderedTimeSeriesLastItemTodayID(iFileNum), "") & vbTab & Format(igOrderedTimeSeriesLastWordTodayID(iFileNum), "") & vbTab & Format(igOrderedTimeSeriesActiveFeedCount(iFileNum), ""))
        Next
        swTimeSeries.Close()
        Application.DoEvents()

        'Feb 2014: save the data from single feed analyses
        SaveGlobalCitationFile_old()
    End Sub

    ''' <summary>
    ''' Writes a heading, then ID and count for each ID, tab-separated and in ID order, the form
    ''' that LoadGlobalCitationFile and the citation detection use.
    ''' </summary>
    Sub SaveGlobalCitationFile_old()
        '.citation stats
        Dim iFeedItemID As Integer
        If igFeedItemCitations Is Nothing Then Exit Sub
        ' Skipped when the array does not reach igLastFeedItemIDUsed, which would index past its
        ' end.
        If UBound(igFeedItemCitations) < igLastFeedItemIDUsed Then Exit Sub

        Dim swCitations As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\Citations.txt")
        swCitations.WriteLine("Item" & vbTab & "Citations")
        For iFeedItemID = 1 To igLastFeedItemIDUsed '
            swCitations.WriteLine(iFeedItemID & vbTab & igFeedItemCitations(iFeedItemID))
            If igFeedItemCitations(iFeedItemID) > igMaxCitations Then
                igMaxCitations = igFeedItemCitations(iFeedItemID) 'this will be the global citation maximum, over the entire subproject...
            End If
        Next iFeedItemID
        swCitations.Close()
    End Sub
    Sub LoadGlobalCitationFile()
        If Not File.Exists(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\Citations.txt") Then Exit Sub
        ' The array is sized from igLastFeedItemIDUsed, so the time series must be loaded before
        ' this call or the array can be too short.
        If igFeedItemCitations Is Nothing Then
            ReDim igFeedItemCitations(igLastFeedItemIDUsed)
        ElseIf UBound(igFeedItemCitations) < igLastFeedItemIDUsed Then
            ReDim igFeedItemCitations(igLastFeedItemIDUsed)
        End If

        Dim iFeedItemID As Integer
        Dim sInput As String
        Dim srCitations As New StreamReader(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\Citations.txt")
        Dim s() As String
        sInput = srCitations.ReadLine 'should be the heading line...
        If Not sInput Is Nothing Then
            ' The first line is skipped as a heading only if it holds a tab, so a file whose first
            ' line is already an ID-count pair loses that pair.
            If Not sInput.IndexOf(vbTab) < 0 Then sInput = srCitations.ReadLine
        End If

        Do Until sInput Is Nothing
            If sInput <> "" Then 'added lines are only created in the corpus data files if there is more than 1 feed/item. (otherwise nothing happens....)
                ' An ID above the upper bound of igFeedItemCitations raises an error that this
                ' empty Catch drops, so that count is not loaded.
                Try
                    ' A result greater than 0 also skips lines that begin with a tab.
                    If sInput.IndexOf(vbTab) > 0 Then
                        s = sInput.Split(vbTab)
                        iFeedItemID = Val(s(0))
                        ' Val returns a Double, so a fractional count is rounded when stored in
                        ' the Integer array.
                        igFeedItemCitations(iFeedItemID) = Val(Val(s(1)))
                        If igFeedItemCitations(iFeedItemID) > igMaxCitations Then
                            igMaxCitations = igFeedItemCitations(iFeedItemID) 'this will be the global citation maximum, over the entire subproject...
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            sInput = srCitations.ReadLine
        Loop
        srCitations.Close()

    End Sub

    Sub CalculateGeomeanCitationsForUsersIfNecessary()

        ' Runs at most once; fgFeedGeomeanCitations has to be Nothing for it to recalculate.
        If Not fgFeedGeomeanCitations Is Nothing Then Exit Sub 'if it has already been done in userreports,
        ReDim fgFeedGeomeanCitations(igFeedCount + 1)

        'Previous to June 2014, planned to calculate the indiv feed mean citations in SingleFeedAnalysis.ReadFeedItemsByDay() but couldn't see a fast way to
        'do it in this one pass way of doing things...'
        Dim iNumAtFeed(igFeedCount + 1) As Integer

        Dim iFeedItemID As Integer
        Dim iFeed As Integer
        For iFeedItemID = 1 To igLastFeedItemIDUsed
            ' igFeedOfItem values must lie between 0 and igFeedCount + 1, and igFeedItemCitations
            ' must reach igLastFeedItemIDUsed, or this indexes out of range.
            iFeed = igFeedOfItem(iFeedItemID)
            ' Averages log(1 + citations) per feed, and the Exp step below undoes it, giving a
            ' geometric mean that copes with zero counts. Example: counts 0 and 3 give logs 0 and
            ' 1.386, mean 0.693, Exp gives 2, minus 1 gives 1.
            fgFeedGeomeanCitations(iFeed) += Math.Log(1 + igFeedItemCitations(iFeedItemID))
            iNumAtFeed(iFeed) += 1

        Next
        For iFeed = 1 To igFeedCount
            If iNumAtFeed(iFeed) > 0 Then fgFeedGeomeanCitations(iFeed) = Math.Exp(fgFeedGeomeanCitations(iFeed) / iNumAtFeed(iFeed)) - 1 'reversing the +1 process log(1+0)=0, for items with 0 citations. All items have 1+... citations in vectors, so when nec.
        Next
    End Sub
    ''' <summary>
    ''' Fills sOrderedFileList with the .xml names minus the extension and fNumericalDate with their
    ''' numeric dates, sorted on the date.
    ''' </summary>
    Sub LoadTimeSeriesFilesIntoOrderedList(ByRef sTimeSeriesDirectory As String, ByRef sOrderedFileList() As String, ByRef fNumericalDate() As Double, ByRef iFileCount As Integer)
        'iFileCount and all arrays will start off zero indexed...e.g. igOrderedTimeSeriesFileCount=0 means it's just the bare arrays
        Dim sDir As String
        ' Dir with a pattern restarts its single shared enumeration. The count pass and the fill
        ' pass each start over here, and nothing in between may call Dir with a pattern.
        sDir = Dir(sTimeSeriesDirectory & "*.xml", FileAttribute.Normal)        '...the first call to Dir
        ' With no .xml files the arrays are left as they were; only iFileCount is reset to 0.
        If sDir = "" Then 'no files in directory...wasn't last time anyway...
            iFileCount = 0
            Exit Sub
        End If
        iFileCount = 0
        Do While sDir <> ""
            iFileCount += 1
            sDir = Dir()
        Loop
        ReDim sOrderedFileList(iFileCount)
        ReDim fNumericalDate(iFileCount)
        sDir = Dir(sTimeSeriesDirectory & "*.xml", FileAttribute.Normal)        '...the first call to Dir
        'set up the array...'
        iFileCount = 0
        Do While sDir <> ""
            ' A name of four characters or fewer is reported and skipped, so iFileCount can end
            ' below the array size. The sort covers only 1 to iFileCount.
            If Len(sDir) > 4 Then
                iFileCount += 1
                sOrderedFileList(iFileCount) = Left(sDir, Len(sDir) - 4)
                fNumericalDate(iFileCount) = f_ConvertDateFileNameToNumber(sOrderedFileList(iFileCount))
            Else
                MsgBox("Error! Time series file expected at: " & sDir)
            End If
            sDir = Dir()
        Loop
        Sort.QuickSortNumbersWithStrings(sOrderedFileList, fNumericalDate, 1, iFileCount)
    End Sub
    Private Function f_ConvertDateFileNameToNumber(ByRef sDateFileName As String) As Double
        'returns a double to varying levels of precision -ie, decimal places, depending on season
        On Error GoTo BadFileName

        Dim d As Date = d_GetDateFromFileName(sDateFileName & ".xml")
        Dim f As Double = d.ToOADate
        ' The date is stored negated, so the numeric sort sees later days as lower numbers.
        ' Example: 1 January 2000 (OADate 36526) becomes -36526.
        f_ConvertDateFileNameToNumber = -f

        Exit Function

' Resume Next carries on after the failing line, so a bad name shows this message and still
' returns a number, and the folder scan goes on.
BadFileName:
        MsgBox("Invalid file name! Should be date format!" & vbNewLine & sDateFileName)
        Resume Next
    End Function
    Sub LoadTimeSeriesFileListIntoGlobalVariables(Optional ByRef iDontUseTimeSeriesPlainText As Integer = 0)
        Dim sTimeSeriesDirectory As String
        If iDontUseTimeSeriesPlainText = -1 Then
            sTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
        Else
            sTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series plain text\"
        End If
        Dim sTempOrderedTimeSeriesFileName() As String
        Dim fTempOrderedTimeSeriesFileDate() As Double
        Dim iTempOrderedTimeSeriesFileCount As Integer

        Dim i As Integer
        Dim iAbortOnCheckMismatch As Integer
        ' With nothing loaded yet, the names and dates come straight from the folder. The other
        ' day arrays are resized and hold zeros for the new days.
        If igOrderedTimeSeriesFileCount = 0 Then
            LoadTimeSeriesFilesIntoOrderedList(sTimeSeriesDirectory, sgOrderedTimeSeriesFileName, fgOrderedTimeSeriesFileDate, igOrderedTimeSeriesFileCount)
            ReDim Preserve igOrderedTimeSeriesItemCount(igOrderedTimeSeriesFileCount)
            ReDim Preserve igOrderedTimeSeriesUniqueWordsInEachFeedCount(igOrderedTimeSeriesFileCount)
            ReDim Preserve igOrderedTimeSeriesLastItemTodayID(igOrderedTimeSeriesFileCount)
            ReDim Preserve igOrderedTimeSeriesLastWordTodayID(igOrderedTimeSeriesFileCount)
            ReDim Preserve igOrderedTimeSeriesActiveFeedCount(igOrderedTimeSeriesFileCount)

        Else
            LoadTimeSeriesFilesIntoOrderedList(sTimeSeriesDirectory, sTempOrderedTimeSeriesFileName, fTempOrderedTimeSeriesFileDate, iTempOrderedTimeSeriesFileCount)

            If iTempOrderedTimeSeriesFileCount < igOrderedTimeSeriesFileCount Then
                MsgBox("Warning! Feed error!" & Str(igOrderedTimeSeriesFileCount) & " days of feeds already loaded <TimeSeries.txt>, but only" & Str(iTempOrderedTimeSeriesFileCount) & " found in the <" & sTimeSeriesDirectory & "> folder! Has this site been indexed already??")
                iAbortOnCheckMismatch = -1
            End If

            For i = 1 To igOrderedTimeSeriesFileCount
                ' Stops at i = iTempOrderedTimeSeriesFileCount, so the last folder entry is never
                ' compared by name.
                If i >= iTempOrderedTimeSeriesFileCount Then Exit For
                If sTempOrderedTimeSeriesFileName(i) <> sgOrderedTimeSeriesFileName(i) Then
                    iAbortOnCheckMismatch = -1
                    If MsgBox("Warning! The" & Str(i) & "th feed loaded did not match the name of the old feed in the files! Do you wish to continue with the new feeds anyway??" & vbNewLine & sTempOrderedTimeSeriesFileName(i) & " <> " & sgOrderedTimeSeriesFileName(i), MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                        Exit Sub
                    End If
                End If
            Next
            ' Any count or name mismatch leaves the arrays unchanged, even after the user answers
            ' Yes. Yes only lets the remaining names be checked.
            If iAbortOnCheckMismatch <> 0 Then Exit Sub

            ' The arrays grow only when the folder has more days than are loaded; an equal or
            ' smaller count changes nothing.
            If igOrderedTimeSeriesFileCount < iTempOrderedTimeSeriesFileCount Then
                ReDim Preserve sgOrderedTimeSeriesFileName(iTempOrderedTimeSeriesFileCount)
                ReDim Preserve fgOrderedTimeSeriesFileDate(iTempOrderedTimeSeriesFileCount)
                ReDim Preserve igOrderedTimeSeriesItemCount(iTempOrderedTimeSeriesFileCount)
                ReDim Preserve igOrderedTimeSeriesUniqueWordsInEachFeedCount(iTempOrderedTimeSeriesFileCount)
                ReDim Preserve igOrderedTimeSeriesLastItemTodayID(iTempOrderedTimeSeriesFileCount)
                ReDim Preserve igOrderedTimeSeriesLastWordTodayID(iTempOrderedTimeSeriesFileCount)
                ReDim Preserve igOrderedTimeSeriesActiveFeedCount(iTempOrderedTimeSeriesFileCount)
            Else
                Exit Sub
            End If
            For i = 1 To iTempOrderedTimeSeriesFileCount
                sgOrderedTimeSeriesFileName(i) = sTempOrderedTimeSeriesFileName(i)
                fgOrderedTimeSeriesFileDate(i) = fTempOrderedTimeSeriesFileDate(i)
            Next
            igOrderedTimeSeriesFileCount = iTempOrderedTimeSeriesFileCount

            'these arrays will be checked again in the loadcolumns procedure when we look at this feed only, which will overwrite anywhere we stopped recording data,
            ' so we'll add this info as we progress through the feed at that time

            sTempOrderedTimeSeriesFileName = Nothing
            fTempOrderedTimeSeriesFileDate = Nothing

        End If

    End Sub

    ''' <summary>
    ''' iFeed is an index into the day arrays. A day counts as indexed if its folder has
    ''' index.done.dat or any .dat file. Any error here, such as an index past the loaded days, ends
    ''' the application.
    ''' </summary>
    Function b_FeedIndexed(ByRef iFeed As Integer) As Boolean
        'IF EITHER of them return true with this one function, then add it! good for multiple folders - thesis special purpose...
        Try
            If File.Exists(sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(iFeed) & "\index.done.dat") Then Return True

            ' This Dir call restarts the shared Dir enumeration, so this function must not be
            ' called inside another Dir loop.
            If Dir(sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(iFeed) & "\*.dat", FileAttribute.Normal) <> "" Then Return True
        Catch ex As Exception
            MsgBox("Fatal system error in modRSSTimeSeries.i_FeedIndexed(). Possibly " & Str(iFeed) & " is too high a feed number than in TimeSeries.txt?" & vbNewLine & Err.Description)
            End
        End Try
        Return False
    End Function

    Function i_DayOfItem(ByRef iItemID As Integer) As Integer
        Dim i As Integer
        If iItemID = 0 Then
            Return 0
        Else
            ' Assumes LastItemTodayID never falls from one day to the next; the first day whose
            ' last ID reaches iItemID wins. Example: last IDs 100, 250, 400 put item 101 on day 2
            ' and item 401 on day 0.
            For i = 1 To igOrderedTimeSeriesFileCount
                If iItemID <= igOrderedTimeSeriesLastItemTodayID(i) Then
                    Return i
                End If
            Next
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns a position in iItemID, not an item ID. It is the first entry dated iDay, or else the
    ''' entry before the first later one, which is 0 when the list starts after iDay.
    ''' </summary>
    Function i_GetIDOfFirstItemOnOrBeforeDay(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef iDay As Integer) As Integer
        'this only retrieves an approximate...but on balance we think close enough
        Dim iItem As Integer
        For iItem = 1 To iItemIDCount ' have to do a linear search because the order of the items in the iItemID list is not chronological!
            If i_DayOfItem(iItemID(iItem)) >= iDay Then
                If i_DayOfItem(iItemID(iItem)) = iDay Then
                    Return iItem
                End If
                Return iItem - 1
            End If
        Next
        'if we get to the end of the loop then the day requested is the first day we have, so
        Return 1
    End Function
    ''' <summary>
    ''' Returns the position before the first entry dated after iDay, which is 0 when the very first
    ''' entry is already later.
    ''' </summary>
    Function i_GetIDOfLastItemBeforeEndOfDay(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef iDay As Integer) As Integer
        'this only retrieves an approximate...but on balance we think close enough
        Dim iItem As Integer
        For iItem = 1 To iItemIDCount ' have to do a linear search because the order of the items in the iItemID list is not chronological!
            If i_DayOfItem(iItemID(iItem)) > iDay Then
                Return iItem - 1
            End If
        Next
        'if we get to the end of the loop then the day requested is the last day we have, so...
        Return iItemIDCount
    End Function
    ''' <summary>
    ''' Returns the position of the first entry dated on or after iDay, and also returns 1 when no
    ''' entry reaches iDay.
    ''' </summary>
    Function i_GetIDOfFirstItemOnOrAfterDay(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer, ByRef iDay As Integer) As Integer
        'this only retrieves an approximate...but on balance we think close enough
        Dim iItem As Integer
        For iItem = 1 To iItemIDCount ' have to do a linear search because the order of the items in the iItemID list is not chronological!
            If i_DayOfItem(iItemID(iItem)) >= iDay Then
                Return iItem
            End If
        Next
        'if we get to the end of the loop then the day requested is the first day we have, so
        Return 1
    End Function

    Sub SetMostRecentFeedItemID(Optional ByRef iFeedDayToUse As Integer = 0, Optional ByRef iDontUsePlainTextFolder As Integer = 0)
        'I think we need to also set up the entire Time Series arrays if they aren't already loaded...

        Dim sBaseDirectory As String
        Dim sLineIn As String
        Dim iID As Integer
        Dim iOldID As Integer
        Dim iSpaceAfterID As Integer
        Dim bBadIDsShown As Boolean
        Dim sr As StreamReader
        ' A nonzero iDontUsePlainTextFolder loads TimeSeries.txt and reads "time series\". Zero
        ' reads the plain text folder and relies on the day arrays being loaded already.
        If iDontUsePlainTextFolder <> 0 Then
            LoadTimeSeriesGlobalArrays()
            sBaseDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
        Else
            sBaseDirectory = sgRSSDataFolder & sgActiveProject & "time series plain text\"
        End If

        If igOrderedTimeSeriesFileCount = 0 Then
            igLastFeedItemIDUsed = 0
        Else
            If iFeedDayToUse > 0 Then
                sr = New StreamReader(sBaseDirectory & sgOrderedTimeSeriesFileName(iFeedDayToUse) & ".xml")
            Else
                sr = New StreamReader(sBaseDirectory & sgOrderedTimeSeriesFileName(igOrderedTimeSeriesFileCount) & ".xml")
            End If
            'we'll go thru the last file in the list to get the highest item ID in the bunch:
            sLineIn = sr.ReadLine
            Do Until sLineIn Is Nothing
                If InStr(sLineIn, "<!--itemstart ") > 0 Then
                    iSpaceAfterID = InStr(16, sLineIn, " ")
                    ' The marker "<!--itemstart " is 14 characters, so the ID starts at column 15
                    ' and the search for its closing space starts at 16. Example: "<!--itemstart
                    ' 123 x" has the space at 18, so Mid(s, 15, 3) is "123".
                    iID = Val(Mid(sLineIn, 15, iSpaceAfterID - 15))
                    ' A zero ID ends the whole application.
                    If iID = 0 Then
                        MsgBox("System ID. Feed item ID error! Zero ID at:" & vbNewLine & sLineIn)
                        End
                    End If
                    ' Non-consecutive IDs only change the main window title, once; they never stop
                    ' the scan.
                    If iOldID Then 'don't do this check until the second iteration...
                        If (iOldID + 1 <> iID) Then
                            If bBadIDsShown = False Then
                                mdiMain.DefInstance.Text = "Feed item IDs non-consecutive"
                                bBadIDsShown = True
                            End If
                        End If
                    End If
                    iOldID = iID
                End If

                sLineIn = sr.ReadLine
            Loop
            sr.Close()
            ' iID is the last ID read in the file, not the largest. Only the default latest-day
            ' call checks it against igLastFeedItemIDUsed. With an explicit day, the global is set
            ' to that day's ID even if it is smaller.
            If iID < igLastFeedItemIDUsed And iFeedDayToUse = 0 Then
                MsgBox("System error! Saved feed IDs smaller than last feed ID in SetMostRecentFeedItemID from: " & sgOrderedTimeSeriesFileName(igOrderedTimeSeriesFileCount) & vbNewLine & sLineIn)
                End
            Else
                igLastFeedItemIDUsed = iID
            End If
        End If


    End Sub
    Sub FixBadItemIDsInTimeSeriesFile(Optional ByVal sTimeSeriesFolder As String = "")
        If sTimeSeriesFolder = "" Then sTimeSeriesFolder = sgRSSDataFolder & sgActiveProject & "time series plain text\"
        'Checks the item ID at the end of each file
        Dim i As Integer
        Dim iOldItemNum As Integer
        Dim iFeedID As Integer
        Dim iOriginalItemNum As Integer
        Dim sOldID As String
        Dim sLineIn As String
        Dim sOldHeading As String
        Dim dPostDate As Date

        ' Takes the last line starting with the item marker in each day file and stores its item
        ' number as that day's last ID, in memory only.
        For i = 1 To igOrderedTimeSeriesFileCount
            mdiMain.DefInstance.Text = sgOrderedTimeSeriesFileName(i)
            System.Windows.Forms.Application.DoEvents()
            FileOpen(1, sTimeSeriesFolder & sgOrderedTimeSeriesFileName(i) & ".xml", OpenMode.Input)
            Do While Not EOF(1)
                sLineIn = LineInput(1)
                If InStr(sLineIn, "<!--itemstart ") = 1 Then
                    sOldHeading = sLineIn
                End If
            Loop
            FileClose(1)
            If sOldHeading <> "" Then
                Call ExtractDataFromFeedItemHeading(sOldHeading, dPostDate, iOldItemNum, iFeedID, iOriginalItemNum, False, sOldID, "")
                igOrderedTimeSeriesLastItemTodayID(i) = iOldItemNum
                ' Cleared so that a day file with no marker is reported instead of reusing the
                ' previous day's heading.
                sOldHeading = ""
            Else
                MsgBox("heading error in " & sLineIn & " in ")
            End If
        Next i

    End Sub

    Sub MakeItemIDsConsecutiveInTimeSeriesFiles(Optional ByVal sTimeSeriesFolder As String = "")
        'Renumbers them to make them consecutive. This is necessary in rss datasets from before July 2012.
        If sTimeSeriesFolder = "" Then sTimeSeriesFolder = sgRSSDataFolder & sgActiveProject & "time series plain text\"

        Dim i As Integer
        Dim iNewItemNum As Integer
        Dim iOldItemNum As Integer
        Dim iFeedID As Integer
        Dim iOriginalItemNum As Integer
        Dim sOldID As String
        Dim sLineIn As String
        Dim dPostDate As Date

        Dim sOrderedFileList() As String
        Dim fNumericDateList() As Double
        Dim iFileCount As Integer

        Dim srInFile As StreamReader
        Dim swOutFile As StreamWriter

        LoadTimeSeriesFilesIntoOrderedList(sTimeSeriesFolder, sOrderedFileList, fNumericDateList, iFileCount)

        For i = 1 To iFileCount

            mdiMain.DefInstance.Text = sOrderedFileList(i)
            System.Windows.Forms.Application.DoEvents()
            If File.Exists(sTimeSeriesFolder & sOrderedFileList(i) & ".xml") Then

                ' The day file is moved aside so the renumbered copy can be written under its own
                ' name. File.Move throws if TEMP already exists, so a TEMP left by an interrupted
                ' run stops processing with that day's data still in TEMP.
                File.Move(sTimeSeriesFolder & sOrderedFileList(i) & ".xml", sTimeSeriesFolder & "TEMP")
                srInFile = New StreamReader(sTimeSeriesFolder & "TEMP")
                swOutFile = New StreamWriter(sTimeSeriesFolder & sOrderedFileList(i) & ".xml")

                sLineIn = srInFile.ReadLine
                Do Until sLineIn Is Nothing
                    If InStr(sLineIn, "<!--itemstart ") = 1 Then
                        Call ExtractDataFromFeedItemHeading(sLineIn, dPostDate, iOldItemNum, iFeedID, iOriginalItemNum, True, sOldID, "")
                        ' iNewItemNum is not reset between files, so numbering runs on across days
                        ' in folder order. Example: three items on the first day become 1 to 3,
                        ' and the next day starts at 4.
                        iNewItemNum += 1
                        Call WriteDataToFeedItemHeading(swOutFile, dPostDate, iNewItemNum, iFeedID, iOriginalItemNum, sOldID)
                    Else
                        swOutFile.WriteLine(sLineIn)
                    End If

                    sLineIn = srInFile.ReadLine
                Loop

                srInFile.Close()
                swOutFile.Close()
                System.Windows.Forms.Application.DoEvents()
                ' Indexes the global day arrays by folder position, so they must be at least
                ' iFileCount long and in this folder's order.
                igOrderedTimeSeriesLastItemTodayID(i) = iNewItemNum

                File.Delete(sTimeSeriesFolder & "TEMP")
                System.Windows.Forms.Application.DoEvents()

            End If
        Next i
        ' End closes the application right after this message, and nothing here writes
        ' TimeSeries.txt.
        MsgBox("Finished processing up to " & iNewItemNum & " in " & sTimeSeriesFolder)
        End
    End Sub

    Sub SwapItemAndFeedIDsInTimeSeriesFiles(Optional ByVal sTimeSeriesFolder As String = "")
        Dim i As Integer
        Dim iOldItemNum As Integer
        Dim iFeedID As Integer
        Dim iOriginalItemNum As Integer
        Dim sOldID As String
        Dim sLineIn As String
        Dim dPostDate As Date
        If sTimeSeriesFolder = "" Then sTimeSeriesFolder = sgRSSDataFolder & sgActiveProject & "time series plain text\"

        Dim sOrderedFileList() As String
        Dim fNumericalDateList() As Double
        Dim iFileCount As Integer

        Dim srInFile As StreamReader
        Dim swOutFile As StreamWriter

        LoadTimeSeriesFilesIntoOrderedList(sTimeSeriesFolder, sOrderedFileList, fNumericalDateList, iFileCount)

        For i = 1 To iFileCount

            mdiMain.DefInstance.Text = sOrderedFileList(i)
            System.Windows.Forms.Application.DoEvents()
            If File.Exists(sTimeSeriesFolder & sOrderedFileList(i) & ".xml") Then

                File.Move(sTimeSeriesFolder & sOrderedFileList(i) & ".xml", sTimeSeriesFolder & "TEMP")
                srInFile = New StreamReader(sTimeSeriesFolder & "TEMP")
                swOutFile = New StreamWriter(sTimeSeriesFolder & sOrderedFileList(i) & ".xml")

                sLineIn = srInFile.ReadLine
                Do Until sLineIn Is Nothing
                    If InStr(sLineIn, "<!--itemstart ") = 1 Then
                        Call ExtractDataFromFeedItemHeading(sLineIn, dPostDate, iOldItemNum, iFeedID, iOriginalItemNum, True, sOldID, "")
                        ' Item and feed IDs change places through the argument order; compare the
                        ' call in MakeItemIDsConsecutiveInTimeSeriesFiles.
                        Call WriteDataToFeedItemHeading(swOutFile, dPostDate, iFeedID, iOldItemNum, iOriginalItemNum, sOldID)
                    Else
                        swOutFile.WriteLine(sLineIn)
                    End If

                    sLineIn = srInFile.ReadLine
                Loop

                srInFile.Close()
                swOutFile.Close()
                System.Windows.Forms.Application.DoEvents()

                File.Delete(sTimeSeriesFolder & "TEMP")
                System.Windows.Forms.Application.DoEvents()

            End If
        Next i
        MsgBox("Finished processing " & sTimeSeriesFolder)
        End
    End Sub

    Sub ViewReports()
        ' Static keeps the flag for the whole run, so the message appears only on the first
        ' failure.
        Static bReportsNotFound As Boolean
        Dim s As String = sgRSSDataFolder & sgActiveProject & "reports"
        Try
            Shell("explorer.exe """ & s & """", AppWinStyle.NormalFocus)
        Catch ex As Exception
            If Not bReportsNotFound Then
                MsgBox("Can't open reports folder " & s & vbNewLine & ex.Message)
            End If
            bReportsNotFound = True
        End Try

    End Sub
    Sub ViewRawData()
        Static bRawDataFoldersNotFound As Boolean
        Static rawdataTempFolderNotFound As Boolean
        Dim sFeedText2 As String = sgRSSDataFolder & sgActiveProject & "raw data"
        Dim sTemp As String = sgRSSDataFolder & sgActiveProject & "_Temp"

        ' The _Temp folder is opened in preference when it exists. The raw data folder is used
        ' when _Temp is absent or Shell fails on it.
        If Directory.Exists(sTemp) Then


            Try
                Shell("explorer.exe """ & sTemp & """", AppWinStyle.NormalFocus)
                Exit Sub
            Catch ex As Exception
                If Not rawdataTempFolderNotFound Then
                    MsgBox("Can't open raw data _Temp folder " & sTemp & vbNewLine & ex.Message)
                End If
                rawdataTempFolderNotFound = True
            End Try
        End If

        Try
            Shell("explorer.exe """ & sFeedText2 & """", AppWinStyle.NormalFocus)
        Catch ex As Exception
            If Not bRawDataFoldersNotFound Then
                MsgBox("Can't open raw data folder " & sFeedText2 & vbNewLine & ex.Message)
            End If
            bRawDataFoldersNotFound = True
        End Try

    End Sub


End Module
