' Partial form code for the search screen's option boxes, association mining and saving sample
' texts. The option handlers colour an input red when it no longer holds its neutral value and set
' bgParameterChange so that later code knows the search settings changed. The association buttons
' clean each comma-separated query list with CleanCowordList and pass it through
' CalculateCowordFrequenciesForSingleLine to CalculateCowordFrequencies. WATA collects its
' settings through dialogs, then WataProcessFile reads a word list row by row and calls
' SaveRandomSearchMatchesToFile for each word, which writes a shuffled random sample of matching
' texts to one shared StreamWriter. MakeWordFreqMatrix builds Pajek co-occurrence files for a term
' list and opens the result in a Network form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.data
Imports System.Math
Imports System.net

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Red marks a minimum-citations filter as active; any text that Val reads as non-zero counts,
    ''' so "abc" and "0" both stay black.
    ''' </summary>
    Private Sub txtMinCitations_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinCitations.TextChanged

        bgParameterChange = True
        Try
            If Val(txtMinCitations.Text) <> 0 Then 'Ok
                txtMinCitations.ForeColor = Color.Red
            Else 'Ok
                txtMinCitations.ForeColor = Color.Black
            End If
        Catch excep As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Red when the maximum is below igMaxCitations, which means the maximum is actually cutting
    ''' off results; ResetSearchParameters puts the box back to igMaxCitations so that it turns
    ''' black again.
    ''' </summary>
    Private Sub txtMaxCitations_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxCitations.TextChanged

        bgParameterChange = True
        Try
            If Val(txtMaxCitations.Text) < igMaxCitations Then
                txtMaxCitations.ForeColor = Color.Red
            Else
                txtMaxCitations.ForeColor = Color.Black
            End If
        Catch excep As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A new sort order restarts the listing at the first item, and re-runs only when the current
    ''' search already has matches; otherwise it just flags the change.
    ''' </summary>
    Private Sub cboSortBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSortBy.SelectedIndexChanged

        optUseFirstItemID.Checked = True
        txtFirstFeedToShow.Text = "1"

        bgParameterChange = True

        If igCurrentSearchMatchesCount > 0 Then
            ' The screen is locked while results are rebuilt, and DoEvents lets the disabled state
            ' paint before the slow work starts.
            EnableClickablePartsOfScreen(False)
            Application.DoEvents()

            If chkSearchByVideo.Checked = True Then
                ShowVideosInListBox(0)
                ' The video listing counts as applying the current settings, so the change flag
                ' set above is cleared again here.
                bgParameterChange = False  'as the above changes dummy parameters
            Else

                Search(True)

            End If
            EnableClickablePartsOfScreen(True)
            Application.DoEvents()
        End If

    End Sub

    Private Sub chkOnlyIncludeTimestampComments_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOnlyIncludeTimestampComments.CheckedChanged

        bgParameterChange = True

    End Sub

    ''' <summary>
    ''' The minimum-comments box and its label only mean something in video mode, so they are shown
    ''' and hidden together with this tick.
    ''' </summary>
    Private Sub chkSearchByVideo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSearchByVideo.CheckedChanged
        txtMinCommentsToListVideo.Visible = chkSearchByVideo.Checked
        lblMinComments.Visible = chkSearchByVideo.Checked

        If chkSearchByVideo.Checked = True Then
            chkSearchByVideo.ForeColor = Color.Red
        Else 'Ok
            chkSearchByVideo.ForeColor = Color.Black
        End If
        bgParameterChange = True
    End Sub


    Private Sub txtMinCommentsToListVideo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinCommentsToListVideo.TextChanged

        Dim iMinVideoCommentAmount As Integer

        ' The handler does nothing while the box is hidden, which means it only acts when video
        ' mode is on.
        If txtMinCommentsToListVideo.Visible = False Then Exit Sub

        If igYouTubeV3IdListCount > 1 Then
            ShowVideosInListBox(0)
        End If

        Try
            iMinVideoCommentAmount = Val(txtMinCommentsToListVideo.Text)
        Catch excep As Exception

        End Try

        ' Red only above 1, because a minimum of 0 or 1 comments filters out no listed video.
        If iMinVideoCommentAmount > 1 Then
            txtMinCommentsToListVideo.ForeColor = Color.Red
        Else 'Ok
            txtMinCommentsToListVideo.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Setting Text to its trimmed value raises this handler again, which then runs on text that is
    ''' already trimmed.
    ''' </summary>
    Private Sub txtVideoId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVideoId.TextChanged

        If txtVideoId.Text <> "" Then 'Ok
            txtVideoId.Text = txtVideoId.Text.Trim

            ' Comments are counted per video only once. If the connections file is missing, the
            ' user is asked first because counting may be slow; if it exists, counting runs
            ' without asking.
            If bgYouTubeVideoCommentsCounted = False Then 'Ok
                If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Comment-VideoConnections.txt") = False Then 'Ok
                    If MsgBox("Check comments for video IDs for this option? This may be slow.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then 'Ok
                        CountCommentsPerYouTubeVideoAndBuildArrays(Me)
                        pbProgressBar.Visible = False
                    Else
                        ' Declining empties the box, which fires this handler again with empty
                        ' text, so the box turns black and the parameter-change flag is still set.
                        txtVideoId.Text = ""
                        Exit Sub
                    End If
                Else 'Ok
                    CountCommentsPerYouTubeVideoAndBuildArrays(Me)
                    pbProgressBar.Visible = False
                End If
            End If
        End If

        ' Red only for exactly 11 characters, the length that is treated here as a complete video
        ' ID.
        If txtVideoId.Text.Length = 11 Then
            txtVideoId.ForeColor = Color.Red
        Else 'Ok
            txtVideoId.ForeColor = Color.Black
        End If
        bgParameterChange = True

    End Sub

    Private Sub tabAdvancedSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabAdvancedSearch.Click

    End Sub

    Private Sub cboSortBy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboSortBy.Validating

        ' Any sort option whose text contains "sentiment" needs igItemNegEmo to be loaded;
        ' cancelling the validation keeps the focus on the emptied combo box.
        If cboSortBy.Text.IndexOf("sentiment") >= 0 Then 'Ok
            If igItemNegEmo Is Nothing Then 'Ok
                MsgBox("Sorry, no sentiment Is loaded yet. Please choose a non-sentiment Sort by Option.")
                cboSortBy.Text = ""
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub txtMinTweetsToExcludeTweeter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinTweetsToExcludeTweeter.TextChanged

        bgParameterChange = True

    End Sub

    Private Sub cboTweeterTweets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTweeterTweets.SelectedIndexChanged

        bgParameterChange = True

    End Sub

    ''' <summary>
    ''' Tidies one comma-separated list of queries: a %label% at its start is moved into the label
    ''' box, and spaces around the queries and empty queries are dropped.
    ''' </summary>
    Private Sub CleanCowordList(ByRef sLine As String)
        Dim iLabelEnd As Integer
        Dim sQuery As String
        Dim lsQueries As New List(Of String)

        ' Example: "%pets% cat, dog,,fish " puts "pets" in cboFeedTypeName and leaves
        ' "cat,dog,fish". A leading % with no closing % is left alone and split as an ordinary
        ' query.
        If sLine.StartsWith("%") Then
            iLabelEnd = sLine.IndexOf("%", 1)
            If iLabelEnd > 0 Then
                cboFeedTypeName.Text = sLine.Substring(1, iLabelEnd - 1).Trim
                sLine = sLine.Substring(iLabelEnd + 1)
            End If
        End If

        For Each sQuery In sLine.Split(","c)
            If sQuery.Trim <> "" Then lsQueries.Add(sQuery.Trim)
        Next
        sLine = String.Join(",", lsQueries)
    End Sub

    ''' <summary>
    ''' Compares the words in the texts matching each query of the list against those of the other
    ''' queries, with the limits and options of the association mining panels. With male v. female
    ''' ticked, each query is instead compared between male and female authors, one file set per
    ''' query.
    ''' </summary>
    Private Sub CalculateCowordFrequenciesForSingleLine(ByVal sLine As String, ByVal sMainResultsFile As String)
        Dim sQueries() As String = sLine.Split(","c)
        Dim sQuery As String

        ' In the male v. female mode, each query is searched as "query <M>" against "query <F>",
        ' and its results file name gets " query.txt" added after the chopped main name.
        If chkAssociationMiningMaleVsFemale.Checked Then
            For Each sQuery In sQueries
                CalculateCowordFrequencies({sQuery & " <M>", sQuery & " <F>"}, Val(txtMinFreqForWordCounts.Text), Val(txtMaxFreqForWordCounts.Text), chkOnlyTestConsecutiveWordPairs.Checked, chkAssociationMiningCompareAgainstNonMatchingTexts.Checked, chkAssociationMiningMinFreqIsAcrossTwoSets.Checked, chkIgnoreHashtags.Checked, chkIgnoreAts.Checked, s_ChopFileNameExtension(sMainResultsFile) & " " & sQuery & ".txt", Me)
            Next
        Else
            CalculateCowordFrequencies(sQueries, Val(txtMinFreqForWordCounts.Text), Val(txtMaxFreqForWordCounts.Text), chkOnlyTestConsecutiveWordPairs.Checked, chkAssociationMiningCompareAgainstNonMatchingTexts.Checked, chkAssociationMiningMinFreqIsAcrossTwoSets.Checked, chkIgnoreHashtags.Checked, chkIgnoreAts.Checked, sMainResultsFile, Me)
        End If
    End Sub

    ''' <summary>Red marks the male v. female comparison as on; it is read when Calculate is clicked.</summary>
    Private Sub chkAssociationMiningMaleVsFemale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAssociationMiningMaleVsFemale.CheckedChanged
        If chkAssociationMiningMaleVsFemale.Checked = True Then
            chkAssociationMiningMaleVsFemale.ForeColor = Color.Red
        Else
            chkAssociationMiningMaleVsFemale.ForeColor = Color.Black
        End If
    End Sub

    Private Sub txtCowordList_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCowordList.TextChanged
        ' The button is only usable while the box holds something other than spaces.
        cmdCalculateCowordFrequencies.Enabled = (txtCowordList.Text.Trim <> "")
    End Sub

    Private Sub cmdCalculateCowordFrequencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculateCowordFrequencies.Click
        'Compare the words in the texts matching the queries in the box
        Dim sLine As String = txtCowordList.Text.Trim

        ' Cleaning can empty the list (for example ", ,"), and then nothing is run and no save
        ' dialog appears.
        CleanCowordList(sLine)
        If sLine = "" Then Exit Sub

        sfdSaveFile.Title = "Select main filename To save results In - derivative filenames will also be created"
        ' The default name combines the frequency limits, for example minimum "5" and maximum
        ' "10000000" give "Assoc5-10M.txt" in the reports folder.
        sfdSaveFile.FileName = sgReportsFolder & "\Assoc" & txtMinFreqForWordCounts.Text & "-" & s_ShortNumber(txtMaxFreqForWordCounts.Text) & ".txt"
        sfdSaveFile.InitialDirectory = sgReportsFolder
        If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        EnableClickablePartsOfScreen(False)
        System.Windows.Forms.Application.DoEvents()

        CalculateCowordFrequenciesForSingleLine(sLine, sfdSaveFile.FileName)

        Me.Cursor = Cursors.Default
        EnableClickablePartsOfScreen(True)
        MsgBox("Finished finding word associations! Results saved In derivatives Of" & vbCrLf & _
               sfdSaveFile.FileName)
        ' The caption is put back to the program and project names after processing.
        Me.Text = Application.ProductName & s_CurrentProjectAndSubproject()

        ViewReports()

    End Sub

    Private Sub cmdCalculateCowordFrequenciesFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculateCowordFrequenciesFromFile.Click
        'Process a file of word association queries, one set per line

        Dim sr As StreamReader
        Dim sLine As String

        ofdOpenFile.Title = "Select plain text file With one Set Of word association queries To process per line"
        ofdOpenFile.InitialDirectory = sgReportsFolder
        If ofdOpenFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        sfdSaveFile.Title = "Select main filename To save results In - derivative filenames will also be created"
        sfdSaveFile.FileName = sgReportsFolder & "\Assoc" & txtMinFreqForWordCounts.Text & "-" & s_ShortNumber(txtMaxFreqForWordCounts.Text) & ".txt"
        sfdSaveFile.InitialDirectory = sgReportsFolder
        If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        EnableClickablePartsOfScreen(False)
        System.Windows.Forms.Application.DoEvents()

        sr = New StreamReader(ofdOpenFile.FileName)
        sLine = sr.ReadLine
        ' Each line is cleaned separately, so a %label% on one line also changes cboFeedTypeName
        ' for the lines after it. Lines that clean to nothing are skipped.
        While Not sLine Is Nothing
            sLine = sLine.Trim
            CleanCowordList(sLine)
            If sLine <> "" Then CalculateCowordFrequenciesForSingleLine(sLine, sfdSaveFile.FileName)
            sLine = sr.ReadLine
        End While
        sr.Close()

        Me.Cursor = Cursors.Default
        EnableClickablePartsOfScreen(True)
        MsgBox("Finished finding word associations from file! Results saved In derivatives Of" & vbCrLf & _
               sfdSaveFile.FileName)
        Me.Text = Application.ProductName & s_CurrentProjectAndSubproject()

        ViewReports()

    End Sub

    Private Sub cmdWATA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWATA.Click
        WATA()
    End Sub

    Public Sub WATA()
        'Write All Texts: save to file all texts matching a word, or word and filter(s)

        Dim iWordCol, iStart, iEnd, iStepLen As Integer
        Dim sLine As String
        Dim bUseFiltersOnScreen As Boolean
        Dim sFiltersOnScreenUsed As String
        Dim sFileSuffix As String

        ' The placeholder prompt is cleared so that it is never read as a query or as part of the
        ' file suffix below.
        If txtSearch.Text = "[click to enter query]" Then txtSearch.Text = ""

        ofdOpenFile.Title = "Select plain text file of word association results or one word/query per line"
        ofdOpenFile.InitialDirectory = sgReportsFolder
        If ofdOpenFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' The first header line is read to tell an association results file, identified by "Term
        ' [" or "MatchPc", from a plain word list.
        sLine = TextProcessing.s_ListColumnHeaders(ofdOpenFile.FileName, 0, 12)
        ' iEnd first holds the file's line count, used only for the maximum shown in the prompt
        ' and for the default answer.
        iEnd = modBasicFileOperations.i_CountLinesInFile(ofdOpenFile.FileName, False)

        ' For association files the word column and first data row are fixed at 1 and 2; for other
        ' files the user supplies them, and a zero or non-numeric answer cancels.
        If sLine.IndexOf("Term [") >= 0 OrElse sLine.IndexOf("MatchPc") >= 0 Then 'Is an association file
            iWordCol = 1
            iStart = 2
        Else
            iWordCol = Val(InputBox("Column containing words?" & vbCrLf & sLine, , "1"))
            If iWordCol <= 0 Then Exit Sub
            iStart = Val(InputBox("First line/word of file to process? Enter 2 to skip the header row.", , "2"))
            If iStart <= 0 Then Exit Sub
        End If

        ' The answer is a count of rows, turned into a last row number. Example: a 250-line file
        ' starting at row 2 offers a default of 100, so iEnd becomes 100 + 2 - 1 = 101 and rows 2
        ' to 101 are processed.
        iEnd = Val(InputBox("Number of lines/words of file to process?", "Maximum allowed is " & iEnd - iStart + 1, Min(100, iEnd - iStart + 1)))
        If iEnd <= 0 Then Exit Sub
        iEnd = iEnd + iStart - 1

        iStepLen = Val(InputBox("Number of texts to save for each word?", , "100"))
        If iStepLen <= 0 Then Exit Sub

        'filter selection
        sFiltersOnScreenUsed = s_SummariseFiltersOnScreen(Me)
        ' Leading spaces and commas are stripped from the filter summary before it is shown and
        ' later appended to the output header.
        sFiltersOnScreenUsed = sFiltersOnScreenUsed.Trim(" ").Trim(",")
        Dim sMessage As String = "Use filters and search query set on screen (e.g., gender, country) for results?" & vbCrLf & _
            "Current filters set (if any):" & sFiltersOnScreenUsed

        If MsgBox(sMessage, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bUseFiltersOnScreen = True
        Else
            sFiltersOnScreenUsed = ""
        End If

        sFileSuffix = "Wata.txt"
        ' The suffix records the filters used. Female gives "F", otherwise Male gives "M",
        ' otherwise the query text is used, and the country box text is added after it; for
        ' example Female with country "UK" gives "WataFUK.txt".
        If bUseFiltersOnScreen = True Then
            Dim sTemp As String = txtSearch.Text

            If sFiltersOnScreenUsed.IndexOf("Female") >= 0 Then
                sTemp = "F"
            ElseIf sFiltersOnScreenUsed.IndexOf("Male") >= 0 Then
                sTemp = "M"
            End If
            If cboUserCountry.Text <> "" Then
                sTemp = sTemp & cboUserCountry.Text
            End If

            If sTemp <> "" Then sFileSuffix = "Wata" & sTemp & ".txt"
        End If

        sfdSaveFile.Title = "Select filename For results"
        sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & sFileSuffix
        ' The save dialog is only shown when the default output file already exists, so a new file
        ' is written without asking.
        If System.IO.File.Exists(sfdSaveFile.FileName) = True Then
            If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        EnableClickablePartsOfScreen(False)
        System.Windows.Forms.Application.DoEvents()
        'step through word list
        'does not use basic file io as textprocessing.make does not yet use it
        WataProcessFile(ofdOpenFile.FileName, iWordCol - 1, iStart, iEnd, iStepLen, bUseFiltersOnScreen, sFiltersOnScreenUsed, sfdSaveFile.FileName)

        Me.Cursor = Cursors.Default
        EnableClickablePartsOfScreen(True)
        MsgBox("Finished making WATA file of texts matching words and/or filters! Results in:" & vbCrLf & _
               sfdSaveFile.FileName & vbCrLf & vbCrLf & _
               "The results per word are randomly selected and in a random order.")
        Me.Text = Application.ProductName & s_CurrentProjectAndSubproject()

        ViewReports()

    End Sub

    Public Sub WataProcessFile(ByRef sWordListFile As String, ByVal iWordCol As Integer, ByVal iStartRow As Integer, ByVal iEndRow As Integer, ByVal iTextsPerRow As Integer, ByVal bUseFiltersOnScreen As Boolean, ByRef sFiltersOnScreenUsed As String, ByRef sWataFile As String)
        'The input file is a text file which contains one word/query per line whose main results are desired
        'Create file of all results for query using all filters and save a user-specified number of texts (via a specified sort by option)
        'Output is in form of:
        'Query    Date   UserName   Text

        Dim sResult As String
        Dim asLine() As String
        Dim bFirstPass As Boolean
        Dim iLineCount As Integer

        'See: http://stackoverflow.com/questions/7026780/encoding-error-invalidcastexception-in-streamwriter
        Dim swOut As StreamWriter
        Dim sr As StreamReader

        sr = New StreamReader(sWordListFile)
        swOut = New StreamWriter(sWataFile)

        sResult = sr.ReadLine
        While Not sResult Is Nothing

            ' Rows are counted from 1, and reading stops as soon as the count passes iEndRow, so
            ' the rest of the file is never read.
            iLineCount = iLineCount + 1
            If iLineCount > iEndRow Then Exit While
            If iLineCount >= iStartRow Then
                asLine = sResult.Split(vbTab)

                ' Rows with too few tab-separated columns or an empty word cell are skipped
                ' without writing anything.
                If asLine.Length - 1 >= iWordCol Then
                    If asLine(iWordCol) <> "" Then
                        ' The caption shows progress as position/total: word, for example "3/100:
                        ' cat", and DoEvents repaints it.
                        Me.Text = iLineCount - iStartRow + 1 & "/" & iEndRow - iStartRow + 1 & ": " & asLine(iWordCol)
                        Application.DoEvents()
                        ' The header is written with the first texts saved, so it is asked for
                        ' until something has been written to the output file.
                        swOut.Flush()
                        ' Flushing first makes buffered output count in the length, so bFirstPass
                        ' stays true only until some texts have actually been written.
                        If swOut.BaseStream.Length = 0 Then
                            bFirstPass = True
                        Else
                            bFirstPass = False
                        End If

                        SaveRandomSearchMatchesToFile(asLine(iWordCol), iTextsPerRow, bFirstPass, bUseFiltersOnScreen, sFiltersOnScreenUsed, swOut)
                    End If
                End If
            End If
            sResult = sr.ReadLine
        End While

        sr.Close()
        swOut.Close()
    End Sub

    Public Function b_AnySearchFilterSet() As Boolean

        ' Each check compares a control against the neutral value that ResetSearchParameters gives
        ' it, including the 1 to 5 sentiment ranges. The query text and the maximum citations are
        ' not checked here.
        If cboUserCountry.Text <> "" Then Return True
        If cboGender.Text <> "" AndAlso cboGender.Text <> "Any" Then Return True
        If txtURLPart.Text <> "" Then Return True
        If txtMinCitations.Text <> "" AndAlso txtMinCitations.Text <> "0" Then Return True
        If cboFeedTypeName.Text <> "" Then Return True
        If txtMinPos.Text <> "1" Then Return True
        If txtMaxPos.Text <> "5" Then Return True
        If txtMinNeg.Text <> "1" Then Return True
        If txtMaxNeg.Text <> "5" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Empties the query and puts every on-screen filter back to its unfiltered value, so the next
    ''' search runs again over all texts.
    ''' </summary>
    Public Sub ResetSearchParameters()
        txtSearch.Text = ""
        txtFeedIDToMatch.Text = ""
        cboUserCountry.Text = ""
        cboGender.Text = "Any"
        txtURLPart.Text = ""
        txtMinCitations.Text = "0"
        ' With no known maximum (igMaxCitations of 0 or less), the box is left empty rather than
        ' set to 0.
        If igMaxCitations > 0 Then txtMaxCitations.Text = igMaxCitations Else txtMaxCitations.Text = ""
        cboFeedTypeName.Text = ""
        SetSentimentRange("1", "5", "1", "5")
        txtMinTweetsToExcludeTweeter.Text = ""
        chkReportOneMatchPerFeedPerDay.Checked = False
        chkFilterOutDuplicates.Checked = False
        chkTweetedByLabelTweeter.Checked = False
        chkOnlyIncludeTimestampComments.Checked = False
        ' An empty video ID skips the counting prompt in txtVideoId_TextChanged, so resetting
        ' never asks the user anything.
        txtVideoId.Text = ""
        bgParameterChange = True
    End Sub

    ''' <summary>
    ''' A whole number written short for a file name: 10000000 gives "10M", 50000 gives "50K";
    ''' other text comes back as it is.
    ''' </summary>
    Private Function s_ShortNumber(ByVal sNumber As String) As String
        Dim iNumber As Long = Val(sNumber)
        ' Only exact multiples shorten the number. Example: 1500000 is not a whole number of
        ' millions but is a whole number of thousands, so it gives "1500K"; 1500 comes back
        ' unchanged as "1500".
        If iNumber >= 1000000 AndAlso iNumber Mod 1000000 = 0 Then Return (iNumber \ 1000000) & "M"
        If iNumber >= 1000 AndAlso iNumber Mod 1000 = 0 Then Return (iNumber \ 1000) & "K"
        Return sNumber.Trim
    End Function

    Public Sub SaveRandomSearchMatchesToFile(ByRef sQueryWithEmbeddedParameters As String, ByVal iTextsToSave As Integer, ByVal bSaveHeader As Boolean, ByVal bUseFiltersOnScreen As Boolean, ByRef sFiltersOnScreenUsed As String, ByRef swOut As StreamWriter)
        'save file of randomly chosen user-specified number of texts matching a specific query in the current file and using the filters currently on screen, if required
        'The output file should be made ready before this

        Dim aiQueryMatchesSet() As Integer
        Dim iQueryMatchesCount As Integer
        Dim asAllTitles() As String
        Dim iResultsCount As Integer

        If sQueryWithEmbeddedParameters.Length > 0 Then
            ' A leading @ becomes "a@" and a leading # becomes "h#" before the query runs, and
            ' this changed form is also the one written in the output's first column.
            Select Case sQueryWithEmbeddedParameters.Substring(0, 1)
                Case "@"
                    sQueryWithEmbeddedParameters = "a" & sQueryWithEmbeddedParameters
                Case "#"
                    sQueryWithEmbeddedParameters = "h" & sQueryWithEmbeddedParameters
            End Select
        End If

        'sets search query box to include search filters
        DefInstance.txtSearch.Text = DefInstance.txtSearch.Text.Trim

        ' The on-screen query is joined with AND only when filters are wanted and the query is not
        ' empty and differs from the word itself, so the word is never joined to itself.
        If bUseFiltersOnScreen = True AndAlso DefInstance.txtSearch.Text <> "" AndAlso DefInstance.txtSearch.Text <> sQueryWithEmbeddedParameters _
            Then
            sQueryWithEmbeddedParameters = sQueryWithEmbeddedParameters & " AND " & DefInstance.txtSearch.Text
        End If

        'run query
        GetListOfComplexQueryMatches(sQueryWithEmbeddedParameters, aiQueryMatchesSet, iQueryMatchesCount)

        'filter out unwanted filters (e.g., gender, posneg) from array of search results above - but not for WAT and WATA files
        If bUseFiltersOnScreen = True Then
            ' The on-screen filters (for example gender or sentiment) are applied to the matches
            ' after the query has run.
            FilterOutUnwantedMatchesUsingOnscreenFilters(0, 0, aiQueryMatchesSet, iQueryMatchesCount, Me)
        End If

        'build all feed itle array from item indexes
        GetRandomItems(aiQueryMatchesSet, iQueryMatchesCount, iTextsToSave, asAllTitles, iResultsCount)

        'sort titles into index order
        If iResultsCount > 0 Then

            ' Both arrays are 1-based to match GetRandomItems' results, so slot 0 goes unused and
            ' asAllTitles(0) is used only for the header.
            Dim aiTextIndexes(iResultsCount + 1) As Integer 'index for random order of index feeds found by query
            Dim afRnd(iResultsCount + 1) As Double 'random numbers used to randomise the order of aiTextIndexes

            'put indexes into random order - initialise
            For I As Integer = 1 To iResultsCount
                aiTextIndexes(I) = I
                afRnd(I) = Rnd()
            Next I

            'sort into random index order
            QuickSortDoubleViaIndex(afRnd, aiTextIndexes, 1, iResultsCount)

            If bSaveHeader = True Then
                ' The header combines "Word/Query", the column titles held in asAllTitles(0) and
                ' the filter summary, and is written only when the caller says nothing has been
                ' written yet.
                swOut.WriteLine("Word/Query" & vbTab & asAllTitles(0) & sFiltersOnScreenUsed)
            End If
            For I As Integer = 1 To iResultsCount
                swOut.WriteLine(sQueryWithEmbeddedParameters & vbTab & asAllTitles(aiTextIndexes(I)))

            Next I
        End If

    End Sub

    Public Function s_GetTextInMiddle(ByRef sMainText As String, ByRef sStart As String, ByVal sEnd As String, ByVal iStartPos As Integer) As String
        'return the text between sStart and sEnd, searching from iStartPos

        Dim iTextStart As Integer = sMainText.IndexOf(sStart, iStartPos)
        ' Returns an empty string when either marker is missing. Example: text "a<b>c</b>" with
        ' start "<b>" and end "</b>" from 0 finds the start at 1, moves on to 4, finds the end at
        ' 5 and returns "c".
        If iTextStart < 0 Then
            Return ""
        Else
            iTextStart = iTextStart + sStart.Length
            Dim iTextEnd As Integer = sMainText.IndexOf(sEnd, iTextStart)
            If iTextEnd < 0 Then
                Return ""
            Else
                Return sMainText.Substring(iTextStart, iTextEnd - iTextStart)
            End If
        End If

    End Function

    Public Sub MakeWordFreqMatrix()
        'build a term co-occurrence matrix as a Pajek network and display it

        Dim sTerms As String = InputBox("Enter pipe-separated list Of terms Or queries To build matrix from.", "Can also be tab-separated", "chew|bite|gum|swear").Trim("|"c)
        If sTerms.IndexOf(vbTab) >= 0 Then sTerms = sTerms.Replace(vbTab, "|").Trim("|"c)
        If sTerms.IndexOf("|") < 0 Then Exit Sub

        ClearSearchTextBoxIfNecessary()

        ' A pipe is added in front so that element 0 is empty and the terms start at index 1, for
        ' example "chew|bite" gives {"", "chew", "bite"}.
        Dim asTerms() As String = ("|" & sTerms).Split("|"c)
        ' The dialog's file filter is kept here and restored at the end, whether or not the user
        ' saves, so that other callers of sfdSaveFile see their usual filter.
        Dim sOldFilter As String = sfdSaveFile.Filter

        sfdSaveFile.Title = "Select main filename To save results In - derivative filenames will also be created"
        sfdSaveFile.FileName = sgReportsFolder & "\Matrix_" & sTerms.Replace("|", "-") & ".net"
        sfdSaveFile.Title = "Enter Pajek file name To save"
        sfdSaveFile.Filter = "Pajek Files (*.net)|*.net"
        sfdSaveFile.InitialDirectory = sgReportsFolder
        If sfdSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim sTFNormalisedFile, sQueryNormalisedFile, sOldCaption As String
            Dim frmNetwork As Network

            sTFNormalisedFile = s_ChopFileNameExtension(sfdSaveFile.FileName) & "TFNormalised.net"
            sQueryNormalisedFile = s_ChopFileNameExtension(sfdSaveFile.FileName) & "QueryNormalised.net"
            ' A query-normalised file is only requested when a search query is set; an empty name
            ' leaves that output out.
            If txtSearch.Text = "" Then sQueryNormalisedFile = ""

            Me.Cursor = Cursors.WaitCursor
            EnableClickablePartsOfScreen(False)
            System.Windows.Forms.Application.DoEvents()

            sOldCaption = Me.Text
            MakeWordFreqMatrix(asTerms, txtSearch.Text, sfdSaveFile.FileName, sTFNormalisedFile, sQueryNormalisedFile, Me)
            ' The caption is put back after the build, since the progress shown in it during the
            ' build would otherwise stay.
            Me.Text = sOldCaption

            Me.Cursor = Cursors.Default
            EnableClickablePartsOfScreen(True)

            frmNetwork = New Network
            ' The network form shows the query-normalised file when it was requested and created,
            ' and the term-frequency-normalised file otherwise.
            If sQueryNormalisedFile <> "" AndAlso System.IO.File.Exists(sQueryNormalisedFile) Then
                frmNetwork.sgPajekFileToLoad = sQueryNormalisedFile
            Else
                frmNetwork.sgPajekFileToLoad = sTFNormalisedFile
            End If
            frmNetwork.mnuDrawArrowsOnLines.Checked = False
            frmNetwork.WindowState = FormWindowState.Normal
            frmNetwork.Show()
            System.Windows.Forms.Application.DoEvents()
            ' The form must already be shown before the layout runs, which is why DoEvents comes
            ' between them; the network is then stretched to fill the window.
            frmNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
            frmNetwork.StretchNetworkToFillScreen(0, 0)
            frmNetwork.BringToFront()
        End If

        sfdSaveFile.Filter = sOldFilter

    End Sub

End Class
