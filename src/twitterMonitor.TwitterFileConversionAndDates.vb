Partial Module twitterMonitor

    Public Sub ConvertTwitterFileToMozdehFormatUTF8(ByVal sTwitterFile As String, ByVal sLabel As String, ByRef sTweetersToExtract As String, ByVal iURLCol As Integer, ByVal iLabelCol As Integer, ByVal iAuthorCol As Integer, _
                                               ByVal iTextCol As Integer, ByVal iDateCol As Integer, ByVal iRetweetCountCol As Integer, ByVal sTargetFolder As String, ByVal bRemoveDuplicateTweetsWithSameTweeter As Boolean, ByVal bRemoveAllDuplicateTweets As Boolean, _
                                               ByVal bTruncateLabelAtFirstAmpersand As Boolean, ByVal bFilterOutHTMLFromText As Boolean, ByVal bQueriesMustMatchTweets As Boolean, ByRef frmform As Form)
        'sLabel is a filter applied to the label of the URL (not the URL). For example, you cannot filter on the searched on string if you select this.
        'sTweetersToExtract selects according to URLs only
        '2.0.3 - searches when doing an Extract in Select Data handled by a different function
        '2.1.2 - make text filtering event more visible
        '2.2.0 - Window freezes badly, and extraction is slow, when sTweetersToExtract specified
        '        Make Label for saving a user timeline a different label, and track URL and the label for URL
        '        If doing by-tweeter filtering and you're doing a URL monitor, the tweeter column is now often present
        '        Parameter for whether queries must match the tweets
        '2.2.2 - 2.3.0 - handle time series output folder = filtered
        '7.1.4 - Time series now saved in an XML format to handle recent versions of feed items, which are longer than ancient ones such as Slashdot
        '9.9.5 - allow frame to update text feedback as extraction processes, by passing a ByRef frmform parameter. And re-order words with this new parameter at the end.
        Const initialSize As Integer = 1000000 ' 2.2.0 - This was 10000 but the irish economy data has > 100,000 articles, so need to raise the allowance

        Dim i As Integer
        Dim iHash As Integer
        Dim cHashTable() As String
        Dim iTotalURLs As Integer
        Dim lCitations() As Integer
        Dim lSize As Integer
        Dim cLabelForURL() As String
        Dim cTextValue() As String
        Dim cRedirectedLocation() As Integer
        Dim iPos As Integer

        ReDim cHashTable(initialSize)
        ReDim cTextValue(initialSize)
        ReDim lCitations(initialSize) ' 3.0.2 changed to Integer
        ReDim cLabelForURL(initialSize)
        ReDim cRedirectedLocation(initialSize)
        lSize = initialSize


        Dim iItemCount As Integer
        Dim TextData() As String
        Dim iErrorCount As Integer
        Dim dNow As Date
        Dim sXMLFileName As String
        Dim cFirstError As String
        Dim sSourceFile As String
        Dim iRetweetCount As Integer

        'Version 1.2.4
        If sTweetersToExtract <> "" Then
            ' Pipes around the list and around each URL at the lookup make only whole entries
            ' match, e.g. "Alice|Bob" becomes "|alice|bob|" and "|bob|" matches but "|bo|" does
            ' not. Both sides are lowercased.
            sTweetersToExtract = "|" & sTweetersToExtract.ToLower & "|"
        End If

        ' Feed item files are written under "time series" and the copied source goes under "raw
        ' data", whatever these variable names suggest.
        Dim sRawDataFolder As String = sTargetFolder & "\time series"
        Dim sTimeSeriesFolder As String = sTargetFolder & "\raw data"
        If Not System.IO.Directory.Exists(sRawDataFolder) Then
            System.IO.Directory.CreateDirectory(sRawDataFolder)
        End If
        If Not System.IO.Directory.Exists(sTimeSeriesFolder) Then
            System.IO.Directory.CreateDirectory(sTimeSeriesFolder)
        End If

        Try
            ' The copy is made before any duplicate filtering, so the raw data folder receives the
            ' unfiltered source.
            System.IO.File.Copy(sTwitterFile, sTimeSeriesFolder & "\" & s_GetFileNameOfFile(sTwitterFile))
        Catch ex As Exception
            'Just do not copy - possibly the folder already contains a file with this name
        End Try

        ' After this call sTwitterFile names the filtered copy, because the helper takes it ByRef,
        ' so the reading below and the move at the end act on that copy and not on the original.
        If bRemoveDuplicateTweetsWithSameTweeter Or bRemoveAllDuplicateTweets Then
            MakeFilteredVersionOfTwitterDataFile(sTwitterFile, iTextCol, iAuthorCol, bRemoveDuplicateTweetsWithSameTweeter, bRemoveAllDuplicateTweets)
        End If

        Dim twitterfile As New System.IO.StreamReader(sTwitterFile)

        If Not frmform Is Nothing Then
            frmform.Text = "Processing " & sTwitterFile
            Application.DoEvents()
        End If
        ' The first line read is the header and is discarded; reading starts at the second line.
        sSourceFile = twitterfile.ReadLine()
        If Not sSourceFile Is Nothing Then
            sSourceFile = twitterfile.ReadLine  'Skip header: the system will already have a header which matches the headers required according to the column numbers
        End If

        Dim cPreviousFile As String
        Dim sTextLabel As String
        Dim swXMLOutput As System.IO.StreamWriter
        Dim cCurrentFile As String
        While Not sSourceFile Is Nothing
            If sSourceFile <> "" Then
                TextData = sSourceFile.Split(vbTab)
                ' Rows with fewer than ten tab-separated fields are skipped without being counted
                ' as errors.
                If UBound(TextData) < 9 Then
                    'Do nothing
                Else
                    'Note that current twitter "label" is no more than the text of the search or user timeline whose results have been monitored
                    'The twitter data file gives the date and time, however. So we do not need to convert the label into the date and time as
                    'with legacy Google and Yahoo news.

                    If TextData(iLabelCol).IndexOf("&tweet_mode=extended") > 0 Then
                        'Remove the tweet_mode=extended reference to avoid duplicate tweets (omitting the reference often leads to truncated text)
                        TextData(iLabelCol) = TextData(iLabelCol).Replace("&tweet_mode=extended", "")
                    End If
                    ' The label is cut at "&lang=" only when it does not start the label.
                    iPos = TextData(iLabelCol).IndexOf("&lang=")
                    If iPos > 0 Then
                        TextData(iLabelCol) = TextData(iLabelCol).Substring(0, iPos) 'Discard language part
                    End If

                    modRSSItemsIndex.TidyLabel(TextData(iLabelCol))

                    ' Arrays are declared with indexes 0 to lSize and entries start at 1, so
                    ' doubling when the count reaches lSize keeps a free slot for the next new
                    ' URL.
                    If iTotalURLs = lSize Then
                        lSize *= 2
                        ReDim Preserve cHashTable(lSize), cLabelForURL(lSize), lCitations(lSize), cRedirectedLocation(lSize)
                        ReDim Preserve cTextValue(lSize)
                    End If

                    If sLabel = "" OrElse sLabel = TextData(iLabelCol) Then 'Version 1.2.2 tests for sLabel being blank
                        'Version 1.2.4
                        If sTweetersToExtract = "" OrElse (Not sTweetersToExtract.IndexOf("|" & TextData(iURLCol).ToLower & "|") < 0) Then 'Version 2.3.0 - changed this line - previously "OrElse bSearchNotSelectedInSelectDataByDropDown"
                            ' iHash is this URL's position in the table. It becomes the feed ID in
                            ' each item heading and the index number written to rssindex.txt, so
                            ' the two must keep matching.
                            iHash = i_GetTriePositionForString(TextData(iURLCol), cHashTable, lCitations, cRedirectedLocation, iTotalURLs, False)
                            ' A position equal to iTotalURLs with no label yet is treated as a URL
                            ' seen for the first time; only then are its label and first author
                            ' stored.
                            If iHash = iTotalURLs AndAlso cLabelForURL(iHash) = "" Then    'Version 7.1.1
                                cLabelForURL(iHash) = TextData(iLabelCol)   '6.0.0
                                cTextValue(iHash) = TextData(iAuthorCol) 'First author is enough
                            ElseIf bgRenameURLsWithSameNameButDifferentLabels AndAlso iLabelCol >= 0 AndAlso TextData(iLabelCol) <> cLabelForURL(iHash) Then 'v3.12.5+
                                'A twitter monitor question has been run a second time using a different label with the same phrase as quotes

                                'We need to allow these to be added to the filters, so they are distinguished from the first one we were monitoring

                                If iTotalURLs = lSize Then
                                    lSize *= 2
                                    ReDim Preserve cHashTable(lSize), cLabelForURL(lSize), lCitations(lSize), cRedirectedLocation(lSize)
                                    ReDim Preserve cTextValue(lSize)
                                End If

                                ' The same URL under a second label gets its own entry by
                                ' appending the label, e.g. URL "abc" with label "x" becomes
                                ' "abc_x". The arrays are grown again first because this second
                                ' insertion can happen in the same row.
                                TextData(iURLCol) &= "_" & TextData(iLabelCol)

                                iHash = i_GetTriePositionForString(TextData(iURLCol), cHashTable, lCitations, cRedirectedLocation, iTotalURLs, False)

                                If iHash = iTotalURLs AndAlso cLabelForURL(iHash) = "" Then    'Version 7.1.1
                                    cLabelForURL(iHash) = TextData(iLabelCol)   '6.0.0
                                    cTextValue(iHash) = TextData(iAuthorCol) 'First author is enough
                                End If

                            End If

                            Try
                                If bFilterOutHTMLFromText Then
                                    TextData(iTextCol) = s_HTMLWithoutTags(TextData(iTextCol)).Trim    'Version 1.2.4 added Trim to remove any leading spaces
                                End If
                            Catch ex As Exception
                                TextData(iTextCol) = ""
                            End Try

                            'Version 2.2.0
                            If bQueriesMustMatchTweets Then
                                ' Quoted queries are decoded for matching, e.g. "%22big%20data%22"
                                ' becomes "big data".
                                If TextData(iLabelCol).IndexOf("%22") >= 0 Then 'remove any %22 symbols for quotes - they won't be in the text and it's equivalent to a quoted search (the other punctuation symbols will be removed further down the code)
                                    sTextLabel = TextData(iLabelCol).ToLower.Replace("%20", " ").Replace("%22", "").Trim
                                Else
                                    If TextData(iLabelCol).IndexOf("%20") >= 0 Then
                                        ' Unquoted labels containing "%20" give an empty match
                                        ' string, so their rows pass the query test.
                                        sTextLabel = ""     'Version 7.1.1 - we can't use these labels for filtering, although they have all of the results contained are selected by the query (e.g. a user timeline query, or a link from a page)
                                    Else
                                        sTextLabel = TextData(iLabelCol).ToLower.Trim
                                    End If
                                End If
                            End If
                            ' A row is written only if its text is not empty (failed markup
                            ' stripping leaves it empty), it passes the optional query match, and
                            ' it is not judged to be spam.
                            If TextData(iTextCol) <> "" AndAlso (Not bQueriesMustMatchTweets OrElse sTextLabel = "" OrElse TextData(iTextCol).ToLower.IndexOf(sTextLabel) >= 0) AndAlso Not b_IsTwitterSpam(TextData(iTextCol)) Then
                                iItemCount += 1
                                Try
                                    'Version 2.0.3 - moved the opening of the output files into here and discarded the array-based buffering strategy
                                    '  to avoid the problem of crashes with large numbers of URLs. Version 2.1.1 - files now have .xml extension
                                    dNow = d_GetTwitterYouTubeOrScopusOrUnixDate(TextData(iDateCol))
                                    ' The retweet count is -1 when the column is absent or beyond
                                    ' the row. Val gives 0 for text that is not a number.
                                    If iRetweetCountCol >= 0 AndAlso iRetweetCountCol <= UBound(TextData) Then
                                        iRetweetCount = Val(TextData(iRetweetCountCol))
                                    Else
                                        iRetweetCount = -1
                                    End If
                                    ' Parts are not zero-padded, e.g. 5 January 2013 gives
                                    ' "2013.1.5.xml".
                                    sXMLFileName = Format(Year(dNow), "") & "." & Format(Month(dNow), "") & "." & Format(dNow.Day, "") & ".xml" 'version 2.0.2 was tsv
                                    ' Only one output file is open at a time. Files are opened for
                                    ' appending, so rows that return to an earlier day, or a later
                                    ' run, add to that day's existing file.
                                    If cPreviousFile <> sXMLFileName Then
                                        If cPreviousFile <> "" Then
                                            swXMLOutput.Close()     ' 2.2.0 - added this because of memory fragmentation with big data sets - we'll see whether it stops it running out of memory
                                            Application.DoEvents()
                                        End If
                                        swXMLOutput = New System.IO.StreamWriter(sRawDataFolder & "\" & sXMLFileName, True, System.Text.Encoding.UTF8)
                                        cPreviousFile = sXMLFileName
                                    End If
                                    cCurrentFile = ""
                                    WriteDataToFeedItemHeading(swXMLOutput, dNow, iItemCount, iHash, iRetweetCount, cCurrentFile)
                                    swXMLOutput.WriteLine(TextData(iTextCol))
                                Catch ex As Exception
                                    'The item probably had an invalid date and was therefore not written to hard disk
                                    iErrorCount += 1
                                    ' Every failure is counted but only the first message and its
                                    ' source line are kept for the report.
                                    If cFirstError = "" Then
                                        cFirstError = ex.Message & vbCrLf & "At line:" & vbCrLf & sSourceFile
                                    End If
                                End Try
                            End If
                        End If
                    End If
                End If
            End If

            sSourceFile = twitterfile.ReadLine()
        End While

        twitterfile.Close()
        Application.DoEvents()
        ' A non-empty cPreviousFile means a writer was opened and is still open.
        If cPreviousFile <> "" Then
            swXMLOutput.Close()
            Application.DoEvents()
        End If

        ' The index is opened for appending, so lines from earlier runs stay in the file.
        Dim swRSSIndex As New System.IO.StreamWriter(sTargetFolder & "\rssindex.txt", True, System.Text.Encoding.UTF8)
        If bTruncateLabelAtFirstAmpersand Then
            For i = 1 To iTotalURLs
                iPos = cLabelForURL(i).IndexOf("&")
                ' Labels are cut at the first "&" unless it is the first character, e.g. "abc&x"
                ' becomes "abc".
                If iPos > 0 Then
                    cLabelForURL(i) = cLabelForURL(i).Substring(0, iPos)
                End If
            Next
        End If

        'Version 4.9.0
        For i = 1 To iTotalURLs
            ' Columns: index, URL, the fixed value "60", label, first author seen.
            swRSSIndex.WriteLine(i & vbTab & cHashTable(i) & vbTab & "60" & vbTab & cLabelForURL(i) & vbTab & cTextValue(i)) 'v5.4.2
        Next
        swRSSIndex.Close()

        'Now rename the Twitter monitoring file as one in the raw data folder so that it is not reexamined next time if the user uses it again.
        Try
            ' Any failure to move is ignored and leaves the file where it is.
            System.IO.File.Move(sTwitterFile, sTimeSeriesFolder & "\" & s_GetFileNameOfFile(sTwitterFile))
        Catch ex As Exception

        End Try

        If iErrorCount > 0 Then
            MsgBox(iErrorCount & " errors processing file - the first error was" & vbCrLf & cFirstError, , "ConvertTwitterFilesToMozdehFormat")
        End If

    End Sub

    Public Function s_GetFileNameOfFile_old(ByRef sFileNameAndPath As String) As String
        Dim iPos As Integer
        iPos = sFileNameAndPath.LastIndexOf("\")
        If iPos > 0 Then
            Return sFileNameAndPath.Substring(iPos + 1)
        Else
            Return sFileNameAndPath
        End If
    End Function

    ''' <summary>
    ''' When both flags are set, removing all duplicates takes precedence.
    ''' </summary>
    Private Sub MakeFilteredVersionOfTwitterDataFile(ByRef sTwitterDataFile As String, ByVal iTweetCol As Integer, ByVal iTweeterCol As Integer, _
                                               ByVal bRemoveDuplicateTweetsWithSameTweeter As Boolean, ByVal bRemoveAllDuplicateTweets As Boolean)
        'v4.7
        'Set bRemoveDuplicateTweetsWithSameTweeter=true if you want to remove tweets with identical content which have the same tweeter.
        'In this case, iTweetCol and iTweeterCol are used to find the text of the Tweet and the tweeter
        'Set bRemoveAllDuplicateTweets=True if you want to remove tweets with identical content regardless of the author, leaving a single countable item. In this case,
        'only iTweetCol is used.
        Dim sTargetFile As String
        If bRemoveAllDuplicateTweets Then
            sTargetFile = s_ChopFileNameExtension(sTwitterDataFile) & "_AllFiltered.txt"
            MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets(sTwitterDataFile, iTweetCol, sTargetFile)
        Else
            sTargetFile = s_ChopFileNameExtension(sTwitterDataFile) & "_FilteredByTweeter.txt"
            MakeFilteredVersionOfTwitterDataFileRemoveDuplicateTweetsWithSameTweeter(sTwitterDataFile, iTweetCol, iTweeterCol, sTargetFile)
        End If
        ' The caller's path is replaced with the filtered file's path.
        sTwitterDataFile = sTargetFile
    End Sub

    ''' <summary>
    ''' Copies the header, then each row whose tweet text has not been seen before, and writes a
    ''' table of how often each distinct text occurred. The target is opened for appending.
    ''' </summary>
    Public Sub MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets(ByRef sSourceTwitterDataFile As String, ByVal iTweetCol As Integer, ByRef sTargetTwitterDataFile As String, Optional ByRef sTargetDuplicateTableFile As String = "")
        'v4.7 - removes all duplicate tweets from the source file regardless of tweeters, and makes a distribution table of the duplicate extents
        Dim lInitialSize As Integer = 100000
        Dim cHashTable(lInitialSize) As String
        Dim iCitations(lInitialSize) As Integer
        Dim iPrevCitations(lInitialSize) As Integer, iDuplicateCount(lInitialSize) As Integer
        Dim iHash As Integer, iMax As Integer
        Dim i As Integer

        Dim sSourceFile As String = sSourceTwitterDataFile
        Dim cSource As String
        Dim arrSource() As String

        Dim srSource As New System.IO.StreamReader(sSourceFile)
        Dim swTarget As New System.IO.StreamWriter(sTargetTwitterDataFile, True, System.Text.Encoding.UTF8)

        cSource = srSource.ReadLine()
        If Not cSource Is Nothing Then  'Remove header line
            swTarget.WriteLine(cSource)
            cSource = srSource.ReadLine
        End If

        While Not cSource Is Nothing
            If iHash = lInitialSize Then
                lInitialSize *= 2
                ReDim Preserve cHashTable(lInitialSize), iCitations(lInitialSize), iPrevCitations(lInitialSize), iDuplicateCount(lInitialSize)
            End If
            If cSource <> "" Then
                arrSource = cSource.Split(vbTab)
                ' Rows too short to hold the tweet column are neither copied nor counted.
                If UBound(arrSource) >= iTweetCol Then
                    iDuplicateCount(i_GetTriePositionForString(arrSource(iTweetCol), cHashTable, iCitations, iPrevCitations, iHash, False)) += 1
                    ' iHash rises above iMax only when the text was added as a new entry, so only
                    ' the first occurrence is copied.
                    If iHash > iMax Then ' Copy it.
                        iMax = iHash
                        swTarget.WriteLine(cSource)
                    End If
                End If
            End If
            cSource = srSource.ReadLine
        End While
        srSource.Close()
        swTarget.Close()
        Application.DoEvents()

        ' Without a given name the table is named after the target file with
        ' "_duplicateTweets.txt".
        If sTargetDuplicateTableFile Is Nothing OrElse sTargetDuplicateTableFile = "" Then
            sTargetDuplicateTableFile = s_ChopFileNameExtension(sTargetTwitterDataFile) & "_duplicateTweets.txt"
        End If

        Dim swDuplicateInfo As New System.IO.StreamWriter(sTargetDuplicateTableFile)
        swDuplicateInfo.WriteLine("Duplicates" & vbTab & "Tweet")
        ' One row per distinct text; a count of 1 means it occurred once.
        For i = 1 To iHash
            swDuplicateInfo.WriteLine(iDuplicateCount(i) & vbTab & cHashTable(i))
        Next
        swDuplicateInfo.Close()
    End Sub
    Private Sub MakeFilteredVersionOfTwitterDataFileRemoveDuplicateTweetsWithSameTweeter(ByRef sSourceTwitterDataFile As String, ByVal iTweetCol As Integer, ByVal iTweeterCol As Integer, ByRef sTargetTwitterDataFile As String)
        'v4.7 - removes duplicate tweets from the same tweeter in the source file, and makes a distribution table of the duplicate extents
        Dim lInitialSize As Integer = 100000
        Dim cHashTable(lInitialSize) As String
        Dim iCitations(lInitialSize) As Integer
        Dim iPrevCitations(lInitialSize) As Integer, iDuplicateCount(lInitialSize) As Integer
        Dim iHash As Integer, iMax As Integer
        Dim i As Integer

        Dim sSourceFile As String = sSourceTwitterDataFile
        Dim cSource As String
        Dim arrSource() As String
        Dim iMaxColumn As Integer

        ' iMaxColumn is the higher of the two columns, so both are known to exist before use.
        If iTweetCol > iTweeterCol Then
            iMaxColumn = iTweetCol
        Else
            iMaxColumn = iTweeterCol
        End If

        Dim srSource As New System.IO.StreamReader(sSourceFile)
        Dim swTarget As New System.IO.StreamWriter(sTargetTwitterDataFile, True, System.Text.Encoding.UTF8)

        cSource = srSource.ReadLine()
        If Not cSource Is Nothing Then  'Remove header line
            swTarget.WriteLine(cSource)
            cSource = srSource.ReadLine
        End If

        While Not cSource Is Nothing
            If iHash = lInitialSize Then
                lInitialSize *= 2
                ReDim Preserve cHashTable(lInitialSize), iCitations(lInitialSize), iPrevCitations(lInitialSize), iDuplicateCount(lInitialSize)
            End If
            If cSource <> "" Then
                arrSource = cSource.Split(vbTab)
                If UBound(arrSource) >= iMaxColumn Then
                    ' The key is the tweet text followed directly by the tweeter, so the same text
                    ' from different tweeters is kept.
                    iDuplicateCount(i_GetTriePositionForString(arrSource(iTweetCol) & arrSource(iTweeterCol), cHashTable, iCitations, iPrevCitations, iHash, False)) += 1
                    If iHash > iMax Then ' Copy it.
                        iMax = iHash
                        swTarget.WriteLine(cSource)
                    End If
                End If
            End If
            cSource = srSource.ReadLine
        End While
        srSource.Close()
        swTarget.Close()
        Application.DoEvents()
        ' The table name is always derived from the target file; this routine has no parameter to
        ' override it.
        Dim swDuplicateInfo As New System.IO.StreamWriter(s_ChopFileNameExtension(sTargetTwitterDataFile) & "_duplicateTweetTweeters.txt") ' 2.2.0
        swDuplicateInfo.WriteLine("Duplicates" & vbTab & "Tweet")
        For i = 1 To iHash
            swDuplicateInfo.WriteLine(iDuplicateCount(i) & vbTab & cHashTable(i))
        Next
        swDuplicateInfo.Close()
    End Sub

    ''' <summary>
    ''' A date with exactly six space-separated parts is reordered to parts 5, 1, 2, 3, e.g. "Tue
    ''' Jan 15 10:20:30 +0000 2013" gives "2013 Jan 15 10:20:30". Anything else is returned
    ''' unchanged.
    ''' </summary>
    Public Function s_StandardiseTwitterDate(ByVal sDate As String) As String
        Dim sBits() As String

        If sDate.IndexOf(" ") < 0 Then
            Return sDate
        Else
            sBits = sDate.Split(" ")
            If UBound(sBits) <> 5 Then
                Return sDate
            Else
                Return sBits(5) & " " & sBits(1) & " " & sBits(2) & " " & sBits(3)
            End If
        End If
    End Function

    ''' <summary>
    ''' Produces e.g. "2013-01-05T09-07-03Z". Hyphens also separate the time, and the parser below
    ''' reads these fixed offsets.
    ''' </summary>
    Public Function s_ConvertDateToTwitterDate(ByRef dDate As Date) As String
        s_ConvertDateToTwitterDate = CStr(dDate.Year) & "-" & s_PadWithZeros(dDate.Month, 2) & "-" & _
        s_PadWithZeros(dDate.Day, 2) & "T" & s_PadWithZeros(dDate.Hour, 2) & "-" & s_PadWithZeros(dDate.Minute, 2) & "-" & s_PadWithZeros(dDate.Second, 2) & "Z"
    End Function
    ''' <summary>
    ''' Pads on the left to iLength, e.g. (7, 2) gives "07"; longer numbers are kept whole.
    ''' </summary>
    Public Function s_PadWithZeros(ByVal iNumber As Integer, ByVal iLength As Integer) As String
        s_PadWithZeros = Format(iNumber, "0")

        Do While s_PadWithZeros.Length < iLength
            s_PadWithZeros = "0" & s_PadWithZeros
        Loop

    End Function
    ''' <summary>
    ''' Any input it cannot read returns the current time instead of raising an error, so items with
    ''' bad dates are written to today's file rather than counted as errors.
    ''' </summary>
    Public Function d_GetTwitterYouTubeOrScopusOrUnixDate(ByVal sDate As String) As Date
        'Version 2.0.2
        'Convert from YYYY-MM-DDTHH-MM-SSZ format to a DotNet data
        'Also accepts other formats (yyyy or something which DotNet can make sense of)
        'Also accepts YouTube and Scopus publication dates (which can be 4, 6 or 8 bytes long) and Unix dates from Alexa
        'YouTube dates if 4 bytes are published as "YYYY"
        'Scopus dates if 4 bytes are published as "YYYY"
        'Unix dates are strings such as "1357826117"
        Dim iYear As Integer, iMonth As Integer, iDay As Integer
        Dim iHour As Integer, iMin As Integer, iSec As Integer
        Dim dNow As Date

        If sDate Is Nothing OrElse sDate.Length < 4 Then
            d_GetTwitterYouTubeOrScopusOrUnixDate = Now()

        ElseIf sDate.Length = 4 Then
            'YouTube year
            If sDate.IndexOf("1") = 0 OrElse sDate.IndexOf("2") = 0 Then
                Try
                    iYear = Val(sDate)
                    If iYear < 1940 OrElse iYear > 2100 Then
                        Return Now()
                    End If
                    dNow = New DateTime(iYear, 1, 1)
                    Return dNow
                Catch ex As Exception
                    Return Now
                End Try
            Else
                Return Now()
            End If


        Else
            If sDate.IndexOf(" ") < 0 AndAlso sDate.IndexOf("-") >= 0 Then    ' 2.2.0 - only for a date pattern for a date contaning a hyphen, not 2019103058 ART
                'YouTube & Scopus & Unix format
                Try

                    ' Fixed offsets: year 0-3, month 5-6, day 8-9, and time from 11 when long
                    ' enough. "2013-01-05T09-07-03Z" gives 2013-01-05 09:07:03, and "2013-01-05"
                    ' gives midnight.
                    iYear = Val(sDate.Substring(0, 4))
                    iMonth = Val(sDate.Substring(5, 2))
                    iDay = Val(sDate.Substring(8, 2))
                    If sDate.Length >= 17 Then
                        iHour = Val(sDate.Substring(11, 2))
                        iMin = Val(sDate.Substring(14, 2))
                        iSec = Val(Mid(sDate, 18, 2))
                    End If
                Catch ex As Exception
                    Return Now()
                End Try

            ElseIf sDate.IndexOf(" ") < 0 Then ''In version 5.9.5 we process TikTok dates such as 5m ago, 3h ago, 1d ago
                ' All other strings without spaces or hyphens, including all-digit ones, go to
                ' this helper; any exception gives the current time.
                Try
                    dNow = TikTok.d_GetTikTokDate(sDate)
                    iYear = dNow.Year
                    iMonth = dNow.Month
                    iDay = dNow.Day
                    iHour = dNow.Hour
                    iMin = dNow.Minute
                    iSec = dNow.Second
                Catch ex As Exception
                    Return Now()
                End Try
            Else
                'Facebook format
                'May 13, 2011 at 1:59:00pm
                Try

                    ' Month name from characters 4-6, day 8-9, time from 11, year from the last
                    ' four characters. A failure part way leaves the fields read so far.
                    iMonth = i_ConvertMonthNameToNumber(sDate.Substring(4, 3))
                    iDay = Val(sDate.Substring(8, 2))
                    iHour = Val(sDate.Substring(11, 2))
                    iMin = Val(sDate.Substring(14, 2))
                    iSec = Val(sDate.Substring(17, 2))
                    iYear = Val(sDate.Substring(sDate.Length - 4, 4))
                Catch ex As Exception

                End Try
                ' A year below 1900, including 0 from a failed read, falls back to DateTime.Parse
                ' under the current culture.
                If iYear < 1900 Then
                    'Version 1.2.7 - assume starts with "Feb 3 2003" or something like that
                    Try
                        dNow = DateTime.Parse(sDate)
                        Return dNow
                    Catch ex As Exception
                        Return Now()
                    End Try

                End If

            End If
            Try
                ' Out-of-range parts, such as month 0 from an unknown name, make this throw and
                ' give the current time.
                dNow = New DateTime(iYear, iMonth, iDay, iHour, iMin, iSec)
                Return dNow
            Catch ex As Exception
                Return Now()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive; any other text returns 0.
    ''' </summary>
    Public Function i_ConvertMonthNameToNumber(ByRef sMonthName As String) As Integer
        Select Case sMonthName
            Case "Jan"
                i_ConvertMonthNameToNumber = 1
            Case "Feb"
                i_ConvertMonthNameToNumber = 2
            Case "Mar"
                i_ConvertMonthNameToNumber = 3
            Case "Apr"
                i_ConvertMonthNameToNumber = 4
            Case "May"
                i_ConvertMonthNameToNumber = 5
            Case "Jun"
                i_ConvertMonthNameToNumber = 6
            Case "Jul"
                i_ConvertMonthNameToNumber = 7
            Case "Aug"
                i_ConvertMonthNameToNumber = 8
            Case "Sep"
                i_ConvertMonthNameToNumber = 9
            Case "Oct"
                i_ConvertMonthNameToNumber = 10
            Case "Nov"
                i_ConvertMonthNameToNumber = 11
            Case "Dec"
                i_ConvertMonthNameToNumber = 12
        End Select

    End Function
    ''' <summary>
    ''' Numbers outside 1 to 12 give "Non".
    ''' </summary>
    Public Function s_Month(ByVal iMonthNumber As Integer) As String
        Select Case iMonthNumber
            Case 1
                s_Month = "Jan"
            Case 2
                s_Month = "Feb"
            Case 3
                s_Month = "Mar"
            Case 4
                s_Month = "Apr"
            Case 5
                s_Month = "May"
            Case 6
                s_Month = "Jun"
            Case 7
                s_Month = "Jul"
            Case 8
                s_Month = "Aug"
            Case 9
                s_Month = "Sep"
            Case 10
                s_Month = "Oct"
            Case 11
                s_Month = "Nov"
            Case 12
                s_Month = "Dec"
            Case Else
                s_Month = "Non"

        End Select
    End Function
    Private Sub WriteDataToFeedItemHeading(ByRef swOutput As System.IO.StreamWriter, ByRef dDate As Date, ByRef iItemID As Integer, _
                                                  ByRef iFeedID As Integer, ByRef iCitations As Integer, ByRef sExtraInfo As String)
        swOutput.WriteLine(s_MakeFeedItemHeading(dDate, iItemID, iFeedID, iCitations, sExtraInfo, ""))
    End Sub
End Module
