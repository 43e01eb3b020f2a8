''' <summary>
''' Each tree is an unbalanced binary search tree held in parallel arrays. Slot 1 is always the
''' root, and a child pointer of 0 means "no child", so slot 0 never holds a node. Nodes are
''' appended in arrival order and are never moved or removed. Sorted input therefore builds a single
''' chain, and each search then costs time in proportion to the element count.
''' </summary>
Module Trie

    ''' <summary>
    ''' Lookup only; the tree is never changed. Because real positions start at 1, a return of 0
    ''' means "absent".
    ''' </summary>
    Public Function i_StringIsInTrie(ByRef sText As String, ByRef sArray() As String, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer
        'Searches for the string in the trie; returns a zero if the  string is not found

        Dim iIndex As Integer
        ' An empty tree has no root to compare against, so nothing can match.
        If iLastElement = 0 Then
            Return (0)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            iOriginal = iIndex
            ' String < and > follow the Option Compare setting in force for this file. That
            ' setting decides whether differently cased words share one node.
            If sText < sArray(iIndex) Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    Return (0) 'Not in the trie
                End If
            ElseIf sText > sArray(iIndex) Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    Return (0) 'Not in the trie
                End If
            Else 'The string is in the trie
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Returns the existing slot for a word already present, so a word is never stored twice. On
    ''' insert, iLastElement grows by exactly one and the new slot equals the new iLastElement. With
    ''' bDontAddNewElement set, an absent word gives -1 and nothing changes. The caller must size
    ''' all three arrays to at least iLastElement + 1.
    ''' </summary>
    Public Function i_GetTriePositionForString(ByRef sText As String, ByRef sArray() As String, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer, Optional bDontAddNewElement As Boolean = False) As Integer
        'Maintains the words seen so far in sArray and their relationships in iLessPtr and iMorePtr. On exit, returns the array position of the word.

        'When called, iLastElement is the number of elements in the array at that time. On exit, there are either iLastElement elements
        '(if the word was already in the array) or iLastElement - 1 elements (if the word was inserted into the array)

        Dim iIndex As Integer
        ' The first word becomes the root in slot 1.
        If iLastElement = 0 Then
            If bDontAddNewElement Then
                Return (-1)
            End If
            iLastElement = 1
            sArray(iLastElement) = sText
            iLessPointer(iLastElement) = 0
            iMorePointer(iLastElement) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            ' The parent slot is kept because iIndex is overwritten by the child pointer before
            ' the new node is linked.
            iOriginal = iIndex
            If sText < sArray(iIndex) Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    If bDontAddNewElement Then
                        Return (-1)
                    End If
                    iLastElement = iLastElement + 1
                    sArray(iLastElement) = sText
                    ' Both pointers are cleared because the slot may still hold links from an
                    ' earlier use of the arrays. Left unchanged, they would graft an old subtree
                    ' under the new word.
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    ' The parent is linked last, after the new node is complete.
                    iLessPointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf sText > sArray(iIndex) Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    If bDontAddNewElement Then
                        Return (-1)
                    End If
                    iLastElement = iLastElement + 1
                    sArray(iLastElement) = sText
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iMorePointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            Else 'Found it
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Integer tree plus a running count per value in iFreqArray. iNumberToAdd is added whether the
    ''' value is new or already present.
    ''' </summary>
    Public Function i_GetTriePositionForIntegerAndRecordCount(ByRef iInt As Integer, ByRef iNumberToAdd As Integer, ByRef iArray() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer, ByRef iFreqArray() As Integer, Optional ByRef iMaxElements As Integer = 0) As Integer

        Dim iPosition As Integer

        ' This test must run before the call, because that call doubles iMaxElements. Afterwards
        ' iLastElement would no longer equal it. When it holds, iFreqArray is grown to the same
        ' doubled bound as the tree arrays.
        If iLastElement = iMaxElements AndAlso iMaxElements > 0 Then
            iPosition = i_GetTriePositionForInteger(iInt, iArray, iLessPointer, iMorePointer, iLastElement, iMaxElements)
            ReDim Preserve iFreqArray(iMaxElements)
        Else
            iPosition = i_GetTriePositionForInteger(iInt, iArray, iLessPointer, iMorePointer, iLastElement, iMaxElements)
        End If

        ' With iMaxElements left at 0 nothing grows, so iFreqArray must already reach
        ' iLastElement.
        iFreqArray(iPosition) += iNumberToAdd

        Return (iPosition)

    End Function

    ''' <summary>
    ''' Lookup only. Unlike i_StringIsInTrie, an absent value gives -1 rather than 0.
    ''' </summary>
    Public Function i_GetTriePositionForIntegerDontAddNew(ByRef iInt As Integer, ByRef iArray() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer

        'Returns array position;  negative one if no match

        Dim iIndex As Integer

        If iLastElement = 0 Then
            Return (-1)
        End If

        iIndex = 1

        Do
            Dim i As Integer
            i = iIndex
            If iInt < iArray(iIndex) Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then Return (-1)
            ElseIf iInt > iArray(iIndex) Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then Return (-1)
            Else
                Return (iIndex)
            End If
        Loop

        'We should never get here!!!

    End Function

    ''' <summary>
    ''' Inserts iInt if absent and returns its slot. When iMaxElements is positive, the arrays are
    ''' grown on demand; when it is 0, the caller must size them.
    ''' </summary>
    Public Function i_GetTriePositionForInteger(ByRef iInt As Integer, ByRef iArray() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer, Optional ByRef iMaxElements As Integer = 0) As Integer

        'Returns array position

        Dim iIndex As Integer

        ' Growth happens only when the count has reached the bound exactly. For example, 1000
        ' elements with iMaxElements = 1000 gives iMaxElements = 2000, and each array is
        ' redimensioned to indices 0 to 2000 with contents kept.
        If iLastElement = iMaxElements AndAlso iMaxElements > 0 Then
            iMaxElements = iMaxElements * 2
            ReDim Preserve iArray(iMaxElements)
            ReDim Preserve iLessPointer(iMaxElements)
            ReDim Preserve iMorePointer(iMaxElements)
        End If

        If iLastElement = 0 Then
            iLastElement = 1
            iArray(iLastElement) = iInt
            iLessPointer(iLastElement) = 0
            iMorePointer(iLastElement) = 0
            Return (1)
        End If

        iIndex = 1

        Do
            Dim i As Integer
            i = iIndex
            If iInt < iArray(iIndex) Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray(iLastElement) = iInt
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iLessPointer(i) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf iInt > iArray(iIndex) Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray(iLastElement) = iInt
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iMorePointer(i) = iLastElement
                    Return (iLastElement)
                End If
            Else
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Writes a vector into one row of the 2-D array, using columns 1 to iIntNewLength. The row
    ''' length is stored separately, so leftover columns beyond it are ignored by comparisons. The
    ''' second dimension must be at least iIntNewLength.
    ''' </summary>
    Private Sub CopyArray(ByRef iIntNew() As Integer, ByRef iIntNewLength As Integer, ByRef iArray As Integer(,), ByRef iArrayIndex2Length() As Integer, ByRef iArrayRowToCopyTo As Integer)

        iArrayIndex2Length(iArrayRowToCopyTo) = iIntNewLength
        For i As Integer = 1 To iIntNewLength
            iArray(iArrayRowToCopyTo, i) = iIntNew(i)
        Next
    End Sub

    ''' <summary>
    ''' Lexicographic order: the first differing element decides, and if one vector is a prefix of
    ''' the other, the shorter sorts first. For example, (3,5) vs (3,7) gives -1 and (3,5,1) vs
    ''' (3,5) gives 1.
    ''' </summary>
    Private Function i_NumberVectorCompareToArrayRow(ByRef iIntNew() As Integer, ByRef iIntNewLength As Integer, ByRef iArray As Integer(,), ByRef iArrayIndex2Length() As Integer, ByRef iArrayRow As Integer) As Integer

        'Returns -1 if new vector is less than array row, zero if they are equal, and plus one if new vector is greater than array row

        Dim iShortestLength, iDifference As Integer
        iShortestLength = Math.Min(iIntNewLength, iArrayIndex2Length(iArrayRow))
        For i As Integer = 1 To iShortestLength
            iDifference = iIntNew(i) - iArray(iArrayRow, i)
            If iDifference > 0 Then Return (1)
            If iDifference < 0 Then Return (-1)
        Next
        ' This is reached only when all shared positions match, so length alone decides. Two
        ' vectors are equal only when their lengths are the same.
        iDifference = iIntNewLength - iArrayIndex2Length(iArrayRow)
        If iDifference > 0 Then Return (1)
        If iDifference < 0 Then Return (-1)
        Return (0) 'New vector equals array row
    End Function

    ''' <summary>
    ''' Same tree scheme as the scalar versions, with each key being a whole row of iArray. The
    ''' caller must size iArray, iArrayIndex2Length and both pointer arrays for iLastElement + 1
    ''' rows.
    ''' </summary>
    Public Function i_GetTriePositionForIntegerArray(ByRef iIntNew() As Integer, ByRef iIntNewLength As Integer, ByRef iArray As Integer(,), ByRef iArrayIndex2Length() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer

        'Switch from a one-dimensional integer array to a ragged two-dimensional integer array that stores integer vectors of variable length in each row.

        'Maintains iIntNew in iArray and their relationships in iLessPointer() and iMorePointer(). On exit, returns the array position of iIntNew.

        'iArray() - on input, the array used to store the vectors seen so far.
        'iLastElement - on input, the size of the array; on output, the array size will either be the same or one larger.

        Dim iIndex, iComparison As Integer
        If iLastElement = 0 Then
            iLastElement = 1
            CopyArray(iIntNew, iIntNewLength, iArray, iArrayIndex2Length, iLastElement)
            iLessPointer(iLastElement) = 0
            iMorePointer(iLastElement) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            iOriginal = iIndex
            ' One comparison per node visited, so the cost is the tree depth times the vector
            ' length.
            iComparison = i_NumberVectorCompareToArrayRow(iIntNew, iIntNewLength, iArray, iArrayIndex2Length, iIndex)
            If iComparison < 0 Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    CopyArray(iIntNew, iIntNewLength, iArray, iArrayIndex2Length, iLastElement)
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iLessPointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf iComparison > 0 Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    CopyArray(iIntNew, iIntNewLength, iArray, iArrayIndex2Length, iLastElement)
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iMorePointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            Else 'Found it!
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' A positive iFrequency inserts absent words. A zero or negative iFrequency never inserts; an
    ''' absent word then gives 0 and nothing changes. A word already present always has iFrequency
    ''' added, so a negative value lowers its count.
    ''' </summary>
    Public Function i_GetTriePositionForStringAndRecordCount(ByRef sText As String, ByRef iFrequency As Integer, ByRef sArray() As String, ByRef iCountArray() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer

        'Maintains the words seen so far in sArray and their relationships in iLessPointer() and iMorePointer(). On exit, returns the array
        'position of the word.  Adds iFrequency to the word's count

        'When called, iLastElement is the number of elements in the array at that time. On exit, there are either iLastElement elements
        '(if the word was already in the array) or iLastElement - 1 elements (if the word was inserted into the array)

        Dim iIndex As Integer

        ' The root is created only for a positive frequency, matching the insert rule below.
        If iLastElement = 0 Then
            If iFrequency <= 0 Then
                Return (0)
            End If
            iLastElement = 1
            sArray(iLastElement) = sText
            iCountArray(iLastElement) = iFrequency
            iLessPointer(iLastElement) = 0
            iMorePointer(iLastElement) = 0
            Return (1)
        End If

        iIndex = 1

        Do

            Dim iOriginal As Integer
            iOriginal = iIndex

            If sText < sArray(iIndex) Then

                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    ' New words need a positive frequency. This keeps zero or negative counts from
                    ' creating entries.
                    If iFrequency > 0 Then
                        iLastElement = iLastElement + 1
                        sArray(iLastElement) = sText
                        iLessPointer(iLastElement) = 0
                        iMorePointer(iLastElement) = 0
                        iCountArray(iLastElement) = iFrequency
                        iLessPointer(iOriginal) = iLastElement
                        Return (iLastElement)
                    Else
                        ' 0 means "not stored"; valid positions start at 1.
                        Return (0)
                    End If
                End If

            ElseIf sText > sArray(iIndex) Then

                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    If iFrequency > 0 Then
                        iLastElement = iLastElement + 1
                        sArray(iLastElement) = sText
                        iLessPointer(iLastElement) = 0
                        iMorePointer(iLastElement) = 0
                        iCountArray(iLastElement) = iFrequency
                        iMorePointer(iOriginal) = iLastElement
                        Return (iLastElement)
                    Else
                        Return (0)
                    End If
                End If

            Else

                'Found it!
                iCountArray(iIndex) += (iFrequency)
                ' The count is updated before returning, so repeated calls accumulate. For
                ' example, frequencies 2 then 3 leave 5.
                Return (iIndex)

            End If

        Loop

    End Function

    ''' <summary>
    ''' iArrayFirstIndex selects one of several independent trees that share the same 2-D arrays.
    ''' iLastElement is the element count of that tree only, so the caller keeps one count per first
    ''' index. Unlike the 1-D version, this inserts for any iFrequency, including zero or negative.
    ''' </summary>
    Public Function i_GetTriePositionForStringAndRecordCount_DoubleArray(ByRef sText As String, ByRef iFrequency As Integer, ByRef sArray(,) As String, ByRef iCountArray(,) As Integer, ByRef iArrayFirstIndex As Integer, ByRef iLessPointer(,) As Integer, ByRef iMorePointer(,) As Integer, ByRef iLastElement As Integer) As Integer

        'Special version of i_GetTriePositionForStringAndRecordCount() for a 2-D array

        'Maintains the words seen so far in sArray and their relationships in iLessPointer() and iMorePointer(). On exit, returns the array
        'position of the word.  Adds iFrequency to the words count

        'When called, iLastElement is the number of elements in the array at that time. On exit, there are either iLastElement elements
        '(if the word was already in the array) or iLastElement - 1 elements (if the word was inserted into the array)

        Dim iIndex As Integer
        ' Slot 1 of the selected tree becomes its root.
        If iLastElement = 0 Then
            iLastElement = 1
            sArray(iArrayFirstIndex, iLastElement) = sText
            iCountArray(iArrayFirstIndex, iLastElement) = iFrequency
            iLessPointer(iArrayFirstIndex, iLastElement) = 0
            iMorePointer(iArrayFirstIndex, iLastElement) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            iOriginal = iIndex
            If sText < sArray(iArrayFirstIndex, iIndex) Then
                iIndex = iLessPointer(iArrayFirstIndex, iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    sArray(iArrayFirstIndex, iLastElement) = sText
                    iLessPointer(iArrayFirstIndex, iLastElement) = 0
                    iMorePointer(iArrayFirstIndex, iLastElement) = 0
                    iCountArray(iArrayFirstIndex, iLastElement) = iFrequency
                    iLessPointer(iArrayFirstIndex, iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf sText > sArray(iArrayFirstIndex, iIndex) Then
                iIndex = iMorePointer(iArrayFirstIndex, iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    sArray(iArrayFirstIndex, iLastElement) = sText
                    iLessPointer(iArrayFirstIndex, iLastElement) = 0
                    iMorePointer(iArrayFirstIndex, iLastElement) = 0
                    iCountArray(iArrayFirstIndex, iLastElement) = iFrequency
                    iMorePointer(iArrayFirstIndex, iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            Else  'Found it!
                iCountArray(iArrayFirstIndex, iIndex) += (iFrequency)
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Key is the pair (iNumber1, iNumber2), ordered by the first value and then by the second. For
    ''' example, (2,9) sorts before (3,0), and (3,0) before (3,4). An equal pair adds iFrequency to
    ''' its count; a new pair starts with iFrequency.
    ''' </summary>
    Public Function i_GetTriePositionForTwoLongArraysAndRecordCount(ByRef iNumber1 As Integer, ByRef iNumber2 As Integer, ByRef iFrequency As Integer, ByRef iArray1() As Integer, ByRef iArray2() As Integer, ByRef iCountArray() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer
        'Returns the array position of the dual vector (iNumber1,iNumber2). On exit, returns the array
        'position of the dual vector.  Adds iFrequency to the dual vectors count

        'Identical in operation to Function i_GetTriePositionForTwoLongArrays() EXCEPT that this function also maintains a frequency count

        Dim iIndex As Integer
        If iLastElement = 0 Then
            iLastElement = 1
            iArray1(1) = iNumber1
            iArray2(1) = iNumber2
            iCountArray(1) = iFrequency
            iLessPointer(1) = 0
            iMorePointer(1) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            Dim iCases1, iCases2 As Integer
            iOriginal = iIndex
            iCases1 = 0
            iCases2 = 0
            ' iCases1 and iCases2 act as flags: -1 is True in Visual Basic. At most one is set,
            ' and both stay 0 only when every field matches.
            If iNumber1 < iArray1(iIndex) Then
                iCases1 = -1
            ElseIf iNumber1 > iArray1(iIndex) Then
                iCases2 = -1
            Else
                If iNumber2 < iArray2(iIndex) Then
                    iCases1 = -1
                ElseIf iNumber2 > iArray2(iIndex) Then
                    iCases2 = -1
                End If
            End If
            ' A nonzero Integer converts to True, so this branch means "go left".
            If iCases1 Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iCountArray(iLastElement) = iFrequency
                    iLessPointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf iCases2 Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iCountArray(iLastElement) = iFrequency
                    iMorePointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            Else 'Found it!
                iCountArray(iIndex) += (iFrequency)
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Same pair ordering as the counting version, without a frequency array. An equal pair returns
    ''' its existing slot.
    ''' </summary>
    Public Function i_GetTriePositionForTwoLongArrays(ByRef iNumber1 As Integer, ByRef iNumber2 As Integer, ByRef iArray1() As Integer, ByRef iArray2() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer
        'Maintains the dual vectors (iNumber1,iNumber2) seen so far in iArray1 and iArray2 and their relationships in iLessPtr and iMorePtr. 
        'On exit, returns the array position of the dual vector.

        'When called, iLastElement is the number of elements in the array at that time. On exit, there are either iLastElement elements
        '(if the dual vector was already in the array) or iLastElement - 1 elements (if the dual vector was inserted into the array)

        Dim iIndex As Integer
        If iLastElement = 0 Then
            iLastElement = 1
            iArray1(1) = iNumber1
            iArray2(1) = iNumber2
            iLessPointer(1) = 0
            iMorePointer(1) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            Dim iCases1, iCases2 As Integer
            iOriginal = iIndex
            iCases1 = 0
            iCases2 = 0
            If iNumber1 < iArray1(iIndex) Then
                iCases1 = -1
            ElseIf iNumber1 > iArray1(iIndex) Then
                iCases2 = -1
            Else
                If iNumber2 < iArray2(iIndex) Then
                    iCases1 = -1
                ElseIf iNumber2 > iArray2(iIndex) Then
                    iCases2 = -1
                End If
            End If
            If iCases1 Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iLessPointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf iCases2 Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iMorePointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            Else
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Key is the triple (iNumber1, iNumber2, iNumber3), ordered field by field. For example,
    ''' (1,2,9) sorts before (1,3,0), and (1,3,0) before (1,3,4).
    ''' </summary>
    Public Function i_GetTriePositionForThreeIntegerArraysAndRecordCount(ByRef iNumber1 As Integer, ByRef iNumber2 As Integer, ByRef iNumber3 As Integer, ByRef iFrequency As Integer, ByRef iArray1() As Integer, ByRef iArray2() As Integer, ByRef iArray3() As Integer, ByRef iCountArray() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer
        'Identical to i_GetTriePositionForTwoIntegerArraysAndRecordCount() except for three input values instead of two

        Dim iIndex As Integer
        If iLastElement = 0 Then
            iLastElement = 1
            iArray1(1) = iNumber1
            iArray2(1) = iNumber2
            iArray3(1) = iNumber3
            iCountArray(1) = iFrequency
            iLessPointer(1) = 0
            iMorePointer(1) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            Dim iCases1, iCases2 As Integer
            iOriginal = iIndex
            iCases1 = 0
            iCases2 = 0
            ' A later field is consulted only when every earlier field is equal.
            If iNumber1 < iArray1(iIndex) Then
                iCases1 = -1
            ElseIf iNumber1 > iArray1(iIndex) Then
                iCases2 = -1
            Else
                If iNumber2 < iArray2(iIndex) Then
                    iCases1 = -1
                ElseIf iNumber2 > iArray2(iIndex) Then
                    iCases2 = -1
                Else
                    If iNumber3 < iArray3(iIndex) Then
                        iCases1 = -1
                    ElseIf iNumber3 > iArray3(iIndex) Then
                        iCases2 = -1
                    End If
                End If
            End If
            If iCases1 Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iArray3(iLastElement) = iNumber3
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iCountArray(iLastElement) = iFrequency
                    iLessPointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf iCases2 Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iArray3(iLastElement) = iNumber3
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iCountArray(iLastElement) = iFrequency
                    iMorePointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            Else
                iCountArray(iIndex) += (iFrequency)
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Same as i_GetTriePositionForTwoLongArraysAndRecordCount: the pair key is ordered by first
    ''' value and then by second, with a running count.
    ''' </summary>
    Public Function i_GetTriePositionForTwoIntegerArraysAndRecordCount(ByRef iNumber1 As Integer, ByRef iNumber2 As Integer, ByRef iFrequency As Integer, ByRef iArray1() As Integer, ByRef iArray2() As Integer, ByRef iCountArray() As Integer, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer) As Integer
        'Returns the array position of the dual vector (iNumber1,iNumber2). On exit, returns the array
        'position of the dual vector.  Adds iFrequency to the dual vectors count

        'Identical in operation to Function i_GetTriePositionForLongArray() EXCEPT that this function also maintains a frequency count

        Dim iIndex As Integer
        If iLastElement = 0 Then
            iLastElement = 1
            iArray1(1) = iNumber1
            iArray2(1) = iNumber2
            iCountArray(1) = iFrequency
            iLessPointer(1) = 0
            iMorePointer(1) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            Dim iCases1, iCases2 As Integer
            iOriginal = iIndex
            iCases1 = 0
            iCases2 = 0
            If iNumber1 < iArray1(iIndex) Then
                iCases1 = -1
            ElseIf iNumber1 > iArray1(iIndex) Then
                iCases2 = -1
            Else
                If iNumber2 < iArray2(iIndex) Then
                    iCases1 = -1
                ElseIf iNumber2 > iArray2(iIndex) Then
                    iCases2 = -1
                End If
            End If
            If iCases1 Then
                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iCountArray(iLastElement) = iFrequency
                    iLessPointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            ElseIf iCases2 Then
                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then
                    iLastElement = iLastElement + 1
                    iArray1(iLastElement) = iNumber1
                    iArray2(iLastElement) = iNumber2
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iCountArray(iLastElement) = iFrequency
                    iMorePointer(iOriginal) = iLastElement
                    Return (iLastElement)
                End If
            Else 'Found it!
                iCountArray(iIndex) += (iFrequency)
                Return (iIndex)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Empties a tree by clearing pointers in slots 0 to iCount + 1 and resetting the count. Key
    ''' and count arrays are left as they are; later inserts overwrite them slot by slot.
    ''' </summary>
    Public Sub SetTrieToZero(ByRef iLessPtr() As Integer, ByRef iMorePtr() As Integer, ByRef iCount As Integer)

        Try
            ' An index past the array ends the loop through the empty Catch. Slots before it are
            ' already cleared, and iCount is still reset below.
            For i = 0 To iCount + 1
                iLessPtr(i) = 0
                iMorePtr(i) = 0
            Next
        Catch ex As Exception

        End Try
        ' With iCount at 0, the next insert writes a fresh root in slot 1.
        iCount = 0

    End Sub

    ''' <summary>
    ''' iDontAddNewString nonzero makes this a lookup. An absent value then gives 0, as in
    ''' i_StringIsInTrie, and the tree is not changed.
    ''' </summary>
    Public Function i_GetTriePositionForUInt64(ByRef iNew As ULong, ByRef iArray() As ULong, ByRef iLessPointer() As Integer, ByRef iMorePointer() As Integer, ByRef iLastElement As Integer, Optional ByRef iDontAddNewString As Integer = 0) As Integer
        'Maintains the values seen so far in iArray and their relationships in iLessPointer and iMorePointer. On exit, returns the array position of the value

        'When called, iLastElement is the number of elements in the array at that time. On exit, there are either iLastElement elements
        '(if the value was already in the array) or iLastElement - 1 elements (if the value was inserted into the array)

        Dim iIndex As Integer
        If iLastElement = 0 Then
            ' Any nonzero value counts as True here, not only 1.
            If iDontAddNewString Then
                Return (0)
            End If
            iLastElement = 1
            iArray(iLastElement) = iNew
            iLessPointer(iLastElement) = 0
            iMorePointer(iLastElement) = 0
            Return (1)
        End If
        iIndex = 1
        Do
            Dim iOriginal As Integer
            iOriginal = iIndex

            ' The comparison is unsigned. Values above Long.MaxValue sort after all smaller ones,
            ' not before them as they would as signed numbers.
            If iNew < iArray(iIndex) Then

                iIndex = iLessPointer(iIndex)
                If iIndex = 0 Then

                    If iDontAddNewString Then
                        Return (0)
                    End If
                    iLastElement = iLastElement + 1
                    iArray(iLastElement) = iNew
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iLessPointer(iOriginal) = iLastElement
                    Return (iLastElement)

                End If

            ElseIf iNew > iArray(iIndex) Then

                iIndex = iMorePointer(iIndex)
                If iIndex = 0 Then

                    If iDontAddNewString Then
                        Return (0)
                    End If
                    iLastElement = iLastElement + 1
                    iArray(iLastElement) = iNew
                    iLessPointer(iLastElement) = 0
                    iMorePointer(iLastElement) = 0
                    iMorePointer(iOriginal) = iLastElement
                    Return (iLastElement)

                End If

            Else

                'Found it!
                Return (iIndex)

            End If
        Loop

    End Function

End Module
