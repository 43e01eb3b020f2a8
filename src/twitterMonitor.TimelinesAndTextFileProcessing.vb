Imports System.IO
Imports System.Net

Partial Module twitterMonitor
    ' The following module level variables are used to track a set of URL's that we want to monitor, i.e. we want to run the
    ' associated searches with separations of at least hours, days, etc depending on the volume of tweets per day we want
    ' Monitoring terminates when we have reached a given number of maximum tweets as defined in frmTwitterMonitor according
    ' to the given time period and the volume of tweets per day set by the user e.g. no more than 1500 tweets in 7 days


    Public Sub DownloadTimelinesUTF8(ByVal sUsernamesFile As String, _
                                      ByVal sSaveResultsFile As String, _
                                      ByVal bIgnoreRetweets As Boolean, _
                                      ByVal bReportToRenvevik As Boolean, _
                                      ByVal bAddReplyToUsersToTweetIfMissing As Boolean, _
                                      ByVal iTwitterV2ApiQueryType As Integer, _
                                      ByRef frmForm As Form _
                                      )
        ' load a list of users and get their most recent 3,200 tweets
        ' each time we call GetTwitterTimeline we raise the max ID to oldest tweet downloaded, so we eventually get all available tweets for them

        Dim iIndex As Integer ' index into urls or username array

        Dim myWebClient As New WebClient
        ' This is checked before the StreamWriter below creates the file, so the heading is
        ' written only for a new file.
        Dim bNeedHeading As Boolean = Not System.IO.File.Exists(sSaveResultsFile)
        Dim bGetAllPagesAvailable As Boolean = True
        Dim oauth_consumer_key As String = ""
        Dim oauth_consumer_secret As String = ""
        Dim oauth_token As String = ""
        Dim oauth_token_secret As String = ""
        Dim user_id As String = ""
        Dim screen_name As String = ""
        Dim oauth_bearer_key As String = ""

        If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeAcademic Then oauth_bearer_key = s_AcademicTwitterAuthorisation()
        If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeRecent Or iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeTimeline Then oauth_bearer_key = s_TwitterV2BearerAuthorisation()
        ' OAuth 1 user authorisation is used only when no bearer key was obtained, which includes
        ' query types other than academic, recent and timeline.
        If oauth_bearer_key = "" Then AuthorizeUser(oauth_consumer_key, oauth_consumer_secret, oauth_token, oauth_token_secret, user_id, screen_name)

        Dim swResults As New StreamWriter(sSaveResultsFile, True, System.Text.Encoding.UTF8)
        Dim swLog As New StreamWriter(sUsernamesFile & "_log.txt", True, System.Text.Encoding.UTF8)
        If bNeedHeading Then PrintTwitterResultsHeading(igTwitterV2ApiQueryTypeNone, swResults)
        ' Read the user's timline
        LoadTwitterV2TimelineIdURLsToMonitor(sUsernamesFile, bIgnoreRetweets, oauth_bearer_key) ' loads sgTwitterURL with one API call per person 

        If igTwitterURLCount = 0 Then ' no usernames
            MsgBox("No URLs in Twitter user file! Lines in file must contain usernames." & vbCrLf & sUsernamesFile)
            swResults.Close()
            swLog.Close()
            Exit Sub

        End If

        ' The upper bound is igTwitterURLCount. URLs are numbered from 1, so index 0 is unused.
        Dim dNextMonitorTime(igTwitterURLCount) As Date
        For iIndex = 1 To igTwitterURLCount
            ' All URLs are due at once. The selector's strict < keeps the lowest index among equal
            ' times, so they are taken in index order.
            dNextMonitorTime(iIndex) = Now.AddMilliseconds(1) ' ready to monitor
        Next

        Dim bGetCoordinates As Boolean = False
        If sgTwitterURL(1).IndexOf("geocode=") > 0 Then bGetCoordinates = True
        bgTwitterKeepMonitoring = True

        Do While bgTwitterKeepMonitoring = True
            ' select a twitter request that is due
            If b_SelectNextTwitterUrlAndMonitorIt_Timelines(oauth_consumer_key, oauth_consumer_secret, oauth_token, oauth_token_secret, user_id, screen_name, oauth_bearer_key, _
                                                         dNextMonitorTime, bGetAllPagesAvailable, 100000, True, bReportToRenvevik, bAddReplyToUsersToTweetIfMissing, swLog, swResults, sSaveResultsFile, sUsernamesFile, frmForm) = False Then Exit Do

        Loop
        swResults.Close()
        swLog.Close()
        SaveMonitoringURLs("")
    End Sub

    Private Function b_SelectNextTwitterUrlAndMonitorIt_Timelines(ByRef oauth_consumer_key As String, _
                                                               ByRef oauth_consumer_secret As String, _
                                                               ByRef oauth_token As String, _
                                                               ByRef oauth_token_secret As String, _
                                                               ByRef user_id As String, _
                                                               ByRef screen_name As String, _
                                                               ByRef oauth_bearer_key As String, _
                                                               ByRef dNextMonitorTime() As Date, _
                                                               ByVal bGetAllPagesAvailable As Boolean, _
                                                               ByVal iMaxPagesToGetForFirstSearch As Integer, _
                                                               ByVal bSearchOnce As Boolean, _
                                                               ByVal bReportToRenvevik As Boolean, _
                                                               ByVal bAddReplyToUsersToTweetIfMissing As Boolean, _
                                                               ByRef swLog As StreamWriter, _
                                                               ByRef swResultsSummary As StreamWriter, _
                                                               ByRef sSaveResultsFile As String, _
                                                               ByRef sURLListFile As String, _
                                                               ByRef frmForm As Form _
                                                                     ) As Boolean
        ' return false if we should terminate monitoring due to reaching the limit of queries for this connection

        Static iTwitterCallCount As Integer ' number of requests made so far
        Dim iDateWindowMilliSecs As Integer
        Dim iNext As Integer = 1 ' next URL to get
        Dim dEarliestMonitorTime As System.DateTime = dNextMonitorTime(1)
        Dim iIndex As Integer
        Dim iLargestID As ULong

        ' Strict < keeps the earlier index on ties.
        For iIndex = 2 To igTwitterURLCount ' find the next earliest monitor time
            If dNextMonitorTime(iIndex) < dEarliestMonitorTime Then
                dEarliestMonitorTime = dNextMonitorTime(iIndex)
                iNext = iIndex ' ready to be selected for monitoring
            End If
        Next

        If dEarliestMonitorTime > Now() Then ' we wait together so as to show regular progress to user
            ' An Integer count of milliseconds fits waits up to about 24.8 days.
            iDateWindowMilliSecs = dEarliestMonitorTime.Subtract(Now()).TotalMilliseconds ' we can afford to wait this long
            Application.DoEvents()
            frmForm.Text = CStr(iTwitterCallCount) & " requests. Next=" & sgTwitterURLLabel(iNext) & ". Last got:" & igTwitterEntries & " " & sgTwitterWarning
            Application.DoEvents()
            ' CInt rounds half to even, so a wait of 1,400 ms gives one sleep, 2,500 ms gives two
            ' and 3,500 ms gives four. A fetch can therefore start up to half a second before it
            ' is due.
            For iIndex = 1 To CInt(iDateWindowMilliSecs / 1000) ' we wait in short sleeps so that we can terminate monitoring if the user changes his/her mind
                ResponsiveSleep(1000)
                ' Returning False here ends the caller's loop.
                If bgTwitterKeepMonitoring = False Then Return False
            Next

        End If
        ' Recorded after any wait, so this is the actual fetch time.
        dgTwitterURLLastFetch(iNext) = Now

        GetTwitterTimeline(sgTwitterURL(iNext), bAddReplyToUsersToTweetIfMissing, oauth_consumer_key, oauth_consumer_secret, oauth_token, oauth_token_secret, oauth_bearer_key, frmForm)

        frmForm.Text = "Got " & frmForm.Text
        Application.DoEvents()
        ' Log row fields are URL, time, entry count and warning, tab separated.
        swLog.WriteLine(sgTwitterURL(iNext) & vbTab & Now & vbTab & igTwitterEntries & vbTab & sgTwitterWarning)

        PrintTwitterResults(sgTwitterURLLabel(iNext), "", swResultsSummary)
        iLargestID = iu_GetLargestIDInResults()
        ' Keeps the highest ID ever seen for this URL. A fetch that returns lower IDs never lowers
        ' it.
        If iLargestID > iugTwitterURLLastID(iNext) Then iugTwitterURLLastID(iNext) = iLargestID

        ' Adjust wait time based on # of entries. The thinking here is that we want to get about
        ' 40-80 tweets with each fetch so we adjust the time between fetches accordingly
        If igTwitterEntries < 40 Then
            ' Fewer than 40 entries doubles the wait up to the maximum, e.g. 600 s becomes 1,200
            ' s. From 40 to 80 entries the wait is unchanged.
            igTwitterURLLastWaitTimeSecs(iNext) *= 2
            If igTwitterURLLastWaitTimeSecs(iNext) > igTwitterMaxMonitoringSecs Then igTwitterURLLastWaitTimeSecs(iNext) = igTwitterMaxMonitoringSecs
        ElseIf igTwitterEntries > 80 Then
            ' Integer /= divides as floating point and then rounds half to even, so a wait of 5
            ' becomes 2 and a wait of 3 also becomes 2. The result is then held at or above the
            ' minimum.
            igTwitterURLLastWaitTimeSecs(iNext) /= 2
            If igTwitterURLLastWaitTimeSecs(iNext) < igTwitterMinMonitoringSecs Then igTwitterURLLastWaitTimeSecs(iNext) = igTwitterMinMonitoringSecs
        End If

        If bSearchOnce Then
            ' Fetched URLs move into the future while unfetched ones stay due from the start, so
            ' each URL is fetched once in index order. The adaptive wait above is not used in this
            ' mode.
            dNextMonitorTime(iNext) = Now.AddSeconds(1 + iNext)
        Else
            dNextMonitorTime(iNext) = Now.AddSeconds(igTwitterURLLastWaitTimeSecs(iNext))
        End If

        iTwitterCallCount += 1
        ' The call count is Static, so it carries over between calls and between runs in the same
        ' process, and this fires on every hundredth request overall. Closing and reopening the
        ' writer flushes saved results to disk. swResultsSummary is ByRef, so the caller's writer
        ' is replaced and the caller closes the new one.
        If iTwitterCallCount Mod 100 = 0 Then
            swResultsSummary.Close()
            Application.DoEvents()
            swResultsSummary = New StreamWriter(sSaveResultsFile, True, System.Text.Encoding.UTF8)
            ' have we reached the maximum number of URLs we get sent each 15 minutes?
            If bReportToRenvevik = True Then ReportToRenvevik(sURLListFile, iDateWindowMilliSecs, iTwitterCallCount, frmForm)

        End If

        ' Stops monitoring once the last index has been fetched, which in search-once mode is the
        ' last URL.
        If bSearchOnce And iNext = igTwitterURLCount Then bgTwitterKeepMonitoring = False

        Return True
    End Function

    Public Sub FilterTabSeparatedFilesByAuthorLabelAndText(ByRef sOriginalDataFolder As String, _
                                                     ByRef sFileNameEndingPattern As String, _
                                                     ByVal iLabelCol As Integer, _
                                                     ByVal iAuthorCol As Integer, _
                                                     ByVal iTextCol As Integer, _
                                                     ByVal bPickOneTextAtRandomPerAuthor As Boolean, _
                                                     ByVal bExcludeUngenderedCommenters As Boolean, _
                                                     ByRef sLabelsToExtractLC As String, _
                                                     ByRef sAuthorsToExtractLC As String, _
                                                     ByRef sTextsToMatch As String, _
                                                     ByVal bMatchTextAndSubreddit As Boolean, _
                                                     ByVal bAddLabelToUsername As Boolean, _
                                                     ByRef sTargetDataFolder As String, _
                                                     ByRef frmForm As Form _
                                                     )
        ' code to filter tab separated label, username, text files e.g. subreddit>comment to extract posts from the subreddit
        ' of interest and either posts from all users in that subreddit, or post from just the specified users in the subreddit

        Dim iFile As Integer
        Dim sFilename As String
        Dim sTargetFile As String
        Dim sLine As String
        ' These are Static, so the paths are built once on the first call and a later change to
        ' sgGenderFolder is not seen.
        Static sMaleNamesFile As String = sgGenderFolder & "Male Names.txt"
        Static sFemaleNamesFile As String = sgGenderFolder & "Female Names.txt"
        Dim sReddits() As String = Nothing
        Dim sLabels() As String = Nothing
        Dim sTexts() As String = Nothing
        Dim sFields() As String
        Dim srFile As StreamReader
        Dim swFile As StreamWriter
        Dim bExtract As Boolean
        Dim iMaxCol As Integer
        Dim sFiles() As String

        iMaxCol = Math.Max(Math.Max(iLabelCol, iAuthorCol), iTextCol)
        ' sReddits holds the label list and sLabels holds the author list. Both are lower-cased to
        ' match the lower-cased fields, and pipes at either end are trimmed before splitting.
        If sLabelsToExtractLC <> "" Then sReddits = sLabelsToExtractLC.ToLower.Trim("|"c).Split("|"c)
        If sAuthorsToExtractLC <> "" Then sLabels = sAuthorsToExtractLC.ToLower.Trim("|"c).Split("|"c)
        ' Texts keep their case, unlike labels and authors.
        If sTextsToMatch <> "" Then sTexts = sTextsToMatch.Trim("|"c).Split("|"c)
        sFiles = Directory.GetFiles(sOriginalDataFolder, sFileNameEndingPattern)
        For iFile = 0 To UBound(sFiles)
            sFilename = s_GetFileNameOfFile(sFiles(iFile))
            ' Backslashes are trimmed so the folder and file name join with a single separator.
            sTargetFile = sTargetDataFolder.Trim("\"c) & "\" & sFilename

            frmForm.Text = CStr(iFile) & "/" & CStr(UBound(sFiles) + 1) & " Filtering " & sFilename & " > " & sTargetDataFolder
            Application.DoEvents()


            srFile = New StreamReader(sFiles(iFile))
            swFile = New StreamWriter(sTargetFile)
            sLine = srFile.ReadLine

            ' The header is copied without filtering.
            If sLine IsNot Nothing Then ' Skip header line in file
                swFile.WriteLine(sLine)
                sLine = srFile.ReadLine

            End If

            Do While (Not sLine Is Nothing)
                If sLine <> "" Then
                    sFields = sLine.Split(vbTab)
                    ' Rows with fewer fields than the highest column used are dropped, including
                    ' pieces of a text split by a stray line break.
                    If UBound(sFields) >= iMaxCol Then ' deal with the occasional spurious CR in a text

                        bExtract = False
                        If Not sLabels Is Nothing Then ' we are filtering by author
                            If TextProcessing.b_AnyArrayElementExactlyMatchesText(sLabels, sFields(iAuthorCol).ToLower) Then bExtract = True
                        Else
                            bExtract = True
                        End If

                        If bExtract Then ' check author meets label
                            bExtract = False
                            ' In match mode the label (when labels are given) and the text (when
                            ' texts are given) must both match. The GoTo leaves bExtract False.
                            If bMatchTextAndSubreddit = True Then ' both labels and text must match
                                If Not sReddits Is Nothing Then
                                    If TextProcessing.b_AnyArrayElementExactlyMatchesText(sReddits, sFields(iLabelCol).ToLower) = False Then GoTo Next_Post
                                End If
                                If sTexts Is Nothing OrElse TextProcessing.b_AnyArrayElementFoundWithinText(sTexts, sFields(iTextCol)) Then
                                    bExtract = True
                                End If
Next_Post:
                            Else
                                ' Outside match mode a row passes on a label match or, failing
                                ' that, a text match. When no labels were given every row passes
                                ' and the text list is ignored.
                                If Not sReddits Is Nothing Then
                                    If TextProcessing.b_AnyArrayElementExactlyMatchesText(sReddits, sFields(iLabelCol).ToLower) Then
                                        bExtract = True
                                    ElseIf sTexts Is Nothing OrElse TextProcessing.b_AnyArrayElementFoundWithinText(sTexts, sFields(iTextCol)) Then
                                        bExtract = True
                                    End If
                                Else
                                    bExtract = True
                                End If
                            End If

                            If bExtract Then
                                ' OrElse skips the name lookup when not excluding. Otherwise the
                                ' row is kept only when a gender is inferred.
                                If bExcludeUngenderedCommenters = False OrElse i_InferGenderFromName(sFields(iAuthorCol), sMaleNamesFile, sFemaleNamesFile) <> NOGENDER Then
                                    swFile.WriteLine(sLine)
                                End If
                            End If
                        End If
                    End If

                End If
                sLine = srFile.ReadLine()
            Loop
            srFile.Close()
            swFile.Close()
            Application.DoEvents()
            If bPickOneTextAtRandomPerAuthor = True Then
                ' The message only pauses. If the .bak is still there, File.Move below throws,
                ' while AddLabelToUsernames overwrites it.
                If File.Exists(sTargetFile & ".bak") Then MsgBox("Please move or delete file: " & sTargetFile & ".bak")
                ' Adding the label first means the random pick below keeps one row per
                ' author-and-label pair, e.g. "bob@news" and "bob@pics" each keep one, rather than
                ' one row per author.
                If bAddLabelToUsername = True Then
                    AddLabelToUsernames(sTargetFile, iAuthorCol, iLabelCol, sTargetFile & ".bak")
                    File.Delete(sTargetFile)
                Else
                    File.Move(sTargetFile, sTargetFile & ".bak")
                End If
                modBasicFileOperations.s_CopyLinesWithColnValueRandomSelectLine(sTargetFile & ".bak", iAuthorCol, sTargetFile)
                File.Delete(sTargetFile & ".bak")
            End If
        Next

    End Sub

    Private Sub AddLabelToUsernames(ByRef sSourceFile As String, ByVal iUserCol As Integer, ByVal iLabelCol As Integer, ByRef sTargetFile As String)
        ' add label to usernames in a tab delimited file. Used for adding subreddit to reddit username in reddit data

        Dim sLine As String
        Dim sFields() As String
        Dim srFile As StreamReader
        Dim swFile As StreamWriter
        Dim iCol As Integer

        srFile = New StreamReader(sSourceFile)
        swFile = New StreamWriter(sTargetFile)
        sLine = srFile.ReadLine

        If sLine IsNot Nothing Then ' Skip header line in file
            swFile.WriteLine(sLine)
            sLine = srFile.ReadLine

        End If
        Do Until sLine Is Nothing
            If sLine.Length > 0 Then
                sFields = sLine.Split(vbTab)
                ' Rows too short for the user column are dropped.
                If UBound(sFields) >= iUserCol Then ' deal with the occasional spurious CR in a blog text
                    ' We append the subreddit to the end of the username
                    For iCol = 0 To UBound(sFields) - 1 ' write fields minus last one, make sure no trailing tab occurs
                        If iCol = iUserCol Then ' we are adding the label to username then make the username label form
                            ' e.g. user "bob" with label "news" becomes "bob@news".
                            swFile.Write(sFields(iUserCol) & "@" & sFields(iLabelCol) & vbTab)
                        Else
                            swFile.Write(sFields(iCol) & vbTab)
                        End If
                    Next
                    If UBound(sFields) = iUserCol Then swFile.WriteLine(sFields(iUserCol) & "@" & sFields(iLabelCol)) Else swFile.WriteLine(sFields(UBound(sFields))) ' last one
                End If
            End If
            sLine = srFile.ReadLine()
        Loop
        srFile.Close()
        swFile.Close()
    End Sub

    Public Sub ConvertTextFilesToMozdehFormatUTF8(ByVal sOriginalDataFolder As String, _
                                              ByRef sFileNameEndingPattern As String, _
                                              ByRef sTextsToMatch As String, _
                                              ByVal sTargetFolder As String, _
                                              ByVal bFilterOutHTMLFromText As Boolean, _
                                              ByRef frmform As Form _
                                                   )

        ' given a collection of csv text files in sOriginalDataFolder, this writes every entry with the specified text
        ' to files with the correct Mozdeh format in the sTargetFolder.

        Dim iCount As Integer
        Dim iEntry As Integer
        Dim iSourceURLLessPtr() As Integer
        Dim iArraySize As Integer
        Dim sSourceURL() As String
        Dim sAuthorName() As String
        Dim sSourceURLLabel() As String
        Dim sTextToMatch() As String = Nothing
        Dim iSourceURLMorePtr() As Integer
        Dim iErrors As Integer
        Dim iTotalLinesCount As Integer
        Dim sLine As String
        Dim sinputFileNoExt As String
        Dim sBadLine As String
        Dim dateNow As System.DateTime = Now()
        Dim sTimeSeriesFolder As String = sTargetFolder & "\time series"
        Dim sRawDataFolder As String = sTargetFolder & "\raw data"
        Dim swSortedFile As StreamWriter = Nothing
        Dim iLineCount As Integer
        Dim iDateCol As Integer = -1
        Dim iURLCount As Integer = 0

        If sTextsToMatch <> "" Then sTextToMatch = sTextsToMatch.Trim("|"c).Split("|"c)

        If Not Directory.Exists(sTimeSeriesFolder) Then Directory.CreateDirectory(sTimeSeriesFolder)
        If Not Directory.Exists(sRawDataFolder) Then Directory.CreateDirectory(sRawDataFolder)
        ' check all csv files in sOriginalDataFolder and add comments with the specified subreddit to a text file in raw data sub directory
        Dim sSourceFiles() As String = Directory.GetFiles(sOriginalDataFolder, sFileNameEndingPattern)

        ' Sorting fixes the order in which files, and so their entries, reach the index.
        Sort.QuickSortStrings(sSourceFiles, 0, UBound(sSourceFiles), 0)
        For iCount = 0 To UBound(sSourceFiles) ' for each file
            sinputFileNoExt = modBasicFileOperations.s_GetFileNameOfFileWithoutExtension(sSourceFiles(iCount))

            iLineCount = 0
            ' The arrays are sized once, from the first file's line count, and later files reuse
            ' them. If that file has no lines the size stays zero and the next file is counted
            ' instead.
            If iArraySize = 0 Then ' alloc some space for the index
                If iTotalLinesCount < 1 Then iTotalLinesCount = modBasicFileOperations.i_CountLinesInFile(sSourceFiles(iCount), False)
                iArraySize = iTotalLinesCount
                ReDim sSourceURL(iArraySize)
                ReDim sAuthorName(iArraySize)
                ReDim sSourceURLLabel(iArraySize)
                ReDim iSourceURLLessPtr(iArraySize)
                ReDim iSourceURLMorePtr(iArraySize)
            End If

            ' Open reader stream of the current original file
            Dim reader As StreamReader = New StreamReader(sSourceFiles(iCount))
            If Not frmform Is Nothing Then
                frmform.Text = "Adding to index: " & sSourceFiles(iCount)
                Application.DoEvents()
            End If

            sLine = reader.ReadLine()
            ' The second read drops the header. An empty file leaves sLine as Nothing.
            If sLine IsNot Nothing Then sLine = reader.ReadLine() ' read line skipping the header
            Do While sLine IsNot Nothing
                If sLine <> "" Then
                    iLineCount = iLineCount + 1
                    ' Shows progress every 100,000 non-empty lines.
                    If iLineCount Mod 100000 = 0 AndAlso Not frmform Is Nothing Then
                        frmform.Text = CStr(iLineCount) & " " & sinputFileNoExt & " copying to Mozdeh format..."
                        Application.DoEvents()
                    End If
                    WriteCommentAndDummyInfo(sLine, sinputFileNoExt, dateNow, sTextToMatch, bFilterOutHTMLFromText, _
                                             iEntry, sSourceURL, sSourceURLLabel, sAuthorName, _
                                             iSourceURLLessPtr, iSourceURLMorePtr, iURLCount, iArraySize, sTimeSeriesFolder, _
                                                sinputFileNoExt, swSortedFile, iErrors, sBadLine)
                End If
                sLine = reader.ReadLine() ' read line
            Loop

            reader.Close()
            Application.DoEvents()
        Next
        If Not swSortedFile Is Nothing Then
            swSortedFile.Close()
            Application.DoEvents()
        End If
        MakeRssIndex(sSourceURL, sSourceURLLabel, sAuthorName, iURLCount, False, sTargetFolder)
        ' Only the count and the first bad line are shown.
        If iErrors > 0 Then MsgBox(CStr(iErrors) & " errors processing file - the first error was" & vbCrLf & sBadLine, , "ConvertTextFilesToMozdehFormatUTF8")

    End Sub

    Public Sub PickRandomTextsForEachUserDuringTimePeriod( _
                                    ByRef sOriginalFolder As String, _
                                    ByRef sFileNameEndingPattern As String, _
                                    ByVal iPeriod As Integer, _
                                    ByVal iUserCol As Integer, _
                                    ByVal iDateCol As Integer, _
                                    ByVal iTextCol As Integer, _
                                    ByRef sNewFolder As String, _
                                    ByRef frmform As Form _
                                    )
        ' take a directory of time series files with the format date, user, text  
        ' This code then arranges the texts according to the period specified and within period randomly selects
        ' a text for each user. The result are files per period stored in the New folder Or merging all original files

        Dim srInFile As StreamReader
        Dim swOutFile() As StreamWriter ' we start with 1,000 elements in this array
        Dim sFields() As String
        Dim iFileCount As Integer
        Dim iPrevFileCount As Integer
        Dim iArraySize As Integer
        Dim iFile As Integer
        Dim iPosition As Integer
        Dim sFilenames() As String = Nothing
        Dim sLine As String
        Dim sPrevLine As String
        Dim dDate As Date
        Dim sFilename As String
        Dim iMaxCol As Integer
        Dim iFilenameMorePtr() As Integer
        Dim iFilenameLessPtr() As Integer


        iMaxCol = Math.Max(Math.Max(iUserCol, iDateCol), iTextCol) ' max column in original file we need for selecting text posts

        If Directory.Exists(sNewFolder) = False Then
            Directory.CreateDirectory(sNewFolder)
        Else
            If UBound(Directory.GetFiles(sNewFolder)) >= 0 Then
                MsgBox("Please move all files from " & sNewFolder & " and click OK.")
            End If
        End If

        Dim sFiles() As String = Directory.GetFiles(sOriginalFolder, sFileNameEndingPattern)

        ' UBound 0 means exactly one input file. With several files, period 5 falls through and
        ' every row is split into the single "All" file.
        If UBound(sFiles) = 0 And iPeriod = 5 Then ' a single original file all in one file
            modBasicFileOperations.s_CopyLinesWithColnValueRandomSelectLine(sFiles(0), iUserCol, sNewFolder & "\" & modBasicFileOperations.s_FileNameOfFile(sFiles(0)))
            Exit Sub
        ElseIf iPeriod = 6 Then ' merge all users in original folder into a single file per original file 
            For iFile = 0 To UBound(sFiles)
                modBasicFileOperations.s_CopyLinesWithColnValueRandomSelectLine(sFiles(iFile), iUserCol, sNewFolder & "\" & modBasicFileOperations.s_FileNameOfFile(sFiles(iFile)))
            Next
            Exit Sub
        ElseIf iPeriod = 7 Then ' merge all non-consecutive texts into a single file per original file 
            For iFile = 0 To UBound(sFiles)
                modBasicFileOperations.MergeNonConsecutiveUserTexts(sFiles(iFile), iUserCol, iTextCol, sNewFolder & "\" & modBasicFileOperations.s_FileNameOfFile(sFiles(iFile)))
            Next
            Exit Sub
        End If

        ' we use a trie to keep track of the order that the comments appear in the index
        ' an array of file names and pointer to the relevant file
        iArraySize = 1000
        ReDim swOutFile(iArraySize)
        ReDim sFilenames(iArraySize)
        ReDim iFilenameLessPtr(iArraySize)
        ReDim iFilenameMorePtr(iArraySize)
        For iFile = 0 To UBound(sFiles)
            srInFile = New StreamReader(sFiles(iFile))
            If Not frmform Is Nothing Then
                frmform.Text = CStr(iFile + 1) & "/" & CStr(UBound(sFiles) + 1) & ": splitting data into periods"
                Application.DoEvents()
            End If
            ' Each input file's header is kept and written as the first line of every period file
            ' this input file opens.
            sPrevLine = srInFile.ReadLine() ' header
            If sPrevLine IsNot Nothing Then sLine = srInFile.ReadLine() Else sLine = Nothing
            Do While sLine IsNot Nothing ' for each original line
                sFields = sLine.Split(vbTab) ' get the date from the row
                If UBound(sFields) >= iMaxCol Then ' make sure line is long enough Then
                    dDate = d_GetTwitterYouTubeOrScopusOrUnixDate(sFields(iDateCol)) ' put each line in its time series period

                    sFilename = s_FilenameFromDate(dDate, iPeriod, sFileNameEndingPattern) ' Filename determined by date and period
                    ' The trie is searched only when the period differs from the previous row's,
                    ' so runs of rows in one period reuse the open writer. sFilenames(0) is
                    ' Nothing at the start, so the first row always triggers a lookup.
                    If sFilenames(iPosition) <> sFilename Then ' we have a Next time period
                        ' get the Next stream writer from the trie based on date to print the posts to
                        If iFileCount = iArraySize Then ' make more space
                            iArraySize *= 2
                            ReDim Preserve swOutFile(iArraySize)
                            ReDim Preserve sFilenames(iArraySize)
                            ReDim Preserve iFilenameLessPtr(iArraySize)
                            ReDim Preserve iFilenameMorePtr(iArraySize)
                        End If

                        iPrevFileCount = iFileCount
                        iPosition = Trie.i_GetTriePositionForString(sFilename, sFilenames, iFilenameLessPtr, iFilenameMorePtr, iFileCount, False)
                        ' A writer is opened only when the trie added a new name. A period met
                        ' again, even from a later input file, keeps appending to the same writer,
                        ' so its header comes from the first input file that reached it.
                        If iPrevFileCount <> iFileCount Then
                            swOutFile(iPosition) = New StreamWriter(sNewFolder & "\" & sFilename)
                            swOutFile(iPosition).WriteLine(sPrevLine)
                        End If
                    End If

                    swOutFile(iPosition).WriteLine(sLine) ' print the original file line

                End If
                sLine = srInFile.ReadLine ' read the Next line in the original file

            Loop
            srInFile.Close()
        Next
        ' Writers sit at positions 1 to iFileCount, matching the trie.
        For iFile = 1 To iFileCount
            swOutFile(iFile).Close()
            Application.DoEvents()
        Next

        ' Now, all comments are in a file by period of the first tweet for the period
        ' all comments in each file are still in order of appearance

        For iFile = 1 To iFileCount
            ' The same .bak pattern as in filtering: the message only pauses, and File.Move throws
            ' if the .bak remains.
            If File.Exists(sNewFolder & "\" & sFilenames(iFile) & ".bak") Then MsgBox("Please move or delete file: " & sNewFolder & "\" & sFilenames(iFile) & ".bak")
            File.Move(sNewFolder & "\" & sFilenames(iFile), sNewFolder & "\" & sFilenames(iFile) & ".bak")
            If Not frmform Is Nothing Then
                frmform.Text = CStr(iFile) & "/" & CStr(iFileCount) & ": selecting one post per user in period"
                Application.DoEvents()
            End If

            modBasicFileOperations.s_CopyLinesWithColnValueRandomSelectLine(sNewFolder & "\" & sFilenames(iFile) & ".bak", _
                                                                                  iUserCol, sNewFolder & "\" & sFilenames(iFile))

        Next
    End Sub

    Public Function s_FilenameFromDate(ByVal dDate As Date, iPeriod As Integer, ByRef sFileNameEndingPattern As String) As String
        ' given a date and a period, Return a filename that is unique for the period and can be sorted in to the correct order

        Static dDateMin As New System.DateTime(1900, 1, 1)
        Dim sFileNameEnd As String ' like ".csv" that follows the filename minus extension

        ' e.g. "*.csv" gives ".csv".
        sFileNameEnd = sFileNameEndingPattern.Trim("*"c)

        Select Case iPeriod
            Case 1
                ' Month and day are not zero-padded, e.g. 5 February 2020 gives "2020-2-5" plus
                ' the ending.
                Return CStr(dDate.Year) & "-" & CStr(dDate.Month) & "-" & CStr(dDate.Day) & sFileNameEnd
            Case 2
                ' Counts whole weeks since 1 January 1900, e.g. 15 January 1900 is 14 days, week
                ' 2. \ truncates toward zero, so the six days before 1900 also give week 0.
                Return CStr(dDate.Subtract(dDateMin).Days \ 7) & sFileNameEnd
            Case 3
                Return CStr(dDate.Year) & "-" & CStr(dDate.Month) & sFileNameEnd
            Case 4
                Return CStr(dDate.Year) & sFileNameEnd
            Case 5
                Return "All" & sFileNameEnd
            Case 6
                Return "FileError" & sFileNameEnd
            Case 7
                Return "MergedUsers" & sFileNameEnd
            Case 0
                Return "None" & sFileNameEnd
            Case Else
                Return "Other" & sFileNameEnd
        End Select

    End Function

    Public Function i_TextSegmentationValue(ByVal bJapanese As Boolean, ByVal bChinese As Boolean) As Integer
        ' Japanese takes precedence when both flags are set.
        If bJapanese Then
            Return 1
        ElseIf bChinese Then
            Return 2
        Else
            Return 0
        End If
    End Function
End Module
