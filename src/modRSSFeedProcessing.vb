Module modRSSFeedProcessing

    ''' <summary>
    ''' Builds a reference set from the texts that are not in iMatchingItemID(1..iMatchingItemIDCount),
    ''' one text per match with the same length in words (or the nearest length still available),
    ''' picked at random, so the two sets have the same spread of lengths. iVocabItemCount(w) is
    ''' then the number of reference texts containing vocabulary word w, and iReferenceSetSize the
    ''' number of reference texts.
    ''' </summary>
    Public Sub MakeLengthBalancedReferenceSetVocabItemCounts(ByRef iMatchingItemID() As Integer, ByVal iMatchingItemIDCount As Integer, ByRef iVocabItemCount() As Integer, ByRef iReferenceSetSize As Integer)
        Dim i, iItemID, iLength, iMaxLength, iOffset, iWordCount, iWordID As Integer
        Dim lsCandidates As List(Of Integer)
        Dim bMatching(igLastFeedItemIDUsed) As Boolean
        Dim bChosen(igLastFeedItemIDUsed) As Boolean

        MakeOrLoadItemLengths()

        For i = 1 To iMatchingItemIDCount
            bMatching(iMatchingItemID(i)) = True
        Next i
        For iItemID = 1 To igLastFeedItemIDUsed
            If igItemLength(iItemID) > iMaxLength Then iMaxLength = igItemLength(iItemID)
        Next iItemID

        'the non-matching texts of each length, in random order
        Dim lsItemsOfLength(iMaxLength) As List(Of Integer)
        Randomize()
        For iItemID = 1 To igLastFeedItemIDUsed
            If Not bMatching(iItemID) Then
                iLength = igItemLength(iItemID)
                If lsItemsOfLength(iLength) Is Nothing Then lsItemsOfLength(iLength) = New List(Of Integer)
                lsItemsOfLength(iLength).Insert(Int(Rnd() * (lsItemsOfLength(iLength).Count + 1)), iItemID)
            End If
        Next iItemID

        'one text of the same length, or the nearest length left, for each match
        iReferenceSetSize = 0
        For i = 1 To iMatchingItemIDCount
            iLength = igItemLength(iMatchingItemID(i))
            For iOffset = 0 To iMaxLength
                lsCandidates = Nothing
                If iLength - iOffset >= 0 AndAlso iLength - iOffset <= iMaxLength Then lsCandidates = lsItemsOfLength(iLength - iOffset)
                If (lsCandidates Is Nothing OrElse lsCandidates.Count = 0) AndAlso iLength + iOffset <= iMaxLength Then lsCandidates = lsItemsOfLength(iLength + iOffset)
                If lsCandidates IsNot Nothing AndAlso lsCandidates.Count > 0 Then
                    bChosen(lsCandidates(lsCandidates.Count - 1)) = True
                    lsCandidates.RemoveAt(lsCandidates.Count - 1)
                    iReferenceSetSize += 1
                    Exit For
                End If
            Next iOffset
        Next i

        'count the reference texts containing each word, once per text
        ReDim iVocabItemCount(igVocabTotalWords + 1)
        Dim iLastItemWithWord(igVocabTotalWords + 1) As Integer
        Dim iMaxWords As Integer = 100000
        Dim iItemWordID(iMaxWords) As Integer
        For iItemID = 1 To igLastFeedItemIDUsed
            If bChosen(iItemID) Then
                iWordCount = 0
                GetRSSItemFromIDFastForwardSequential_Array(iItemID, iItemWordID, iWordCount, iMaxWords, False)
                If iWordCount > iMaxWords Then iWordCount = iMaxWords
                For i = 1 To iWordCount
                    iWordID = iItemWordID(i)
                    If iLastItemWithWord(iWordID) <> iItemID Then
                        iLastItemWithWord(iWordID) = iItemID
                        iVocabItemCount(iWordID) += 1
                    End If
                Next i
            End If
        Next iItemID
        'an invalid item ID closes the index files
        GetRSSItemFromIDFastForwardSequential_Array(0, Nothing, Nothing, Nothing, True)
    End Sub

End Module
