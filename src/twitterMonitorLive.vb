Option Strict Off
Option Explicit On

Partial Module twitterMonitor

    Public Sub MonitorURLsUTF8(
        ByVal sSearchOrURLListFile As String,
        ByVal sSaveResultsFile As String,
        ByVal bGetFirstResultsPagesOnly As Boolean,
        ByVal bReportToRenvevik As Boolean,
        ByVal bAddReplyToUsersToTweetIfMissing As Boolean,
        ByVal iTwitterV2ApiQueryType As Integer,
        ByRef sSinceToQueryExtra As String,
        ByRef bActionCancelled As Boolean,
        ByVal iStartDay As Integer,
        ByVal iEndDay As Integer,
        ByVal iStartMonth As Integer,
        ByVal iEndMonth As Integer,
        ByVal iStartYear As Integer,
        ByVal iEndYear As Integer,
        ByVal iStepMinutes As Integer,
        ByRef frmForm As frmDataCollection)
        Dim i As Integer
        Dim iNextToMonitor As Integer
        Dim iURLCount As Integer
        Dim webClient As System.Net.WebClient = New System.Net.WebClient()
        Dim swResults, swLog As System.IO.StreamWriter
        Dim bFirstURL = Not System.IO.File.Exists(sSaveResultsFile)

        MonitorURLsUTF8_OpenFiles(sSaveResultsFile, sSearchOrURLListFile, swLog, swResults, bFirstURL, iTwitterV2ApiQueryType)

        LoadURLsToMonitor(sSearchOrURLListFile, True, bgTwitter2TimelineRemoveRetweets, iTwitterV2ApiQueryType, sSinceToQueryExtra)
        bgTwitterKeepMonitoring = True 'i.e. not paused. the pause button pauses.
        bgTwitterSilentMode = True 'to avoid crashing the macro by message boxes
        If igTwitterURLCount = 0 Then
            MsgBox("No URLs in Twitter query file! Lines in file must contain complete query urls, not just queries. See ""E.g."" links above button for examples" & vbCrLf & sSearchOrURLListFile)
            swResults.Close()
            swLog.Close()
            Return
        End If
        Dim sgCursorStr As String = "" 'the ID of the most recent tweet with respect to which we want to get more tweets
        Dim sgPrevCursorStr As String = ""
        Dim sgNextCursor As String = ""
        Dim sgNextCursorStr As String = ""
        Dim sTwitterV2ApiQueryName As String = ""
        Dim iuLargestIDInResults As ULong

        Dim sAcademicAuthorisation = ""

        If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeAcademic Then sAcademicAuthorisation = s_AcademicTwitterAuthorisation()
        If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeRecent OrElse iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeTimeline Then sAcademicAuthorisation = s_TwitterV2BearerAuthorisation()
        If sAcademicAuthorisation = "" Then
            bActionCancelled = True
            swResults.Close()
            swLog.Close()
            Return
        End If


        Dim dLastAccessTime(igTwitterURLCount) As Date
        For i = 1 To igTwitterURLCount
            dLastAccessTime(i) = Now.AddSeconds(3 * (i - 1)) 'stagger query times.
        Next
        Do While bgTwitterKeepMonitoring
            If Not b_MonitorURLsUTF8_SetupDates(dLastAccessTime, iNextToMonitor, iURLCount, frmForm) Then
                Exit Do
            End If

            dgTwitterURLLastFetch(iNextToMonitor) = Now 'this is when we started collecting data for the query

            If iStepMinutes = 0 Then 'no breaks to the query
                GetTwitterSearchResults(sgTwitterURLLabel(iNextToMonitor), sgTwitterURL(iNextToMonitor), bGetFirstResultsPagesOnly, bAddReplyToUsersToTweetIfMissing, iugTwitterURLLastID(iNextToMonitor), sgNextCursorStr, sgPrevCursorStr, sgCursorStr, sTwitterV2ApiQueryName, sAcademicAuthorisation, iTwitterV2ApiQueryType, swResults, frmForm)
                PrintTwitterResults(sgTwitterURLLabel(iNextToMonitor), swResults)
                swLog.WriteLine(sgTwitterURL(iNextToMonitor) & vbTab & Now() & vbTab & igTwitterEntries + igTwitterEntriesAlreadySaved & vbTab & sgTwitterWarning)
                igTwitterEntriesAlreadySaved = 0 'reset because not checking for duplicates
            Else
                Dim iStartMinute As Integer = 0
                Dim iStartHour As Integer = 0
                Dim iStartDayNow = iStartDay
                Dim iStartMonthNow = iStartMonth
                Dim iStartYearNow = iStartYear
                Dim iStartMinuteEnd As Integer
                Dim iStartHourEnd As Integer
                Dim iStartDayEnd As Integer
                Dim iStartMonthEnd As Integer
                Dim iStartYearEnd As Integer
                bGetFirstResultsPagesOnly = True
                Do
                    'get the next end time based on the start time and the interval period
                    GetOrSetNextQueryTimeEnd(iStartMinute, iStartHour, iStartDayNow, iEndDay, iStartMonthNow, iEndMonth, iStartYearNow, iEndYear, iStepMinutes, iStartMinuteEnd, iStartHourEnd, iStartDayEnd, iStartMonthEnd, iStartYearEnd)
                    frmForm.tsslToolStripStatusLabel.Text = iStartDayNow & "/" & iStartMonthNow & "/" & iStartYearNow & " " & iStartHour & ":" & Format(iStartMinute, "00") & " " & igTwitterEntries + igTwitterEntriesAlreadySaved
                    sSinceToQueryExtra = s_Twitter2StartAndEndDatesQueryParametersWithMinutes(iStartMinute, iStartMinuteEnd, iStartHour, iStartHourEnd, iStartDayNow, iStartDayEnd, iStartMonthNow, iStartMonthEnd, iStartYearNow, iStartYearEnd)
                    GetTwitterSearchResults(sgTwitterURLLabel(iNextToMonitor), sgTwitterURL(iNextToMonitor) & sSinceToQueryExtra, bGetFirstResultsPagesOnly, bAddReplyToUsersToTweetIfMissing, iugTwitterURLLastID(iNextToMonitor), sgNextCursorStr, sgPrevCursorStr, sgCursorStr, sTwitterV2ApiQueryName, sAcademicAuthorisation, iTwitterV2ApiQueryType, swResults, frmForm)
                    swLog.WriteLine(sgTwitterURL(iNextToMonitor) & sSinceToQueryExtra & vbTab & Now() & vbTab & igTwitterEntries + igTwitterEntriesAlreadySaved & vbTab & sgTwitterWarning)
                    igTwitterEntriesAlreadySaved = 0 'reset because not checking for duplicates
                    GetOrSetNextQueryTime(iStartMinute, iStartHour, iStartDayNow, iEndDay, iStartMonthNow, iEndMonth, iStartYearNow, iEndYear, iStepMinutes)
                    PrintTwitterResults(sgTwitterURLLabel(iNextToMonitor), swResults)
                Loop While iStartDayNow <> 0 'run out of dates
            End If

            If iTwitterV2ApiQueryType <> igTwitterV2ApiQueryTypeNone Then
                SaveTwitter2UserInfo()
                ResetTwitter2AuthorArrays()
            End If
            iuLargestIDInResults = iu_GetLargestIDInResults()
            Call SetNextTwitterAccessTime(iuLargestIDInResults, iNextToMonitor)

            dLastAccessTime(iNextToMonitor) = Now.AddSeconds(igTwitterURLLastWaitTimeSecs(iNextToMonitor))
            iURLCount += 1
            If iURLCount Mod 100 = 0 Then
                swResults.Close()
                System.Windows.Forms.Application.DoEvents()
                swResults = New System.IO.StreamWriter(sSaveResultsFile, True, System.Text.Encoding.UTF8)
            End If
            If iNextToMonitor = igTwitterURLCount Then 'end of the round for each query
                If bGetFirstResultsPagesOnly Then bgTwitterKeepMonitoring = False 'stop after one round as only intended to be run once
                If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeTimeline Then bgTwitterKeepMonitoring = False
                If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeAcademic Then bgTwitterKeepMonitoring = False
            End If
        Loop
        swResults.Close()
        swLog.Close()
        SaveMonitoringURLs("")
    End Sub

    Private Sub GetOrSetNextQueryTimeEnd(ByVal iStartMinute As Integer, ByVal iStartHour As Integer, ByVal iStartDay As Integer, ByVal iEndDay As Integer, ByVal iStartMonth As Integer, ByVal iEndMonth As Integer, ByVal iStartYear As Integer, ByVal iEndYear As Integer, ByVal iStepMinutes As Integer, ByRef iStartMinuteEnd As Integer, ByRef iStartHourEnd As Integer, ByRef iStartDayEnd As Integer, ByRef iStartMonthEnd As Integer, ByRef iStartYearEnd As Integer)
        iStartMinuteEnd = iStartMinute
        iStartHourEnd = iStartHour
        iStartDayEnd = iStartDay
        iStartMonthEnd = iStartMonth
        iStartYearEnd = iStartYear
        GetOrSetNextQueryTime(iStartMinuteEnd, iStartHourEnd, iStartDayEnd, iEndDay, iStartMonthEnd, iEndMonth, iStartYearEnd, iEndYear, iStepMinutes)
        If iStartDayEnd > 0 Then Return
        'end of loop
        iStartMinuteEnd = 59
        iStartHourEnd = 23
        iStartDayEnd = iEndDay
        iStartMonthEnd = iEndMonth
        iStartYearEnd = iEndYear 'exit the loop because run out of end date, essentially iStartDay=0
    End Sub

    Private Sub GetOrSetNextQueryTime(ByRef iStartMinute As Integer, ByRef iStartHour As Integer, ByRef iStartDay As Integer, ByVal iEndDay As Integer, ByRef iStartMonth As Integer, ByVal iEndMonth As Integer, ByRef iStartYear As Integer, ByVal iEndYear As Integer, ByVal iStepMinutes As Integer)
        Dim bRecheckDateInfo As Boolean
        Dim iExtraDays As Integer
        Dim iExtraHours As Integer
        iStartMinute = iStartMinute + iStepMinutes
        If iStartMinute < 60 Then Return
        'iterate through adding hours until get to end time
        iExtraHours = iStartMinute \ 60 'number of hours to be added to starttime to get the minute value of the new time which is the step minutes split into hours and minutes.
        iStartMinute = iStartMinute Mod 60 'leftover minutes 
        iStartHour = iStartHour + iExtraHours
        If iStartHour < 24 Then Return
        iExtraDays = iStartHour \ 24
        iStartHour = iStartHour Mod 24 'leftover hours
        iStartDay = iStartDay + iExtraDays
        'now need to check if the number of days added makes the time go over to the next month
        Do
            bRecheckDateInfo = False
            Select Case iStartMonth
                Case 2
                    If DateTime.IsLeapYear(iStartYear) Then
                        If iStartDay > 29 Then
                            iStartDay = iStartDay - 29
                            bRecheckDateInfo = True
                        End If
                    Else
                        If iStartDay > 28 Then
                            iStartDay = iStartDay - 28
                            bRecheckDateInfo = True
                        End If
                    End If
                Case 4, 6, 9, 11
                    If iStartDay > 30 Then
                        iStartDay = iStartDay - 30
                        bRecheckDateInfo = True
                    End If
                Case Else
                    If iStartDay > 31 Then
                        iStartDay = iStartDay - 31
                        bRecheckDateInfo = True
                    End If
            End Select
            If bRecheckDateInfo Then
                If iStartMonth = 12 Then
                    iStartMonth = 1
                    iStartYear = iStartYear + 1
                Else
                    iStartMonth = iStartMonth + 1
                End If
            End If
        Loop While bRecheckDateInfo
        'final check if we've gone beyond the desired time
        If iStartYear > iEndYear Then
            iStartDay = 0 'end the loop as useing day=0 as sign it is finished
        ElseIf iStartYear = iEndYear Then
            If iStartMonth > iEndMonth Then iStartDay = 0 'end the loop
            If iStartMonth = iEndMonth Then
                If iStartDay > iEndDay Then iStartDay = 0 'end of loop as useing day=0 as sign it is finished
                If iStartDay = iEndDay And iStartHour = 23 And iStartMinute = 59 Then iStartDay = 0 'end of loop as gone as far as last minute of day
            Else
                'iStartMonth < iEndMonth
            End If
        Else
            'iStartYear < iEndYear, so not going over end yet.
        End If
    End Sub

    Private Sub SetNextTwitterAccessTime(ByVal iuLargestIDInResults As ULong, ByVal iNextToMonitor As Integer)
        'get the time to wait to gather data for this url next. too confusing 
        'need to add if there are cases of unexplained gaps in the data
        If iuLargestIDInResults.CompareTo(iugTwitterURLLastID(iNextToMonitor)) > 0 Then
            iugTwitterURLLastID(iNextToMonitor) = iuLargestIDInResults
        End If
        If igTwitterEntries < 40 Then
            igTwitterURLLastWaitTimeSecs(iNextToMonitor) *= 2
            If igTwitterURLLastWaitTimeSecs(iNextToMonitor) > igTwitterMaxMonitoringSecs Then igTwitterURLLastWaitTimeSecs(iNextToMonitor) = igTwitterMaxMonitoringSecs
        ElseIf igTwitterEntries > 80 Then
            igTwitterURLLastWaitTimeSecs(iNextToMonitor) /= 2
            If igTwitterURLLastWaitTimeSecs(iNextToMonitor) < igTwitterMinMonitoringSecs Then igTwitterURLLastWaitTimeSecs(iNextToMonitor) = igTwitterMinMonitoringSecs
        End If
    End Sub

    Public Function s_CleanedSearchQuery(ByRef sOriginalQuery As String) As String
        'given a twitter seach query e.g., "%22Sentiment140%22" or "http://search.twitter.com/search.json?rpp=100&geocode=38.996721%2C-104.960699%2C2000mi&q=iPad"
        'return a version with %22 etc converted to readable query 
        If sOriginalQuery.IndexOf("%") >= 0 Then
            s_CleanedSearchQuery = sOriginalQuery.Replace("%22", """").Replace("%23", "#").Replace("%20", " ").Replace("%40", "@")
        Else
            s_CleanedSearchQuery = sOriginalQuery
        End If
        If s_CleanedSearchQuery.IndexOf("&count") >= 0 Then s_CleanedSearchQuery = s_CleanedSearchQuery.Replace("&count=100", "")

        Dim iIndex As Integer
        iIndex = s_CleanedSearchQuery.IndexOf("&lang=")
        If iIndex > 0 Then s_CleanedSearchQuery = s_CleanedSearchQuery.Substring(0, iIndex)
        iIndex = s_CleanedSearchQuery.IndexOf("?query=")
        If iIndex > 0 Then
            If iIndex < s_CleanedSearchQuery.Length - 9 Then
                s_CleanedSearchQuery = s_CleanedSearchQuery.Substring(iIndex + 7)
            End If
        End If
    End Function

    Private Sub ReportToRenvevik(ByRef sURLListFile As String, ByVal iDelayMiliseconds As Integer, ByVal iCount As Integer, ByRef frmForm As Form)
    End Sub

    Public Sub ResponsiveSleep3(ByRef iMilliSeconds As Integer)
        Dim i As Integer
        For i = 1 To CInt(iMilliSeconds / 500)
            Threading.Thread.Sleep(500)
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

    Public Function iu_AddOne(ByRef iuUnsigned As ULong) As ULong
        'takes a very big integer (up to 18 quintillion), converts it to a string, adds one, watches for overflows, and returns the integer value.
        'could be used to create unique IDs. Actually just happened to need it for Twitter, but this is idea as good as any other for a unique ID
        'Twitter IDs are a string like "12345678" and are basically a string of digits. We need to add 1 each time to ensure there is a unique ID which is one bigger than the must recent, and this routine does that.

        Dim i As Integer
        Dim nextCounter As String

        nextCounter = Convert.ToString(iuUnsigned)
        For i = nextCounter.Length - 1 To 0 Step -1 'convert each digit on by one, starting from least significant end
            Select Case nextCounter.Substring(i, 1)
                Case "9"
                    nextCounter = nextCounter.Substring(0, i) & "0" & nextCounter.Substring(i + 1)
                    Continue For 'have to carry the 1 to next digit
                Case Else
                    nextCounter = nextCounter.Substring(0, i) & (Val(nextCounter.Substring(i, 1)) + 1).ToString & nextCounter.Substring(i + 1)
                    'no carryover
                    Return Convert.ToUInt64(nextCounter)
            End Select
        Next
        'have carried over a 1 for every digit, need another digit
        Return Convert.ToUInt64("1" & nextCounter)
    End Function

    Public Sub ConvertAndProcessTwitterFile(ByRef sTweetFile As String, ByVal iSearchCount As Integer, ByRef sUserList As String, ByRef sLanguageSpecified As String, ByVal bQueriesMustMatchTweets As Boolean, ByRef frmForm As Form)

        Const iQueryCol As Integer = 0
        Const iDateCol As Integer = 7
        Const iScreenameCol As Integer = 2
        Const iTextCol As Integer = 3
        Const iCountryCodeCol As Integer = 8
        Const iFollowersCol As Integer = 10
        Dim bFilterOutDuplicateTweets As Boolean = False
        Dim bFilterOutDuplicateTweetsByIdenticalName As Boolean = False
        Dim bLanguagesWithSpaces As Boolean = True

        If MsgBox("Filter out duplicate tweets with identical text? This would include retweets except one?" & vbCrLf & _
               "[Recommended answer: YES]" & vbCrLf & _
               "Yes may crash the program for big files > 100Mb collected over months.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bFilterOutDuplicateTweets = True
        Else
            If iSearchCount > 1 Then
                If MsgBox("Filter out duplicate tweets with identical text AND from same tweeter? This would include all retweets except one." & vbCrLf & _
                   "[Recommended answer: YES if multiple queries used to gather data, otherwise NO]" & vbCrLf & _
                   "Note that YES may crash the program for big files > 100Mb", MsgBoxStyle.YesNo) = MsgBoxResult.Yes _
                        Then bFilterOutDuplicateTweetsByIdenticalName = True
            End If
        End If
        If sLanguageSpecified <> "" AndAlso sLanguageSpecified.Length < 6 Then bLanguagesWithSpaces = False
        If sLanguageSpecified = "ja" Then SegmentJapanese(sTweetFile, iTextCol, "")
        If sLanguageSpecified = "zh" Then SegmentChinese(sTweetFile, iTextCol, "")
        ConvertTwitterFileToMozdehFormatUTF8(sTweetFile, "", sUserList, iCountryCodeCol, iQueryCol, iDateCol, iTextCol, iScreenameCol, iFollowersCol, sgRSSDataFolder & sgActiveProject, bFilterOutDuplicateTweetsByIdenticalName, bFilterOutDuplicateTweets, bLanguagesWithSpaces, False, bQueriesMustMatchTweets, frmForm)
    End Sub


    Public Sub SegmentJapanese(ByRef sTweetFile As String, ByVal iTextCol As Integer, ByRef sFileNumberMessage As String)
        'given a file, create a batch file and get the Java program via internet to do the segmentation
        'first make a copy of the sTweetFile, ending _originalUnsegmented.text. This file is not used again, but is kept as a record.
        Dim sOriginalFile As String = s_ChopFileNameExtension(sTweetFile) & "_originalUnsegmented.text"
        If System.IO.File.Exists(sOriginalFile) Then
            MsgBox(sFileNumberMessage & "File " & sTweetFile & " already segmented for Japanese.")
            Return
        End If

        'the Segmenter program is stored in the Mozdeh data folder
        Dim sSegmenterCodeFile As String = sgRSSDataFolder & "Segmenter.jar"
        Dim sSegmenterBatchCodeFile As String = s_FolderOfFile(sTweetFile) & "\segment.bat"

        System.IO.File.Move(sTweetFile, sOriginalFile)

        If Not System.IO.File.Exists(sSegmenterCodeFile) Then
            Try
                Dim sSegmenterSHA As String = sgMozdehUrl & "pics/Segmenter.jar"
                Dim sEmptyString As String = ""
                Dim sResultsText As String = ""
                Dim bySegmenter() As Byte = httpClass.by_GetURLDataBin(sSegmenterSHA, sEmptyString, sResultsText)
                If bySegmenter.Length > 1 Then
                    'download succeeded
                    'save results to file
                    Dim fsResults As New System.IO.FileStream(sSegmenterCodeFile, System.IO.FileMode.Create)
                    fsResults.Write(bySegmenter, 0, bySegmenter.Length)
                    fsResults.Close()
                End If
            Catch ex As Exception
                Dim sException As String = ex.Message
                MsgBox("[SegmentJapanese] Can't save file " & sSegmenterCodeFile & " so can't split Japanese text into words! If possible, manually download the file to " & sSegmenterCodeFile & " and then click OK", MsgBoxStyle.OkOnly, sException)
                If Not System.IO.File.Exists(sSegmenterCodeFile) Then
                    If Not System.IO.File.Exists(sTweetFile) Then System.IO.File.Move(sOriginalFile, sTweetFile) 'restore the original
                    Return
                End If
            End Try
        End If
        'create a batch file
        Dim sw As New System.IO.StreamWriter(sSegmenterBatchCodeFile)
        sw.WriteLine("java -jar """ & sSegmenterCodeFile & """ input """ & sOriginalFile & """ output """ & sTweetFile & """ col " & iTextCol)
        sw.WriteLine("Echo Finished! Please close this window now.")
        sw.WriteLine("pause")
        sw.Close()
        Try
            System.Diagnostics.Process.Start(sSegmenterBatchCodeFile)
            InputBox(sFileNumberMessage & "A new program has started in a separate window to segment the Japanese text into words. Please wait for it (may be 30-60 mins) to report that it has finished before clicking OK." &
                     vbCrLf & vbCrLf & vbCrLf &
                     "If Java isn't on your system you will get an error message like:" & vbCrLf &
                     "<'java' is not recognized as an internal or external command, operable program or batch file in this window.>" & vbCrLf &
                     "If you see this message then" & vbCrLf &
                     "(1) Install Java on your computer (link below) and" & vbCrLf &
                     "(2) Double click the file " & sSegmenterBatchCodeFile & " and" & vbCrLf &
                     "(3) Click OK below when this program has finished.",
                     "Japanese text word segmentation",
                     "https://java.com/en/download/help/windows_manual_download.xml")
        Catch ex As Exception
            MessageBox.Show("Unable to run segmenter program " & sSegmenterBatchCodeFile & vbCrLf & "Please try to run it your self by double-clicking it then clicking this OK button after.")
        End Try
        If Not System.IO.File.Exists(sTweetFile) Then
            System.IO.File.Move(sOriginalFile, sTweetFile) 'restore the original
            MsgBox("Something has gone wrong with the segmentation, sorry. Most of Mozdeh's functions will not work well on this text. The data is at: " & sTweetFile)
        End If
    End Sub


    Public Sub SegmentChinese(ByRef sTweetFile As String, ByVal iTextCol As Integer, ByRef sFileNumberMessage As String)
        'given a file, create a batch file and get the Java program via internet to do the segmentation
        'first make a copy of the sTweetFile, ending _originalUnsegmented.text. This file is not used again, but is kept as a record.
        iTextCol += 1
        Dim sOriginalFile As String = s_ChopFileNameExtension(sTweetFile) & "_originalUnsegmented.text"
        If System.IO.File.Exists(sOriginalFile) Then
            MsgBox(sFileNumberMessage & "File " & sTweetFile & " already segmented for Chinese.")
            Return
        End If

        'the Segmenter program batch file is stored in the Mozdeh data folder
        Dim sSegmenterBatchCodeFile As String = sgRSSDataFolder & "stanford-segmenter-2020-11-17\segment.bat"
        Dim sSegmenterZip As String = sgRSSDataFolder & "stanford-segmenter-4.2.0.zip"

        Dim sMyPath As String = s_FolderOfFile(sTweetFile)
        Dim sNewSegmentBatchFile As String = sMyPath & "\segment.bat"

        'move original file
        System.IO.File.Move(sTweetFile, sOriginalFile)

        Dim sUnsegmentedChiieseFileInput As String = sOriginalFile & "Col" & iTextCol & ".txt" 'this is the input to segmenter which wants single file of text only
        Dim sSegmentedChineseFileOutput As String = sUnsegmentedChiieseFileInput & "_seg.txt" ' this is the output.

        TextProcessing.ExtractColFomFileUtf8(sOriginalFile, iTextCol, sUnsegmentedChiieseFileInput, True) 'ignore first true value. This line create the file that the segmenter will segment.


        If Not System.IO.File.Exists(sSegmenterBatchCodeFile) Then
            If Not b_InstallStanfordSegmenter(sSegmenterZip) Then
                If Not System.IO.File.Exists(sTweetFile) Then System.IO.File.Move(sOriginalFile, sTweetFile) 'restore the original
                Return
            End If
        End If

        'create a new batch file
        Dim sw As New System.IO.StreamWriter(sNewSegmentBatchFile)
        sw.WriteLine("ECHO Adding spaces between the Chinese words")
        sw.WriteLine("""" & sSegmenterBatchCodeFile & """" & " -k ctb """ & sUnsegmentedChiieseFileInput & """  UTF-8 0 >  """ & sSegmentedChineseFileOutput & """")
        sw.WriteLine("ECHO Finished! If there is an error message above, the program has not worked. Please close this window now.")
        sw.WriteLine("PAUSE")
        sw.Close()
        Try
            Shell(sNewSegmentBatchFile, AppWinStyle.NormalFocus, False)

            InputBox(sFileNumberMessage & "A new program has just started in a separate window to segment the Chinese text into words. Please wait for it to close or report that it has finished (may be 30-60 mins) before clicking OK." &
                     vbCrLf & vbCrLf & vbCrLf &
                     "If Java isn't on your system you will get an error message like:" & vbCrLf &
                     "<'java' is not recognized as an internal or external command, operable program or batch file in this window.>" & vbCrLf &
                     "If you see this message then" & vbCrLf &
                     "(1) Install Java on your computer (link below) and" & vbCrLf &
                     "(2) Double click the file " & sNewSegmentBatchFile & " and wait for it to finish before closing EITHER window.",
                     "Chinese text word segmentation",
                     "https://java.com/en/download/help/windows_manual_download.xml")
        Catch ex As Exception
            MessageBox.Show("Unable to run segmenter program " & sNewSegmentBatchFile & vbCrLf & "Please try to run it your self by double-clicking it then clicking this OK button after.")
        End Try
        TextProcessing.ReplaceUnsegmentedColInFileWithSegmentedFileUTF8(sOriginalFile, iTextCol, sSegmentedChineseFileOutput, sTweetFile)
        If Not System.IO.File.Exists(sTweetFile) Then
            System.IO.File.Move(sOriginalFile, sTweetFile) 'restore the original
            MsgBox("Something has gone wrong with the segmentation, sorry. Most of Mozdeh's functions will not work well on this text. The data is at: " & sTweetFile)
        End If
    End Sub


    Private Function b_InstallStanfordSegmenter(ByRef sSegmenterZip As String) As Boolean
        'unzip Stanford segmenter which is stored as a zip file 
        Dim sSourceSegmenterZip As String = "C:\Users\Jane Doe\Dropbox\programs\Java and Jars\stanford-segmenter-4.2.0.zip" 'so I don't keep downloading the file when on my own desktop.
        Dim sSegmenterInstallBatchFile As String = sgRSSDataFolder & "UnzipChineseSegmenter.bat"

        If System.IO.File.Exists(sSourceSegmenterZip) Then
            FileCopy(sSourceSegmenterZip, sSegmenterZip)
        Else

            Try
                Dim sSegmenterSHA As String = sgMozdehUrl & "pics/stanford-segmenter-4.2.0.zip"
                Dim sEmptyString As String = ""
                Dim sResultsText As String = ""
                Dim bySegmenter() As Byte = httpClass.by_GetURLDataBin(sSegmenterSHA, sEmptyString, sResultsText)
                If bySegmenter.Length > 1 Then
                    Dim fsResults As New System.IO.FileStream(sSegmenterZip, System.IO.FileMode.Create)
                    fsResults.Write(bySegmenter, 0, bySegmenter.Length)
                    fsResults.Close()
                End If
            Catch ex As Exception
                Dim sException As String = ex.Message
                MsgBox("[SegmentChinese] Can't save file " & sSegmenterZip & " so can't split Chinese text into words! If possible, manually download the file to " & sSegmenterZip & ", unzip it there and then click OK", MsgBoxStyle.OkOnly, sException)
                If Not System.IO.File.Exists(sSegmenterZip) Then
                    Return False
                End If
            End Try
        End If

        Try
            'create files in moz_data folder to run windows unzip commands
            Dim sw As New System.IO.StreamWriter(sSegmenterInstallBatchFile)
            sw.WriteLine("ECHO unzipping the file " & sSegmenterZip)
            sw.WriteLine("unzip """ & sSegmenterZip & """")
            sw.WriteLine("ECHO If there is an error message above, please 1) unzip the file IN PLACE so the subfolder of moz_data is stanford-segmenter-2020-11-17 and then 2) close this window.")
            sw.WriteLine("ECHO Please close this window when the file is unzipped.")
            sw.WriteLine("PAUSE")
            sw.Close()

            MsgBox("Click OK now and a Windows command window will now open to unzip the file. Please follow the instructions in the command window." &
                   vbCrLf & vbCrLf & vbCrLf & vbCrLf &
                   sSegmenterZip)

            'finally, unzip the file

            Shell(sSegmenterInstallBatchFile, AppWinStyle.NormalFocus, True)
        Catch ex As Exception
            MsgBox("Can't uzip file " & sSegmenterZip & "! Please unzip it in its current place and then click OK", MsgBoxStyle.OkOnly, ex.Message)
            If Not System.IO.File.Exists(sSegmenterZip) Then
                Return False
            End If

        End Try
        Return True

    End Function


End Module
