' Collects YouTube Data API v3 results into tab-separated files and post-processes them. Video
' searches page through search results, drop repeats through a shared video ID trie, and write one
' row per video. Per-ID loops fetch video or channel details with one request per line. Comment
' harvesting pages through comment threads into module-level arrays that are flushed once per
' video. Requests from the search, details and comment routines go through
' s_GetYouTubePageWaitAndTryAgainIfCantGet, which retries, waits out quota errors and can swap the
' key held in sgYouTubeV3BrowserKey; other routines read saved comment files back to build Pajek
' reply networks, filter or rewrite files by column, split search results by where the query words
' occur, and count comments per video with an on-disk cache.
Imports System.Net
Imports System.IO

Partial Module YouTubeV3

    ''' <summary>
    ''' Number of comments held for the video being harvested. ExtractCommentsFromYouTubeJson
    ''' increments it before storing, so slot 0 of every comment array stays unused and the filled
    ''' slots are 1 to this value; GetCommentThreadsForYouTubeVideo resets it to 0 for each video.
    ''' </summary>
    Dim igCommentCount As Integer
    ''' <summary>
    ''' Shared upper bound of all the parallel comment arrays below. It only ever grows, doubling in
    ''' IncreaseCommentArrayDimensions (10050 becomes 20100), so once enlarged the arrays keep that
    ''' size for later videos.
    ''' </summary>
    Dim igCommentCountMax As Integer = 10050
    Dim igCommentOverallTotal As Integer
    ''' <summary>
    ''' The arrays from here down are parallel: index n in each describes the same comment, so they
    ''' must always be resized together. The doubled parentheses only wrap the bound, so each array
    ''' has igCommentCountMax + 1 elements.
    ''' </summary>
    Dim sgCommentID((igCommentCountMax)) As String
    Dim sgCommentPublished((igCommentCountMax)) As String
    Dim sgCommentUpdated((igCommentCountMax)) As String
    Dim sgCommentTextDisplay((igCommentCountMax)) As String
    Dim sgCommentInReplyTo((igCommentCountMax)) As String
    Dim sgCommentAuthorName((igCommentCountMax)) As String
    Dim sgCommentAuthorURI((igCommentCountMax)) As String
    Dim sgCommentCanReply((igCommentCountMax)) As String
    Dim sgCommentTotalReplyCount((igCommentCountMax)) As String
    Dim sgCommentisPublic((igCommentCountMax)) As String
    Dim sgCommentLikeCount((igCommentCountMax)) As String
    Dim sgCommentVewerRating((igCommentCountMax)) As String
    ''' <summary>
    ''' Holds 1 when the comment ID contains a dot after its first character, which marks a reply,
    ''' otherwise 0; it is written out as the IsReply column that ReadCommentNetwork compares with
    ''' "1".
    ''' </summary>
    Dim igCommentIsReply((igCommentCountMax)) As Integer
    Dim sgCommentPosterInfo((igCommentCountMax)) As String
    ''' <summary>
    ''' Set once the per-video comment totals have been built or loaded, so
    ''' CountCommentsPerYouTubeVideoAndBuildArrays returns at once on later calls in the same run.
    ''' </summary>
    Public bgYouTubeVideoCommentsCounted As Boolean = False

    ''' <summary>
    ''' Doubles the common bound and keeps existing contents. ExtractCommentsFromYouTubeJson calls
    ''' it when the count reaches the bound and before the new slot is written, so igCommentCount
    ''' never indexes past the arrays. Any new parallel comment array has to be added to this list
    ''' too.
    ''' </summary>
    Private Sub IncreaseCommentArrayDimensions()
        igCommentCountMax = igCommentCountMax * 2
        ReDim Preserve sgCommentID(igCommentCountMax)
        ReDim Preserve sgCommentPublished(igCommentCountMax)
        ReDim Preserve sgCommentUpdated(igCommentCountMax)
        ReDim Preserve sgCommentTextDisplay(igCommentCountMax)
        ReDim Preserve sgCommentInReplyTo(igCommentCountMax)
        ReDim Preserve sgCommentAuthorName(igCommentCountMax)
        ReDim Preserve sgCommentAuthorURI(igCommentCountMax)
        ReDim Preserve sgCommentCanReply(igCommentCountMax)
        ReDim Preserve sgCommentTotalReplyCount(igCommentCountMax)
        ReDim Preserve sgCommentisPublic(igCommentCountMax)
        ReDim Preserve sgCommentLikeCount(igCommentCountMax)
        ReDim Preserve sgCommentVewerRating(igCommentCountMax)
        ReDim Preserve igCommentIsReply(igCommentCountMax)
        ReDim Preserve sgCommentPosterInfo(igCommentCountMax)
    End Sub

    ''' <summary>
    ''' Video ID list kept as a trie through the LessPtr and MorePtr arrays, filled through
    ''' i_GetTriePositionForString. Positions start at 1, and igYouTubeV3IdListCount is both the
    ''' number stored and the last position used. The same list serves search de-duplication and
    ''' per-video comment counting, so reinitialising it for one discards the other's contents.
    ''' </summary>
    Public sgYouTubeV3IdList() As String
    Public igYouTubeV3IdListLessPtr() As Integer
    Public igYouTubeV3IdListMorePtr() As Integer
    Public igYouTubeV3IdListCount As Integer
    ''' <summary>
    ''' Zero until the list is first set up, which b_AddToYouTubeV3IdList uses as its signal to call
    ''' InitialiseYouTubeV3IdList lazily.
    ''' </summary>
    Public igYouTubeV3IdListMax As Integer

    ''' <summary>
    ''' Per-video arrays indexed by the video's trie position in sgYouTubeV3IdList: total comments,
    ''' comments among the current matches, the ratio of the two, and the first non-empty title
    ''' seen.
    ''' </summary>
    Public igYouTubeV3IdComments() As Integer
    Public igYouTubeV3IdMatchingComments() As Integer
    Public fgYouTubeV3IdMatchingCommentsProportion() As Double
    Public sgYouTubeV3IdTitle() As String
    ''' <summary>
    ''' Maps a feed item ID to the trie position of its video, or 0 when the item carries no video
    ''' URL; it is saved to and loaded from the Comment-VideoConnections cache file.
    ''' </summary>
    Public igYouTubeCommentVideoID() As Integer
    ''' <summary>
    ''' Empties the ID trie by resetting the count and reallocating its three arrays at 10000. The
    ''' per-video count, title and proportion arrays are not touched here, so callers that use them
    ''' reallocate them separately.
    ''' </summary>
    Private Sub InitialiseYouTubeV3IdList()
        igYouTubeV3IdListMax = 10000
        igYouTubeV3IdListCount = 0
        ReDim sgYouTubeV3IdList(igYouTubeV3IdListMax)
        ReDim igYouTubeV3IdListLessPtr(igYouTubeV3IdListMax)
        ReDim igYouTubeV3IdListMorePtr(igYouTubeV3IdListMax)
    End Sub
    ''' <summary>
    ''' Adds a video ID to the trie unless it is already present, and reports whether it was new.
    ''' The trie call raises the count only when it inserts, so comparing the count before and after
    ''' tells the two cases apart: a count of 7 that stays 7 means the ID was already stored and
    ''' False is returned.
    ''' </summary>
    Private Function b_AddToYouTubeV3IdList(ByRef sYouTubeVideoID As String) As Boolean
        If igYouTubeV3IdListMax = 0 Then InitialiseYouTubeV3IdList()
        ' Grow before inserting so the slot at count + 1 exists; 10000 becomes 20000 and the three
        ' trie arrays stay in step.
        If igYouTubeV3IdListMax = igYouTubeV3IdListCount Then
            igYouTubeV3IdListMax = igYouTubeV3IdListMax * 2
            ReDim Preserve sgYouTubeV3IdList(igYouTubeV3IdListMax)
            ReDim Preserve igYouTubeV3IdListLessPtr(igYouTubeV3IdListMax)
            ReDim Preserve igYouTubeV3IdListMorePtr(igYouTubeV3IdListMax)
        End If

        Dim iPtr As Integer = igYouTubeV3IdListCount

        ' The position returned is ignored; only the change to igYouTubeV3IdListCount matters
        ' here.
        i_GetTriePositionForString(sYouTubeVideoID, sgYouTubeV3IdList, igYouTubeV3IdListLessPtr, igYouTubeV3IdListMorePtr, igYouTubeV3IdListCount, False)

        If iPtr = igYouTubeV3IdListCount Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Column order must match the row written in SaveYouTubeSearchJsonToFile: query label, video
    ''' ID, published date, channel ID, channel title, title, description.
    ''' </summary>
    Private Sub WriteYouTubeVideoHeader(ByRef swOut As StreamWriter)
        swOut.WriteLine("Search" & vbTab & "VideoID" & vbTab & "PublishedAt" & vbTab & "ChannelId" & vbTab & "ChannelTitle" & vbTab & "Title" & vbTab & "Description")
    End Sub
    ''' <summary>
    ''' Runs one search for the whole query text, passing -1 so any bars stay part of the query, and
    ''' Date.MinValue, which equals Nothing for a Date and so disables the date filter in
    ''' SaveYouTubeSearchJsonToFile. The ID list is reset first, so duplicates are removed only
    ''' within this run.
    ''' </summary>
    Public Sub SearchForYouTubeVideosQuery(ByRef sQuery As String, ByRef sResultsOrder As String, ByVal bYT3SaveJson As Boolean, ByRef iMaxResults As Integer, ByVal bSearchCategory As Boolean, ByVal bSearchChannel As Boolean, ByVal bSearchFreebase As Boolean, ByRef sSaveFileName As String, ByRef iResultsGotTotal As Integer, ByRef frmSearch As Form)
        Dim swOut As New StreamWriter(sSaveFileName)
        Dim swLog As StreamWriter
        ' swLog stays Nothing when JSON saving is off; each later use of it is guarded by the same
        ' flag.
        If bYT3SaveJson Then swLog = New StreamWriter(sSaveFileName & ".log")

        InitialiseYouTubeV3IdList()
        WriteYouTubeVideoHeader(swOut)

        SearchForYouTubeVideos(sQuery, -1, Date.MinValue, sResultsOrder, bYT3SaveJson, iMaxResults, iResultsGotTotal, bSearchCategory, bSearchChannel, bSearchFreebase, swOut, swLog, frmSearch)
        swOut.Close()
        If bYT3SaveJson Then swLog.Close()
    End Sub

    ''' <summary>
    ''' For each file matching the pattern, moves it aside to a name ending _original.txt and has
    ''' s_CopyLinesWithColnValueNew write a new file back under the original path, reading the moved
    ''' copy. Directory.GetFiles returns its whole list before the loop starts, so _original files
    ''' created during the loop are not picked up in this run.
    ''' </summary>
    Public Sub AllowOnlyOnePostFromEachUser(ByRef sSourceFolder As String, ByRef sFileNameEndingPattern As String, iAuthorCol As Integer)
        'NB iAuthorCol is 0 based here, not 1 based - so if you want the first column in a spreadsheet input 0
        Dim bOverWriteAllExistingFiles As Boolean = False
        Dim sFilenameImported As String
        Dim iFileCount As Integer

        Dim FilePaths() = Directory.GetFiles(sSourceFolder, sFileNameEndingPattern)

        For iFileCount = 0 To UBound(FilePaths)
            sFilenameImported = s_ChopFileNameExtension(FilePaths(iFileCount)) & "_original.txt"
            If File.Exists(sFilenameImported) Then
                If Not bOverWriteAllExistingFiles Then
                    ' Only the first clash prompts: any answer other than Yes ends the whole
                    ' program, while Yes sets the flag so later clashes are deleted without
                    ' asking.
                    If MsgBox("OK to overwrite the following existing file(s)?" & vbCrLf & sFilenameImported, MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then End
                    bOverWriteAllExistingFiles = True
                End If
                File.Delete(sFilenameImported)
                Application.DoEvents()
            End If

            ' File.Move refuses an existing target, which is why a clashing _original file is
            ' deleted above before the move.
            File.Move(FilePaths(iFileCount), sFilenameImported) 'need original file to be moved for next process to work
            Application.DoEvents()

            Application.DoEvents()
            s_CopyLinesWithColnValueNew(sFilenameImported, iAuthorCol, FilePaths(iFileCount)) 'the original file has to be call first as input, to avoid overwriting file (i think)
        Next

    End Sub

    ''' <summary>
    ''' Keeps the header line and each data line whose tab-separated column iCol (1-based on entry)
    ''' contains the given text, or any one of several texts separated by bars. The filtered copies
    ''' are written under the same file names into a new backup-named subfolder, the source files
    ''' are left as they are, and sSourceFolder is changed to that subfolder so the caller can find
    ''' the results.
    ''' </summary>
    Public Sub FilterFilesByColumnText(ByRef sSourceFolder As String, ByRef sFileNameEndingPattern As String, iCol As Integer, sTextForPartialColumnMatch As String, ByRef iTextsKept As Integer, ByRef iTextsTotal As Integer)
        'Replaces source files in same folder with filtered versions

        Dim FilePaths() = Directory.GetFiles(sSourceFolder, sFileNameEndingPattern)

        ' Both counters run over all matching files together. iTextsTotal counts data lines only,
        ' not headers, so three files of 10 data rows give 30.
        iTextsKept = 0
        iTextsTotal = 0

        ' Converts the 1-based column from the caller to a 0-based index into the split line.
        iCol = iCol - 1

        If FilePaths Is Nothing Then
            MsgBox("Fatal error! No files matching & " & sFileNameEndingPattern & " found in " & sSourceFolder)
        End If

        ' Picks the first free folder name: bak, else bak1, bak2 and so on; if bak and bak1
        ' already exist the result is bak2.
        Dim sFileBak As String = sSourceFolder & "\bak"
        Dim sLineIn As String
        If Directory.Exists(sFileBak) Then
            For i As Integer = 1 To 10000
                sFileBak = sSourceFolder & "\bak" & i
                If Directory.Exists(sFileBak) = False Then Exit For
            Next
        End If
        Dim saContents() As String
        Dim swOut As StreamWriter
        Dim srIn As StreamReader

        Try
            Directory.CreateDirectory(sFileBak)
        Catch objectException As Exception 'As Exception 'System.IO.IOException
            MsgBox("Fatal error - could not create folder " & sFileBak & vbCrLf & objectException.Message)
            End
        End Try

        Dim iFileCount As Integer
        ' Output paths in the new folder keep each source file's name and line up by index with
        ' FilePaths.
        Dim FilePathsNew(UBound(FilePaths)) As String
        For iFileCount = 0 To UBound(FilePaths)
            FilePathsNew(iFileCount) = sFileBak & "\" & s_GetFileNameOfFile(FilePaths(iFileCount))
        Next

        Dim bFoundMatch As Boolean
        ' Split once outside the file loop; the pieces are used only when the match text contains
        ' a bar.
        Dim saItems() As String = sTextForPartialColumnMatch.Split("|")
        Dim iIndex As Integer
        For iFileCount = 0 To UBound(FilePaths)
            srIn = New StreamReader(FilePaths(iFileCount))
            swOut = New StreamWriter(FilePathsNew(iFileCount))
            ' The first line is copied without testing as the header and is not counted.
            sLineIn = srIn.ReadLine
            If sLineIn IsNot Nothing Then
                swOut.WriteLine(sLineIn)
                sLineIn = srIn.ReadLine
            End If

            ' Single-text mode. IndexOf is case-sensitive, and an empty match text matches every
            ' line that has the column. The whole-line test is a cheap prefilter, so a line is
            ' split only when the text occurs somewhere in it.
            If sTextForPartialColumnMatch.IndexOf("|") < 0 Then
                Do While sLineIn IsNot Nothing
                    If sLineIn.IndexOf(sTextForPartialColumnMatch) >= 0 Then 'text is in there somewhere - check column value to decide if whole line is kept
                        saContents = sLineIn.Split(vbTab)
                        If iCol <= UBound(saContents) Then
                            If saContents(iCol).IndexOf(sTextForPartialColumnMatch) >= 0 Then 'text is in correct column
                                swOut.WriteLine(sLineIn)
                                iTextsKept = iTextsKept + 1
                            End If
                        End If
                    End If
                    sLineIn = srIn.ReadLine
                    iTextsTotal = iTextsTotal + 1
                Loop
            Else
                ' Multi-text mode: a line is kept when at least one text occurs in the chosen
                ' column, so with cat|dog a column value of hotdog is kept. An empty item, as from
                ' a trailing bar, matches every line that has the column.
                Do While sLineIn IsNot Nothing
                    bFoundMatch = False
                    For iIndex = 0 To UBound(saItems)
                        If sLineIn.IndexOf(saItems(iIndex)) >= 0 Then 'text is in there somewhere - check column value to decide if whole line is kept
                            bFoundMatch = True
                            Exit For
                        End If
                    Next
                    If bFoundMatch Then
                        saContents = sLineIn.Split(vbTab)
                        ' Lines with fewer cells than iCol + 1 are dropped in both modes.
                        If iCol <= UBound(saContents) Then
                            For iIndex = 0 To UBound(saItems)
                                If saContents(iCol).IndexOf(saItems(iIndex)) >= 0 Then 'text is in correct column
                                    swOut.WriteLine(sLineIn)
                                    iTextsKept = iTextsKept + 1
                                    ' Exit For stops a line being written twice when it matches
                                    ' more than one text.
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    sLineIn = srIn.ReadLine
                    iTextsTotal = iTextsTotal + 1
                Loop
            End If

            srIn.Close()
            swOut.Close()
            Application.DoEvents()
        Next
        ' ByRef write-back: the caller's folder variable now points to the folder holding the
        ' filtered copies.
        sSourceFolder = sFileBak
    End Sub
    ''' <summary>
    ''' Reads queries one per line and runs a search for each, writing all results to one file. A
    ''' query holding a bar after its first character is split and searched one part at a time,
    ''' while each row keeps the whole line as its label. iResultsGotTotal is only ever added to, so
    ''' the caller sets its starting value.
    ''' </summary>
    Public Sub SearchForYouTubeVideosFile(ByRef sQueryFile As String, ByVal dEarliestVideoDateToSave As Date, ByRef sResultsOrder As String, ByVal bYT3SaveJson As Boolean, ByRef iMaxResults As Integer, ByVal bSearchCategories As Boolean, ByVal bSearchChannel As Boolean, ByVal bSearchFreebase As Boolean, ByVal bIgnoreVideosMatchingPreviousQueries As Boolean, ByRef sSaveFileName As String, ByRef iResultsGotTotal As Integer, ByRef frmSearch As Form)

        Dim sr As New StreamReader(sQueryFile)
        Dim sQuery As String
        Dim iResultsGot As Integer
        Dim i As Integer
        Dim iCount As Integer

        Dim swOut As New StreamWriter(sSaveFileName)
        Dim swLog As StreamWriter
        If bYT3SaveJson Then swLog = New StreamWriter(sSaveFileName & ".log")

        InitialiseYouTubeV3IdList()
        WriteYouTubeVideoHeader(swOut)

        sQuery = sr.ReadLine
        Do While sQuery IsNot Nothing
            ' Text after the first tab is ignored, so a line cats<tab>notes searches cats only.
            If sQuery.IndexOf(vbTab) >= 0 Then sQuery = sQuery.Substring(0, sQuery.IndexOf(vbTab))
            If sQuery <> "" Then
                ' With this flag set the ID list is cleared before each query line, so a video
                ' found by an earlier line can be written again; without it a video is written at
                ' most once per output file.
                If bIgnoreVideosMatchingPreviousQueries Then InitialiseYouTubeV3IdList()
                If sQuery.IndexOf("|") > 0 Then
                    ' The number of bars in the trimmed query is the index of the last part:
                    ' cats|dogs| trims to cats|dogs, which has one bar, so parts 0 and 1 are
                    ' searched. SearchForYouTubeVideos splits the untrimmed text, so the indexes
                    ' still line up when only trailing bars were trimmed.
                    iCount = i_CountMatchingCharsInString(sQuery.Trim("|"), "|")
                    For i = 0 To iCount
                        SearchForYouTubeVideos(sQuery, i, dEarliestVideoDateToSave, sResultsOrder, bYT3SaveJson, iMaxResults, iResultsGot, bSearchCategories, bSearchChannel, bSearchFreebase, swOut, swLog, frmSearch)
                        iResultsGotTotal = iResultsGotTotal + iResultsGot
                    Next
                Else
                    SearchForYouTubeVideos(sQuery, -1, dEarliestVideoDateToSave, sResultsOrder, bYT3SaveJson, iMaxResults, iResultsGot, bSearchCategories, bSearchChannel, bSearchFreebase, swOut, swLog, frmSearch)
                    iResultsGotTotal = iResultsGotTotal + iResultsGot
                End If
            End If
            sQuery = sr.ReadLine
        Loop
        swOut.Close()
        sr.Close()
        If bYT3SaveJson Then swLog.Close()

    End Sub

    ''' <summary>
    ''' Pages through search results for one query, up to 50 per request, until a stop condition
    ''' holds. iQueryListPos selects one bar-separated part of sQuery, or -1 for the whole text, and
    ''' the URL filter is chosen in the order category, channel, topic, free text. iResultsGotTotal
    ''' is reset here and counts only rows actually written, after the date filter and
    ''' de-duplication.
    ''' </summary>
    Private Sub SearchForYouTubeVideos(ByRef sQuery As String, ByVal iQueryListPos As Integer, ByVal dEarliestVideoDateToSave As Date, ByRef sResultsOrder As String, ByVal bYT3SaveJson As Boolean, ByVal iMaxResults As Integer, ByRef iResultsGotTotal As Integer, ByVal bSearchCategories As Boolean, ByVal bSearchChannel As Boolean, ByVal bSearchFreebase As Boolean, ByRef swOut As StreamWriter, ByRef swLog As StreamWriter, ByRef frmSearch As Form)
        ' After reaching 100000000 units (10000 calls) you get:
        ' "You are over your quota. HTTP Code: 403."
        '   "Good" date ranges are between 6 months and 3 days.

        If sResultsOrder = "" Then sResultsOrder = "date"

        Dim sURL As String
        Dim sURL1 As String
        Dim sURL2 As String
        Dim sNextPageToken As String
        Dim sPrevPageToken As String
        Dim sEarliestVideoDate As String
        Dim iResultsGot As Integer
        Dim iTotalResults As Integer

        Dim iCount As Integer
        Dim iApiHits As Integer
        Dim dtStarted As Date = Now
        Dim sFirstPartOfURL As String
        Dim sLastPartOfURL As String
        Dim sThisQuery As String

        If iQueryListPos < 0 Then
            sThisQuery = sQuery
        Else
            Dim saTemp() As String = sQuery.Split("|")
            ' The caller supplies an index within the split parts; the whole sQuery is still
            ' passed on below as the row label.
            sThisQuery = saTemp(iQueryListPos)
        End If

        If bSearchCategories Then
            sFirstPartOfURL = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "search?part=snippet&videoCategoryId=" & s_URLEncode(sThisQuery) & "&order=" & sResultsOrder & "&type=video&maxResults=50&key=" & sgYouTubeV3BrowserKey
        ElseIf bSearchChannel Then
            ' Accepts a channel URL or a bare ID: the text after /channel/ (9 characters) is kept
            ' and cut at the next slash, so x/channel/UC123/videos gives UC123, while a bare ID
            ' passes through unchanged.
            Dim iPtr As Integer = sThisQuery.IndexOf("/channel/")
            If iPtr > 0 Then sThisQuery = sThisQuery.Substring(iPtr + 9)
            iPtr = sThisQuery.IndexOf("/")
            If iPtr > 0 Then sThisQuery = sThisQuery.Substring(0, iPtr)

            sFirstPartOfURL = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "search?part=snippet&channelId=" & s_URLEncode(sThisQuery) & "&order=" & sResultsOrder & "&type=video&maxResults=50&key=" & sgYouTubeV3BrowserKey
        ElseIf bSearchFreebase Then
            sFirstPartOfURL = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "search?part=snippet&topicId=" & s_URLEncode(sThisQuery) & "&order=" & sResultsOrder & "&type=video&maxResults=50&key=" & sgYouTubeV3BrowserKey
        Else
            sFirstPartOfURL = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "search?part=snippet&q=" & s_URLEncode(sThisQuery) & "&order=" & sResultsOrder & "&type=video&maxResults=50&key=" & sgYouTubeV3BrowserKey
        End If


        iResultsGotTotal = 0
        ' Tokens start empty, so the first request carries no pageToken parameter.
        sPrevPageToken = ""
        sNextPageToken = ""
        sLastPartOfURL = ""
        iCount = 0
        If iResultsGotTotal = 0 Then
            sURL = sFirstPartOfURL
        Else
            sURL = sFirstPartOfURL & "&publishedBefore=" & sEarliestVideoDate
            sLastPartOfURL = "&publishedBefore=" & sEarliestVideoDate
        End If
        ' The loop stops when there is no further page, enough rows have been written, a page
        ' added no new rows (pages of only old or already seen videos count as none), or the reply
        ' repeats the token just used. Because iMaxResults is compared only after a whole page, up
        ' to 49 rows more than asked for can be written.
        Do
            Try
                ' Counts requests for this query only; the progress line multiplies it by 50.
                iApiHits = iApiHits + 1
                iResultsGot = 0
                ' Remember the token used for this request so the loop can stop if the reply hands
                ' back the same token.
                sPrevPageToken = sNextPageToken
                If sNextPageToken = "" Then
                    sURL1 = sURL
                Else
                    sURL1 = sURL & "&pageToken=" & sNextPageToken
                    sLastPartOfURL = sLastPartOfURL & "&pageToken=" & sNextPageToken
                End If

                ' The result is the body, an empty string for most 4xx errors, or after repeated
                ' failures the last error text. Any of these goes to the parser, which finds no
                ' result markers in non-JSON text, so iResultsGot stays 0 and the loop ends.
                sURL2 = s_GetYouTubePageWaitAndTryAgainIfCantGet(sURL1, True, frmSearch)

                ' dtStarted is passed as the ByRef earliest-date argument, so it starts at the
                ' time the search began and is lowered to the oldest publication date seen;
                ' sEarliestVideoDate receives that date's text.
                SaveYouTubeSearchJsonToFile(sURL2, sQuery, dEarliestVideoDateToSave, swOut, sNextPageToken, dtStarted, sEarliestVideoDate, iResultsGot, iTotalResults)
                If bYT3SaveJson Then
                    ' The API key is masked as key=* before the URL reaches the log file.
                    swLog.WriteLine(sURL1.Replace("key=" & sgYouTubeV3BrowserKey, "key=*"))
                    swLog.WriteLine(sURL2)
                    swLog.WriteLine()
                End If
                iCount = iCount + iResultsGot
                iResultsGotTotal = iResultsGotTotal + iResultsGot
                ' Shows rows kept against requests times 50, the most a page can hold, and the
                ' API's own estimate; for example 3 requests with 120 kept show 120 out of 150
                ' checked.
                frmSearch.Text = sThisQuery & " " & iResultsGotTotal & " out of " & iApiHits * 50 & " checked, est max. " & iTotalResults
                Application.DoEvents()
            Catch ex As Exception
                ' Any failure while handling a page clears the token, which ends the loop at the
                ' next test.
                sNextPageToken = ""
            End Try
        Loop Until sNextPageToken = "" OrElse iResultsGotTotal >= iMaxResults OrElse iResultsGot = 0 OrElse sPrevPageToken = sNextPageToken
    End Sub
    ''' <summary>
    ''' Parses one page of search JSON by text scanning rather than with a JSON parser: each item
    ''' runs from one searchResult kind marker to the next, and named values are read inside that
    ''' slice. It returns the next page token, the total-results estimate and the count of rows
    ''' written, and lowers dEarliestVideoDate, with its text form, when an older item is seen.
    ''' </summary>
    Private Sub SaveYouTubeSearchJsonToFile(ByRef sJson As String, ByRef sSearchLabel As String, ByVal dEarliestVideoDateToSave As Date, ByRef swOut As StreamWriter, ByRef sNextPageToken As String, ByRef dEarliestVideoDate As Date, ByRef sEarliestVideoDate As String, ByRef iResultsGot As Integer, ByRef iTotalResults As Integer)
        Dim iCloseParen As Integer
        Dim iNextParen As Integer

        Dim sTag As String
        Dim sTotalResults As String
        Dim sVideoID As String
        Dim sPublishedAt As String
        Dim sTitle As String
        Dim sChannelId As String
        Dim sChannelTitle As String
        Dim sDescription As String
        Dim dDateCheck As Date
        Dim PubAt As Date

        sNextPageToken = s_GetValueForQuotedNameQuotedValuePair(sJson, "nextPageToken", 0)
        sTotalResults = s_GetValueForQuotedNameUnquotedValuePair(sJson, "totalResults", 0)
        Try
            ' Val gives 0 for text that does not start with a number, and the catch gives -1 when
            ' the value cannot be stored as an Integer.
            iTotalResults = Val(sTotalResults)
        Catch ex As Exception
            iTotalResults = -1
        End Try
        iCloseParen = sJson.IndexOf("""kind"": ""youtube#searchResult"",")
        Do While iCloseParen > 0
            ' Moving the start forward past the marker lets the next IndexOf find the following
            ' item rather than this one.
            iCloseParen = iCloseParen + 27
            iNextParen = sJson.IndexOf("""kind"": ""youtube#searchResult"",", iCloseParen)
            ' The last item runs to the end of the page text minus its final three characters.
            If iNextParen < 0 Then iNextParen = sJson.Length - 3
            sTag = sJson.Substring(iCloseParen, iNextParen - iCloseParen)

            sVideoID = s_GetValueForQuotedNameQuotedValuePair(sTag, "videoId", 0)
            sPublishedAt = s_GetValueForQuotedNameQuotedValuePair(sTag, "publishedAt", 0)
            Try
                PubAt = Date.Parse(sPublishedAt)
            Catch ex As Exception
            End Try
            sChannelId = s_GetValueForQuotedNameQuotedValuePair(sTag, "channelId", 0)
            ' Escaped quotes become apostrophes so the quoted-value reader does not stop early
            ' inside a title or description; the IDs were read before this and are unaffected.
            If sTag.IndexOf("\""") >= 0 Then sTag = sTag.Replace("\""", "'")
            sTitle = s_GetValueForQuotedNameQuotedValuePair(sTag, "title", 0)
            sDescription = s_GetValueForQuotedNameQuotedValuePair(sTag, "description", 0)
            sChannelTitle = s_GetValueForQuotedNameQuotedValuePair(sTag, "channelTitle", 0)

            ' A Nothing date, as passed by SearchForYouTubeVideosQuery, keeps every new item. And
            ' does not short-circuit, so b_AddToYouTubeV3IdList runs even for items older than the
            ' limit, and such an ID then counts as seen for the rest of the run.
            If (dEarliestVideoDateToSave = Nothing OrElse PubAt >= dEarliestVideoDateToSave) And b_AddToYouTubeV3IdList(sVideoID) Then
                ' Free-text columns lose tabs and line breaks so each video stays one
                ' tab-separated row. The label is the caller's whole query text, bars included,
                ' which SplitYouTubeVideoSearchResultsFileByMatchType later splits again.
                swOut.WriteLine(sSearchLabel & vbTab & sVideoID & vbTab & sPublishedAt & vbTab & sChannelId & vbTab & s_StripLfCrTab(sChannelTitle) & vbTab & s_StripLfCrTab(sTitle) & vbTab & s_StripLfCrTab(sDescription))
                iResultsGot = iResultsGot + 1
            End If

            iCloseParen = sJson.IndexOf("""kind"": ""youtube#searchResult"",", iNextParen)
            Try
                ' The earliest date is tracked over every item on the page, whether or not it was
                ' written.
                dDateCheck = Date.Parse(sPublishedAt)
                If dDateCheck < dEarliestVideoDate Then
                    dEarliestVideoDate = dDateCheck
                    sEarliestVideoDate = sPublishedAt
                End If
            Catch ex As Exception
            End Try
        Loop
    End Sub

    ' YouTube - Get Channel Info
    Public Sub GetYouTubeVideoInfoForAllIDsInFile(sInputYouTubeVideoIDFile As String, iIDColumn As Integer, bSaveJson As Boolean, iPause As Integer, sVideoInfoToGetPartList As String, ByRef sOutputYouTubeVideoIDandInfoFile As String, ByRef frmSearch As Form)

        ' Converts the 1-based column to a 0-based index; column 1 becomes 0, which the test below
        ' treats as no splitting.
        iIDColumn = iIDColumn - 1

        Dim swOut As StreamWriter
        Dim swLog As StreamWriter
        Dim iLineCount As Integer

        Dim iLineTotal As Integer = i_CountLinesInFile(sInputYouTubeVideoIDFile, False)

        Dim saLine() As String
        Dim sChannelID As String
        Dim srIn As StreamReader
        Try
            srIn = New StreamReader(sInputYouTubeVideoIDFile)
        Catch ex As Exception
            MsgBox("Error, can't open file " & sInputYouTubeVideoIDFile & vbCrLf & ex.Message)
            Exit Sub
        End Try

        Try
            'coding complicated version that accepts: videoID, then channels in same column
            ''open output file: sOutputYouTubeVideoIDandInfoFile
            swOut = New StreamWriter(sOutputYouTubeVideoIDandInfoFile, True)
            ' Headings follow the same part names as SaveSingleYouTubeVideoInfoJsonToFile so each
            ' row lines up. The output is opened for appending, so running again onto an existing
            ' file adds a second heading line.
            SaveSingleYouTubeVideoInfoJsonToFileHeadings(sVideoInfoToGetPartList, swOut)
            If bSaveJson Then
                swLog = New StreamWriter(s_ChopFileNameExtension(sOutputYouTubeVideoIDandInfoFile) & "_VideoJson.txt", True)
            End If
        Catch ex As Exception
            MsgBox("Can't open results files!", MsgBoxStyle.OkOnly, ex.Message)
            srIn.Close()
            Exit Sub
        End Try


        sChannelID = srIn.ReadLine
        Do While sChannelID IsNot Nothing

            ' For column 1 (index 0) the whole line is used, and s_YouTubeVideoID keeps only the
            ' text before the first tab, which gives the same result as splitting.
            If iIDColumn > 0 Then
                saLine = sChannelID.Split(vbTab)
                If saLine.Length > iIDColumn Then sChannelID = saLine(iIDColumn)
            End If

            If sChannelID <> "" Then
                iLineCount = iLineCount + 1
                frmSearch.Text = iLineCount & "/" & iLineTotal & " " & Format(iLineCount / iLineTotal, "0.000%") & " " & sChannelID
                Application.DoEvents()
                ' One videos request per non-empty input line; s_YouTubeVideoID accepts a watch
                ' URL, a tab-separated line or a bare ID.
                GetYouTubeVideoInfo(s_YouTubeVideoID(sChannelID), sVideoInfoToGetPartList, bSaveJson, swOut, swLog, frmSearch)
            End If
            sChannelID = srIn.ReadLine
        Loop

        srIn.Close()
        swOut.Close()
        If bSaveJson Then swLog.Close()

    End Sub

    ''' <summary>
    ''' Channel counterpart of the video loop: each non-empty value is trimmed and must be at least
    ''' 24 characters with no space, otherwise the user is asked whether to stop, and answering No
    ''' skips that line. The same check applies when bIDsAreUsernames is set.
    ''' </summary>
    Public Sub GetYouTubeChannelInfoForAllUsernamesInFile(sInputYouTubeChannelIdFile As String, iIDColumn As Integer, bIDsAreUsernames As Boolean, bSaveJson As Boolean, iPause As Integer, sChannelInfoToGetPartList As String, ByRef sOutputYouTubeUsernameChannelInfoFile As String, ByRef frmSearch As Form)
        'Number of hits = 2. Number of comments capped at 60 in main summary results
        'API does not allow searching for number of channel hits? But I could use the video API on all user videos to find out roughly how many hits they've had by summing the video stats?
        iIDColumn = iIDColumn - 1

        Dim swOut As StreamWriter
        Dim swLog As StreamWriter
        Dim iLineCount As Integer

        Dim iLineTotal As Integer = i_CountLinesInFile(sInputYouTubeChannelIdFile, False)

        Dim saLine() As String
        Dim sChannelID As String
        Dim srIn As StreamReader
        Try
            srIn = New StreamReader(sInputYouTubeChannelIdFile)
        Catch ex As Exception
            MsgBox("Error, can't open file " & sInputYouTubeChannelIdFile & vbCrLf & ex.Message)
            Exit Sub
        End Try

        Try
            'coding complicated version that accepts: videoID, then channels in same column
            ''open output file: sOutputYouTubeUsernameChannelInfoFile
            swOut = New StreamWriter(sOutputYouTubeUsernameChannelInfoFile, True)
            SaveSingleYouTubeChannelInfoJsonToFileHeaderLine(sChannelInfoToGetPartList, swOut)
            If bSaveJson Then
                swLog = New StreamWriter(s_ChopFileNameExtension(sOutputYouTubeUsernameChannelInfoFile) & "_ChannelJson.txt", True)
            End If
        Catch ex As Exception
            MsgBox("Can't open results files!", MsgBoxStyle.OkOnly, ex.Message)
            srIn.Close()
            Exit Sub
        End Try

        sChannelID = srIn.ReadLine
        Do While sChannelID IsNot Nothing
            ' Unlike the video loop this also splits for column 1, since index 0 passes the >= 0
            ' test.
            If iIDColumn >= 0 Then
                saLine = sChannelID.Split(vbTab)
                If saLine.Length > iIDColumn Then sChannelID = saLine(iIDColumn)
            End If
            If sChannelID <> "" Then
                sChannelID = sChannelID.Trim
                If sChannelID.IndexOf(" ") > 0 OrElse sChannelID.Length < 24 Then 'there are spaces or the ID is too short
                    ' Yes leaves the loop, and the files are still closed below.
                    If MsgBox("Warning! User IDs should be the 24 character channel IDs, not usernames" & vbCrLf & sChannelID & vbCrLf & "Give up?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Exit Do
                    End If
                Else
                    iLineCount = iLineCount + 1
                    frmSearch.Text = iLineCount & "/" & iLineTotal & " " & Format(iLineCount / iLineTotal, "0.000%") & " " & sChannelID
                    Application.DoEvents()
                    GetYouTubeChannelInfo(sChannelID.Trim, bIDsAreUsernames, sChannelInfoToGetPartList, bSaveJson, swOut, swLog, frmSearch)
                End If
            End If
            sChannelID = srIn.ReadLine
        Loop

        srIn.Close()
        swOut.Close()
        If bSaveJson Then swLog.Close()
    End Sub

    ''' <summary>
    ''' Pulls a video ID from a URL, a tab-separated line or a bare ID. After v= the next 11
    ''' characters are taken when that many remain, so ...watch?v=ABCDEFGHIJK&amp;t=5 gives
    ''' ABCDEFGHIJK; otherwise the result is the text before the first tab, or the whole string when
    ''' there is no tab or it starts with one.
    ''' </summary>
    Private Function s_YouTubeVideoID(ByRef sIDOrURLorLine As String) As String
        Dim iPtr As Integer = sIDOrURLorLine.IndexOf("v=")
        If iPtr >= 0 Then
            iPtr = iPtr + 2
            If iPtr + 11 <= sIDOrURLorLine.Length Then
                Return sIDOrURLorLine.Substring(iPtr, 11)
            End If
        End If
        iPtr = sIDOrURLorLine.IndexOf(vbTab)
        If iPtr > 0 Then
            Return sIDOrURLorLine.Substring(0, iPtr)
        Else
            Return sIDOrURLorLine
        End If
    End Function
    ''' <summary>
    ''' Fetches one channel record, by username when the flag is set and by channel ID otherwise,
    ''' logs the raw JSON when asked, and writes one row labelled with the value as given. The part
    ''' list goes into the URL unencoded, so its commas reach the API as written.
    ''' </summary>
    Private Sub GetYouTubeChannelInfo(ByRef sChannelID As String, ByRef bChannelIDsAreUsernames As Boolean, ByRef sChannelInfoToGetPartList As String, bSaveJson As Boolean, ByRef swOut As StreamWriter, ByRef swLog As StreamWriter, ByRef frmSearch As Form)
        'channels.list  Here is an example //REMOVED    https://www.googleapis.com/youtube/v3/channels?part=statistics&forUsername=GoogleDevelopers&key={YOUR_API_KEY}
        'possible problem with channels: 
        '   https://www.googleapis.com/youtube/v3/channels?part=snippet&id=UCACkIrvrGAQ7kuc0hMVwvmA
        '   https://www.googleapis.com/youtube/v3/channels?part=snippet&id=49MIT4f1Cig
        'and for username: channel name (number of comments returned is only 60 though! not indication of real numbers)

        '  Can be for a users "upload list" (all their videos) - normal process would be to request the videos and then request the comments from them

        Dim sChannelJson As String
        Dim sURL As String

        If bChannelIDsAreUsernames Then
            sURL = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "channels?part=" & sChannelInfoToGetPartList & "&forUsername=" & s_URLEncode(sChannelID) & "&key=" & sgYouTubeV3BrowserKey
        Else
            sURL = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "channels?part=" & sChannelInfoToGetPartList & "&id=" & s_URLEncode(sChannelID) & "&key=" & sgYouTubeV3BrowserKey
        End If
        sChannelJson = s_GetYouTubePageWaitAndTryAgainIfCantGet(sURL, True, frmSearch)

        If bSaveJson Then
            swLog.WriteLine(sChannelJson)
            swLog.WriteLine()
        End If
        SaveSingleYouTubeChannelInfoJsonToFile(sChannelJson, sChannelInfoToGetPartList, sChannelID, swOut)
    End Sub
    ''' <summary>
    ''' Same pattern for one video: one videos request with the chosen parts, the optional raw JSON
    ''' log, then one output row.
    ''' </summary>
    Private Sub GetYouTubeVideoInfo(ByRef sVideoID As String, ByRef sVideoInfoToGetPartList As String, bSaveJson As Boolean, ByRef swOut As StreamWriter, ByRef swLog As StreamWriter, ByRef frmSearch As Form)
        'Use the video Json to get commentCount as this is not returned in the standard searches
        'videos.list request and comments count requires an extra API call per video but they have an higher limit (300 per second)

        Dim sVideoJson As String
        Dim sURL As String

        sURL = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "videos?part=" & sVideoInfoToGetPartList & "&id=" & s_URLEncode(sVideoID) & "&key=" & sgYouTubeV3BrowserKey

        sVideoJson = s_GetYouTubePageWaitAndTryAgainIfCantGet(sURL, True, frmSearch)

        If bSaveJson Then
            swLog.WriteLine(sVideoJson)
            swLog.WriteLine()
        End If
        SaveSingleYouTubeVideoInfoJsonToFile(sVideoJson, sVideoInfoToGetPartList, sVideoID, swOut)
    End Sub

    ''' <summary>
    ''' Writes the heading line; each part name found in the list adds a fixed group of columns:
    ''' snippet 7, contentDetails 5, statistics 5, status 4, topicDetails 2. These are substring
    ''' tests, and SaveSingleYouTubeVideoInfoJsonToFile repeats them in the same order, so both must
    ''' change together.
    ''' </summary>
    Private Sub SaveSingleYouTubeVideoInfoJsonToFileHeadings(ByRef sPartList As String, ByRef swOut As StreamWriter)
        swOut.Write("VideoID")
        If sPartList.IndexOf("snippet") >= 0 Then swOut.Write(vbTab & "PublishedAt" & vbTab & "ChannelId" & vbTab & "CategoryID" & vbTab & "Title" & vbTab & "Description" & vbTab & "ChannelTitle" & vbTab & "LiveBroadcastContent")
        If sPartList.IndexOf("contentDetails") >= 0 Then swOut.Write(vbTab & "Duration" & vbTab & "Dimension" & vbTab & "Definition" & vbTab & "Caption" & vbTab & "LicensedContent")
        If sPartList.IndexOf("statistics") >= 0 Then swOut.Write(vbTab & "ViewCount" & vbTab & "LikeCount" & vbTab & "DislikeCount" & vbTab & "FavoriteCount" & vbTab & "CommentCount")
        If sPartList.IndexOf("status") >= 0 Then swOut.Write(vbTab & "PrivacyStatus" & vbTab & "License" & vbTab & "Embeddable" & vbTab & "PublicStatsViewable")
        If sPartList.IndexOf("topicDetails") >= 0 Then swOut.Write(vbTab & "TopicIds" & vbTab & "RelevantTopicIds")
        swOut.WriteLine()
    End Sub
    ''' <summary>
    ''' Channel headings: the input value, the resolved channel ID, then five statistics columns
    ''' when statistics is requested.
    ''' </summary>
    Private Sub SaveSingleYouTubeChannelInfoJsonToFileHeaderLine(ByRef sPartList As String, ByRef swOut As StreamWriter)
        swOut.Write("User/ChannelID" & vbTab & "ChannelID")
        If sPartList.IndexOf("statistics") >= 0 Then swOut.Write(vbTab & "ViewCount" & vbTab & "CommentCount" & vbTab & "SubscriberCount" & vbTab & "HiddenSubscriberCount" & vbTab & "VideoCount")
        swOut.WriteLine()
    End Sub
    ''' <summary>
    ''' Writes one channel row. Values are searched from a point just after the first channel kind
    ''' marker; the ID is read before escaped quotes are turned into apostrophes, and
    ''' hiddenSubscriberCount is read as an unquoted value because the API returns it as a boolean
    ''' rather than a string.
    ''' </summary>
    Private Sub SaveSingleYouTubeChannelInfoJsonToFile(ByRef sJson As String, ByRef sPartList As String, ByRef sUsername As String, ByRef swOut As StreamWriter)
        Dim iPtr As Integer
        Dim sChannelID As String
        Dim sViewCount As String
        Dim sCommentCount As String
        Dim sSubscriberCount As String
        Dim sHiddenSubscriberCount As String
        Dim sVideoCount As String

        iPtr = sJson.IndexOf("""kind"": ""youtube#channel"",")
        iPtr = iPtr + 20
        sChannelID = s_GetValueForQuotedNameQuotedValuePair(sJson, "id", iPtr)

        ' The first cell repeats the caller's value, so a username input stays next to the channel
        ' ID it resolved to.
        swOut.Write(sUsername & vbTab & sChannelID)

        If sJson.IndexOf("\""") >= 0 Then sJson = sJson.Replace("\""", "'")

        If sPartList.IndexOf("statistics") >= 0 Then
            sViewCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "viewCount", iPtr)
            sCommentCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "commentCount", iPtr)
            sSubscriberCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "subscriberCount", iPtr)
            sHiddenSubscriberCount = s_GetValueForQuotedNameUnquotedValuePair(sJson, "hiddenSubscriberCount", iPtr)
            sVideoCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "videoCount", iPtr)
            swOut.Write(vbTab & sViewCount & vbTab & sCommentCount & vbTab & sSubscriberCount & vbTab & sHiddenSubscriberCount & vbTab & sVideoCount)
        End If
        swOut.WriteLine()
    End Sub

    ''' <summary>
    ''' Writes one video row whose cells mirror SaveSingleYouTubeVideoInfoJsonToFileHeadings part by
    ''' part. Each value is the first occurrence of its name after a start offset taken from the
    ''' first video kind marker, so only the first item in the response supplies values.
    ''' </summary>
    Private Sub SaveSingleYouTubeVideoInfoJsonToFile(ByRef sJson As String, ByRef sPartList As String, ByRef sVideoID As String, ByRef swOut As StreamWriter)
        Dim iPtr As Integer
        Dim sPublishedAt As String
        Dim sChannelId As String
        Dim sTitle As String
        Dim sDescription As String
        Dim sChannelTitle As String
        Dim sCategoryId As String
        Dim sLiveBroadcastContent As String
        Dim sDuration As String
        Dim sDimension As String
        Dim sDefinition As String
        Dim sCaption As String
        Dim sLicensedContent As String
        Dim sViewCount As String
        Dim sLikeCount As String
        Dim sDislikeCount As String
        Dim sFavoriteCount As String
        Dim sCommentCount As String
        Dim sPrivacyStatus As String
        Dim sLicense As String
        Dim sEmbeddable As String
        Dim sPublicStatsViewable As String
        Dim sTopicIds As String
        Dim sRelevantTopicIds As String

        iPtr = sJson.IndexOf("""kind"": ""youtube#video"",")
        iPtr = iPtr + 20 ' break after the comma
        swOut.Write(sVideoID)

        ' Escaped quotes become apostrophes so quoted values such as titles and descriptions are
        ' read in full.
        If sJson.IndexOf("\""") >= 0 Then sJson = sJson.Replace("\""", "'")

        If sPartList.IndexOf("snippet") >= 0 Then
            sPublishedAt = s_GetValueForQuotedNameQuotedValuePair(sJson, "publishedAt", iPtr)
            sChannelId = s_GetValueForQuotedNameQuotedValuePair(sJson, "channelId", iPtr)
            sTitle = s_GetValueForQuotedNameQuotedValuePair(sJson, "title", iPtr)
            sDescription = s_GetValueForQuotedNameQuotedValuePair(sJson, "description", iPtr)
            sChannelTitle = s_GetValueForQuotedNameQuotedValuePair(sJson, "channelTitle", iPtr)
            sCategoryId = s_GetValueForQuotedNameQuotedValuePair(sJson, "categoryId", iPtr)
            sLiveBroadcastContent = s_GetValueForQuotedNameQuotedValuePair(sJson, "liveBroadcastContent", iPtr)
            swOut.Write(vbTab & sPublishedAt & vbTab & sChannelId & vbTab & sCategoryId & vbTab & s_StripLfCrTab(sTitle) & vbTab & s_StripLfCrTab(sDescription) & vbTab & s_StripLfCrTab(sChannelTitle) & vbTab & sLiveBroadcastContent)
        End If

        If sPartList.IndexOf("contentDetails") >= 0 Then
            sDuration = s_GetValueForQuotedNameQuotedValuePair(sJson, "duration", iPtr)
            sDimension = s_GetValueForQuotedNameQuotedValuePair(sJson, "dimension", iPtr)
            sDefinition = s_GetValueForQuotedNameQuotedValuePair(sJson, "definition", iPtr)
            sCaption = s_GetValueForQuotedNameQuotedValuePair(sJson, "caption", iPtr)
            sLicensedContent = s_GetValueForQuotedNameUnquotedValuePair(sJson, "licensedContent", iPtr).Trim
            swOut.Write(vbTab & sDuration & vbTab & sDimension & vbTab & sDefinition & vbTab & sCaption & vbTab & sLicensedContent)
        End If

        ' The player and recordingDetails parts add no cells, matching the headings, which have no
        ' columns for them either.
        If sPartList.IndexOf("player") >= 0 Then
        End If
        If sPartList.IndexOf("recordingDetails") >= 0 Then
        End If
        If sPartList.IndexOf("statistics") >= 0 Then
            sViewCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "viewCount", iPtr)
            sLikeCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "likeCount", iPtr)
            sDislikeCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "dislikeCount", iPtr)
            sFavoriteCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "favoriteCount", iPtr)
            sCommentCount = s_GetValueForQuotedNameQuotedValuePair(sJson, "commentCount", iPtr)
            swOut.Write(vbTab & sViewCount & vbTab & sLikeCount & vbTab & sDislikeCount & vbTab & sFavoriteCount & vbTab & sCommentCount)
        End If

        If sPartList.IndexOf("status") >= 0 Then
            sPrivacyStatus = s_GetValueForQuotedNameQuotedValuePair(sJson, "privacyStatus", iPtr)
            sLicense = s_GetValueForQuotedNameQuotedValuePair(sJson, "license", iPtr)
            sEmbeddable = s_GetValueForQuotedNameUnquotedValuePair(sJson, "embeddable", iPtr).Trim
            sPublicStatsViewable = s_GetValueForQuotedNameUnquotedValuePair(sJson, "publicStatsViewable", iPtr).Trim
            swOut.Write(vbTab & sPrivacyStatus & vbTab & sLicense & vbTab & sEmbeddable & vbTab & sPublicStatsViewable)
        End If

        If sPartList.IndexOf("topicDetails") >= 0 Then
            ' Quotes and spaces are dropped from the bracketed lists, so "a", "b" is written as
            ' a,b in a single cell.
            sTopicIds = s_StripLfCrTab(s_GetValueForQuotedNameSquareBracketValuePair(sJson, "topicIds", iPtr).Replace("""", "").Replace(" ", ""))
            sRelevantTopicIds = s_StripLfCrTab(s_GetValueForQuotedNameSquareBracketValuePair(sJson, "relevantTopicIds", iPtr).Replace("""", "").Replace(" ", ""))
            swOut.Write(vbTab & sTopicIds & vbTab & sRelevantTopicIds)
        End If
        swOut.WriteLine()

    End Sub

    ''' <summary>
    ''' Fetches a URL with up to 24 attempts, each preceded by a one-second pause, and decides what
    ''' to do on each WebException from the status text and the error body. The static counters
    ''' persist for the whole program run: iQuotaTries counts every attempt, iWebPageTriesTotal
    ''' every call. Quota exhaustion leads to a 24-hour wait or a new key; other 403s and 404, 414
    ''' and 400 return an empty string; anything else backs off and retries. Exceptions other than
    ''' WebException, such as a malformed URL, are not caught and reach the caller.
    ''' </summary>
    Private Function s_GetYouTubePageWaitAndTryAgainIfCantGet(sURL As String, bPause24IfFail As Boolean, ByRef frmDataCollect As frmDataCollection) As String
        'get search results from YouTube server

        Static iQuotaTries As Integer

        Static bSuccessfulDownloadYet As Boolean = False
        Static bPause24IfFail_Reset As Boolean = True
        Static dtLastSuccessfulDownload As Date
        ' Start of the current 24-hour quota window: set when the function is first called and
        ' reset to Now after each wait.
        Static dtQuotaPauseStart As Date = Now
        Static iWebPageTriesTotal As Integer
        Dim sPause As String
        Dim sResponseText As String

        iWebPageTriesTotal = iWebPageTriesTotal + 1

        For iCount As Integer = 1 To 24    'try 24 times to access the web page

            iQuotaTries = iQuotaTries + 1

            ' The sleep comes before every attempt, including the first, so each call costs at
            ' least one second.
            Threading.Thread.Sleep(1000) 'pause 1 second to pause for google as too many searches lead to errors.

            Try
                Dim objWebRequest As WebRequest = WebRequest.Create(sURL)
                Dim objWebResponse As WebResponse = objWebRequest.GetResponse()
                Dim objReader As New StreamReader(objWebResponse.GetResponseStream())

                sResponseText = objReader.ReadToEnd()
                objReader.Close()
                dtLastSuccessfulDownload = Now
                bSuccessfulDownloadYet = True
                Return sResponseText
            Catch objException As System.Net.WebException  'As Exception 
                If bSuccessfulDownloadYet Then
                    sPause = " " & Format(dtLastSuccessfulDownload, "General Date")
                Else
                    sPause = " no records downloaded yet"
                End If

                ' The error body holds the API's reason, so it is read and put after the exception
                ' message. The message supplies the status code and the body supplies words like
                ' "exceeded" that the tests below look for. A failure with no response is caught
                ' and sResponseText stays as it was.
                Try 'this is a fix for Web Exceptions which throw an exception perhaps if a 403 etc error is ignored first
                    Dim objWebResponseThisTime = objException.Response
                    Dim objReader As New StreamReader(objWebResponseThisTime.GetResponseStream())
                    sResponseText = objReader.ReadToEnd()
                    objReader.Close()
                    sResponseText = objException.Message & sResponseText
                Catch objException2 As System.Exception
                    'do nothing
                End Try

                ' Nothing compares equal to "" in Visual Basic, so this also covers the case where
                ' no body text was ever read.
                If sResponseText = "" Then sResponseText = objException.Message

                ' iQuotaTries counts every attempt since the program started, successful or not,
                ' so this help step can happen only on a failure among the first four attempts of
                ' the run. It opens the failing URL and a help page in the browser, and a blank or
                ' cancelled key ends the program.
                If iQuotaTries < 5 Then 'little check to see if this stackoverflow warning reason applies
                    Process.Start(sURL)
                    Process.Start("https://stackoverflow.com/questions/40355794/access-not-configured-youtube-data-api-has-not-been-used-in-project-60894180825")
                    Dim sNewKey As String = InputBox("This key might not work. Please see the new web pages for help fixing this problem." & vbCrLf & "You may need to create a new project, add the YouTube API v3 to it, create credentials and then use the new credentials." & vbCrLf & "Enter the new key or cancel to quit." & vbCrLf & vbCrLf & objException.Message, "First " & iQuotaTries & " tries so far", sgYouTubeV3BrowserKey).Trim
                    If sNewKey = "" Then End
                    If sNewKey <> sgYouTubeV3BrowserKey Then 'only if the key is changed
                        ' The key is replaced inside sURL as well, so the remaining attempts of
                        ' this call use the new key.
                        sURL = sURL.Replace("key=" & sgYouTubeV3BrowserKey, "key=" & sNewKey)
                        sgYouTubeV3BrowserKey = sNewKey
                    End If
                End If

                ' Quota exhaustion is recognised by 403 in the text together with exceeded in any
                ' letter case; the status line shows a squeezed copy of the API message with JSON
                ' punctuation and runs of spaces taken out.
                If sResponseText.IndexOf("403") >= 0 AndAlso sResponseText.ToLower.IndexOf("exceeded") >= 0 Then
                    If frmDataCollect IsNot Nothing Then frmDataCollect.Text = iQuotaTries & " requests, " & iCount & " for URL. Quota exceeded! <24h pause started " & Format(Now, "General Date") & ". " & sResponseText.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "").Replace("""error"":", "").Replace("""code"": 403,", "").Replace("""message"":", "").Replace("The request cannot be completed because ", "").Replace("{", "").Replace("    ", " ").Replace("  ", " ").Replace("  ", " ")
                    ' On the first attempt for this URL the code waits without asking; from the
                    ' second attempt on it asks for a key first.
                    If iCount > 1 Then 'point of this if is to ask for a new key if more than 24h has passed since the last attempt and that seems to be failing
                        Dim sNewKey As String = InputBox("Pause did not reset quota limit. This key might not work any more. Please see the new web pages for help fixing this problem." & vbCrLf & "You may need to create a new project, add the YouTube API v3 to it, create credentials and then use the new credentials." & vbCrLf & "Enter the new key or cancel to quit. (add space to avoid 24h pause with same key)." & vbCrLf & vbCrLf & objException.Message, , sgYouTubeV3BrowserKey).Trim
                        If sNewKey = "" Then End

                        If sNewKey <> sgYouTubeV3BrowserKey Then
                            sNewKey = sNewKey.Trim
                            sURL = sURL.Replace("key=" & sgYouTubeV3BrowserKey, "key=" & sNewKey)
                            sgYouTubeV3BrowserKey = sNewKey
                        Else
                            ' Waits relative to dtQuotaPauseStart for 24 × 60 × 60 × 1000 + 1000 =
                            ' 86,401,000 ms, 24 hours and one second, then starts a new window;
                            ' the loop then retries the same URL.
                            ResponsiveSleepUntilTimeAfterStart(dtQuotaPauseStart, (24 * 60 * 60 * 1000) + 1000, frmDataCollect)
                            dtQuotaPauseStart = Now
                        End If
                    Else
                        ResponsiveSleepUntilTimeAfterStart(dtQuotaPauseStart, (24 * 60 * 60 * 1000) + 1000, frmDataCollect)
                        dtQuotaPauseStart = Now
                    End If

                ElseIf sResponseText.IndexOf("403") >= 0 AndAlso sResponseText.ToLower.IndexOf("disabled") >= 0 Then
                    ' Any 403 that is not about quota returns an empty string at once, whether or
                    ' not it mentions disabled, without using the remaining attempts.
                    Return ""
                ElseIf sResponseText.IndexOf("403") >= 0 Then
                    Return ""
                ElseIf sResponseText.IndexOf("403") >= 0 AndAlso bPause24IfFail Then
                    'the new API 403 response
                    If frmDataCollect IsNot Nothing Then frmDataCollect.Text = iQuotaTries & " requests for " & iWebPageTriesTotal & " URLs, " & iCount & " for this URL. YouTube V3 API 403 (quota issue?) - pausing 1h from " & Format(Now, "General Date") & sPause & " " & objException.Message
                    ResponsiveSleep(3600000)
                ElseIf sResponseText.IndexOf("404") >= 0 OrElse sResponseText.IndexOf("414") >= 0 OrElse sResponseText.IndexOf("400") >= 0 OrElse sResponseText.IndexOf("403") >= 0 Then
                    Return ""
                Else
                    If frmDataCollect IsNot Nothing Then frmDataCollect.Text = iQuotaTries & " requests. s_GetYouTubePageWaitAndTryAgainIfCantGet " & iCount.ToString & "@" & sURL & " " & objException.Message
                    ' Back-off grows linearly: 10 s after the first failed attempt, 20 s after the
                    ' second, up to 240 s after the 24th.
                    Threading.Thread.Sleep(1000 * iCount * 10) 'pause longer each time in case it's a temporary overload problem
                End If
                Application.DoEvents()
            End Try
        Next
        ' Reached only when all 24 attempts fail without an early return; the result is then the
        ' last error text rather than an empty string.
        Return sResponseText
    End Function

    ''' <summary>
    ''' Older retry routine with up to five attempts and no pause before each, returning the body or
    ''' an empty string. iTotalTries counts calls, not attempts, so the browser help pages open only
    ''' while the first call of the run is failing. Status text goes to the optional ByRef
    ''' sFormTitle string rather than to a form.
    ''' </summary>
    Private Function s_GetPageWaitAndTryAgainIfCantGet_old(sURL As String, Optional ByRef sFormTitle As String = Nothing) As String
        'get search results from YouTube server
        'try up to five times
        Static iTotalTries As Integer
        iTotalTries = iTotalTries + 1

        For iCount As Integer = 1 To 5
            Try
                Dim objWebRequest As WebRequest = WebRequest.Create(sURL)
                Dim objWebResponse As WebResponse = objWebRequest.GetResponse()
                Dim objReader As New StreamReader(objWebResponse.GetResponseStream())

                s_GetPageWaitAndTryAgainIfCantGet_old = objReader.ReadToEnd()
                objReader.Close()
                Exit Function
            Catch objException As Exception
                If iTotalTries = 1 Then
                    Process.Start(sURL)
                    Process.Start("https://stackoverflow.com/questions/40355794/access-not-configured-youtube-data-api-has-not-been-used-in-project-60894180825")
                    If MsgBox("Please see the new web pages for help fixing this problem. Quit now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
                End If


                If objException.Message.IndexOf("403") >= 0 AndAlso objException.Message.ToLower.IndexOf("exceeded") >= 0 Then
                    If sFormTitle IsNot Nothing Then sFormTitle = "YouTube v3 API quota exceeded! Pausing 24 hours to reset it from " & Format(Now, "General Date")
                    ' 86,400,000 ms is exactly 24 hours; the 3,600,000 ms below is one hour.
                    ResponsiveSleep(86400000)
                ElseIf objException.Message.IndexOf("403") >= 0 Then
                    If sFormTitle IsNot Nothing Then sFormTitle = "YouTube v3 API quota exceeded? Pausing 1 hour to reset it from " & Format(Now, "General Date") & " " & objException.Message
                    ResponsiveSleep(3600000)
                ElseIf objException.Message.IndexOf("404") >= 0 OrElse objException.Message.IndexOf("414") >= 0 OrElse objException.Message.IndexOf("400") >= 0 OrElse objException.Message.IndexOf("403") >= 0 Then
                    Return ""
                Else
                    ' Same linear back-off as the newer routine: 10, 20, 30, 40 and 50 seconds.
                    Threading.Thread.Sleep(1000 * iCount * 10) 'pause longer each time in case it's a temporary overload problem
                    If sFormTitle IsNot Nothing Then sFormTitle = "s_GetPageWaitAndTryAgainIfCantGet " & iCount.ToString & "@" & sURL & " " & objException.Message
                End If
                Application.DoEvents()
            End Try
        Next
        s_GetPageWaitAndTryAgainIfCantGet_old = ""
    End Function

    ''' <summary>
    ''' Reads video IDs or URLs from a file and, for each, fetches its comment threads into an
    ''' appended UTF-8 comment file, optionally with raw JSON in a side file. The first line is read
    ''' before the loop and also processed inside it, so a heading line is skipped only because its
    ''' ID cell does not look like an ID. One second passes between videos on top of iPause between
    ''' pages.
    ''' </summary>
    Public Sub GetCommentThreads(ByRef sInputYouTubeVideoIDFile As String, iVideoIDCol As Integer, bMax100YouTubeComments As Boolean, bSaveJson As Boolean, iPause As Integer, ByRef sOutputYouTubeCommentsFile As String, ByRef frmDataCollect As frmDataCollection)

        iVideoIDCol = iVideoIDCol - 1

        Dim swOutComments As StreamWriter
        Dim swOutJson As StreamWriter
        Dim srIn As StreamReader

        Dim sYouTubeID As String
        Dim sExtractCommentID As String
        Dim saRow() As String

        Dim sRowStart As String = ""
        Dim sRow As String
        Dim iRow As Integer
        Dim iRowCount As Integer
        Dim dStarted As Date = DateTime.Now

        ' Exits quietly when the input has no lines, before any file is opened.
        iRowCount = i_CountLinesInFile(sInputYouTubeVideoIDFile, True)
        Application.DoEvents()
        If iRowCount < 1 Then Exit Sub

        Try
            srIn = New StreamReader(sInputYouTubeVideoIDFile)
        Catch ex As Exception
            MsgBox("Could not open input file!" & sInputYouTubeVideoIDFile, MsgBoxStyle.Critical, ex.Message)
            Exit Sub
        End Try

        sRow = srIn.ReadLine
        If sRow Is Nothing Then
            srIn.Close()
            Exit Sub
        End If

        Try
            swOutComments = New StreamWriter(sOutputYouTubeCommentsFile, True, System.Text.Encoding.UTF8)
            ' The first line decides the headings: with an ID column given and at least six cells,
            ' cells 1 and 6 of that line become the two extra headings, otherwise Blank and Blank.
            ' Either way every row gets two extra leading cells, which ReadCommentNetwork detects
            ' by finding VideoID as the third heading.
            saRow = sRow.Split(vbTab)
            'problem is here about identifying the video to the user - made the assumption that videoid would be first and videoID would be second
            If iVideoIDCol >= 0 AndAlso UBound(saRow) >= 5 Then
                'New idea to allow larger files but a bit dodgy because of they hardcoded stuff
                PrintAllVideoCommentsToCommentFileHeader(swOutComments, saRow(0) & vbTab & saRow(5))
            Else
                PrintAllVideoCommentsToCommentFileHeader(swOutComments, "Blank" & vbTab & "Blank")
            End If
            If bSaveJson Then
                ' The JSON side file name adds .json.txt to the full output file name.
                swOutJson = New StreamWriter(sOutputYouTubeCommentsFile & ".json.txt", True, System.Text.Encoding.UTF8)
            End If
        Catch ex As Exception
            ' Failure to open an output file ends the program after the input is closed.
            MsgBox("Could not open output file!" & sOutputYouTubeCommentsFile, MsgBoxStyle.Critical, ex.Message)
            srIn.Close()
            End
        End Try
        Do While sRow IsNot Nothing
            iRow = iRow + 1
            Try
                ' Any exception from the status strip update is ignored so it cannot stop the
                ' harvest.
                frmDataCollect.sstStatusStrip.Text = Format(iRow / iRowCount, "0.0%") & " " & iRow & "/" & iRowCount
            Catch ex As Exception
            End Try

            ' A column of 0 or less on entry means the whole line is taken as the ID or URL.
            If iVideoIDCol >= 0 Then
                saRow = sRow.Split(vbTab)
                If UBound(saRow) >= iVideoIDCol Then
                    sExtractCommentID = saRow(iVideoIDCol)
                Else
                    sExtractCommentID = ""
                End If
            Else
                sExtractCommentID = sRow
            End If

            ' Only cells containing :// after their first character, or exactly 11 characters once
            ' trimmed, are fetched; anything else, such as a heading, is skipped with no output.
            If sExtractCommentID.IndexOf("://") > 0 OrElse sExtractCommentID.Trim.Length = 11 Then     'probably url rather than ID - extract ID - or is just ID
                sYouTubeID = s_YouTubeVideoID(sExtractCommentID)
            Else
                sYouTubeID = ""
            End If
            frmDataCollect.LookBusy((iRow - 1) & "/" & iRowCount & " " & sYouTubeID)
            If sYouTubeID <> "" Then
                If iVideoIDCol >= 0 AndAlso UBound(saRow) >= 5 Then
                    sRowStart = saRow(0) & vbTab & saRow(5)
                Else
                    ' Without the extra cells a row starts with two empty cells, because this tab
                    ' is followed by the tab written before the video ID, matching the Blank Blank
                    ' headings.
                    sRowStart = vbTab
                End If
                ' The last text argument becomes the status prefix, for example 5/200: for the
                ' fifth of 200 lines.
                GetCommentThreadsForYouTubeVideo(sYouTubeID, sRowStart, bMax100YouTubeComments, bSaveJson, iPause, swOutComments, swOutJson, iRow & "/" & iRowCount & ": ", frmDataCollect)
                Threading.Thread.Sleep(1000)

            End If

            sRow = srIn.ReadLine
        Loop
        srIn.Close()
        swOutComments.Close()
        If bSaveJson Then swOutJson.Close()

    End Sub

    ''' <summary>
    ''' Harvests every page of comment threads for one video into the module comment arrays, then
    ''' writes them all as rows. igCommentCount is reset first, so the arrays hold one video at a
    ''' time. If the first request returns nothing the video gets no rows at all.
    ''' </summary>
    Private Sub GetCommentThreadsForYouTubeVideo(ByRef sVideoID As String, ByRef sRowStart As String, bMax100YouTubeComments As Boolean, bSaveAPIJson As Boolean, iPause As Integer, ByRef swCommentFile As StreamWriter, ByRef swJsonFile As StreamWriter, sInitialTitle As String, ByRef frmDataCollect As frmDataCollection)
        'sInitialTitle like 1/250: 

        'SAVED IMPLEMENTED COMMENTS REPLIES!!
        ' Can request batches of 100? Or all? whichever is lowest - presumably 100? "maxResults: The maxResults parameter specifies the maximum number of items that should be returned in the result set. Acceptable values are 0 to 100, inclusive. The default value is 20."
        'commentThreads seem to return 20 commentsMax (1 maxResults) - commestasModels.list must give more detail in the web page below
        'but commentThreads don't give a complete list of replies - too few even if all are shown
        'BUT "youtube#comment" items seem to be more plentiful "replies" - hopefully they contain all the comments! - could add extra reply tags in the item list
        'https://developers.google.com/youtube/v3/docs
        'https://developers.google.com/apis-explorer/#p/youtube/v3/youtube.commentThreads.list?part=replies%252C%2520snippet&videoId=akUg7AFOaB4&_h=3&fields=prevPageToken%252CpageInfo%252CnextPageToken%252Citems&maxResults=100&key=%7BYOUR_API_KEY%7D&
        'https://www.googleapis.com/youtube/v3/commentThreads?videoId=IlQ-txErci8&part=replies,snippet&textFormat=plainText&maxResults=100&key={YOUR_API_KEY}
        'https://www.googleapis.com/youtube/v3/commentThreads?pageToken=QURTSl9pMFVzVFNCYThCRmI2amk5eFd0eXE4MXNqVkg3azRNd0pYSlNDSGZCZl9ZZi1Za0JlNHJTUFZ3RVJmNk5rXzVKOHRBRi1IZjlrYUVYUU1UT3dUdy1RMzJqUlJpdmpqMHozZV91WUpsQTRWUV9VPQ==&videoId=IlQ-txErci8&part=replies,snippet&textFormat=plainText&maxResults=100&key={YOUR_API_KEY}

        ' Also can request single comment: https://developers.google.com/apis-explorer/#p/youtube/v3/youtube.commentThreads.list?part=replies%252C%2520snippet&videoId=akUg7AFOaB4&_h=3&fields=prevPageToken%252CpageInfo%252CnextPageToken%252Citems&maxResults=100&key=%7BYOUR_API_KEY%7D&
        Dim sCommentThreadsJson As String
        Dim sURL3 As String = twitter.s_WebRoot("https://www.googleapis.com/youtube/v3/") & "commentThreads?videoId=" & s_URLEncode(sVideoID) & "&part=replies,snippet&textFormat=plainText&maxResults=100&key=" & sgYouTubeV3BrowserKey
        Dim iCommentPrevCount As Integer
        Dim iPrevTotalCount As Integer
        Dim iCount As Integer = 0
        igCommentCount = 0
        Dim sFormTitle As String

        sCommentThreadsJson = s_GetYouTubePageWaitAndTryAgainIfCantGet(sURL3, True, frmDataCollect)
        Threading.Thread.Sleep(iPause)
        sFormTitle = frmDataCollect.Text
        Dim sNextPageID As String
        ' Or evaluates both sides; with Nothing the second test still holds, since Nothing equals
        ' "" for strings in Visual Basic.
        If sCommentThreadsJson Is Nothing Or sCommentThreadsJson = "" Then Exit Sub
        ' sNextPageID is set only when the page holds at least one comment; otherwise it keeps its
        ' previous value.
        ExtractCommentsFromYouTubeJson(sCommentThreadsJson, sNextPageID)
        If bSaveAPIJson Then
            swJsonFile.WriteLine()
            swJsonFile.WriteLine("Comment Json for video " & sVideoID)
            swJsonFile.WriteLine(sCommentThreadsJson)
        End If

        ' Paging continues while full harvesting is on, a next token exists, fewer than 999 extra
        ' pages have been fetched and the previous page added comments. That last test also ends
        ' the loop when a page holds no comments and left the token unchanged. At most 1000 pages
        ' of up to 100 threads each are read per video.
        Do While bMax100YouTubeComments = False AndAlso sNextPageID <> "" AndAlso iCount < 999 AndAlso igCommentCount > iPrevTotalCount
            iCount = iCount + 1
            iPrevTotalCount = igCommentCount
            frmDataCollect.Text = sInitialTitle & igCommentCount & " " & sVideoID
            Application.DoEvents()
            ' Each further page repeats the same URL with the next page token appended.
            sCommentThreadsJson = s_GetYouTubePageWaitAndTryAgainIfCantGet(sURL3 & "&pageToken=" & sNextPageID, True, frmDataCollect)
            Threading.Thread.Sleep(iPause)
            ExtractCommentsFromYouTubeJson(sCommentThreadsJson, sNextPageID)
            If bSaveAPIJson Then

                Try
                    swJsonFile.WriteLine(sCommentThreadsJson)
                Catch ex As Exception
                    If MsgBox("Unable to save comment Json! Check if future comments really save by examining the filesize. Close Mozdeh and stop?", MsgBoxStyle.YesNo, "GetCommentThreadsForYouTubeVideo") = MsgBoxResult.Yes Then End
                End Try
            End If
        Loop

        ' Rows are written only after the last page, so an interruption during paging loses the
        ' whole video's comments.
        PrintAllVideoCommentsToCommentFile(sVideoID, sRowStart, swCommentFile)

        frmDataCollect.LookBusy(sInitialTitle & iCommentPrevCount.ToString & "/" & igCommentCount.ToString & " comments for video " & sFormTitle)
    End Sub

    ''' <summary>
    ''' Writes one row per stored comment, slots 1 to igCommentCount, prefixed by the caller's row
    ''' start and the video ID; a failing write is ignored for that row only. Cell order must match
    ''' PrintAllVideoCommentsToCommentFileHeader and the column numbers in ReadCommentNetwork.
    ''' </summary>
    Private Sub PrintAllVideoCommentsToCommentFile(ByRef sVideoID As String, ByRef sRowStart As String, ByRef swCommentFile As StreamWriter)
        Dim iCount As Integer
        For iCount = 1 To igCommentCount
            Try
                If swCommentFile IsNot Nothing Then swCommentFile.WriteLine(sRowStart & vbTab & sVideoID & vbTab & sgCommentID(iCount) & vbTab & sgCommentPublished(iCount) & vbTab & sgCommentUpdated(iCount) & vbTab & sgCommentTextDisplay(iCount) & vbTab & sgCommentAuthorName(iCount) & vbTab & sgCommentAuthorURI(iCount) & vbTab & sgCommentCanReply(iCount) & vbTab & sgCommentTotalReplyCount(iCount) & vbTab & sgCommentisPublic(iCount) & vbTab & sgCommentLikeCount(iCount) & vbTab & sgCommentVewerRating(iCount) & vbTab & igCommentIsReply(iCount) & vbTab & sgCommentPosterInfo(iCount))
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Writes the 14 comment headings, preceded by the caller's extra headings when given; with
    ''' Blank&lt;tab&gt;Blank the line has 16 cells, the width ReadCommentNetwork checks for.
    ''' </summary>
    Private Sub PrintAllVideoCommentsToCommentFileHeader(ByRef swCommentFile As StreamWriter, ByRef sExtraFirstColumnHeader As String)
        If swCommentFile IsNot Nothing Then
            Dim sHeader As String = "VideoID" & vbTab & "CommentID" & vbTab & "CommentPublished" & vbTab & "CommentUpdated" & vbTab & "CommentTextDisplay" & vbTab & "CommentAuthorName" & vbTab & "CommentAuthorURI" & vbTab & "CommentCanReply" & vbTab & "CommentTotalReplyCount" & vbTab & "CommentisPublic" & vbTab & "CommentLikeCount" & vbTab & "CommentVewerRating" & vbTab & "IsReply" & vbTab & "CommentPosterInfo"
            If sExtraFirstColumnHeader <> "" Then
                swCommentFile.WriteLine(sExtraFirstColumnHeader & vbTab & sHeader)
            Else
                swCommentFile.WriteLine(sHeader)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits one commentThreads page at each comment kind marker and appends the fields of each
    ''' slice to the module arrays. Top-level comments and the replies nested inside a thread both
    ''' carry the marker, so both become rows, and a reply is told apart by a dot in its ID.
    ''' </summary>
    Private Sub ExtractCommentsFromYouTubeJson(ByRef sJson As String, ByRef sNextPageToken As String)

        Dim sOneCommentsJson As String
        Dim iNext As Integer
        Dim iCurr As Integer

        If sJson Is Nothing OrElse sJson = "" Then Exit Sub

        iNext = sJson.IndexOf("""youtube#comment""")
        If iNext < 0 Then Exit Sub

        ' The next page token is read once from the whole page, before the slices are handled.
        sNextPageToken = s_GetValueForQuotedNameQuotedValuePair(sJson, "nextPageToken", 1)

        Do While iNext < sJson.Length
            iCurr = iNext
            ' Each slice starts a fixed distance past its marker and runs to the next marker or
            ' the end of the page.
            iNext = sJson.IndexOf("""youtube#comment""", iCurr + 21)
            If iNext < 0 Then iNext = sJson.Length
            sOneCommentsJson = sJson.Substring(iCurr + 21, iNext - iCurr - 21)
            igCommentCount = igCommentCount + 1
            ' Grow before storing so the new index is within bounds.
            If igCommentCount >= igCommentCountMax Then
                IncreaseCommentArrayDimensions()
            End If
            sgCommentPublished(igCommentCount) = s_GetValueForQuotedNameQuotedValuePair(sOneCommentsJson, "publishedAt", 1)
            sgCommentUpdated(igCommentCount) = s_GetValueForQuotedNameQuotedValuePair(sOneCommentsJson, "updatedAt", 1)
            sgCommentLikeCount(igCommentCount) = s_GetValueForQuotedNameUnquotedValuePair(sOneCommentsJson, "likeCount", 1)
            sgCommentVewerRating(igCommentCount) = s_GetValueForQuotedNameQuotedValuePair(sOneCommentsJson, "viewerRating", 1)
            sgCommentID(igCommentCount) = s_GetValueForQuotedNameQuotedValuePair(sOneCommentsJson, "id", 1)
            sgCommentAuthorName(igCommentCount) = s_GetValueForQuotedNameQuotedValuePair(sOneCommentsJson, "authorDisplayName", 1)
            sgCommentAuthorURI(igCommentCount) = s_GetValueForQuotedNameQuotedValuePair(sOneCommentsJson, "authorChannelUrl", 1)
            sgCommentCanReply(igCommentCount) = s_GetValueForQuotedNameUnquotedValuePair(sOneCommentsJson, "canReply", 1)
            sgCommentTotalReplyCount(igCommentCount) = s_GetValueForQuotedNameUnquotedValuePair(sOneCommentsJson, "totalReplyCount", 1)
            sgCommentisPublic(igCommentCount) = s_GetValueForQuotedNameUnquotedValuePair(sOneCommentsJson, "isPublic", 1).Trim
            ' A dot after the first character marks a reply: an ID abc.def is a reply, and
            ' ReadCommentNetwork later treats abc as the ID of the comment replied to.
            If sgCommentID(igCommentCount).IndexOf(".") > 0 Then
                igCommentIsReply(igCommentCount) = 1
            Else
                igCommentIsReply(igCommentCount) = 0
            End If
            ' Only the comment text is read after escaped quotes become apostrophes, so quotes
            ' inside a comment do not cut it short.
            If sOneCommentsJson.IndexOf("\""") >= 0 Then sOneCommentsJson = sOneCommentsJson.Replace("\""", "'")
            sgCommentTextDisplay(igCommentCount) = s_GetValueForQuotedNameQuotedValuePair(sOneCommentsJson, "textDisplay", 1)
            ' ALTERING COMMENT TEXT FOR PAJEK FILES BUT NOT .CSV FILES
            CleanCommentText(sgCommentTextDisplay(igCommentCount))
        Loop

    End Sub
    ''' <summary>
    ''' Removes JSON escape text left in a comment, in place: the byte order mark escape is deleted
    ''' and the newline escape becomes two spaces, so each comment stays on one line of a
    ''' tab-separated file.
    ''' </summary>
    Public Sub CleanCommentText(ByRef sYouTubeComment As String)
        ' This removes the BOM which might get into YouTube comments and delimiters which might mess up file formats
        ' Little awkward as also called from corrections in mutual links code
        If sYouTubeComment Is Nothing OrElse sYouTubeComment = "" Then Exit Sub
        ' In Visual Basic this literal is the six characters of the JSON escape, not the mark
        ' itself, so replacing that literal removes it wherever it appears.
        Dim iPtr As Integer = sYouTubeComment.LastIndexOf("\ufeff") 'Byte Order Mark marker - found in some comments (no idea why)
        If iPtr > 0 Then sYouTubeComment = sYouTubeComment.Replace("\ufeff", "") 'remove it if it shows up (Ticktok data)
        ' Like the check above, this looks for the two-character backslash-n text, not a real line
        ' break.
        iPtr = sYouTubeComment.LastIndexOf("\n")
        If iPtr > 0 Then sYouTubeComment = sYouTubeComment.Replace("\n", "  ") 'replace new lines with double spaces as some comments have them but new lines make more problems than they solve
    End Sub
    ''' <summary>
    ''' Reads a saved comment file and writes a Pajek reply network per video, plus one for all
    ''' comments together, returning the first per-video file that exists afterwards or an empty
    ''' string. Videos are cut into runs of consecutive comments with the same video ID, in the
    ''' order comments were first read, so a video whose rows are not contiguous gives more than one
    ''' file.
    ''' </summary>
    Public Function s_MakeReplyNetworksFromComments(ByRef sYT3CommentFile As String, ByRef iNetworkExistCount As Integer) As String
        'returns first file name by multiple comments per video is used
        Dim iCommentMaxCount As Integer = 20000

        ' Initial capacity 20000; ReadCommentNetwork doubles these arrays as needed, which is why
        ' they are passed ByRef.
        Dim sCommentID((iCommentMaxCount)) As String
        Dim dCommentDate((iCommentMaxCount)) As Date

        Dim sCommentVideoID((iCommentMaxCount)) As String
        Dim bIsReply((iCommentMaxCount)) As Boolean
        Dim iCommentIDLessPtr((iCommentMaxCount)) As Integer
        Dim iCommentIDMorePtr((iCommentMaxCount)) As Integer
        Dim sCommentText((iCommentMaxCount)) As String
        Dim iCommentAuthor((iCommentMaxCount)) As Integer
        Dim iCommentLikes((iCommentMaxCount)) As Integer
        Dim iCommentIsReplyToComment((iCommentMaxCount)) As Integer

        Dim sAuthorUsername((iCommentMaxCount)) As String
        Dim sAuthorDisplayName((iCommentMaxCount)) As String
        Dim iAuthorUsernameLessPtr((iCommentMaxCount)) As Integer
        Dim iAuthorUsernameMorePtr((iCommentMaxCount)) As Integer
        Dim iAuthorComments((iCommentMaxCount)) As Integer
        Dim iAuthorCount As Integer
        Dim iCommentCount As Integer

        Dim sCommentSingleFile As String = ""

        ReadCommentNetwork(sYT3CommentFile, sAuthorUsername, sAuthorDisplayName, iAuthorUsernameLessPtr, iAuthorUsernameMorePtr, iAuthorComments, iAuthorCount, sCommentID, dCommentDate, sCommentVideoID, bIsReply, iCommentIDLessPtr, iCommentIDMorePtr, sCommentText, iCommentAuthor, iCommentLikes, iCommentIsReplyToComment, iCommentCount)
        Dim sAidNet As String
        Dim iCount As Integer
        Dim iPrevVideoPos As Integer = 1
        Dim iVideoPos As Integer
        ' Each time the video ID changes, the run from iPrevVideoPos to iCount - 1 is written, and
        ' iVideoPos numbers the files 1, 2, 3 in order.
        For iCount = 2 To iCommentCount
            If sCommentVideoID(iPrevVideoPos) <> sCommentVideoID(iCount) Then
                iVideoPos = iVideoPos + 1
                ' The name is the input path without its extension, the run number, a space, the
                ' video ID and Replies.net.
                sAidNet = s_ChopFileNameExtension(sYT3CommentFile) & iVideoPos & " " & sCommentVideoID(iPrevVideoPos) & " Replies.net"
                MakePajekCommentNetwork(sAuthorUsername, sAuthorDisplayName, iAuthorUsernameLessPtr, iAuthorUsernameMorePtr, iAuthorComments, iAuthorCount, sCommentID, dCommentDate, sCommentVideoID, bIsReply, iCommentIDLessPtr, iCommentIDMorePtr, sCommentText, iCommentAuthor, iCommentLikes, iCommentIsReplyToComment, iCommentCount, iPrevVideoPos, iCount - 1, sAidNet)
                If sCommentSingleFile = "" AndAlso File.Exists(sAidNet) Then
                    sCommentSingleFile = sAidNet 'return the first one that works
                End If
                iPrevVideoPos = iCount
            End If
        Next
        ' After the loop iCount is iCommentCount + 1, so iCount - 1 closes the final run at the
        ' last comment; with no comments the range is emptied once MakePajekCommentNetwork caps
        ' iLast.
        iVideoPos = iVideoPos + 1
        sAidNet = s_ChopFileNameExtension(sYT3CommentFile) & iVideoPos & " " & sCommentVideoID(iPrevVideoPos) & " Replies.net"
        MakePajekCommentNetwork(sAuthorUsername, sAuthorDisplayName, iAuthorUsernameLessPtr, iAuthorUsernameMorePtr, iAuthorComments, iAuthorCount, sCommentID, dCommentDate, sCommentVideoID, bIsReply, iCommentIDLessPtr, iCommentIDMorePtr, sCommentText, iCommentAuthor, iCommentLikes, iCommentIsReplyToComment, iCommentCount, iPrevVideoPos, iCount - 1, sAidNet)
        If sCommentSingleFile = "" AndAlso File.Exists(sAidNet) Then sCommentSingleFile = sAidNet 'return the first one that works
        Try
            ' The all-videos network reuses the same arrays over the range 1 to the last comment;
            ' any exception there is reported and the per-video result is still returned.
            MakePajekCommentNetwork(sAuthorUsername, sAuthorDisplayName, iAuthorUsernameLessPtr, iAuthorUsernameMorePtr, iAuthorComments, iAuthorCount, sCommentID, dCommentDate, sCommentVideoID, bIsReply, iCommentIDLessPtr, iCommentIDMorePtr, sCommentText, iCommentAuthor, iCommentLikes, iCommentIsReplyToComment, iCommentCount, 1, iCount - 1, s_ChopFileNameExtension(sYT3CommentFile) & "_AllVideos_Replies.net")
        Catch ex As Exception
            MsgBox("Could not make single network with all comments - network too big.")
        End Try
        Return sCommentSingleFile
    End Function

    ''' <summary>
    ''' Writes the reply network of comments iFirst to iLast as a Pajek file: one vertex per author of
    ''' those comments (labelled with the display name) and an arc from each replier to the author of
    ''' the comment replied to, weighted by the number of such replies. No file is written when the
    ''' comments hold no replies to known comments.
    ''' </summary>
    Private Sub MakePajekCommentNetwork(ByRef sAuthorUsername As String(), ByRef sAuthorDisplayName As String(), ByRef iAuthorUsernameLessPtr As Integer(), ByRef iAuthorUsernameMorePtr As Integer(), ByRef iAuthorComments As Integer(), ByVal iAuthorCount As Integer, ByRef sCommentID As String(), ByRef dCommentDate As Date(), ByRef sCommentVideoID As String(), ByRef bIsReply As Boolean(), ByRef iCommentIDLessPtr As Integer(), ByRef iCommentIDMorePtr As Integer(), ByRef sCommentText As String(), ByRef iCommentAuthor As Integer(), ByRef iCommentLikes As Integer(), ByRef iCommentIsReplyToComment As Integer(), ByVal iCommentCount As Integer, ByVal iFirst As Integer, ByVal iLast As Integer, ByRef sNetFile As String)
        ' Vertex number per author index, 0 until that author first appears in a reply pair;
        ' vertices are numbered 1, 2, 3 in order of first appearance.
        Dim iVertex(iAuthorCount) As Integer
        ' Labels are added in vertex order, so vertex n has its label at list index n - 1.
        Dim sVertexLabel As New List(Of String)
        Dim dArcs As New SortedDictionary(Of Long, Integer)
        Dim i As Integer

        ' Capping iLast at the comment count keeps the range inside the filled part of the arrays.
        If iLast > iCommentCount Then iLast = iCommentCount
        For i = iFirst To iLast
            ' Only replies whose parent was found in the file produce an arc; a reply with an
            ' unresolved parent adds neither an arc nor vertices.
            If bIsReply(i) AndAlso iCommentIsReplyToComment(i) > 0 Then
                ' Both the replier and the author replied to get a vertex, the replier first.
                For Each iAuthor As Integer In New Integer() {iCommentAuthor(i), iCommentAuthor(iCommentIsReplyToComment(i))}
                    If iVertex(iAuthor) = 0 Then
                        sVertexLabel.Add(sAuthorDisplayName(iAuthor))
                        iVertex(iAuthor) = sVertexLabel.Count
                    End If
                Next
                ' Packs source and target vertex into one key: vertex 3 replying to vertex 7 gives
                ' 3000007, so the sorted dictionary orders arcs by source then target and repeated
                ' pairs share a key. This holds while vertex numbers stay below 1,000,000.
                Dim lArc As Long = CLng(iVertex(iCommentAuthor(i))) * 1000000 + iVertex(iCommentAuthor(iCommentIsReplyToComment(i)))
                ' Repeated replies between the same pair raise the weight instead of adding arcs;
                ' a reply to one's own comment gives a loop.
                If dArcs.ContainsKey(lArc) Then dArcs(lArc) += 1 Else dArcs(lArc) = 1
            End If
        Next
        If dArcs.Count = 0 Then Exit Sub

        ' The file is created only when there is at least one arc, so a video with no resolvable
        ' replies leaves no file, which the File.Exists checks in s_MakeReplyNetworksFromComments
        ' rely on.
        Dim sw As New StreamWriter(sNetFile, False)
        ' Str puts a leading space before a non-negative number, so this gives *Vertices 5, and an
        ' arc line such as " 3 7 2" is spaced by Str alone.
        sw.WriteLine("*Vertices" & Str(sVertexLabel.Count))
        For i = 1 To sVertexLabel.Count
            ' Double quotes inside a display name become apostrophes so the quoted label stays
            ' intact.
            sw.WriteLine(Str(i) & " " & Chr(34) & sVertexLabel(i - 1).Replace(Chr(34), "'") & Chr(34))
        Next
        sw.WriteLine("*Arcs")
        For Each kvArc As KeyValuePair(Of Long, Integer) In dArcs
            ' Integer division and Mod unpack the key: 3000007 gives source 3 and target 7,
            ' followed by the weight.
            sw.WriteLine(Str(kvArc.Key \ 1000000) & Str(kvArc.Key Mod 1000000) & Str(kvArc.Value))
        Next
        sw.Close()
    End Sub

    ''' <summary>
    ''' Reads a comment file written by PrintAllVideoCommentsToCommentFile into the caller's arrays,
    ''' indexing comments and authors through tries, then links each reply read in this call to its
    ''' parent comment. New entries follow any already counted in the arrays.
    ''' </summary>
    Private Sub ReadCommentNetwork(ByRef sYT3CommentFile As String, ByRef sAuthorUsername As String(), ByRef sAuthorDisplayName As String(), ByRef iAuthorUsernameLessPtr As Integer(), ByRef iAuthorUsernameMorePtr As Integer(), ByRef iAuthorComments As Integer(), ByRef iAuthorCount As Integer, ByRef sCommentID As String(), ByRef dCommentDate As Date(), ByRef sCommentVideoID As String(), ByRef bIsReply As Boolean(), ByRef iCommentIDLessPtr As Integer(), ByRef iCommentIDMorePtr As Integer(), ByRef sCommentText As String(), ByRef iCommentAuthor As Integer(), ByRef iCommentLikes As Integer(), ByRef iCommentIsReplyToComment As Integer(), ByRef iCommentCount As Integer)
        ' Default 0-based columns for a file without extra leading cells: video 0, comment ID 1,
        ' date 2, text 4, author name 5, author URL 6, likes 10, reply flag 12.
        Dim iCommentVideoCol As Integer = 0
        Dim iAuthorCol As Integer = 6
        Dim iCommentIDCol As Integer = 1
        Dim iCommentTextCol As Integer = 4
        Dim iAuthorNameCol As Integer = 5
        Dim iLikeCol As Integer = 10
        Dim iIsReplyCol As Integer = 12
        Dim iCommentDateCol As Integer = 2
        Dim sRow As String
        Dim saRow() As String
        Dim iCommentID As Integer
        Dim iAuthorID As Integer
        Dim iSlashPos As Integer
        Dim iCommentCountPrev As Integer
        Dim i As Integer

        iCommentCountPrev = iCommentCount
        Dim sr As New StreamReader(sYT3CommentFile)
        sRow = sr.ReadLine
        If Not sRow Is Nothing Then

            saRow = sRow.Split(vbTab)
            ' A first line of at least 16 cells with VideoID third means two extra leading cells,
            ' so every index moves up by 2. The first line is treated as a header and skipped
            ' either way.
            If UBound(saRow) >= 15 Then
                If saRow(2) = "VideoID" Then  'just use the header - all thus info should be in the same columns whether is old likes include or new likes.include, rather than use the coding to look up column numbers here
                    iCommentVideoCol = iCommentVideoCol + 2
                    iAuthorCol = iAuthorCol + 2
                    iCommentIDCol = iCommentIDCol + 2
                    iCommentTextCol = iCommentTextCol + 2
                    iAuthorNameCol = iAuthorNameCol + 2
                    iLikeCol = iLikeCol + 2
                    iIsReplyCol = iIsReplyCol + 2
                    iCommentDateCol = iCommentDateCol + 2
                End If
            End If
            sRow = sr.ReadLine
        End If
        Do While sRow IsNot Nothing
            saRow = sRow.Split(vbTab)
            ' Rows too short to reach the reply flag are skipped.
            If UBound(saRow) >= iIsReplyCol Then
                ' Grow before inserting so the trie has a free slot: with a bound of 20000 and
                ' 20000 comments stored, the arrays become 40000.
                If iCommentCount >= UBound(sCommentID) Then
                    Dim iNewCommentMax As Integer = UBound(sCommentID) * 2
                    ReDim Preserve sCommentID(iNewCommentMax)
                    ReDim Preserve dCommentDate(iNewCommentMax)
                    ReDim Preserve sCommentVideoID(iNewCommentMax)
                    ReDim Preserve bIsReply(iNewCommentMax)
                    ReDim Preserve iCommentIDLessPtr(iNewCommentMax)
                    ReDim Preserve iCommentIDMorePtr(iNewCommentMax)
                    ReDim Preserve sCommentText(iNewCommentMax)
                    ReDim Preserve iCommentAuthor(iNewCommentMax)
                    ReDim Preserve iCommentLikes(iNewCommentMax)
                    ReDim Preserve iCommentIsReplyToComment(iNewCommentMax)
                End If
                If iAuthorCount >= UBound(sAuthorUsername) Then
                    Dim iNewAuthorMax As Integer = UBound(sAuthorUsername) * 2
                    ReDim Preserve sAuthorUsername(iNewAuthorMax)
                    ReDim Preserve sAuthorDisplayName(iNewAuthorMax)
                    ReDim Preserve iAuthorUsernameLessPtr(iNewAuthorMax)
                    ReDim Preserve iAuthorUsernameMorePtr(iNewAuthorMax)
                    ReDim Preserve iAuthorComments(iNewAuthorMax)
                End If
                ' A repeated comment ID returns its existing position, so its fields are
                ' overwritten rather than duplicated.
                iCommentID = i_GetTriePositionForString(saRow(iCommentIDCol), sCommentID, iCommentIDLessPtr, iCommentIDMorePtr, iCommentCount, False)
                sCommentVideoID(iCommentID) = saRow(iCommentVideoCol)
                sCommentText(iCommentID) = saRow(iCommentTextCol)
                If saRow(iIsReplyCol) = "1" Then
                    bIsReply(iCommentID) = True
                Else
                    bIsReply(iCommentID) = False
                End If
                Try
                    ' Val gives 0 for non-numeric text; the catch covers a value too large for an
                    ' Integer.
                    iCommentLikes(iCommentID) = Val(saRow(iLikeCol))
                Catch ex As Exception
                    iCommentLikes(iCommentID) = 0
                End Try
                Try
                    dCommentDate(iCommentID) = Date.Parse(s_StandardiseTwitterDate(saRow(iCommentDateCol)))
                Catch ex As Exception
                    ' An unreadable date falls back to the current time.
                    dCommentDate(iCommentID) = Now
                End Try
                ' The author URL is cut to the text after its last slash and that becomes the
                ' author key; display names are stored separately and the last one read for an
                ' author wins.
                iSlashPos = saRow(iAuthorCol).LastIndexOf("/")
                If iSlashPos > 0 Then saRow(iAuthorCol) = saRow(iAuthorCol).Substring(iSlashPos + 1)
                iAuthorID = i_GetTriePositionForString(saRow(iAuthorCol), sAuthorUsername, iAuthorUsernameLessPtr, iAuthorUsernameMorePtr, iAuthorCount, False)
                iCommentAuthor(iCommentID) = iAuthorID
                ' Counts every row for the author, including rows that repeat an earlier comment
                ' ID.
                iAuthorComments(iAuthorID) += 1 'NB repeated posts
                sAuthorDisplayName(iAuthorID) = saRow(iAuthorNameCol)
                'new code to gather comment reply threads
                iCommentIsReplyToComment(iCommentID) = 0
            End If
            sRow = sr.ReadLine
        Loop
        sr.Close()
        ' Parents are resolved only after the whole file is in, so a reply listed before its
        ' parent still links. MakePajekCommentNetwork uses the link only when it is above 0.
        For i = iCommentCountPrev + 1 To iCommentCount
            If bIsReply(i) AndAlso sCommentID(i).IndexOf(".") > 0 Then
                Dim saSTemp() As String = sCommentID(i).Split(".")
                iCommentIsReplyToComment(i) = i_GetTriePositionForString(saSTemp(0), sCommentID, iCommentIDLessPtr, iCommentIDMorePtr, iCommentCount, True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks an ID against one video's row of a circular buffer of iMaxComments recent IDs. Slots
    ''' are checked from the one after iNewestComment round to iNewestComment itself; with 5 slots
    ''' and newest 3 the order is 4, 0, 1, 2, 3. A hit returns False; a miss advances iNewestComment
    ''' by one, wrapping to 0, and returns True.
    ''' </summary>
    Private Function b_AddCommentToListIfNotKnown(ByRef sCommentID As String, ByRef sCommentIDs(,) As String, iVideo As Integer, iMaxComments As Integer, ByRef iNewestComment As Integer) As Boolean
        Dim iPos As Integer
        For iPos = 1 To iMaxComments
            If sCommentID = sCommentIDs(iVideo, (iNewestComment + iPos) Mod iMaxComments) Then Return False
        Next
        iNewestComment = (iNewestComment + 1) Mod iMaxComments
        Return True
    End Function
    ''' <summary>
    ''' Replaces the author URL column of comment files with the search query that found each
    ''' comment's video. A trie of video IDs from the video information file maps each ID to its
    ''' query, then each comment file is renamed to .bak and rewritten under its original name. All
    ''' column arguments are 1-based on entry.
    ''' </summary>
    Public Sub YouTubeConvertCommentIDsToQueryNames(ByRef sCommentFileList() As String, iCommentVideoIDCol As Integer, iCommentAuthorURICol As Integer, ByRef sVidInfoFile As String, iVideoInfoQueryCol As Integer, iVideoInfoVideoIDCol As Integer)
        Dim iCommentIDMorePtr() As Integer
        Dim iCommentIDLessPtr() As Integer

        Dim sRow As String
        Dim iCommentPos As Integer
        Dim iVideoInfoLineCount As Integer
        Dim saRow() As String
        Dim iCount As Integer
        Dim sTemp As String

        iCommentVideoIDCol = iCommentVideoIDCol - 1
        iCommentAuthorURICol = iCommentAuthorURICol - 1
        iVideoInfoQueryCol = iVideoInfoQueryCol - 1
        iVideoInfoVideoIDCol = iVideoInfoVideoIDCol - 1

        Dim iMaxCommentCol As Integer = Math.Max(iCommentVideoIDCol, iCommentAuthorURICol)
        Dim iMaxVidInfoCol As Integer = Math.Max(iVideoInfoQueryCol, iVideoInfoVideoIDCol)

        Dim sw As StreamWriter

        iVideoInfoLineCount = i_CountLinesInFile(sVidInfoFile, False)
        ' Sized by the line count of the info file, which leaves room for every data row at
        ' positions from 1; a repeated video ID keeps one slot and the last query read for it.
        Dim sCommentVideoID((iVideoInfoLineCount)) As String
        Dim sCommentQuery((iVideoInfoLineCount)) As String
        ReDim iCommentIDLessPtr(iVideoInfoLineCount)
        ReDim iCommentIDMorePtr(iVideoInfoLineCount)

        Dim iNewestCommentVideo As Integer
        Dim srIn As New StreamReader(sVidInfoFile)
        sRow = srIn.ReadLine
        ' Skips the info file's heading line.
        If sRow IsNot Nothing Then sRow = srIn.ReadLine
        Do While sRow IsNot Nothing
            saRow = sRow.Split(vbTab)
            If UBound(saRow) >= iMaxVidInfoCol Then

                iCommentPos = i_GetTriePositionForString(saRow(iVideoInfoVideoIDCol), sCommentVideoID, iCommentIDLessPtr, iCommentIDMorePtr, iNewestCommentVideo, False)
                ' Double quotes are removed from the query before it is put into comment rows.
                sCommentQuery(iCommentPos) = saRow(iVideoInfoQueryCol).Replace("""", "")
            End If
            sRow = srIn.ReadLine
        Loop
        srIn.Close()
        Application.DoEvents()

        For iCount = 0 To UBound(sCommentFileList)
            sTemp = s_ChopFileNameExtension(sCommentFileList(iCount)) & ".bak"
            ' File.Move throws if a file with the .bak name already exists.
            File.Move(sCommentFileList(iCount), sTemp)  ' inputting a .bak and outputting to same file name as source below
            Application.DoEvents()

            srIn = New StreamReader(sTemp)
            sw = New StreamWriter(sCommentFileList(iCount))
            sRow = srIn.ReadLine
            If sRow IsNot Nothing Then
                sw.WriteLine(sRow)
                sRow = srIn.ReadLine
            End If
            Do While sRow IsNot Nothing

                saRow = sRow.Split(vbTab)
                ' Rows with too few cells for both comment columns are not written at all; rows
                ' whose video is not in the info file are copied unchanged.
                If UBound(saRow) >= iMaxCommentCol Then
                    iCommentPos = i_GetTriePositionForString(saRow(iCommentVideoIDCol), sCommentVideoID, iCommentIDLessPtr, iCommentIDMorePtr, iNewestCommentVideo, True)
                    If iCommentPos > 0 Then
                        saRow(iCommentAuthorURICol) = sCommentQuery(iCommentPos)
                        SaveArrayToFile(saRow, sw)
                    Else
                        sw.WriteLine(sRow)
                    End If
                End If
                sRow = srIn.ReadLine
            Loop
            srIn.Close()
            sw.Close()
            Application.DoEvents()
        Next


    End Sub
    ''' <summary>
    ''' Splits search results into rows whose query words all appear in the title, and rows whose
    ''' words appear in the title or else the description. Words are compared through a per-row word
    ''' trie after minus words and phrases are removed from the query. A bar-separated query is met
    ''' when its first part, or any later part, has all its words present. With the file from
    ''' SearchForYouTubeVideos the 1-based query, title and description columns are 1, 6 and 7.
    ''' </summary>
    Public Sub SplitYouTubeVideoSearchResultsFileByMatchType(ByRef sVideoSearchResultsFile As String, iQueryCol As Integer, iTitleCol As Integer, iDescriptionCol As Integer, ByRef sTitleFile As String, ByRef sTitleAndDescriptionFile As String)

        iQueryCol = iQueryCol - 1
        iTitleCol = iTitleCol - 1
        iDescriptionCol = iDescriptionCol - 1


        Dim sr As New StreamReader(sVideoSearchResultsFile)

        Dim sRow As String = sr.ReadLine
        If sRow Is Nothing Then
            sr.Close()
            Exit Sub
        End If
        ' Both outputs get the header; each title match goes to both files, so the second file is
        ' a superset of the first.
        Dim swTitle As New StreamWriter(sTitleFile)
        Dim swTitleAndDescription As New StreamWriter(sTitleAndDescriptionFile)
        swTitle.WriteLine(sRow)
        swTitleAndDescription.WriteLine(sRow)

        Dim saRow() As String
        Dim sPrevQueryString As String
        Dim sTitleStrings() As String
        Dim iTitleWordsLessPtr() As Integer
        Dim iTitleWordsMorePtr() As Integer
        Dim iTitleWordsCount As Integer
        Dim sDescriptionStrings() As String
        Dim iDescriptionWordsLessPtr() As Integer
        Dim iDescriptionWordsMorePtr() As Integer
        Dim iDescriptionWordsCount As Integer
        Dim sQueryWords() As String

        Dim bAllWordsFound As Boolean
        Dim iWordCount As Integer
        Dim iMinusCount As Integer
        Dim iWordCount2 As Integer
        Dim sQueryWords2() As String
        Dim sPhrases() As String

        sRow = sr.ReadLine
        Do While sRow IsNot Nothing
            If sRow <> "" Then
                saRow = sRow.Split(vbTab)
                If UBound(saRow) >= iDescriptionCol Then


                    ' A bar count of 0 means a single query; otherwise the parts are tried in
                    ' turn.
                    iMinusCount = i_CountMatchingCharsInString(saRow(iQueryCol), "|")
                    If iMinusCount = 0 Then
                        ' Query words are rebuilt only when the query differs from the previous
                        ' row's, which saves work when rows from one query are adjacent.
                        If sPrevQueryString <> saRow(iQueryCol) Then
                            sPrevQueryString = saRow(iQueryCol)
                            RemoveMinusWordsAndPhrases(saRow(iQueryCol))
                            ConvertTextToWordArray(saRow(iQueryCol), True, sQueryWords)
                        End If
                        ' The title trie is rebuilt for every row.
                        ConvertTextToWordTrie(saRow(iTitleCol), True, sTitleStrings, iTitleWordsLessPtr, iTitleWordsMorePtr, iTitleWordsCount)
                        bAllWordsFound = True
                        For iWordCount = 0 To UBound(sQueryWords)
                            ' A position below 1 means the word is not in the title; one missing
                            ' word fails the whole query.
                            If i_GetTriePositionForString(sQueryWords(iWordCount), sTitleStrings, iTitleWordsLessPtr, iTitleWordsMorePtr, iTitleWordsCount, True) < 1 Then
                                bAllWordsFound = False
                                Exit For
                            End If
                        Next
                        If bAllWordsFound Then
                            swTitle.WriteLine(sRow)
                            swTitleAndDescription.WriteLine(sRow)
                        Else
                            ' The description is checked only when the title fails.
                            ConvertTextToWordTrie(saRow(iDescriptionCol), True, sDescriptionStrings, iDescriptionWordsLessPtr, iDescriptionWordsMorePtr, iDescriptionWordsCount)
                            bAllWordsFound = True
                            For iWordCount = 0 To UBound(sQueryWords)
                                If i_GetTriePositionForString(sQueryWords(iWordCount), sDescriptionStrings, iDescriptionWordsLessPtr, iDescriptionWordsMorePtr, iDescriptionWordsCount, True) < 1 Then
                                    bAllWordsFound = False
                                    Exit For
                                End If
                            Next
                            If bAllWordsFound Then swTitleAndDescription.WriteLine(sRow)
                        End If
                    Else
                        If sPrevQueryString <> saRow(iQueryCol) Then
                            ' sPhrases and sQueryWords are cached together with sPrevQueryString;
                            ' the first part's words are tried before any other part.
                            sPhrases = saRow(iQueryCol).Split("|")
                            sPrevQueryString = saRow(iQueryCol)
                            RemoveMinusWordsAndPhrases(sPhrases(0))
                            ConvertTextToWordArray(sPhrases(0), True, sQueryWords)
                        End If
                        ConvertTextToWordTrie(saRow(iTitleCol), True, sTitleStrings, iTitleWordsLessPtr, iTitleWordsMorePtr, iTitleWordsCount)
                        bAllWordsFound = True
                        For iWordCount = 0 To UBound(sQueryWords)
                            If i_GetTriePositionForString(sQueryWords(iWordCount), sTitleStrings, iTitleWordsLessPtr, iTitleWordsMorePtr, iTitleWordsCount, True) < 1 Then
                                bAllWordsFound = False
                                Exit For
                            End If
                        Next
                        If bAllWordsFound = False Then
                            ' Each later part is tried as a complete alternative, and the first
                            ' whose words are all present settles the match: for a|b c, a title
                            ' holding b and c matches through the second part even without a.
                            For iMinusCount = 1 To UBound(sPhrases)
                                bAllWordsFound = True
                                RemoveMinusWordsAndPhrases(sPhrases(iMinusCount))
                                ConvertTextToWordArray(sPhrases(iMinusCount), True, sQueryWords2)
                                For iWordCount2 = 0 To UBound(sQueryWords2)
                                    If i_GetTriePositionForString(sQueryWords2(iWordCount2), sTitleStrings, iTitleWordsLessPtr, iTitleWordsMorePtr, iTitleWordsCount, True) < 1 Then
                                        bAllWordsFound = False
                                        Exit For
                                    End If
                                Next
                                If bAllWordsFound Then Exit For
                            Next
                        End If

                        If bAllWordsFound Then
                            swTitle.WriteLine(sRow)
                            swTitleAndDescription.WriteLine(sRow)
                        Else
                            ' The description check repeats the same order: first part, then the
                            ' alternatives.
                            ConvertTextToWordTrie(saRow(iDescriptionCol), True, sDescriptionStrings, iDescriptionWordsLessPtr, iDescriptionWordsMorePtr, iDescriptionWordsCount)
                            bAllWordsFound = True
                            For iWordCount = 0 To UBound(sQueryWords)
                                If i_GetTriePositionForString(sQueryWords(iWordCount), sDescriptionStrings, iDescriptionWordsLessPtr, iDescriptionWordsMorePtr, iDescriptionWordsCount, True) < 1 Then
                                    bAllWordsFound = False
                                    Exit For
                                End If
                            Next
                            If bAllWordsFound = False Then
                                For iMinusCount = 1 To UBound(sPhrases)
                                    bAllWordsFound = True
                                    RemoveMinusWordsAndPhrases(sPhrases(iMinusCount))
                                    ConvertTextToWordArray(sPhrases(iMinusCount), True, sQueryWords2)
                                    For iWordCount2 = 0 To UBound(sQueryWords2)
                                        If i_GetTriePositionForString(sQueryWords2(iWordCount2), sDescriptionStrings, iDescriptionWordsLessPtr, iDescriptionWordsMorePtr, iDescriptionWordsCount, True) < 1 Then
                                            bAllWordsFound = False
                                            Exit For
                                        End If
                                    Next
                                    If bAllWordsFound Then Exit For
                                Next
                            End If

                            If bAllWordsFound Then swTitleAndDescription.WriteLine(sRow)

                        End If
                    End If
                End If
            End If
            sRow = sr.ReadLine
        Loop
        sr.Close()
        swTitle.Close()
        swTitleAndDescription.Close()
    End Sub

    Private sgYouTubeV3ServerKeyNOTWORKING As String = "YOUR_SERVER_API_KEY"
    ''' <summary>
    ''' Key appended to each request URL built in this module; it starts empty and is replaced at
    ''' run time when the user enters a new key in s_GetYouTubePageWaitAndTryAgainIfCantGet.
    ''' </summary>
    Public sgYouTubeV3BrowserKey As String = ""
    Public sgYouTubeV3MikeDalritoBrowserKey As String = "YOUR_BROWSER_API_KEY_1"
    Public sgYouTubeV3MikeDalritoBrowserKeyInfo As String = "Home Main PC/Work"
    Public sgYouTubeV3MaDalritoTorvovikBrowserKey As String = "YOUR_BROWSER_API_KEY_2"
    Public sgYouTubeV3MaDalritoTorvovikBrowserKeyInfo As String = "Second main PC"
    Public sgYouTubeV3MivavioBrowserKey As String = "YOUR_BROWSER_API_KEY_3"
    Public sgYouTubeV3MivavioBrowserKeyInfo As String = "Laptop/any PC"


    ''' <summary>
    ''' Writes one row per video in trie order with its matching proportion, matching count, total
    ''' count and title; the header's last cell carries the video count and the caller's summary
    ''' text. The per-video arrays must first be filled by
    ''' CountCommentProportionsByYouTubeVideoInMatches, and sFilename is updated to the numbered
    ''' name actually used.
    ''' </summary>
    Public Sub SaveFileOfCommentMatchesPerVideo(ByRef sInfoOnOneLine As String, ByRef sFilename As String)

        sFilename = s_GetNextFreeNumberedFilename(sFilename)
        Dim sw As New StreamWriter(sFilename)
        sw.WriteLine("YouTube_Id" & vbTab & "Matching_Comments_Proportion" & vbTab & "Matching_Comments" & vbTab & "Comments" & vbTab & "Title" & vbTab & igYouTubeV3IdListCount & " videos," & sInfoOnOneLine)

        For iCount As Integer = 1 To igYouTubeV3IdListCount
            ' The proportion has six decimals, such as 0.250000, and &amp; in titles is turned
            ' back into &.
            sw.WriteLine(sgYouTubeV3IdList(iCount) & vbTab & Format(fgYouTubeV3IdMatchingCommentsProportion(iCount), "0.000000") & vbTab & igYouTubeV3IdMatchingComments(iCount) & vbTab & igYouTubeV3IdComments(iCount) & vbTab & sgYouTubeV3IdTitle(iCount).Replace("&amp;", "&"))
        Next

        sw.Close()
    End Sub
    ''' <summary>
    ''' Counts matching comments per video, then divides by each video's total: 3 matches out of 12
    ''' comments give 0.25, and a video with no comments gets 0.
    ''' </summary>
    Public Sub CountCommentProportionsByYouTubeVideoInMatches(ByRef iItemIdList() As Integer, iItemIdCount As Integer, ByRef frmSearchMain As frmSearch)
        CountCommentsPerYouTubeVideoInMatches(iItemIdList, iItemIdCount, frmSearchMain)

        ' The proportion array is enlarged only when too small; it is not cleared, but every slot
        ' from 1 to the count is written below.
        If fgYouTubeV3IdMatchingCommentsProportion Is Nothing OrElse UBound(fgYouTubeV3IdMatchingCommentsProportion) < igYouTubeV3IdListCount + 1 Then
            ReDim fgYouTubeV3IdMatchingCommentsProportion(igYouTubeV3IdListCount + 1)
        End If
        Dim iCount As Integer
        For iCount = 1 To igYouTubeV3IdListCount
            If igYouTubeV3IdComments(iCount) > 0 Then
                fgYouTubeV3IdMatchingCommentsProportion(iCount) = (igYouTubeV3IdMatchingComments(iCount) / igYouTubeV3IdComments(iCount))
            Else
                fgYouTubeV3IdMatchingCommentsProportion(iCount) = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds or loads the per-video totals, then clears the matching counts and adds one for each
    ''' item in iItemIdList, positions 1 to iItemIdCount, whose text carries a video URL.
    ''' </summary>
    Public Sub CountCommentsPerYouTubeVideoInMatches(ByRef iItemIdList() As Integer, iItemIdCount As Integer, ByRef frmSearchMain As frmSearch)
        'NOtice: search version of igYouTubeV3IdListCount.

        CountCommentsPerYouTubeVideoAndBuildArrays(frmSearchMain)
        ' ReDim without Preserve zeroes every count before recounting.
        ReDim igYouTubeV3IdMatchingComments(igYouTubeV3IdListMax)
        Dim iPos As Integer
        'counts number of comments per video thats are in matches. Doesn't save output to file yet
        Dim sTitle As String
        Dim sURL As String
        Dim iVideoPos As Integer
        For iPos = 1 To iItemIdCount
            Dim iIdItem As Integer = iItemIdList(iPos)
            ' Progress is shown when the item ID, not the loop position, is a multiple of 100.
            If iIdItem Mod 100 = 0 Then LookBusyAgain("Counting matches per video", frmSearchMain, iIdItem, iItemIdCount)

            GetYouTubeVideoTitleAndURLFromItemId(iIdItem, sTitle, sURL)
            If sURL <> "" Then
                iVideoPos = i_GetTriePositionForString(sURL, sgYouTubeV3IdList, igYouTubeV3IdListLessPtr, igYouTubeV3IdListMorePtr, igYouTubeV3IdListCount, False)
                igYouTubeV3IdMatchingComments(iVideoPos) += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the per-video comment totals, titles and the item-to-video map for the active
    ''' project; once the flag is set later calls return at once. When the cache file exists it is
    ''' loaded instead, so counts are not rebuilt while that file is present; otherwise each item
    ''' from 1 to igLastFeedItemIDUsed is read and the result saved to the cache.
    ''' </summary>
    Public Sub CountCommentsPerYouTubeVideoAndBuildArrays(ByRef frmSearchMain As frmSearch)
        If bgYouTubeVideoCommentsCounted Then Exit Sub
        'counts number of comments per video. Doesn't save output to file yet
        Dim sCommentNetworkSource As String = sgRSSDataFolder & sgActiveProject & "Comment-VideoConnections.txt"
        Dim sTitle As String
        Dim sURL As String
        Dim iVideoPos As Integer
        If File.Exists(sCommentNetworkSource) Then
            LoadCommentVideoConnectionsAndAssociatedVideos(sCommentNetworkSource) 'use this if exists, else calculate and save it
        Else
            InitialiseYouTubeV3IdList()
            ReDim igYouTubeV3IdComments(igYouTubeV3IdListMax)
            ReDim sgYouTubeV3IdTitle(igYouTubeV3IdListMax)
            ' Sized to the last item ID so an item ID can index it directly.
            ReDim igYouTubeCommentVideoID(igLastFeedItemIDUsed)

            For iCount As Integer = 1 To igLastFeedItemIDUsed
                GetYouTubeVideoTitleAndURLFromItemId(iCount, sTitle, sURL)
                If sURL <> "" Then
                    ' Growth here enlarges the count and title arrays along with the trie arrays,
                    ' keeping all five the same size.
                    If igYouTubeV3IdListCount = igYouTubeV3IdListMax Then
                        igYouTubeV3IdListMax *= 2
                        ReDim Preserve sgYouTubeV3IdList(igYouTubeV3IdListMax)
                        ReDim Preserve igYouTubeV3IdListLessPtr(igYouTubeV3IdListMax)
                        ReDim Preserve igYouTubeV3IdListMorePtr(igYouTubeV3IdListMax)
                        ReDim Preserve igYouTubeV3IdComments(igYouTubeV3IdListMax)
                        ReDim Preserve sgYouTubeV3IdTitle(igYouTubeV3IdListMax)
                    End If
                    iVideoPos = i_GetTriePositionForString(sURL, sgYouTubeV3IdList, igYouTubeV3IdListLessPtr, igYouTubeV3IdListMorePtr, igYouTubeV3IdListCount, False)
                    igYouTubeV3IdComments(iVideoPos) += 1
                    If iCount Mod 100 = 0 Then LookBusyAgain("Counting comments per video", frmSearchMain, iCount, igLastFeedItemIDUsed)
                    ' The first non-empty title seen for a video is kept.
                    If sTitle <> "" AndAlso sgYouTubeV3IdTitle(iVideoPos) = "" Then sgYouTubeV3IdTitle(iVideoPos) = sTitle
                    igYouTubeCommentVideoID(iCount) = iVideoPos
                End If
            Next
            bgYouTubeVideoCommentsCounted = True
            SaveCommentVideoConnectionsAndAssociatedVideos(sCommentNetworkSource)
        End If

    End Sub
    ''' <summary>
    ''' Saves the item-to-video map as a two-column file, then a companion _vids.txt listing each
    ''' video with its count and title; LoadCommentVideoConnectionsAndAssociatedVideos reads both
    ''' back.
    ''' </summary>
    Private Sub SaveCommentVideoConnectionsAndAssociatedVideos(ByRef sSaveFile As String)

        Dim sw As New StreamWriter(sSaveFile)
        sw.WriteLine("Comment_ID" & vbTab & "Video_ID")
        For iCount As Integer = 1 To igLastFeedItemIDUsed
            sw.WriteLine(iCount & vbTab & igYouTubeCommentVideoID(iCount))
        Next
        sw.Close()
        Application.DoEvents()

        sw = New StreamWriter(sSaveFile & "_vids.txt")
        sw.WriteLine("Video" & vbTab & "VideoIDPPos" & vbTab & "Video_Comments" & vbTab & "Video_Title")
        ' Rows are written in position order 1, 2, 3, so reinserting them in file order on load
        ' gives each video its old position and the saved map stays valid.
        For iCount As Integer = 1 To igYouTubeV3IdListCount
            sw.WriteLine(iCount & vbTab & sgYouTubeV3IdList(iCount) & vbTab & igYouTubeV3IdComments(iCount) & vbTab & sgYouTubeV3IdTitle(iCount))
        Next
        sw.Close()

    End Sub
    ''' <summary>
    ''' Restores the item-to-video map and the per-video arrays from the two cache files, skipping
    ''' each heading line.
    ''' </summary>
    Private Sub LoadCommentVideoConnectionsAndAssociatedVideos(ByRef sSaveFile As String)

        InitialiseYouTubeV3IdList()
        ReDim igYouTubeCommentVideoID(igLastFeedItemIDUsed)
        Dim sr As New StreamReader(sSaveFile)
        Dim sRow As String = sr.ReadLine
        If sRow IsNot Nothing Then sRow = sr.ReadLine
        Dim saRow() As String
        Do While sRow IsNot Nothing
            saRow = sRow.Split(vbTab)
            If UBound(saRow) >= 1 Then
                ' The first cell is the item ID used as the index and the second its video
                ' position; item IDs in the file must not exceed igLastFeedItemIDUsed, the array
                ' bound.
                igYouTubeCommentVideoID(Val(saRow(0))) = Val(saRow(1))
            End If
            sRow = sr.ReadLine
        Loop
        sr.Close()
        bgYouTubeVideoCommentsCounted = True

        ' then do the video part
        Dim iPos As Integer
        ' One more than the line count, so positions 1 up to the number of video rows fit.
        igYouTubeV3IdListMax = i_CountLinesInFile(sSaveFile & "_vids.txt", False) + 1
        Application.DoEvents()
        ReDim sgYouTubeV3IdList(igYouTubeV3IdListMax)
        ReDim igYouTubeV3IdListLessPtr(igYouTubeV3IdListMax)
        ReDim igYouTubeV3IdListMorePtr(igYouTubeV3IdListMax)
        ReDim igYouTubeV3IdComments(igYouTubeV3IdListMax)
        ReDim igYouTubeV3IdMatchingComments(igYouTubeV3IdListMax)
        ReDim fgYouTubeV3IdMatchingCommentsProportion(igYouTubeV3IdListMax)
        ReDim sgYouTubeV3IdTitle(igYouTubeV3IdListMax)
        ' The count restarts at 0 so reinsertion assigns positions 1, 2, 3 in file order.
        igYouTubeV3IdListCount = 0

        sr = New StreamReader(sSaveFile & "_vids.txt")
        sRow = sr.ReadLine
        If sRow IsNot Nothing Then sRow = sr.ReadLine
        Do While sRow IsNot Nothing
            saRow = sRow.Split(vbTab)
            If UBound(saRow) >= 3 Then
                iPos = i_GetTriePositionForString(saRow(1), sgYouTubeV3IdList, igYouTubeV3IdListLessPtr, igYouTubeV3IdListMorePtr, igYouTubeV3IdListCount, False)
                igYouTubeV3IdComments(iPos) = Val(saRow(2))
                sgYouTubeV3IdTitle(iPos) = saRow(3)
            End If
            sRow = sr.ReadLine
        Loop
        sr.Close()
        bgYouTubeVideoCommentsCounted = True
    End Sub
    ''' <summary>
    ''' Finds an item's day, reads the item from that day's plain-text time series file and extracts
    ''' the video URL and title from its text.
    ''' </summary>
    Public Sub GetYouTubeVideoTitleAndURLFromItemId(iItemID As Integer, ByRef sTitle As String, ByRef sURL As String)
        Dim iDay As Integer = i_DayOfItem(iItemID)
        Dim sTempFileName As String = sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iDay) & ".xml"
        Dim sItemText As String = s_GetFeedItem(sTempFileName, iItemID)
        GetYouTubeVideoTitleAndURLFromItemText(sItemText, sTitle, sURL)
    End Sub
    Public Sub GetYouTubeVideoTitleAndURLFromItemText(ByRef sItemText As String, ByRef sTitle As String, ByRef sURL As String)
        'unusually this info is in the last line so gets reversed when imported. Thus is in the first line

        '<!--Info https://www.youtube.com/watch?v=HXZyNZQex14 | Marvel Civil War The Avengers Teaser 2016 - Robert Downey Jr. Movie-->
        Dim iPtr As Integer = sItemText.IndexOf("<!--Info ")
        ' The marker must come after the first character of the text and the data source must be
        ' YouTube; otherwise both outputs end up empty.
        If iPtr > 0 AndAlso sgDataSource = "YouTube" Then
            ' 9 is the length of the marker text, so iPtr now points at the start of the URL.
            iPtr += 9
            Dim iEndCommentPtr As Integer = sItemText.IndexOf("-->", iPtr)
            Dim iBarPtr As Integer = sItemText.IndexOf("|", iPtr)
            ' A bar must lie between the marker and the comment end: <!--Info U | T--> gives URL U
            ' and title T, and an empty title falls back to the URL.
            If iEndCommentPtr > iBarPtr AndAlso iBarPtr > 0 Then
                sURL = sItemText.Substring(iPtr, iBarPtr - iPtr).Trim
                sTitle = sItemText.Substring(iBarPtr + 1, iEndCommentPtr - iBarPtr - 1).Trim
                If sTitle = "" Then sTitle = sURL
                Exit Sub
            End If
        End If
        sTitle = ""
        sURL = ""
    End Sub
End Module
