Option Compare Binary
Option Explicit On
Option Strict On

''' <summary>
''' Every string comparison here is ordinal because of Option Compare Binary, so string arrays must
''' be sorted in ordinal order for these searches to work.
''' </summary>
Module modFind
    'Assumes text strings are sorted on the first character which enables smalled range over which to perform the search
    'Finds sText in array of sSearchString and returns index in array, or -1 if not found
    Public Function i_FindStringPositionInSortedArray(ByRef sText As String, ByRef sArray() As String, iLower As Integer, iUpper As Integer) As Integer

        Dim iMiddle As Integer

        'Search using Input Strategy, Binary Search: Binary search to cut down the search time
        ' iUpper and iLower are the end points of the region that currently contains test
        Do While (iUpper - iLower > 2)
            ' "/" gives a Double and CInt rounds halves to even, so 0 and 9 give 4 and 3 and 4
            ' give 4. While the width exceeds 2 the midpoint stays strictly inside, so the loop
            ' ends with at most three candidates.
            iMiddle = CInt((iLower + iUpper) / 2)

            ' Ascertain which half of the region that contains test
            If sText < sArray(iMiddle) Then
                'move high to middle
                iUpper = iMiddle
            Else
                'move low to middle
                iLower = iMiddle
            End If
        Loop

        'When the the region has been cut down to <=3, do a linear search for the matching case

        For iMiddle = iLower To iUpper
            If sArray(iMiddle) = sText Then
                ' With duplicate entries this is the lowest matching index in the final window,
                ' which need not be the first occurrence in the array.
                i_FindStringPositionInSortedArray = iMiddle
                Exit Function
            End If
        Next iMiddle

        i_FindStringPositionInSortedArray = -1

    End Function

    'Finds iNumber in array of iArray sorted from least to greatest and returns index in array, or -1 if not found
    Public Function i_FindNumberPositionInSortedArray(ByRef iNumber As Integer, ByRef iArray() As Integer, iLower As Integer, iUpper As Integer) As Integer

        Dim iMiddle As Integer

        'Search using Input Strategy, Binary Search: Binary search to cut down the search time
        ' iUpper and iLower are the end points of the region that currently contains test
        Do While (iUpper - iLower > 2)
            ' Same rounding as the string search, so the loop ends with at most three candidates.
            iMiddle = CInt((iLower + iUpper) / 2)

            ' Ascertain which half of the region that contains test
            If iNumber < iArray(iMiddle) Then
                'move high to middle
                iUpper = iMiddle
            Else
                'move low to middle
                iLower = iMiddle
            End If
        Loop

        'When the the region has been cut down to <=3, do a linear search for the matching case

        For iMiddle = iLower To iUpper
            If iArray(iMiddle) = iNumber Then
                i_FindNumberPositionInSortedArray = iMiddle
                Exit Function
            End If
        Next iMiddle

        i_FindNumberPositionInSortedArray = -1

    End Function

    'Finds iNumber in array of iArray in order and returns index that iNumber would be placed in (to the left of) or -1 if all numbers in array are greater
    Public Function i_FindLowerBoundNumberPositionInSortedArray(ByRef iNumber As Integer, ByRef iArray() As Integer, iLower As Integer, iUpper As Integer) As Integer

        Dim iMiddle As Integer

        'Search using Input Strategy, Binary Search: Binary search to cut down the search time
        ' iUpper and iLower are the end points of the region that currently contains test
        Do While (iUpper - iLower > 2)
            ' Equal values move iLower up, so the window keeps the last element not greater than
            ' iNumber.
            iMiddle = CInt((iLower + iUpper) / 2)

            ' Ascertain which half of the region that contains test
            If iNumber < iArray(iMiddle) Then
                'move high to middle
                iUpper = iMiddle
            Else
                'move low to middle
                iLower = iMiddle
            End If
        Loop

        'When the the region has been cut down to <=3, do a linear search for the matching case

        For iMiddle = iLower To iUpper
            If iArray(iMiddle) = iNumber Then
                Return iMiddle 'Index of array item that matches search
            ElseIf iArray(iMiddle) > iNumber Then
                ' If every value is greater, iLower never moved and this returns iLower - 1, which
                ' is -1 only when the caller passed iLower as 0.
                Return iMiddle - 1 'Array item after this is one where search value should be inserted to the left i.e. it is less than this one
            End If
        Next iMiddle

        ' Every element in the window is less than iNumber, so it belongs after iUpper.
        Return iUpper 'Last array element

    End Function

    ''' <summary>
    ''' The comparison is inverted because the array runs from greatest to least.
    ''' </summary>
    Public Function i_FindNumberPositionInReverseSortedArray(ByRef iNumber As Integer, ByRef iArray() As Integer, iLower As Integer, iUpper As Integer) As Integer

        'Finds iNumber in in array of iArray in order from greatest to least and returns index in array, or -1 if not found
        Dim iMiddle As Integer

        'Search using Input Strategy, Binary Search: Binary search to cut down the search time
        ' iUpper and iLower are the end points of the region that currently contains test
        Do While (iUpper - iLower > 2)
            iMiddle = CInt((iLower + iUpper) / 2)

            ' Ascertain which half of the region that contains test
            If iNumber > iArray(iMiddle) Then
                'move high to middle
                iUpper = iMiddle
            Else
                'move low to middle
                iLower = iMiddle
            End If
        Loop

        'When the the region has been cut down to <=3, do a linear search for the matching case

        For iMiddle = iLower To iUpper
            If iArray(iMiddle) = iNumber Then
                i_FindNumberPositionInReverseSortedArray = iMiddle
                Exit Function
            End If
        Next iMiddle

        i_FindNumberPositionInReverseSortedArray = -1

    End Function

    ''' <summary>
    ''' The result follows the VB convention of -1 for True and 0 for False.
    ''' </summary>
    Public Function i_FindIfAnyArrayStringsAreSubstringOfGivenString(ByRef sText As String, ByRef sArray() As String, iLower As Integer, iUpper As Integer) As Integer

        Dim iMiddle As Integer

        'Linear search: returns -1 if any array string between iLower and iUpper occurs in sText, otherwise 0

        For iMiddle = iLower To iUpper
            ' This is an ordinal, case-sensitive substring test.
            If InStr(sText, sArray(iMiddle), CompareMethod.Binary) > 0 Then
                i_FindIfAnyArrayStringsAreSubstringOfGivenString = -1
                Exit Function
            End If
        Next iMiddle

        i_FindIfAnyArrayStringsAreSubstringOfGivenString = 0

    End Function

    ''' <summary>
    ''' The search walks positions in iIndex, and sArray is only ordered when read through iIndex.
    ''' </summary>
    Public Function i_FindStringPositionInIndexSortedArray(ByRef sText As String, ByRef sArray() As String, ByRef iIndex() As Integer, iLower As Integer, iUpper As Integer) As Integer

        Dim iMiddle As Integer

        'Search using Input Strategy, Binary Search: Binary search to cut down the search time
        ' iUpper and iLower are the end points of the region that currently contains test
        Do While (iUpper - iLower > 2)
            iMiddle = CInt((iLower + iUpper) / 2)

            ' Ascertain which half of the region that contains test
            If sText < sArray(iIndex(iMiddle)) Then
                'move high to middle
                iUpper = iMiddle
            Else
                'move low to middle
                iLower = iMiddle
            End If
        Loop

        'When the the region has been cut down to <=3, do a linear search for the matching case

        For iMiddle = iLower To iUpper
            If sArray(iIndex(iMiddle)) = sText Then
                ' This returns the sArray index held in iIndex, not the position within iIndex.
                i_FindStringPositionInIndexSortedArray = iIndex(iMiddle)
                Exit Function
            End If
        Next iMiddle

        i_FindStringPositionInIndexSortedArray = 0 'Have to use zero to avoid not finding if it is the first element

    End Function

    ''' <summary>
    ''' Only a single trailing "*" counts as a wildcard. An entry such as "abc*" matches any sText
    ''' that starts with "abc".
    ''' </summary>
    Public Function i_FindStringPositionInSortedArrayWithWildcardsInArray(ByRef sText As String, ByRef sArray() As String, iLower As Integer, iUpper As Integer) As Integer
        'Assumes text strings are sorted on the first character which enables smalled range over which to perform the search
        'finds sText in array of sSearchString and returns index in array, or 0 if not found, does not assume there is a wildcard in the sArray

        Dim iMiddle As Integer
        Dim iEntryLength As Integer
        Dim iTextLength As Integer
        Dim lLowestIndex As Integer
        Dim lHighestIndex As Integer

        ' Keep the caller's bounds so the widened window below never leaves the searched range.
        lLowestIndex = iLower
        lHighestIndex = iUpper

        'Search using Input Strategy, Binary Search: Binary search to cut down the search time

        ' iUpper and iLower are the end points of the region that currently contains test
        Do While (iUpper - iLower > 2)
            iMiddle = CInt((iLower + iUpper) / 2)

            'Ascertain which half of the region that contains test

            If sText < sArray(iMiddle) Then
                'move high to middle
                iUpper = iMiddle
            Else
                'move low to middle
                iLower = iMiddle
            End If
        Loop

        'When the the region has been cut down to <=3, do a linear search for the matching case

        For iMiddle = iLower To iUpper
            If sArray(iMiddle) = sText Then
                i_FindStringPositionInSortedArrayWithWildcardsInArray = iMiddle
                Exit Function
            End If
        Next iMiddle

        'Look for wildcard at end of array phrases both lower and highest as long as they are at the end of their strings and the two
        'strings are the same prior to the wildcard

        'first get the length of the sText to be matched
        iTextLength = sText.Length

        'if we are not at the beginning of sArray, first check one index back to see if it has a wildcard and if the characters match
        If iLower > lLowestIndex Then
            ' In ordinal order "*" sorts before digits and letters, so "abc*" falls before "abcd".
            ' That puts the matching wildcard entry at or just below the window, which is why it
            ' widens by up to three below and only one above.
            iLower = iLower - 1
        End If
        If iLower > lLowestIndex Then
            iLower = iLower - 1
        End If
        If iLower > lLowestIndex Then
            iLower = iLower - 1
        End If
        If iUpper < lHighestIndex Then
            iUpper = iUpper + 1
        End If

        ' Scanning from high to low returns the highest-index matching wildcard entry.
        For iMiddle = iUpper To iLower Step -1
            iEntryLength = sArray(iMiddle).Length   'get the lenth of the current sArray term
            ' The length test skips an entry that is a lone "*".
            If (iEntryLength > 1 AndAlso sArray(iMiddle).Substring(iEntryLength - 1, 1) = "*") Then
                ' This guard keeps Substring from throwing when sText is shorter than the prefix
                ' before the wildcard.
                If iTextLength >= (iEntryLength - 1) Then
                    If (sText.Substring(0, iEntryLength - 1) = sArray(iMiddle).Substring(0, iEntryLength - 1)) Then
                        Return iMiddle
                    End If
                End If
            End If
        Next iMiddle

        Return 0

    End Function

End Module
