' Menu handlers behind the main window's advanced options: most collect choices through dialogs
' and input boxes, then pass them to processing routines elsewhere in the program and report the
' outcome. A few do the work here: date-limiting a tab-delimited raw data file, merging the top
' and bottom rows of chi-squared report files, listing the most retweeted texts, and the first
' version of the user country lookup. Several handlers flip a menu check mark and copy the new
' state into a flag on the shared search form instance, and LookBusy and LookReady bracket long
' jobs with title bar text and a wait cursor. The shared open and save file dialogs are reused
' from call to call, so a Title, FileName or Filter set by one handler is still set for the next.
Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for an optional start and end date, then copies only the raw data lines whose date
    ''' column falls inside the chosen bounds to a new file. Cancelling either date dialog leaves
    ''' that bound unused.
    ''' </summary>
    Private Sub mnuMakeDateLimitedRawDataFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMakeDateLimitedRawDataFile.Click

        Dim dtpFirstDate As Date
        Dim dtpLastDate As Date
        Dim bUseFirstDate As Boolean
        Dim bUseLastDate As Boolean

        ' The same dialog instance is shown twice, once for the start date and once for the end
        ' date, so its state carries over from the first showing to the second.
        Dim frmDates As New frmDateAndTime

        frmDates.lblInstructions.Text = "Select start date or cancel to ignore"

        frmDates.ShowDialog()

        ' The cancel flag is cleared here because the form is shown again for the end date; left
        ' set, a cancelled start date would also read as a cancelled end date.
        If frmDates.bgCancelClicked Then
            frmDates.bgCancelClicked = False
            bUseFirstDate = False
        Else

            dtpFirstDate = frmDates.dtpDate.Value.Date
            bUseFirstDate = True
            ' Only the hour part of the chosen time is added, so a time of 14:45 on 5 March gives
            ' a start bound of 5 March 14:00.
            If frmDates.chkSpecifyTime.Checked Then dtpFirstDate = dtpFirstDate.AddHours(frmDates.dtpTime.Value.TimeOfDay.Hours)

        End If
        frmDates.lblInstructions.Text = "Select *end* date or cancel to ignore"

        frmDates.ShowDialog()

        If frmDates.bgCancelClicked Then
            frmDates.bgCancelClicked = False
            bUseLastDate = False
        Else
            ' With no time chosen, an end date of 5 March becomes 5 March 23:59:59.9999999 (the
            ' next line), so every text from that day is kept; with a time, only the hour is
            ' added, as for the start date.
            dtpLastDate = frmDates.dtpDate.Value.Date
            bUseLastDate = True
            If frmDates.chkSpecifyTime.Checked Then
                dtpLastDate = dtpLastDate.AddHours(frmDates.dtpTime.Value.TimeOfDay.Hours)
            Else
                ' Without a chosen time, the end bound is the last tick of the chosen day.
                dtpLastDate = dtpLastDate.AddDays(1).AddTicks(-1)
            End If
        End If

        Dim sRawTextFile As String
        Dim iDateColNo As Integer
        GetTwitterRawDataFileAndDateColumnNumbers(sRawTextFile, iDateColNo)
        ' Column numbers are 1-based here, so anything below 1 means no usable column; the index
        ' is passed on minus one as a zero-based array index.
        If iDateColNo < 1 Then Exit Sub
        sfdSaveFile.FileName = s_ChopFileNameExtension(sRawTextFile) & "time.txt"
        sfdSaveFile.Title = "Enter file to save results to"
        If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        Dim iNumItems As Integer = i_MakeDateLimitedRawDataFile(sRawTextFile, iDateColNo - 1, dtpFirstDate, bUseFirstDate, dtpLastDate, bUseLastDate, sfdSaveFile.FileName)
        ' The bounds are formatted even when unused, in which case they show the default Date
        ' value.
        MsgBox(iNumItems & " texts from " & Format(dtpFirstDate, "General date") & " to " & Format(dtpLastDate, "General date") & " saved from" & sRawTextFile & "to" & vbNewLine & sfdSaveFile.FileName)

    End Sub

    ''' <summary>
    ''' Copies the first line unchanged as the header, then each tab-split line whose date column
    ''' lies within the enabled bounds, inclusive at both ends. Returns the number of data lines
    ''' written, header excluded; an empty input gives an output file with nothing in it and a
    ''' return of 0.
    ''' </summary>
    Function i_MakeDateLimitedRawDataFile(ByRef sRawTextFile As String, ByVal iDateCol As Integer, ByVal dFirstDate As Date, ByVal bUseFirstDate As Boolean, _
                                          ByVal dLastDate As Date, ByVal bUseLastDate As Boolean, ByRef sSaveFile As String) As Integer

        Dim srRead As New System.IO.StreamReader(sRawTextFile)
        Dim swWrite As New System.IO.StreamWriter(sSaveFile)
        Dim sLine As String
        Dim sSplitString() As String
        Dim bWriteTextToFile As Boolean
        Dim dItemPublishedDate As Date
        Dim i_TextsSelectedAndWritten As Integer


        sLine = srRead.ReadLine()
        If sLine Is Nothing Then
        Else
            swWrite.WriteLine(sLine)
            sLine = srRead.ReadLine()
        End If

        While Not sLine Is Nothing
            sSplitString = sLine.Split(vbTab)
            ' Lines with too few fields to reach the date column are dropped silently and are
            ' neither written nor counted.
            If UBound(sSplitString) >= iDateCol Then

                bWriteTextToFile = True

                ' The date parser is shared with other raw data formats; the filter compares the
                ' parsed value directly with the bounds built by the menu handler.
                dItemPublishedDate = d_GetTwitterYouTubeOrScopusOrUnixDate(sSplitString(iDateCol))
                ' Each bound is applied only when its flag is set, so with both flags off every
                ' line that has a date column is copied.
                If bUseFirstDate Then
                    If dItemPublishedDate < dFirstDate Then
                        bWriteTextToFile = False
                    End If
                End If
                If bUseLastDate Then
                    If dItemPublishedDate > dLastDate Then
                        bWriteTextToFile = False
                    End If
                End If
                If bWriteTextToFile Then
                    swWrite.WriteLine(sLine)
                    i_TextsSelectedAndWritten += 1
                End If
            End If

            sLine = srRead.ReadLine()
        End While
        srRead.Close()

        swWrite.Close()

        Return i_TextsSelectedAndWritten

    End Function


    ''' <summary>
    ''' Adds an estimated gender to each row of a tab-delimited file, based on the names in a column
    ''' the user chooses. Optional separate male and female name lists can be given, and the user
    ''' chooses between two name layouts.
    ''' </summary>
    Private Sub mnuEstimateGenderOfUsernamesInFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEstimateGenderOfUsernamesInFile.Click

        Dim sDataFile As String
        Dim sListOfColumnHeaders As String
        Dim iColumnNo As Integer

        Dim sFemaleNamesFile As String = Nothing
        Dim sMaleNamesFile As String = Nothing
        Dim sDataFilePlusGender As String

        ofdOpenFile.Title = "Select tab-delimited file with usernames/names in one column"
        If ofdOpenFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' The column headers are listed in the prompt so the user can pick the 1-based number of
        ' the name column.
        sListOfColumnHeaders = s_ListColumnHeaders(ofdOpenFile.FileName, Nothing)

        ' Val turns a cancelled or non-numeric reply into 0, which the next line treats as a
        ' request to stop.
        iColumnNo = Val(InputBox("Column number of usernames/names?" & vbNewLine & sListOfColumnHeaders, , "1"))
        If iColumnNo < 1 Then Exit Sub

        'Now get output file
        sfdSaveFile.Title = "Save file name"
        sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & "_gendered.txt"
        If sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        sDataFile = ofdOpenFile.FileName
        sDataFilePlusGender = sfdSaveFile.FileName

        ' When the user answers No, both name list paths stay Nothing and are passed on that way.
        If MsgBox("Choose different male and female gender files?", vbYesNo) = vbYes Then
            'Now get female names file
            ofdOpenFile.Title = "Select file of FEMALE first names, one per line"
            If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            sFemaleNamesFile = ofdOpenFile.FileName

            'Now get male names file
            ofdOpenFile.Title = "Select file of MALE first names, one per line"
            If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            sMaleNamesFile = ofdOpenFile.FileName
        End If

        ' The answer picks between a routine for "last, first" names and one for names in other
        ' layouts. Both receive the column as a zero-based index.
        If MsgBox("Is the typical format ""last name, firstname""?", vbYesNo) = vbYes Then
            InferGenderFromNames_IndividualFileLastCommaFirst(sDataFile, iColumnNo - 1, sMaleNamesFile, sFemaleNamesFile, sDataFilePlusGender)
        Else
            InferGenderFromNames_IndividualFile(sDataFile, iColumnNo - 1, sMaleNamesFile, sFemaleNamesFile, sDataFilePlusGender)
        End If
    End Sub

    ''' <summary>
    ''' Merges the extreme rows of every chi-squared difference report in the reports folder into
    ''' one new file, then opens that file in Notepad.
    ''' </summary>
    Private Sub mnuExtractAndMergeChisquaredFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExtractAndMergeChisquaredFiles.Click
        Dim iNum As Integer
        Dim sSaveFile As String

        ' A cancelled or non-numeric reply gives 0, which is passed on unchanged as the count to
        ' extract.
        iNum = Val(InputBox("How many of the top and bottom values to extract?", , "20"))

        Dim i As Integer
        ' Tries merged0.txt, then merged1.txt and so on, and uses the first name not yet taken, so
        ' earlier merges are never overwritten.
        sSaveFile = sgReportsFolder & "\merged0.txt"
        Do While System.IO.File.Exists(sSaveFile)
            i += 1
            sSaveFile = sgReportsFolder & "\merged" & i & ".txt"
        Loop
        ExtractAndMergeChisquaredFiles(sgReportsFolder, iNum, sSaveFile)

        ' The path is wrapped in quote characters so Notepad receives it as one argument even when
        ' it contains spaces.
        Shell("notepad.exe " & Chr(34) & sSaveFile & Chr(34), AppWinStyle.NormalFocus)

    End Sub

    ''' <summary>
    ''' Takes every file in the folder ending "_diffp.txt" and appends rows from each one, in the
    ''' order GetFiles returns them, to one shared writer. The per-file overload below does the
    ''' work.
    ''' </summary>
    Sub ExtractAndMergeChisquaredFiles(ByRef sFolder As String, ByVal iNumberToExtract As Integer, ByRef sSaveFile As String)

        Dim sFiles() As String
        Dim i As Integer

        sFiles = IO.Directory.GetFiles(sFolder, "*_diffp.txt")

        Dim swWrite As New System.IO.StreamWriter(sSaveFile)

        For i = 0 To UBound(sFiles)
            ExtractAndMergeChisquaredFiles(sFiles(i), iNumberToExtract, swWrite)
        Next
        swWrite.Close()

    End Sub

    ''' <summary>
    ''' Reads one report into 1-based arrays of lines and signed values. If the file has at most
    ''' twice iNumberToExtract data rows, all of them are written in file order; otherwise the rows
    ''' are sorted by value and only the two ends are written. Each output row starts with the
    ''' source file path and ends with the signed value to three decimals.
    ''' </summary>
    Private Sub ExtractAndMergeChisquaredFiles(ByRef sChiSqFile As String, ByVal iNumberToExtract As Integer, ByRef swOut As System.IO.StreamWriter)

        Dim sHeader As String
        Dim sSplit() As String
        Dim iNumber As Integer
        Dim i As Integer
        Dim srRead As System.IO.StreamReader
        Dim sLines() As String
        Dim dValueOrder() As Double
        Dim iIndex() As Integer
        Dim j As Integer
        Dim iPosStart As Integer


        ' The count plus one leaves a slot for the Nothing read at end of file, which ends the
        ' loop below. Files giving fewer than 3 are skipped entirely, header included.
        iNumber = i_CountLinesInFile(sChiSqFile, False) + 1

        If iNumber < 3 Then Exit Sub

        ReDim sLines(iNumber)
        ReDim dValueOrder(iNumber)

        srRead = New System.IO.StreamReader(sChiSqFile)
        sHeader = srRead.ReadLine
        If Not sHeader Is Nothing Then
            'save header
            swOut.WriteLine("File" & vbTab & sHeader & vbTab & "ChiSqSigned")
            i = 1
            sLines(i) = srRead.ReadLine
        End If

        'Pick up values from lines
        While Not sLines(i) Is Nothing
            sSplit = sLines(i).Split(vbTab)
            ' A row with fewer than 9 fields steps i back, so the next read overwrites its slot
            ' and it is neither stored nor counted.
            If UBound(sSplit) < 8 Then
                i -= 1
            Else
                ' The value comes from the ninth field. It is negated when the eighth field
                ' contains a minus sign, so rows in that direction sort to the other end.
                dValueOrder(i) = Val(sSplit(8))
                iPosStart = sSplit(7).IndexOf("-")
                If iPosStart >= 0 Then
                    dValueOrder(i) = -dValueOrder(i)
                End If
            End If
            i += 1
            sLines(i) = srRead.ReadLine
        End While
        srRead.Close()

        'now have values. Sort them
        i -= 1

        ' Example with N = 20: a file of 40 valid rows is written whole in file order, while one
        ' of 50 rows goes through the sort below.
        If i <= 2 * iNumberToExtract Then
            For j = 1 To i
                swOut.WriteLine(sChiSqFile & vbTab & sLines(j) & vbTab & Format(dValueOrder(j), "0.000"))
            Next
        Else

            ReDim iIndex(i)
            For j = 1 To i
                iIndex(j) = j
            Next
            ' Sorting moves only the index array, so sLines and dValueOrder keep file order and
            ' are always read through iIndex.
            QuickSortDoubleViaIndex(dValueOrder, iIndex, 1, i)

            'output top X
            For j = 1 To iNumberToExtract
                swOut.WriteLine(sChiSqFile & vbTab & sLines(iIndex(j)) & vbTab & Format(dValueOrder(iIndex(j)), "0.000"))
            Next

            ' Walks the sorted index from its last position back N places. With 50 rows and N = 20
            ' that is positions 50 down to 31, so the other extreme is written starting from its
            ' outermost row.
            For j = i To i - iNumberToExtract + 1 Step -1
                swOut.WriteLine(sChiSqFile & vbTab & sLines(iIndex(j)) & vbTab & Format(dValueOrder(iIndex(j)), "0.000"))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Toggles the check mark and copies its new state into the search form's flag, which the
    ''' search code reads.
    ''' </summary>
    Private Sub mnuCalcuateAverageTextLengthForQueryResults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcuateAverageTextLengthForQueryResults.Click

        mnuCalcuateAverageTextLengthForQueryResults.Checked = Not mnuCalcuateAverageTextLengthForQueryResults.Checked

        frmSearch.DefInstance.bgCalcuateAverageTextLengthForQueryResults = mnuCalcuateAverageTextLengthForQueryResults.Checked

    End Sub

    Private Sub mnuFilterLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilterLanguage.Click

        ' On Yes, the search box is filled with the listed words separated by spaces, and the
        ' option to make a new project from matches is ticked. The search itself is left for the
        ' user to run; No and Cancel change nothing.
        If MsgBox("Mozdeh works poorly if there are multiple languages in the data. It is best to filter the texts if this is a problem." & vbNewLine & vbNewLine & _
                  "A simple approximate way to filter by language is to exclude texts not containing any terms that are common in the selected language and rare in others." & vbNewLine & vbNewLine & _
                  "Grefenstette, G. (1995). Comparing two language identification schemes, In Proceedings of 3rd International Conference on Statistical Analysis of Textual Data (JADT 1995), Rome, Italy (pp. 263 268)." & vbNewLine & vbNewLine & _
                  "For English, try the following list: " & vbNewLine & vbNewLine & _
                  "as; had; he; his; it; that; the; to; was; with; you; are; my; their; this; thank; for; she; who; why; where; when; how; love; hate; awesome; great; amazing; more." & vbNewLine & vbNewLine & _
                  "In Mozdeh, run a query with these terms, after checking 'Make new project from search matches' in the Advanced tab. Then work with the new project." & vbNewLine & vbNewLine & _
                  "Add these terms to the query box and tick the save button now?", MsgBoxStyle.YesNoCancel) = vbYes Then
            frmSearch.txtSearch.Text = "as had he his it that the to was with you are my their this thank for she who why where when how love hate awesome great amazing more"
            frmSearch.chkMakeNewProjectFromItems.Checked = True
            MsgBox("Please click the search button, rename the new project with a simple name (e.g., English). When the saving is complete, restart Mozdeh and open the new folder.")
        End If

    End Sub

    ''' <summary>
    ''' Lets the user test the name-ending gender rule on names typed in one at a time, with no data
    ''' changed.
    ''' </summary>
    Private Sub mnuInferGenderFromNameEndings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInferGenderFromNameEndings.Click

        Dim sNameEndingsA As String
        Dim sNameEndingsB As String
        Dim sNameEndingsC As String
        Dim iNameEndingsSetting As Integer
        InitialiseNameEndings(sNameEndingsA, sNameEndingsB, sNameEndingsC, iNameEndingsSetting)

        Dim saNameEndings() As String
        Dim iaNameEndingGenders() As Integer
        Dim iNameEndingCount As Integer
        ' The first two ending strings are passed in swapped order compared with
        ' InitialiseNameEndings; mnuClassifyGender_Click uses the same order, so keep the two
        ' calls in step.
        Call OrganiseGenderNameEndings(sNameEndingsB, sNameEndingsA, sNameEndingsC, saNameEndings, iaNameEndingGenders, iNameEndingCount)

        Dim sTestValue As String = "Sashi"
        ' Each prompt shows the result for the name entered before it, starting with the built-in
        ' example. An empty reply, which is also what Cancel returns, ends the loop.
        Do
            sTestValue = InputBox("Enter a name to check." & vbNewLine & sTestValue & " has gender " & s_GenderCode(i_InferGenderFromNameEndings(sTestValue, saNameEndings, iaNameEndingGenders, iNameEndingCount, iNameEndingsSetting)))
        Loop Until sTestValue = ""

    End Sub


    ''' <summary>
    ''' Reclassifies the gender of posts after a search has run, using either name dictionaries or
    ''' the name-ending rule, on all names or only on names not yet classified.
    ''' </summary>
    Private Sub mnuClassifyGender_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClassifyGender.Click

        If sgFeedName Is Nothing Then
            MsgBox("Please run a search before choosing this option")
            Exit Sub
        End If

        Dim sChoice As String = InputBox("Reclassify the posts with" & vbNewLine & vbNewLine & _
                                         "1: the default male and female dictionaries" & vbNewLine & _
                                         "2: new male and female dictionaries" & vbNewLine & _
                                         "3: new male and female dictionaries, but only for previously unclassified names" & vbNewLine & _
                                         "4: a first name ending rule" & vbNewLine & _
                                         "5: a first name ending rule, but only for previously unclassified names" & vbNewLine & _
                                         "6: Cancel", "Gender re/classification", "1")
        Dim iChoice As Integer
        Try
            ' Val reads only the leading digits, so a blank or cancelled reply gives 0 and, like
            ' option 6, falls through to Case Else, which does nothing.
            iChoice = Val(sChoice)
        Catch ex As Exception
            Exit Sub
        End Try

        Select Case iChoice
            Case 1
                LoadGenderInformation(True, "", "", False)
            Case 2, 3
                Dim bReplaceOnlyBlankGender As Boolean = False
                If iChoice = 3 Then bReplaceOnlyBlankGender = True

                'Now get female names file
                Dim sFemaleNamesFile As String
                Dim sMaleNamesFile As String
                ofdOpenFile.Title = "Select file of FEMALE first names, one per line"
                If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                sFemaleNamesFile = ofdOpenFile.FileName

                'Now get male names file
                ofdOpenFile.Title = "Select file of MALE first names, one per line"
                If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                sMaleNamesFile = ofdOpenFile.FileName

                ' The first argument is the negation of the "unclassified only" choice, so option
                ' 3 passes False here. The name-ending call for options 4 and 5 passes the choice
                ' without negating it, so the two calls use opposite senses.
                LoadGenderInformation(Not bReplaceOnlyBlankGender, sMaleNamesFile, sFemaleNamesFile, False)
            Case 4, 5
                Dim bReplaceOnlyBlankGender As Boolean = False
                If iChoice = 5 Then bReplaceOnlyBlankGender = True

                Dim sNameEndingsA As String
                Dim sNameEndingsB As String
                Dim sNameEndingsC As String
                Dim iNameEndingsSetting As Integer
                Dim saNameEndings() As String
                Dim iaNameEndingGenders() As Integer
                Dim iNameEndingCount As Integer
                InitialiseNameEndings(sNameEndingsA, sNameEndingsB, sNameEndingsC, iNameEndingsSetting)
                OrganiseGenderNameEndings(sNameEndingsB, sNameEndingsA, sNameEndingsC, saNameEndings, iaNameEndingGenders, iNameEndingCount)
                InferGenderFromNameEndings(saNameEndings, iaNameEndingGenders, iNameEndingCount, iNameEndingsSetting, bReplaceOnlyBlankGender)

            Case Else

        End Select

    End Sub

    Private Sub mnuViewAboutFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewAboutFile.Click

        ' The data folder, the project name and "about.txt" are joined with no separator added, so
        ' the folder and project strings must already end with path separators. Quotes keep a path
        ' with spaces as one argument.
        Shell("Notepad.exe " & Chr(34) & sgRSSDataFolder & sgActiveProject & "about.txt" & Chr(34), AppWinStyle.NormalFocus)

    End Sub

    ''' <summary>
    ''' Turning this option on also turns on average text length reporting, in both the menu and the
    ''' search form. Turning it off leaves the average option as it is.
    ''' </summary>
    Private Sub mnuSaveSearchMatchLengths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveSearchMatchLengths.Click

        mnuSaveSearchMatchLengths.Checked = Not mnuSaveSearchMatchLengths.Checked

        frmSearch.DefInstance.bgSaveSearchMatchLengths = mnuSaveSearchMatchLengths.Checked

        If mnuSaveSearchMatchLengths.Checked And Not mnuCalcuateAverageTextLengthForQueryResults.Checked Then
            mnuCalcuateAverageTextLengthForQueryResults.Checked = True
            frmSearch.DefInstance.bgCalcuateAverageTextLengthForQueryResults = True
        End If

    End Sub

    Private Sub mnuReportMatchingLabelsForAllNewSearches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportMatchingLabelsForAllNewSearches.Click
        mnuReportMatchingLabelsForAllNewSearches.Checked = Not mnuReportMatchingLabelsForAllNewSearches.Checked
        frmSearch.DefInstance.bgReportSearchMatchLabels = mnuReportMatchingLabelsForAllNewSearches.Checked
    End Sub

    Private Sub mnuLoadGenderFromRssHeadings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadGenderFromRssHeadings.Click
        ' The splash screen and wait cursor stay up for the whole gender load and are both removed
        ' once it returns.
        WaitSplashScreen.Show()
        WaitSplashScreen.lblTechnical.Text = "Loading genders..."
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        LoadGenderInformationFromFeedHeaders(Me)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        WaitSplashScreen.Close()
    End Sub

    Private Sub mnuReportEmergingTermRetweetConfidenceIntervals_Click(sender As Object, e As EventArgs) Handles mnuReportEmergingTermRetweetConfidenceIntervals.Click
        ' A report already at the default path is only replaced after the user confirms it, or
        ' picks another name, in the save dialog; otherwise the default path is written directly.
        Dim sReportFile As String = sgReportsFolder & "\NewTermRetweetConfidenceIntervals.txt"
        If IO.File.Exists(sReportFile) Then
            sfdSaveFile.FileName = sReportFile
            If (sfdSaveFile.ShowDialog <> Windows.Forms.DialogResult.OK) Then Exit Sub
            sReportFile = sfdSaveFile.FileName
        End If
        Me.Cursor = Cursors.WaitCursor

        ' Vocabulary counts are loaded before the report, which draws on them together with the
        ' minimum and maximum frequency settings read here.
        LoadVocabItemCountsIfNecessary(frmSearch.DefInstance, True)


        Dim iNumberToCalculate As Integer = 5
        Dim iMinFreq As Integer = igMatchingWordIDListMinFreq
        Dim iMaxFreq As Integer = igMatchingWordIDListMaxFreq
        ReportEmergingTermRetweetConfidenceIntervals(iNumberToCalculate, iMinFreq, iMaxFreq, sReportFile, frmSearch.DefInstance)
        Me.Cursor = Cursors.Default

        MsgBox("Results in " & sReportFile)
        ViewReports()
    End Sub
    Private Sub mnuAlwaysSaveMineAssociationToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlwaysSaveMineAssociationToFile.Click
        ' Toggles the menu check mark and mirrors its state into the search form flag, as the
        ' other option toggles do.
        mnuAlwaysSaveMineAssociationToFile.Checked = Not mnuAlwaysSaveMineAssociationToFile.Checked
        frmSearch.DefInstance.bgAlwaysSaveMineAssociationToFile = mnuAlwaysSaveMineAssociationToFile.Checked
    End Sub

    Private Sub mnuMineAssociationsSeparatelyForEachDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMineAssociationsSeparatelyForEachDay.Click
        frmSearch.DefInstance.WordFrequenciesForDailyMatches()
    End Sub

    ''' <summary>
    ''' Runs detection for one chosen emotion over all texts, then loads the scores it produced and
    ''' marks that emotion as the one loaded.
    ''' </summary>
    Private Sub mnuDetectEmotionInAllTexts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDetectEmotionInAllTexts.Click

        Dim sListOfEmotions = s_ListEmotions()
        If sListOfEmotions = "" Then
            MsgBox("No emotions found")
            Exit Sub
        End If

        Dim sEmotionType As String
        ' The whole list is the default reply, so the ends are trimmed of spaces and commas. A
        ' cancelled reply becomes empty and stops the handler.
        sEmotionType = InputBox("Chose an emotion from this list: " & vbNewLine & sListOfEmotions, , sListOfEmotions).Trim().Trim(",")
        If sEmotionType = "" Then
            Exit Sub
        End If

        'SaveRSSIndexingOptionsFile
        Dim sText As String = "Detecting " & sEmotionType & "..."
        LookBusy(sText)
        ' The flag is set before the options file is saved, so the saved options match the
        ' analysis that follows.
        bgUseRealSentimentAnalysis = True
        Call SaveRSSIndexingOptionsFile()
        DetectSentimentAndCountCitationsInAllTexts(True, True, True, sEmotionType, Me, Nothing, Nothing)
        ' The score file path has the same form as the one mnuLoadEmotionScores_Click builds, so
        ' scores saved here can be loaded again later from that menu.
        LoadSentimentStrengths(sgItemAndFeedIDFolder & "\Emotion" & sEmotionType & ".txt")
        bgUseRealSentimentAnalysis = True
        sgEmotionTypeLoaded = sEmotionType
        sText = ""
        ' An empty message makes LookReady beep instead of showing a box, and the emotion name
        ' becomes the title bar text.
        LookReady(sText, sEmotionType)


    End Sub

    Private Sub mnuLoadEmotionScores_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLoadEmotionScores.Click

        Dim sEmotionScoreFile As String

        ' Only emotions whose scores were calculated earlier are offered; the prompt also lists
        ' all emotions so the user knows which ones could still be detected.
        Dim sListOfEmotionScores = s_ListEmotionsAlreadyCalculated()
        If sListOfEmotionScores = "" Then
            MsgBox("No emotion scores calculated yet.")
            Exit Sub
        End If

        Dim sEmotionType As String
        sEmotionType = InputBox("Chose an emotion from this list: " & vbNewLine & vbNewLine & sListOfEmotionScores & vbNewLine & vbNewLine & _
                                     "Or cancel and classify one of the following:" & vbNewLine & s_ListEmotions, , sListOfEmotionScores).Trim().Trim(",")

        If sEmotionType = "" Then
            Exit Sub
        End If

        sEmotionScoreFile = sgItemAndFeedIDFolder & "\Emotion" & sEmotionType & ".txt"
        ' If no score file exists for the typed name, the user can browse for one. The .txt filter
        ' set here stays on the shared open dialog for later use.
        If Not IO.File.Exists(sEmotionScoreFile) Then
            ofdOpenFile.Filter = "Text (*.txt)|*.txt"
            ofdOpenFile.FileName = sEmotionScoreFile
            ofdOpenFile.Title = "Select emotion strength file"
            If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            sEmotionScoreFile = ofdOpenFile.FileName
        End If

        Dim sText = "Loading..."
        LookBusy(sText)
        LoadSentimentStrengths(sEmotionScoreFile)
        bgUseRealSentimentAnalysis = True
        sgEmotionTypeLoaded = sEmotionType
        sText = ""
        LookReady(sText, sEmotionType)

    End Sub

    ''' <summary>
    ''' Reports the most retweeted texts from the raw data folder, using only the first .txt file
    ''' that GetFiles returns.
    ''' </summary>
    Private Sub mnuReportTopRetweeted_Click(sender As Object, e As EventArgs) Handles mnuReportTopRetweeted.Click

        Dim sRawFiles() As String = IO.Directory.GetFiles(sgDataFolder, "*.txt")
        If UBound(sRawFiles) < 0 Then MsgBox("No files found in raw data folder!" & vbNewLine & sgDataFolder) : Exit Sub


        Dim bIncludeUsernames As Boolean = True
        ' A cancelled or non-numeric reply gives 0, which ends the handler, so at least one
        ' retweet is always required.
        Dim iMinRetweets As Integer = Val(InputBox("Minimum number of retweets to report?", , 500))
        If iMinRetweets < 1 Then Exit Sub
        Dim scontainsText As String = InputBox("Text that must be in each tweet (if any)? Not case sensitive. Separate multiple with | and don;t include spurioius spaces", , "")
        ' The match texts become part of the default file name, with "|" changed to "-"; with no
        ' texts given the name is "RetweetsTopRT.txt".
        Dim sSaveFile As String = sgReportsFolder & "\Retweets" & scontainsText.Replace("|", "-") & "TopRT.txt"
        If Not modBasicFileOperations.b_SetFilenameAsDefaultAndRequestConfirmationIfExists(sSaveFile, "File for results", sfdSaveFile) Then Exit Sub


        LookBusy("Finding most retweeted")
        ' The results path is read back from the save dialog, since the confirmation helper left
        ' the chosen name there.
        ListMostRetweeted(sRawFiles(0), bIncludeUsernames, scontainsText, iMinRetweets, sfdSaveFile.FileName, Me)
        LookReady("Finished! Results here:" & vbNewLine & sfdSaveFile.FileName)

    End Sub

    ''' <summary>
    ''' Lists the tweets of a raw data file (header line, then text in column 4, tweeter in column 9
    ''' and retweet count in column 11) with at least iMinRetweets retweets and, when sContainsText
    ''' is given, any of its |-separated texts (not case sensitive). A retweet "RT @user: text"
    ''' counts as the original text of @user, so each text is listed once, with its highest count,
    ''' most retweeted first.
    ''' </summary>
    Private Sub ListMostRetweeted(ByVal sRawFile As String, ByVal bIncludeUsernames As Boolean, ByVal sContainsText As String, ByVal iMinRetweets As Integer, ByVal sSaveFile As String, ByRef frmForm As Form)
        ' Zero-based field indexes within each tab-split line.
        Const TEXT_COL As Integer = 3, USER_COL As Integer = 8, RETWEETS_COL As Integer = 10
        Dim sTexts() As String = sContainsText.ToLower.Split("|"c)
        ' Parallel 1-based arrays keyed by trie position: the text, the trie's two child pointers,
        ' the first tweeter seen and the highest retweet count.
        Dim sTweet(1000) As String, iLessPtr(1000) As Integer, iMorePtr(1000) As Integer
        Dim sTweeter(1000) As String, iRetweets(1000) As Integer
        Dim iTweets, iPos, iCount As Integer
        Dim sFields(), sText, sUser As String

        Dim srRaw As New IO.StreamReader(sRawFile)
        Dim sLine As String = srRaw.ReadLine
        ' The first line read is the header and is discarded here.
        If sLine IsNot Nothing Then sLine = srRaw.ReadLine
        Do Until sLine Is Nothing
            sFields = sLine.Split(vbTab)
            If UBound(sFields) >= RETWEETS_COL Then
                iCount = Val(sFields(RETWEETS_COL))
                sText = sFields(TEXT_COL)
                sUser = sFields(USER_COL)
                ' Example: "RT @abc: hello world" gives user "abc" and text "hello world".
                ' Requiring ": " after position 0 leaves malformed retweet prefixes unchanged.
                If sText.StartsWith("RT @") AndAlso sText.IndexOf(": ") > 0 Then
                    sUser = sText.Substring(4, sText.IndexOf(": ") - 4)
                    sText = sText.Substring(sText.IndexOf(": ") + 2)
                End If
                ' The match texts are checked against the text after any retweet prefix is
                ' removed, lowercased, so matching is not case sensitive.
                If iCount >= iMinRetweets AndAlso (sContainsText = "" OrElse Array.Exists(sTexts, Function(s) sText.ToLower.Contains(s))) Then
                    ' Example: at 999 stored texts the arrays, whose upper bound is 1000, grow to
                    ' an upper bound of 1998. Growing before the lookup leaves room for the new
                    ' text it may add.
                    If iTweets + 1 >= UBound(sTweet) Then
                        ReDim Preserve sTweet(2 * iTweets), iLessPtr(2 * iTweets), iMorePtr(2 * iTweets), sTweeter(2 * iTweets), iRetweets(2 * iTweets)
                    End If
                    ' iTweets is changed only by this call, so the count shown and the sort below
                    ' depend on the lookup raising it when a new text is added.
                    iPos = Trie.i_GetTriePositionForString(sText, sTweet, iLessPtr, iMorePtr, iTweets)
                    ' A text seen more than once keeps its highest count and the user stored on
                    ' its first appearance.
                    If iCount > iRetweets(iPos) Then iRetweets(iPos) = iCount
                    If sTweeter(iPos) = "" Then sTweeter(iPos) = sUser
                End If
            End If
            sLine = srRaw.ReadLine
        Loop
        srRaw.Close()
        frmForm.Text = iTweets & " tweets with at least " & iMinRetweets & " retweets"

        Dim iIndex(iTweets) As Integer
        For iPos = 1 To iTweets
            iIndex(iPos) = iPos
        Next iPos
        ' The sort reorders only the index array over positions 1 to iTweets, so the trie arrays
        ' keep their pointers intact.
        If iTweets > 1 Then QuickSortNumbersDescendingViaIndex(iRetweets, iIndex, 1, iTweets)

        Dim swOut As New IO.StreamWriter(sSaveFile)
        swOut.WriteLine("Retweets" & If(bIncludeUsernames, vbTab & "Tweeter", "") & vbTab & "Tweet")
        For iPos = 1 To iTweets
            swOut.WriteLine(iRetweets(iIndex(iPos)) & If(bIncludeUsernames, vbTab & sTweeter(iIndex(iPos)), "") & vbTab & sTweet(iIndex(iPos)))
        Next iPos
        swOut.Close()
    End Sub

    ''' <summary>
    ''' DoEvents lets the title and cursor change appear before the long job blocks the interface.
    ''' </summary>
    Private Sub LookBusy(Optional ByRef sTitleBarMessage As String = "Working")
        Me.Text = sTitleBarMessage & "..."
        Me.Cursor = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' With no title text the product name is restored. With no message there is only a beep, so
    ''' callers choose whether the end of a job needs a box.
    ''' </summary>
    Private Sub LookReady(Optional ByRef sMsgBoxMessage As String = "", Optional ByRef sTitleBarText As String = "")
        If sTitleBarText = "" Then
            Me.Text = Application.ProductName
        Else
            Me.Text = sTitleBarText
        End If
        Me.Cursor = Cursors.Default
        System.Windows.Forms.Application.DoEvents()

        If sMsgBoxMessage <> "" Then
            MsgBox(sMsgBoxMessage)
        Else
            Beep()
        End If
    End Sub

    Private Sub mnuGetCountriesOfUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetCountriesOfUsers.Click

        ' A V2 user information file in the project selects the V2 lookup; otherwise V1 runs.
        ' Either way the countries are saved into the index afterwards and the search form's
        ' country box is filled.
        If IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Twitter2UserInfo.txt") Then
            GetCountriesOfUsersV2()
        Else
            GetCountriesOfUsersV1()
        End If
        SaveRSSIndexWithCountries()
        frmSearch.DefInstance.PopulateCountryBoxIfNecessary()
        MsgBox("Done! The country selection box can now be used.")
    End Sub

    ''' <summary>
    ''' Builds a trie of the project's users and fills their countries from the saved user details
    ''' file. Users still missing can then be looked up online, and those still without a country
    ''' are marked so they are not looked up again.
    ''' </summary>
    Private Sub GetCountriesOfUsersV1()

        mnuGetCountriesOfUsers.Enabled = False

        Dim sUserDetailsFile As String = sgRSSDataFolder & "UserInfoFile.txt"

        'Temporary file in Mozdeh format
        Dim sMozdehUserInfoFile As String = sgRSSDataFolder & sgActiveProject & "TwitterUserInfoFile.txt"
        Me.Text = "Sorting " & igFeedCount & " users"
        Me.Cursor = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        Dim saUsernames() As String
        Dim iUserItemCounts() As Integer
        Dim isaIndex() As Integer
        Dim isaUserResultsIndex() As Integer
        Dim iUsernames As Integer

        Call GetTrieOfUsersInProject(saUsernames, iUserItemCounts, isaIndex, isaUserResultsIndex, iUsernames)

        ' With no users the cursor is reset and the handler leaves; the title keeps the sorting
        ' text set above.
        If iUsernames < 1 Then Me.Cursor = Cursors.Default : Exit Sub

        Me.Text = "Checking " & iUsernames & " users for countries previously found"
        System.Windows.Forms.Application.DoEvents()

        Dim iPopulatedUsers As Integer
        iPopulatedUsers = i_PopulateUserCountriesFromMozdehFileV1(sUserDetailsFile, saUsernames, iUserItemCounts, isaIndex, isaUserResultsIndex, iUsernames, Me)

        Me.Cursor = Cursors.Default

        If iUsernames - iPopulatedUsers > 0 Then
            ' Example: 50000 users not yet found gives an estimate of 0.250 hours at 200000 users
            ' per hour. Yes fetches them, No keeps only the saved results and Cancel stops here.
            Select Case MsgBox("This will probably take " & Format((iUsernames - iPopulatedUsers) / 200000, "0.000") & " hours for the " & iUsernames - iPopulatedUsers & " users out of " & iUsernames & " not previously found (may be missing). Do it anyway?" & vbNewLine & "No: only use saved results; Cancel: give up.", vbYesNoCancel)


                ' The MsgBoxResult values for Yes and No equal DialogResult's, so these cases
                ' match the reply.
                Case Windows.Forms.DialogResult.Yes

                    Me.Text = "Finding user countries from Twitter for " & iUsernames - iPopulatedUsers & " users not checked before"
                    Me.Cursor = Cursors.WaitCursor
                    System.Windows.Forms.Application.DoEvents()

                    ' If the online lookup reports failure, countries are filled again from the
                    ' saved file, so any results it saved before stopping are still used.
                    If Not b_GetUserCountriesFromTwitter(sMozdehUserInfoFile, sUserDetailsFile, saUsernames, iUserItemCounts, isaIndex, isaUserResultsIndex, iUsernames) Then
                        i_PopulateUserCountriesFromMozdehFileV1(sUserDetailsFile, saUsernames, iUserItemCounts, isaIndex, isaUserResultsIndex, iUsernames, Me)

                    End If


                    Dim swUserDetails As New System.IO.StreamWriter(sUserDetailsFile, True, System.Text.Encoding.UTF8)
                    Dim i As Integer
                    For i = 1 To igFeedCount
                        ' Feeds still without a country are set to "None" in memory and appended
                        ' to the details file as a URL with an empty country field, so later runs
                        ' find them there as already checked.
                        If sgFeedCountry(i) = "" Then
                            sgFeedCountry(i) = "None"
                            If i Mod 1000 = 0 Then Debug.WriteLine("Adding to RSSFeedData.txt " & i)
                            swUserDetails.WriteLine(sgFeedURL(i) & vbTab)
                        End If

                    Next
                    swUserDetails.Close()


                Case Windows.Forms.DialogResult.No

                Case Else
                    ' Cancel leaves without the final status text, so the title bar still shows
                    ' the earlier message.
                    Exit Sub

            End Select
        End If

        Me.Text = iUsernames & " users checked online"
        Me.Cursor = Cursors.Default
        System.Windows.Forms.Application.DoEvents()

    End Sub

End Class
