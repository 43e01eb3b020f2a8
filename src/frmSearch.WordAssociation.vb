' Builds ranked lists of words that go unusually often with the items matched by the current
' search, and manages the inputs those lists need. MakeTopWordsListAndListInTextBox calls
' FindWordsAssociatingWithCurrentSearchMatches. That method fills per-word statistics through
' CalculateWordFrequencyStatistics, reorders an index with SortWordsAppropriately, and copies the
' leading words out with SelectTopTopWords; the text box then receives a tab-separated table. All
' of these read shared module state: the matching word list with its per-word match counts, the
' search match count, and vocabulary counts. The optional reference set from
' cmdLoadWordFrequencyReferenceSet_Click must be loaded before a list run can compare against a
' general corpus instead of the rest of the project. Every per-word array is 1-based, and index 0
' is left unused.
Imports System.IO
Imports System.Text

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the date-sorted XML files of the time series once a plain text file of the same name
    ''' exists for them. It does nothing while the vocabulary is empty.
    ''' </summary>
    Private Sub EmptyUnusedFoldersIfNecessary()
        'Delete the old cross-project time series dates time series data files
        If igVocabTotalWords < 1 Then Exit Sub

        ' A missing folder or a file that cannot be deleted raises an exception here, which ends
        ' the pass without notice and leaves the remaining files in place.
        Try
            Dim sFilesToDelete() As String = IO.Directory.GetFiles(sgRSSDataFolder & sgActiveProject & "time series date sorted", "*.xml")
            ' GetFiles returns an empty array when nothing matches, and its upper bound is then
            ' -1.
            If UBound(sFilesToDelete) < 0 Then Exit Sub
            Dim i As Integer
            For i = 0 To UBound(sFilesToDelete)
                ' Only days already turned into plain text go; the others are still to be indexed.
                If IO.File.Exists(sgRSSDataFolder & sgActiveProject & "time series plain text\" & s_GetFileNameOfFile(sFilesToDelete(i))) Then System.IO.File.Delete(sFilesToDelete(i))
            Next i
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the sort choices in display order. Each entry's position is its index in the box, so
    ''' inserting a new entry shifts the index of every entry after it.
    ''' </summary>
    Private Sub PopulateSortBox()
        cboSortBy.Items.Add("Date (ascending)")
        cboSortBy.Items.Add("Date (descending)")

        cboSortBy.Items.Add("Retweets/rating (descending)")
        cboSortBy.Items.Add("Retweets/rating (ascending)")

        cboSortBy.Items.Add("Positive sentiment (descending)")
        cboSortBy.Items.Add("Positive sentiment (ascending)")

        cboSortBy.Items.Add("Negative sentiment (descending)")
        cboSortBy.Items.Add("Negative sentiment (ascending)")

        cboSortBy.Items.Add("Author (alphabetical)")

        cboSortBy.Items.Add("Random")
    End Sub

    ''' <summary>
    ''' Produces up to iMaxWords associated words for the current matches in the ByRef arrays,
    ''' 1-based, with iTopWordsCount holding how many were filled. Words are ranked by the statistic
    ''' chosen with the option buttons. bUseSubProjectFrequencies compares against the selected
    ''' subproject rather than all items. bUseGeneralFrequencies also fills the reference-set
    ''' columns, and bUseLengthBalanceReferenceSet swaps the rest of the project for a
    ''' length-balanced reference set.
    ''' </summary>
    Public Sub FindWordsAssociatingWithCurrentSearchMatches(ByRef iMaxWords As Integer, ByVal bUseSubProjectFrequencies As Boolean, ByVal bUseLengthBalanceReferenceSet As Boolean, ByRef iTopWordID() As Integer, ByRef iTopWordMatchingItemFreq() As Integer, ByRef fTopWordMatchingItemProp() As Double, ByRef fTopWordNonMatchingItemProp() As Double, ByRef fTopWordDiffInPZProjectWords() As Double, ByRef iTopWordSubprojectWordItemCount() As Integer, ByRef fTopWordDiffInPZGeneralWords() As Double, ByRef fTopWordChiSquare() As Double, ByRef fTopWordChiSqGeneralWords() As Double, ByRef iTopWordsCount As Integer, ByVal bUseGeneralFrequencies As Boolean)
        'For the words with the greatest freq in the most recently returned search, and greatest association with it (according to mutlitple methods)
        'add the results to the arays:
        'iTopWordID(), iTopWordMatchingItemFreq(), fTopWordMatchingItemProp(), fTopWordNonMatchingItemProp(), fTopWordDiffInPZProjectWords(), iTopWordSubprojectWordItemCount(), fTopWordChiSquare()
        'iTopWordsCount is incremented accordingly

        iTopWordsCount = 0

        ' Each early exit leaves iTopWordsCount at 0, so callers print only a header.
        If iMaxWords < 1 Then
            Me.Text = "Empty top words list requested"
            Exit Sub
        End If
        If WordFrequencyComparison.igMatchingWordIDListCount = 0 Or WordFrequencyComparison.igMatchingWordsToShowMax = 0 Or igCurrentSearchMatchesCount = 0 Then
            Me.Text = "No matching words to show"
            Exit Sub
        End If

        ' The output arrays are only reallocated when too small. Reallocation wipes them, but
        ' every slot that is later read gets rewritten by SelectTopTopWords.
        If iTopWordID Is Nothing OrElse UBound(iTopWordID) < iMaxWords Then
            ReDim iTopWordID(iMaxWords)
            ReDim fTopWordMatchingItemProp(iMaxWords)
            ReDim iTopWordMatchingItemFreq(iMaxWords)
            ReDim fTopWordNonMatchingItemProp(iMaxWords)
            ReDim fTopWordDiffInPZProjectWords(iMaxWords)
            ReDim fTopWordDiffInPZGeneralWords(iMaxWords)
        End If

        ' Working arrays are sized to the matching word list so that positions 1 to
        ' igMatchingWordIDListCount are valid.
        Dim fRelWordFreq(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fRelWordFreqNonMatching(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fDiffInPGeneral(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fDiffInPZProjectWords(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fChiSquare(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fChiSqGeneralWords(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim iIndex(WordFrequencyComparison.igMatchingWordIDListCount) As Integer

        Dim iWordItemInProjectFrequency(WordFrequencyComparison.igMatchingWordIDListCount) As Integer

        ' When every item in scope is a match, there are no non-matching items to compare with,
        ' and the non-matching proportion would divide by zero. The run is therefore abandoned
        ' unless a general reference set supplies the comparison. For example, 1000 matches out of
        ' 1000 items stops here.
        If igCurrentSearchMatchesCount = If(bUseSubProjectFrequencies, igSubProjectItemsCount, igLastFeedItemIDUsed) And bUseGeneralFrequencies = False Then
            Exit Sub
        End If

        Dim w As Integer

        Dim iAllItemCountInCurrentSubProject As Integer

        ' The progress range covers the statistics pass plus the words picked afterwards, which
        ' continue the bar past the list length.
        ProgressBarStart(WordFrequencyComparison.igMatchingWordIDListCount + w)

        If bUseSubProjectFrequencies = True Then
            iAllItemCountInCurrentSubProject = igSubProjectItemsCount
        Else
            iAllItemCountInCurrentSubProject = igLastFeedItemIDUsed
        End If

        ' Fills the per-word proportions, z scores and chi-square values, and sets iIndex to the
        ' identity order 1..n ready for sorting.
        CalculateWordFrequencyStatistics(bUseSubProjectFrequencies, bUseGeneralFrequencies, bUseLengthBalanceReferenceSet, iAllItemCountInCurrentSubProject, iIndex, fRelWordFreq, fRelWordFreqNonMatching, iWordItemInProjectFrequency, fDiffInPGeneral, fDiffInPZProjectWords, fChiSqGeneralWords, fChiSquare)

        ' Reorders iIndex so that iIndex(1) points at the best-ranked word under the chosen
        ' option.
        SortWordsAppropriately(bUseGeneralFrequencies, fRelWordFreq, fDiffInPGeneral, fDiffInPZProjectWords, fChiSqGeneralWords, fChiSquare, iIndex)

        SelectTopTopWords(bUseGeneralFrequencies, iIndex, iTopWordsCount, iWordItemInProjectFrequency, fChiSquare, fRelWordFreq, fRelWordFreqNonMatching, fDiffInPZProjectWords, fDiffInPGeneral, fChiSqGeneralWords, iTopWordID, iTopWordMatchingItemFreq, fTopWordMatchingItemProp, fTopWordDiffInPZProjectWords, iTopWordSubprojectWordItemCount, fTopWordChiSqGeneralWords, fTopWordDiffInPZGeneralWords, fTopWordNonMatchingItemProp, fTopWordChiSquare)

        ProgressBarStop()
    End Sub

    ''' <summary>
    ''' Computes, for each word of the matching list, the share of matches containing it and the
    ''' share of the other items in scope containing it, with a differences-in-proportions z score
    ''' and a 2x2 chi-square. With bUseGeneralFrequencies it also compares the matches against the
    ''' loaded reference set. The length-balanced option hands the whole job to
    ''' CalculateWordFrequencyStatisticsFromBalancedReferenceSet.
    ''' </summary>
    Private Sub CalculateWordFrequencyStatistics(bUseSubProjectFrequencies As Boolean, bUseGeneralFrequencies As Boolean, bUseLengthBalanceReferenceSet As Boolean, iAllItemCountInCurrentSubProject As Integer, ByRef iIndex() As Integer, ByRef fRelWordFreq() As Double, ByRef fRelWordFreqNonMatching() As Double, ByRef iWordItemFrequencyInSubProject() As Integer, ByRef fDiffInPGeneral() As Double, ByRef fDiffInPZProjectWords() As Double, ByRef fChiSqGeneralWords() As Double, ByRef fChiSquare() As Double)
        If bUseLengthBalanceReferenceSet = True Then
            CalculateWordFrequencyStatisticsFromBalancedReferenceSet(iIndex, fRelWordFreq, fRelWordFreqNonMatching, iWordItemFrequencyInSubProject, fDiffInPZProjectWords, fChiSquare)
        Else
            Dim i As Integer
            Dim fItemFrequencyInGeneral As Double
            Dim a, b, c, d As Integer
            Dim fCorpusItemCount As Single
            For i = 1 To WordFrequencyComparison.igMatchingWordIDListCount
                iIndex(i) = i
                ProgressBarContinue(i)
                ' Share of matching items containing the word. For example, a word in 30 of 100
                ' matches gives 0.3.
                fRelWordFreq(i) = WordFrequencyComparison.igMatchingWordIDListItemFreq(i) / igCurrentSearchMatchesCount
                If bUseSubProjectFrequencies = True Then
                    ' Counts the items in scope that contain the word. The subproject path filters
                    ' the word's items by the subproject selection; otherwise the whole-project
                    ' vocabulary item count is used.
                    iWordItemFrequencyInSubProject(i) = i_ItemFrequencyInCurrentSubproject(WordFrequencyComparison.igMatchingWordIDList(i))
                Else
                    iWordItemFrequencyInSubProject(i) = igVocabItemCount(WordFrequencyComparison.igMatchingWordIDList(i))
                End If
                ' Share of non-matching items containing the word. With the word in 80 of 1000
                ' items and 30 of 100 matches, this is (80-30)/(1000-100), about 0.056.
                fRelWordFreqNonMatching(i) = (iWordItemFrequencyInSubProject(i) - WordFrequencyComparison.igMatchingWordIDListItemFreq(i)) / (iAllItemCountInCurrentSubProject - igCurrentSearchMatchesCount)
                fDiffInPZProjectWords(i) = f_DifferencesInProportionsZ(fRelWordFreq(i), igCurrentSearchMatchesCount, fRelWordFreqNonMatching(i), (iAllItemCountInCurrentSubProject - igCurrentSearchMatchesCount))
                If bUseGeneralFrequencies = True Then
                    ' Share of reference-set texts containing the word. The reference counts array
                    ' is indexed by vocabulary word ID.
                    fItemFrequencyInGeneral = (igVocabInComparisonCorpusCount(WordFrequencyComparison.igMatchingWordIDList(i)) / igVocabInComparisonTotalTexts)
                    fDiffInPGeneral(i) = f_DifferencesInProportionsZ(fRelWordFreq(i), igCurrentSearchMatchesCount, fItemFrequencyInGeneral, igVocabInComparisonTotalTexts)

                    ' Table against the reference set: a and b are matches with and without the
                    ' word, c and d are reference texts with and without it. For example, 200 of
                    ' 10000 texts gives c=200 and d=9800.
                    a = WordFrequencyComparison.igMatchingWordIDListItemFreq(i)
                    b = igCurrentSearchMatchesCount - a
                    c = igVocabInComparisonCorpusCount(WordFrequencyComparison.igMatchingWordIDList(i))
                    d = igVocabInComparisonTotalTexts - c
                    fChiSqGeneralWords(i) = f_ChiSq(a, b, c, d, False, chkUseYatesCorrectionForChisquared.Checked)
                    fCorpusItemCount = c + d

                End If
                ' Table against the rest of the scope: a is matches with the word, b is matches
                ' without it, c is non-matches with it, and d is non-matches without it.
                ' Continuing the example (a=30, 80 items in all, 1000 in scope): b=70, c=50,
                ' d=850, so the four cells sum to the scope size.
                a = WordFrequencyComparison.igMatchingWordIDListItemFreq(i)
                b = igCurrentSearchMatchesCount - a
                c = iWordItemFrequencyInSubProject(i) - a
                d = iAllItemCountInCurrentSubProject - a - b - c
                fChiSquare(i) = f_ChiSq(a, b, c, d, False, chkUseYatesCorrectionForChisquared.Checked)
                fCorpusItemCount = c + d
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same per-word statistics as the project comparison, but the non-matching side is a reference
    ''' set of items built to balance the lengths of the matching items. The value passed back as
    ''' the word's total is its count in that set plus its match count.
    ''' </summary>
    Private Sub CalculateWordFrequencyStatisticsFromBalancedReferenceSet(ByRef iIndex() As Integer, ByRef fRelWordFreq() As Double, ByRef fRelWordFreqNonMatching() As Double, ByRef iWordItemFrequencyInMatchingSetPlusReferenceSet() As Integer, ByRef fDiffInPZProjectWords() As Double, ByRef fChiSquare() As Double)
        ' Without matching item IDs no reference set can be built, and all the arrays keep their
        ' zero values.
        If igMatchingItemIDCount < 1 Then Exit Sub

        Dim i, a, b, c, d As Integer
        Dim iCorpusItemCount As Integer
        Dim iVocabCorpusCount() As Integer
        ' The loop reads iVocabCorpusCount, indexed by vocabulary word ID, and iCorpusItemCount as
        ' the per-word item counts and the size of the length-balanced reference set built from
        ' the matching item IDs.
        modRSSFeedProcessing.MakeLengthBalancedReferenceSetVocabItemCounts(igMatchingItemID, igMatchingItemIDCount, iVocabCorpusCount, iCorpusItemCount)

        Dim iWordIndex As Integer
        ' Matches plus reference set size. Subtracting the match count again leaves just the
        ' reference set size, which is the denominator used below.
        Dim fItemFrequencyInNonMatchingSet As Object = igCurrentSearchMatchesCount + iCorpusItemCount
        For i = 1 To WordFrequencyComparison.igMatchingWordIDListCount
            iWordIndex = WordFrequencyComparison.igMatchingWordIDList(i)
            iIndex(i) = i
            ProgressBarContinue(i)
            fRelWordFreq(i) = WordFrequencyComparison.igMatchingWordIDListItemFreq(i) / igCurrentSearchMatchesCount
            iWordItemFrequencyInMatchingSetPlusReferenceSet(i) = iVocabCorpusCount(iWordIndex) + WordFrequencyComparison.igMatchingWordIDListItemFreq(i)
            ' Reduces to reference-set items with the word divided by reference-set size. For
            ' example, a word in 20 of 500 balanced items gives 0.04.
            fRelWordFreqNonMatching(i) = (iWordItemFrequencyInMatchingSetPlusReferenceSet(i) - WordFrequencyComparison.igMatchingWordIDListItemFreq(i)) / (fItemFrequencyInNonMatchingSet - igCurrentSearchMatchesCount)
            fDiffInPZProjectWords(i) = f_DifferencesInProportionsZ(fRelWordFreq(i), igCurrentSearchMatchesCount, fRelWordFreqNonMatching(i), (fItemFrequencyInNonMatchingSet - igCurrentSearchMatchesCount))

            a = WordFrequencyComparison.igMatchingWordIDListItemFreq(i)
            b = igCurrentSearchMatchesCount - a
            ' Here c and d come from the reference set alone, so the table compares matches
            ' against it and not against the rest of the project.
            c = iVocabCorpusCount(iWordIndex)
            d = iCorpusItemCount - c
            fChiSquare(i) = f_ChiSq(a, b, c, d, False, chkUseYatesCorrectionForChisquared.Checked)
        Next i
    End Sub

    ''' <summary>
    ''' Walks the sorted index from the top and copies each accepted word's statistics into the
    ''' output arrays. It stops when the display limit is reached or the list runs out.
    ''' </summary>
    Private Sub SelectTopTopWords(bUseGeneralFrequencies As Boolean, ByRef iIndex() As Integer, ByRef iTopWordsCount As Integer, ByRef iWordItemFrequencyInSubProject() As Integer, ByRef fChiSquare() As Double, ByRef fRelWordFreq() As Double, ByRef fRelWordFreqNonMatching() As Double, ByRef fDiffInPZProjectWords() As Double, ByRef fDiffInPGeneral() As Double, ByRef fChiSqGeneralWords() As Double, ByRef iTopWordID() As Integer, ByRef iTopWordMatchingItemFreq() As Integer, ByRef fTopWordMatchingItemProp() As Double, ByRef fTopWordDiffInPZProjectWords() As Double, ByRef iTopWordSubprojectWordItemCount() As Integer, ByRef fTopWordChiSqGeneralWords() As Double, ByRef fTopWordDiffInPZGeneralWords() As Double, ByRef fTopWordNonMatchingItemProp() As Double, ByRef fTopWordChiSquare() As Double)
        Dim iMaxRelativeWordFrequenciesToConsider As Integer

        ' The limit is the smaller of the display maximum and the list length. For example, a
        ' maximum of 50 with 20 words gives 20.
        If WordFrequencyComparison.igMatchingWordsToShowMax > WordFrequencyComparison.igMatchingWordIDListCount Then
            iMaxRelativeWordFrequenciesToConsider = WordFrequencyComparison.igMatchingWordIDListCount
        Else
            iMaxRelativeWordFrequenciesToConsider = WordFrequencyComparison.igMatchingWordsToShowMax
        End If

        Dim j, i As Integer

        'find the top words
        Do While iTopWordsCount < iMaxRelativeWordFrequenciesToConsider And j < WordFrequencyComparison.igMatchingWordIDListCount
            j = j + 1
            ' iIndex(j) is a position in the matching word list, and the word list turns that
            ' position into a vocabulary ID.
            i = WordFrequencyComparison.igMatchingWordIDList(iIndex(j))

            ' Vocabulary entries containing "a@" or "h#" are left out when the matching ignore box
            ' is ticked.
            If chkIgnoreAts.Checked = False OrElse sgVocab(i).IndexOf("a@") < 0 Then
                If chkIgnoreHashtags.Checked = False OrElse sgVocab(i).IndexOf("h#") < 0 Then

                    iTopWordsCount = iTopWordsCount + 1
                    ProgressBarContinue(WordFrequencyComparison.igMatchingWordIDListCount + iTopWordsCount)

                    ' Every statistic is read through iIndex(j), so the row stays aligned with its
                    ' word whatever order the sort produced.
                    iTopWordID(iTopWordsCount) = i
                    iTopWordMatchingItemFreq(iTopWordsCount) = WordFrequencyComparison.igMatchingWordIDListItemFreq(iIndex(j))
                    fTopWordMatchingItemProp(iTopWordsCount) = fRelWordFreq(iIndex(j))
                    fTopWordNonMatchingItemProp(iTopWordsCount) = fRelWordFreqNonMatching(iIndex(j))

                    fTopWordDiffInPZProjectWords(iTopWordsCount) = fDiffInPZProjectWords(iIndex(j))
                    iTopWordSubprojectWordItemCount(iTopWordsCount) = iWordItemFrequencyInSubProject(iIndex(j))
                    fTopWordChiSquare(iTopWordsCount) = fChiSquare(iIndex(j))

                    ' The reference-set columns are only copied when they were computed. Otherwise
                    ' those output slots keep their earlier contents.
                    If bUseGeneralFrequencies = True Then
                        fTopWordDiffInPZGeneralWords(iTopWordsCount) = fDiffInPGeneral(iIndex(j))
                        fTopWordChiSqGeneralWords(iTopWordsCount) = fChiSqGeneralWords(iIndex(j))
                    End If
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Reorders iIndex by the statistic picked with the option buttons, largest first. With none of
    ''' the three options checked, the identity order from the statistics pass is kept.
    ''' </summary>
    Private Sub SortWordsAppropriately(bUseGeneralFrequencies As Boolean, ByRef fRelWordFreq() As Double, ByRef fDiffInPGeneral() As Double, ByRef fDiffInPZProjectWords() As Double, ByRef fChiSqGeneralWords() As Double, ByRef fChiSquare() As Double, ByRef iIndex() As Integer)
        Dim i As Integer
        'sort the words appropriately
        If optWordFreqListByFreq.Checked = True Then
            'by freq
            Sort.QuickSortDoubleViaIndexDescending(fRelWordFreq, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
        ElseIf optWordFreqListByProjectDiffPZ.Checked = True Then
            ' With a reference set loaded, the z option ranks against the reference set; otherwise
            ' it ranks against the rest of the project.
            If bUseGeneralFrequencies = True Then
                Sort.QuickSortDoubleViaIndexDescending(fDiffInPGeneral, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
            Else
                Sort.QuickSortDoubleViaIndexDescending(fDiffInPZProjectWords, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
            End If
        ElseIf optWordFreqListByChisquare.Checked = True Then
            If bUseGeneralFrequencies = True Then
                For i = 1 To WordFrequencyComparison.igMatchingWordIDListCount
                    ' Chi-square has no direction, so it is made negative wherever the z score
                    ' shows the word rarer in the matches. Sorting descending then puts
                    ' over-represented words first and sends under-represented ones to the end.
                    If fDiffInPGeneral(i) < 0 Then fChiSqGeneralWords(i) = -fChiSqGeneralWords(i)
                Next i
                Sort.QuickSortDoubleViaIndexDescending(fChiSqGeneralWords, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
                For i = 1 To WordFrequencyComparison.igMatchingWordIDListCount
                    ' Turns the values back to their magnitudes after sorting, so the table shows
                    ' non-negative chi-square figures.
                    If fChiSqGeneralWords(i) < 0 Then fChiSqGeneralWords(i) = -fChiSqGeneralWords(i)
                Next i
            Else
                'by chisquared
                'sort into increasing chisq - with vectors reversing - then go from last to first, skipping nonsignificant negatieves
                For i = 1 To WordFrequencyComparison.igMatchingWordIDListCount
                    If fDiffInPZProjectWords(i) < 0 Then fChiSquare(i) = -fChiSquare(i)
                Next i
                Sort.QuickSortDoubleViaIndexDescending(fChiSquare, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
                For i = 1 To WordFrequencyComparison.igMatchingWordIDListCount
                    If fChiSquare(i) < 0 Then fChiSquare(i) = -fChiSquare(i)
                Next i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Number of items in the selected subproject that contain the given word, or the whole-project
    ''' item count when no subproject is selected.
    ''' </summary>
    Function i_ItemFrequencyInCurrentSubproject(iWordID As Integer) As Integer
        If bgSubProjectSelected = False Then
            i_ItemFrequencyInCurrentSubproject = igVocabItemCount(iWordID)
            Exit Function
        End If
        ' A word found in no item cannot be in the subproject, so the fetch of its items is
        ' skipped.
        If igVocabItemCount(iWordID) < 1 Then
            i_ItemFrequencyInCurrentSubproject = 0
            Exit Function
        End If

        Dim i As Integer
        Dim iSubProjectTaggedByWord() As Integer
        ' Sized to the word's total item count, the most items the fetch can return.
        ReDim iSubProjectTaggedByWord(igVocabItemCount(iWordID))
        Dim iSubProjectTaggedBy As Integer
        Dim w As Integer
        GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iWordID, iSubProjectTaggedByWord, iSubProjectTaggedBy, (igVocabItemCount(iWordID)), 0)
        ' Counts only the fetched items flagged as selected. For example, a word in 12 items of
        ' which 5 are flagged gives 5.
        For i = 1 To iSubProjectTaggedBy
            If igSubProjectItemSelected(iSubProjectTaggedByWord(i)) <> 0 Then w = w + 1
        Next i
        i_ItemFrequencyInCurrentSubproject = w
    End Function

    ''' <summary>
    ''' Runs the word association for the current matches and writes the result into the text box as
    ''' a tab-separated table with a header row. bDataIsPartial adds a warning to the header.
    ''' </summary>
    Public Sub MakeTopWordsListAndListInTextBox(ByRef txtBox As TextBox, bUseProjectFrequencies As Boolean, bDataIsPartial As Boolean)
        Dim i As Integer
        Dim bUsingCorpus As Boolean = False
        Dim fItemFrequencyInGeneral As Double
        ' Sized to the display maximum, which is also passed as iMaxWords, so
        ' FindWordsAssociatingWithCurrentSearchMatches does not need to reallocate them.
        Dim iTopWordID(WordFrequencyComparison.igMatchingWordsToShowMax) As Integer
        Dim iTopWordMatchingItemFreq(WordFrequencyComparison.igMatchingWordsToShowMax) As Integer
        Dim iTopWordSubprojectWordItemCount(WordFrequencyComparison.igMatchingWordsToShowMax) As Integer
        Dim fTopWordMatchingItemProp(WordFrequencyComparison.igMatchingWordsToShowMax) As Double
        Dim fTopWordNonMatchingItemProp(WordFrequencyComparison.igMatchingWordsToShowMax) As Double
        Dim fTopWordDiffInPZProjectWords((WordFrequencyComparison.igMatchingWordsToShowMax)) As Double
        Dim fTopWordDiffInPZGeneralWords(WordFrequencyComparison.igMatchingWordsToShowMax) As Double
        Dim fTopWordChiSquare(WordFrequencyComparison.igMatchingWordsToShowMax), fTopChiSqGeneralWords(WordFrequencyComparison.igMatchingWordsToShowMax) As Double
        Dim iMatchingListWordsFound As Integer

        ' The reference set is used only when its count array covers every vocabulary ID. The load
        ' handler sizes it to the vocabulary, so a vocabulary that has since grown turns this off.
        If Not igVocabInComparisonCorpusCount Is Nothing Then
            If UBound(igVocabInComparisonCorpusCount) >= igVocabTotalWords Then bUsingCorpus = True
        End If

        FindWordsAssociatingWithCurrentSearchMatches(WordFrequencyComparison.igMatchingWordsToShowMax, bUseProjectFrequencies, chkLengthBalanceReferenceSet.Checked, iTopWordID, iTopWordMatchingItemFreq, fTopWordMatchingItemProp, fTopWordNonMatchingItemProp, fTopWordDiffInPZProjectWords, iTopWordSubprojectWordItemCount, fTopWordDiffInPZGeneralWords, fTopWordChiSquare, fTopChiSqGeneralWords, iMatchingListWordsFound, bUsingCorpus)


        Dim sDescription As String = s_MakeSearchDescription()
        Dim sPartial As String = ""
        If bDataIsPartial Then sPartial = vbCrLf & "Warning!!!! Partial results. Click Mine Associations button above to get full results"

        Dim s As New StringBuilder(10000) 'With Large Capacity value, sometimes the stringbuilder of 1000 runs out of space and re-creates itself with a different memory area, which is very slow - so this is big enough to to exhaust its capacity, avoide this slowness
        Dim iMaxNumberOfTests As Integer
        ' The test count for the significance stars comes from the numbers of matching and
        ' non-matching items across the whole project.
        iMaxNumberOfTests = i_MaxWordFreqTestsThatCouldHavePositiveChisquareOutcome(igCurrentSearchMatchesCount, igLastFeedItemIDUsed - igCurrentSearchMatchesCount)
        Dim subProjectTotalTitle As String
        If bgSubProjectSelected = True Then
            subProjectTotalTitle = "Total" & sgSubProjectName.Replace(" ", "")
        Else
            subProjectTotalTitle = "Total"
        End If
        ' With a reference set the columns compare matches against it; without one, against the
        ' rest of the project or subproject.
        If bUsingCorpus = True Then
            'Return the words in classification in order of genDiffP and chisquare
            s.Append("Word        " & vbTab & "MatchPc" & vbTab & "Matches" & vbTab & subProjectTotalTitle & vbTab & "GenPc" & vbTab & "GenMat" & vbTab & "DiffPZ" & vbTab & "Chisq" & vbTab & "Sig (" & iMaxNumberOfTests & " tests)" & vbTab & sDescription & sPartial & vbCrLf)
            For i = 1 To iMatchingListWordsFound
                fItemFrequencyInGeneral = (igVocabInComparisonCorpusCount(iTopWordID(i)) / igVocabInComparisonTotalTexts)
                ' The row rank i is passed with the test count so the star rating can depend on
                ' each word's place in the list. The word is padded to 17 characters to keep
                ' columns roughly aligned.
                s.Append(s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(sgVocab(iTopWordID(i))).PadRight(17) & vbTab & Format(fTopWordMatchingItemProp(i), "0.0%") & vbTab & iTopWordMatchingItemFreq(i) & vbTab & iTopWordSubprojectWordItemCount(i) & vbTab & Format(fItemFrequencyInGeneral, "0.0%") & vbTab & igVocabInComparisonCorpusCount(iTopWordID(i)) & vbTab & Format(fTopWordDiffInPZGeneralWords(i), "0.0") & vbTab & Format(fTopChiSqGeneralWords(i), "0.0") & vbTab & s_ChiSquareSignificanceStarsBenjaminiHochberg(fTopChiSqGeneralWords(i), 1, iMaxNumberOfTests, i) & vbCrLf)
            Next i
        Else
            'Return the words in classification in order of freq and diff(p)
            s.Append("Word        " & vbTab & "MatchPc" & vbTab & "NoMatch" & vbTab & "Matches" & vbTab & subProjectTotalTitle & vbTab & "DiffPZ" & vbTab & "Chisq" & vbTab & "Sig (" & iMaxNumberOfTests & " tests)")
            s.Append(vbTab & sDescription & sPartial & vbCrLf)
            For i = 1 To iMatchingListWordsFound
                ' Same layout without the reference columns, using the project z and chi-square
                ' values.
                s.Append(s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(sgVocab(iTopWordID(i))).PadRight(17) & vbTab & Format(fTopWordMatchingItemProp(i), "0.0%") & vbTab & Format(fTopWordNonMatchingItemProp(i), "0.0%") & vbTab & iTopWordMatchingItemFreq(i) & vbTab & iTopWordSubprojectWordItemCount(i) & vbTab & Format(fTopWordDiffInPZProjectWords(i), "0.0") & vbTab & Format(fTopWordChiSquare(i), "0.0") & vbTab & s_ChiSquareSignificanceStarsBenjaminiHochberg(fTopWordChiSquare(i), 1, iMaxNumberOfTests, i) & vbCrLf)
            Next i
        End If
        txtBox.Text = s.ToString
    End Sub

    ''' <summary>
    ''' Loads a word frequency reference set: a plain text file whose first line is "Texts", a tab
    ''' and the number of texts in the set, followed by one word per line with, in its last tab
    ''' column, the number of texts of the set containing it (a project's vocabulary_items.txt also
    ''' serves, the number of texts then being asked for). Later word association lists compare the
    ''' matches against this set instead of the rest of the project.
    ''' </summary>
    Private Sub cmdLoadWordFrequencyReferenceSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadWordFrequencyReferenceSet.Click
        ' Replaces the vocabulary's reference counts with those read from the chosen file. The old
        ' counts are cleared as soon as a file is picked, even if the new one turns out unusable.
        Dim sr As StreamReader
        Dim sLine As String
        Dim sParts() As String
        Dim iWordID, iWordsFound As Integer

        ofdOpenFile.Title = "Select a word frequency reference set (""Texts"" [tab] texts, then word [tab] texts containing it)"
        ofdOpenFile.InitialDirectory = sgRSSDataFolder
        ofdOpenFile.FileName = "UKIrelandTweetsVocabulary.txt"
        If ofdOpenFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        ' Words of this project that are absent from the file keep a count of 0.
        ReDim igVocabInComparisonCorpusCount(igVocabTotalWords)
        igVocabInComparisonTotalTexts = 0
        sr = New StreamReader(ofdOpenFile.FileName)
        sLine = sr.ReadLine
        Do While sLine IsNot Nothing
            sParts = sLine.Split(vbTab)
            If UBound(sParts) >= 1 Then
                ' A "Texts" line sets the reference size only before any word has been matched, so
                ' a later word spelt "Texts" is treated as a word.
                If sParts(0) = "Texts" AndAlso iWordsFound = 0 Then
                    ' Val gives 0 for a non-numeric value, which later triggers the prompt for the
                    ' number of texts.
                    igVocabInComparisonTotalTexts = Val(sParts(1))
                Else
                    'only words of this project's vocabulary can be compared
                    iWordID = Trie.i_StringIsInTrie(sParts(0), sgVocab, igVocabArrayLessPtr, igVocabArrayMorePtr, igVocabTotalWords)
                    If iWordID > 0 Then
                        ' The last tab column is taken as the count, so files with extra columns
                        ' between word and count still load.
                        igVocabInComparisonCorpusCount(iWordID) = Val(sParts(UBound(sParts)))
                        iWordsFound += 1
                    End If
                End If
            End If
            sLine = sr.ReadLine
        Loop
        sr.Close()
        Cursor = Cursors.Default

        ' Without a "Texts" line the user is asked for the size. A blank or non-numeric answer
        ' gives 0 and abandons the load.
        If igVocabInComparisonTotalTexts < 1 Then igVocabInComparisonTotalTexts = Val(InputBox("How many texts are in the reference set " & ofdOpenFile.FileName & "?", "Word frequency reference set", ""))
        If igVocabInComparisonTotalTexts < 1 OrElse iWordsFound = 0 Then
            ' Clearing the array keeps later list runs from treating a failed load as a usable
            ' reference set.
            igVocabInComparisonCorpusCount = Nothing
            MsgBox("No reference set loaded: " & iWordsFound & " words of this project found in " & ofdOpenFile.FileName)
            Exit Sub
        End If

        sgVocabInComparisionFile = ofdOpenFile.FileName
        MsgBox("Reference set loaded: " & iWordsFound & " words of this project, from " & igVocabInComparisonTotalTexts & " texts." & vbCrLf & "Word association lists now compare the matches against it.")
    End Sub

    ''' <summary>
    ''' Search text followed by each filter that differs from its default, using its own brackets:
    ''' gender in angle brackets, country in double braces, feed type in double parentheses, URL
    ''' part and feed ID in parentheses, and the sentiment range in braces.
    ''' </summary>
    Private Function s_MakeSearchDescription() As String
        Dim s As String
        s = txtSearch.Text

        If Me.cboGender.Text <> "Any" Then s = s & "<" & Me.cboGender.Text & ">"
        If Me.cboUserCountry.Text <> "" Then s = s & "{{" & Me.cboUserCountry.Text & "}}"
        If Not cboFeedTypeName.Text = "" Then s = s & "((" & s_TidyLabel(cboFeedTypeName.Text) & "))"
        If Not txtURLPart.Text = "" Then s = s & "(" & txtURLPart.Text & ")"
        If Not txtFeedIDToMatch.Text = "" Then s = s & "(" & txtFeedIDToMatch.Text & ")"
        ' The range is added unless all four sentiment boxes hold their defaults of 1, 1, 5 and 5.
        ' For example, a minimum positive of 2 adds {2 to 5, -1 to -5}.
        If Not (txtMinPos.Text = "1" And txtMinNeg.Text = "1" And txtMaxPos.Text = "5") Or Not txtMaxNeg.Text = "5" Then
            s = s & "{" & txtMinPos.Text & " to " & txtMaxPos.Text & ", -" & txtMinNeg.Text & " to -" & txtMaxNeg.Text & "}"
        End If

        s_MakeSearchDescription = s
    End Function

    ''' <summary>
    ''' The filters set on screen, in words, without the characters that a file name cannot hold;
    ''' empty when no filter is set.
    ''' </summary>
    Private Function s_FilterDescription() As String
        Dim s As String = s_RemoveStrangeCharacters(s_SummariseFiltersOnScreen(Me))
        ' Pipes become hyphens, angle brackets are dropped, asterisks become spaces, and leading
        ' or trailing spaces and commas are trimmed.
        Return s.Replace("|", "-").Replace("<", "").Replace(">", "").Replace("*", " ").Trim(" "c, ","c)
    End Function

    ''' <summary>
    ''' Single-method form of the word list that computes, sorts and prints in one pass. It always
    ''' compares against the whole project and, when a reference set covers the vocabulary, adds its
    ''' columns.
    ''' </summary>
    Public Sub MakeTopWordsListAndListInTextBox_old(ByRef txtBox As TextBox)
        'Return the words in classification in order of genDiffP and chisquare
        Dim i As Integer
        Dim w As Integer
        Dim v As Integer
        Dim iWordsAdded As Integer
        Dim fRelWordFreq(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fRelWordFreqNonMatching(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fDiffInPGeneral(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fDiffInPZProjectWords(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim fChiSquare(WordFrequencyComparison.igMatchingWordIDListCount) As Double
        Dim iIndex(WordFrequencyComparison.igMatchingWordIDListCount) As Integer
        Dim bUsingCorpus As Boolean = False

        If igCurrentSearchMatchesCount = 0 Then
            txtBox.Text = "No matching words to show"
            Exit Sub
        End If
        If WordFrequencyComparison.igMatchingWordIDListCount = 0 Or WordFrequencyComparison.igMatchingWordsToShowMax = 0 Then
            txtBox.Text = "No matching words to show"
            Exit Sub
        End If
        ' With every item a match, the non-matching proportion would divide by zero.
        If igCurrentSearchMatchesCount = igLastFeedItemIDUsed Then
            txtBox.Text = "Can't calcluate since all tweets are matches"
            Exit Sub
        End If


        For i = 1 To WordFrequencyComparison.igMatchingWordIDListCount
            iIndex(i) = i
            fRelWordFreq(i) = WordFrequencyComparison.igMatchingWordIDListItemFreq(i) / igCurrentSearchMatchesCount  'relative freq of that word in the tagged items
            fRelWordFreqNonMatching(i) = (igVocabItemCount(WordFrequencyComparison.igMatchingWordIDList(i)) - WordFrequencyComparison.igMatchingWordIDListItemFreq(i)) / (igLastFeedItemIDUsed - igCurrentSearchMatchesCount)
            fDiffInPZProjectWords(i) = f_DifferencesInProportionsZ(fRelWordFreq(i), igCurrentSearchMatchesCount, fRelWordFreqNonMatching(i), (igLastFeedItemIDUsed - igCurrentSearchMatchesCount))
            ' Reference figures are computed only when the counts array covers the whole
            ' vocabulary, the same test that the newer list uses.
            If Not igVocabInComparisonCorpusCount Is Nothing Then
                If UBound(igVocabInComparisonCorpusCount) >= igVocabTotalWords Then
                    bUsingCorpus = True
                    w = WordFrequencyComparison.igMatchingWordIDList(i)
                    fDiffInPGeneral(i) = f_DifferencesInProportionsZ(fRelWordFreq(i), igCurrentSearchMatchesCount, (igVocabInComparisonCorpusCount(w) / igVocabInComparisonTotalTexts), igVocabInComparisonTotalTexts)
                End If
            End If
        Next i

        'sort the words appropriately
        If optWordFreqListByFreq.Checked = True Then
            Sort.QuickSortDoubleViaIndexDescending(fRelWordFreq, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
        ElseIf optWordFreqListByProjectDiffPZ.Checked = True Then
            Sort.QuickSortDoubleViaIndexDescending(fDiffInPZProjectWords, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
        ElseIf optWordFreqListByChisquare.Checked = True Then
            ' In this form the chi-square option ranks by the reference-set z score.
            Sort.QuickSortDoubleViaIndexDescending(fDiffInPGeneral, iIndex, 1, WordFrequencyComparison.igMatchingWordIDListCount)
        End If

        ' Display limit is the smaller of the maximum and the list length, as in
        ' SelectTopTopWords.
        If WordFrequencyComparison.igMatchingWordsToShowMax > WordFrequencyComparison.igMatchingWordIDListCount Then
            v = WordFrequencyComparison.igMatchingWordIDListCount
        Else
            v = WordFrequencyComparison.igMatchingWordsToShowMax
        End If

        'add the words - (to the in listbox, but sort order unchanged)
        'going down the list of most freq words found, so the first ones settled on are the highest freq
        Dim sb As New StringBuilder(10000) 'With Large Capacity value, sometimes the stringbuilder of 1000 runs out of space and re-creates itself with a different memory area, which is very slow - so this is big enough to to exhaust its capacity, avoide this slowness
        sb.Append(txtSearch.Text & vbTab & "Word" & vbTab & "Matches" & vbTab & "pMatch" & vbTab & "pNoMat" & vbTab & "Total" & vbTab & "DiffPZ")
        If bUsingCorpus = True Then
            sb.Append(vbTab & "Gen freq" & vbTab & "Gen rel freq" & vbTab & "Gen diff in p test z from " & sgVocabInComparisionFile & vbCrLf)
        Else
            sb.Append(vbCrLf)
        End If

        i = 0
        ' Skipped users and hashtags do not count toward v, so lower-ranked words take their
        ' places.
        Do While iWordsAdded < v And i < WordFrequencyComparison.igMatchingWordIDListCount
            i = i + 1
            w = WordFrequencyComparison.igMatchingWordIDList(iIndex(i))
            If chkIgnoreAts.Checked = False OrElse sgVocab(w).IndexOf("a@") < 0 Then
                If chkIgnoreHashtags.Checked = False OrElse sgVocab(w).IndexOf("h#") < 0 Then
                    iWordsAdded = iWordsAdded + 1
                    ' Each row starts with the match percentage and then the word, and shows the
                    ' proportions to three decimals alongside the whole-project item count.
                    sb.Append(Format(fRelWordFreq(iIndex(i)), "0.0%") & vbTab & _
                            s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(sgVocab(w)) & vbTab & _
                            WordFrequencyComparison.igMatchingWordIDListItemFreq(iIndex(i)) & vbTab & _
                            Format(fRelWordFreq(iIndex(i)), "0.000") & vbTab & _
                            Format(fRelWordFreqNonMatching(iIndex(i)), "0.000") & vbTab & _
                            igVocabItemCount(w) & vbTab & _
                            Format(fDiffInPZProjectWords(iIndex(i)), "0.0"))
                    If bUsingCorpus Then
                        ' Reference columns: texts containing the word, their share of the
                        ' reference set, and the z score against it.
                        sb.Append(vbTab & igVocabInComparisonCorpusCount(w) & vbTab & _
                                Format(igVocabInComparisonCorpusCount(w) / igVocabInComparisonTotalTexts, "0.0%") & vbTab & _
                                Format(fDiffInPGeneral(iIndex(i)), "0.0") & vbCrLf)
                    Else
                        sb.Append(vbCrLf)
                    End If

                End If
            End If
        Loop
        txtBox.Text = sb.ToString
    End Sub
End Class
