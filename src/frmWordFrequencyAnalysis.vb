Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmWordFrequencyAnalysis

    Private Sub frmWordFrequencyAnalysis_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call PopulateSubProjectListOnScreen()
    End Sub


    Private Sub PopulateSubProjectListOnScreen()
        Dim sFile As String
        lstSubProjects.Items.Clear()

        'let user select all subprojects
        Call lstSubProjects.Items.Add("[All subprojects]")

        If System.IO.Directory.Exists(sgSubprojectFolder) Then
            ' Dir returns file names without the folder, and "" once no more match. Dir() with no
            ' argument continues the same search.
            sFile = FileSystem.Dir(sgSubprojectFolder & "\*.dat")
            Do While Not sFile = ""
                Call lstSubProjects.Items.Add(sFile)
                sFile = FileSystem.Dir()
            Loop
        End If

    End Sub

    Private Sub lstSubProjects_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSubProjects.SelectedIndexChanged
        'This will analyse selected subprojects. If no search term specified, will analyse entire subproject against entire project using all words

        Me.Cursor = Cursors.WaitCursor
        Me.Text = "Working..."
        ' DoEvents lets the new title and cursor paint before the long analysis blocks the UI
        ' thread.
        System.Windows.Forms.Application.DoEvents()

        ' Corpus-wide word counts are needed only when the subproject is compared with the whole
        ' corpus. The query path uses the subproject's own counts as its baseline.
        If txtSearch.Text = "" Then LoadVocabItemCountsIfNecessary(Me)

        ' Both arguments are properties passed ByRef, so VB copies any change to the query back
        ' into txtSearch.Text after the call.
        Call CompareVocabularyInSelectedSubprojects(lstSubProjects.Text, txtSearch.Text)

        Me.Cursor = Cursors.Default
        Me.Text = System.Windows.Forms.Application.ProductName & s_CurrentProjectAndSubproject()
        System.Windows.Forms.Application.DoEvents()

        MsgBox("Finished! Results in Reports folder.")

    End Sub


    Public Sub CreateOrLoadSubprojectItemCounts(ByRef sSubProjectNameAndPath As String, ByRef iVocabItemCount() As Integer)
        'Checks whether counts of vocabulary in subproject have been saved
        'If so, loads from file. If not creates the files and saved them
        Dim sSaveFileName As String

        'identify subproject name
        sSaveFileName = s_ChopFileNameExtension(sSubProjectNameAndPath) & "_items.txt"

        If Not b_LoadVocabItemCountsForSubproject(sSaveFileName, iVocabItemCount) Then

            ' A missing counts file can only be rebuilt for the current subproject, because
            ' CreateVocabItemCountsForCurrentSubproject takes no subproject argument.
            If Not sSubProjectNameAndPath = sgSubprojectFolder & "\" & sgSubProjectName & ".dat" Then
                Call MsgBox(sSubProjectNameAndPath & " specified as subfolder but this should be the CURRENT subproject " & sgSubprojectFolder & "\" & sgSubProjectName & ". programming error!")
                End
            End If

            Call CreateVocabItemCountsForCurrentSubproject(iVocabItemCount)
            Call SaveVocabItemCountsForSubproject(iVocabItemCount, sSaveFileName)

        End If
    End Sub

    Public Function b_LoadVocabItemCountsForSubproject(ByRef sVocabFileName As String, ByRef iVocabItemCount() As Integer) As Boolean
        'loads vocabulary word frequencies from saved file
        Dim rsReadStream As System.IO.StreamReader
        Dim sLine As String
        Dim sFields() As String
        Dim iWordNumber As Integer

        'returns false if file doesn't exist so that search is made
        If Not System.IO.File.Exists(sVocabFileName) Then Return False

        rsReadStream = New System.IO.StreamReader(sVocabFileName)

        sLine = rsReadStream.ReadLine

        Do While Not sLine Is Nothing

            If Not sLine = "" Then
                sFields = Split(sLine, vbTab)

                If Not UBound(sFields) < 2 Then
                    iWordNumber = iWordNumber + 1
                    ' Word numbers start at 1 and follow file line order. Lines with fewer than
                    ' three tab fields are skipped without using a number, and Val turns a
                    ' non-numeric count into 0.
                    iVocabItemCount(iWordNumber) = Val(sFields(2))
                End If

            End If

            sLine = rsReadStream.ReadLine
        Loop

        rsReadStream.Close()

        Return True

    End Function

    Private Sub CompareVocabularyInSelectedSubprojects(ByRef sSubProjectName As String, Optional ByRef sQuery As String = "")
        'compares vocabulary in selected subprojects or all subprojects as selected by user. If Query not empty, represents Boolean string to filter on

        Dim sProjectNameAndPath As String
        Dim sItem As Object

        Select Case sSubProjectName
            Case ""
                Exit Sub

            Case "[All subprojects]"
                Me.Cursor = Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
                ' The first entry is the "[All subprojects]" label, not a file, so it is skipped
                ' below.
                For Each sItem In lstSubProjects.Items

                    sProjectNameAndPath = sItem

                    If Not sProjectNameAndPath = "[All subprojects]" AndAlso Not sProjectNameAndPath = "" Then

                        Call CompareVocabularyOnSubproject(sProjectNameAndPath, sQuery)

                    End If
                Next sItem

            Case Else
                'process file selected
                Me.Cursor = Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
                Call CompareVocabularyOnSubproject(lstSubProjects.Text, sQuery)

        End Select
    End Sub

    Private Sub CompareVocabularyOnSubproject(ByRef sSubprojectName As String, ByRef sQuery As String)

        Dim iVocabItemCount(igVocabTotalWords + 1) As Integer
        Dim sReportFileName As String

        Me.Text = "Comparing vocabulary on subproject " & sSubprojectName & " " & sQuery
        System.Windows.Forms.Application.DoEvents()

        'identify file to store vocabulary
        Call LoadSelectedSubprojectItemIDsFromFile(sgSubprojectFolder & "\" & sSubprojectName)

        ' CreateOrLoadSubprojectItemCounts builds missing counts only for the current subproject
        ' and ends the program otherwise. The item IDs are therefore loaded first.
        Call CreateOrLoadSubprojectItemCounts(sgSubprojectFolder & "\" & sSubprojectName, iVocabItemCount)

        If sQuery = "" Then

            ' Rnd with a positive argument returns the next value in [0, 1), such as 0.7055475,
            ' which keeps report names apart. Without Randomize the sequence repeats each run.
            sReportFileName = sgReportsFolder & "\" & s_ChopFileNameExtension(sSubprojectName) & "_" & VB.Rnd(1000) & "_chisquare.txt"

            Call RunChiSquareVocabularyComparison(sgVocab, igVocabItemCount, iVocabItemCount, igVocabTotalWords, _
                                                  igLastFeedItemIDUsed, igSubProjectItemsCount, sReportFileName)


        Else
            'create subproject of all files containing selected word
            Dim iTempSubprojectContainingWord(igVocabTotalWords + 1) As Integer
            Dim iSubprojectItemsCount As Integer
            Dim iSubprojectContainingWordCount As Integer

            ' Removed before the search so no earlier temp999 files remain, and removed again once
            ' the report is written.
            Call DeleteSubproject(sgSubprojectFolder & "\temp999.dat")

            ' Read before the search, because the value read after it is taken as the number of
            ' matching items.
            iSubprojectItemsCount = igSubProjectItemsCount

            Dim sSearchQuery As String = sQuery
            Call BooleanWordSearch(sSearchQuery, , , "", , , , , "", "", "", sgSubprojectFolder & "\temp999.dat")

            iSubprojectContainingWordCount = igSubProjectItemsCount

            Call CreateVocabItemCountsForCurrentSubproject(iTempSubprojectContainingWord)

            Application.DoEvents()

            'compare chi-square for iVocabItemCount and iTempSubprojectContainingWord

            sReportFileName = sgReportsFolder & "\" & s_ChopFileNameExtension(sSubprojectName) & "_" & String.Join("_", sQuery.Split(System.IO.Path.GetInvalidFileNameChars())) & "_chisquare.txt"

            ' With a query, the baseline is this subproject rather than the whole corpus, and the
            ' matches are the compared subset.
            Call RunChiSquareVocabularyComparison(sgVocab, iVocabItemCount, iTempSubprojectContainingWord, igVocabTotalWords, _
                          iSubprojectItemsCount, iSubprojectContainingWordCount, sReportFileName)

            Call DeleteSubproject(sgSubprojectFolder & "\temp999.dat")

        End If


    End Sub

    Public Sub DeleteSubproject(ByRef sFileNameAndPath As String)
        Try

            ' The .perday.da1 and .perday.da2 side files are removed even if the main file is
            ' already gone.
            If System.IO.File.Exists(sFileNameAndPath) Then
                'delete file
                Kill(sFileNameAndPath)
                System.Windows.Forms.Application.DoEvents()
            End If

            'delete any associated files
            If System.IO.File.Exists(sFileNameAndPath & ".perday.da1") Then
                'delete file
                Kill(sFileNameAndPath & ".perday.da1")
                System.Windows.Forms.Application.DoEvents()
            End If

            If System.IO.File.Exists(sFileNameAndPath & ".perday.da2") Then
                'delete file
                Kill(sFileNameAndPath & ".perday.da2")
                System.Windows.Forms.Application.DoEvents()
            End If
        Catch excep As Exception
            MsgBox("Can't kill subproject " & sFileNameAndPath & " Program may give unexpected results")
        End Try
    End Sub

    Public Sub BooleanWordSearch(ByRef sSearch As String, Optional ByVal iFeedIDToMatch As Integer = 0, _
               Optional ByVal bReportOneMatchPerFeedPerDay As Boolean = False, _
               Optional ByRef sFeedTypeName As String = "", Optional ByVal iMinPos As Integer = 1, _
               Optional ByVal iMaxPos As Integer = 5, Optional ByVal iMinNeg As Integer = 1, _
               Optional ByVal iMaxNeg As Integer = 5, Optional ByRef sMatchingItemsListFileName As String = "", _
               Optional ByRef sWordFrequencyFileName As String = "", Optional ByRef sNewProjectName As String = "", _
               Optional ByRef sSubProjectName As String = "")
        'searches index and returns all feeds containing boolean string sSearch
        'if new project name set, outputs selected posts
        'if sFeedTypeName <> ""  then RemoveItemsWithWrongTopic
        'ignores case


        Dim iFeedsToReportID() As Integer
        Dim iFeedsToReportIDCount As Integer
        Dim iFeedsMinusOneDayToReport() As Integer
        Dim iFeedsMinusOneDayToReportCount As Integer

        ' sSearch is ByRef. Lowercasing and stemming here also change the caller's variable, so
        ' CompareVocabularyOnSubproject passes a copy of its query.
        sSearch = LCase(sSearch)

        'need to load IndexOfFeedsOfAllItems if only one feed (site) wanted
        If iFeedIDToMatch > 0 Then Call LoadIndexOfFeedsOfAllItemsFromFile()


        If bgBasicStemmingNoPlurals Then
            'remove word endings and separators
            Call RemoveAllPlurals(sSearch)

        End If

        'stem each word to its root
        If bgPorterWordStemming Then Call PorterAlgorithmWordList(sSearch)

        Call GetArrayOfRSSItemsContainingBooleanString(sSearch, iFeedsMinusOneDayToReport, iFeedsMinusOneDayToReportCount, _
                                                       iFeedsToReportID, iFeedsToReportIDCount, 0, iFeedIDToMatch, Nothing)
        System.Windows.Forms.Application.DoEvents()

        If bReportOneMatchPerFeedPerDay Then Call AllowOnlyOneItemPerFeedPerDay(iFeedsToReportID, iFeedsToReportIDCount)

        If Not sFeedTypeName = "" Then Call RemoveItemsWithWrongTopic(sFeedTypeName, iFeedsToReportID, iFeedsToReportIDCount)

        'remove items with insufficient sentiment
        If bgEmoLoaded Then

            ' Sentiment bounds run from 1 to 5. Filtering happens only when a bound is narrowed
            ' from those defaults.
            If iMinPos > 1 Or iMinNeg > 1 Or iMaxPos < 5 Or iMaxNeg < 5 Then
                'remove items with unwanted sentiment
                Call RemoveItemsWithWrongSentiment(iFeedsToReportID, iFeedsToReportIDCount, iMinPos, iMinNeg, iMaxPos, iMaxNeg)
            End If
        End If

        'output results to file of feed list with date, title, link
        If Not sMatchingItemsListFileName = "" Then
            Call PrintAllItemsText(iFeedsToReportID, iFeedsToReportIDCount, sMatchingItemsListFileName)
            System.Windows.Forms.Application.DoEvents()
        End If

        'find words and create list of them.
        If Not sWordFrequencyFileName = "" Then
            Call PrintWordFreqs(iFeedsToReportID, iFeedsToReportIDCount, sWordFrequencyFileName, Me)
            System.Windows.Forms.Application.DoEvents()
        End If

        'create project from found items
        If Not sNewProjectName = "" Then
            Call MakeNewProjectFromMatchingItems(sNewProjectName, sSearch, iFeedsToReportID, iFeedsToReportIDCount, False)
            System.Windows.Forms.Application.DoEvents()
        End If

        If Not sSubProjectName = "" Then
            Call SaveSelectedSubprojectItemIDsToFile(iFeedsToReportID, iFeedsToReportIDCount, sSubProjectName, True)
            System.Windows.Forms.Application.DoEvents()
        End If

        If iFeedsToReportIDCount = 0 Then mdiMain.DefInstance.mnuBuildNewIndex.Enabled = False

        Call CloseAllOpenFilesInThisModule()

    End Sub


    Public Sub MakeNewProjectFromMatchingItems(ByRef sNewProjectName As String, ByRef sSearch As String, _
                            ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer, _
                            Optional ByVal bVerbose As Boolean = False)
        'duplicates key files to form new project, then loads feeds to report.
        'So first part identical to NewProject sub
        Dim rsMetaData As System.IO.StreamWriter


        ' The method stops before writing anything if the folder exists, so an existing project is
        ' never overwritten.
        If System.IO.Directory.Exists(sgRSSDataFolder & sNewProjectName) Then
            MsgBox("Error! Project already exists!")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        System.IO.Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName)
        ' sNewProjectName is ByRef, so the caller sees the trailing separator too. The paths below
        ' join names directly, so sgRSSDataFolder and sgActiveProject must end with a separator.
        sNewProjectName = sNewProjectName & "\"

        FileSystem.FileCopy(sgRSSDataFolder & sgActiveProject & "rssindex.txt", sgRSSDataFolder & sNewProjectName & "rssindex.txt")


        If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "indexing options.txt") Then _
                    FileSystem.FileCopy(sgRSSDataFolder & sgActiveProject & "indexing options.txt", _
                                         sgRSSDataFolder & sNewProjectName & "indexing options.txt")

        If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt") Then _
            FileCopy(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", _
                sgRSSDataFolder & sNewProjectName & "Banned TimeSeries.txt")


        'as the source project is already in UTF8 we will save as UTF8
        System.IO.Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName & "time series plain text")

        rsMetaData = New System.IO.StreamWriter(sgRSSDataFolder & sNewProjectName & "about.txt", False, System.Text.Encoding.UTF8)

        'write about.txt file
        rsMetaData.WriteLine("Made [" & s_Chop(sNewProjectName) & "] from [" & s_Chop(sgActiveProject) & "] from results of search [" & sSearch & "] with" & Str(iMatchingItemIDCount) & " matching feeds.")
        rsMetaData.Close()


        Call PrintAllItemsToDateFolders(iMatchingItemID, 1, iMatchingItemIDCount, sgRSSDataFolder & sNewProjectName & "time series plain text\")

        'the link and guid url in the saved items are not guaranteed to be unique so item IDs are not necessarily consecutive
        rsMetaData = New System.IO.StreamWriter(sgRSSDataFolder & sNewProjectName & "item ids not consecutive.txt", False, System.Text.Encoding.UTF8)

        'write item ids not consecutive.txt file
        rsMetaData.WriteLine("The item IDs are not consecutive in this project. This will be rectified and this file deleted when the project is indexed.")
        rsMetaData.Close()

        If bVerbose Then
            MsgBox("New project " & sNewProjectName & " built! Close down Mozdeh and restart it to see the new project")
        End If

    End Sub

    Public Sub RunChiSquareVocabularyComparison( _
                     ByRef sWord() As String, ByRef iAllItemCount() As Integer, _
                     ByRef iSubprojectItemCount() As Integer, ByVal iWords As Integer, _
                     ByVal iAllTotalItems As Integer, ByVal iSubProjectTotalItems As Integer, _
                     ByRef sOutputFile As String)


        'runs the chi-square algorithm to find words more common in the selected subproject than in the whole project
        'chi-square used to balance out low frequency words

        'put chi-square scores for each term into array
        Dim dExpectALL_A, dExpectALL_B, dExpectNOTALL_A, dExpectNOTALL_B As Double
        Dim hits_one_One, hits_noALL_One, hits_All_two, hits_noALL_Two, hits_all, hits_noAll As Double
        Dim non_hits_all_One, non_hits_all_Two, non_hits_all As Double
        Dim i, N As Integer
        Dim iSortOrder() As Integer 'indexing array for array to sort
        ' Arrays here are 1-based, and index 0 is unused.
        Dim dChiSquareScores(iWords + 1) As Double

        hits_All_two = iAllTotalItems
        hits_noAll = iSubProjectTotalItems

        ' This is the rest of the corpus. It assumes every subproject item is also counted in
        ' iAllTotalItems.
        non_hits_all_Two = hits_All_two - hits_noAll


        'hit: A; non_hit: B
        For i = 1 To iWords

            'sum of number of articles: All terms
            hits_all = iAllItemCount(i)
            non_hits_all = hits_All_two - hits_all

            hits_one_One = iSubprojectItemCount(i)

            hits_noALL_One = hits_all - hits_one_One
            hits_noALL_Two = hits_noAll - hits_one_One

            non_hits_all_One = non_hits_all_Two - hits_noALL_One

            If hits_all > 0 Then
                ' Double division by zero gives Infinity or NaN instead of an exception. A word
                ' found in every item makes both NOTALL expectations 0.
                Try
                    dExpectALL_A = hits_all * hits_noAll / hits_All_two
                    dExpectALL_B = hits_all * non_hits_all_Two / hits_All_two
                    dExpectNOTALL_A = non_hits_all * hits_noAll / hits_All_two
                    dExpectNOTALL_B = non_hits_all * non_hits_all_Two / hits_All_two

                    ' This is a 2x2 chi-square: subproject or rest of corpus, against containing
                    ' or lacking the word. With 1000 items, 100 in the subproject, a word in 50
                    ' items and 20 of them in the subproject, the expected counts are 5, 45, 95
                    ' and 855. The observed counts are 20, 30, 80 and 870, so the score is 45 + 5
                    ' + 2.37 + 0.26 = 52.6.
                    dChiSquareScores(i) = ( _
                                        ((hits_one_One - dExpectALL_A) ^ 2) / dExpectALL_A + _
                                        ((hits_noALL_One - dExpectALL_B) ^ 2) / dExpectALL_B + _
                                        ((hits_noALL_Two - dExpectNOTALL_A) ^ 2) / dExpectNOTALL_A + _
                                        ((non_hits_all_One - dExpectNOTALL_B) ^ 2) / dExpectNOTALL_B _
                                        )
                    If Double.IsNaN(dChiSquareScores(i)) OrElse Double.IsInfinity(dChiSquareScores(i)) Then dChiSquareScores(i) = -1
                Catch ex As Exception
                    dChiSquareScores(i) = -1
                End Try
            End If


        Next i

        'array of which elements in array requiring sorting
        ReDim iSortOrder(iWords + 1)
        For N = 1 To iWords
            iSortOrder(N) = N
        Next

        'Perform the sort on an index array so other arrays can be sorted in the same way using the quickSort routine
        Call Sort.QuickSortDoubleViaIndex(dChiSquareScores, iSortOrder, 1, iWords) 'sort to get array in ascending order

        'output results

        Dim rsOutput As New System.IO.StreamWriter(sOutputFile)

        rsOutput.WriteLine("Word" & vbTab & "AllItemsContainingWord" & vbTab & "SubprojectItemsContainingWord" & _
                           vbTab & "Chisquare - all items: " & iAllTotalItems & ", subproject items: " & iSubProjectTotalItems)
        ' The sort is ascending, so walking down from iWords lists the highest scores first. Words
        ' absent from the corpus keep score 0 and are left out.
        For N = iWords To 1 Step -1
            If iAllItemCount(iSortOrder(N)) > 0 Then
                rsOutput.WriteLine(sWord(iSortOrder(N)) & vbTab & iAllItemCount(iSortOrder(N)) & vbTab & _
                                   iSubprojectItemCount(iSortOrder(N)) & vbTab & _
                                   Format(dChiSquareScores(iSortOrder(N)), "0.0"))
            End If
        Next N

        rsOutput.Close()

    End Sub

    Private Sub txtSearch_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtSearch.Validating
        Call CheckForHashtagsAndAts(txtSearch.Text)
    End Sub
End Class
