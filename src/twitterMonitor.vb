' Keeps a set of parallel module-level arrays that describe each monitored query URL: its URL,
' label, last ID, last fetch time and wait seconds. Entries sit at indices 1 to igTwitterURLCount,
' and the arrays are filled from text files. A file can be a username list that is resolved to
' IDs, or a list of queries and URLs with optional tab-separated fields. s_MakeTwitterQueryURL
' turns plain query text into full request URLs and asks the user once for a search language.
' SaveMonitoringURLs writes the arrays back in the five-field format that LoadURLsToMonitor reads.
' Separate routines collect tweets by status ID with rate-limit waits, pick the next URL that is
' due, and open the output and log files.
Partial Module twitterMonitor
    Public igTwitterMinMonitoringSecs As Integer = 5
    ''' <summary>
    ''' Every URL added by the loaders starts with this wait time.
    ''' </summary>
    Public igTwitterDefaultMonitoringSecs As Integer = 60
    Public igTwitterMaxMonitoringSecs As Integer = 3600
    ''' <summary>
    ''' Path of the last list file loaded; SaveMonitoringURLs writes here when it is given no file
    ''' name.
    ''' </summary>
    Private sgTwitterURLListFile As String
    ''' <summary>
    ''' Number of used slots. The loaders increment it before writing, so entries start at index 1
    ''' and slot 0 is left unused. When it is nonzero, loading another file appends instead of
    ''' replacing.
    ''' </summary>
    Private igTwitterURLCount As Integer
    ''' <summary>
    ''' These five arrays share one index, so entry i of each describes the same monitored URL, and
    ''' they are always resized together.
    ''' </summary>
    Private sgTwitterURL() As String
    Private sgTwitterURLLabel() As String
    Private iugTwitterURLLastID() As ULong
    Private dgTwitterURLLastFetch() As Date
    Private igTwitterURLLastWaitTimeSecs() As Integer
    ''' <summary>
    ''' Checked after each second of waiting in b_MonitorURLsUTF8_SetupDates; setting it False ends
    ''' that wait early.
    ''' </summary>
    Public bgTwitterKeepMonitoring As Boolean
    Public bgTwitterStopGettingNewQueries As Boolean
    Public bgRenameURLsWithSameNameButDifferentLabels As Boolean = False
    Public Const PERIOD_DAY = 1
    Public Const PERIOD_WEEK = 2
    Public Const PERIOD_MONTH = 3
    Public Const PERIOD_YEAR = 4
    Public Const PERIOD_ALL = 5
    Public Const PERIOD_FILE = 6
    Public Const PERIOD_NONE = 0
    Public Const PERIOD_MERGE_ALL_USER_TWEETS = 7

    Public Const Segmentation_None = 0
    Public Const Segmentation_Japanese = 1
    Public Const Segmentation_Chinese = 2


    Public igTweetsMaxInPilotMode As Integer = 1000

    ''' <summary>
    ''' Sets the arrays to a capacity based on the file's line count and returns that capacity
    ''' through iMaxURLs, so callers can pass it to RedimTwitterUrlArraysIfNecessary.
    ''' </summary>
    Private Sub InitialiseTwitterUrlArrays(ByRef sFilename As String, ByRef iMaxURLs As Integer)
        If igTwitterURLCount = 0 Then
            ' With N lines, ReDim(N) gives indices 0..N, which holds N 1-based entries.
            iMaxURLs = i_CountLinesInFile(sFilename, False)
            ReDim sgTwitterURL(iMaxURLs), iugTwitterURLLastID(iMaxURLs), sgTwitterURLLabel(iMaxURLs), dgTwitterURLLastFetch(iMaxURLs), igTwitterURLLastWaitTimeSecs(iMaxURLs)
        Else 'We can't just clear and reuse the array, as it started before
            ' Preserve keeps the entries already loaded; for example, 10 existing entries plus a
            ' 20-line file gives an upper bound of 31.
            iMaxURLs = igTwitterURLCount + i_CountLinesInFile(sFilename, False) + 1
            ReDim Preserve sgTwitterURL(iMaxURLs), iugTwitterURLLastID(iMaxURLs), sgTwitterURLLabel(iMaxURLs), dgTwitterURLLastFetch(iMaxURLs), igTwitterURLLastWaitTimeSecs(iMaxURLs)
        End If
    End Sub

    Private Sub RedimTwitterUrlArraysIfNecessary(ByRef iMaxURLs As Integer)
        ' Called right after the count is incremented. Doubling when the count reaches the upper
        ' bound leaves headroom; for example, a bound of 4 with a count of 4 grows to 8.
        If igTwitterURLCount >= iMaxURLs Then
            iMaxURLs = iMaxURLs * 2
            ReDim Preserve sgTwitterURL(iMaxURLs), iugTwitterURLLastID(iMaxURLs), sgTwitterURLLabel(iMaxURLs), dgTwitterURLLastFetch(iMaxURLs), igTwitterURLLastWaitTimeSecs(iMaxURLs)
        End If
    End Sub


    ''' <summary>
    ''' Joins all usernames into one comma list and resolves them through s_Twitter2GetUserIds. Each
    ''' returned comma-separated ID becomes a timeline URL labelled with that ID. Capacity is sized
    ''' from the file's line count, and doubling covers any extra IDs.
    ''' </summary>
    Private Sub LoadTwitterV2TimelineIdURLsToMonitor(ByRef sUsernamesFile As String, ByVal bIgnoreRetweets As Boolean, ByRef bearer_token As String)
        Dim sr As System.IO.StreamReader
        Dim iMaxURLs As Integer
        Dim s As String
        Dim sSearch As String
        Dim sIDs() As String

        sgTwitterURLListFile = sUsernamesFile 'So that we can resave it back later

        'Read in the array
        sr = New System.IO.StreamReader(sUsernamesFile)
        ' The first line starts the list with no leading comma, and later blank lines are skipped;
        ' for example, lines "a", "", "b" give "a,b".
        s = sr.ReadLine
        sSearch = s
        If s IsNot Nothing Then s = sr.ReadLine
        Do While s IsNot Nothing
            If s <> "" Then sSearch = sSearch & "," & s
            s = sr.ReadLine
        Loop
        sr.Close()

        'Now extract the ids
        s = s_Twitter2GetUserIds(sSearch, bearer_token)

        'Initialise the arrays 
        InitialiseTwitterUrlArrays(sUsernamesFile, iMaxURLs)


        'Run through the array and add them to the monitoring arrays and to the actual list of IDs on which twitter is going to be searched
        sIDs = s.Split(New Char() {","c})

        For i1 = 0 To UBound(sIDs)
            igTwitterURLCount = igTwitterURLCount + 1
            RedimTwitterUrlArraysIfNecessary(iMaxURLs)

            ' The timeline URL is the configured root parts placed around the numeric ID.
            sgTwitterURL(igTwitterURLCount) = sgTwitter2TimelineRootUrlPart1 & sIDs(i1) & sgTwitter2TimelineRootUrlPart2 & sgTwitter2TimelineRootUrlEnding

            If bIgnoreRetweets Then sgTwitterURL(igTwitterURLCount) &= "&exclude=retweets"
            ' The label is the ID, not the username that was read from the file.
            sgTwitterURLLabel(igTwitterURLCount) = sIDs(i1)


            igTwitterURLLastWaitTimeSecs(igTwitterURLCount) = igTwitterDefaultMonitoringSecs
        Next i1

    End Sub


    ''' <summary>
    ''' Reads each non-empty line and takes one of four forms: a saved five-field line, a plain URL
    ''' or query, a URL followed by a label, or a label followed by queries. An exception from a bad
    ''' field still closes the reader through Finally, but the exception propagates and
    ''' sgTwitterURLListFile is left unset.
    ''' </summary>
    Private Sub LoadURLsToMonitor(ByRef sSearchOrURLListFile As String, ByVal bTimelineV1SearchesOnly As Boolean, ByVal bIgnoreRetweetsInTimelines As Boolean, ByVal iTwitterV2ApiQueryType As Integer, ByRef sSinceToQueryExtra As String)
        Dim sr As System.IO.StreamReader
        Dim iMaxURLs As Integer
        Dim s As String, sa() As String
        Dim i As Integer, ipos As Integer

        'Initialise the arrays 
        InitialiseTwitterUrlArrays(sSearchOrURLListFile, iMaxURLs)

        'Read in the array
        sr = New System.IO.StreamReader(sSearchOrURLListFile)
        Try
            s = sr.ReadLine
            Do While s IsNot Nothing
                If s <> "" Then
                    ' sa is only refreshed for lines that contain a tab. Every later branch that
                    ' reads sa is reached only in that case, so it never sees a previous line's
                    ' split.
                    If s.IndexOf(vbTab) >= 0 Then sa = s.Split(vbTab)
                    ' This is exactly the format SaveMonitoringURLs writes, so saved state reloads
                    ' with its last ID, fetch time and wait.
                    If s.IndexOf(vbTab) > 0 AndAlso (s.IndexOf(sgTwitterSearchRootURL) = 0 OrElse s.IndexOf(sgTwitter2BaseURL) = 0) AndAlso UBound(sa) >= 4 Then 'this format includes URL tab Query Tab LastID Tab DateFetch Tab WaitTimeSecs
                        igTwitterURLCount = igTwitterURLCount + 1
                        RedimTwitterUrlArraysIfNecessary(iMaxURLs)

                        sgTwitterURL(igTwitterURLCount) = sa(0)
                        sgTwitterURLLabel(igTwitterURLCount) = sa(1)
                        ' Convert.ToUInt64 and Date.Parse throw on text they cannot read, which
                        ' aborts the whole load.
                        iugTwitterURLLastID(igTwitterURLCount) = Convert.ToUInt64(sa(2))
                        dgTwitterURLLastFetch(igTwitterURLCount) = Date.Parse(sa(3))
                        ' Val reads the leading number only; a non-numeric field gives 0.
                        igTwitterURLLastWaitTimeSecs(igTwitterURLCount) = Val(sa(4))
                    ElseIf s.IndexOf(vbTab) < 0 Then  'Can be a RAW URL or text
                        igTwitterURLCount = igTwitterURLCount + 1
                        RedimTwitterUrlArraysIfNecessary(iMaxURLs)

                        ' s_MakeTwitterQueryURL returns full URLs unchanged, so pasted URLs and
                        ' plain query text share this branch.
                        sgTwitterURL(igTwitterURLCount) = s_MakeTwitterQueryURL(s, bTimelineV1SearchesOnly, bIgnoreRetweetsInTimelines, iTwitterV2ApiQueryType, sSinceToQueryExtra)
                        If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeNone Then
                            If bTimelineV1SearchesOnly = True Then
                                ' The label is everything after the first "=" with the
                                ' retweet/count suffix removed, so the timeline name stays
                                ' readable.
                                sgTwitterURLLabel(igTwitterURLCount) = sgTwitterURL(igTwitterURLCount).Substring(sgTwitterURL(igTwitterURLCount).IndexOf("=") + 1).Replace("&include_rts=true&count=200", "").Replace("&include_rts=false&count=200", "")
                            Else 'In this case we need a label that we can read
                                sgTwitterURLLabel(igTwitterURLCount) = sgTwitterURL(igTwitterURLCount).Substring(sgTwitterURL(igTwitterURLCount).IndexOf("=") + 1).Replace("&count=100", "")
                            End If
                        Else
                            If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeTimeline Then
                                ' For V2 timelines, the label is the ID exactly as typed on the
                                ' line.
                                sgTwitterURLLabel(igTwitterURLCount) = s
                            Else
                                ' Takes the text after the first "=", cuts it at the first "&",
                                ' then cuts it at "%20lang%". For example,
                                ' "query=cats%20lang%3Aen&max_results=100" becomes "cats". A match
                                ' at position 0 is not cut because the check is ipos > 0.
                                sgTwitterURLLabel(igTwitterURLCount) = sgTwitterURL(igTwitterURLCount).Substring(sgTwitterURL(igTwitterURLCount).IndexOf("=") + 1)
                                ipos = sgTwitterURLLabel(igTwitterURLCount).IndexOf("&")
                                If ipos > 0 Then sgTwitterURLLabel(igTwitterURLCount) = sgTwitterURLLabel(igTwitterURLCount).Substring(0, ipos)
                                ipos = sgTwitterURLLabel(igTwitterURLCount).IndexOf("%20lang%")
                                If ipos > 0 Then sgTwitterURLLabel(igTwitterURLCount) = sgTwitterURLLabel(igTwitterURLCount).Substring(0, ipos)
                            End If

                            ' Decodes percent-escapes so the label reads as typed; for example,
                            ' "cats%20dogs" becomes "cats dogs".
                            If sgTwitterURLLabel(igTwitterURLCount).IndexOf("%") >= 0 Then
                                sgTwitterURLLabel(igTwitterURLCount) = System.Uri.UnescapeDataString(sgTwitterURLLabel(igTwitterURLCount))
                            End If

                        End If
                        igTwitterURLLastWaitTimeSecs(igTwitterURLCount) = igTwitterDefaultMonitoringSecs
                        ' If no URL was produced, the count is stepped back so the next entry
                        ' reuses the slot.
                        If sgTwitterURL(igTwitterURLCount) = "" Then igTwitterURLCount = igTwitterURLCount - 1
                    ElseIf s.IndexOf(vbTab) > 0 AndAlso (sa(0).IndexOf(sgTwitterSearchRootURL) = 0 OrElse sa(0).IndexOf(sgTwitter2BaseURL) = 0) Then 'RAW URL TAB followed by another label
                        igTwitterURLCount = igTwitterURLCount + 1
                        RedimTwitterUrlArraysIfNecessary(iMaxURLs)

                        sgTwitterURL(igTwitterURLCount) = sa(0)
                        sgTwitterURLLabel(igTwitterURLCount) = sa(1)
                        igTwitterURLLastWaitTimeSecs(igTwitterURLCount) = igTwitterDefaultMonitoringSecs
                    Else
                        ' The first field is a shared label and each later field is a query; for
                        ' example, "Pets<tab>cats<tab>dogs" gives two URLs, both labelled Pets.
                        For i = 1 To UBound(sa)
                            igTwitterURLCount = igTwitterURLCount + 1
                            RedimTwitterUrlArraysIfNecessary(iMaxURLs)

                            sgTwitterURL(igTwitterURLCount) = s_MakeTwitterQueryURL(sa(i), bTimelineV1SearchesOnly, bIgnoreRetweetsInTimelines, iTwitterV2ApiQueryType, sSinceToQueryExtra)
                            sgTwitterURLLabel(igTwitterURLCount) = sa(0)
                            igTwitterURLLastWaitTimeSecs(igTwitterURLCount) = igTwitterDefaultMonitoringSecs
                            If sgTwitterURL(igTwitterURLCount) = "" Then igTwitterURLCount = igTwitterURLCount - 1
                        Next i

                    End If

                End If
                s = sr.ReadLine
            Loop
        Finally
            sr.Close()
        End Try
        ' Recorded only after the whole file has been read without an exception.
        sgTwitterURLListFile = sSearchOrURLListFile
    End Sub


    ''' <summary>
    ''' Returns empty text and full URLs unchanged; otherwise builds the URL for the chosen API
    ''' type. For a query type with no matching Case, the function returns Nothing, which VB treats
    ''' as equal to "" in the caller's check.
    ''' </summary>
    Private Function s_MakeTwitterQueryURL(ByRef sQueryOrURL As String, ByVal bTimelineV1SearchesOnly As Boolean, ByVal bIgnoreRetweetsInTimelines As Boolean, ByVal iTwitterV2ApiQueryType As Integer, ByRef sSinceToQueryExtra As String) As String
        If sQueryOrURL = "" OrElse sQueryOrURL.IndexOf(sgTwitterSearchRootURL) = 0 OrElse sQueryOrURL.IndexOf(sgTwitter2BaseURL) = 0 Then Return sQueryOrURL
        ' Static locals keep their values for the rest of the run, so the language prompt appears
        ' at most once across all calls.
        Static bCheckedSearchEnglishEnd As Boolean = False, sBasicSearchEndForCurrentLanguage As String = sgTwitterURLStandardEnglishEnd

        '1. Set up the standard part of the URL for the language we want to search in - do this once only, for efficiency
        If bCheckedSearchEnglishEnd = False And bTimelineV1SearchesOnly = False And iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeNone Then
            ' The user is asked only when building a V1 standard search; the default answer is
            ' "en".
            sBasicSearchEndForCurrentLanguage = InputBox("At least one line doesn't start with a base search URL (" & sgTwitterSearchRootURL & " or " & sgTwitter2BaseURL & "). Which language shall I search in (e.g., en for English, zh for Chinese, fr for French, es for Spanish, de for German, blank for all languages", , "en")
            If sBasicSearchEndForCurrentLanguage = "" Then
                ' A blank answer removes the language filter from the standard ending.
                sBasicSearchEndForCurrentLanguage = sgTwitterURLStandardEnglishEnd.Replace("&lang=en", "")
            Else
                ' Replaces every "=en" in the standard ending; for example, "fr" turns "&lang=en"
                ' into "&lang=fr".
                sBasicSearchEndForCurrentLanguage = sgTwitterURLStandardEnglishEnd.Replace("=en", "=" & sBasicSearchEndForCurrentLanguage)
            End If
            bCheckedSearchEnglishEnd = True
        End If


        '2. Now compile the right URL - starting with the basic root search URL
        Select Case iTwitterV2ApiQueryType
            Case igTwitterV2ApiQueryTypeRecent
                ' Strips every "@" and trims the query before escaping, then adds the configured
                ' ending and the caller's since-filter.
                s_MakeTwitterQueryURL = sgTwitter2RecentSearchRootURL & System.Uri.EscapeDataString(sQueryOrURL.Replace("@", "").Trim) & sgTwitter2RecentSearchRootUrlEnding & sSinceToQueryExtra
            Case igTwitterV2ApiQueryTypeAcademic
                ' Unlike recent search, this keeps "@" in the query.
                s_MakeTwitterQueryURL = sgTwitter2ArchiveSearchRootURL & System.Uri.EscapeDataString(sQueryOrURL.Trim) & sgTwitter2ArchiveSearchRootUrlEnding & sSinceToQueryExtra
            Case igTwitterV2ApiQueryTypeTimeline
                If bIgnoreRetweetsInTimelines Then
                    ' The ID is trimmed but not escaped; the retweet exclusion goes before the
                    ' since-filter.
                    s_MakeTwitterQueryURL = sgTwitter2TimelineRootUrlPart1 & sQueryOrURL.Trim & sgTwitter2TimelineRootUrlPart2 & sgTwitter2TimelineRootUrlEnding & "&exclude=retweets" & sSinceToQueryExtra
                Else
                    s_MakeTwitterQueryURL = sgTwitter2TimelineRootUrlPart1 & sQueryOrURL.Trim & sgTwitter2TimelineRootUrlPart2 & sgTwitter2TimelineRootUrlEnding & sSinceToQueryExtra
                End If
            Case igTwitterV2ApiQueryTypeNone
                If bTimelineV1SearchesOnly Then
                    If bIgnoreRetweetsInTimelines Then
                        ' The V1 timeline URL always asks for extended tweet text and 200 items;
                        ' only the retweet flag varies.
                        s_MakeTwitterQueryURL = sgTwitterTimelineRootURL & System.Uri.EscapeDataString(sQueryOrURL.Replace("@", "").Trim) & "&tweet_mode=extended&include_rts=false&count=200"
                    Else
                        s_MakeTwitterQueryURL = sgTwitterTimelineRootURL & System.Uri.EscapeDataString(sQueryOrURL.Replace("@", "").Trim) & "&tweet_mode=extended&include_rts=true&count=200"
                    End If
                Else
                    ' "@@" becomes "from:" before escaping, so "@@abc" is sent as "from%3Aabc";
                    ' this query is not trimmed.
                    s_MakeTwitterQueryURL = sgTwitterSearchRootURL & System.Uri.EscapeDataString(sQueryOrURL.Replace("@@", "from:")) & sBasicSearchEndForCurrentLanguage
                End If
        End Select
    End Function

    ''' <summary>
    ''' Older builder with only V1 timeline and search forms and no extended-text flag. Its static
    ''' language state is separate from s_MakeTwitterQueryURL's, so each builder asks on its own.
    ''' </summary>
    Private Function s_MakeTwitterQueryURL_old_140_chars_only(ByRef sQueryOrURL As String, ByVal bTimelineSearchesOnly As Boolean, ByVal bIgnoreRetweetsInTimelines As Boolean) As String
        If sQueryOrURL = "" OrElse sQueryOrURL.IndexOf(sgTwitterSearchRootURL) = 0 Then Return sQueryOrURL
        Static bCheckedSearchEnglishEnd As Boolean = False, sBasicSearchEndForCurrentLanguage As String = sgTwitterURLStandardEnglishEnd

        '1. Set up the standard part of the URL for the language we want to search in - do this once only, for efficiency
        If bCheckedSearchEnglishEnd = False And bTimelineSearchesOnly = False Then
            sBasicSearchEndForCurrentLanguage = InputBox("At least one line doesn't start with the basic root search URL (" & sgTwitterSearchRootURL & "). Which language shall I search in (e.g., en for English, zh for Chinese, fr for French, es for Spanish, de for German, blank for all languages", , "en")
            If sBasicSearchEndForCurrentLanguage = "" Then
                sBasicSearchEndForCurrentLanguage = sgTwitterURLStandardEnglishEnd.Replace("&lang=en", "")
            Else
                sBasicSearchEndForCurrentLanguage = sgTwitterURLStandardEnglishEnd.Replace("=en", "=" & sBasicSearchEndForCurrentLanguage)
            End If
            bCheckedSearchEnglishEnd = True
        End If


        '2. Now compile the right URL - starting with the basic root search URL
        If bTimelineSearchesOnly Then
            If bIgnoreRetweetsInTimelines Then
                s_MakeTwitterQueryURL_old_140_chars_only = sgTwitterTimelineRootURL & System.Uri.EscapeDataString(sQueryOrURL.Replace("@", "").Trim) & "&include_rts=false&count=200"
            Else
                s_MakeTwitterQueryURL_old_140_chars_only = sgTwitterTimelineRootURL & System.Uri.EscapeDataString(sQueryOrURL.Replace("@", "").Trim) & "&include_rts=true&count=200"
            End If
        Else
            s_MakeTwitterQueryURL_old_140_chars_only = sgTwitterSearchRootURL & System.Uri.EscapeDataString(sQueryOrURL.Replace("@@", "from:")) & sBasicSearchEndForCurrentLanguage
        End If
    End Function


    ''' <summary>
    ''' Renames the current list file to .bak, replacing any older backup, then writes slots
    ''' 1..igTwitterURLCount as URL, label, last ID, fetch date and wait seconds. The file must
    ''' exist, because File.Move throws otherwise.
    ''' </summary>
    Private Sub SaveMonitoringURLs(Optional ByVal sFilename As String = "")
        Dim i As Integer, sw As System.IO.StreamWriter

        If sFilename = "" Then sFilename = sgTwitterURLListFile

        If System.IO.File.Exists(sFilename & ".bak") Then System.IO.File.Delete(sFilename & ".bak")
        System.IO.File.Move(sFilename, sFilename & ".bak")
        sw = New System.IO.StreamWriter(sFilename, False, System.Text.Encoding.UTF8)
        For i = 1 To igTwitterURLCount
            ' The date uses the current culture's default string form, which Date.Parse in the
            ' loader reads back under the same culture.
            sw.WriteLine(sgTwitterURL(i) & vbTab & sgTwitterURLLabel(i) & vbTab & iugTwitterURLLastID(i).ToString & vbTab & dgTwitterURLLastFetch(i) & vbTab & igTwitterURLLastWaitTimeSecs(i))
        Next i
        sw.Close()
    End Sub

    ''' <summary>
    ''' Reads status IDs until the first blank line or the end of the file. It fetches and writes
    ''' each one, waits when the rate-limit budget reaches zero, and appends to the results file
    ''' with a header written at each start.
    ''' </summary>
    Public Sub CollectTweetsByStatusID(ByVal sStatusIDListFile As String, ByVal sSaveResultsFile As String, ByRef frmForm As Form)
        Dim sr As System.IO.StreamReader, sw As System.IO.StreamWriter
        Dim s As String

        Dim iLines As Integer = i_CountLinesInFile(sStatusIDListFile, False)
        Dim iThisLine As Integer, iRateLimiting As Integer, iSecondsToWait As Integer
        Dim i As Integer
        Dim sJSONFile As String = s_ChopFileNameExtension(sSaveResultsFile) & ".json"

        'Open the input file for reading
        sr = New System.IO.StreamReader(sStatusIDListFile)

        Dim sConsumerKey As String = "", sConsumerSecret As String = "", sAccessToken As String = "", sAccessTokenSecret As String = "", sWebPage As String = "", sResults As String = ""

        'Authorise the twitter user - we'll hard-code this for now
        AuthorizeUser(sConsumerKey, sConsumerSecret, sAccessToken, sAccessTokenSecret, sWebPage, sResults)

        'Open the output file for appending
        sw = New System.IO.StreamWriter(sSaveResultsFile, True, System.Text.Encoding.UTF8)
        'Print the header to the output file
        PrintTwitterResultsHeading(igTwitterV2ApiQueryTypeNone, sw)

        'Go through the input file a line at a time
        s = s_NextTwitterStatusIDFromFile(sr)
        ' A blank line stops the run even if more IDs follow it.
        Do While s <> ""
            'Process this status ID
            SaveTweetFromTwitterStatusIDWithUserAccessToken(s, sw, Nothing, sConsumerKey, sConsumerSecret, sAccessToken, sAccessTokenSecret, iRateLimiting, iSecondsToWait)

            'See if we need to wait for more time because of rate limiting
            If iRateLimiting <= 0 Then
                'Show how many lines out of the total we have processed, then wait
                frmForm.Text = iThisLine & "/" & iLines
                ' DoEvents lets the new title show before the blocking wait.
                Application.DoEvents()
                ' Waits in one-second ResponsiveSleep steps for the number of seconds the fetch
                ' reported.
                For i = 1 To iSecondsToWait
                    ResponsiveSleep(1000)
                Next i
            End If

            ' iThisLine starts at 0 and is incremented after each fetch, so the wait title above
            ' shows the IDs finished before the current one.
            iThisLine = iThisLine + 1
            ' Every 100 IDs the writer is closed and reopened in append mode, which flushes
            ' results to disk; for example, this happens at 100 and again at 200.
            If iThisLine Mod 100 = 0 Then
                sw.Close()
                frmForm.Text = iThisLine & "/" & iLines
                Application.DoEvents()
                sw = New System.IO.StreamWriter(sSaveResultsFile, True, System.Text.Encoding.UTF8)
            End If

            'Get the next status ID
            s = s_NextTwitterStatusIDFromFile(sr)
        Loop
        sr.Close()
        sw.Close()
    End Sub

    ''' <summary>
    ''' Returns the text after the last "/statuses/" or "/status/", or the whole line if neither is
    ''' found; an empty string means no more input. For example, ".../user/status/123" gives "123",
    ''' and anything after the ID is kept. A match at position 0 is not stripped because the check
    ''' is i &gt; 0.
    ''' </summary>
    Public Function s_NextTwitterStatusIDFromFile(ByRef srIn As System.IO.StreamReader) As String
        'Get the next line from this file
        Dim s As String = srIn.ReadLine
        Dim i As Integer
        If s Is Nothing OrElse s = "" Then Return "" 'We've run out of lines
        'We've got a line - now let's extract the status ID
        i = s.LastIndexOf("/statuses/")
        If i > 0 Then 'Chop off everything up to the /statuses/
            i = i + 10
            s = s.Substring(i)
        Else
            i = s.LastIndexOf("/status/")
            If i > 0 Then 'Chop off everything up to the /status/
                i = i + 8
                s = s.Substring(i)
            Else
                'We assume this is a valid status ID
            End If
        End If
        'Now we should have the status ID on it's own
        Return s
    End Function

    ''' <summary>
    ''' Scans slots 1..igTwitterURLCount for the earliest next-monitor time and returns its index
    ''' through iNextToMonitor; with equal times the lower index wins because the test is strict. If
    ''' that time is in the future, it updates the form title and waits about that many seconds. It
    ''' returns False if monitoring is switched off during the wait, otherwise True.
    ''' </summary>
    Private Function b_MonitorURLsUTF8_SetupDates(ByRef dNextMonitorTime() As Date, ByRef iNextToMonitor As Integer, ByRef iCount As Integer, ByRef frmForm As frmDataCollection) As Boolean
        'Figure out which one we want to monitor next
        Dim dEarliestTimeToMonitor As Date = Nothing, i As Integer, iMillisecondsToWait As Integer

        dEarliestTimeToMonitor = dNextMonitorTime(1)
        iNextToMonitor = 1
        For i = 2 To igTwitterURLCount
            If dNextMonitorTime(i) < dEarliestTimeToMonitor Then
                dEarliestTimeToMonitor = dNextMonitorTime(i)
                iNextToMonitor = i
            End If
        Next i

        'Wait until we're ready to monitor something
        If dEarliestTimeToMonitor > Now Then 'We need to wait for this one 
            iMillisecondsToWait = dEarliestTimeToMonitor.Subtract(Now).TotalMilliseconds
            Application.DoEvents()
            frmForm.Text = igTweetsSaved & " tweets " & iCount & " reps. Next:" & s_CleanedSearchQuery(sgTwitterURLLabel(iNextToMonitor)) & ". Last:" & igTwitterEntries & sgTwitterWarning
            Application.DoEvents()
            ' Sleeping one second at a time lets the stop flag be checked about once a second.
            For i = 1 To iMillisecondsToWait / 1000
                ResponsiveSleep(1000)
                If bgTwitterKeepMonitoring = False Then Return False
            Next i
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens both writers in append mode and returns them through the ByRef parameters for the
    ''' caller to use and close. The log path is the list file's name without its extension, plus
    ''' "_Stdlog.txt".
    ''' </summary>
    Private Sub MonitorURLsUTF8_OpenFiles(ByRef sSaveResultsFile As String, ByRef sURLListFile As String, _
   ByRef swLog As System.IO.StreamWriter, ByRef swTweetList As System.IO.StreamWriter, ByVal bPrintHeader As Boolean, ByVal iTwitterV2ApiQueryType As Integer)
        'Open the current output files, including the pre-existing size of the file
        swTweetList = New System.IO.StreamWriter(sSaveResultsFile, True, System.Text.Encoding.UTF8)
        swLog = New System.IO.StreamWriter(s_ChopFileNameExtension(sURLListFile) & "_Stdlog.txt", True, System.Text.Encoding.UTF8)
        ' Written on every open, so the log gains one header line per session.
        swLog.WriteLine("Base URL" & vbTab & "Date finished" & vbTab & "TweetsGot" & vbTab & "Any warnings")

        ' The results heading is written only when the caller asks for it, so resumed runs can
        ' avoid repeating it.
        If bPrintHeader Then PrintTwitterResultsHeading(iTwitterV2ApiQueryType, swTweetList)
    End Sub
End Module
