''' <summary>
''' Windows form that writes tab-separated sentiment reports from shared vocabulary, item and feed
''' arrays, and reruns sentiment classification for the active project. Each button handler asks for
''' an output file or folder, shows a wait cursor and calls a worker routine, which pumps
''' Application.DoEvents so the title bar can show progress. The word and feed reports average the
''' per-item strengths in igItemPosEmo and igItemNegEmo, and also give a second average over only
''' the items scoring above 1. The emotion-split report reads daily counts for strengths 1 to 5 from
''' each matching text file, splits the days three ways around the busiest day, and writes strength
''' proportions and weighted means for each pair of subsets. The two classification handlers move
''' any existing sentiment.txt to a numbered backup, run the classifier, reload the strengths and
''' append a line to the project's about.txt.
''' </summary>
Public Class frmSentimentAnalysis

    Private Sub cmdListAverageEmotionStrengthsOfWords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdListAverageEmotionStrengthsOfWords.Click

        sfdSaveFile.Title = "Enter a file name for the results"
        sfdSaveFile.FileName = sgReportsFolder & "\word emo frequency.txt"
        ' Both a cancelled dialog and an empty name leave without creating a file.
        If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If sfdSaveFile.FileName = "" Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        ' Lets the wait cursor repaint before the long, blocking report run starts.
        Application.DoEvents()
        ' Val turns blank or non-numeric text into 0, so an empty maximum box lists only words
        ' whose count is 0, and the Double result is narrowed to the Integer parameters.
        ListAverageSentimentStrengthsOfWords(Val(txtMinWordFreq.Text), Val(txtMaxWordFreq.Text), sfdSaveFile.FileName)

        Me.Text = "Finished"
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Writes one row per vocabulary word whose igVocabCount lies in the inclusive range
    ''' [iMinWordFreq, iMaxWordFreq]. Each row gives the plain average strength over every matching
    ''' item and the average over subjective items only, meaning items with a positive or negative
    ''' strength above 1.
    ''' </summary>
    Public Sub ListAverageSentimentStrengthsOfWords(ByVal iMinWordFreq As Integer, ByVal iMaxWordFreq As Integer, ByVal sOutputFile As String)
        Dim swOut As New System.IO.StreamWriter(sOutputFile)
        Dim i, j As Integer

        Dim iMaxDiscusseditems As Integer = 100000
        ' Declares 100001 slots, indexes 0 to 100000; the loop below reads from index 1.
        Dim iItemList(iMaxDiscusseditems) As Integer
        Dim iDiscusseditemsInSubprojectCount As Integer
        Dim iCountOfPositiveItems As Integer
        Dim iCountOfSubjectivePositiveItems, iCountOfSubjectiveNegativeItems As Integer

        swOut.Write("Word" & vbTab & "VocabCount" & vbTab & "TotalMatching" & vbTab & "SubjectiveCount" & vbTab & "Av Pos" & vbTab & "Av Neg" & vbTab)
        swOut.WriteLine("Av Pos Subj" & vbTab & "Av Neg Subj")

        For i = 1 To igVocabTotalWords
            If igVocabCount(i) >= iMinWordFreq And igVocabCount(i) <= iMaxWordFreq Then
                iCountOfSubjectivePositiveItems = 0
                iCountOfPositiveItems = 0
                iCountOfSubjectiveNegativeItems = 0

                iDiscusseditemsInSubprojectCount = 0

                ' The loop below reads item IDs from iItemList(1) up to the count that this call
                ' leaves in iDiscusseditemsInSubprojectCount, which is reset to 0 just before the
                ' call.
                GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(i, iItemList, iDiscusseditemsInSubprojectCount, iMaxDiscusseditems, 0)
                For j = 1 To iDiscusseditemsInSubprojectCount
                    'If a message contains some emotive content that is not simply neutral, then use it in the average, else skip it
                    If igItemPosEmo(iItemList(j)) > 1 OrElse igItemNegEmo(iItemList(j)) > 1 Then
                        iCountOfSubjectivePositiveItems += 1
                        iCountOfPositiveItems += igItemPosEmo(iItemList(j))
                        iCountOfSubjectiveNegativeItems += igItemNegEmo(iItemList(j))
                    Else
                        ' A neutral item adds exactly 1 to both sums, whatever its stored scores,
                        ' so the subjective averages can later remove each neutral item by
                        ' subtracting 1 per item.
                        iCountOfPositiveItems += 1
                        iCountOfSubjectiveNegativeItems += 1
                    End If
                Next j

                ' Columns are word, vocabulary count, matching items, subjective items, then the
                ' plain positive and negative averages. Example: four items, two neutral, and two
                ' subjective scoring pos 3 and 1, neg 1 and 4, give a positive sum of 6 and a
                ' negative sum of 7, so Av Pos is 1.500 and Av Neg is 1.750.
                swOut.Write(sgVocab(i) & vbTab & igVocabCount(i) & vbTab & iDiscusseditemsInSubprojectCount & vbTab & iCountOfSubjectivePositiveItems & vbTab & Format(CDbl(iCountOfPositiveItems) / CDbl(iDiscusseditemsInSubprojectCount), "0.000") & vbTab & Format(CDbl(iCountOfSubjectiveNegativeItems) / CDbl(iDiscusseditemsInSubprojectCount), "0.000") & vbTab)
                If iCountOfSubjectivePositiveItems > 0 Then
                    ' Subtracting (total − subjective) strips the 1 that each neutral item added.
                    ' In the example, (6 − 4 + 2) / 2 = 2.000 and (7 − 4 + 2) / 2 = 2.500, which
                    ' are the means of 3, 1 and of 1, 4.
                    swOut.WriteLine(Format(CDbl(iCountOfPositiveItems - iDiscusseditemsInSubprojectCount + iCountOfSubjectivePositiveItems) / CDbl(iCountOfSubjectivePositiveItems), "0.000") & vbTab & Format(CDbl(iCountOfSubjectiveNegativeItems - iDiscusseditemsInSubprojectCount + iCountOfSubjectivePositiveItems) / CDbl(iCountOfSubjectivePositiveItems), "0.000"))
                Else
                    ' With no subjective items, every item counted as 1, so 1 is written for both
                    ' subjective averages.
                    swOut.WriteLine("1" & vbTab & "1")
                End If
                ' This check sits inside the frequency filter, so the title only updates when a
                ' word whose index is a multiple of 1000 also passes the filter.
                If i Mod 1000 = 0 Then
                    Me.Text = i & "/" & igVocabTotalWords
                    Application.DoEvents()
                End If
            End If
        Next i

        swOut.Close()

    End Sub

    Private Sub cmdFindSentimentSpikes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindSentimentSpikes.Click

        sfdSaveFile.Title = "Enter a file name for the results"
        sfdSaveFile.FileName = sgReportsFolder & "\emo spikes.txt"
        If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If sfdSaveFile.FileName = "" Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        FindSentimentSpikes(Val(txtMinWordFreq.Text), Val(txtMaxWordFreq.Text), Val(txtNumberOfSpikes.Text), sfdSaveFile.FileName)

        Me.Text = "Finished"
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds the same per-word table as ListAverageSentimentStrengthsOfWords, with the same
    ''' header, filter, subjective rule and averages.
    ''' </summary>
    Public Sub FindSentimentSpikes(ByVal iMinWordFreq As Integer, ByVal iMaxWordFreq As Integer, ByVal iNumberOfSpikes As Integer, ByVal sOutputFile As String)
        Dim swOut As New System.IO.StreamWriter(sOutputFile)
        Dim i, j As Integer

        Dim iMaxDiscusseditems As Integer = 100000
        Dim iItemList(iMaxDiscusseditems) As Integer
        Dim iDiscusseditemsInSubprojectCount As Integer
        Dim iCountOfPositiveItems As Integer
        Dim iCountOfSubjectivePositiveItems, iCountOfSubjectiveNegativeItems As Integer

        swOut.Write("Word" & vbTab & "VocabCount" & vbTab & "TotalMatching" & vbTab & "SubjectiveCount" & vbTab & "Av Pos" & vbTab & "Av Neg" & vbTab)
        swOut.WriteLine("Av Pos Subj" & vbTab & "Av Neg Subj")

        For i = 1 To igVocabTotalWords
            If igVocabCount(i) >= iMinWordFreq And igVocabCount(i) <= iMaxWordFreq Then
                iCountOfSubjectivePositiveItems = 0
                iCountOfPositiveItems = 0
                iCountOfSubjectiveNegativeItems = 0

                iDiscusseditemsInSubprojectCount = 0

                GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(i, iItemList, iDiscusseditemsInSubprojectCount, iMaxDiscusseditems, 0)
                For j = 1 To iDiscusseditemsInSubprojectCount
                    'If a message contains some emotive content that is not simply neutral, then use it in the average, else skip it
                    If igItemPosEmo(iItemList(j)) > 1 OrElse igItemNegEmo(iItemList(j)) > 1 Then
                        iCountOfSubjectivePositiveItems += 1
                        iCountOfPositiveItems += igItemPosEmo(iItemList(j))
                        iCountOfSubjectiveNegativeItems += igItemNegEmo(iItemList(j))
                    Else
                        ' As in the word list, each neutral item adds 1 to both sums so the
                        ' subjective averages can subtract it out again.
                        iCountOfPositiveItems += 1
                        iCountOfSubjectiveNegativeItems += 1
                    End If
                Next j

                swOut.Write(sgVocab(i) & vbTab & igVocabCount(i) & vbTab & iDiscusseditemsInSubprojectCount & vbTab & iCountOfSubjectivePositiveItems & vbTab & Format(CDbl(iCountOfPositiveItems) / CDbl(iDiscusseditemsInSubprojectCount), "0.000") & vbTab & Format(CDbl(iCountOfSubjectiveNegativeItems) / CDbl(iDiscusseditemsInSubprojectCount), "0.000") & vbTab)
                If iCountOfSubjectivePositiveItems > 0 Then
                    ' The same neutral-item removal as the word list: (sum − total + subjective) /
                    ' subjective.
                    swOut.WriteLine(Format(CDbl(iCountOfPositiveItems - iDiscusseditemsInSubprojectCount + iCountOfSubjectivePositiveItems) / CDbl(iCountOfSubjectivePositiveItems), "0.000") & vbTab & Format(CDbl(iCountOfSubjectiveNegativeItems - iDiscusseditemsInSubprojectCount + iCountOfSubjectivePositiveItems) / CDbl(iCountOfSubjectivePositiveItems), "0.000"))
                Else
                    swOut.WriteLine("1" & vbTab & "1")
                End If
                If i Mod 1000 = 0 Then
                    Me.Text = i & "/" & igVocabTotalWords
                    Application.DoEvents()
                End If
            End If
        Next i

        swOut.Close()




    End Sub

    Private Sub cmdCheckEmoChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckEmoChanges.Click
        mdiMain.DefInstance.fbdFolder.Description = "Select folder of emo split files"
        mdiMain.DefInstance.fbdFolder.SelectedPath = "d:\papers\0 unfinished\JASIST emotion spikes and topics\spinn3r spikes data and pics"
        If mdiMain.DefInstance.fbdFolder.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If mdiMain.DefInstance.fbdFolder.SelectedPath = "" Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        ' The name-part box narrows which .txt files in the chosen folder are read; when it is
        ' empty, the pattern matches every .txt file.
        GetChangesAroundSpikesSummaryStatisticsForEmoSplitSentiStrengthTimeSeriesFiles(mdiMain.DefInstance.fbdFolder.SelectedPath, txtFileNamePart.Text)

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Every matching file adds one or two rows to emosplit-posResults.txt or
    ''' emosplit-negResults.txt in the same folder. Both overwrite prompts run before either writer
    ''' opens, so cancelling either one leaves both existing files untouched.
    ''' </summary>
    Private Sub GetChangesAroundSpikesSummaryStatisticsForEmoSplitSentiStrengthTimeSeriesFiles(ByVal sDataPath As String, ByVal sFileNamePart As String)
        Dim sFiles() As String = System.IO.Directory.GetFiles(sDataPath, "*" & sFileNamePart & "*.txt")
        Dim sFile As String

        Dim sPosOutputFile As String = sDataPath & "\emosplit-posResults.txt"
        Dim swResultsPos As System.IO.StreamWriter
        Dim swResultsNeg As System.IO.StreamWriter


        If System.IO.File.Exists(sPosOutputFile) Then
            If MsgBox(sPosOutputFile & " exists already. Do you wish to overwrite?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                MsgBox("Giving up")
                Exit Sub
            End If
        End If
        Dim sNegOutputFile As String = sDataPath & "\emosplit-negResults.txt"
        If System.IO.File.Exists(sNegOutputFile) Then
            If MsgBox(sNegOutputFile & " exists already. Do you wish to overwrite?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                MsgBox("Giving up")
                Exit Sub
            End If
        End If
        swResultsPos = New System.IO.StreamWriter(sPosOutputFile)
        WriteEmoSplitHeader(swResultsPos)
        swResultsNeg = New System.IO.StreamWriter(sNegOutputFile)
        WriteEmoSplitHeader(swResultsNeg)
        ' Rows reach the two results files in the order Directory.GetFiles returns the file names.
        For Each sFile In sFiles
            CalculateEmoSplitChanges(sFile, swResultsPos, swResultsNeg)
        Next sFile
        swResultsNeg.Close()
        swResultsPos.Close()

    End Sub
    ''' <summary>
    ''' Routes one time-series file to the positive or negative results according to its path. A
    ''' file that is neither kind is read twice from one reader: its first block, up to a blank
    ''' line, goes to the positive results and the block after it goes to the negative results.
    ''' </summary>
    Private Sub CalculateEmoSplitChanges(ByRef sEmoSplitFile As String, ByRef swResultsPos As System.IO.StreamWriter, ByRef swResultsNeg As System.IO.StreamWriter)
        Dim srFile As System.IO.StreamReader


        srFile = New System.IO.StreamReader(sEmoSplitFile)
        ' Keeps only the file name. Example: "anger - pos.txt" becomes "anger" once the text from
        ' " - " onward is cut; a name without " - " keeps its extension.
        Dim sLabel As String = sEmoSplitFile.Substring(sEmoSplitFile.LastIndexOfAny({"\"c, "/"c}) + 1)
        If sLabel.IndexOf(" - ") > 0 Then
            sLabel = sLabel.Substring(0, sLabel.IndexOf(" - "))
            sLabel = sLabel.Trim()
        End If
        ' The match is case-sensitive and checks the whole path, so "pos.txt" anywhere after the
        ' first character selects the positive results.
        If sEmoSplitFile.IndexOf("pos.txt") > 0 Then
            CalculateEmoSplitChangesPosOrNeg(srFile, swResultsPos, sLabel)
        ElseIf sEmoSplitFile.IndexOf("neg.txt") > 0 Then
            CalculateEmoSplitChangesPosOrNeg(srFile, swResultsNeg, sLabel)
        Else
            CalculateEmoSplitChangesPosOrNeg(srFile, swResultsPos, sLabel & " pos")
            ' This second call continues from wherever the first one stopped reading; if the first
            ' reached the end of the file, it finds no days and writes a row of zeros.
            CalculateEmoSplitChangesPosOrNeg(srFile, swResultsNeg, sLabel & " neg")
        End If

        srFile.Close()


    End Sub

    ''' <summary>
    ''' Writes 37 tab-separated headings: File, then six groups of five strength proportions plus a
    ''' weighted average. The group order Low, High, Before, After, BeforePeak, Peak must match the
    ''' order of the three split-and-write calls in CalculateEmoSplitChangesPosOrNeg.
    ''' </summary>
    Private Sub WriteEmoSplitHeader(ByRef swResults As System.IO.StreamWriter)
        Dim i As Integer

        swResults.Write("File")
        For i = 1 To 5
            swResults.Write(vbTab & "Low" & i)
        Next i
        swResults.Write(vbTab & "Low Wght Av")
        For i = 1 To 5
            swResults.Write(vbTab & "High" & i)
        Next i
        swResults.Write(vbTab & "High Wght Av")
        For i = 1 To 5
            swResults.Write(vbTab & "Before" & i)
        Next i
        swResults.Write(vbTab & "Before Wght Av")
        For i = 1 To 5
            swResults.Write(vbTab & "After" & i)
        Next i
        swResults.Write(vbTab & "After Wght Av")
        For i = 1 To 5
            swResults.Write(vbTab & "BeforePeak" & i)
        Next i
        swResults.Write(vbTab & "BeforePeak Wght Av")
        For i = 1 To 5
            swResults.Write(vbTab & "Peak" & i)
        Next i
        swResults.Write(vbTab & "Peak Wght Av")

        swResults.WriteLine()

    End Sub
    ''' <summary>
    ''' Reads day rows until a blank line or the end of the stream, then writes one results row: the
    ''' label followed by three subset pairs. The arrays hold days 1 to 10000, with strengths 1 to 5
    ''' in columns 1 to 5; index 0 is unused.
    ''' </summary>
    Private Sub CalculateEmoSplitChangesPosOrNeg(ByRef srIn As System.IO.StreamReader, ByRef swResults As System.IO.StreamWriter, ByRef sLabel As String)
        Dim sLine As String
        Dim iDailyTotals(10000) As Integer
        Dim iDailyEmoTotals(10000, 5) As Integer
        Dim iDayCount, i As Integer
        Dim iSubSetSplit(2, 5) As Integer

        'Load the file, get the daily totals
        sLine = srIn.ReadLine
        ' The first blank line ends this block, which is what lets a combined file hold a second
        ' block for another call.
        Do While Not sLine Is Nothing AndAlso sLine <> ""
            Dim sData() As String = sLine.Split(vbTab)
            ' Rows whose first field has 5 or fewer characters, or that have fewer than six
            ' fields, are skipped and not counted as days, and so is the heading row (Pos or Neg
            ' and the emotion name, as the graph window writes it). Fields 1 to 5 are the counts
            ' for strengths 1 to 5.
            If sData(0).Length > 5 AndAlso Not UBound(sData) < 5 AndAlso Not (sData(0).StartsWith("Pos") OrElse sData(0).StartsWith("Neg")) Then 'avoid first day
                iDayCount += 1
                For i = 1 To 5
                    ' Val gives 0 for a non-numeric field. The day total ends up as the sum of the
                    ' five strength counts; for example, counts 3, 2, 0, 1, 0 give a total of 6.
                    iDailyEmoTotals(iDayCount, i) += Val(sData(i))
                    iDailyTotals(iDayCount) += iDailyEmoTotals(iDayCount, i)
                Next i
            End If
            sLine = srIn.ReadLine
        Loop
        swResults.Write(sLabel)

        ' Days whose total is at least 10% of the busiest day's total go to subset 2, and all
        ' other days go to subset 1.
        SplitIntoHighAndLowFrequencyDailyTotalData(iDailyTotals, iDailyEmoTotals, iDayCount, 0.1, iSubSetSplit)
        WriteSentiStrengthTotalsForTwoSubsets(iSubSetSplit, swResults)

        ' Subset 1 gets up to 5 days before the busiest day, subset 2 up to 5 days after it, and
        ' the busiest day itself goes in neither.
        SplitIntoBeforeAndAfterPeakDailyTotalData(iDailyTotals, iDailyEmoTotals, iDayCount, 5, iSubSetSplit)
        WriteSentiStrengthTotalsForTwoSubsets(iSubSetSplit, swResults)

        ' Subset 1 gets every day before the 11-day window centred on the busiest day, and subset
        ' 2 gets that window.
        SplitIntoBeforeAndPeakDailyTotalData(iDailyTotals, iDailyEmoTotals, iDayCount, 5, iSubSetSplit)
        WriteSentiStrengthTotalsForTwoSubsets(iSubSetSplit, swResults)

        swResults.WriteLine()


    End Sub
    ''' <summary>
    ''' For each subset, writes the share of each strength 1 to 5 and then the mean strength. For
    ''' example, counts 2, 1, 1, 0, 0 give a total of 4, shares 0.500, 0.250, 0.250, 0.000, 0.000,
    ''' and a mean of (1·2 + 2·1 + 3·1) / 4 = 1.750. An empty subset writes six zeros, keeping the
    ''' column count fixed.
    ''' </summary>
    Private Sub WriteSentiStrengthTotalsForTwoSubsets(ByRef iSubSetSplit(,) As Integer, ByRef swOut As System.IO.StreamWriter)
        Dim i, j, iTotal, iWeightedStrength As Integer

        For i = 1 To 2
            iTotal = 0
            iWeightedStrength = 0
            For j = 1 To 5
                iTotal += iSubSetSplit(i, j)
            Next j
            If iTotal > 0 Then
                For j = 1 To 5
                    ' Integer / Integer with the / operator yields a Double, so the shares are not
                    ' truncated.
                    swOut.Write(vbTab & Format(iSubSetSplit(i, j) / (iTotal), "0.000"))
                    iWeightedStrength += j * iSubSetSplit(i, j)
                Next j
                swOut.Write(vbTab & Format(iWeightedStrength / (iTotal), "0.000"))
            Else
                For j = 1 To 5
                    swOut.Write(vbTab & "0")
                Next j
                swOut.Write(vbTab & "0")
            End If
        Next i
    End Sub


    ''' <summary>
    ''' With no days, this returns before zeroing; the caller's freshly declared array is still
    ''' zero, so zeros are written. The strict &lt; comparison makes the first of several tied
    ''' busiest days the peak.
    ''' </summary>
    Private Sub SplitIntoHighAndLowFrequencyDailyTotalData(ByRef iAll() As Integer, ByRef iEmo(,) As Integer, ByVal iDayCount As Integer, ByVal fSplitRatio As Double, ByRef iSubSetSplit(,) As Integer)
        Dim i, j, k, iMaxFreq As Integer
        'Split total mentions into high and low subsets - from the highest peak, assign days to high and low subsets
        If iDayCount < 1 Then Exit Sub
        'find highest value
        k = 1
        iMaxFreq = iAll(1)
        For i = 2 To iDayCount
            If iMaxFreq < iAll(i) Then
                k = i
                iMaxFreq = iAll(i)
            End If
        Next i
        ZeroSubsetArray(iSubSetSplit)
        If iMaxFreq = 0 Then Exit Sub
        For i = 1 To iDayCount
            ' Example: with a peak of 50, a day totalling 5 gives 0.1 and goes to High, while a
            ' day totalling 4 gives 0.08 and goes to Low.
            If iAll(i) / iMaxFreq >= fSplitRatio Then
                ' k is reused here as the subset row; the peak's day index is no longer needed.
                k = 2 'High
            Else
                k = 1 'Low
            End If
            For j = 1 To 5
                iSubSetSplit(k, j) += iEmo(i, j)
            Next j
        Next i

    End Sub
    ''' <summary>
    ''' Both windows are clipped to days 1 to iDayCount. Example: with the peak on day 3 of 6 and a
    ''' window of 5, subset 1 gets days 1 to 2 and subset 2 gets days 4 to 6; a peak on day 1 leaves
    ''' subset 1 empty.
    ''' </summary>
    Private Sub SplitIntoBeforeAndAfterPeakDailyTotalData(ByRef iAll() As Integer, ByRef iEmo(,) As Integer, ByVal iDayCount As Integer, ByVal iDaysBeforeAndAfter As Integer, ByRef iSubSetSplit(,) As Integer)
        Dim i, j, k, iMaxFreq, iStartDay, iEndDay As Integer
        If iDayCount < 1 Then Exit Sub
        'find highest value
        k = 1
        iMaxFreq = iAll(1)
        For i = 2 To iDayCount
            If iMaxFreq < iAll(i) Then
                k = i
                iMaxFreq = iAll(i)
            End If
        Next i
        ZeroSubsetArray(iSubSetSplit)
        ' If every day totals 0, both subsets stay zero.
        If iMaxFreq = 0 Then Exit Sub
        'assign the before-peak days to set 1
        iStartDay = k - iDaysBeforeAndAfter
        iEndDay = k - 1
        If iStartDay < 1 Then iStartDay = 1
        If iEndDay > iDayCount Then iEndDay = iDayCount
        For i = iStartDay To iEndDay
            For j = 1 To 5
                iSubSetSplit(1, j) += iEmo(i, j)
            Next j
        Next i

        'assign the after-peak days to set 2
        iStartDay = k + 1
        iEndDay = k + iDaysBeforeAndAfter
        If iStartDay < 1 Then iStartDay = 1
        If iEndDay > iDayCount Then iEndDay = iDayCount
        For i = iStartDay To iEndDay
            For j = 1 To 5
                iSubSetSplit(2, j) += iEmo(i, j)
            Next j
        Next i


    End Sub
    ''' <summary>
    ''' Example: with the peak on day 20 and iDaysAroundPeak = 5, subset 1 gets days 1 to 14 and
    ''' subset 2 gets days 15 to 25, clipped to iDayCount. A peak on day 6 or earlier makes iEndDay
    ''' 0 or less, so subset 1 stays empty; the two ranges never overlap.
    ''' </summary>
    Private Sub SplitIntoBeforeAndPeakDailyTotalData(ByRef iAll() As Integer, ByRef iEmo(,) As Integer, ByVal iDayCount As Integer, ByVal iDaysAroundPeak As Integer, ByRef iSubSetSplit(,) As Integer)
        Dim i, j, k, iMaxFreq, iStartDay, iEndDay As Integer
        If iDayCount < 1 Then Exit Sub
        'find highest value
        k = 1
        iMaxFreq = iAll(1)
        For i = 2 To iDayCount
            If iMaxFreq < iAll(i) Then
                k = i
                iMaxFreq = iAll(i)
            End If
        Next i
        ZeroSubsetArray(iSubSetSplit)
        If iMaxFreq = 0 Then Exit Sub
        'All upto just before the peak  to set 1
        iStartDay = 1
        iEndDay = k - iDaysAroundPeak - 1
        If iStartDay < 1 Then iStartDay = 1
        If iEndDay > iDayCount Then iEndDay = iDayCount
        For i = iStartDay To iEndDay
            For j = 1 To 5
                iSubSetSplit(1, j) += iEmo(i, j)
            Next j
        Next i
        'the days before and after the peak to set 2
        iStartDay = k - iDaysAroundPeak
        iEndDay = k + iDaysAroundPeak
        If iStartDay < 1 Then iStartDay = 1
        If iEndDay > iDayCount Then iEndDay = iDayCount
        For i = iStartDay To iEndDay
            For j = 1 To 5
                iSubSetSplit(2, j) += iEmo(i, j)
            Next j
        Next i


    End Sub
    ''' <summary>
    ''' Clears only rows 1 to 2 and columns 1 to 5, the cells the split and write routines use.
    ''' </summary>
    Private Sub ZeroSubsetArray(ByRef iSubSetSplit(,) As Integer)
        Dim i, j As Integer
        For i = 1 To 2
            For j = 1 To 5
                iSubSetSplit(i, j) = 0
            Next j
        Next i
    End Sub

   

    Private Sub cmdListAverageSentimentOfAllFeeds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdListAverageSentimentOfAllFeeds.Click

        sfdSaveFile.Title = "Enter a file name for the results"
        sfdSaveFile.FileName = sgReportsFolder & "\feed average sentiment.txt"
        If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If sfdSaveFile.FileName = "" Then Exit Sub

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor
        ' The button stays disabled while the report runs, because the DoEvents calls inside the
        ' loop would otherwise let a second click start another run.
        Me.cmdListAverageSentimentOfAllFeeds.Enabled = False
        Application.DoEvents()

        ListAverageSentimentOfAllFeeds(sfdSaveFile.FileName)


        Me.Text = "Finished"
        Me.cmdListAverageSentimentOfAllFeeds.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Writes one row per feed from 1 to igFeedCount, including feeds with no items, which get zero
    ''' averages. The feed index is loaded before the sentiment check, and the output file is only
    ''' created once that check passes.
    ''' </summary>
    Private Sub ListAverageSentimentOfAllFeeds(ByRef sFileName As String)
        Dim swOut As System.IO.StreamWriter
        Dim iFeedID, iItemID As Integer

        LoadIndexOfFeedsOfAllItemsFromFile()

        If Not bgEmoLoaded Then
            MsgBox("Sentiment data not loaded or available! Not processing command")
            Exit Sub
        End If

        swOut = New System.IO.StreamWriter(sFileName)

        Dim fAvPosEmo, fAvNegEmo As Single
        Dim iArticleTotal, iPosEmoTotal, iNegEmoTotal As Integer
        Dim fAvPosEmoScaled, fAvNegEmoScaled As Single
        Dim iEmoArticleTotal As Integer
        Dim iFirstValueInRange, iLastValueInRange, j As Integer

        swOut.WriteLine("Feed" & vbTab & "Name" & vbTab & "URL" & vbTab & "AvPos" & vbTab & "AvNeg" & vbTab & "AvPosSubj" & vbTab & "AvNegSubj" & vbTab & "TotalItems" & vbTab & "TotalSubjectiveItems")

        For iFeedID = 1 To igFeedCount


            If iFeedID Mod 1000 = 0 Then
                Me.Text = iFeedID & " of " & igFeedCount
                Application.DoEvents()
            End If

            iEmoArticleTotal = 0
            iPosEmoTotal = 0
            iNegEmoTotal = 0
            iArticleTotal = 0

            ' Feed items occupy consecutive slots in igFeedIndexItemList, ending at
            ' igFeedIndexEndPosOfFeedItemIDs(feed), so the previous feed's end plus 1 is where
            ' this feed starts. Entry 0 must hold the position before feed 1. For example, ends of
            ' 0, 3, 3 give feed 1 slots 1 to 3 and leave feed 2 empty.
            iFirstValueInRange = igFeedIndexEndPosOfFeedItemIDs(iFeedID - 1) + 1
            iLastValueInRange = igFeedIndexEndPosOfFeedItemIDs(iFeedID)

            'loop through results and calculate average score
            For j = iFirstValueInRange To iLastValueInRange
                iItemID = igFeedIndexItemList(j)
                ' Unlike the word report, every item adds its actual scores here, neutral items
                ' included.
                iPosEmoTotal += igItemPosEmo(iItemID)
                iNegEmoTotal += igItemNegEmo(iItemID)
                ' The same subjective rule as the word report: a score above 1 on either side.
                If igItemPosEmo(iItemID) > 1 OrElse igItemNegEmo(iItemID) > 1 Then
                    iEmoArticleTotal += 1
                End If
                iArticleTotal += 1
            Next j

            If iArticleTotal > 0 Then
                fAvPosEmo = CSng(iPosEmoTotal / iArticleTotal)
            Else
                fAvPosEmo = 0
            End If
            If iArticleTotal > 0 Then
                fAvNegEmo = CSng(iNegEmoTotal / iArticleTotal)
            Else
                fAvNegEmo = 0
            End If
            If iEmoArticleTotal > 0 Then
                ' Subtracts 1 for each non-subjective item. Example: positive scores 1, 4, 2 with
                ' negatives of 1 give a total of 7 and 2 subjective items, so AvPos is 2.33 and
                ' AvPosSubj is (7 − 3 + 2) / 2 = 3.00, the mean of 4 and 2.
                fAvPosEmoScaled = CSng((iPosEmoTotal - iArticleTotal + iEmoArticleTotal) / iEmoArticleTotal)
            Else
                fAvPosEmoScaled = 0
            End If
            If iEmoArticleTotal > 0 Then
                fAvNegEmoScaled = CSng((iNegEmoTotal - iArticleTotal + iEmoArticleTotal) / iEmoArticleTotal)
            Else
                fAvNegEmoScaled = 0
            End If
            ' Averages here are rounded to two decimals, whereas the word reports use three.
            swOut.WriteLine(iFeedID & vbTab & sgFeedName(iFeedID) & vbTab & sgFeedURL(iFeedID) & vbTab & Format(fAvPosEmo, "0.00") & vbTab & Format(fAvNegEmo, "0.00") & vbTab & Format(fAvPosEmoScaled, "0.00") & vbTab & Format(fAvNegEmoScaled, "0.00") & vbTab & iArticleTotal & vbTab & iEmoArticleTotal)

        Next iFeedID
        swOut.Close()

    End Sub


    Private Sub cmdDetectSentiment_Click(sender As System.Object, e As System.EventArgs) Handles cmdDetectSentiment.Click
        Dim i As Integer
        Dim sBackupFile As String

        'Make a backup of the original sentiment.txt file - so that I don't have to wait for the entire thing to calculate if something goes wrong
        If IO.File.Exists(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\sentiment.txt") Then
            For i = 1 To 1000
                sBackupFile = sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\sentiment" & i & "_bak.txt"
                If IO.File.Exists(sBackupFile) = False Then
                    IO.File.Move(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\sentiment.txt", sBackupFile)
                    Exit For
                End If
            Next
            ' sBackupFile is reused as the message suffix. When there was no sentiment.txt it
            ' stays Nothing, which VB string concatenation treats as empty, so the final message
            ' omits the backup line.
            sBackupFile = vbCrLf & "Original sentiment file saved to: " & sBackupFile
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Both classification buttons stay disabled during the run, so neither can start while
        ' DoEvents is processing clicks.
        cmdDetectSentiment.Enabled = False
        cmdReloadSentimentDictionaries.Enabled = False
        Application.DoEvents()
        ProgressBarStart(1000)
        Application.DoEvents()


        ssthEmotionDetectionTagged.DetectSentimentAndCountCitationsInAllTexts(True, True, False, "", Me, Me.pbProgressBar, Nothing)

        ProgressBarContinue(99)
        Application.DoEvents()
        ' Reloads the strengths only if the classifier left a sentiment.txt, so later reports see
        ' the new scores.
        If IO.File.Exists(sgItemAndFeedIDFolder & "\sentiment.txt") Then LoadSentimentStrengths(sgItemAndFeedIDFolder & "\sentiment.txt")
        ' Opened in append mode, so each run adds one line to the project's history.
        Dim swAbout As New System.IO.StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swAbout.WriteLine("Reclassified sentiment: " & Format(Now(), "General Date"))
        swAbout.Close()
        ProgressBarStop()
        Me.Cursor = Cursors.Default
        cmdDetectSentiment.Enabled = True
        cmdReloadSentimentDictionaries.Enabled = True
        Me.Text = "Finished! " & Me.Text
        MsgBox("Finished classifying sentiment!" & sBackupFile & vbCrLf & vbCrLf & "Future new projects will use the Original sentiment folder, not this one.")
    End Sub

    ''' <summary>
    ''' Lets the user pick a different sentiment dictionary folder and reclassifies every text with
    ''' it. The buttons are disabled before the folder dialog, so the cancel path has to re-enable
    ''' them and restore the cursor itself.
    ''' </summary>
    Private Sub cmdReloadSentimentDictionaries_Click(sender As System.Object, e As System.EventArgs) Handles cmdReloadSentimentDictionaries.Click
        Dim sBackupFile As String
        Dim i As Integer

        Me.Cursor = Cursors.WaitCursor
        cmdDetectSentiment.Enabled = False
        cmdReloadSentimentDictionaries.Enabled = False
        Application.DoEvents()

        ofdOpenFile.Title = "Enter new location of sentiment folder"
        fbdFolderBrowser.Description = "Enter new location of sentiment folder"
        fbdFolderBrowser.SelectedPath = ssthEmotionDetectionTagged.sgSentiStrengthFolder
        ' Cancelling here returns before the backup, so the existing sentiment.txt is left in
        ' place.
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then
            MsgBox("No folder selected - change not made")
            Me.Cursor = Cursors.Default
            cmdDetectSentiment.Enabled = True
            cmdReloadSentimentDictionaries.Enabled = True
            Exit Sub
        End If

        ProgressBarStart(1000)
        Application.DoEvents()

        'Make a backup of the original sentiment.txt file - so that I don't have to wait for the entire thing to calculate if something goes wrong
        If IO.File.Exists(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\sentiment.txt") Then
            For i = 1 To 1000
                sBackupFile = sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\sentiment" & i & "_bak.txt"
                If IO.File.Exists(sBackupFile) = False Then
                    IO.File.Move(sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\sentiment.txt", sBackupFile)
                    Exit For
                End If
            Next
            sBackupFile = vbCrLf & "Original sentiment file saved to: " & sBackupFile
        End If

        ' The trailing backslash is appended because the folder is stored in path form ending in a
        ' separator, which is also how it is later written into about.txt.
        ssthEmotionDetectionTagged.sgSentiStrengthFolder = fbdFolderBrowser.SelectedPath & "\"
        ProgressBarContinue(1)
        Application.DoEvents()
        ssthEmotionDetectionTagged.DetectSentimentAndCountCitationsInAllTexts(True, False, True, "", Me, Me.pbProgressBar, Nothing)

        ProgressBarContinue(99)
        Application.DoEvents()
        If IO.File.Exists(sgItemAndFeedIDFolder & "\sentiment.txt") Then LoadSentimentStrengths(sgItemAndFeedIDFolder & "\sentiment.txt")
        Dim swAbout As New System.IO.StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swAbout.WriteLine("Reclassified sentiment using " & ssthEmotionDetectionTagged.sgSentiStrengthFolder & " on " & Format(Now(), "General Date"))
        swAbout.Close()
        ProgressBarStop()
        Me.Cursor = Cursors.Default
        cmdDetectSentiment.Enabled = True
        cmdReloadSentimentDictionaries.Enabled = True
        Me.Text = "Finished! " & Me.Text
        MsgBox("Finished classifying sentiment!" & sBackupFile)
    End Sub

    ''' <summary>
    ''' Any exception from the progress bar is swallowed, so progress display can never stop a
    ''' classification run.
    ''' </summary>
    Public Sub ProgressBarStart(ByVal iMaxValue As Integer)
        Try
            pbProgressBar.Visible = True
            pbProgressBar.Maximum = iMaxValue
            pbProgressBar.Value = 0
            Application.DoEvents()
        Catch ex As Exception
        End Try

    End Sub


    Public Sub ProgressBarContinue(ByVal iValue As Integer)

        Try
            ' Values outside 0 to Maximum are ignored instead of being assigned, which keeps the
            ' ProgressBar from rejecting them.
            If iValue >= 0 And iValue <= pbProgressBar.Maximum Then
                pbProgressBar.Value = iValue
                Application.DoEvents()
            End If
        Catch ex As Exception

        End Try

    End Sub


    Public Sub ProgressBarStop()
        pbProgressBar.Visible = False
    End Sub

    ''' <summary>
    ''' Widens the progress bar and places it at a fixed position each time the form loads.
    ''' </summary>
    Private Sub frmSentimentAnalysis_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        pbProgressBar.Width = 1024
        pbProgressBar.Location = New Point(122, 439)
    End Sub
End Class
