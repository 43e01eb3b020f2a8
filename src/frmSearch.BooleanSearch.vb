' Runs a boolean word search over the project's items from this form, then works out statistics on
' the matches and writes the chosen output files. BooleanWordSearch drives the process: it
' collects output file names through GetFileNames, reruns the match only when the query or an
' on-screen parameter has changed, and fills the shared igMatchingItemID and igMatchingItemIDCount
' arrays. It then filters and sorts those matches, passes them to the statistics helpers lower in
' the file, and shows them. It writes files only when iButtonClicked is 0. The bgParameterChange
' flag, which the first-date box also sets, forces a rerun, and the random results file name
' passes from GetFileNames to the save step through a form field. The progress bar methods mark
' the stages of each run.
Imports System.IO

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by GetFileNames only when the random-save box is ticked, and read by BooleanWordSearch
    ''' in the same run. Unlike the other names, it is a field rather than a ByRef argument, so it
    ''' keeps the last chosen name between searches.
    ''' </summary>
    Private sRandomResultsFileNameChosen As String

    Public Shared Property DefInstance() As frmSearch
        Get
            ' A disposed form is replaced, so reopening after closing gives a fresh instance. The
            ' window is the default instance that code naming the class (frmSearch.txtSearch) also
            ' reaches, so both ways lead to one window.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is raised only while the instance is fetched from My.Forms and is
                ' lowered right after.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = My.Forms.frmSearch
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmSearch)
            ' The value is stored with no checks. Setting Nothing makes the next Get fetch a new
            ' window.
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub cboFirstDate_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFirstDate.TextChanged
        ' Marks the search parameters as changed, so the next search reruns the match even when
        ' the query text is the same (see the rerun test in BooleanWordSearch).
        bgParameterChange = True
        optUseFirstItemDate.Checked = True
    End Sub

    Private Sub cboFirstDate_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cboFirstDate.Validating
        ' Cancel is read and written back unchanged, so this handler never blocks focus from
        ' leaving the box. Its only effect is to select the first-date option.
        Dim Cancel As Boolean = eventArgs.Cancel
        optUseFirstItemDate.Checked = True
        eventArgs.Cancel = Cancel

    End Sub

    ''' <summary>
    ''' Each output name is set only when its checkbox is ticked. Arguments for unticked outputs
    ''' keep whatever the caller passed. Default names are built in sgReportsFolder from the search
    ''' text and the current subproject name after s_ChopFileNameExtension, e.g. search "cat" gives
    ''' "&lt;reports&gt;\cat_&lt;name&gt;_freqs.txt".
    ''' </summary>
    Private Sub GetFileNames(ByVal sSearch As String, ByRef sNewProjectName As String, ByRef sResultsFileName As String, ByRef sWordFrequencyFileName As String, ByRef sItemFrequencyFileName As String, ByRef sVideoResultsFilename As String, ByVal bAskForFilenames As Boolean)

        'This asks the user for a series of filenames for different types of results, where applicable.
        'The user confirms filenames with a custom Save File Dialog box.

        '10/11/2013
        'Added ability to make a new project using the list of items matching search

        Dim sCurrentSupProjectName As String = s_GetCurrentSubprojectOrSpecifiedSubprojectName()
        ' The dialog's filter is saved here and restored at the end, so other users of sfdSaveFile
        ' keep their own filter.
        Dim sFilterSave As String = sfdSaveFile.Filter

        ' "ALL" stands in only inside the file names. sSearch is ByVal, so the caller's query
        ' stays empty.
        If sSearch Is Nothing OrElse sSearch = "" Then sSearch = "ALL"

        sfdSaveFile.Filter = "Text (*.txt)|*.txt|All files (*.*)|*.*"


        ' The by-video name is never offered in a dialog, even when bAskForFilenames is True.
        If chkSearchByVideo.Checked Then

            sfdSaveFile.InitialDirectory = sgReportsFolder
            sfdSaveFile.FileName = sgReportsFolder & "\" & sSearch & "_" & s_ChopFileNameExtension(sCurrentSupProjectName) & "ByVideo.txt"
            sVideoResultsFilename = sfdSaveFile.FileName

        End If

        If chkSaveWordFreqs.Checked Then

            sfdSaveFile.Title = "Enter word frequency list filename"
            sfdSaveFile.InitialDirectory = sgReportsFolder
            sfdSaveFile.FileName = sgReportsFolder & "\" & sSearch & "_" & s_ChopFileNameExtension(sCurrentSupProjectName) & "_freqs.txt"
            If bAskForFilenames Then sfdSaveFile.ShowDialog()
            sWordFrequencyFileName = sfdSaveFile.FileName

        End If

        If chkSaveToFile.Checked Then

            sfdSaveFile.Title = "Enter results filename"
            sfdSaveFile.InitialDirectory = sgReportsFolder
            sfdSaveFile.FileName = sgReportsFolder & "\" & sSearch & "_" & s_ChopFileNameExtension(sCurrentSupProjectName) & "_AllTexts.txt"
            If bAskForFilenames Then sfdSaveFile.ShowDialog()
            sResultsFileName = sfdSaveFile.FileName

        End If

        If chkSaveToFileRandom.Checked Then

            sfdSaveFile.Title = "Enter random results filename"
            sfdSaveFile.InitialDirectory = sgReportsFolder
            ' The requested sample size goes into the name, e.g. "cat_<name>_Rand 100 Texts.txt"
            ' when the box holds 100.
            sfdSaveFile.FileName = sgReportsFolder & "\" & sSearch & "_" & s_ChopFileNameExtension(sCurrentSupProjectName) & "_Rand " & txtRandomTweetsToSave.Text & " Texts.txt"
            If bAskForFilenames Then sfdSaveFile.ShowDialog()
            sRandomResultsFileNameChosen = sfdSaveFile.FileName

        End If

        If chkMakeNewProjectFromItems.Checked Then
            If bAskForFilenames Then

                If bgSavingNewSpamProject Then
                    ' The last character of sgActiveProject is dropped before the suffix is added,
                    ' e.g. "proj\" becomes "proj.spam-free".
                    sNewProjectName = sgActiveProject.Substring(0, Len(sgActiveProject) - 1) & ".spam-free"
                Else
                    sNewProjectName = sgActiveProject.Substring(0, Len(sgActiveProject) - 1) & "." & sSearch
                End If

                ' InputBox returns an empty string when cancelled. The empty name then makes the
                ' caller skip building the project.
                sNewProjectName = InputBox("Type in a name for the project to be built from the matching texts", "Creating new project with just results of this search", sNewProjectName)

            Else
                ' Without prompting, the search-text suffix is always used, even when
                ' bgSavingNewSpamProject is set.
                sNewProjectName = sgActiveProject.Substring(0, Len(sgActiveProject) - 1) & "." & sSearch
            End If
            If Not sNewProjectName = "" Then
                ' Removes one trailing backslash, e.g. "proj.cat\" becomes "proj.cat". The empty
                ' check above keeps this away from empty names.
                If sNewProjectName.LastIndexOf("\") = sNewProjectName.Length - 1 Then
                    sNewProjectName = sNewProjectName.Substring(0, Len(sNewProjectName) - 1)
                End If
            End If

        End If

        If chkMakeListOfMatchFrequencies.Checked Then

            sfdSaveFile.Title = "Enter item frequency filename"
            sfdSaveFile.InitialDirectory = sgReportsFolder
            sfdSaveFile.FileName = sgReportsFolder & "\" & sSearch & "_" & s_ChopFileNameExtension(sCurrentSupProjectName) & "_ItemFreqs.txt"
            If bAskForFilenames Then sfdSaveFile.ShowDialog()
            sItemFrequencyFileName = sfdSaveFile.FileName

        End If

        sfdSaveFile.Filter = sFilterSave

    End Sub

    ''' <summary>
    ''' Any exception is swallowed, so a failure here never stops a search.
    ''' </summary>
    Public Sub ProgressBarStart(ByVal iMaxValue As Integer)

        'This starts the progress bar for the Form (self)

        Try 'pre vista OS can't show progress bar in toolbar

            pbProgressBar.Visible = True

            pbProgressBar.Maximum = iMaxValue
            pbProgressBar.Value = 0
            ' Lets the form repaint, since the search runs on the UI thread.
            Application.DoEvents()

        Catch exError As Exception
        End Try

    End Sub

    Public Sub ProgressBarContinue(ByVal iValue As Integer)

        'This moves the taskbar ans form progress indicator...

        Try 'pre vista OS can't show progress bar in toolbar

            ' Values outside 0 to Maximum are ignored instead of raising an error, e.g. 75 after
            ' ProgressBarStart(50) leaves the bar where it was.
            If iValue >= 0 And iValue <= pbProgressBar.Maximum Then
                pbProgressBar.Value = iValue
                Application.DoEvents()
            End If

        Catch exError As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Only hides the bar. The next ProgressBarStart resets its value to 0.
    ''' </summary>
    Public Sub ProgressBarStop()

        'This turns off the progress bar in the taskbar and the form

        pbProgressBar.Visible = False

    End Sub

    ''' <summary>
    ''' iButtonClicked is passed on to the list display, and output files are written only when it
    ''' is 0. iSpam of 2 or -2 marks every match. A non-empty sSuggestedSupbrojectFilename replaces
    ''' the subproject name built from the search box.
    ''' </summary>
    Private Sub BooleanWordSearch(ByRef iButtonClicked As Integer, Optional ByVal bAskForFilenames As Boolean = True, Optional ByVal iSpam As Integer = 0, Optional ByVal sSuggestedSupbrojectFilename As String = "")

        Dim iItemFeedID As Integer
        Dim iMaxArraySize As Integer

        Dim sNewProject As String
        Dim sResultsFile As String
        Dim sWordFrequencyFilename As String
        Dim sItemFrequencyFilename As String
        Dim sVideoResultsFilename As String
        Dim sNewSubproject As String

        Dim bSearchProduced As Boolean = False

        ClearSearchTextBoxIfNecessary()

        sgSearchQuery = txtSearch.Text 'The actual raw search term
        ' Formatting happens before GetFileNames and before lowercasing, so file names keep the
        ' user's capitalisation.
        FormatHashtagsAndAtsAndDollars(sgSearchQuery)

        'This asks the user for a series of filenames for different types of results, where applicable.
        'The user confirms filenames with a custom Save File Dialog box.
        GetFileNames(sgSearchQuery, sNewProject, sResultsFile, sWordFrequencyFilename, sItemFrequencyFilename, sVideoResultsFilename, bAskForFilenames)

        ' Lowercased after the file names are made, so the stored query and the rerun test work on
        ' lowercase text.
        sgSearchQuery = LCase(sgSearchQuery) 'text only match

        LoadSubProjectIfSpecified()

        ' Stays False when cached matches are reused. It is set True only when a fresh match set
        ' is computed below.
        bgRestartWordFrequencyList = False 'the user has asked for a new search

        LoadVocabItemCountsIfNecessary(Me, True)

        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' Re-enabled near the end. While it is disabled, the DoEvents calls during the search
        ' cannot start a second search from the button.
        cmdSearch.Enabled = False

        Dim iDateFrom As Integer
        Dim iDateTo As Integer

        ' The match is rerun when the query differs from the last one, when an empty query has no
        ' cached matches, or when a parameter changed. Searching "cat" twice with nothing altered
        ' reuses igMatchingItemID and only redoes the display and file output.
        If sgLastSearchQuery <> sgSearchQuery Or (sgSearchQuery = "" AndAlso igMatchingItemIDCount = 0) Or bgParameterChange Then

            ' Saved before date instructions and stemming are removed, so the next comparison uses
            ' the same form of the text.
            sgLastSearchQuery = sgSearchQuery 'save the actual raw search term...

            ' A "]" at position 0 does not count as a date range. Without a range, iDateFrom and
            ' iDateTo stay 0 for the filter step.
            If sgSearchQuery.IndexOf("]") > 0 Then
                'user has asked for the results within a certain date range:

                'Date ranges are given in the format [YYYY.MM.DD#YYYY.MM.DD]

                'the user can also add the suffix "+num_days_after" to run a query over the first date above and num_days_after days after it
                '                                 "-num_days_before" to run a query over the  second date above and  num_days_before days before it

                GetDateRangeFromSearch(sgSearchQuery, iDateFrom, iDateTo)

            End If

            bSearchProduced = True
            bgRestartWordFrequencyList = True

            'Note that sgSearchQuery is now the search term as modified by the GetDateRangeFromSearch - so removes the date instructions

            ProgressBarStart(100)

            ' Val gives 0 for empty or non-numeric text, which leaves the search unrestricted by
            ' feed.
            iItemFeedID = Val(txtFeedIDToMatch.Text)

            'the item feed IDs need to be loaded from file so that we can search by ID
            If iItemFeedID > 0 Then
                LoadIndexOfFeedsOfAllItemsFromFile()
            End If

            ' Both counts restart at zero before the matcher fills the query word and matching
            ' item arrays.
            igSearchQueryWordIDCount = 0
            igMatchingItemIDCount = 0

            ' Stemming changes the query text itself, so matching runs against stemmed words.
            If bgBasicStemmingNoPlurals Then
                RemoveAllPlurals(sgSearchQuery)
            End If

            If bgPorterWordStemming Then
                PorterAlgorithmWordList(sgSearchQuery)
                ProgressBarContinue(5)
            End If

            GetArrayOfRSSItemsContainingBooleanString(sgSearchQuery, igSearchQueryWordID, igSearchQueryWordIDCount, igMatchingItemID, igMatchingItemIDCount, iMaxArraySize, iItemFeedID, Me)

            ProgressBarContinue(50)

            ' Receives the date bounds found above, or zeros when the query has no range.
            FilterOutUnwantedMatchesUsingOnscreenFilters(iDateFrom, iDateTo, igMatchingItemID, igMatchingItemIDCount, Me)

            ProgressBarContinue(55)

            bgParameterChange = False

            ' One flag per results page plus spare slots, e.g. 250 matches at 100 per page gives
            ' Round(2.5), which is 2 under banker's rounding, plus 2, so indices 0 to 4.
            ReDim bgPageCheckedForWordFreqs(System.Math.Round(igMatchingItemIDCount / Val(txtNumberOfResultsToShow.Text)) + 2)

            igCurrentSearchMatchesCount = igMatchingItemIDCount 'set up for save as within Window

            ' igResultsIndex is resized here even when video mode skips the sort below.
            ReDim igResultsIndex(igMatchingItemIDCount + 2) 'We add 2 because some pages have a CDate tacked on, so add two rows

            ' Only the list view needs a sort order. Video mode groups matches by video instead.
            If chkSearchByVideo.Checked = False Then
                SortResultsAsSpecifiedOnScreen(igMatchingItemID, igMatchingItemIDCount, igResultsIndex)
            End If

            If chkSearchByVideo.Checked Then

                CountCommentProportionsByYouTubeVideoInMatches(igMatchingItemID, igMatchingItemIDCount, Me)

            Else

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'Here we do a series of calculations that only make sense for certain projects
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                'Calculate average positivity and negativity - for Twitter and other short texts
                CalculateAverageSentiment(igMatchingItemID, igMatchingItemIDCount, igPosTexts, igNegTexts, fgPosProportion, fgNegProportion, fgPosNegProportion)

                'The below are designed mainly for TripAdvisor comments and ratings but probably useful also for YouTube.
                CalculateCitationCounts(igMatchingItemID, igMatchingItemIDCount, igCitationVal, igCitationFreq, igCitationValCount)

                ' Bins the matches by the day index of each item; see the method below.
                CalculateSearchMatchesPerTimeInterval(igMatchingItemID, igMatchingItemIDCount, igDateTimeSearchMatches, dgDateTimeSearchMatchesDate, igDateTimeSearchMatchesCount)

                If bgCalcuateAverageTextLengthForQueryResults Then
                    CalcuateAverageTextLengthForQueryResults(igMatchingItemID, igMatchingItemIDCount)
                End If

                If bgReportSearchMatchLabels Then
                    CalcuateSearchMatchLabelsForQueryResults(igMatchingItemID, igMatchingItemIDCount)
                End If

                If bgReportSearchMatchGenders Then
                    CalcuateSearchMatchGendersForQueryResults(igMatchingItemID, igMatchingItemIDCount)
                End If

                If bgReportSearchMatchCountries Then
                    CalcuateSearchMatchCountriesForQueryResults(igMatchingItemID, igMatchingItemIDCount)
                End If

                If bgReportSearchMatchUsers Then
                    CalcuateSearchMatchUsersForQueryResults(igMatchingItemID, igMatchingItemIDCount)
                End If

            End If

        End If

        ' Example: 25 matches out of 1000 items gives "25 matches out of 1,000 (2.5%): cat".
        Me.Text = igMatchingItemIDCount.ToString("N0") & " matches out of " & igLastFeedItemIDUsed.ToString("N0") & " (" & Format(CDbl(igMatchingItemIDCount / igLastFeedItemIDUsed), "0.0%") & "): " & txtSearch.Text

        ' Any other iSpam value, including the default 0, skips marking, but iSpam still reaches
        ' ShowItemsInListBox.
        If iSpam = 2 Or iSpam = -2 Then
            'switches the spam tag for each item in the search
            MarkResultsAsSpam(igMatchingItemID, igMatchingItemIDCount, iSpam)
            Application.DoEvents()
        End If

        If chkSearchByVideo.Checked Then

            ShowVideosInListBox(iButtonClicked)
            ProgressBarContinue(75)
            Application.DoEvents()

            If chkAutomaticallyUpdateListWithNewQueries.Checked Then
                txtWordFrequencyOfMatches.ForeColor = Color.Blue
                txtWordFrequencyOfMatches.BackColor = Color.Cornsilk
            End If

        Else

            ' Passes the first query word ID together with the sorted index of the matches.
            ShowItemsInListBox(igMatchingItemID, igResultsIndex, igMatchingItemIDCount, igSearchQueryWordID(1), iButtonClicked, iSpam)

            ProgressBarContinue(75)
            Application.DoEvents()

            If chkAutomaticallyUpdateListWithNewQueries.Checked Then
                txtWordFrequencyOfMatches.ForeColor = Color.Blue
                txtWordFrequencyOfMatches.BackColor = Color.Cornsilk
            End If

        End If

        ' Files are written only for the value of iButtonClicked after display. Other values just
        ' show the page.
        If iButtonClicked = 0 Then

            If chkSaveToFile.Checked Then

                If sResultsFile <> "" Then

                    PrintAllItemsText(igMatchingItemID, igMatchingItemIDCount, sResultsFile)

                    ViewReports()

                End If

            End If

            If chkSaveToFileRandom.Checked Then

                ' The full match list goes to a temporary "_all.txt" file, the random lines are
                ' copied from it into the random results file, and then the temporary file is deleted.
                If sRandomResultsFileNameChosen <> "" Then

                    PrintAllItemsText(igMatchingItemID, igMatchingItemIDCount, sRandomResultsFileNameChosen & "_all.txt")

                    ' Val turns the sample-size text into a number, so non-numeric text gives 0.
                    ExtractRandomLinesOfFilePlusHeader(sRandomResultsFileNameChosen & "_all.txt", Val(txtRandomTweetsToSave.Text), sRandomResultsFileNameChosen)

                    File.Delete(sRandomResultsFileNameChosen & "_all.txt")

                End If

            End If

            If chkSaveWordFreqs.Checked Then

                If sWordFrequencyFilename <> "" Then

                    PrintWordFreqs(igMatchingItemID, igMatchingItemIDCount, sWordFrequencyFilename, Me)

                End If

            End If

            If chkMakeNewProjectFromItems.Checked Then

                ' An empty name, from a cancelled InputBox or an unticked option, skips building
                ' the project.
                If sNewProject <> "" Then

                    'this now uses the full list of matches and draws out all items that match
                    MakeNewProjectFromItemsMatchingSearch_ExcludeEmptyFeeds(sNewProject, sgSearchQuery, igMatchingItemID, igMatchingItemIDCount)
                    Application.DoEvents()

                End If

            End If

            If chkMakeListOfMatchFrequencies.Checked Then

                MakeListOfItemMatchFrequencies(igMatchingItemID, igMatchingItemIDCount, Val(txtMinFreqForFreqList.Text), sItemFrequencyFilename, chkShowOriginalText.Checked, Me)

            End If

            If chkSearchByVideo.Checked Then

                ' The header line gives the query and the match total, e.g. "cat. 25 matches out
                ' of 1,000".
                SaveFileOfCommentMatchesPerVideo(sgSearchQuery & ". " & igMatchingItemIDCount.ToString("N0") & " matches out of " & igLastFeedItemIDUsed.ToString("N0"), sVideoResultsFilename)

            End If

            If chkMakeSubproject.Checked Then

                'This saves the list of items found to the subproject file and also loads it in...
                'any subsequent queries are within the selected subproject

                If sSuggestedSupbrojectFilename <> "" Then
                    sNewSubproject = sSuggestedSupbrojectFilename
                Else

                    'Allow the user to suggest a name for the subproject, based on what has been entered in the search box
                    sNewSubproject = txtSearch.Text.Replace("""", "Q")

                    ' Inside a subproject, the new name joins the current one with AND, and any
                    ' part with spaces is put in brackets, e.g. current "a b" and new "cat" give
                    ' "(a b) AND cat". The brackets are written into sgSubProjectName itself.
                    If bgSubProjectSelected Then
                        If InStr(sgSubProjectName, " ") > 0 Then
                            sgSubProjectName = "(" & sgSubProjectName & ")"
                        End If
                        If InStr(sNewSubproject, " ") > 0 Then
                            sNewSubproject = sgSubProjectName & " AND (" & sNewSubproject & ")"
                        Else
                            sNewSubproject = sgSubProjectName & " AND " & sNewSubproject
                        End If
                    End If

                End If


                ' Saving runs even when the name is empty. Only the confirmation message depends
                ' on having a name.
                SaveSelectedSubprojectItemIDsToFile(igMatchingItemID, igMatchingItemIDCount, sNewSubproject, False)

                If sNewSubproject <> "" Then
                    MsgBox("Subproject """ & s_ChopFileNameExtension(s_GetFileNameOfFile(sNewSubproject)) & """ now saved and also loaded - subsequent searches will run only on this subproject.")
                End If

            End If

        End If

        ' Added to the title text built above, and only when the search box is empty.
        If txtSearch.Text = "" Then
            Me.Text = Me.Text & " - Blanks are duplicates or non-ASCII'"
        End If

        If igMatchingItemIDCount = 0 Then
            ' Only disabled here. This method never re-enables the menu.
            mdiMain.DefInstance.mnuBuildNewIndex.Enabled = False
        End If

        CloseAllOpenFilesInThisModule()

        Me.Cursor = Cursors.Default
        cmdSearch.Enabled = True

        ' Unticked after every run, so building a new project has to be asked for again each time.
        chkMakeNewProjectFromItems.Checked = False

        ProgressBarStop()

    End Sub

    ''' <summary>
    ''' Counts matches per feed using a tree held in the igSearchMatchUserId arrays. The arrays are
    ''' sized to the match count, since there cannot be more distinct feeds than matches.
    ''' </summary>
    Private Sub CalcuateSearchMatchUsersForQueryResults(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer)

        Dim iUserNamePos As Integer
        Dim n As Integer

        ' With no matches, the method exits and the previous run's user counts stay in place.
        If iMatchingItemIDCount < 1 Then Exit Sub

        ReDim igSearchMatchUserId(iMatchingItemIDCount)
        ReDim igSearchMatchUserIdLessPtr(iMatchingItemIDCount)
        ReDim igSearchMatchUserIdMorePtr(iMatchingItemIDCount)
        ReDim igSearchMatchUserIdFreq(iMatchingItemIDCount)
        igSearchMatchUserIdCount = 0

        If iMatchingItemIDCount > 0 Then
            For n = 1 To iMatchingItemIDCount
                ' The returned position indexes the frequency array, so each feed's total builds
                ' up in its own slot.
                iUserNamePos = i_GetTriePositionForInteger(igFeedOfItem(iMatchingItemID(n)), igSearchMatchUserId, igSearchMatchUserIdLessPtr, igSearchMatchUserIdMorePtr, igSearchMatchUserIdCount, 0)
                igSearchMatchUserIdFreq(iUserNamePos) += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Counts matches per country of each item's feed, using the project-wide country tree as the
    ''' index.
    ''' </summary>
    Private Sub CalcuateSearchMatchCountriesForQueryResults(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer)

        Dim iCountryPos As Integer
        Dim n As Integer

        ' The tree is rebuilt when it does not exist yet or new country classifications were
        ' added, and the flag is then cleared. Otherwise only counts 1 to igProjectCountriesCount
        ' are zeroed and the tree is reused.
        If sgProjectCountries Is Nothing OrElse bgCountryClassificationsAdded Then
            mdiMain.DefInstance.GetTrieOfCountriesInProjectAndFrequencies(sgProjectCountries, igProjectCountriesLessPtr, igProjectCountriesMorePtr, igProjectCountriesFreq, igProjectCountriesCount)
            ReDim igSearchMatchCountriesFreq(igProjectCountriesCount + 1)
            bgCountryClassificationsAdded = False
        Else
            If igSearchMatchCountriesFreq Is Nothing Then
                ReDim igSearchMatchCountriesFreq(igProjectCountriesCount)
            Else
                For n = 1 To igProjectCountriesCount
                    igSearchMatchCountriesFreq(n) = 0
                Next
            End If
        End If

        If iMatchingItemIDCount > 0 Then
            For n = 1 To iMatchingItemIDCount
                ' Goes from item to feed to country string, and uses the string's tree position as
                ' the slot to count.
                iCountryPos = i_GetTriePositionForString(sgFeedCountry(igFeedOfItem(iMatchingItemID(n))), sgProjectCountries, igProjectCountriesLessPtr, igProjectCountriesMorePtr, igProjectCountriesCount, False)
                igSearchMatchCountriesFreq(iCountryPos) += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Gender information is loaded on every call before counting.
    ''' </summary>
    Private Sub CalcuateSearchMatchGendersForQueryResults(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer)

        Dim iGenderPos As Integer
        Dim n As Integer

        LoadGenderInformation(False, "", "", False)

        If iMatchingItemIDCount > 0 Then
            ' Slots 0 to 10 are cleared only when there are matches. With none, the previous
            ' counts remain.
            For iGenderPos = 0 To 10
                igSearchMatchGendersFreq(iGenderPos) = 0
            Next
            For n = 1 To iMatchingItemIDCount
                ' The gender code is shifted up by one, so code -1 counts in slot 0 and code 0 in
                ' slot 1.
                igSearchMatchGendersFreq(igFeedGender(igFeedOfItem(iMatchingItemID(n))) + 1) += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Works like the country count but uses each feed's topic string, and builds the label tree
    ''' only when none exists yet.
    ''' </summary>
    Private Sub CalcuateSearchMatchLabelsForQueryResults(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer)

        Dim iLabelPos As Integer
        Dim n As Integer

        If sgProjectLabels Is Nothing Then
            mdiMain.DefInstance.GetTrieOfLabelsInProjectAndFrequencies(sgProjectLabels, igProjectLabelsLessPtr, igProjectLabelsMorePtr, igProjectLabelsFreq, igProjectLabelsCount)
            ReDim igSearchMatchLabelsFreq(igProjectLabelsCount)
        Else
            If igSearchMatchLabelsFreq Is Nothing Then
                ReDim igSearchMatchLabelsFreq(igProjectLabelsCount)
            Else
                For n = 1 To igProjectLabelsCount
                    igSearchMatchLabelsFreq(n) = 0
                Next
            End If
        End If

        If iMatchingItemIDCount > 0 Then
            For n = 1 To iMatchingItemIDCount
                ' The topic of each match's feed is looked up in the label tree, and its position
                ' is the slot to count.
                iLabelPos = i_GetTriePositionForString(sgFeedTopic(igFeedOfItem(iMatchingItemID(n))), sgProjectLabels, igProjectLabelsLessPtr, igProjectLabelsMorePtr, igProjectLabelsCount, False)
                igSearchMatchLabelsFreq(iLabelPos) += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fills igSearchMatchWordCount with the length of each match, from a preloaded table when one
    ''' is available and otherwise by reading each item.
    ''' </summary>
    Private Sub CalcuateAverageTextLengthForQueryResults(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer)

        Dim n As Integer


        'If most items are in the query then load item lengths - otherwise read item lengths
        If iMatchingItemIDCount >= igLastFeedItemIDUsed / 3 And Not bgItemLengthsLoaded Then
            MakeOrLoadItemLengths()
        End If

        ' The array only ever grows, so this count, not its upper bound, marks how many entries
        ' are valid.
        igSearchMatchWordCountCount = iMatchingItemIDCount

        If iMatchingItemIDCount > 0 Then
            If igSearchMatchWordCount Is Nothing OrElse UBound(igSearchMatchWordCount) < iMatchingItemIDCount Then
                ReDim igSearchMatchWordCount(iMatchingItemIDCount)
            End If
            ' The table is used whenever the flag is set, including when an earlier run loaded it.
            If bgItemLengthsLoaded Then
                For n = 1 To iMatchingItemIDCount
                    igSearchMatchWordCount(n) = igItemLength(iMatchingItemID(n))
                Next
            Else
                For n = 1 To iMatchingItemIDCount
                    igSearchMatchWordCount(n) = i_GetRSSItemFromIDFastForwardSequentialJustLength(iMatchingItemID(n))
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Tallies the positive and negative scores of the matches into slots 1 to 5, plus a 5 by 5
    ''' joint table, and turns each tally into a share of the match count.
    ''' </summary>
    Private Sub CalculateAverageSentiment(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer, ByRef iPosNumbers() As Integer, ByRef iNegNumbers() As Integer, ByRef fPosProportion() As Double, ByRef fNegProportion() As Double, ByRef fPosNegProportion(,) As Double)

        Dim i As Integer
        Dim j As Integer

        ' Everything is zeroed first, so an early exit leaves empty results rather than stale
        ' ones.
        For i = 1 To 5
            iPosNumbers(i) = 0
            iNegNumbers(i) = 0
            fPosProportion(i) = 0
            fNegProportion(i) = 0
            For j = 1 To 5
                fPosNegProportion(i, j) = 0
            Next
        Next

        If iMatchingItemIDCount < 1 Then Exit Sub
        If Not bgEmoLoaded Then
            Exit Sub
        End If

        For i = 1 To iMatchingItemIDCount
            ' The scores are used directly as indices, so they must fall in the sized ranges of
            ' these arrays.
            iNegNumbers(igItemNegEmo(iMatchingItemID(i))) += 1
            iPosNumbers(igItemPosEmo(iMatchingItemID(i))) += 1
            fPosNegProportion(igItemPosEmo(iMatchingItemID(i)), igItemNegEmo(iMatchingItemID(i))) += 1
        Next

        For i = 1 To 5
            ' Example: 4 matches with one scoring positive 3 gives fPosProportion(3) = 0.25.
            fPosProportion(i) = iPosNumbers(i) / iMatchingItemIDCount
            fNegProportion(i) = iNegNumbers(i) / iMatchingItemIDCount
            For j = 1 To 5
                fPosNegProportion(i, j) = fPosNegProportion(i, j) / iMatchingItemIDCount
            Next
        Next

    End Sub

    ''' <summary>
    ''' Counts matches per time-series day, and records each day's date from its file name the first
    ''' time that day gets a match.
    ''' </summary>
    Private Sub CalculateSearchMatchesPerTimeInterval(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer, ByRef iDateTimeSearchMatches() As Integer, ByRef dDateTimeSearchMatchesDate() As Date, ByRef iDateTimeSearchMatchesCount As Integer)

        Dim n As Integer
        Dim iDateTimePosition As Integer

        ' With no time-series files loaded, the method exits and any earlier arrays are kept.
        If igOrderedTimeSeriesFileCount < 1 Then Exit Sub

        ReDim iDateTimeSearchMatches(igOrderedTimeSeriesFileCount)
        ReDim dDateTimeSearchMatchesDate(igOrderedTimeSeriesFileCount)
        iDateTimeSearchMatchesCount = igOrderedTimeSeriesFileCount

        For n = 1 To iMatchingItemIDCount
            iDateTimePosition = i_DayOfItem(iMatchingItemID(n))
            iDateTimeSearchMatches(iDateTimePosition) += 1
            ' Days without matches keep the default Date value.
            If iDateTimeSearchMatches(iDateTimePosition) = 1 Then
                dDateTimeSearchMatchesDate(iDateTimePosition) = d_ConvertFilenameDateToDate(sgOrderedTimeSeriesFileName(iDateTimePosition))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a value and frequency table of citation counts for the matches. This runs only while
    ''' the citations group box is visible.
    ''' </summary>
    Private Sub CalculateCitationCounts(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer, ByRef iCitationVal() As Integer, ByRef iCitationFreq() As Integer, ByRef iCitationValCount As Integer)

        Dim n As Integer
        Dim iCitationArraySize As Integer
        Dim iItem As Integer
        Dim iValPos As Integer
        Dim iCitCount As Integer
        Dim bCited As Boolean

        If gpbCitations.Visible = False Then

            Exit Sub

        End If

        ' For TripAdvisor data the counts are star values in tens, and a match with 40 is counted
        ' in slot 4.
        If sgDataSource.IndexOf("TripAdvisor") >= 0 Then

            'This counts up how many comments got 40, 30, 20 etc. 'stars'
            ReDim iCitationVal(5)
            ReDim iCitationFreq(5)
            For n = 1 To 5
                iCitationVal(n) = n * 10
            Next
            iCitationValCount = 5
            For iItem = 1 To iMatchingItemIDCount
                ' "/" is floating division, and the result is converted to an Integer index, so 40
                ' gives 4.
                iCitationFreq(igFeedItemCitations(iMatchingItemID(iItem)) / 10) += 1
            Next

        Else

            iCitationArraySize = 10000
            ReDim iCitationVal(iCitationArraySize)
            ReDim iCitationFreq(iCitationArraySize)
            ' Slots 0 to 100 start with their own number as the value. Counts from 11 to 100 are
            ' found by the lookup loop in their own slot, and appended values start at slot 101.
            For n = 0 To 100
                iCitationVal(n) = n
                iCitationFreq(n) = 0
            Next
            iCitationValCount = 100

            ' Counts up to 10 go straight into the slot of the same number. Larger counts are
            ' looked up by value from slot 11 onward, and a value not yet seen is appended with a
            ' frequency of 1. The search is linear in the number of distinct values.
            For iItem = 1 To iMatchingItemIDCount
                iCitCount = igFeedItemCitations(iMatchingItemID(iItem))
                ' Negative counts are treated as 0.
                If iCitCount < 0 Then iCitCount = 0
                If iCitCount <= 10 Then
                    iCitationFreq(iCitCount) += 1
                Else
                    bCited = False
                    For iValPos = 11 To iCitationValCount
                        If iCitationVal(iValPos) = iCitCount Then
                            bCited = True
                            iCitationFreq(iValPos) += 1
                            Exit For
                        End If
                    Next
                    If bCited = False Then
                        ' When the arrays are full, both double in size (10000 becomes 20000), and
                        ' ReDim Preserve keeps the entries already recorded.
                        If iCitationValCount = iCitationArraySize Then
                            iCitationArraySize *= 2
                            ReDim Preserve iCitationFreq(iCitationArraySize)
                            ReDim Preserve iCitationVal(iCitationArraySize)
                        End If
                        iCitationValCount += 1
                        ' Appended values stay in the order they are first seen, e.g. a first
                        ' count of 250 goes to slot 101 with frequency 1.
                        iCitationVal(iCitationValCount) = iCitCount
                        iCitationFreq(iCitationValCount) = 1
                    End If
                End If
            Next

        End If

    End Sub

End Class
