Module modFullBooleanRSSItemSearch
    'significant extension of modBooleanRSSItemSearch previously just covered single words and expressions in quotes
    'not used much as something similar was already performed by the dynamic index
    Public Sub ProcessBooleanSearch(ByRef sSearch As String, ByRef iResultsArray() As Integer, ByRef iResultsCount As Integer, Optional ByRef iMaxArraySize As Integer = 0)
        ' Parses left to right and recurses on the rest, so operators group to the right. "a b and
        ' c" gives a OR (b AND c), while "a and b c" gives a AND (b OR c). The parameter is ByRef,
        ' so a caller's zero iMaxArraySize variable comes back as 10000.
        If iMaxArraySize = 0 Then iMaxArraySize = 10000
        'Safety first

        Dim sWord As String
        Dim sSingleSearch As String
        Dim iNextPos As Integer
        Dim i_AndPos As Integer

        Dim sCurrentSearch As String

        Dim i_ClosingPos As Integer
        'Position of the closing quote or bracket

        Dim i_SubResultsArray() As Integer
        Dim i_SubResultsCount As Integer

        ' Lower-casing first lets "AND" work as the operator as well as "and".
        sCurrentSearch = LCase(sSearch) 'WMP Function
        If sCurrentSearch = "" Then
            Exit Sub
        End If
        ' An empty or all-space search returns without touching the result arguments, so the
        ' caller's count must already be set.
        Do While Left(sCurrentSearch, 1) = " "
            sCurrentSearch = Mid(sCurrentSearch, 2) 'WMp Function
            If sCurrentSearch = "" Then
                Exit Sub
            End If
        Loop
        Do While Right(sCurrentSearch, 1) = " "
            sCurrentSearch = Left(sCurrentSearch, Len(sCurrentSearch) - 1)  'WMP Function
            If sCurrentSearch = "" Then
                Exit Sub
            End If
        Loop

        If Left(sCurrentSearch, 1) = Chr(34) Then
            'If double quote then must be a phrase to search on etc.
            i_ClosingPos = InStr(2, sCurrentSearch, Chr(34))
            If i_ClosingPos < 1 Then
                MsgBox("Error! Unmatched quotes in " & sCurrentSearch & "segment")
                Exit Sub
            End If
            ' For "big data" and x the closing quote is at 10, so Mid(sCurrentSearch, 2, 8) gives
            ' big data.
            sSingleSearch = Mid(sCurrentSearch, 2, i_ClosingPos - 2)
            ProcessQuotedPhrase(sSingleSearch, iResultsArray, iResultsCount, iMaxArraySize)
            If i_ClosingPos = Len(sCurrentSearch) Then
                Exit Sub
            End If
            ' Skips the closing quote and one separator character, so in the example the remainder
            ' starts at 12 with "and x".
            sCurrentSearch = Mid(sCurrentSearch, i_ClosingPos + 2)
            ' A leading "and " intersects the phrase results with the rest of the search.
            ' Anything else is merged in as an alternative.
            If InStr(sCurrentSearch, "and ") = 1 Then
                sSingleSearch = Mid(sCurrentSearch, 5)
                ProcessBooleanSearch(sSingleSearch, i_SubResultsArray, i_SubResultsCount, iMaxArraySize)
                SetIntersection(iResultsArray, iResultsCount, i_SubResultsArray, i_SubResultsCount)
            Else
                ProcessBooleanSearch(sCurrentSearch, i_SubResultsArray, i_SubResultsCount, iMaxArraySize)
                AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iResultsArray, iResultsCount, i_SubResultsArray, i_SubResultsCount)
            End If
            Exit Sub
        End If

        If Left(sCurrentSearch, 1) = "(" Then
            'Look for matching )
            i_ClosingPos = twitterMonitor.i_GetMatchingEndBracket(sCurrentSearch, "(", ")", 0) + 1
            If i_ClosingPos < 1 Then
                MsgBox("Error! Missing right bracket ) in " & sCurrentSearch & "segment")
                Exit Sub
            End If
            sSingleSearch = Mid(sCurrentSearch, 2, i_ClosingPos - 2)
            ProcessBooleanSearch(sSingleSearch, iResultsArray, iResultsCount, iMaxArraySize)
            If i_ClosingPos = Len(sCurrentSearch) Then Exit Sub
            sCurrentSearch = Mid(sCurrentSearch, i_ClosingPos + 2)
            If InStr(sCurrentSearch, "and ") = 1 Then
                sSingleSearch = Mid(sCurrentSearch, 5)
                ProcessBooleanSearch(sSingleSearch, i_SubResultsArray, i_SubResultsCount, iMaxArraySize)
                SetIntersection(iResultsArray, iResultsCount, i_SubResultsArray, i_SubResultsCount)
            Else
                ProcessBooleanSearch(sCurrentSearch, i_SubResultsArray, i_SubResultsCount)
                AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iResultsArray, iResultsCount, i_SubResultsArray, i_SubResultsCount)
            End If
            Exit Sub
        End If


        'If we got to here then we must have just a single word search possibly with ands


        iNextPos = InStr(sCurrentSearch, " ")
        ' With no space left this is the last word, and the recursion stops here.
        If iNextPos < 1 Then
            ProcessSingleWordSearch(sCurrentSearch, iResultsArray, iResultsCount, iMaxArraySize)
        Else
            sWord = Left(sCurrentSearch, iNextPos - 1)
            ProcessSingleWordSearch(sWord, iResultsArray, iResultsCount, iMaxArraySize)
            sCurrentSearch = Mid(sCurrentSearch, iNextPos + 1)
            i_AndPos = InStr(sCurrentSearch, "and ")
            ' "and" counts only directly after a word. Anywhere else the rest is taken as an
            ' alternative and merged.
            If i_AndPos = 1 Then
                'remove the and AFTER processing the word whereas with older code is was before, not after
                sCurrentSearch = Mid(sCurrentSearch, 5)
                ' A trailing "and" with nothing after it leaves just this word's results.
                If sCurrentSearch <> "" Then
                    ProcessBooleanSearch(sCurrentSearch, i_SubResultsArray, i_SubResultsCount, iMaxArraySize)
                    SetIntersection(iResultsArray, iResultsCount, i_SubResultsArray, i_SubResultsCount)
                End If
            Else
                'either no and or it is not at start so is invalid and is ignored
                ProcessBooleanSearch(sCurrentSearch, i_SubResultsArray, i_SubResultsCount, iMaxArraySize)
                AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iResultsArray, iResultsCount, i_SubResultsArray, i_SubResultsCount)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Results are filled only for a word ID above zero. Otherwise the arrays and count are left as
    ''' passed in.
    ''' </summary>
    Private Sub ProcessSingleWordSearch(ByRef sWord As String, ByRef iResultsArray() As Integer, ByRef iResultsCount As Integer, ByRef iMaxArraySize As Integer)
        'handles single words

        Dim iWordID As Integer
        Dim i_AllowSpaceOFF As Integer = 0
        Dim i_SaveIfNewWord As Integer = 0

        iWordID = i_FindWordInVocabularyOrAddIt(sWord, i_AllowSpaceOFF)
        If iWordID > 0 Then
            GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iWordID, iResultsArray, iResultsCount, iMaxArraySize, i_SaveIfNewWord)
            If iResultsCount = 0 Then
                MsgBox("Error! No feeds found for " & sWord & "  ID =" & Str(iWordID))    'WMP Function
            End If
        End If

    End Sub
    Private Sub ProcessQuotedPhrase(ByRef sSearch As String, ByRef iMatchingItemsArray() As Integer, ByRef iMatchingItemsCount As Integer, ByRef iMaxArraySize As Integer)
        'Converts search to list of words - then searches on each word and finally checks for phrase

        Dim iWordIDArray(100) As Integer
        Dim iWordIDCount As Integer
        Dim sWordArrayString As String
        Dim sWordArray() As String

        Dim iWordLocalCount As Integer

        sWordArrayString = sSearch
        sWordArray = Split(sWordArrayString, " ")   'wmp function 
        For iWordLocalCount = 0 To UBound(sWordArray)
            ' Word IDs are stored from index 1, so the array bound of 100 limits a phrase to 100
            ' words.
            iWordIDArray(iWordLocalCount + 1) = i_FindWordInVocabularyOrAddIt(sWordArray(iWordLocalCount), 0)
            '"Not found" reports are given by previous function so silently exit if missing in case it is a stop word
            If iWordIDArray(iWordLocalCount + 1) = 0 Then
                ' One unknown word means no item can hold the phrase, so the results stay as
                ' passed in.
                Exit Sub
            End If
        Next
        iWordIDCount = UBound(sWordArray) + 1
        Dim iSearchPos As Integer
        ' Inserts "and " after every space. The scan runs backwards so inserted text lies behind
        ' it and is never rescanned: "big red dog" becomes "big and red and dog".
        iSearchPos = Len(sWordArrayString)
        Do While iSearchPos > 2
            iSearchPos = iSearchPos - 1
            If Mid(sWordArrayString, iSearchPos, 1) = " " Then
                sWordArrayString = Left(sWordArrayString, iSearchPos) & "and " & Mid(sWordArrayString, iSearchPos + 1)
            End If
        Loop
        ' That all-and search returns only items containing every word of the phrase, in any
        ' order.
        ProcessBooleanSearch(sWordArrayString, iMatchingItemsArray, iMatchingItemsCount, iMaxArraySize)
        'Examine each document which contains all of the words and ensure that they are consecutive and in the correct order
        EliminateFeedsWhereWordsDontOccurConsecutivelyInItems(iMatchingItemsArray, iMatchingItemsCount, iWordIDArray, iWordIDCount)
    End Sub
    Private Sub EliminateFeedsWhereWordsDontOccurConsecutivelyInItems(ByRef iItemIDArray() As Integer, ByRef iItemCount As Integer, ByRef iWordID() As Integer, ByRef iWordIDCount As Integer)
        'Doesn't work currently and possibly is not needed

        'cycles through iItemIDArray
        'If any of the  words in iwordIDArray(2+) occur before or after the first word in iDocIDArray(1) at the same place then delete
        Dim iDocLocalCount As Integer
        Dim iWordLocalCount As Integer
        Dim iFirstWordPosition As Integer
        Dim iLastWordPosition As Integer
        Dim iThisWordPosition As Integer
        Dim bWordFound As Boolean
        Dim iUsedDocsCount As Integer

        For iDocLocalCount = 1 To iItemCount
            bWordFound = False
            iLastWordPosition = 0
            iFirstWordPosition = i_GetPositionOfWordInFeedFastForward(iWordID(1), iItemIDArray(iDocLocalCount))
            iThisWordPosition = iFirstWordPosition
            Do While iThisWordPosition > 0
                bWordFound = True
                For iWordLocalCount = 2 To iWordIDCount
                    bWordFound = False
                    Exit For
                Next
                If bWordFound = True Then
                    iThisWordPosition = -1
                Else
                    iLastWordPosition = iThisWordPosition
                    iThisWordPosition = i_GetPositionOfWordInFeedFastForward(iWordID(1), iItemIDArray(iDocLocalCount))
                End If
            Loop
            If bWordFound = False Then
                iItemIDArray(iDocLocalCount) = -1
            End If
        Next
        'Remove all items in item array with a value of -1 in them
        For iDocLocalCount = 1 To iItemCount
            ' Compacts in place and keeps the order. Entries marked -1 are dropped and the
            ' survivors move down, so the count shrinks to the number kept.
            If iItemIDArray(iDocLocalCount) <> -1 Then
                iUsedDocsCount = iUsedDocsCount + 1
                ' Skips the copy while no entry has been dropped yet.
                If iUsedDocsCount <> iDocLocalCount Then
                    iItemIDArray(iUsedDocsCount) = iItemIDArray(iDocLocalCount)
                End If
            End If
        Next
        iItemCount = iUsedDocsCount

    End Sub
    Private Function i_GetPositionOfWordInFeedFastForward(ByRef iWordID As Integer, ByRef iItemID As Integer) As Integer

        'currently unlikely to be used
        Return 0
    End Function
End Module
