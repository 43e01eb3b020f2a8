Imports System.IO

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    Public Sub CalculateCowordFrequencies(ByRef sQueries() As String, iMinFreqForWordCounts As Integer, iMaxFreqForWordCounts As Integer, bOnlyTestConsecutiveWordPairs As Boolean, bAlsoInvertQuery As Boolean, bMinFreqIsAcrossTwoSets As Boolean, bIgnoreHashtags As Boolean, bIgnoreAts As Boolean, ByRef sMainResultsFile As String, ByRef frmForm As System.Windows.Forms.Form)

        Dim iQuery, iQuery2, iProgStep, iTotalProgSteps As Int32
        Dim sQuery As String
        Dim iQueryFrequencies(,) As Int32
        Dim iTermFrequencies() As Int32
        Dim sWord() As String
        Dim iInvertedQueryFrequencies() As Int32 = Nothing
        Dim iCombinedQueryFrequencies() As Int32 = Nothing
        Dim iSearchMatches(,) As Int32
        Dim sResultsFile(), sSavedQueries() As String
        Dim iLastQuery As Int32
        Dim iQ, iSetTermFreq As Int32
        Dim sSaveFile As String

        ' https://msdn.microsoft.com/en-us/library/a4hcs9a2(v=vs.71).aspx
        sMainResultsFile = sMainResultsFile.Replace("""", "'")
        sMainResultsFile = sMainResultsFile.Replace("<", "-")
        sMainResultsFile = sMainResultsFile.Replace(">", "-2")
        sMainResultsFile = sMainResultsFile.Replace("|", "-3")
        sMainResultsFile = sMainResultsFile.Replace("*", " ") ' Because *asterisk(s)* are sometimes used in Mozdeh to alter a node from the default 

        ' For n queries, n files are written, n are loaded, and n(n-1)/2 pairs are compared. For 3
        ' queries that is 3 + 3 + 3 = 9 steps. n(n-1) is always even, so the division is exact.
        iTotalProgSteps = 2 * (1 + UBound(sQueries)) + ((1 + UBound(sQueries)) * (UBound(sQueries)) / 2) ' last bit gives us n(n-1)/2
        ProgressBarStart(iTotalProgSteps)

        ' Vocabulary counts must be loaded before igVocabTotalWords sizes the arrays below.
        LoadSubProjectIfSpecified() ' User may have specified a subproject
        LoadVocabItemCountsIfNecessary(frmForm)

        iLastQuery = UBound(sQueries)
        ' With inversion each query is followed by its inverse, so the arrays need about twice as
        ' many slots.
        If bAlsoInvertQuery Then iLastQuery = UBound(sQueries) * 2 + 2

        Erase iCombinedQueryFrequencies
        ReDim iCombinedQueryFrequencies(igVocabTotalWords)
        Erase iInvertedQueryFrequencies
        ReDim iSearchMatches(iLastQuery, iLastQuery)
        ReDim sResultsFile(iLastQuery)
        ReDim sSavedQueries(iLastQuery)
        ' iQ starts at -1 so the first set is 0. With inversion, each query takes an even index
        ' and its inverse the next odd one.
        iQ = -1
        If bAlsoInvertQuery Then ReDim iInvertedQueryFrequencies(igVocabTotalWords)

        ' New code gets word combinations but not explicit times when word sequences occur - because that is too memory intensive
        For iQuery = 0 To UBound(sQueries)
            iQ += 1
            sQuery = sQueries(iQuery)
            Me.Text = CStr(iQuery) & "/" & UBound(sQueries) & " Calculating word freqs " & sQuery
            iProgStep += 1
            ProgressBarContinue(iProgStep)
            ' This lets the form repaint the title and progress bar while the loop runs.
            Application.DoEvents()
            sSavedQueries(iQ) = sQueries(iQuery)
            ' Later steps, including the inverse count, read this query's match count from
            ' iSearchMatches(iQ, iQ).
            CalculateWordFrequenciesForQuery(sQuery, bIgnoreHashtags, bIgnoreAts, bAlsoInvertQuery, iCombinedQueryFrequencies, iInvertedQueryFrequencies, iSearchMatches(iQ, iQ))
            If UBound(sQueries) = 1 AndAlso sQueries(iQuery).IndexOf("<") > 0 Then
                ' When there are two queries with text in angle brackets, each file is named after
                ' that text. Appending iQuery keeps the two names apart.
                sResultsFile(iQ) = s_ChopFileNameExtension(sMainResultsFile) & " - " & s_GetTextInMiddle(sQuery, "<", ">", 0) & iQuery & ".log"
            Else
                sResultsFile(iQ) = s_ChopFileNameExtension(sMainResultsFile) & " - " & sQuery.Replace("""", "'").Replace("<", "-1").Replace(">", "-2").Replace("|", "-3").Replace("*", " ") & iQuery & ".log" ' 20-May-2020 added iQuery to handle * wildcards which become blank spaces
            End If
            SaveWordFrequencies(sQuery, iCombinedQueryFrequencies, iMinFreqForWordCounts, iMaxFreqForWordCounts, iSearchMatches(iQ, iQ), igLastFeedItemIDUsed, sResultsFile(iQ))
            If bAlsoInvertQuery Then
                iQ += 1
                sSavedQueries(iQ) = "-(" & sQueries(iQuery) & ")"
                ' The inverse count is igLastFeedItemIDUsed minus this query's matches. For
                ' example, 10,000 and 1,200 gives 8,800.
                iSearchMatches(iQ, iQ) = igLastFeedItemIDUsed - iSearchMatches(iQ - 1, iQ - 1)
                sResultsFile(iQ) = s_ChopFileNameExtension(sResultsFile(iQ - 1)) & "_inverted.log"
                SaveWordFrequencies("-" & sQueries(iQuery), iInvertedQueryFrequencies, iMinFreqForWordCounts, iMaxFreqForWordCounts, iSearchMatches(iQ, iQ), igLastFeedItemIDUsed, sResultsFile(iQ))
            End If
        Next

        ' Populate 2D array iQueryFrequencies()) with frequencies of words in different combined queries. iSearchMatches() is linked to this.
        iSetTermFreq = i_CountLinesInFile(sResultsFile(0), False)
        ReDim iQueryFrequencies(iQ, iSetTermFreq)
        ReDim iTermFrequencies(iSetTermFreq)
        ReDim sWord(iSetTermFreq)
        For iQuery = 0 To iQ
            iProgStep += 1
            ProgressBarContinue(iProgStep)
            ' Only row 0 fills sWord and iTermFrequencies. The other rows add just their own
            ' counts.
            LoadWordFrequenciesForQuery(sResultsFile(iQuery), sWord, iQueryFrequencies, iTermFrequencies, iQuery)
            Try
                ' The rename happens after loading, and a failed rename is ignored. sResultsFile
                ' keeps the old names, and the single-query pair file name below is built from
                ' them.
                File.Move(sResultsFile(iQuery), s_ChopFileNameExtension(sResultsFile(iQuery)) & "1vAll.log")
            Catch ex As Exception
            End Try
        Next

        For iQuery = 0 To iQ
            For iQuery2 = iQuery + 1 To iQ
                Me.Text = CStr(iQuery) & "/" & UBound(sQueries) & " Calculating diff. in proportion test " & sQuery
                iProgStep += 1
                ProgressBarContinue(iProgStep)
                Application.DoEvents()
                ' if necessary use bOnlyTestConsecutiveWordPairs to cut down testing needs
                If bAlsoInvertQuery AndAlso iQuery2 = (iQuery + 1) AndAlso iQuery Mod 2 = 0 OrElse
                   Not bAlsoInvertQuery AndAlso (Not bOnlyTestConsecutiveWordPairs OrElse (iQuery2 - iQuery = 1)) Then ' so test corresponding 1v1 and (1)vAll; (2)v(2) and (2)vAll; etc
                    If UBound(sQueries) = 0 Then
                        sSaveFile = s_ChopFileNameExtension(sResultsFile(iQuery)) & "v other_diffp.txt"
                        ' here using sSavedQueries we get contingency matrices for 1v(all)
                    Else
                        sSaveFile = s_ChopFileNameExtension(sMainResultsFile) & " " & s_RemoveNonFileCharsFromQueryFilename(sSavedQueries(iQuery)) & "-" & s_RemoveNonFileCharsFromQueryFilename(sSavedQueries(iQuery2)) & "_diffp.txt"
                    End If
                    SaveDiffInPValues(sSavedQueries, sWord, iQueryFrequencies, iTermFrequencies, iQuery, iQuery2, iSetTermFreq, iMinFreqForWordCounts, bMinFreqIsAcrossTwoSets, iSearchMatches, sSaveFile)
                End If
            Next
        Next

        ProgressBarStop()
    End Sub

    ''' <summary>
    ''' This maps characters Windows forbids in file names to other text. It also shortens the "a@"
    ''' and "h#" prefixes to "@" and "#".
    ''' </summary>
    Private Function s_RemoveNonFileCharsFromQueryFilename(ByRef sQueryFile As String) As String
        Return sQueryFile.Replace("""", "'").Replace("<", "-1").Replace(">", "-2").Replace("|", "-3").Replace("*", " ").Replace("a@", "@").Replace("h#", "#")

    End Function

    ''' <summary>
    ''' This passes 1 as both sample sizes, so the z value reflects the proportions alone. A term
    ''' that throws keeps its earlier value.
    ''' </summary>
    Private Sub CalculateDifferenceInProportionValues(ByRef iQueryFrequencies(,) As Int32, ByRef iSearchMatches(,) As Int32, iWord1 As Int32, iWord2 As Int32, iMaxTerms As Int32, ByRef fDiffInPropZ() As Double)

        Dim iTerm As Int32
        Dim fProp1, fProp2 As Double

        For iTerm = 1 To iMaxTerms
            Try
                fProp1 = iQueryFrequencies(iWord1, iTerm) / iSearchMatches(iWord1, iWord1)
                fProp2 = iQueryFrequencies(iWord2, iTerm) / iSearchMatches(iWord2, iWord2)
                fDiffInPropZ(iTerm) = Stats.f_DifferencesInProportionsZ(fProp1, 1, fProp2, 1)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Each term gets a 2x2 table: both queries, query 1 only, query 2 only, and neither. For
    ''' example, total 100, both 10, query 1 30 and query 2 25 gives 10, 20, 15 and 55.
    ''' </summary>
    Private Sub CalculateChiSquareValues(ByRef iQueryFrequencies(,) As Int32, ByRef iTermFrequencies() As Int32, iWord1 As Int32, iWord2 As Int32, ByRef iCombinedQueryFrequencies() As Int32, iMaxTerms As Int32, ByRef fChiSq() As Double)

        ' Calculate chi-square values for two queries to test the extent to which searches for one affect searches for the other
        Dim iNeitherQuery0, iQ1Query0NotQ2, iQ2Query0NotQ1, iQ1Q2Query0 As Int32
        Dim iTerm As Int32

        For iTerm = 1 To iMaxTerms
            iQ1Q2Query0 = iCombinedQueryFrequencies(iTerm) ' the number of searches that matched both Query 1 and Query 2
            iQ1Query0NotQ2 = iQueryFrequencies(iWord1, iTerm) - iQ1Q2Query0 ' the number of searches that matched Query 1 but not Query 2
            iQ2Query0NotQ1 = iQueryFrequencies(iWord2, iTerm) - iQ1Q2Query0 ' the number of searches that matched Query 2 but not Query 1
            iNeitherQuery0 = iTermFrequencies(iTerm) - iQ1Q2Query0 - iQ1Query0NotQ2 - iQ2Query0NotQ1
            fChiSq(iTerm) = f_ChiSq(iQ1Q2Query0, iQ1Query0NotQ2, iQ2Query0NotQ1, iNeitherQuery0, False, chkUseYatesCorrectionForChisquared.Checked)
        Next

    End Sub

    Private Sub SaveDiffInPValues(ByRef sSets() As String, ByRef sWord() As String, ByRef iQueryFrequencies(,) As Int32, ByRef iTermFrequencies() As Int32, iSet1 As Int32, iSet2 As Int32, iMaxTerms As Int32, iMinFreq As Int32, bMinFreqIsAcrossTwoSets As Boolean, ByRef iSearchMatches(,) As Int32, ByRef sSaveFile As String)

        Dim iWordTermOriginalNumber(), iMaxTestsPossibleToGetSig, iActualTestCount As Int32
        Dim fWord1Freq(), fWord2Freq(), fDiffInP(), fChiSq() As Double
        Dim sw As StreamWriter
        Dim iTerm As Int32
        Dim f1, f2, f3, f4 As Double

        ' This returns before the file is created, so no output file exists when there are no
        ' terms.
        If iMaxTerms < 1 Then Return ' e.g. if one pair of tweets pla stops all others being top tweets then there may be no tweets for the other side

        ' https://stackoverflow.com/questions/4916401/print-word-doc-from-vb-net
        ' IO.Directory.Exists(strPath) works fine to check for folder existence.
        ' http://www.dotnetperls.com/writer
Retry:
        ' The save dialog repeats until a file opens, and cancelling it returns without writing.
        ' sSaveFile is ByRef, so the caller sees the chosen name.
        Try
            sw = New StreamWriter(sSaveFile)
        Catch ex As Exception
            MsgBox("Could not create file " & sSaveFile & vbCrLf & "Please enter another filename" & vbCrLf & ex.Message)
            sfdSaveFile.Title = "Enter a new filename"
            If Not sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Exit Sub
            sSaveFile = sfdSaveFile.FileName
            GoTo Retry
        End Try

        ReDim fWord1Freq(iMaxTerms)
        ReDim fWord2Freq(iMaxTerms)
        ReDim fDiffInP(iMaxTerms)
        ReDim fChiSq(iMaxTerms)
        ReDim iWordTermOriginalNumber(iMaxTerms)
        ' If either set has no matches, the file is left empty with no header.
        If iSearchMatches(iSet1, iSet1) > 0 And iSearchMatches(iSet2, iSet2) > 0 Then

            For iTerm = 1 To iMaxTerms
                Try
                    iWordTermOriginalNumber(iTerm) = iTerm
                    fWord1Freq(iTerm) = iQueryFrequencies(iSet1, iTerm) / iSearchMatches(iSet1, iSet1)
                    fWord2Freq(iTerm) = iQueryFrequencies(iSet2, iTerm) / iSearchMatches(iSet2, iSet2)
                    ' Here the z test uses the real match counts, unlike
                    ' CalculateDifferenceInProportionValues, which passes 1.
                    fDiffInP(iTerm) = Stats.f_DifferencesInProportionsZ(fWord1Freq(iTerm), iSearchMatches(iSet1, iSet1), fWord2Freq(iTerm), iSearchMatches(iSet2, iSet2))
                    ' This builds a 2x2 table of posts with and without the term in each set. For
                    ' example, set 1 with 200 matches and the term in 20 gives f1 = 20, f2 = 180
                    ' and proportion 0.1.
                    f1 = iQueryFrequencies(iSet1, iTerm)
                    f2 = iSearchMatches(iSet1, iSet1) - f1
                    f3 = iQueryFrequencies(iSet2, iTerm)
                    f4 = iSearchMatches(iSet2, iSet2) - f3
                    fChiSq(iTerm) = f_ChiSq(f1, f2, f3, f4, False, chkUseYatesCorrectionForChisquared.Checked)
                Catch ex As Exception
                End Try
                ' Terms absent from both sets get chi-square 0, so they sort to the end rather
                ' than keeping whatever the calculation gave.
                If fWord1Freq(iTerm) = 0 AndAlso fWord2Freq(iTerm) = 0 Then
                    fChiSq(iTerm) = 0
                End If
            Next

            ' Rows are written in the order iWordTermOriginalNumber has after this sort. Every
            ' per-term value is then looked up through the original term number.
            Sort.QuickSortDoubleViaIndexDescending(fChiSq, iWordTermOriginalNumber, 1, iMaxTerms)
            iMaxTestsPossibleToGetSig = i_MaxWordFreqTestsThatCouldHavePositiveChisquareOutcome(iSearchMatches(iSet1, iSet1), iSearchMatches(iSet2, iSet2))
            If bMinFreqIsAcrossTwoSets Then
                Dim iIgnoreInAdjustment As Int32
                For iTerm = 1 To iMaxTerms
                    If iQueryFrequencies(iSet1, iTerm) + iQueryFrequencies(iSet2, iTerm) >= iMinFreq Then iIgnoreInAdjustment += 1
                Next
                ' The test count is the smaller of two values: the vocabulary-based cutoff and the
                ' number of terms reaching iMinFreq across both sets.
                If iIgnoreInAdjustment < iMaxTestsPossibleToGetSig Then iMaxTestsPossibleToGetSig = iIgnoreInAdjustment
                sw.WriteLine("Term [" & sSaveFile.Substring(sSaveFile.LastIndexOf("\") + 1) & "]" & vbTab & "Term freq." & vbTab & sSets(iSet1) & " [" & iSearchMatches(iSet1, iSet1) & " total matches]" & vbTab & sSets(iSet1) & "_prop" & vbTab & sSets(iSet2) & " [" & iSearchMatches(iSet2, iSet2) & " total matches]" & vbTab & sSets(iSet2) & "_prop" & vbTab & sSets(iSet1) & "_prop - " & sSets(iSet2) & "_prop" & vbTab & "DiffInP z for " & sSets(iSet1) & " - " & sSets(iSet2) & vbTab & "ChiqSq" & vbTab & "Sig (Benjamini-Hochberg significance for " & iMaxTestsPossibleToGetSig & " tests, ignoring terms too rare to be significant)")
                For iTerm = 1 To iMaxTerms
                    If iQueryFrequencies(iSet1, iWordTermOriginalNumber(iTerm)) + iQueryFrequencies(iSet2, iWordTermOriginalNumber(iTerm)) >= iMinFreq Then
                        ' iActualTestCount gives each written row its rank for Benjamini-Hochberg.
                        ' A row must therefore be filtered out before it is counted, and rows must
                        ' be written from highest chi-square down.
                        iActualTestCount += 1
                        sw.WriteLine(s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(sWord(iWordTermOriginalNumber(iTerm))) & vbTab & iTermFrequencies(iWordTermOriginalNumber(iTerm)) & vbTab & iQueryFrequencies(iSet1, iWordTermOriginalNumber(iTerm)) & vbTab & Format(fWord1Freq(iWordTermOriginalNumber(iTerm)), "0.000,000") & vbTab & iQueryFrequencies(iSet2, iWordTermOriginalNumber(iTerm)) & vbTab & Format(fWord2Freq(iWordTermOriginalNumber(iTerm)), "0.000,000") & vbTab & Format(fWord1Freq(iWordTermOriginalNumber(iTerm)) - fWord2Freq(iWordTermOriginalNumber(iTerm)), "0.000,000") & vbTab & Format(fDiffInP(iWordTermOriginalNumber(iTerm)), "0.0") & vbTab & Format(fChiSq(iWordTermOriginalNumber(iTerm)), "0.0") & vbTab & Stats.s_ChiSquareSignificanceStarsBenjaminiHochberg(fChiSq(iWordTermOriginalNumber(iTerm)), 1, iMaxTestsPossibleToGetSig, iActualTestCount))
                    End If
                Next
            Else
                sw.WriteLine("Term [" & sSaveFile.Substring(sSaveFile.LastIndexOf("\") + 1) & "]" & vbTab & "Term freq." & vbTab & sSets(iSet1) & " [" & iSearchMatches(iSet1, iSet1) & " total matches]" & vbTab & sSets(iSet1) & "_prop" & vbTab & sSets(iSet2) & " [" & iSearchMatches(iSet2, iSet2) & " total matches]" & vbTab & sSets(iSet2) & "_prop" & vbTab & sSets(iSet1) & "_prop - " & sSets(iSet2) & "_prop" & vbTab & "DiffInP z for " & sSets(iSet1) & " - " & sSets(iSet2) & vbTab & "ChiqSq" & vbTab & "Sig (Benjamini-Hochberg significance for " & iMaxTestsPossibleToGetSig & " tests, ignoring terms too rare to be significant)")
                For iTerm = 1 To iMaxTerms
                    ' This branch applies no minimum frequency. Only terms absent from both sets
                    ' are dropped.
                    If fWord1Freq(iWordTermOriginalNumber(iTerm)) > 0 OrElse fWord2Freq(iWordTermOriginalNumber(iTerm)) > 0 Then ' now only ignore terms with 0 freq in both sets
                        iActualTestCount += 1
                        sw.WriteLine(s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(sWord(iWordTermOriginalNumber(iTerm))) & vbTab & iTermFrequencies(iWordTermOriginalNumber(iTerm)) & vbTab & iQueryFrequencies(iSet1, iWordTermOriginalNumber(iTerm)) & vbTab & Format(fWord1Freq(iWordTermOriginalNumber(iTerm)), "0.000,000") & vbTab & iQueryFrequencies(iSet2, iWordTermOriginalNumber(iTerm)) & vbTab & Format(fWord2Freq(iWordTermOriginalNumber(iTerm)), "0.000,000") & vbTab & Format(fWord1Freq(iWordTermOriginalNumber(iTerm)) - fWord2Freq(iWordTermOriginalNumber(iTerm)), "0.000,000") & vbTab & Format(fDiffInP(iWordTermOriginalNumber(iTerm)), "0.0") & vbTab & Format(fChiSq(iWordTermOriginalNumber(iTerm)), "0.0") & vbTab & Stats.s_ChiSquareSignificanceStarsBenjaminiHochberg(fChiSq(iWordTermOriginalNumber(iTerm)), 1, iMaxTestsPossibleToGetSig, iActualTestCount))
                    End If
                Next
            End If
        End If
        sw.Close()
    End Sub

    Public Function i_MaxWordFreqTestsThatCouldHavePositiveChisquareOutcome(iSample1Total As Int32, iSample2Total As Int32) As Int32
        ' given the difference in N (e.g. 100 v 10,000 = 2 orders of magnitude) we calculate results a sig chisquare reateach our significance threshold of chisq = 3.84 (p = 0.05 at df = 1)
        ' Answerf e.g. first matters with freq 9 or higher are candidates for a sig result, but only if the N is even higher, the lower ones such as freq 7 or higher also are. So looking at statistical significance may help decide how much of the corpus is worth being labelled (semantically tagged).

        Dim iTestFreq As Int32

        ' With an empty sample nothing can be excluded, so every vocabulary word counts as a test.
        If iSample1Total <= 0 OrElse iSample2Total <= 0 Then Return igVocabTotalWords
        ' Swapping puts the smaller sample first, so the test term is placed in the smaller
        ' sample.
        If iSample1Total > iSample2Total Then
            Dim iTemp As Int32
            iTemp = iSample1Total
            iSample1Total = iSample2Total
            iSample2Total = iTemp
        End If

        ' The cutoff is the first frequency at which a term found only in the smaller sample
        ' reaches chi-square 3.84 (p = 0.05, df = 1). If no frequency up to 1000 does, the loop
        ' ends with iTestFreq = 1001.
        For iTestFreq = 1 To 1000 ' can't think of a reason for having more than 1000.
            If f_ChiSq(iTestFreq, iSample1Total - iTestFreq, 0, iSample2Total, False, chkUseYatesCorrectionForChisquared.Checked) >= 3.84 Then Exit For
        Next
        ' This above approach will give the right answers but will give many false positives - MUCH faster and more accurate to work out given the calcs required for cutoff above, how many words in the vocab have that freq or higher.
        Return i_CountWordsWithSpecifiedFrequencyOrHigher(iTestFreq) ' should return the total num of words IN THE VOCABULARY (not total num of words alive in the database) with an total freq of the minimum required to see significance
    End Function

    ''' <summary>
    ''' Counts for frequencies 1 to 5 are worked out on each call, from the vocabulary
    ''' loaded at that time.
    ''' </summary>
    Public Function i_CountWordsWithSpecifiedFrequencyOrHigher(iMinFrequency As Int32) As Int32

        Dim iFreqCount(5) As Int32
        Dim iCount As Int32 = 0
        Dim i As Int32

        If iMinFrequency < 1 Then iMinFrequency = 1              ' essentially meaningless option of 0 or less gives everything
        ' here we count the words with freq 1, 2, 3, etc as quickly as we can and store them
        iFreqCount(1) = igVocabTotalWords
        For i = 1 To igVocabTotalWords
            Select Case igVocabCount(i)
                Case 2
                    iFreqCount(2) += 1
                Case 3
                    iFreqCount(3) += 1
                    iFreqCount(2) += 1
                Case 4
                    iFreqCount(4) += 1
                    iFreqCount(3) += 1
                    iFreqCount(2) += 1
                Case Is >= 5
                    iFreqCount(5) += 1
                    iFreqCount(4) += 1
                    iFreqCount(3) += 1
                    iFreqCount(2) += 1
            End Select
        Next

        If iMinFrequency < 6 Then
            Return iFreqCount(iMinFrequency)
        End If
        ' For higher frequencies to represent the total corpus (the words saved into the vocab of Mozdeh) we must first load in the freqs so that isn't in this function.
        For i = 1 To igVocabTotalWords
            If igVocabCount(i) >= iMinFrequency Then
                iCount += 1
            End If
        Next
        Return iCount
    End Function

    ''' <summary>
    ''' iSearchMatches(iWord1, iWord2) holds the matches for both queries together. When it is 0,
    ''' the combined proportion keeps its value from the previous term. The header is written even
    ''' when either set has no matches.
    ''' </summary>
    Private Sub SaveChiSquareValues(ByRef sWords() As String, ByRef sWord() As String, ByRef iQueryFrequencies(,) As Int32, ByRef iTermFrequencies() As Int32, iWord1 As Int32, iWord2 As Int32, ByRef iCombinedQueryFrequencies() As Int32, iMaxTerms As Int32, ByRef fChiSq() As Double, ByRef iSearchMatches(,) As Int32, ByRef sSaveFile As String)

        Dim iTerm As Int32
        Dim fWord1Freq, fWord2Freq, fWord1andWord2Freq As Double
        Dim sw As StreamWriter

        ' https://stackoverflow.com/questions/4916401/print-word-doc-from-vb-net
        ' IO.Directory.Exists(strPath) works fine to check for folder existence.
        ' http://www.dotnetperls.com/writer
        sw = New StreamWriter(sSaveFile)
        sw.WriteLine("Term [" & sSaveFile.Substring(sSaveFile.LastIndexOf("\") + 1) & "]" & vbTab & "Term freq." & vbTab & sWords(iWord1) & " [" & iSearchMatches(iWord1, iWord1) & " total matches]" & vbTab & sWords(iWord1) & "_prop" & vbTab & sWords(iWord2) & " [" & iSearchMatches(iWord2, iWord2) & " total matches]" & vbTab & sWords(iWord2) & "_prop" & vbTab & sWords(iWord1) & " AND " & sWords(iWord2) & vbTab & sWords(iWord1) & " AND " & sWords(iWord2) & "_prop" & vbTab & "Chisq [" & iSearchMatches(iWord1, iWord2) & " total matches]" & vbTab & sWords(iWord1) & "_prop - " & sWords(iWord2) & "_prop")
        If iSearchMatches(iWord1, iWord1) > 0 And iSearchMatches(iWord2, iWord2) > 0 Then
            For iTerm = 1 To iMaxTerms
                fWord1Freq = iQueryFrequencies(iWord1, iTerm) / iSearchMatches(iWord1, iWord1)
                fWord2Freq = iQueryFrequencies(iWord2, iTerm) / iSearchMatches(iWord2, iWord2)
                If iSearchMatches(iWord1, iWord2) > 0 Then fWord1andWord2Freq = iCombinedQueryFrequencies(iTerm) / iSearchMatches(iWord1, iWord2)
                sw.WriteLine(sWord(iTerm) & vbTab & iTermFrequencies(iTerm) & vbTab & iQueryFrequencies(iWord1, iTerm) & vbTab & Format(fWord1Freq, "0.000,000") & vbTab & iQueryFrequencies(iWord2, iTerm) & vbTab & Format(fWord2Freq, "0.000,000") & vbTab & iCombinedQueryFrequencies(iTerm) & vbTab & Format(fWord1andWord2Freq, "0.000,000") & vbTab & Format(fChiSq(iTerm), "0.0") & vbTab & Format(fWord1Freq - fWord2Freq, "0.000,000"))
            Next
        End If
        sw.Close()

    End Sub

    Private Sub LoadWordFrequenciesForQuery(ByRef sFileName As String, ByRef sWord() As String, ByRef iQueryFrequencies(,) As Int32, ByRef iTermFrequencies() As Int32, iRow As Int32)

        Dim sRead As String
        Dim sr As StreamReader
        Dim sLine() As String
        Dim iTerm As Int32

        Try
            ' An unreadable file leaves this query's counts at zero after the message.
            sr = New StreamReader(sFileName)
        Catch ex As Exception
            MsgBox("Cannot read file " & sFileName & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Please try again with a shorter base filename.")
            Exit Sub
        End Try

        ' This first read discards the header, so the loop starts with the first data row.
        sRead = sr.ReadLine()
        sRead = sr.ReadLine() ' ignore the header line
        Do While Not sRead Is Nothing
            If sRead <> "" Then
                ' Column 0 is the term, column 1 this query's count and column 3 the total term
                ' frequency. Val turns a non-numeric field into 0. Blank lines don't use a term
                ' slot.
                sLine = sRead.Split(vbTab)
                iTerm += 1
                If iRow = 0 Then
                    sWord(iTerm) = sLine(0)
                    iTermFrequencies(iTerm) = Val(sLine(3))
                End If
                iQueryFrequencies(iRow, iTerm) = Val(sLine(1))
            End If
            sRead = sr.ReadLine()
        Loop
        sr.Close()

    End Sub

    Private Sub LoadWordFrequenciesForCombinedQuery(ByRef sFileName As String, ByRef iQueryFrequencies() As Int32)
        Dim sRead As String
        Dim sr As StreamReader
        Dim sLine() As String
        Dim iTerm As Int32

        ' Unlike LoadWordFrequenciesForQuery, a failure to open the file here is not caught.
        sr = New StreamReader(sFileName)
        sRead = sr.ReadLine()
        sRead = sr.ReadLine() ' ignore the header line
        Do While Not sRead Is Nothing
            If sRead <> "" Then
                sLine = sRead.Split(vbTab)
                iTerm += 1
                iQueryFrequencies(iTerm) = Val(sLine(1))
            End If
            sRead = sr.ReadLine()
        Loop
        sr.Close()

    End Sub

End Class
