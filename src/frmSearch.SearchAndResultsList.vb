Imports MozdehTwitterTimeSeriesAnalysis.modRSSData
Imports MozdehTwitterTimeSeriesAnalysis.modRSSItemFeedIndex
Imports MozdehTwitterTimeSeriesAnalysis.modRSSItemsIndex
Imports System.Text.RegularExpressions
Imports System.Math
Imports MozdehTwitterTimeSeriesAnalysis.Twitter
Imports MozdehTwitterTimeSeriesAnalysis.WordFrequencyComparison
Imports System.IO
Imports MozdehTwitterTimeSeriesAnalysis.modSubProject
Imports MozdehTwitterTimeSeriesAnalysis.modRSSTimeSeries
Partial Friend Class frmSearch
	Inherits System.Windows.Forms.Form

    ' Whether the page of results shown has a page after it and a page before it: controls
    ' enabled again after a job enable Next and Previous only where there is such a page.
    Private bgNextPageExists As Boolean
    Private bgPreviousPageExists As Boolean

    'Citation graph variables

    'Time series variables to date time values of matches

    'Time series graph drawing flag

    'CONTROLS

    'THIS SUB SHOWS AN ARRAY OF DOCUMENT IDs IN THE LIST BOX
    Private Sub ShowItemsInListBox(ByRef iItemID() As Integer, ByRef iResultsIndex() As Integer, ByRef iItemIDCount As Integer, Optional ByRef iWordIDToHighlight As Integer = 0, Optional ByRef iButtonClicked As Integer = 0, Optional ByRef iSpam As Integer = 0)
        'iButtonClicked: 0 new search; 1 next page; -1 previous page; 2 show current page
        'PURPOSE: Show the next page of Feed Items in the listbox, or the previous page if iButtonClicked is -1
        Static iFirstResultDisplayID As Integer
        Dim iResultsID, iResultsSelectionSpan, iLastResultDisplayID, iShownItemID, iAdvance As Integer
        Dim sEmo As String
        Dim iFirstDateID As Integer
        Dim iDay As Integer

        ' Val gives 0 for empty or non-numeric text, so the page size falls back to 37.
        iResultsSelectionSpan = Val(Me.txtNumberOfResultsToShow.Text)
        If iResultsSelectionSpan = 0 Then iResultsSelectionSpan = 37

        Select Case iButtonClicked
            Case 0 'if the first item to show should be at a particular date or id
                If optUseFirstItemID.Checked Then
                    'reset the start ID
                    iFirstResultDisplayID = Val(Me.txtFirstFeedToShow.Text)
                    ' An out-of-range start is reset to 1, and the box is updated to show the
                    ' corrected value.
                    If iFirstResultDisplayID < 1 Or iFirstResultDisplayID > iItemIDCount Then
                        iFirstResultDisplayID = 1
                        Me.txtFirstFeedToShow.Text = "1"
                    End If
                Else 'if the user has specified a day to start with
                    iFirstDateID = cboFirstDate.SelectedIndex + 1
                    iFirstResultDisplayID = i_GetIDOfFirstItemOnOrBeforeDay(iItemID, iItemIDCount, iFirstDateID)
                    If iFirstResultDisplayID < 1 Then iFirstResultDisplayID = 1 'in case the iFirstDateID is 0
                End If
            Case 1 'next
                ' Next is not clamped here. It relies on cmdNext being disabled once the last
                ' result is on screen.
                iFirstResultDisplayID = iFirstResultDisplayID + iResultsSelectionSpan
            Case -1 'previous
                iFirstResultDisplayID = iFirstResultDisplayID - iResultsSelectionSpan
                If iFirstResultDisplayID < 1 Then iFirstResultDisplayID = 1
            Case 2 'current
        End Select

        'get the ID of the last document to show
        iLastResultDisplayID = iFirstResultDisplayID + iResultsSelectionSpan - 1
        ' The last ID is first + span - 1. For example, a first ID of 38 with a span of 37 ends at
        ' 74, or at the result count if that is smaller.
        If iLastResultDisplayID > iItemIDCount Then iLastResultDisplayID = iItemIDCount
        If iLastResultDisplayID < iItemIDCount Then
            Me.cmdNext.Enabled = True
        Else
            Me.cmdNext.Enabled = False
        End If
        If iFirstResultDisplayID > 1 Then
            Me.cmdPrevious.Enabled = True
        Else
            Me.cmdPrevious.Enabled = False
        End If
        bgNextPageExists = iLastResultDisplayID < iItemIDCount
        bgPreviousPageExists = iFirstResultDisplayID > 1
        Me.lstFeedItems.Items.Clear()
        igDisplayedListRSSItemCount = 0 'in case file is removed

        'For each item in the full index, if the item is a matching result, path the id to the list of articles to be displayed
        If bgEmoLoaded Then sEmo = "|+|-" Else sEmo = ""
        Me.lstFeedItems.Items.Add("ID         " & sEmo & " | " & s_DateUnitsCaps() & "            Text (abbreviated) Click Next Page ^ for more")

        '==========================================================
        'Populate list with items at locations in iResultsIndex starting from iFirstResultDisplayID
        iAdvance = (iFirstResultDisplayID - 1) \ iResultsSelectionSpan
        ' iAdvance, set just above, is the zero-based page number from integer division. With a
        ' span of 37, first IDs 1, 38 and 75 give pages 0, 1 and 2, and a first ID of 20 gives
        ' page 0.
        Dim sText, sSpamNameList, sEmoName As String
        Dim iItemWordID As Integer()
        Dim iItemUBound As Integer
        For iResultsID = iFirstResultDisplayID To iLastResultDisplayID
            iItemUBound = 0
            iShownItemID = iItemID(iResultsIndex(iResultsID))
            'get the item, and just metadata if a large list (metadata and wordlist are not required in this search)
            GetRSSItemFromIDFastForwardSequential(iShownItemID, sText, iItemWordID, iItemUBound, 100, iWordIDToHighlight, 0)
            If sText IsNot Nothing Then
                If chkHideHashtagsAndAts.Checked Then RemoveHashtagsAndAtsAndDollars(sText, True, True, True) Else RemoveHBeforeHashtagsABeforeAtSBeforeDollar(sText)
            Else
                sText = ""
            End If

            ' iSpam 1 marks every item on the page as spam, and -1 unmarks them. 0 leaves the
            ' flags unchanged.
            If iSpam = 1 Then
                If bgItemIsSpam(iShownItemID) = False Then
                    bgItemIsSpam(iShownItemID) = True
                End If
            ElseIf iSpam = -1 Then
                If bgItemIsSpam(iShownItemID) Then
                    bgItemIsSpam(iShownItemID) = False
                End If
            End If

            iDay = i_DayOfItem(iShownItemID)

            If bgEmoLoaded Then sEmoName = "|" & igItemPosEmo(iShownItemID) & "|" & igItemNegEmo(iShownItemID) Else sEmoName = ""

            If Not bgItemIsSpam Is Nothing Then If bgItemIsSpam(iShownItemID) Then sSpamNameList = "|s" Else sSpamNameList = ""

            ' IDs are zero-padded to six digits, so 42 shows as 000042. Text over 130 characters
            ' is cut to its first 130 before trimming. Row 0 of the list is the header, so list
            ' row k is stored in slot k of igDisplayedListRSSItemID, which needs at least span + 1
            ' slots.
            If Len(sText) > 130 Then Me.lstFeedItems.Items.Add(Format(iShownItemID, "000000") & sEmoName & sSpamNameList & " | " & s_ConvertFilenameDateToAppropriateDateSegment(sgOrderedTimeSeriesFileName(iDay)) & " | " & sText.Substring(0, 130).Trim) Else Me.lstFeedItems.Items.Add(Format(iShownItemID, "000000") & sEmoName & sSpamNameList & " | " & s_ConvertFilenameDateToAppropriateDateSegment(sgOrderedTimeSeriesFileName(iDay)) & " | " & sText.Trim)

            'store some of the index so can access full feed item directly from this list box (as an alternative strategy to using this index, could create a function to get the id of the ith item in the listbox)
            igDisplayedListRSSItemID(iResultsID - iFirstResultDisplayID + 1) = iShownItemID
            ' This yields to the message loop only once per page, and only on the page that
            ' includes result 25.
            If iResultsID = 25 Then Application.DoEvents() 'allow speed control button to work in case of long delay here 
            'add each match to global word frequency list associated with match
            If bgPageCheckedForWordFreqs(iAdvance) = False Then AddItemWordsToGlobalMatchingWordFrequencyList(iItemWordID, iItemUBound)
        Next iResultsID

        ' This counts the rows shown on this page. With 100 matches and a first ID of 38 it is
        ' 37.
        igDisplayedListRSSItemCount = iLastResultDisplayID - iFirstResultDisplayID + 1 'this is the number of items in the lstID list box

        'now update word frequency list
        If iAdvance <= UBound(bgPageCheckedForWordFreqs) Then
            If bgPageCheckedForWordFreqs(iAdvance) = False Then 'if this page of results has not previously been checked for word frequencies and is added to global word frequency list
                If chkAutomaticallyUpdateListWithNewQueries.Checked Then 'if automatically updating word frequencies with new query matches
                    MakeTopWordsListAndListInTextBox(txtWordFrequencyOfMatches, False, True)
                End If
                ' The page is marked whether or not automatic updating is on, so the loop above
                ' adds its words to the global list only the first time the page is shown.
                bgPageCheckedForWordFreqs(iAdvance) = True
            End If
        End If
    End Sub

    Private Sub ShowVideosInListBox(Optional ByRef iButtonClicked As Integer = 0)
        'comments was matching / all comments
        'PURPOSE: use array of total comments and array of matched comments by video id to show proportion
        Static iShowN As Integer
        ' Both statics keep their values between calls. Next and Previous therefore page through
        ' the order built by the last new search (case 0) rather than sorting again.
        Static iNextShowItem() As Integer
        Dim iVideoID, iResultsSelectionSpan, iLastResultDisplayID As Integer
        Dim sNextLine As String
        Dim iVideoIDIndex, iTotalShow As Integer
        Dim iMinComments As Integer

        iResultsSelectionSpan = Val(Me.txtNumberOfResultsToShow.Text)
        If iResultsSelectionSpan = 0 Then iResultsSelectionSpan = 37

        Select Case iButtonClicked

            Case 0 'if the first item to show should be at a particular date or id
                ' Positions run from 1 to the list count, and slot 0 is unused.
                ReDim iNextShowItem(YouTubeV3.igYouTubeV3IdListCount)

                For iShowN = 1 To YouTubeV3.igYouTubeV3IdListCount
                    iNextShowItem(iShowN) = iShowN
                Next

                ' Without proportions the videos stay in ID order.
                If YouTubeV3.fgYouTubeV3IdMatchingCommentsProportion IsNot Nothing Then
                    ' "escending" matches both "Descending" and "descending", but not a text that
                    ' begins with it. Every other sort text takes the ascending branch.
                    If Me.cboSortBy.Text.IndexOf("escending") > 0 Then 'descending
                        Sort.QuickSortDoubleViaIndexDescending(YouTubeV3.fgYouTubeV3IdMatchingCommentsProportion, iNextShowItem, 1, YouTubeV3.igYouTubeV3IdListCount)
                    Else
                        Sort.QuickSortDoubleViaIndex(YouTubeV3.fgYouTubeV3IdMatchingCommentsProportion, iNextShowItem, 1, YouTubeV3.igYouTubeV3IdListCount)
                    End If
                End If

                ' The For loop above uses iShowN as its counter and leaves it at the list count
                ' plus one, so it must be set back to 1 here before paging starts.
                iShowN = 1
            Case 1 'next
                iShowN = iShowN + iResultsSelectionSpan
            Case -1 'previous
                iShowN = iShowN - iResultsSelectionSpan
                If iShowN < 1 Then iShowN = 1
            Case 2 'current
        End Select

        'get the ID of the last document to show
        iLastResultDisplayID = iShowN + iResultsSelectionSpan - 1
        If iLastResultDisplayID > YouTubeV3.igYouTubeV3IdListCount Then iLastResultDisplayID = YouTubeV3.igYouTubeV3IdListCount
        ' Next is enabled from list positions only, not from how many videos pass the comment
        ' filter.
        If iLastResultDisplayID < YouTubeV3.igYouTubeV3IdListCount Then
            Me.cmdNext.Enabled = True
        Else
            Me.cmdNext.Enabled = False
        End If
        If iShowN > 1 Then
            Me.cmdPrevious.Enabled = True
        Else
            Me.cmdPrevious.Enabled = False
        End If
        bgNextPageExists = iLastResultDisplayID < YouTubeV3.igYouTubeV3IdListCount
        bgPreviousPageExists = iShowN > 1
        Me.lstFeedItems.Items.Clear()
        igDisplayedListRSSItemCount = 0 'in case file is removed

        'add the header line to the list
        Me.lstFeedItems.Items.Add("Match_p=Matches/Comments  Title   [Video_ID]. Total:" & YouTubeV3.igYouTubeV3IdListCount & " videos.  Click Next Page ^ for more.  Choose any ascending/descending Sort option ^ to sort by p.")

        'Populate list with items 
        ' Rows 1 to the page size are stored below, so the array needs indexes up to the page size.
        If igDisplayedListRSSItemID Is Nothing OrElse UBound(igDisplayedListRSSItemID) < iResultsSelectionSpan Then ReDim igDisplayedListRSSItemID(iResultsSelectionSpan)

        Try
            ' Val returns 0 for empty or non-numeric text. The catch is reached only when the
            ' number is too large for an Integer.
            iMinComments = Val(txtMinCommentsToListVideo.Text)
        Catch ex As Exception
            iMinComments = 0
        End Try

        iVideoIDIndex = iShowN - 1
        ' Only positions iShowN to iShowN + span - 1 are read, and videos below the comment minimum
        ' are skipped, so a page may show fewer videos than the page size.
        While iTotalShow < iResultsSelectionSpan And iVideoIDIndex < iLastResultDisplayID
            iVideoIDIndex = iVideoIDIndex + 1
            iVideoID = iNextShowItem(iVideoIDIndex)
            If YouTubeV3.igYouTubeV3IdComments IsNot Nothing Then
                If YouTubeV3.igYouTubeV3IdComments(iVideoID) >= iMinComments Then
                    iTotalShow = iTotalShow + 1
                    ' With a proportion of 0.125 and 5 matching of 40 comments, the line reads
                    ' "0.125 =     5 /40    " followed by the title with &amp; and &#39; decoded,
                    ' then the video ID in brackets.
                    sNextLine = Format(YouTubeV3.fgYouTubeV3IdMatchingCommentsProportion(iVideoID), "0.000") & " =" & YouTubeV3.igYouTubeV3IdMatchingComments(iVideoID).ToString.PadLeft(6) & " /" & YouTubeV3.igYouTubeV3IdComments(iVideoID).ToString.PadRight(6) & "   " & YouTubeV3.sgYouTubeV3IdTitle(iVideoID).Replace("&amp;", "&").Replace("&#39;", "'") & " [" & YouTubeV3.sgYouTubeV3IdList(iVideoID) & "]"

                    'store some of the index so can access full feed item directly from this list box (as an alternative strategy to using this index, could create a function to get the id of the ith item in the listbox)
                    igDisplayedListRSSItemID(iTotalShow) = iVideoID
                    If Len(sNextLine) > 130 Then Me.lstFeedItems.Items.Add(sNextLine.Substring(0, 130).Trim) Else Me.lstFeedItems.Items.Add(sNextLine.Trim)
                End If
            End If
        End While
        ' When no video passes, the Clear below also removes the header row, leaving an empty
        ' list.
        igDisplayedListRSSItemCount = iTotalShow

        'if the list is empty, clear it
        If igDisplayedListRSSItemCount = 0 Then Me.lstFeedItems.Items.Clear()
    End Sub

    ''' <summary>
    ''' Any change to this option flags the search parameters as changed.
    ''' </summary>
    Private Sub chkReportOneMatchPerFeedPerDay_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkReportOneMatchPerFeedPerDay.CheckStateChanged
        bgParameterChange = True
    End Sub


    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click

        ' Controls are disabled and the screen repainted before the search runs, then re-enabled
        ' afterwards.
        EnableClickablePartsOfScreen(False)
        Application.DoEvents()
        BooleanWordSearch(1, True, 0, "")
        EnableClickablePartsOfScreen(True)
        Application.DoEvents()
    End Sub

    Private Sub EnableClickablePartsOfScreen(ByVal bEnable As Boolean)
        Me.AutoScrollPosition = New System.Drawing.Point(0, 0)
        cmdNext.Enabled = bEnable AndAlso bgNextPageExists
        cmdSearch.Enabled = bEnable
        cmdPrevious.Enabled = bEnable AndAlso bgPreviousPageExists
        cmdWordFrequenciesForAllMatches.Enabled = bEnable
        cmdLoadWordFrequencyReferenceSet.Enabled = bEnable
        lstFeedItems.Enabled = bEnable
        tctlSearchOptions.Enabled = bEnable
    End Sub

    Private Sub cmdPrevious_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrevious.Click

        EnableClickablePartsOfScreen(False)
        Application.DoEvents()
        BooleanWordSearch(-1, True, 0, "")
        EnableClickablePartsOfScreen(True)
        Application.DoEvents()
    End Sub

    'PUBLIC SUBS
    Public Sub ShowSelectedSubproject()

        'this sub controls whether the label showing a particular subproject is displayed, based on whether the user is working with a subproject or not
        If modSubProject.sgSubProjectName <> "" Then
            Me.lblSubProject.Text = "Subproject: " & modSubProject.sgSubProjectName
        Else
            Me.lblSubProject.Text = ""
        End If
    End Sub

    Public Sub ResetGraphPositionsAndScrollToTop()
        Me.AutoScrollPosition = New System.Drawing.Point(0, 0)
        If chtSentiment.Top <> 2 Then chtSentiment.Top = 2
        If chtPosNeg.Top <> 2 Then chtPosNeg.Top = 2
        If chtRetweets.Top <> 364 Then chtRetweets.Top = 364
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        ' Static, so the frequency limits are reset only after the first search on this form.
        ' Later edits to the limits are kept.
        Static bFirst As Boolean = False 'used in cmdSearch click event - hack to make time data dissappear from graph on first run
        'search for valid matches based on boolean search expression of words/strings

        Dim sSearchMatchRetweets As String
        Dim sNextSubProject As String
        Dim saSubProjectFiles() As String

        'clear the search match string and enable controls
        ClearSearchTextBoxIfNecessary()
        EnableClickablePartsOfScreen(False)

        'show the sentiment graph is necessary
        ShowSentimentIfNecessary()

        'show the subproject, if there is one
        ShowSelectedSubproject()

        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        'validate there are wildcards
        Try
            ' Any " *" anywhere in the query stops expansion of every wildcard in it, not only the
            ' one after the space.
            If txtSearch.Text.IndexOf("*") >= 0 AndAlso txtSearch.Text.IndexOf(" *") < 0 Then 'do not validate if > is to be used because that is not a wildcard
                PossiblyExpandWildcards(txtSearch.Text)
            End If
        Catch ex As Exception
            ' After a failure the search still runs with the query as typed.
            MsgBox("Could not expand wildcards, possibly too many matches" & vbNewLine & ex.Message)
        End Try

        txtSnippet.Text = ""
        ' Each .dat file in the subproject folder is put into the box and searched in turn, with
        ' file prompts off. Directory.GetFiles does not guarantee the order of the files.
        If cboSubProject.Text = "[Use all subprojects consecutively - only if saving data]" Then 'MAKE SPECIAL CASE!
            'load a subproject and repeat request
            saSubProjectFiles = Directory.GetFiles(modRSSData.sgSubprojectFolder, "*.dat")
            For Each sNextSubProject In saSubProjectFiles
                cboSubProject.Text = sNextSubProject.Substring(sNextSubProject.LastIndexOf("\") + 1)
                Application.DoEvents()
                Search(False)
            Next sNextSubProject
        Else
            Search()
        End If

        ' These one-off options are cleared after each search, so the next search does not save
        ' files or build projects again.
        chkMakeSubproject.Checked = False
        chkMakeNewProjectFromItems.Checked = False
        chkSaveToFile.Checked = False
        chkSaveToFileRandom.Checked = False
        chkMakeListOfMatchFrequencies.Checked = False

        'reactivate controls
        EnableClickablePartsOfScreen(True)
        'show the subproject, if there is one
        ShowSelectedSubproject()

        'ensure the text frequency limits are set on the first run
        If Not bFirst Then
            ResetTextFrequencyLimits()
            bFirst = True
        End If

        'reset the sentiment graph
        DrawSentimentGraphs(fgPosProportion, fgNegProportion, igPosTexts, igNegTexts)

        'draw pos neg sentiment bubble chart
        DrawSentimentBubbleGraph(fgPosNegProportion)

        'show title citation graph as tripadvisor if necessary
        If gpbCitations.Visible And Not bgShowTimeSeriesGraph Then
            ' Reached only when the citation group box is visible and the time series is not
            ' requested; otherwise the time series is drawn. The data source test is
            ' case-sensitive.
            If sgDataSource.IndexOf("TripAdvisor") >= 0 Then
                DrawTripAdvisorGraphs(igCitationVal, igCitationFreq, igCitationValCount)
            Else
                DrawCitationGraphs(igCitationVal, igCitationFreq, igCitationValCount)
            End If
        Else
            DrawTimeSeriesGraphs(igDateTimeSearchMatches, dgDateTimeSearchMatchesDate, igDateTimeSearchMatchesCount)
        End If

        'calculate average retweets for selected items
        sSearchMatchRetweets = s_CalculateAverageRetweetsOfSearchMatches()

        ' In video mode the snippet box is emptied, and none of the match reports are added.
        If chkSearchByVideo.Checked Then
            txtSnippet.Text = ""
        Else
            If sSearchMatchRetweets <> "" Then
                Me.txtSnippet.Text &= vbNewLine & sSearchMatchRetweets
            End If
            If bgCalcuateAverageTextLengthForQueryResults Then
                Me.txtSnippet.Text &= vbNewLine & s_AverageTextLengthForQueryResults()
            End If
            If bgReportSearchMatchLabels Then
                Me.txtSnippet.Text &= vbNewLine & s_LabelsForQueryResults()
            End If
            If bgReportSearchMatchGenders Then
                Me.txtSnippet.Text &= vbNewLine & s_GendersForQueryResults()
            End If
            If bgReportSearchMatchCountries Then
                Me.txtSnippet.Text &= vbNewLine & s_CountriesForQueryResults()
            End If
            If bgReportSearchMatchUsers Then
                Me.txtSnippet.Text &= vbNewLine & s_UsersForQueryResults()
            End If
        End If

        If bgSaveSearchMatchLengths Then 'save lengths of items from search matches
            'make a filename to save data in
            Dim sFilename As String = modRSSData.sgReportsFolder & "\" & String.Join("_", (txtSearch.Text & " " & Me.cboGender.Text & "-" & "WordCounts.txt").Split(Path.GetInvalidFileNameChars()))
            ' When the file exists the user may pick another name. Cancelling leaves the file
            ' unwritten.
            If System.IO.File.Exists(sFilename) Then
                sfdSaveFile.FileName = sFilename
                sfdSaveFile.Title = "Filename for text length results"
                If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then sFilename = sfdSaveFile.FileName Else sFilename = ""
            End If
            If sFilename <> "" Then
                Stats.PrintFrequencyTableOfListOfNumbers(igSearchMatchWordCount, igSearchMatchWordCountCount, sFilename, "Words")
                Me.txtSnippet.Text &= vbNewLine & "Length (words) paper in" & vbNewLine & sFilename
            End If
        End If

        ResetGraphPositionsAndScrollToTop()

        ' The averages are appended to the current caption, so each search adds another copy.
        Me.Text = Me.Text & " Av pos:" & Format(fgAveragePos, "0.0000") & "; av neg:" & Format(fgAverageNeg, "0.0000")
        'update the projectbox
        Cursor = Cursors.Default
        mdiMain.DefInstance.Text = "Mozdeh: " & sgActiveProject.Trim("\"c)
    End Sub

    Private Sub ResetTextFrequencyLimits()
        'simply uses global count of feed items to set min and max frequency of text of matches
        Select Case igLastFeedItemIDUsed
            ' Thresholds go by the last item ID used. For example, 50,000 gives a minimum of 10
            ' and a maximum of 100000.
            Case Is < 1000
                txtMinFreqForWordCounts.Text = "1"
                txtMaxFreqForWordCounts.Text = "10000"
            Case Is < 10000
                txtMinFreqForWordCounts.Text = "5"
                txtMaxFreqForWordCounts.Text = "50000"
            Case Is < 100000
                txtMinFreqForWordCounts.Text = "10"
                txtMaxFreqForWordCounts.Text = "100000"
            Case Is < 500000
                txtMinFreqForWordCounts.Text = "10"
                txtMaxFreqForWordCounts.Text = "500000"
            Case Else
                txtMinFreqForWordCounts.Text = "10"
                txtMaxFreqForWordCounts.Text = "10000000"
        End Select
    End Sub

    Public Sub LoadSubProjectIfSpecified()
        Dim sFilename As String
        'load a subproject if one has been specified
        If cboSubProject.Text.IndexOf("Using current subproject") = -1 AndAlso cboSubProject.Text <> "" Then
            Cursor = Cursors.WaitCursor
            Select Case cboSubProject.Text
                Case "[Use all data - ignore all subprojects]"
                    Cursor = Cursors.WaitCursor
                    Application.DoEvents()
                    sFilename = ""
                    LoadSelectedSubprojectItemIDsFromFile(sFilename) 'load all items
                    bgParameterChange = True
                Case Else
                    Cursor = Cursors.WaitCursor
                    Application.DoEvents()
                    'open the selected subproject
                    sFilename = sgSubprojectFolder & "\" & cboSubProject.Text
                    LoadSelectedSubprojectItemIDsFromFile(sFilename)
                    bgParameterChange = True
            End Select
            ' Clearing the text stops the same subproject being loaded again on the next call. An
            ' empty filename loads all items.
            cboSubProject.Text = ""
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Uses the same tests as LoadSubProjectIfSpecified, so it must be called before that sub
    ''' clears the box.
    ''' </summary>
    Public Function s_GetCurrentSubprojectOrSpecifiedSubprojectName() As String
        'returns the current subproject name or the name of the selected subproject
        If cboSubProject.Text.IndexOf("Using current subproject") = -1 AndAlso cboSubProject.Text <> "" Then
            Cursor = Cursors.WaitCursor
            Select Case cboSubProject.Text
                Case "[Use all data - ignore all subprojects]"
                    Return ""
                Case Else
                    Return cboSubProject.Text
            End Select
        Else
            Return sgSubProjectName
        End If
    End Function


    Public Sub Search(Optional ByVal bAskForFilenames As Boolean = True)
        BooleanWordSearch(0, bAskForFilenames, 0, "")
    End Sub

    Public Sub PopulateCountryBoxIfNecessary()

        Dim sSampleText As String = "Select Get Countries... from Advanced menu to get tweeters' countries"
        Dim saAllUserCountries() As String
        Dim iCountryID() As Integer
        Dim iCountryIDCount As Integer
        Dim iTemp() As Integer = Nothing
        Dim iTemps() As Integer = Nothing
        Dim iIndex() As Integer
        Dim [iN] As Integer

        mdiMain.GetTrieOfCountriesInProjectAndFrequencies(saAllUserCountries, iCountryID, iTemp, iTemps, iCountryIDCount)
        ' With no countries, the box is cleared and only the hint item is added.
        If iCountryIDCount < 1 Then
            Me.cboUserCountry.Items.Clear()
            ' IndexOf("witter") > 0 is true for "Twitter" or "twitter" anywhere after the first
            ' character.
            If sgDataSource.IndexOf("witter") > 0 Then 'if data from twitter, display option to obtain countries, otherwise tell user that it is not available
                Me.cboUserCountry.Items.Add(sSampleText)
            Else
                Me.cboUserCountry.Items.Add("Countries not available for " & sgDataSource)
            End If
            Exit Sub
        End If
        Me.cboUserCountry.Items.Clear()
        ' The users' country labels may have changed, so the next search counts them afresh.
        bgCountryClassificationsAdded = True
        mdiMain.mnuGetCountriesOfUsers.Enabled = False

        ReDim iIndex(iCountryIDCount)

        'set up index for sorting
        For [iN] = 1 To iCountryIDCount
            iIndex([iN]) = [iN]
        Next

        If mdiMain.DefInstance.mnuSortCountriesAlphabetically.Checked Then
            Sort.QuickSortStringsViaIndex(saAllUserCountries, iIndex, 1, iCountryIDCount)
        Else 'sort by frequency
            Sort.QuickSortNumbersDescendingViaIndex(iTemps, iIndex, 1, iCountryIDCount)
        End If
        ' The cap is applied after sorting, so the 500 kept are the first in the chosen order,
        ' such as the 500 most frequent.
        If iCountryIDCount > 500 Then iCountryIDCount = 500 'no more than 500 countries

        'Show all the countries in the list box
        For [iN] = 1 To iCountryIDCount
            Me.cboUserCountry.Items.Add(saAllUserCountries(iIndex([iN])))
        Next [iN]
        mdiMain.DefInstance.mnuGetCountriesOfUsers.Enabled = False
        mdiMain.DefInstance.mnuCalculateRetweetCountsForNewSearches.Enabled = False
        mdiMain.DefInstance.mnuFindCountryLabelsAgain.Enabled = True
        mdiMain.DefInstance.mnuReplaceCountryWithOtherUserLabelTemporary.Enabled = True
        mdiMain.DefInstance.mnuReportUserDescriptionsWhenClickingOnResults.Enabled = True
        mdiMain.DefInstance.mnuIdentifyGendersFromPronouns.Enabled = True
        mdiMain.DefInstance.mnuReplaceCountryWithLabelFromFileOfUsernames.Enabled = True
        mdiMain.DefInstance.mnuSortCountriesAlphabetically.Enabled = True
    End Sub

    Public Sub PopulateLabelBoxIfNecessary()
        Dim saLabels() As String = Nothing
        Dim iLabelID() As Integer = Nothing
        Dim iIndex() As Integer = Nothing
        Dim iTemps() As Integer = Nothing
        Dim iTemp() As Integer = Nothing
        Dim iLabelIDCount As Integer
        Dim N As Integer

        ' Labels are loaded only while the box is empty, so later calls keep the first list. They
        ' are always sorted alphabetically, and the 500 cap keeps the alphabetically first.
        If cboFeedTypeName.Items.Count < 1 Then
            mdiMain.GetTrieOfLabelsInProjectAndFrequencies(saLabels, iLabelID, iTemps, iTemp, iLabelIDCount)
            If iLabelIDCount < 1 Then Exit Sub

            ReDim iIndex(iLabelIDCount)

            'set up index for sorting
            For N = 1 To iLabelIDCount
                iIndex(N) = N
            Next
            'sorts are done simply
            Sort.QuickSortStringsViaIndex(saLabels, iIndex, 1, iLabelIDCount)

            'restrict number of labels to include (500)
            If iLabelIDCount > 500 Then iLabelIDCount = 500 'no more than 500 labels

            'Show all the labels in the list box
            For N = 1 To iLabelIDCount
                Me.cboFeedTypeName.Items.Add(saLabels(iIndex(N)))
            Next N
        End If
    End Sub

    ''' <summary>
    ''' When stacked, this renames the two series the chart already has and adds three more. It
    ''' needs at least two existing series, and it must run only once, since adding a name already
    ''' in the collection fails.
    ''' </summary>
    Private Sub SetupCharts()
        'sets up 5 stacked series
        If bgSentimentGraphUseStacked Then
            Me.chtSentiment.Series(0).Name = "1"
            Me.chtSentiment.Series(1).Name = "2"
            Me.chtSentiment.Series.Add("3")
            Me.chtSentiment.Series.Add("4")
            Me.chtSentiment.Series.Add("5")
            For N As Integer = 0 To 4 'change chart type for each line
                Me.chtSentiment.Series(N).ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn
            Next N
        End If
    End Sub

    Private Sub DrawSentimentBubbleGraph(ByRef fPosNegProportion As Double(,))
        'fPosNegProportion(x,y) = number of items with pos sentiment = x and neg sentiment = y; total proportion in bag = 1


        'if emo not loaded then return
        If bgEmoLoaded = False Then Exit Sub
        Me.chtPosNeg.Visible = True

        Me.chtPosNeg.Legends(0).Enabled = False

        Dim N, I As Integer

        'Positive-negative combos
        Me.chtPosNeg.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Bubble
        Me.chtPosNeg.Series(0).Points.Clear()

        ' Hide the grid lines.
        Me.chtPosNeg.ChartAreas(0).AxisY.MajorGrid.Enabled = False
        Me.chtPosNeg.ChartAreas(0).AxisX.MajorGrid.Enabled = False


        ' Set the axis maximums and titles.
        Me.chtPosNeg.ChartAreas(0).AxisX.Maximum = 5
        Me.chtPosNeg.ChartAreas(0).AxisY.Maximum = 5

        Me.chtPosNeg.ChartAreas(0).AxisY.Title = "Negative sentiment"
        Me.chtPosNeg.ChartAreas(0).AxisX.Title = "Positive sentiment"

        ' Cells 1 to 5 on both axes are read, so the array needs bounds of at least (5, 5). Zero
        ' cells are omitted, and the cell value sets the bubble size.
        For N = 1 To 5
            For I = 1 To 5
                If fPosNegProportion(N, I) > 0 Then Me.chtPosNeg.Series(0).Points.AddXY(N, I, fPosNegProportion(N, I)) 'Exact sentiment scores to give greater number of bubbles #
            Next I
        Next N
    End Sub
End Class
