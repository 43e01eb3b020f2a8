''' <summary>
''' Provides recursive quicksorts over 1-based array ranges l..r in three styles: sorting values in
''' place, sorting a key array while one or two companion arrays are swapped alongside it, and
''' sorting only an index array so the data array keeps its order and data(index(i)) comes out
''' ordered. Each sort takes the middle element as pivot, partitions with two converging scans and
''' recurses on both sides. Helpers fill identity index arrays before calling an index sort, then
''' search, rank, invert or print through that index. The file routines read lines into an array,
''' sort it with QuickSortStrings and write it back. Index-based results are positions within the
''' index array, so callers map them through the index to reach the data.
''' </summary>
Module Sort
    ''' <summary>
    ''' Sorts iArray(l..r) ascending in place. The pivot value s is copied before partitioning, so
    ''' later swaps cannot change it. l and r are never assigned, so the caller's bounds stay intact
    ''' despite ByRef.
    ''' </summary>
    Public Sub QuickSortNumbers(ByRef iArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer

        i = l
        j = r
        ' (l + r) / 2 is floating division, and the result is rounded to the nearest even integer
        ' when used as an index: (1+4)/2 = 2.5 gives 2 and (2+5)/2 = 3.5 gives 4. Either way the
        ' pivot lies inside l..r.
        s = iArray((l + r) / 2)
        Do While i <= j
            ' Scan right past elements smaller than the pivot; the i < r bound keeps the scan
            ' inside the range.
            Do While ((iArray(i) < s) And (i < r))
                i = i + 1
            Loop
            ' Scan left past elements larger than the pivot. Elements equal to it stop both scans,
            ' so runs of equal values are split between the two halves instead of all landing on
            ' one side.
            Do While ((s < iArray(j)) And (j > l))
                j = j - 1
            Loop
            ' When the scans have not crossed, swap the out-of-place pair and step past both. When
            ' i = j the element is swapped with itself and both indices still move, which is what
            ' ends the loop.
            If i <= j Then
                t = iArray(i)
                iArray(i) = iArray(j)
                iArray(j) = t
                i = i + 1
                j = j - 1
            End If
        Loop
        ' After the loop j < i. l..j holds values no larger than the pivot and i..r values no
        ' smaller, so each side is sorted on its own, and a side with fewer than two elements is
        ' skipped.
        If l < j Then QuickSortNumbers(iArray, l, j)
        If i < r Then QuickSortNumbers(iArray, i, r)


    End Sub
    ''' <summary>
    ''' Double version of the in-place ascending sort. It swaps only when i &lt; j but still steps
    ''' both indices when i = j, which gives the same partition as the Integer version.
    ''' </summary>
    Public Sub QuickSortNumbers(ByRef fArray() As Double, ByRef l As Integer, ByRef r As Integer)
        Dim t As Double
        Dim i As Integer
        Dim j As Integer
        Dim s As Double

        i = l
        j = r
        s = fArray((l + r) / 2)
        Do While i <= j
            Do While ((fArray(i) < s) And (i < r))
                i = i + 1
            Loop
            Do While ((s < fArray(j)) And (j > l))
                j = j - 1
            Loop
            If i < j Then
                t = fArray(i)
                fArray(i) = fArray(j)
                fArray(j) = t
            End If
            If Not i > j Then
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbers(fArray, l, j)
        If i < r Then QuickSortNumbers(fArray, i, r)
    End Sub
    ''' <summary>
    ''' Sorts only iIndexArray(l..r) so that dArray(iIndexArray(l..r)) is in chronological order;
    ''' dArray is read but never changed. iIndexArray must already hold valid positions into dArray,
    ''' usually an identity filled by the caller.
    ''' </summary>
    Public Sub QuickSortDateViaIndex(ByRef dArray() As Date, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Date

        i = l
        j = r
        ' The pivot is the date reached through the middle index entry, not dArray's own middle
        ' element.
        s = dArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((dArray(iIndexArray(i)) < s) And (i < r))
                i = i + 1
            Loop
            Do While ((s < dArray(iIndexArray(j))) And (j > l))
                j = j - 1
            Loop
            If i < j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
            End If
            If Not i > j Then
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortDateViaIndex(dArray, iIndexArray, l, j)
        If i < r Then QuickSortDateViaIndex(dArray, iIndexArray, i, r)
    End Sub
    ''' <summary>
    ''' Same index-only ascending sort as QuickSortDateViaIndex, comparing unsigned 64-bit values.
    ''' </summary>
    Public Sub QuickSortUInt64ViaIndex(ByRef uiArray() As UInt64, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As UInt64

        i = l
        j = r
        s = uiArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((uiArray(iIndexArray(i)) < s) And (i < r))
                i = i + 1
            Loop
            Do While ((s < uiArray(iIndexArray(j))) And (j > l))
                j = j - 1
            Loop
            If i < j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
            End If
            If Not i > j Then
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortUInt64ViaIndex(uiArray, iIndexArray, l, j)
        If i < r Then QuickSortUInt64ViaIndex(uiArray, iIndexArray, i, r)
    End Sub
    ''' <summary>
    ''' Sorts two parallel arrays together by the composite key (fMainArray, iSecondArray)
    ''' ascending: the Single decides first and the Integer breaks ties. Both arrays are swapped at
    ''' the same positions, so each pair stays aligned.
    ''' </summary>
    Public Sub QuickSortNumbersWithNumbers(ByRef fMainArray() As Single, ByRef iSecondArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer, k As Single
        Dim fT As Single
        i = l
        j = r
        ' The pivot is the pair (k, s) taken from the same middle slot, with the index rounded as
        ' in QuickSortNumbers.
        k = fMainArray((l + r) / 2)
        s = iSecondArray((l + r) / 2)
        Do While i <= j
            ' An element counts as smaller than the pivot if its main value is smaller, or equal
            ' with a smaller second value. With pivot (2.0, 5), the element (2.0, 3) is passed,
            ' but (2.0, 7) stops the scan.
            Do While ((fMainArray(i) < k Or (fMainArray(i) = k And iSecondArray(i) < s)) And (i < r))
                i = i + 1
            Loop
            Do While ((k < fMainArray(j) Or (fMainArray(j) = k And iSecondArray(j) > s)) And (j > l))
                j = j - 1
            Loop
            If i < j Then
                t = iSecondArray(i)
                fT = fMainArray(i)
                iSecondArray(i) = iSecondArray(j)
                fMainArray(i) = fMainArray(j)
                iSecondArray(j) = t
                fMainArray(j) = fT
            End If
            If Not i > j Then
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersWithNumbers(fMainArray, iSecondArray, l, j)
        If i < r Then QuickSortNumbersWithNumbers(fMainArray, iSecondArray, i, r)


    End Sub
    ''' <summary>
    ''' Variant of the composite-key sort with an Integer main key and a Double tie-breaker; both
    ''' arrays are swapped together.
    ''' </summary>
    Public Sub QuickSortNumbersWithNumbers(ByRef iMainArray() As Integer, ByRef fSecondArray() As Double, ByRef l As Integer, ByRef r As Integer)
        Dim s, fT As Double
        Dim t, i, j, k As Integer
        i = l
        j = r
        k = iMainArray((l + r) / 2)
        s = fSecondArray((l + r) / 2)
        Do While i <= j
            Do While ((iMainArray(i) < k Or (iMainArray(i) = k And fSecondArray(i) < s)) And (i < r))
                i = i + 1
            Loop
            Do While ((k < iMainArray(j) Or (iMainArray(j) = k And fSecondArray(j) > s)) And (j > l))
                j = j - 1
            Loop
            If i < j Then
                fT = fSecondArray(i)
                t = iMainArray(i)
                fSecondArray(i) = fSecondArray(j)
                iMainArray(i) = iMainArray(j)
                fSecondArray(j) = fT
                iMainArray(j) = t
            End If
            If Not i > j Then
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersWithNumbers(iMainArray, fSecondArray, l, j)
        If i < r Then QuickSortNumbersWithNumbers(iMainArray, fSecondArray, i, r)


    End Sub

    ''' <summary>
    ''' Sorts sArray(l..r) in place with StrComp. vbCompareType is passed to StrComp as its compare
    ''' method, 0 for binary (character code) order and 1 for case-insensitive text order, and it is
    ''' handed on to each recursive call.
    ''' </summary>
    Public Sub QuickSortStrings(ByRef sArray() As String, ByRef l As Integer, ByRef r As Integer, Optional ByRef vbCompareType As Integer = 0)
        Dim t As String
        Dim i As Integer
        Dim j As Integer
        Dim s As String

        i = l
        j = r
        s = sArray((l + r) / 2)
        Do While i <= j
            ' StrComp returns -1, 0 or 1, so = -1 means the element sorts strictly before the
            ' pivot. Equal strings stop the scan, as in the numeric sorts.
            Do While ((StrComp(sArray(i), s, vbCompareType) = -1) And (i < r))
                i += 1
            Loop
            Do While ((StrComp(s, sArray(j), vbCompareType) = -1) And (j > l))
                j -= 1
            Loop
            If i <= j Then
                t = sArray(i)
                sArray(i) = sArray(j)
                sArray(j) = t
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortStrings(sArray, l, j, vbCompareType)
        If i < r Then QuickSortStrings(sArray, i, r, vbCompareType)
    End Sub
    ''' <summary>
    ''' Sorts sArray(l..r) ascending in binary StrComp order and applies each swap to iArray too, so
    ''' iArray(k) stays paired with sArray(k).
    ''' </summary>
    Public Sub QuickSortStringsWithNumbers(ByRef sArray() As String, ByRef iArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As String
        Dim q As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As String
        i = l
        j = r
        s = sArray((l + r) / 2)
        Do While i <= j
            Do While ((StrComp(sArray(i), s) = -1) And (i < r))
                i = i + 1
            Loop
            Do While ((StrComp(s, sArray(j)) = -1) And (j > l))
                j = j - 1
            Loop
            If i <= j Then
                t = sArray(i)
                q = iArray(i)
                sArray(i) = sArray(j)
                iArray(i) = iArray(j)
                sArray(j) = t
                iArray(j) = q
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortStringsWithNumbers(sArray, iArray, l, j)
        If i < r Then QuickSortStringsWithNumbers(sArray, iArray, i, r)
    End Sub
    ''' <summary>
    ''' Index-only string sort: it reorders iIndexArray(l..r) so that sArray(iIndexArray(l..r)) is
    ''' in binary StrComp order and leaves sArray unchanged. This is the order the binary searches
    ''' further down expect.
    ''' </summary>
    Public Sub QuickSortStringsViaIndex(ByRef sArray() As String, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As String

        i = l
        j = r
        s = sArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((StrComp(sArray(iIndexArray(i)), s) = -1) And (i < r))
                i += 1
            Loop
            Do While ((StrComp(s, sArray(iIndexArray(j))) = -1) And (j > l))
                j -= 1
            Loop
            If i <= j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortStringsViaIndex(sArray, iIndexArray, l, j)
        If i < r Then QuickSortStringsViaIndex(sArray, iIndexArray, i, r)
    End Sub
    ''' <summary>
    ''' The key is iArray; the strings only follow it, and entries with equal numbers end up in no
    ''' particular order.
    ''' </summary>
    Public Sub QuickSortNumbersWithStrings(ByRef sArray() As String, ByRef iArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        'Second array is sorted from high to low
        'quick sort of array of numbers as integers
        Dim t As String
        Dim q As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer

        i = l
        j = r
        s = iArray((l + r) / 2)
        Do While i <= j
            ' The comparisons are reversed from the ascending sorts: i skips values larger than
            ' the pivot and j skips smaller ones, so the largest values collect at l.
            Do While ((iArray(i) > s) And (i < r))
                i = i + 1
            Loop
            Do While ((s > iArray(j)) And (j > l))
                j = j - 1
            Loop
            If i <= j Then
                t = sArray(i)
                q = iArray(i)
                sArray(i) = sArray(j)
                iArray(i) = iArray(j)
                sArray(j) = t
                iArray(j) = q
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersWithStrings(sArray, iArray, l, j)
        If i < r Then QuickSortNumbersWithStrings(sArray, iArray, i, r)
    End Sub
    ''' <summary>
    ''' Double-keyed version of the descending sort above, with sArray carried along.
    ''' </summary>
    Public Sub QuickSortNumbersWithStrings(ByRef sArray() As String, ByRef fArrayToSort() As Double, ByRef l As Integer, ByRef r As Integer)
        'Second array is sorted from high to low
        Dim t As String
        Dim q As Double
        Dim i As Integer
        Dim j As Integer
        Dim s As Double

        i = l
        j = r
        s = fArrayToSort((l + r) / 2)
        Do While i <= j
            Do While ((fArrayToSort(i) > s) And (i < r))
                i = i + 1
            Loop
            Do While ((s > fArrayToSort(j)) And (j > l))
                j = j - 1
            Loop
            If i <= j Then
                t = sArray(i)
                q = fArrayToSort(i)
                sArray(i) = sArray(j)
                fArrayToSort(i) = fArrayToSort(j)
                sArray(j) = t
                fArrayToSort(j) = q
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersWithStrings(sArray, fArrayToSort, l, j)
        If i < r Then QuickSortNumbersWithStrings(sArray, fArrayToSort, i, r)
    End Sub
    ''' <summary>
    ''' Ascending sort of two Integer arrays by the key (iMainArray, iSecondArray), swapping both at
    ''' the same positions. When the second values are distinct, as with the identity index passed
    ''' by PrintStringFrequencyArrayLargestFirst, no two keys are equal and the final order is fully
    ''' determined.
    ''' </summary>
    Public Sub QuickSortNumbersWithNumbers(ByRef iMainArray() As Integer, ByRef iSecondArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t, it, q, i, j, k As Integer
        i = l
        j = r
        k = iMainArray((l + r) / 2)
        it = iSecondArray((l + r) / 2)
        Do While i <= j
            Do While ((iMainArray(i) < k Or (iMainArray(i) = k And iSecondArray(i) < it)) And (i < r))
                i = i + 1
            Loop
            Do While ((k < iMainArray(j) Or (iMainArray(j) = k And iSecondArray(j) > it)) And (j > l))
                j = j - 1
            Loop
            If Not i > j Then
                t = iSecondArray(i)
                q = iMainArray(i)
                iSecondArray(i) = iSecondArray(j)
                iMainArray(i) = iMainArray(j)
                iSecondArray(j) = t
                iMainArray(j) = q
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersWithNumbers(iMainArray, iSecondArray, l, j)
        If i < r Then QuickSortNumbersWithNumbers(iMainArray, iSecondArray, i, r)
    End Sub
    ''' <summary>
    ''' Uses the same composite key as the two-array overload. iThirdArray plays no part in the
    ''' comparisons and is only swapped along with the others.
    ''' </summary>
    Public Sub QuickSortNumbersWithNumbers(ByRef iMainArray() As Integer, ByRef iSecondArray() As Integer, ByRef iThirdArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        '               NOTE: SORTS ALL ARRAYS SIMULTANEOUSLY!!!
        Dim t, it, q, im, i, j, k As Integer
        i = l
        j = r
        k = iMainArray((l + r) / 2)
        it = iSecondArray((l + r) / 2)
        Do While i <= j
            Do While ((iMainArray(i) < k Or (iMainArray(i) = k And iSecondArray(i) < it)) And (i < r))
                i = i + 1
            Loop
            Do While ((k < iMainArray(j) Or (iMainArray(j) = k And iSecondArray(j) > it)) And (j > l))
                j = j - 1
            Loop
            If Not i > j Then
                t = iMainArray(i)
                q = iSecondArray(i)
                im = iThirdArray(i)
                iMainArray(i) = iMainArray(j)
                iSecondArray(i) = iSecondArray(j)
                iThirdArray(i) = iThirdArray(j)
                iMainArray(j) = t
                iSecondArray(j) = q
                iThirdArray(j) = im
                i += 1
                j -= 1
            End If
        Loop
        If l < j Then QuickSortNumbersWithNumbers(iMainArray, iSecondArray, iThirdArray, l, j)
        If i < r Then QuickSortNumbersWithNumbers(iMainArray, iSecondArray, iThirdArray, i, r)
    End Sub
    ''' <summary>
    ''' Prints frequency/string pairs from the highest frequency down. The sort reorders iFreq in
    ''' place, while sArray keeps its order and is reached through iIndex.
    ''' </summary>
    Public Sub PrintStringFrequencyArrayLargestFirst(ByRef iOutputFileNumber As Integer, ByRef sArray() As String, ByRef iFreq() As Integer, ByRef iLastElement As Integer, Optional ByRef iMinFrequencyToPrint As Integer = 0)
        ' iIndex is dimensioned 0..iLastElement; slot 0 is unused because the data is 1-based.
        Dim iIndex(iLastElement) As Integer
        Dim i, j As Integer
        For i = 1 To iLastElement
            iIndex(i) = i
        Next i
        ' Sorts by frequency with the original position as tie-breaker. Afterwards iFreq(i) is the
        ' i-th smallest frequency and iIndex(i) says which sArray entry it belonged to.
        ' Frequencies 3, 5, 3 for a, b, c sort to the pairs (3,1), (3,3), (5,2).
        QuickSortNumbersWithNumbers(iFreq, iIndex, 1, iLastElement)
        ' Walking from the end gives descending frequency. In the example the lines printed are 5
        ' b, 3 c, 3 a, so tied entries come out in reverse original order.
        For i = iLastElement To 1 Step -1
            j = iIndex(i)
            ' Each later entry has a frequency no larger than this one, so the first entry below
            ' the threshold ends the whole listing.
            If iFreq(i) < iMinFrequencyToPrint Then Exit Sub
            ' Each output line is the frequency, a tab and the string, written to an already-open
            ' file number.
            PrintLine(iOutputFileNumber, Format(iFreq(i), "") & vbTab & sArray(j))
        Next i
    End Sub
    ''' <summary>
    ''' Index-only ascending Integer sort; iArray is never written.
    ''' </summary>
    Public Sub QuickSortNumbersViaIndex(ByRef iArray() As Integer, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        'quick sort of array of numbers as integers
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer

        i = l
        j = r
        s = iArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((iArray(iIndexArray(i)) < s) And (i < r))
                i += 1
            Loop
            Do While ((s < iArray(iIndexArray(j))) And (j > l))
                j -= 1
            Loop
            If Not i > j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersViaIndex(iArray, iIndexArray, l, j)
        If i < r Then QuickSortNumbersViaIndex(iArray, iIndexArray, i, r)
    End Sub
    ''' <summary>
    ''' Index-only descending Integer sort: the largest value ends up referenced by iIndexArray(l).
    ''' </summary>
    Public Sub QuickSortNumbersDescendingViaIndex(ByRef iArray() As Integer, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        'quick sort of array of numbers as integers
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer

        i = l
        j = r
        s = iArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((iArray(iIndexArray(i)) > s) And (i < r))
                i += 1
            Loop
            Do While ((s > iArray(iIndexArray(j))) And (j > l))
                j -= 1
            Loop
            If i < j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
            End If
            If Not i > j Then
                i += 1
                j -= 1
            End If
        Loop
        If l < j Then QuickSortNumbersDescendingViaIndex(iArray, iIndexArray, l, j)
        If i < r Then QuickSortNumbersDescendingViaIndex(iArray, iIndexArray, i, r)
    End Sub
    ''' <summary>
    ''' Builds the inverse of a permutation of 1..iTotalNumbers, so that
    ''' iPermutationInverse(iPermutation(k)) = k. For example, (3, 1, 2) gives (2, 3, 1).
    ''' </summary>
    Public Sub PermutationInverse(ByRef iPermutation() As Integer, ByRef iPermutationInverse() As Integer, _
                                  ByRef iTotalNumbers As Integer)
        Dim l As Integer
        ' UBound fails on an array that was never dimensioned. Errors are ignored for this one
        ' call, which leaves l at 0, so such an array is then allocated by the ReDim below.
        On Error Resume Next
        l = UBound(iPermutationInverse)
        On Error GoTo 0
        If l < iTotalNumbers Then
            ' ReDim without Preserve discards whatever the array held; slot 0 stays unused.
            ReDim iPermutationInverse(iTotalNumbers)
        End If
        For l = 1 To iTotalNumbers
            ' If a value occurs twice, the later position overwrites the earlier one and some
            ' other slot keeps an older value, which the check below detects.
            iPermutationInverse(iPermutation(l)) = l
        Next l
        For l = 1 To iTotalNumbers
            ' Checks the round trip for every k. Only the first failure is reported, and then the
            ' loop stops.
            If iPermutation(iPermutationInverse(l)) <> l Then
                MsgBox("Caculation of Permutation inverse failed!")
                Exit For
            End If
        Next l
    End Sub
    ''' <summary>
    ''' Index-only ascending Single sort; AssignRanksToListOfNumbers uses it to order positions by
    ''' rank.
    ''' </summary>
    Public Sub QuickSortSingleViaIndex(ByRef fArray() As Single, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Single

        i = l
        j = r
        s = fArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((fArray(iIndexArray(i)) < s) And (i < r))
                i += 1
            Loop
            Do While ((s < fArray(iIndexArray(j))) And (j > l))
                j -= 1
            Loop
            If Not i > j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortSingleViaIndex(fArray, iIndexArray, l, j)
        If i < r Then QuickSortSingleViaIndex(fArray, iIndexArray, i, r)
    End Sub
    ''' <summary>
    ''' Index-only descending Double sort; the data array is only read.
    ''' </summary>
    Public Sub QuickSortDoubleViaIndexDescending(ByRef fArray() As Double, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Double


        i = l
        j = r
        s = fArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((fArray(iIndexArray(i)) > s) And (i < r))
                i += 1
            Loop
            Do While ((s > fArray(iIndexArray(j))) And (j > l))
                j -= 1
            Loop
            If Not i > j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortDoubleViaIndexDescending(fArray, iIndexArray, l, j)
        If i < r Then QuickSortDoubleViaIndexDescending(fArray, iIndexArray, i, r)
    End Sub
    ''' <summary>
    ''' Index-only ascending Double sort; the data array is only read.
    ''' </summary>
    Public Sub QuickSortDoubleViaIndex(ByRef fArray() As Double, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Double


        i = l
        j = r
        s = fArray(iIndexArray((l + r) / 2))
        Do While i <= j
            Do While ((fArray(iIndexArray(i)) < s) And (i < r))
                i += 1
            Loop
            Do While ((s < fArray(iIndexArray(j))) And (j > l))
                j -= 1
            Loop
            If Not i > j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortDoubleViaIndex(fArray, iIndexArray, l, j)
        If i < r Then QuickSortDoubleViaIndex(fArray, iIndexArray, i, r)
    End Sub

    ''' <summary>
    ''' Collects the names of files matching a Dir pattern into sFileNameArray(1..iFileCount),
    ''' sorted in binary order. Dir runs twice: once to count the matches so the array can be sized,
    ''' and again from the start to fill it.
    ''' </summary>
    Public Sub MakeSortedFileList(ByRef sFileNameWithPattern As String, ByRef sFileNameArray() As String, ByRef iFileCount As Integer)
        Dim sFileName As String
        iFileCount = 0
        sFileName = Dir(sFileNameWithPattern)
        Do While sFileName <> ""
            iFileCount += 1
            ' Dir with no argument continues the previous pattern and returns the next match until
            ' none remain.
            sFileName = Dir()
        Loop
        ' ReDim discards the old contents; index 0 is left unused.
        ReDim sFileNameArray(iFileCount)
        iFileCount = 0
        sFileName = Dir(sFileNameWithPattern)
        Do While sFileName <> ""
            iFileCount += 1
            sFileNameArray(iFileCount) = sFileName
            sFileName = Dir()
        Loop
        ' With no matches the call gets l = 1 and r = 0. The pivot index 0.5 rounds to 0, which
        ' exists after the ReDim, neither scan runs and no recursion follows, so the list stays
        ' empty.
        QuickSortStrings(sFileNameArray, 1, iFileCount)
    End Sub
    ''' <summary>
    ''' Builds a sorted index over sArray(1..iLastArrayElement) without moving the strings, in the
    ''' form that i_FastFindStringInIndexSortedList and
    ''' i_FastFindStringInIndexSortedListClosestMatch search.
    ''' </summary>
    Public Sub MakeSearchIndexForStringList(ByRef sArray() As String, ByRef iIndex() As Integer, ByVal iLastArrayElement As Integer)
        Dim i As Integer
        ' The index is reallocated only when it is missing or too small. A larger existing index
        ' keeps its extra slots, but slots 1..iLastArrayElement are always overwritten with the
        ' identity before sorting.
        If iIndex Is Nothing OrElse UBound(iIndex) < iLastArrayElement + 1 Then
            ReDim iIndex(iLastArrayElement + 1)
        End If
        For i = 1 To iLastArrayElement
            iIndex(i) = i
        Next i
        QuickSortStringsViaIndex(sArray, iIndex, 1, iLastArrayElement)
    End Sub
    ''' <summary>
    ''' Reads the non-empty lines of a text file, sorts them in binary order and writes them to
    ''' another file. File numbers 1 and 2 are fixed, so they must not be open elsewhere when this
    ''' runs.
    ''' </summary>
    Public Sub ReadFileSortFileSaveFile(ByRef sInputFile As String, ByRef sOutputFile As String)
        Dim sRowString As String
        Dim i, iRowString As Integer
        ' Lines are stored at 1..10000, so at most 10000 non-empty lines fit.
        Dim sRows(10000) As String
        FileOpen(1, sInputFile, OpenMode.Input)         'Open file for input.
        Try
            iRowString = 0
            Do While Not EOF(1)      'Loop until end of file.
                sRowString = LineInput(1)
                ' Empty lines are dropped and do not appear in the output.
                If sRowString <> "" Then
                    iRowString += 1
                    sRows(iRowString) = sRowString
                End If
            Loop
        Finally
            ' Finally closes the input file even when reading throws.
            FileClose(1)            'Close file.
        End Try
        QuickSortStrings(sRows, 1, iRowString)
        FileOpen(2, sOutputFile, OpenMode.Output)
        For i = 1 To iRowString
            PrintLine(2, sRows(i))
        Next i
        FileClose(2)
    End Sub
    ''' <summary>
    ''' Writes the output only if the lines are not already in order; if they are,
    ''' sOutputFileIfSorted is left untouched. It holds up to 100000 non-empty lines at 1..100000.
    ''' </summary>
    Public Sub ReadFileSortFileSaveFile(ByRef sInputFile As String, ByRef sOutputFileIfSorted As String, ByVal bOpenFilesInUTF8 As Boolean)
        Dim sRowString As String
        Dim i, iRowString As Integer
        Dim sRows(100000) As String
        Dim bSortRequired As Boolean
        Dim InFile As System.IO.StreamReader
        Dim OutFile As System.IO.StreamWriter
        Dim oException As System.Exception
        bSortRequired = False
        Try

            ' With bOpenFilesInUTF8 the reader is told to use UTF-8; otherwise the StreamReader
            ' default encoding applies.
            If bOpenFilesInUTF8 Then
                InFile = New System.IO.StreamReader(sInputFile, System.Text.Encoding.UTF8)
            Else
                InFile = New System.IO.StreamReader(sInputFile)
            End If

        Catch oException
            ' If the file cannot be opened, the error is shown and End then stops the whole
            ' application, so nothing after this runs.
            MsgBox("Can't open file " & sInputFile & " perhaps it does not exist or has the wrong character type?" & vbCrLf & oException.Message, , "ReadFileSortFileSaveFile")
            End
        End Try
        sRowString = InFile.ReadLine
        ' ReadLine returns Nothing at the end of the stream, which ends the loop; blank lines are
        ' skipped as in the other overload.
        Do While Not sRowString Is Nothing      'Loop until end of file.
            If sRowString <> "" Then
                iRowString += 1
                sRows(iRowString) = sRowString
            End If
            sRowString = InFile.ReadLine
        Loop
        InFile.Close()    'Close file.
        ' DoEvents lets the Windows Forms message loop process pending events before the sort
        ' starts.
        Application.DoEvents()
        ' Stops at the first adjacent pair that is out of order. With zero or one line the loop
        ' body never runs, so nothing is written.
        For i = 2 To iRowString
            If sRows(i - 1) > sRows(i) Then
                bSortRequired = True
                Exit For
            End If
        Next i
        If Not bSortRequired Then Exit Sub
        QuickSortStrings(sRows, 1, iRowString)
        Try
            If bOpenFilesInUTF8 Then
                ' The second argument False overwrites any existing file instead of appending to
                ' it.
                OutFile = New System.IO.StreamWriter(sOutputFileIfSorted, False, System.Text.Encoding.UTF8)
            Else
                OutFile = New System.IO.StreamWriter(sOutputFileIfSorted, False)
            End If
        Catch oException
            MsgBox("Can't open file " & sOutputFileIfSorted & " for writing" & vbCrLf & oException.Message, , "ReadFileSortFileSaveFile")
            End
        End Try
        For i = 1 To iRowString
            OutFile.WriteLine(sRows(i))
        Next i
        OutFile.Close()
    End Sub
    ''' <summary>
    ''' Returns -1 if iArray(l..r) never decreases and 0 at the first descent, matching the Integer
    ''' values of True and False. Equal neighbours count as ordered, and an empty or one-element
    ''' range returns -1.
    ''' </summary>
    Public Function i_ArrayIsInAscendingOrder(ByRef iArray() As Integer, ByRef l As Integer, ByRef r As Integer) As Integer
        Dim i As Integer
        For i = l + 1 To r
            If iArray(i - 1) > iArray(i) Then Return 0
        Next i
        Return -1
    End Function
    ''' <summary>
    ''' Boolean form of the same check: True unless some element within l..r is greater than the one
    ''' after it.
    ''' </summary>
    Public Function b_ListIsSortedAscending(ByRef iArray() As Integer, ByRef l As Integer, ByRef r As Integer) As Boolean
        Dim i As Integer
        For i = l To r - 1
            If iArray(i) > iArray(i + 1) Then Return False
        Next i
        Return True
    End Function

    ''' <summary>
    ''' Index-only ascending sort by the pair (iArray1, iArray2): iArray2 breaks ties in iArray1,
    ''' and neither data array is modified.
    ''' </summary>
    Public Sub QuickSort2NumbersViaIndex(ByRef iArray1() As Integer, ByRef iArray2() As Integer, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        'quick sort of array of numbers as integers
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s, d As Integer


        i = l
        j = r
        s = iArray1(iIndexArray((l + r) / 2))
        d = iArray2(iIndexArray((l + r) / 2))
        Do While i <= j
            ' With pivot (s, d) = (4, 2), an index whose values are (4, 1) sorts before the pivot
            ' and one with (4, 3) sorts after it.
            Do While (iArray1(iIndexArray(i)) < s Or iArray1(iIndexArray(i)) = s And iArray2(iIndexArray(i)) < d And (i < r))
                i += 1
            Loop
            Do While (s < iArray1(iIndexArray(j)) Or iArray1(iIndexArray(j)) = s And iArray2(iIndexArray(j)) > d And (j > l))
                j -= 1
            Loop
            If i < j Then
                t = iIndexArray(i)
                iIndexArray(i) = iIndexArray(j)
                iIndexArray(j) = t
            End If
            If Not i > j Then
                i += 1
                j -= 1
            End If
        Loop
        If l < j Then QuickSort2NumbersViaIndex(iArray1, iArray2, iIndexArray, l, j)
        If i < r Then QuickSort2NumbersViaIndex(iArray1, iArray2, iIndexArray, i, r)

    End Sub
    ''' <summary>
    ''' Assigns ranks by descending value: the largest value gets rank l, the next l + 1, and tied
    ''' values share the average of their places. fRanks is reallocated and receives one rank per
    ''' position of iArray; iArray itself is not changed.
    ''' </summary>
    Public Sub AssignRanksToListOfNumbers(ByRef iArray() As Integer, ByRef fRanks() As Single, ByRef l As Integer, ByRef r As Integer)
        Dim iIndexArray() As Integer
        Dim i, j As Integer
        Dim bDuplicates As Boolean
        Dim fSum As Single
        Dim iStartDuplicates As Integer

        ' ReDim discards the previous contents of fRanks and sizes both arrays to 0..r.
        ReDim iIndexArray(r), fRanks(r)
        For i = l To r
            iIndexArray(i) = i
        Next i
        ' After this, iIndexArray(i) is the position in iArray holding the i-th largest value,
        ' counting from l.
        Sort.QuickSortNumbersDescendingViaIndex(iArray, iIndexArray, l, r)


        For i = l To r
            ' Each position's rank is its place in the descending order. The index is reset to the
            ' identity so it can be sorted again.
            fRanks(iIndexArray(i)) = i
            iIndexArray(i) = i
        Next i
        ' Sorting the index by these distinct ranks restores the same descending order, in which
        ' equal values lie next to each other.
        Sort.QuickSortSingleViaIndex(fRanks, iIndexArray, l, r)
        'now deal with duplicates
        For i = l To r - 1
            If iArray(iIndexArray(i)) = iArray(iIndexArray(i + 1)) Then
                If bDuplicates Then
                    fSum += fRanks(iIndexArray(i))
                Else
                    bDuplicates = True
                    iStartDuplicates = i
                    fSum = fRanks(iIndexArray(i))
                End If
            Else 'this is last one
                If bDuplicates Then
                    ' The run covers iStartDuplicates..i, so the sum is divided by its length.
                    ' Values 10, 20, 20, 5 at l = 1 first get ranks 3 and 4 for the 10 and the 5,
                    ' while the 20s hold ranks 1 and 2. The run is averaged to (1 + 2) / 2 = 1.5,
                    ' giving 3, 1.5, 1.5, 4.
                    fSum = (fSum + fRanks(iIndexArray(i))) / (i - iStartDuplicates + 1)
                    For j = iStartDuplicates To i
                        fRanks(iIndexArray(j)) = fSum
                    Next j
                    bDuplicates = False
                Else 'nothing to do, the rank was already assigned
                End If
            End If
        Next i
        ' A run that reaches r is never closed inside the loop, so it is averaged here, including
        ' the last element.
        If bDuplicates Then
            fSum = (fSum + fRanks(iIndexArray(r))) / (r - iStartDuplicates + 1)
            For j = iStartDuplicates To r
                fRanks(iIndexArray(j)) = fSum
            Next j
        End If
    End Sub


    ''' <summary>
    ''' Binary search for sStringToMatch among sUnsortedArray(iSortedIndex(l..r)), which must be in
    ''' binary StrComp order, as MakeSearchIndexForStringList builds it. It returns the position
    ''' within iSortedIndex, not within sUnsortedArray, or -1 when the string is absent.
    ''' </summary>
    Public Function i_FastFindStringInIndexSortedList(ByRef sStringToMatch As String, ByRef sUnsortedArray() As String, ByRef iSortedIndex() As Integer, ByRef l As Integer, ByRef r As Integer) As Integer
        Dim il, ir, i As Integer
        il = l
        ir = r
        ' The ends il and ir are only moved inside the loop, never compared. The loop stops when
        ' they are adjacent or equal, and both ends are checked directly afterwards.
        Do While ir - il > 1
            ' While ir - il is at least 2, the rounded midpoint lies strictly between them: il =
            ' 1, ir = 4 gives 2.5, rounded to 2. So the bracket always shrinks.
            i = (il + ir) / 2
            Select Case StrComp(sStringToMatch, sUnsortedArray(iSortedIndex(i)))
                Case 1
                    il = i
                Case -1
                    ir = i
                Case 0
                    Return i
            End Select
        Loop
        ' With l = r the loop is skipped and only this check decides the result.
        If sStringToMatch = sUnsortedArray(iSortedIndex(il)) Then Return il
        If sStringToMatch = sUnsortedArray(iSortedIndex(ir)) Then Return ir
        Return -1
    End Function
    ''' <summary>
    ''' Reallocates iIndexArray to 0..r + 1, discarding its contents, fills l..r with the identity
    ''' and sorts it by the pair (iArray1, iArray2).
    ''' </summary>
    Public Sub MakeIndexFor2NumbersSorted(ByRef iArray1() As Integer, ByRef iArray2() As Integer, ByRef iIndexArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        Dim i As Integer
        ReDim iIndexArray(r + 1)
        For i = l To r
            iIndexArray(i) = i
        Next i
        QuickSort2NumbersViaIndex(iArray1, iArray2, iIndexArray, l, r)
    End Sub
    ''' <summary>
    ''' Ascending sort keyed on iMainArray alone; iSecondArray and iThirdArray are swapped alongside
    ''' it. Entries with equal main values end up in no particular order.
    ''' </summary>
    Public Sub QuickSortNumbersWith2NumbersAscending(ByRef iMainArray() As Integer, ByRef iSecondArray() As Integer, ByRef iThirdArray() As Integer, ByRef l As Integer, ByRef r As Integer)
        'quick sort of array of numbers as integers
        Dim t As Integer
        Dim [iS], iT As Integer
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer

        i = l
        j = r
        s = iMainArray((l + r) / 2)
        Do While i <= j
            Do While ((iMainArray(i) < s) And (i < r))
                i += 1
            Loop
            Do While ((s < iMainArray(j)) And (j > l))
                j -= 1
            Loop
            If i < j Then
                [iS] = iSecondArray(i)
                iT = iThirdArray(i)
                t = iMainArray(i)
                iSecondArray(i) = iSecondArray(j)
                iThirdArray(i) = iThirdArray(j)
                iMainArray(i) = iMainArray(j)
                iSecondArray(j) = [iS]
                iThirdArray(j) = iT
                iMainArray(j) = t
            End If
            If Not i > j Then
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersWith2NumbersAscending(iMainArray, iSecondArray, iThirdArray, l, j)
        If i < r Then QuickSortNumbersWith2NumbersAscending(iMainArray, iSecondArray, iThirdArray, i, r)
    End Sub
    ''' <summary>
    ''' Same as the overload above, with a Single third array carried along.
    ''' </summary>
    Public Sub QuickSortNumbersWith2NumbersAscending(ByRef iMainArray() As Integer, ByRef iSecondArray() As Integer, ByRef fThirdArray() As Single, ByRef l As Integer, ByRef r As Integer)
        Dim t As Integer
        Dim q As Integer
        Dim fS As Single
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer

        i = l
        j = r
        s = iMainArray((l + r) / 2)
        Do While i <= j
            Do While ((iMainArray(i) < s) And (i < r))
                i += 1
            Loop
            Do While ((s < iMainArray(j)) And (j > l))
                j -= 1
            Loop
            If i < j Then
                t = iSecondArray(i)
                fS = fThirdArray(i)
                q = iMainArray(i)
                iSecondArray(i) = iSecondArray(j)
                fThirdArray(i) = fThirdArray(j)
                iMainArray(i) = iMainArray(j)
                iSecondArray(j) = t
                fThirdArray(j) = fS
                iMainArray(j) = q
            End If
            If Not i > j Then
                i = i + 1
                j = j - 1
            End If
        Loop
        If l < j Then QuickSortNumbersWith2NumbersAscending(iMainArray, iSecondArray, fThirdArray, l, j)
        If i < r Then QuickSortNumbersWith2NumbersAscending(iMainArray, iSecondArray, fThirdArray, i, r)
    End Sub
    ''' <summary>
    ''' Same binary search as i_FastFindStringInIndexSortedList, but without an exact match it
    ''' returns ir, the upper end of the final bracket, instead of -1. When the target falls between
    ''' the strings at il and ir, that is the position of the first string after it.
    ''' </summary>
    Public Function i_FastFindStringInIndexSortedListClosestMatch(ByRef sStringToMatch As String, ByRef sUnsortedArray() As String, ByRef iSortedIndex() As Integer, ByRef l As Integer, ByRef r As Integer) As Integer
        Dim il, ir, i As Integer
        il = l
        ir = r
        Do While ir - il > 1
            i = (il + ir) / 2
            Select Case StrComp(sStringToMatch, sUnsortedArray(iSortedIndex(i)))
                Case 1
                    il = i
                Case -1
                    ir = i
                Case 0
                    Return i
            End Select
        Loop
        If sStringToMatch = sUnsortedArray(iSortedIndex(il)) Then Return il
        ' ir is returned without being compared. It may itself be an exact match, and when the
        ' target sorts before every entry and r > l, the result is l + 1.
        Return ir
    End Function
    ''' <summary>
    ''' Writes iInvertedIndex(iIndex(i)) = i for i in iFirst..iLast, so the inverse maps a data
    ''' position back to its place in the index. Unlike PermutationInverse it neither resizes nor
    ''' checks, so iInvertedIndex must already be large enough for every value in iIndex.
    ''' </summary>
    Public Sub InvertIndex(ByRef iIndex() As Integer, ByRef iInvertedIndex() As Integer, iFirst As Integer, iLast As Integer)
        Dim i As Integer
        For i = iFirst To iLast
            iInvertedIndex(iIndex(i)) = i
        Next i
    End Sub

End Module
