''' <summary>
''' Writes one tab-separated vocabulary file per day of the active project, pairing each word with
''' the count loaded from that day's index.rev.page file. Zero-count words are skipped, and rows are
''' ordered by descending count when sorting is requested.
''' </summary>
Module modVocabularyActions

    Public Sub CreateDailyVocabularyForCurrentProject(ByRef sFolderToSaveVocabulariesTo As String, ByRef iSortVocabulariesBeforeSaving As Integer)
        On Error Resume Next
        ' The folder path must end in a separator, because file names are appended to it directly;
        ' the last character is dropped here, so "out\" becomes "out", and any creation error is
        ' ignored.
        System.IO.Directory.CreateDirectory(Left$(sFolderToSaveVocabulariesTo, Len(sFolderToSaveVocabulariesTo) - 1))
        On Error GoTo 0

        Dim igVocabSortIndex() As Integer

        If iSortVocabulariesBeforeSaving <> 0 Then ReDim igVocabSortIndex(igVocabTotalWords)
        Dim igVocabFreq(igVocabTotalWords) As Integer

        Dim j, jj As Integer
        Dim sw As System.IO.StreamWriter

        For i = 1 To igOrderedTimeSeriesFileCount
            'read in all the index.rev.page index files for this day
            ReadMatchingBinaryFilesAndLoadIDCounts(sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(i) & "\" & "index.rev.page", igVocabFreq, igVocabTotalWords, -1)

            sw = New System.IO.StreamWriter(sFolderToSaveVocabulariesTo & "vocab " & sgOrderedTimeSeriesFileName(i) & ".txt", False)
            sw.WriteLine("Word" & vbTab & "Items containing word")
            If iSortVocabulariesBeforeSaving <> 0 Then
                ' Reset to identity each day, because the previous day's sort permuted it.
                For j = 1 To igVocabTotalWords
                    igVocabSortIndex(j) = j
                Next
                Sort.QuickSortNumbersDescendingViaIndex(igVocabFreq, igVocabSortIndex, 1, igVocabTotalWords)
                For j = 1 To igVocabTotalWords
                    jj = igVocabSortIndex(j)
                    If Not (igVocabFreq(jj) > 0) Then Exit For 'sorted so once reaches the first word with a zero frequency all the rest will be zero
                    sw.WriteLine(sgVocab(jj) & vbTab & Format(igVocabFreq(jj), ""))
                Next
            Else
                ' Unsorted output keeps vocabulary order, from index 1 upward.
                For j = 1 To igVocabTotalWords
                    If (igVocabFreq(j) > 0) Then
                        sw.WriteLine(sgVocab(j) & vbTab & Format(igVocabFreq(j), ""))
                    End If
                Next
            End If

            ' Closing flushes this day's file before sw is replaced by the next day's writer.
            sw.Close()
        Next

    End Sub

End Module
