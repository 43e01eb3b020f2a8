Option Strict On
Option Explicit On

Imports System.Math

Module WordFrequencyComparison
    Public igMatchingWordIDListCountMax As Integer = 10000
    Public igMatchingWordIDListMinFreq As Integer = 10
    Public igMatchingWordIDListMaxFreq As Integer = 10000
    Public igMatchingWordIDListCount As Integer
    Public igMatchingWordsToShowMax As Integer = 1000
    ''' <summary>
    ''' Each array holds elements 0 to igMatchingWordIDListCountMax. The list entries use 1 to
    ''' igMatchingWordIDListCount.
    ''' </summary>
    Public igMatchingWordIDList(igMatchingWordIDListCountMax) As Integer
    Public igMatchingWordIDListLessPtr(igMatchingWordIDListCountMax) As Integer
    Public igMatchingWordIDListMorePtr(igMatchingWordIDListCountMax) As Integer
    Public igMatchingWordIDListItemFreq(igMatchingWordIDListCountMax) As Integer
    ''' <summary>
    ''' Either AddItemWordsToGlobalMatchingWordFrequencyList routine clears list 1 and resets this
    ''' flag on its first call after the flag is set to True.
    ''' </summary>
    Public bgRestartWordFrequencyList As Boolean = True
    Public igMatchingWordIDListCountMax2 As Integer = 10000
    Public igMatchingWordIDListCount2 As Integer
    ''' <summary>
    ''' These arrays are sized by igMatchingWordIDListCountMax, not igMatchingWordIDListCountMax2,
    ''' so igMatchingWordIDListCountMax2 must stay no larger than it.
    ''' </summary>
    Public igMatchingWordIDList2(igMatchingWordIDListCountMax) As Integer
    Public igMatchingWordIDListLessPtr2(igMatchingWordIDListCountMax) As Integer
    Public igMatchingWordIDListMorePtr2(igMatchingWordIDListCountMax) As Integer
    Public igMatchingWordIDListItemFreq2(igMatchingWordIDListCountMax) As Integer


    Public Sub ReportEmergingTermRetweetConfidenceIntervals(ByVal iTimeWindow As Integer, ByVal iMinFreq As Integer, ByVal iMaxFreq As Integer, ByRef sSaveFile As String, ByRef frmSearchMain As frmSearch)
        'Overall : test whether given stars occur more or less than expected from null hypothesis
        'For each new emerging term that occurs in the window, calculate the sample of retweets  for items whose text matches and whose text doesn't match (sample independence assumption)
        'Combine p(+ve) and p(-ve) to determine whether given a cut-off of EGS for the given term, p(+ve)/p(-ve) is significantly different from expectation
        'Don't model stars separately because users may use stars more or less for different topics or contexts, but all that matters is whether the trigger is related to retweets

        Dim swOutputFile As New IO.StreamWriter(sSaveFile)
        ' L95bar and U95bar hold distances below and above the geometric mean, not the bounds
        ' themselves.
        swOutputFile.WriteLine("Date" & vbTab & "Term" & vbTab & "Stars" & vbTab & "GeomeanRetweets" & vbTab & "L95bar" & vbTab & "U95bar" & vbTab & "SampleSize" & vbTab & _
                                "NoMatchGeomeanRetweets" & vbTab & "NoMatchL95bar" & vbTab & "NoMatchU95bar" & vbTab & "NoMatchSampleSize")

        Dim iDate As Integer
        Dim j As Integer 'index pointing to a new term
        Dim iItemsCount As Integer
        Dim igItemsMax As Integer = 100000
        Dim iItems(igItemsMax) As Integer
        Dim iItems2() As Integer
        Dim iItems2Max As Integer
        Dim iDateItemsIdCount As Integer
        Dim iDateItemsIdID() As Integer
        Dim iDateItemsIdMax As Integer
        Dim iKeywordCount As Integer
        Dim sKeywordStars() As String
        Dim iKeywordId() As Integer

        Dim fGeomeanRetweets As Double
        Dim fL95 As Double
        Dim fU95 As Double
        Dim iSampleSize As Integer
        Dim iNoMatchSampleSize As Integer
        Dim fNoMatchGeomeanRetweets As Double
        Dim fNoMatchL95 As Double
        Dim fNoMatchU95 As Double

        ' Starting at iTimeWindow keeps the preceding window, iDate - iTimeWindow + 1 to iDate -
        ' 1, from going below day 1. With iTimeWindow 7 the first date is 7 and its window is days
        ' 1 to 6.
        For iDate = iTimeWindow To igOrderedTimeSeriesFileCount
            frmSearchMain.Text = CStr(iDate) & "/" & CStr(igOrderedTimeSeriesFileCount) & " finding texts from date range"
            Application.DoEvents()
            ListAllItemsFromDates(iDate, iDate, iDateItemsIdID, iDateItemsIdCount, iDateItemsIdMax)

            frmSearchMain.Text = CStr(iDate) & "/" & CStr(igOrderedTimeSeriesFileCount) & " finding recent words occurring more frequently"
            Application.DoEvents()
            ListKeywordsOccurringMoreInYearThanBefore(iDate, iTimeWindow, iMinFreq, iMaxFreq, iKeywordId, sKeywordStars, iKeywordCount)

            For j = 1 To iKeywordCount
                ' Entries that AddStarsToChisquareList never assigned stay Nothing, which VB
                ' string comparison treats as equal to "", so words with a chi-square of 3 or less
                ' are skipped here.
                If sKeywordStars(j) <> "" Then
                    frmSearchMain.Text = CStr(iDate) & "/" & CStr(igOrderedTimeSeriesFileCount) & " " & CStr(j) & "/" & CStr(iKeywordCount) & " " & sgVocab(iKeywordId(j))
                    Application.DoEvents()

                    'find matching items
                    iItemsCount = 0
                    ' iItemsCount is reset before the call, and iItems has room for igItemsMax
                    ' entries.
                    GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iKeywordId(j), iItems, iItemsCount, igItemsMax, 0)
                    'intersect them with items occuring in this time span
                    SetIntersection(iItems, iItemsCount, iDateItemsIdID, iDateItemsIdCount)
                    'if any remaining, calculate confidence intervals of retweets
                    If b_CalculateAverageRetweetsOfItems(iItems, iItemsCount, fGeomeanRetweets, fL95, fU95, iSampleSize) Then
                        'if any, calculate the difference with a geomean and confidence intervals for the items not containing the term that occur in the same time frame
                        SetDifference(iDateItemsIdID, iDateItemsIdCount, iItems, iItemsCount, iItems2, iItems2Max)
                        ' SetDifference leaves the count of non-matching items in iItems2Max,
                        ' which is passed on as a count. A row is written only when both sets hold
                        ' at least two items, since b_CalculateAverageRetweetsOfItems returns
                        ' False for zero or one.
                        If b_CalculateAverageRetweetsOfItems(iItems2, iItems2Max, fNoMatchGeomeanRetweets, fNoMatchL95, fNoMatchU95, iNoMatchSampleSize) Then
                            swOutputFile.WriteLine(s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(iDate)) & vbTab & _
                                                   sgVocab(iKeywordId(j)) & vbTab & _
                                                   sKeywordStars(j) & vbTab & _
                                                   Format(fGeomeanRetweets, "0.000") & vbTab & _
                                                   Format(fGeomeanRetweets - fL95, "0.000") & vbTab & _
                                                   Format(fU95 - fGeomeanRetweets, "0.000") & vbTab & _
                                                   iSampleSize & vbTab & _
                                                   Format(fNoMatchGeomeanRetweets, "0.000") & vbTab & _
                                                   Format(fNoMatchGeomeanRetweets - fNoMatchL95, "0.000") & vbTab & _
                                                   Format(fNoMatchU95 - fNoMatchGeomeanRetweets, "0.000") & vbTab & _
                                                   iNoMatchSampleSize)


                        End If
                    End If
                End If
            Next
        Next

        swOutputFile.Close()
        CloseAllOpenFilesInThisModule()
    End Sub
    ''' <summary>
    ''' Returns True only for two or more items, with iItems read from index 1. With one item, the
    ''' geometric mean and both bounds equal that item's retweet count. With none they are 0.
    ''' </summary>
    Public Function b_CalculateAverageRetweetsOfItems(ByRef iItems() As Integer, ByVal iItemsCount As Integer, ByRef fGeomeanRetweets As Double, ByRef fL95 As Double, ByRef fU95 As Double, ByRef iSampleSize As Integer) As Boolean
        Dim i As Integer
        Dim iTempItems() As Integer

        If iItemsCount = 0 Then
            fGeomeanRetweets = 0
            fL95 = 0
            fU95 = 0
            'no change to sample size, as needs to be comparable to other set
            Return False
        ElseIf iItemsCount = 1 Then
            'don't call confidence intervals function as it resets the sample size
            fGeomeanRetweets = igFeedItemCitations(iItems(1))
            fL95 = fGeomeanRetweets
            fU95 = fGeomeanRetweets
            'no change to sample size, as needs to be comparable to other set
            Return False
        Else
            ReDim iTempItems(iItemsCount)
            For i = 1 To iItemsCount
                iTempItems(i) = igFeedItemCitations(iItems(i))
                If iTempItems(i) < 0 Then iTempItems(i) = 0 'apparently this can happen
            Next
            ' Sample size is set only on this branch, so after a False return it keeps the value
            ' from the previous call.
            iSampleSize = iItemsCount
            ConfidenceIntervalGeometric1(iTempItems, iSampleSize, fGeomeanRetweets, fL95, fU95)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Only entries 1 to iWordListCount are zeroed, so the cost depends on the words used, not the
    ''' array size. Setting the count to 0 is what empties the list.
    ''' </summary>
    Public Sub ResetWordFrequencyList(ByRef iWordListItemFreq() As Integer, ByRef iWordListCount As Integer)
        Dim i As Integer

        For i = 1 To iWordListCount
            iWordListItemFreq(i) = 0
        Next
        iWordListCount = 0
    End Sub
    Public Sub AddWordsInListToGlobalWordFrequencyList1(ByRef iWordIDList() As Integer, ByVal iWordIDListCount As Integer, ByVal iMinFreq As Integer, ByVal iMaxFreq As Integer)
        'adds words from the list to trie of word frequencies
        Dim i As Integer

        If iWordIDListCount = 0 Then Exit Sub
        QuickSortNumbers(iWordIDList, 1, iWordIDListCount)
        For i = 1 To iWordIDListCount
            ' Sorting puts repeats of a word next to each other, so each word is counted at most
            ' once per item. The result is item frequencies, not occurrence counts. Element 0 lies
            ' outside the sort and must not hold a real word id, or the first word would be
            ' skipped.
            If iWordIDList(i) <> iWordIDList(i - 1) Then
                ' Words whose igVocabItemCount lies outside iMinFreq to iMaxFreq inclusive never
                ' enter the trie, so they can never be reported.
                If igVocabItemCount(iWordIDList(i)) >= iMinFreq AndAlso igVocabItemCount(iWordIDList(i)) <= iMaxFreq Then
                    i_GetTriePositionForIntegerAndRecordCount(iWordIDList(i), 1, igMatchingWordIDList, igMatchingWordIDListLessPtr, igMatchingWordIDListMorePtr, _
                                                              igMatchingWordIDListCount, igMatchingWordIDListItemFreq, igMatchingWordIDListCountMax)
                End If
            End If
        Next

    End Sub

    Public Sub AddWordsInListToGlobalWordFrequencyList2(ByRef iWordIDList() As Integer, ByVal iWordIDListCount As Integer, ByVal iMinFreq As Integer, ByVal iMaxFreq As Integer)
        'adds words from the list to trie of word frequencies
        Dim i As Integer

        If iWordIDListCount = 0 Then Exit Sub
        QuickSortNumbers(iWordIDList, 1, iWordIDListCount)
        For i = 1 To iWordIDListCount
            If iWordIDList(i) <> iWordIDList(i - 1) Then
                If igVocabItemCount(iWordIDList(i)) >= iMinFreq AndAlso igVocabItemCount(iWordIDList(i)) <= iMaxFreq Then
                    i_GetTriePositionForIntegerAndRecordCount(iWordIDList(i), 1, igMatchingWordIDList2, igMatchingWordIDListLessPtr2, igMatchingWordIDListMorePtr2, _
                                                              igMatchingWordIDListCount2, igMatchingWordIDListItemFreq2, igMatchingWordIDListCountMax2)
                End If
            End If
        Next

    End Sub
    Public Sub AddItemWordsToGlobalMatchingWordFrequencyList(ByRef iItemIDList() As Integer, ByVal iItemIDListCount As Integer)
        'adds item arrays of words to trie of word frequencies
        'if global restart flag is set, then delete all entries before adding 
        Dim i As Integer

        If bgRestartWordFrequencyList Then
            For i = 1 To igMatchingWordIDListCount
                igMatchingWordIDListItemFreq(i) = 0
            Next
            igMatchingWordIDListCount = 0
            bgRestartWordFrequencyList = False
        End If

        If iItemIDListCount = 0 Then Exit Sub
        QuickSortNumbers(iItemIDList, 1, iItemIDListCount)
        For i = 1 To iItemIDListCount
            If iItemIDList(i) <> iItemIDList(i - 1) Then
                If igVocabItemCount(iItemIDList(i)) >= igMatchingWordIDListMinFreq AndAlso igVocabItemCount(iItemIDList(i)) <= igMatchingWordIDListMaxFreq Then
                    i_GetTriePositionForIntegerAndRecordCount(iItemIDList(i), 1, igMatchingWordIDList, igMatchingWordIDListLessPtr, igMatchingWordIDListMorePtr, _
                                                              igMatchingWordIDListCount, igMatchingWordIDListItemFreq, igMatchingWordIDListCountMax)
                End If
            End If
        Next

    End Sub

    Public Sub PruneWordsFromList(ByRef iWordID() As Integer, ByVal iWordIDCount As Integer, ByVal bIgnoreHashtags As Boolean, ByVal bIgnoreAts As Boolean)
        'prunes given list of words
        Dim i As Integer
        Dim iPruneCount As Integer

        If iWordIDCount <= 1 Then Exit Sub
        'don't remove last element if you just have one word then you get a match with all items of all words
        'so if there's nothing to match with anyway, don't remove anything

        If bIgnoreAts Then
            For i = 1 To iWordIDCount
                If iWordID(i) > 0 Then
                    If sgVocab(iWordID(i)).IndexOf("a@") = 0 Then
                        iWordID(i) = 0
                        iPruneCount = iPruneCount + 1
                    End If
                End If
            Next
        End If

        If bIgnoreHashtags Then
            For i = 1 To iWordIDCount
                ' The check for above 0 stops an entry zeroed by the first pass from being counted
                ' again here.
                If iWordID(i) > 0 Then
                    ' IndexOf returning 0 means the vocabulary entry starts with the prefix.
                    If sgVocab(iWordID(i)).IndexOf("h#") = 0 Then
                        iWordID(i) = 0
                        iPruneCount = iPruneCount + 1
                    End If
                End If
            Next
        End If


        If iPruneCount > 0 Then
            'only bother doing anything if there are things to prune, also pruning zeros takes account of lists of length 1
            'prune zeros from array
            PruneZeroElementsOutOfArray(iWordID, iWordIDCount, False)
        End If
    End Sub
    ''' <summary>
    ''' iWordFreqById is indexed by word id, so its upper bound must be at least the largest word id
    ''' passed in.
    ''' </summary>
    Public Sub AddItemWordsToLocalMatchingWordFrequencyList(ByRef iWordID() As Integer, ByVal iWordIDCount As Integer, ByRef iWordFreqById() As Integer)
        'adds array iWordFreq (indexed by word ID - but aligns with the sorted global word freq list) 
        'to frequencies in local word list igMatchingWordIDListItemFreq()

        Dim j As Integer
        If iWordIDCount = 0 Then Exit Sub
        QuickSortNumbers(iWordID, 1, iWordIDCount)
        For j = 1 To iWordIDCount
            If iWordID(j) <> iWordID(j - 1) Then
                If igVocabItemCount(iWordID(j)) >= igMatchingWordIDListMinFreq AndAlso igVocabItemCount(iWordID(j)) <= igMatchingWordIDListMaxFreq Then
                    iWordFreqById(iWordID(j)) += 1
                End If
            End If
        Next

    End Sub
    Public Sub AddItemWordsToGlobalMatchingWordFrequencyList2(ByRef iItemIDList() As Integer, ByVal iItemIDListCount As Integer)
        'adds item arrays of words to trie of word frequencies
        'if global restart flag is set, then delete all entries before adding 
        Dim i As Integer

        If bgRestartWordFrequencyList Then
            For i = 1 To igMatchingWordIDListCount
                igMatchingWordIDListItemFreq(i) = 0
            Next
            igMatchingWordIDListCount = 0
            bgRestartWordFrequencyList = False
        End If

        If iItemIDListCount = 0 Then Exit Sub
        QuickSortNumbers(iItemIDList, 1, iItemIDListCount)
        For i = 1 To iItemIDListCount
            If iItemIDList(i) <> iItemIDList(i - 1) Then
                If igVocabItemCount(iItemIDList(i)) >= igMatchingWordIDListMinFreq AndAlso igVocabItemCount(iItemIDList(i)) <= igMatchingWordIDListMaxFreq Then
                    i_GetTriePositionForIntegerAndRecordCount(iItemIDList(i), 1, igMatchingWordIDList2, igMatchingWordIDListLessPtr2, igMatchingWordIDListMorePtr2, _
                                                              igMatchingWordIDListCount2, igMatchingWordIDListItemFreq2, igMatchingWordIDListCountMax2)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Days iFirstDate to iLastDate are both included, and item ids come back in ascending order.
    ''' The buffer only grows, to igLastFeedItemIDUsed, which is enough even if every item matches.
    ''' </summary>
    Public Sub ListAllItemsFromDates(ByRef iFirstDate As Integer, ByRef iLastDate As Integer, ByRef iDateItemsIdID() As Integer, ByRef iDateItemsIdCount As Integer, ByRef iDateItemsIdMax As Integer)
        'lists all items from date range first - last
        Dim i As Integer
        Dim iDay As Integer

        If iDateItemsIdMax < igLastFeedItemIDUsed Then
            iDateItemsIdMax = igLastFeedItemIDUsed
            ReDim iDateItemsIdID(iDateItemsIdMax)
        End If

        iDateItemsIdCount = 0
        For i = 1 To igLastFeedItemIDUsed
            iDay = i_DayOfItem(i)
            If iDay >= iFirstDate AndAlso iDay <= iLastDate Then
                iDateItemsIdCount += 1
                iDateItemsIdID(iDateItemsIdCount) = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Words are compared between the items of the single day iDate and the items of the
    ''' iTimeWindow - 1 days before it.
    ''' </summary>
    Public Sub ListKeywordsOccurringMoreInYearThanBefore(ByVal iDate As Integer, ByVal iTimeWindow As Integer, ByVal iMinFreq As Integer, ByVal iMaxFreq As Integer, ByRef iKeywordId() As Integer, ByRef sKeywordStars() As String, ByRef iKeywordCount As Integer)
        'compares proportion of items in year iDate with those in the previous iTimeWindow days, and returns array of ids of words occurring above random expectation

        Dim iCurrentlyMatchingItemsCount As Integer
        Dim iPrecedingItemsCount As Integer
        Dim iTopWordId() As Integer
        Dim fTopWordChiSquare() As Double
        Dim i As Integer
        Dim iTopWordsToReport As Integer = 1000
        Dim iLocalMinFreq As Integer = iMinFreq
        Dim iLocalMaxFreq As Integer = iMaxFreq

        Dim iTopWordMatchingItemFreq() As Integer
        Dim fTopWordMatchingItemProp() As Double
        Dim fTopWordNonMatchingItemProp() As Double
        Dim fTopWordDiffInPZProjectWords() As Double
        Dim iTopWordSubprojectWordItemCount() As Integer
        Dim iTopWordsCount As Integer

        CalculateFrequenciesOfAllWordsMatchingDates1(iDate, iDate, iLocalMinFreq, iLocalMaxFreq, iCurrentlyMatchingItemsCount)
        ' With iTimeWindow 7 and iDate 10, list 2 covers days 4 to 9. Both lists must be built
        ' before FindWordsAssociatingWithArray1NotArray2 and AddStarsToChisquareList run, since
        ' both read the two tries.
        CalculateFrequenciesOfAllWordsMatchingDates2(iDate - iTimeWindow + 1, iDate - 1, iMinFreq, iMaxFreq, iPrecedingItemsCount)
        FindWordsAssociatingWithArray1NotArray2(iCurrentlyMatchingItemsCount, iPrecedingItemsCount, iTopWordsToReport, iMinFreq, _
                                                iTopWordId, iTopWordMatchingItemFreq, fTopWordMatchingItemProp, fTopWordNonMatchingItemProp, fTopWordDiffInPZProjectWords, iTopWordSubprojectWordItemCount, fTopWordChiSquare, iTopWordsCount)

        'add back in stars
        ReDim sKeywordStars(iTopWordsCount + 1)
        ReDim iKeywordId(iTopWordsCount + 1)
        AddStarsToChisquareList(fTopWordChiSquare, iTopWordsCount, iMinFreq, sKeywordStars)
        For i = 1 To iTopWordsCount
            iKeywordId(i) = iTopWordId(i)
        Next
        iKeywordCount = iTopWordsCount

    End Sub

    Public Sub AddStarsToChisquareList(ByRef fTopWordChiSquare() As Double, ByVal iTopWordsCount As Integer, ByVal iMinFreq As Integer, ByRef sKeywordStars() As String)
        'converts given list of chisquares into stars accounting for number of features tested
        Dim i As Integer
        Dim iTotalWordCount As Integer

        ' The test count depends on both tries, so this must run while they still hold the data
        ' for the current iDate.
        iTotalWordCount = i_WordsInBothArraysWithMinimumFrequency(iMinFreq)

        For i = 1 To iTopWordsCount
            ' A 2x2 table has one degree of freedom, whose 5% critical value is about 3.84, so
            ' skipping values of 3 or less drops no word that could reach that level.
            If fTopWordChiSquare(i) > 3 Then
                ' The list arrives sorted by chi-square in descending order, so i is the word's
                ' rank for the Benjamini-Hochberg step and iTotalWordCount is the number of words
                ' tested.
                sKeywordStars(i) = s_ChiSquareSignificanceStarsBenjaminiHochberg(fTopWordChiSquare(i), 1, iTotalWordCount, i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Counts each distinct word once if its item count in list 1 plus list 2 is at least iMinFreq.
    ''' Example with iMinFreq 10: a word with 4 items today and 7 before is counted (11). A word
    ''' only in list 2 with 12 is counted in the second loop, and a word in both lists is counted
    ''' only in the first.
    ''' </summary>
    Public Function i_WordsInBothArraysWithMinimumFrequency(ByVal iMinFreq As Integer) As Integer
        'calculates the number of words in both trie arrays where at least one of them >= minimum freq

        Dim i As Integer
        Dim j As Integer

        i_WordsInBothArraysWithMinimumFrequency = 0

        For i = 1 To igMatchingWordIDListCount
            If igMatchingWordIDListItemFreq(i) >= iMinFreq Then
                i_WordsInBothArraysWithMinimumFrequency += 1
            Else
                'if that falls below the minimum item freq for filtering types, check if it's in 2 and the total is big enough
                j = i_GetTriePositionForIntegerDontAddNew(igMatchingWordIDList(i), igMatchingWordIDList2, igMatchingWordIDListLessPtr2, igMatchingWordIDListMorePtr2, igMatchingWordIDListCount2)
                If j > 0 Then
                    If igMatchingWordIDListItemFreq(i) + igMatchingWordIDListItemFreq2(j) >= iMinFreq Then
                        i_WordsInBothArraysWithMinimumFrequency += 1
                    End If
                End If
            End If
        Next

        'now add any in 2 that occur enough times but don't occur in 1
        For j = 1 To igMatchingWordIDListCount2
            If igMatchingWordIDListItemFreq2(j) >= iMinFreq Then
                i = i_GetTriePositionForIntegerDontAddNew(igMatchingWordIDList2(j), igMatchingWordIDList, igMatchingWordIDListLessPtr, igMatchingWordIDListMorePtr, igMatchingWordIDListCount)
                ' Words found in list 1 were already handled by the first loop, so only words
                ' absent from it are added here.
                If i < 0 Then
                    i_WordsInBothArraysWithMinimumFrequency += 1
                End If
            End If
        Next


    End Function
    ''' <summary>
    ''' Returns at most igMatchingWordsToShowMax words, drawn from list 1 only and ordered by
    ''' chi-square.
    ''' </summary>
    Public Sub FindWordsAssociatingWithArray1NotArray2(ByVal iMatchingItemsCount As Integer, ByVal iNonMatchingItemsCount As Integer, ByRef iMaxWordsToReport As Integer, ByVal iMinFreq As Integer, _
                                                    ByRef iTopWordID() As Integer, ByRef iTopWordMatchingItemFreq() As Integer, ByRef fTopWordMatchingItemProp() As Double, _
                                                    ByRef fTopWordNonMatchingItemProp() As Double, ByRef fTopWordDiffInPZProjectWords() As Double, ByRef iTopWordSubprojectWordItemCount() As Integer, _
                                                    ByRef fTopWordChiSquare() As Double, ByRef iTopWordsCount As Integer, Optional ByRef frmSearchMain As frmSearch = Nothing)

        'call routines to add words to the two trie arrays first
        'given two arrays of words and their frequencies, finds words in the first associated with it compared to the second

        Dim fItem1WordProp() As Double
        Dim fItem2WordProp() As Double
        Dim fDiffInPWord() As Double
        Dim fChisq() As Double
        Dim iTopWordItemFreq() As Integer
        Dim iOriginalIndex() As Integer
        Dim iMaxWordsToFind As Integer
        Dim j As Integer
        Dim kWord As Integer
        Dim l As Integer
        Dim N As Integer
        Dim iWordId As Integer
        Dim iTempCount As Integer


        'sanitychecks
        iTopWordsCount = 0
        If iMaxWordsToReport < 1 Then
            MsgBox("Empty top words list requested")
            Exit Sub
        End If
        ' A day or preceding window with no items lands here. It shows a message box and leaves
        ' iTopWordsCount at 0, so that date yields no keywords.
        If igMatchingWordIDListCount = 0 OrElse igMatchingWordsToShowMax = 0 OrElse iMatchingItemsCount = 0 OrElse iNonMatchingItemsCount = 0 Then
            MsgBox("No matching words to show")
            Exit Sub
        End If

        ' Output arrays are reused when they are already large enough and only reallocated when
        ' too small.
        If iTopWordID Is Nothing OrElse UBound(iTopWordID) < iMaxWordsToReport Then
            ReDim iTopWordID(iMaxWordsToReport)
            ReDim fTopWordMatchingItemProp(iMaxWordsToReport)
            ReDim iTopWordMatchingItemFreq(iMaxWordsToReport)
            ReDim iTopWordSubprojectWordItemCount(iMaxWordsToReport)
            ReDim fTopWordNonMatchingItemProp(iMaxWordsToReport)
            ReDim fTopWordDiffInPZProjectWords(iMaxWordsToReport)
            ReDim fTopWordChiSquare(iMaxWordsToReport)
        End If


        'ensure arrays are global size of word list
        ReDim fItem1WordProp(igMatchingWordIDListCount)
        ReDim fItem2WordProp(igMatchingWordIDListCount)
        ReDim fDiffInPWord(igMatchingWordIDListCount)
        ReDim fChisq(igMatchingWordIDListCount)
        ReDim iOriginalIndex(igMatchingWordIDListCount)
        ReDim iTopWordItemFreq(igMatchingWordIDListCount)

        ' When every item falls in the matching set there is no comparison set, and iTopWordsCount
        ' stays 0.
        If iMatchingItemsCount = igLastFeedItemIDUsed Then
            'no need to do anything as everything matches
            Exit Sub
        Else
            iTempCount = iMatchingItemsCount + iNonMatchingItemsCount
        End If

        If frmSearchMain IsNot Nothing Then frmSearchMain.ProgressBarStart(igMatchingWordIDListCount + iMaxWordsToFind)
        For j = 1 To igMatchingWordIDListCount
            iOriginalIndex(j) = j
            If frmSearchMain IsNot Nothing Then frmSearchMain.ProgressBarContinue(j)

            'calculate the respective subset proportions of the word for the given experiment
            fItem1WordProp(j) = igMatchingWordIDListItemFreq(j) / iMatchingItemsCount
            kWord = i_GetTriePositionForIntegerDontAddNew(igMatchingWordIDList(j), igMatchingWordIDList2, igMatchingWordIDListLessPtr2, igMatchingWordIDListMorePtr2, igMatchingWordIDListCount2)
            If kWord > 0 Then
                iTopWordItemFreq(j) = igMatchingWordIDListItemFreq(j) + igMatchingWordIDListItemFreq2(kWord)
            Else
                iTopWordItemFreq(j) = igMatchingWordIDListItemFreq(j)
            End If

            ' Words whose combined count across both periods is under iMinFreq keep a chi-square
            ' and z of 0.
            If iTopWordItemFreq(j) < iMinFreq Then Continue For

            ' Items with the word in the preceding window are the combined count minus today's
            ' count. Words seen only in list 2 are never scored, because this loop walks list 1.
            fItem2WordProp(j) = (iTopWordItemFreq(j) - igMatchingWordIDListItemFreq(j)) / iNonMatchingItemsCount
            'find the diff in P between experiment and control for each word
            fDiffInPWord(j) = f_DifferencesInProportionsZ(fItem1WordProp(j), iMatchingItemsCount, fItem2WordProp(j), iNonMatchingItemsCount)

            'calculate chisquare of the distribution
            l = igMatchingWordIDListItemFreq(j)
            If kWord > 0 Then
                N = igMatchingWordIDListItemFreq2(kWord)
            Else
                N = 0
            End If
            ' The table is today's items with and without the word, then the preceding items with
            ' and without it. Example: 200 items today with 20 containing the word and 1000
            ' earlier with 30 gives 20, 180, 30, 970. The Yates option is read from the search
            ' form, so that form must exist when this runs.
            fChisq(j) = f_ChiSq(l, iMatchingItemsCount - l, N, iTempCount - iMatchingItemsCount - N, False, frmSearch.DefInstance.chkUseYatesCorrectionForChisquared.Checked)
            'could calculate binomial prob instead but proportional to chisquared anyway - higher difs in ps have higher binomial probs
        Next

        'put negative p differences as zeros so they don't get found as most interesting
        For j = 1 To igMatchingWordIDListCount
            ' A word relatively rarer today than before can still have a large chi-square. Zeroing
            ' it sends it to the bottom of the descending sort and below the star cut-off of 3.
            If fDiffInPWord(j) < 0 Then fChisq(j) = 0
        Next

        QuickSortDoubleViaIndexDescending(fChisq, iOriginalIndex, 1, igMatchingWordIDListCount)
        ' The top-word arrays are sized by iMaxWordsToReport, so igMatchingWordsToShowMax must not
        ' exceed it.
        If igMatchingWordsToShowMax > igMatchingWordIDListCount Then
            iMaxWordsToFind = igMatchingWordIDListCount
        Else
            iMaxWordsToFind = igMatchingWordsToShowMax
        End If
        j = 0

        ' Entries are taken in descending chi-square order and include zero-scored words when the
        ' list is short. The later test for a chi-square above 3 removes those.
        Do While iTopWordsCount < iMaxWordsToFind AndAlso j < igMatchingWordIDListCount
            j += 1
            ' iOriginalIndex(j) is the trie position of the j-th largest chi-square, so every
            ' per-word array is read through it.
            iWordId = igMatchingWordIDList(iOriginalIndex(j))
            iTopWordsCount += 1

            If frmSearchMain IsNot Nothing Then frmSearchMain.ProgressBarContinue(igMatchingWordIDListCount + iTopWordsCount)
            'save information about word for reporting
            iTopWordID(iTopWordsCount) = iWordId
            iTopWordMatchingItemFreq(iTopWordsCount) = igMatchingWordIDListItemFreq(iOriginalIndex(j))
            fTopWordMatchingItemProp(iTopWordsCount) = fItem1WordProp(iOriginalIndex(j))
            fTopWordNonMatchingItemProp(iTopWordsCount) = fItem2WordProp(iOriginalIndex(j))
            fTopWordDiffInPZProjectWords(iTopWordsCount) = fDiffInPWord(iOriginalIndex(j))
            iTopWordSubprojectWordItemCount(iTopWordsCount) = iTopWordItemFreq(iOriginalIndex(j))
            fTopWordChiSquare(iTopWordsCount) = fChisq(iOriginalIndex(j))
        Loop

        If frmSearchMain IsNot Nothing Then frmSearchMain.ProgressBarStop()
    End Sub
    Private Sub CalculateFrequenciesOfAllWordsMatchingDates1(ByRef iFirstDate As Integer, ByRef iLastDate As Integer, ByVal iMinFreq As Integer, ByVal iMaxFreq As Integer, ByRef iMatchingItemIdCount As Integer, Optional ByRef frmSearchMain As frmSearch = Nothing)
        'sets igMatchingWordIDListCount, igMatchingWordIDList() as word ids in trie, igMatchingWordIDListItemFreq frequency of ammtching items, and iMatchingItemIdCount the count of all matching items
        'sets igMatchingWordIDListCount igMatchingWordIDList 

        Dim i As Integer
        Dim j As Integer
        Dim iMatchingItemID() As Integer

        'find subset of items that match dates
        iMatchingItemIdCount = 0
        ' j is 0 here, so ListAllItemsFromDates always allocates a new id array.
        ListAllItemsFromDates(iFirstDate, iLastDate, iMatchingItemID, iMatchingItemIdCount, j)
        Dim iTempArraySize As Integer = 100000
        Dim iTempItems(iTempArraySize) As Integer

        If frmSearchMain IsNot Nothing Then frmSearchMain.ProgressBarStart(iMatchingItemIdCount)
        'restart word frequency list
        ResetWordFrequencyList(igMatchingWordIDListItemFreq, igMatchingWordIDListCount)
        For i = 1 To iMatchingItemIdCount
            'for each matching item, add words to list, including word in the matching list, only counts the ones completely in matching list
            j = 0
            GetRSSItemFromIDFastForwardSequential_Array(iMatchingItemID(i), iTempItems, j, iTempArraySize, False)
            ' iTempItems has room for 100000 entries, so the count is clamped to keep the word
            ' loop inside the array.
            If j > 100000 Then j = 100000 'for longer items

            'add words to list, but watch for min and max freq
            AddWordsInListToGlobalWordFrequencyList1(iTempItems, j, iMinFreq, iMaxFreq)

            If i Mod 100 = 0 AndAlso frmSearchMain IsNot Nothing Then
                frmSearchMain.Text = CStr(i) & "/" & iMatchingItemIdCount & " (" & Format(i / iMatchingItemIdCount, "0.0%") & ")"
                If frmSearchMain IsNot Nothing Then
                    frmSearchMain.ProgressBarContinue(i)
                    Application.DoEvents()
                End If
            End If
        Next

        'closes open files
        GetRSSItemFromIDFastForwardSequential_Array(0, Nothing, 0, 0, True)
    End Sub
    Private Sub CalculateFrequenciesOfAllWordsMatchingDates2(ByRef iFirstDate As Integer, ByRef iLastDate As Integer, ByVal iMinFreq As Integer, ByVal iMaxFreq As Integer, ByRef iMatchingItemIdCount As Integer, Optional ByRef frmSearchMain As frmSearch = Nothing)
        'sets igMatchingWordIDListCount2, igMatchingWordIDList2() as word ids in trie, igMatchingWordIDListItemFreq2 frequency of ammtching items, and iMatchingItemIdCount the count of all matching items

        Dim i As Integer
        Dim j As Integer
        Dim iMatchingItemID() As Integer

        'find subset of items that match dates
        iMatchingItemIdCount = 0
        ListAllItemsFromDates(iFirstDate, iLastDate, iMatchingItemID, iMatchingItemIdCount, j)

        Dim iTempArraySize As Integer = 100000
        Dim iTempItems(iTempArraySize) As Integer

        If frmSearchMain IsNot Nothing Then frmSearchMain.ProgressBarStart(iMatchingItemIdCount)

        'restart word frequency list
        ResetWordFrequencyList(igMatchingWordIDListItemFreq2, igMatchingWordIDListCount2)

        For i = 1 To iMatchingItemIdCount
            'for each matching item, add words to list, including word in the matching list, only counts the ones completely in matching list
            j = 0
            GetRSSItemFromIDFastForwardSequential_Array(iMatchingItemID(i), iTempItems, j, iTempArraySize, False)
            If j > 100000 Then j = 100000 'for longer items

            'add words to list, but watch for min and max freq
            AddWordsInListToGlobalWordFrequencyList2(iTempItems, j, iMinFreq, iMaxFreq)

            If i Mod 100 = 0 AndAlso frmSearchMain IsNot Nothing Then
                frmSearchMain.Text = CStr(i) & "/" & iMatchingItemIdCount & " (" & Format(i / iMatchingItemIdCount, "0.0%") & ")"
                If frmSearchMain IsNot Nothing Then
                    frmSearchMain.ProgressBarContinue(i)
                    Application.DoEvents()
                End If
            End If
        Next

        'closes open files
        GetRSSItemFromIDFastForwardSequential_Array(0, Nothing, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Example: p1 0.1 of 200 and p2 0.03 of 1000 give a pooled P of 50/1200, about 0.0417. That
    ''' makes SD about 0.0155 and z about 4.52.
    ''' </summary>
    Public Function f_DifferencesInProportionsZ_old(ByVal p1 As Double, ByVal n1 As Integer, ByVal p2 As Double, ByVal n2 As Integer) As Double
        'calculates the difference in proportions and its z score when 2 proportions are pooled

        Dim P As Double
        Dim SD As Double

        ' An empty sample returns 0 before 1 / n1 or 1 / n2 could divide by zero.
        If n1 = 0 Or n2 = 0 Then
            f_DifferencesInProportionsZ_old = 0
            Exit Function
        End If

        ' When p1 differs from p2, the pooled P lies strictly between 0 and 1, so SD is above 0
        ' below. Equal proportions return 0 directly.
        If p1 = p2 Then
            f_DifferencesInProportionsZ_old = 0
            Exit Function
        End If

        'calculate mutual proportion
        P = (p1 * n1 + p2 * n2) / (n1 + n2)
        'calculte SD of the mutual proportion
        SD = Sqrt(P * (1 - P) * (1 / n1 + 1 / n2))
        'calculate z
        f_DifferencesInProportionsZ_old = (p1 - p2) / SD
    End Function

End Module
