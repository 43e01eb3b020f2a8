' Backs the search form's result browsing and word-association mining.
' InitialiseDateControlFromIndex reads the shared 1-based list of ordered time-series file names
' to pick a date granularity and fill the first-date list. Clicking a result row shows either
' video statistics or the item's text with its author's details in the snippet box, and can flag
' the item as spam or not spam. Key and validation handlers mark parameters as changed or start a
' search on Enter. The three mining routines each run Search(True), then
' CalculateFrequenciesOfAllWordsMatchingSearch, then MakeTopWordsListAndListInTextBox, in that
' order, and save the resulting list.
Imports System.Text.RegularExpressions

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns an empty string when the gender box is blank or "Any"; otherwise returns the choice
    ''' wrapped in square brackets, so "Female" becomes "[Female]".
    ''' </summary>
    Private Function s_GenderText() As String
        If cboGender.Text = "" OrElse cboGender.Text = "Any" Then
            Return ""
        Else
            Return "[" & cboGender.Text & "]"
        End If
    End Function

    Public Sub InitialiseDateControlFromIndex()
        Dim i As Integer
        Dim sDate() As String
        ' Both flags start True. With no files the loop does nothing, the year branch is taken,
        ' and the list ends up empty.
        Dim bYearOnly As Boolean = True
        Dim bMonthOnly As Boolean = True

        'NB if this routine is called it assumes dates have been loaded
        'Decide whether to index by year, month, day or (for Twitter) minute

        '20130325 Add check for year *or* month only
        Try
            For i = 1 To igOrderedTimeSeriesFileCount
                ' A name ending ".1.1" keeps year-only status, such as "2013.1.1". A name ending
                ' only ".1" drops to month level, such as "2013.3.1". Any other ending, such as
                ' "2013.3.15", forces day or minute level and stops the scan, because no later
                ' name can restore either flag.
                If sgOrderedTimeSeriesFileName(i).Substring(sgOrderedTimeSeriesFileName(i).Length - 2) = ".1" Then
                    If sgOrderedTimeSeriesFileName(i).Substring(sgOrderedTimeSeriesFileName(i).Length - 4) <> ".1.1" Then
                        bYearOnly = False
                    End If
                Else
                    bMonthOnly = False
                    bYearOnly = False
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' A name too short for Substring throws, and this catch sends every such case to the
            ' day/minute branch.
            bYearOnly = False
            bMonthOnly = False
        End Try

        'Clear last time list
        cboFirstDate.Items.Clear()

        If bYearOnly Then
            igDateType = igDateTypeYear
            For i = 1 To igOrderedTimeSeriesFileCount
                ' Year entries show the row number and the first four characters of the name, so
                ' "2013.1.1" at position 1 becomes "1: 2013".
                cboFirstDate.Items.Add(i & ": " & sgOrderedTimeSeriesFileName(i).Substring(0, 4))
            Next i
        ElseIf bMonthOnly Then
            igDateType = igDateTypeMonth
            For i = 1 To igOrderedTimeSeriesFileCount
                ' The second dot-separated field is passed to TwitterMonitor.s_Month to form the
                ' month part of the label, after the first four characters.
                sDate = sgOrderedTimeSeriesFileName(i).Split(".")
                cboFirstDate.Items.Add(i & ": " & sgOrderedTimeSeriesFileName(i).Substring(0, 4) & " " & TwitterMonitor.s_Month(sDate(1)))
            Next i
        Else '20130308 Added day level analysis
            ' Only the first file name is measured: more than 10 characters selects minute level,
            ' otherwise day level. In both cases the full name is listed.
            If sgOrderedTimeSeriesFileName(1).Length > 10 Then
                igDateType = igDateTypeMinute
            Else
                igDateType = igDateTypeDay
            End If

            For i = 1 To igOrderedTimeSeriesFileCount
                cboFirstDate.Items.Add(i & ": " & sgOrderedTimeSeriesFileName(i))
            Next i
        End If

        ' The guard stops SelectedIndex = 0 from being set on an empty list, where it would throw.
        If igOrderedTimeSeriesFileCount > 0 Then
            cboFirstDate.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' iVideoPos indexes the parallel YouTubeV3 arrays. The source is matched by substring, and
    ''' "YouTube" is tested first. If neither source matches, the snippet and link are left as they
    ''' were. sUser is only read, to build the TikTok address.
    ''' </summary>
    Private Sub ShowVideoInfoInSnippet(ByVal iVideoPos As Integer, ByRef sUser As String)
        Dim sURL As String
        If twitter.sgDataSource.IndexOf("YouTube") >= 0 Then
            sURL = "https://www.youtube.com/watch?v=" & YouTubeV3.sgYouTubeV3IdList(iVideoPos)
            ' The snippet shows the watch URL, the title, matching comments over total comments,
            ' and the matching proportion to six decimals.
            txtSnippet.Text = sURL & vbCrLf & vbCrLf & YouTubeV3.sgYouTubeV3IdTitle(iVideoPos) & vbCrLf & vbCrLf & "Matching comments: " & YouTubeV3.igYouTubeV3IdMatchingComments(iVideoPos) & " / " & YouTubeV3.igYouTubeV3IdComments(iVideoPos) & vbCrLf & vbCrLf & "Proportion matching: " & Format(YouTubeV3.fgYouTubeV3IdMatchingCommentsProportion(iVideoPos), "0.000000")
            lnkResourceLink.Text = "Watch video " & YouTubeV3.sgYouTubeV3IdList(iVideoPos)
            sgResourceLink = sURL
            lnkResourceLink.Visible = True
        ElseIf twitter.sgDataSource.IndexOf("TikTok videos") >= 0 Then
            sURL = "https://www.tiktok.com/@" & sUser & "/video/" & YouTubeV3.sgYouTubeV3IdList(iVideoPos) & "?lang=en"
            txtSnippet.Text = sURL & vbCrLf & vbCrLf & YouTubeV3.sgYouTubeV3IdTitle(iVideoPos) & vbCrLf

            lnkResourceLink.Text = "Watch video " & YouTubeV3.sgYouTubeV3IdList(iVideoPos)
            sgResourceLink = sURL
            lnkResourceLink.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Shows the item behind the selected row. The Static flag is set before Application.DoEvents
    ''' and cleared at the end, so selection events raised while this runs, including those from the
    ''' spam re-search, return at once.
    ''' </summary>
    Private Sub lstFeedItems_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFeedItems.SelectedIndexChanged
        Static bListIsChanging As Boolean = False
        Dim sFullItem, sCitationCount As String
        Dim iFeed, iFeedItemIDForSQLDB, iDayNum, iPos As Integer

        'This routine shows data related to a particular item
        'It uses the list of items for the latest *current* date or date range
        '...which is generated by the search routine

        'Abort if routine called when settings mean it isn't really wanted, e.g. list being refreshed
        '20170728 often this routine is called erroneously after the search routine is run
        '... it seems to require a boolean flag to avoid it changing selected index which then stuffs up this routine
        If bListIsChanging Then Exit Sub

        ' Row 0 and the "no selection" value −1 are both ignored.
        If lstFeedItems.SelectedIndex < 1 Then Exit Sub
        sCitationCount = ""

        Cursor = Cursors.WaitCursor
        bListIsChanging = True
        Application.DoEvents()
        ' igDisplayedListRSSItemID maps the list row to the stored ID. In video mode that ID is
        ' used as a video position into the YouTubeV3 arrays instead of as an item ID.
        iFeedItemIDForSQLDB = igDisplayedListRSSItemID(lstFeedItems.SelectedIndex)
        LoadAllItemFeedIndexes()

        If chkSearchByVideo.Checked = True Then
            ' The video's user is the feed of the first item that belongs to the video.
            iFeed = igFeedOfItem(Array.IndexOf(YouTubeV3.igYouTubeCommentVideoID, iFeedItemIDForSQLDB))
            ' The topic of the feed found for the video's first comment is passed as the user
            ' name, which the TikTok URL needs.
            ShowVideoInfoInSnippet(iFeedItemIDForSQLDB, modRSSData.sgFeedTopic(iFeed))
        Else
            Dim sItem As String
            Dim sVideoTitle As String

            iFeed = igFeedOfItem(iFeedItemIDForSQLDB)

            If chkShowRawFeed.Checked = True Then
                'Get info directly from the raw time series file
                Dim sRSSFile As String

                ' The item's day number selects the time-series file name, and the raw file path
                ' is built as data folder + active project + "time series plain text\" + name +
                ' ".xml".
                iDayNum = modRSSTimeSeries.i_DayOfItem(iFeedItemIDForSQLDB)
                sRSSFile = modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "time series plain text\" & modRSSTimeSeries.sgOrderedTimeSeriesFileName(iDayNum) & ".xml"

                sFullItem = modSingleFeedAnalysis.s_GetFeedItem(sRSSFile, iFeedItemIDForSQLDB)

                'See "Debug 20150227.docx"
                If sFullItem.IndexOf("&amp;") >= 0 Then sFullItem = sFullItem.Replace("&amp;", "&")

                'Parse youtube video info, if it is present
                iPos = sFullItem.IndexOf("<!--Info ")
                ' A marker found at position 0 is not treated as present.
                If iPos > 0 Then
                    ' This branch needs an exact "YouTube" source, unlike the substring test in
                    ' ShowVideoInfoInSnippet.
                    If twitter.sgDataSource = "YouTube" Then
                        ' Adding 9 skips the length of the "<!--Info " marker.
                        iPos = iPos + 9
                        Dim iEndPos = sFullItem.IndexOf("-->", iPos)
                        Dim iVIDPos = sFullItem.IndexOf("|", iPos)
                        If iEndPos > iVIDPos And iVIDPos > 0 Then
                            sItem = sFullItem.Substring(iPos, iVIDPos - iPos).Trim
                            sVideoTitle = sFullItem.Substring(iVIDPos + 1, iEndPos - iVIDPos - 1).Trim
                            If sVideoTitle = "" Then sVideoTitle = sItem
                            ' The link label is cut to its first 100 characters. sgResourceLink
                            ' keeps the full address.
                            If sVideoTitle.Length > 100 Then
                                lnkResourceLink.Text = sVideoTitle.Substring(0, 100)
                            Else
                                lnkResourceLink.Text = sVideoTitle
                            End If
                            ' An item already containing "://" is used as a complete URL instead
                            ' of being treated as a video ID.
                            If sItem.IndexOf("://") > 0 Then
                                sgResourceLink = sItem
                            Else
                                sgResourceLink = "https://www.youtube.com/watch?v=" & sItem
                            End If

                        Else
                            ' Clearing sgResourceLink here prevents a link from an earlier item
                            ' from being reused.
                            sgResourceLink = ""
                            lnkResourceLink.Text = "No resource found"
                        End If

                    End If
                End If

                'Set resource link
                If twitter.sgDataSource = "Twitter" Then
                    ' For Twitter, the feed URL field is appended to the twitter.com address to
                    ' form the link.
                    lnkResourceLink.Text = modRSSData.sgFeedURL(iFeed)
                    sgResourceLink = "https://twitter.com/" & modRSSData.sgFeedURL(iFeed)
                End If

            Else
                'Get info from text file representation - good for news
                Dim iLookAheadThreshold, iLookAheadSuccesses, iLookAheadFailures As Integer

                ' The threshold of 400 and the two zeroed counters are passed by reference to
                ' GetRSSItemFromID. This method does not read them afterwards.
                iLookAheadThreshold = 400
                iLookAheadSuccesses = 0
                iLookAheadFailures = 0
                modRSSItemsIndex.GetRSSItemFromID(iFeedItemIDForSQLDB, sFullItem, iLookAheadThreshold, iLookAheadSuccesses, iLookAheadFailures)

                ' Only the text-file path passes through DeFormatHashtagsAndAtsAndDollars;
                ' raw-file text is shown as read.
                DeFormatHashtagsAndAtsAndDollars(sFullItem)
            End If

            Dim sPostDate As String
            Dim dItemDate As Date, iItemID, iFeedID, iCitations As Integer
            Dim bNoFeedCountWarnings As Boolean

            ' sExtraInfo and sPostDate are read after the heading call below, so they hold
            ' whatever that call leaves in them, or their defaults.
            Dim sExtraInfo As String = ""

            'Tidy data 20170830
            If sFullItem = "" Then
                ' An empty item skips heading extraction, so the post date stays empty and no
                ' extra information line appears.
                sFullItem = "*No text - this indicates either duplicate contents (not indexed) or non-ASCII characters."
            Else
                modSingleFeedAnalysis.ExtractDataFromFeedItemHeading(sFullItem, dItemDate, iItemID, iFeedID, iCitations, bNoFeedCountWarnings, sExtraInfo, sPostDate)
            End If

            If sExtraInfo <> "" Then
                ' sVideoTitle is set only by the raw YouTube branch. Elsewhere it is Nothing,
                ' which VB compares equal to "", so the labelled extra-info form is used instead.
                If sVideoTitle <> "" Then
                    sExtraInfo = "Video: " & sVideoTitle & vbCrLf & "URL: " & sgResourceLink & vbCrLf
                Else
                    sExtraInfo = sgMozExtraInfoName & sExtraInfo & vbCrLf
                End If
            End If

            ' Everything up to the last "-->" is removed, plus one further character, because of
            ' the +4. A "-->" at position 0 is not removed.
            iPos = sFullItem.LastIndexOf("-->")
            'Get item minus all Mallet information
            If iPos > 0 Then sFullItem = sFullItem.Substring(iPos + 4)
            ' Snippet body text is capped at 2000 characters.
            If Len(sFullItem) > 2000 Then
                sFullItem = sFullItem.Substring(0, 2000)
            End If
            Try
                ' The citation count is indexed by item ID and appended after the retweets label
                ' only when the citation array has been built.
                If Not modSingleFeedAnalysis.igFeedItemCitations Is Nothing Then
                    'NB match citations are deleted in the search routine by default
                    sCitationCount = twitter.sgRetweetsName & modSingleFeedAnalysis.igFeedItemCitations(iFeedItemIDForSQLDB)
                End If

                Dim sCountry = modRSSData.sgFeedCountry(iFeed)
                ' The country is shown only when known, as " From: <country>" after the author
                ' name.
                If sCountry <> "" Then sCountry = " From: " & sCountry
                'Description and age from Social Media search
                Dim sDescriptionAge As String
                If modRSSData.sgFeedDescription Is Nothing = False Then
                    Try
                        ' Regex.Unescape throws on malformed escapes. The empty catch then leaves
                        ' the description out. Concatenating to a Nothing string still works
                        ' because VB treats Nothing as "".
                        sDescriptionAge = "User info: " & Regex.Unescape(modRSSData.sgFeedDescription(iFeed)) & vbCrLf
                    Catch ex As Exception

                    End Try
                End If
                If Not (modRSSData.igFeedAge Is Nothing) Then
                    ' A negative age means no age line is shown.
                    If modRSSData.igFeedAge(iFeed) >= 0 Then
                        Try
                            sDescriptionAge = sDescriptionAge & vbCrLf & "User age: " & modRSSData.igFeedAge(iFeed) & vbCrLf
                        Catch ex As Exception

                        End Try
                    End If
                End If
                ' Snippet order: author-type label with feed number, cleaned topic, source URL,
                ' author name with country, user info and age, item number with citations, post
                ' date, extra info, then the item text.
                txtSnippet.Text = twitter.sgAuthorTypeName & Format(iFeed) & " Info:" & vbCrLf & _
                        sgMozLabelName & TwitterMonitor.s_CleanedSearchQuery(modRSSData.sgFeedTopic(iFeed)) & vbCrLf & _
                        sgMozSourceName & modRSSData.sgFeedURL(iFeed) & vbCrLf & _
                        sgMozAuthorName & modRSSData.sgFeedName(iFeed) & sCountry & vbCrLf & _
                        sDescriptionAge & vbCrLf & _
                        twitter.sgItemNameHash & Format(iFeedItemIDForSQLDB) & sCitationCount & vbCrLf & _
                        "Posted: " & sPostDate & vbCrLf & _
                        sExtraInfo & vbCrLf & _
                        sFullItem

                If optRegisterClickedSearchResultsAsSpam.Checked Then
                    ' The spam flag changes only when the item's state differs from the selected
                    ' option. When it does change, the spam warning is shown, the save button
                    ' turns red, and BooleanWordSearch(2, True, 0, "") is re-run while
                    ' bListIsChanging still blocks selection events.
                    If bgItemIsSpam(iFeedItemIDForSQLDB) = False Then
                        bgItemIsSpam(iFeedItemIDForSQLDB) = True
                        FlickrSpamWarning()
                        cmdSaveSpamList.ForeColor = Color.Red
                        BooleanWordSearch(2, True, 0, "")
                    End If
                ElseIf optRegisterClickedSearchResultsAsNotSpam.Checked Then
                    If bgItemIsSpam(iFeedItemIDForSQLDB) Then
                        bgItemIsSpam(iFeedItemIDForSQLDB) = False
                        FlickrSpamWarning()
                        cmdSaveSpamList.ForeColor = Color.Red
                        BooleanWordSearch(2, True, 0, "")
                    End If
                End If

            Catch ex As Exception
                ' Because the catch does not exit, the cursor and the re-entry flag are still
                ' reset after an error.
                MsgBox("System error - perhaps with feed IDs?" & vbCrLf & ex.Message)
            End Try
        End If

        Cursor = Cursors.Default
        bListIsChanging = False

    End Sub

    Private Sub txtFeedIDToMatch_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFeedIDToMatch.TextChanged
        ' Any edit sets the shared bgParameterChange flag.
        bgParameterChange = True
    End Sub

    Private Sub txtFeedIDToMatch_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFeedIDToMatch.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter runs the search exactly as a click on cmdSearch would.
        If KeyAscii = 13 Then
            cmdSearch_Click(cmdSearch, New System.EventArgs())
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub txtFirstFeedToShow_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtFirstFeedToShow.Validating
        ' Cancel is read and written back unchanged, so this validation never blocks focus leaving
        ' the box. It only selects the first-item-ID option and flags a parameter change.
        Dim Cancel As Boolean = eventArgs.Cancel
        optUseFirstItemID.Checked = True
        bgParameterChange = True
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub txtSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.Click
        ClearSearchTextBoxIfNecessary()
    End Sub

    Private Sub ClearSearchTextBoxIfNecessary()
        ' Clears the box only while it still shows the placeholder prompt, so a real query is
        ' never erased.
        If txtSearch.Text = "[click to enter query]" Then txtSearch.Text = ""
    End Sub

    Private Sub txtSearch_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        Dim KeyAscii As Short
        Try
            KeyAscii = Asc(eventArgs.KeyChar)

            If KeyAscii = 13 Then
                cmdSearch_Click(cmdSearch, New System.EventArgs())
            Else
                ' Any key other than Enter disables Next and Previous, because the typed query no
                ' longer matches the results being paged.
                cmdNext.Enabled = False
                cmdPrevious.Enabled = False
            End If
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function b_EnteredBooleanExpressionIsOK() As Boolean
        ' Any round bracket rejects the expression with a message. Every other expression is
        ' accepted here.
        If InStr(txtSearch.Text, "(") > 0 Or InStr(txtSearch.Text, ")") > 0 Then
            MsgBox("Your Boolean expression must not contain brackets!")
            Return False
        End If

        Return True
    End Function

    Private Sub frmSearch_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Runs on every repaint, so the sentiment and citation panels follow the currently loaded
        ' data.
        ShowSentimentIfNecessary()
    End Sub

    Private Sub ShowSentimentIfNecessary()
        'Done in real time as the Paint event is triggered
        'Show the sentiment analysis control only if there is emotional content
        gpbSentiment.Visible = bgEmoLoaded

        'Show the citations control only if there is citation data included
        If gpbCitations.Visible = False Then
            ' The citations panel is only ever shown here, never hidden. The maximum is copied
            ' into txtMaxCitations only while that box is empty.
            If modSingleFeedAnalysis.igMaxCitations > 0 Then
                gpbCitations.Visible = True
                If txtMaxCitations.Text = "" Then txtMaxCitations.Text = modSingleFeedAnalysis.igMaxCitations
            End If
        End If
    End Sub

    Private Sub txtFeedIDToMatch_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFeedIDToMatch.Validating
        'Accept null for all feeds or number, otherwise looks up the feed name in the database
        Dim iFeed As Integer

        Try
            ' A blank value, or any value Val reads as non-zero, is accepted unchanged. "12abc"
            ' gives 12 and is kept. "0" or "news" is instead looked up as a feed name.
            If txtFeedIDToMatch.Text = "" Then
                Exit Sub
            ElseIf Val(txtFeedIDToMatch.Text) <> 0 Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        iFeed = modRSSData.i_GetIDForFeedName(txtFeedIDToMatch.Text)
        If iFeed > 0 Then
            ' A recognised name is replaced by its feed ID. Otherwise e.Cancel keeps focus in the
            ' box.
            txtFeedIDToMatch.Text = iFeed
        Else
            MsgBox("The Feed ID to match cell must be either a number or blank" & vbCrLf & "You did not enter the name of a recognised feed either (search is case-sensitive)")
            e.Cancel = True
        End If
    End Sub

    Private Sub txtMinFreqForWordCounts_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinFreqForWordCounts.TextChanged
        ' Val gives 0 for non-numeric text, so the shared minimum becomes 0 while the box holds
        ' text such as "abc".
        WordFrequencyComparison.igMatchingWordIDListMinFreq = Val(txtMinFreqForWordCounts.Text)
    End Sub

    Private Sub txtWordsToShow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWordsToShow.TextChanged
        ' The shared display maximum follows the box the same way: non-numeric text gives 0.
        WordFrequencyComparison.igMatchingWordsToShowMax = Val(txtWordsToShow.Text)
    End Sub

    Private Sub cmdWordFrequenciesForAllMatches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWordFrequenciesForAllMatches.Click
        ' This Static value persists for the form instance, so ResetTextFrequencyLimits runs only
        ' on the first click.
        Static bMinuteSearchEventDisabled As Boolean
        Dim sDefaultText As String = Me.Text
        txtWordFrequencyOfMatches.Text = "Working..."
        Application.DoEvents()
        ClearSearchTextBoxIfNecessary()
        ShowSelectedSubproject()

        If bMinuteSearchEventDisabled = False Then
            ResetTextFrequencyLimits()
            bMinuteSearchEventDisabled = True
        End If

        Cursor = Cursors.WaitCursor
        EnableClickablePartsOfScreen(False)
        ' The results box is hidden and the screen disabled while the search and counting run,
        ' because Application.DoEvents lets other events through.
        txtWordFrequencyOfMatches.Visible = False
        Application.DoEvents()
        ' Search(True) runs before the count, and the count reads the query text again itself.
        Search(True)

        'Count words once...
        CalculateFrequenciesOfAllWordsMatchingSearch(txtSearch.Text)
        Text = "Finding relative frequencies of all words"
        Application.DoEvents()
        MakeTopWordsListAndListInTextBox(txtWordFrequencyOfMatches, bgSubProjectSelected, False)
        If chkAutomaticallyUpdateListWithNewQueries.Checked Then
            ' The list is shown in black when it updates automatically with new queries, and in
            ' purple otherwise.
            txtWordFrequencyOfMatches.ForeColor = Color.Black
        Else
            txtWordFrequencyOfMatches.ForeColor = Color.Purple
        End If
        txtWordFrequencyOfMatches.BackColor = Color.White

        Try
            If bgAlwaysSaveMineAssociationToFile Then
                'Always save to file in the reports folder
                SaveTextToNextFreeNumberedFilename(txtWordFrequencyOfMatches.Text, sgReportsFolder & "\" & s_RemoveStrangeCharacters(txtSearch.Text) & " " & s_FilterDescription() & " " & txtMinFreqForWordCounts.Text & "-" & txtMaxFreqForWordCounts.Text & "_.txt")
            End If
        Catch ex As Exception
            MsgBox("Could not save word association results ")
        End Try

        Text = sDefaultText

        Cursor = Cursors.Default
        EnableClickablePartsOfScreen(True)
        txtWordFrequencyOfMatches.Visible = True
        ShowSelectedSubproject()
        ResetGraphPositionsAndScrollToTop()

    End Sub

    ''' <summary>
    ''' Mines word associations once per project label. Each label is placed in cboFeedTypeName
    ''' before Search(True) runs, and that box keeps the last label when the loop ends.
    ''' </summary>
    Public Sub WordFrequenciesForLabelMatches()
        'Run Mine Assoc for each project label
        Dim sDefaultText As String = Me.Text
        Dim sSaveFile As String
        Dim i, iNumber As Integer
        Dim sLabelList() As String
        Dim iFrequencyList(), iFeedFrequencyList() As Integer
        Dim iVocabularyFrequencyList() As Integer

        txtWordFrequencyOfMatches.Text = "Working..."
        Application.DoEvents()
        ClearSearchTextBoxIfNecessary()
        ShowSelectedSubproject()

        Cursor = Cursors.WaitCursor
        EnableClickablePartsOfScreen(False)
        txtWordFrequencyOfMatches.Visible = False
        Application.DoEvents()

        mdiMain.GetTrieOfLabelsInProjectAndFrequencies(sLabelList, iFrequencyList, iFeedFrequencyList, iVocabularyFrequencyList, iNumber)
        ' With no labels, the cursor, screen and results box are restored. "Working..." stays
        ' shown and no report view opens.
        If iNumber < 1 Then
            Cursor = Cursors.Default
            EnableClickablePartsOfScreen(True)
            txtWordFrequencyOfMatches.Visible = True
            Exit Sub
        End If
        ' The label arrays are used from index 1 to iNumber.
        For i = 1 To iNumber
            Text = "Mining associations for " & sLabelList(i)
            cboFeedTypeName.Text = sLabelList(i)
            Application.DoEvents()
            Search(True)

            CalculateFrequenciesOfAllWordsMatchingSearch(txtSearch.Text)
            MakeTopWordsListAndListInTextBox(txtWordFrequencyOfMatches, bgSubProjectSelected, False)
            If chkAutomaticallyUpdateListWithNewQueries.Checked Then
                txtWordFrequencyOfMatches.ForeColor = Color.Black
            Else
                txtWordFrequencyOfMatches.ForeColor = Color.Purple
            End If

            ' With min 2, max 10, label "sport" and i = 3, the file is "Mine Assoc2-10 sport
            ' l3_.txt". A label that makes the name invalid is dropped, giving "Mine Assoc2-10
            ' l3_.txt".
            sSaveFile = sgReportsFolder & "\Mine Assoc" & txtMinFreqForWordCounts.Text & "-" & txtMaxFreqForWordCounts.Text & " " & sLabelList(i) & " l" & i & "_.txt"
            If b_IsValidFileName(sSaveFile) = False Then
                sSaveFile = sgReportsFolder & "\Mine Assoc" & txtMinFreqForWordCounts.Text & "-" & txtMaxFreqForWordCounts.Text & " l" & i & "_.txt"
            End If
            SaveTextToNextFreeNumberedFilename(txtWordFrequencyOfMatches.Text, sSaveFile)
        Next


        Text = sDefaultText

        Cursor = Cursors.Default
        EnableClickablePartsOfScreen(True)
        txtWordFrequencyOfMatches.Visible = True
        ShowSelectedSubproject()
        ResetGraphPositionsAndScrollToTop()
        ViewReports()
    End Sub

    ''' <summary>
    ''' Mines word associations once per time-series file. The query is overwritten with "[i]" for
    ''' each index, and the box is left holding the last one.
    ''' </summary>
    Public Sub WordFrequenciesForDailyMatches()
        'Run Mine Assoc for each day, saving each result to its own file
        Dim sDefaultText As String = Me.Text
        Dim i As Integer

        txtWordFrequencyOfMatches.Text = "Working..."
        Application.DoEvents()
        ClearSearchTextBoxIfNecessary()
        ShowSelectedSubproject()

        Cursor = Cursors.WaitCursor
        EnableClickablePartsOfScreen(False)
        txtWordFrequencyOfMatches.Visible = False
        Application.DoEvents()

        For i = 1 To igOrderedTimeSeriesFileCount
            txtSearch.Text = "[" & i & "]"
            Application.DoEvents()
            Search(True)

            CalculateFrequenciesOfAllWordsMatchingSearch(txtSearch.Text)
            Text = "Finding relative frequencies of all words"
            Application.DoEvents()
            MakeTopWordsListAndListInTextBox(txtWordFrequencyOfMatches, bgSubProjectSelected, False)
            If chkAutomaticallyUpdateListWithNewQueries.Checked Then
                txtWordFrequencyOfMatches.ForeColor = Color.Black
            Else
                txtWordFrequencyOfMatches.ForeColor = Color.Purple
            End If

            ' With min 2, max 10 and i = 5, the name is "Mine Assoc2-10d5_.txt"; no space comes
            ' before "d".
            SaveTextToNextFreeNumberedFilename(txtWordFrequencyOfMatches.Text, sgReportsFolder & "\Mine Assoc" & txtMinFreqForWordCounts.Text & "-" & txtMaxFreqForWordCounts.Text & "d" & i & "_.txt")
        Next

        Text = sDefaultText

        Cursor = Cursors.Default
        EnableClickablePartsOfScreen(True)
        txtWordFrequencyOfMatches.Visible = True
        ShowSelectedSubproject()
        ResetGraphPositionsAndScrollToTop()
        ViewReports()
    End Sub

    ''' <summary>
    ''' Fills the shared matching-word frequency list. It finds the items matching sSearch, applies
    ''' the on-screen filters, and streams each item's word IDs into the list. sSearch is ByVal, so
    ''' the stemming and formatting below never alter the caller's query text.
    ''' </summary>
    Private Sub CalculateFrequenciesOfAllWordsMatchingSearch(ByVal sSearch As String)
        'Calculate word frequencies for all items matching the current Boolean search expression that satisfy additional filters
        LoadSubProjectIfSpecified()
        Dim iQueryWordID() As Integer 'word IDs of the query
        Dim iQueryWordIDCount As Integer
        Dim iTimeSlice() As Integer 'ItemIDs of matching items
        Dim iNumberOfItemsInList, iMaxArraySize, i, iFeed, iMinAtStart, iMaxAtEnd, iCloseBracketPos As Integer

        LoadVocabItemCountsIfNecessary(Me)

        sSearch = LCase(sSearch)
        ' The restart flag is set before any words are added.
        WordFrequencyComparison.bgRestartWordFrequencyList = True
        ' Val makes a blank or non-numeric feed box 0, and 0 skips both the feed-index load and
        ' the feed filter.
        iFeed = Val(Me.txtFeedIDToMatch.Text)

        If iFeed > 0 Then LoadIndexOfFeedsOfAllItemsFromFile()

        'Process single words so that plurals are impossible but singulars with apostrophes (dashes in Flickr tags) are included
        If TextProcessing.bgBasicStemmingNoPlurals = True Then RemoveAllPlurals(sSearch)

        'Porter stem the words in the search so that plurals etc. can be included
        '20121123 moved here so that stemming is done before the words are checked for negatives that have to be added
        If TextProcessing.bgPorterWordStemming = True Then PorterAlgorithmWordList(sSearch)

        FormatHashtagsAndAtsAndDollars(sSearch)

        'iMinAtStart is the minimum start date, iMaxAtEnd is the highest end date
        iCloseBracketPos = sSearch.IndexOf("]")
        ' The date range is read only when "]" appears after position 0. "[3]" qualifies, with "]"
        ' at index 2. Otherwise iMinAtStart and iMaxAtEnd stay 0 for the filter call.
        If iCloseBracketPos > 0 Then
            GetDateRangeFromSearch(sSearch, iMinAtStart, iMaxAtEnd)
        End If

        'Standard code to get set of items containing words in Boolean search expression sSearch
        modRSSItemsIndex.GetArrayOfRSSItemsContainingBooleanString(sSearch, iQueryWordID, iQueryWordIDCount, iTimeSlice, iNumberOfItemsInList, iMaxArraySize, iFeed, Nothing)

        'NB although ItemIDs always increase monotonically within one file (e.g. through Twitter tracking)
        ' this is not always true when there are multiple files being loaded into the one array
        TwitterMonitor.FilterOutUnwantedMatchesUsingOnscreenFilters(iMinAtStart, iMaxAtEnd, iTimeSlice, iNumberOfItemsInList, Me)

        Dim iOneArrayLength As Integer = 100000 'MUST dimension this as large as number of words in article per file (most that will be extracted)

        ' Declaring upper bound 100000 gives 100001 slots, 0 to 100000, reused for every item.
        Dim iItemWordID(iOneArrayLength) As Integer
        Dim iSize As Integer


        ProgressBarStart(iNumberOfItemsInList)
        For i = 1 To iNumberOfItemsInList
            iSize = 0
            ' iSize is reset before each read, and False keeps the sequential reader open between
            ' items.
            modRSSItemsIndex.GetRSSItemFromIDFastForwardSequential_Array(iTimeSlice(i), iItemWordID, iSize, iOneArrayLength, False)
            ' Caps the count passed on at the buffer's upper bound, so at most 100000 word IDs
            ' from one item are added.
            If iSize > 100000 Then iSize = 100000

            'Highly optimised routine that adds each word ID to the global matching word frequency list
            WordFrequencyComparison.AddItemWordsToGlobalMatchingWordFrequencyList(iItemWordID, iSize)

            If i Mod 100 = 0 Then
                ' Updates every 100 items. At item 200 of 800 the title shows "200/800 (25.0%)".
                Text = i & "/" & iNumberOfItemsInList & " (" & Format(i / iNumberOfItemsInList, "0.0%") & ")"
                ProgressBarContinue(i)
                Application.DoEvents()
            End If
        Next i

        'Sending an invalid item ID closes the files and frees resources
        modRSSItemsIndex.GetRSSItemFromIDFastForwardSequential_Array(0, Nothing, Nothing, Nothing, True)

        ProgressBarStop()
    End Sub

End Class
