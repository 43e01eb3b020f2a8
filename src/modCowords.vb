Option Strict Off
Option Explicit On

Imports System.IO

Module modCowords

Private Const TOTAL_TIME_WORDS As Short = 39
Private sgTimeWord(TOTAL_TIME_WORDS) As String

    ''' <summary>
    ''' Arrays are 1-based with index 0 unused. iClusterMembership is reallocated here, so any
    ''' contents the caller passed in are discarded.
    ''' </summary>
    Public Sub ClusterWordsByItemMembership(ByRef iWordID() As Integer, ByRef iWordPeakDay() As Integer, ByRef iClusterMembership() As Integer, ByRef iWordCount As Integer, ByRef iMaxWordDistance As Integer, ByRef fProportionOfMatchesToCluster As Double, ByRef sClusterInfo As String)

        Dim iWordIDCopy(iWordCount) As Integer
        Dim iOriginalPosition(iWordCount) As Integer
        Dim iSortedToOriginalPosition() As Integer
        Dim iWordCoCount(iWordCount) As Integer

        Dim i, j As Integer
        Dim iWordToMatchPos As Integer
        Dim iOtherWordPos As Integer
        Dim sPreferredWordListFileName As String
        Dim sOutputFolder As String
        Dim iDirNumber As Integer = 0

        'Initialise cluster membership array
        ReDim iClusterMembership(iWordCount)

        ' Only the copy is sorted, so iWordID keeps the order that decides which words seed
        ' clusters.
        For i = 1 To iWordCount
            iWordIDCopy(i) = iWordID(i)
            iOriginalPosition(i) = i
        Next i
        'Sort copy of word ID array into dictionary order along with the original Word ID position
        Call QuickSortNumbersWithNumbers(iWordIDCopy, iOriginalPosition, 1, iWordCount)

        'Next, find original position of words in sorted word ID array
        Call PermutationInverse(iOriginalPosition, iSortedToOriginalPosition, iWordCount)

        'Get storage directory for this word list
        Do While Directory.Exists(sgRSSDataFolder & sgActiveProject & "coword list" & Format(iDirNumber))
            ' Picks the first numbered folder that does not exist yet, so reports from earlier
            ' runs are not overwritten.
            iDirNumber += 1
        Loop
        sOutputFolder = sgRSSDataFolder & sgActiveProject & "coword list" & Format(iDirNumber)

        'save details of cluster analysis
        On Error Resume Next
        ' Any MkDir error is ignored, and normal error handling resumes on the next line.
        MkDir(sOutputFolder)
        On Error GoTo 0
        FileOpen(2, sOutputFolder & "\0info.txt", OpenMode.Output)
        PrintLine(2, sClusterInfo)
        FileClose(2)


        'Now use Word ID list as the list of preferred words. For each one, if not in a cluster then start a new cluster with that word.
        For i = 1 To iWordCount
            ' Words are taken in the caller's order, so earlier words become seeds and a word
            ' joins the first seed it matches. Membership holds the seed's word ID, with 0 meaning
            ' not yet clustered.
            If iClusterMembership(i) = 0 Then
                'Not yet in a cluster
                'Determine filename to store index pages
                sPreferredWordListFileName = sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(iWordPeakDay(i)) & "\index.raw.page"

                'find existing clusters for this word
                iWordToMatchPos = iSortedToOriginalPosition(i)

                ' Passing True (-1) as the initialise flag reallocates iWordCoCount, so counts
                ' from the previous seed are discarded.
                Call BuildCowordArray(iWordIDCopy, iWordCount, iWordToMatchPos, iWordCoCount, True, iMaxWordDistance, sPreferredWordListFileName)


                'Write details of matching to file
                Call PrintCowordArray(iWordIDCopy, iWordCount, iWordToMatchPos, iWordCoCount, True, iMaxWordDistance, sPreferredWordListFileName, fProportionOfMatchesToCluster, sOutputFolder & "\" & Format(i) & ".txt")


                'Make this word the cluster seed
                iClusterMembership(i) = iWordID(i)

                'see if any other words cluster together with it
                If iWordCoCount(iWordToMatchPos) > 0 Then
                    'yes, at least one other word matched with it
                    For j = i + 1 To iWordCount
                        ' iWordCoCount is indexed by position in the sorted copy, so word j's
                        ' original position is mapped to that position.
                        iOtherWordPos = iSortedToOriginalPosition(j)
                        'check if word j sufficiently matches with the cluster seed
                        If iClusterMembership(j) = 0 Then
                            'word J not yet assigned to a cluster
                            If iWordCoCount(iOtherWordPos) >= fProportionOfMatchesToCluster * iWordCoCount(iWordToMatchPos) Then
                                'it sufficiently matches
                                iClusterMembership(j) = iWordID(i)
                            End If
                        End If
                    Next j
                End If

            End If
        Next i

    End Sub

    ''' <summary>
    ''' Writes one report: a header of settings, then one tab-separated line per sorted position
    ''' giving its co-occurrence count, word ID and word.
    ''' </summary>
    Private Sub PrintCowordArray(ByRef iWordIDSorted() As Integer, ByRef iWordCount As Integer, ByRef iWordToMatchPos As Integer, ByRef iCoWordCount() As Integer, ByRef iInitialiseArrayAsZero As Integer, ByRef iMaxWordDistance As Integer, ByRef sBaseFileName As String, ByRef fProportionOfMatchesToCluster As Double, ByRef sOutputFileNameAndPath As String)

        Dim i As Integer

        FileOpen(1, sOutputFileNameAndPath, OpenMode.Output)

        PrintLine(1, "BaseFileName: " & sBaseFileName)
        PrintLine(1, "MaxWordDistance: " & Format(iMaxWordDistance))
        PrintLine(1, "WordToMatchPos: " & Format(iWordToMatchPos) & " = " & sgVocab(iWordIDSorted(iWordToMatchPos)))
        PrintLine(1, "ProportionOfMatchesToCluster: " & Format(fProportionOfMatchesToCluster, "0.000"))
        PrintLine(1, " CoWordCount()" & vbTab & "i" & vbTab & " WordIDSorted()" & vbTab & "word")

        For i = 1 To iWordCount
            PrintLine(1, Format(iCoWordCount(i)) & vbTab & Format(i) & vbTab & Format(iWordIDSorted(i)) & vbTab & sgVocab(iWordIDSorted(i)))
        Next i

        FileClose(1)

    End Sub

    Private Sub BuildCowordArray(ByRef iWordIDSorted() As Integer, ByRef iWordCount As Integer, ByRef iWordToMatchPos As Integer, ByRef iCoWordCount() As Integer, ByRef iInitialiseArrayAsZero As Integer, ByRef iMaxWordDistance As Integer, ByRef sBaseFileName As String)
        'Count the number of times other words from the word list co-occur with the word at iWordToMatchPos
        'This is done by searching for iWordToMatchPos in the raw page files.
        'If matched, the words that match with words at iWordToMatchPos are retrieved and the array of sWordID is searched to find the position in the array
        'the matched word and its position are placed in the vector iWordPos() and if they have not already been found counted then
        'the counter for that wordPos is incremented

        On Error GoTo ErrorHandler

        Dim sFileName As String
        Dim i, k As Integer
        Dim iWordID As Integer
        Dim iItemEndWordID As Integer
        Dim iDocCount As Integer
        Dim iPos As Integer
        Dim bWordsFound As Boolean
        Dim iMatchedWordID As Integer
        Dim iMatchedWordPos As Integer
        Dim iWordQueue() As Integer
        Dim iMatchedWordToWordPos() As Integer
        Dim sPath As String

        If iInitialiseArrayAsZero <> 0 Then
            ReDim iCoWordCount(iWordCount)
        End If

        'Word number of "itemend", used to signifiy end of rss feed entry
        iItemEndWordID = i_FindWordInVocabularyOrAddIt("itemend", 0)
        If iItemEndWordID = 0 Then
            ' -2 replaces 0 so that a stored word ID of 0 is not taken as an item end.
            iItemEndWordID = -2
        End If

        ReDim iWordQueue(iMaxWordDistance - 1)
        ReDim iMatchedWordToWordPos(iWordCount)


        sPath = Left(sBaseFileName, InStrRev(sBaseFileName, "\"))
        sFileName = Dir(sBaseFileName & "*.*")
        Do While sFileName <> ""
            FileOpen(1, sPath & sFileName, OpenMode.Binary, OpenAccess.Read)
            ' Each record is a word ID, a count, then that many word IDs, all read as 4-byte
            ' Integers.
            Do While Not EOF(1)
                FileGet(1, iWordID)
                FileGet(1, iDocCount)
                bWordsFound = False

                'Loop through the list of words
                For k = 1 To iDocCount

                    ' iWordQueue is a ring of iMaxWordDistance slots indexed by k Mod
                    ' iMaxWordDistance, so the other slots hold the listed words among the
                    ' previous iMaxWordDistance - 1 positions. With a distance of 3, word 4 uses
                    ' slot 1 while slots 2 and 0 hold words 3 and 2. A distance of 0 makes this
                    ' Mod fail and ends in ErrorHandler.
                    iPos = k Mod iMaxWordDistance
                    FileGet(1, iMatchedWordID)
                    ' An item end empties the window so words from different items are never
                    ' paired.
                    If iMatchedWordID = iItemEndWordID Then
                        For i = 0 To iMaxWordDistance - 1
                            iWordQueue(i) = 0
                        Next i

                    Else
                        'not end of item, so word should be indexed in word id order
                        iMatchedWordPos = modFind.i_FindNumberPositionInSortedArray(iMatchedWordID, iWordIDSorted, 1, iWordCount)

                        ' Clearing the slot first drops the word that has just left the window.
                        ' Words not on the list leave the slot at 0, so they act as gaps.
                        iWordQueue(iPos) = 0

                        ' Here the seed is paired with listed words already in the window before
                        ' it. The ElseIf branch catches listed words that follow it within the
                        ' window, so both orders are counted.
                        If iMatchedWordPos = iWordToMatchPos Then
                            'we have a word on the word list that matches and needs to be counted, if not already counted
                            iMatchedWordToWordPos(iWordToMatchPos) = 1
                            'make sure that the other words on the Queue are counted
                            For i = 0 To iMaxWordDistance - 1
                                If iWordQueue(i) <> 0 Then
                                    If iWordQueue(i) <> iWordToMatchPos Then
                                        bWordsFound = True
                                        iMatchedWordToWordPos(iWordQueue(i)) = 1

                                    End If
                                End If
                            Next i
                            iWordQueue(iPos) = iMatchedWordPos

                        ElseIf iMatchedWordPos > 0 Then
                            'found a word to record, check word is not on queue
                            'check if word id match already
                            For i = 0 To iMaxWordDistance - 1
                                If iWordQueue(i) = iWordToMatchPos Then
                                    bWordsFound = True
                                    iMatchedWordToWordPos(iMatchedWordPos) = 1
                                End If
                            Next i
                            iWordQueue(iPos) = iMatchedWordPos

                        End If

                    End If

                Next k
                ' The seed is counted once per record however often it occurs. Its flag is cleared
                ' here so the loop below does not count it a second time.
                If iMatchedWordToWordPos(iWordToMatchPos) <> 0 Then
                    iCoWordCount(iWordToMatchPos) += 1
                    iMatchedWordToWordPos(iWordToMatchPos) = 0
                End If

                ' Flags rather than counters mean each word counts at most once per record.
                If bWordsFound = True Then
                    For i = 1 To iWordCount
                        If iMatchedWordToWordPos(i) > 0 Then
                            iCoWordCount(i) += 1
                            iMatchedWordToWordPos(i) = 0
                        End If
                    Next i

                End If

                ' Emptying the window stops words at the end of one record pairing with words at
                ' the start of the next.
                For i = 0 To iMaxWordDistance - 1
                    iWordQueue(i) = 0
                Next
            Loop
            FileClose(1)
            ' Dir with no arguments continues the search begun above, so every file whose name
            ' starts with the base file name is read.
            sFileName = Dir()

        Loop
        Exit Sub

ErrorHandler:
        FileClose(1)
        MsgBox("Error in BuildCowordArray! " & sFileName & vbCrLf & Err.Description)

    End Sub

    Public Sub SetArrayToZero(ByRef iArray(,) As Integer, ByRef iRowCount As Integer, ByRef iColCount As Integer)

        Dim iRow, iCol As Integer

        For iRow = 1 To iRowCount
            For iCol = 1 To iColCount
                iArray(iRow, iCol) = 0
            Next iCol
        Next iRow

    End Sub

    ''' <summary>
    ''' iMatrix must already be dimensioned to at least (iRowCount, iColCount). Row 0 and column 0
    ''' are not read.
    ''' </summary>
    Public Sub LoadLongMatrixFromFile(ByRef iMatrix(,) As Integer, ByRef iRowCount As Integer, ByRef iColCount As Integer, ByRef sMatrixFileName As String)

        Dim iRow, iCol As Integer
        Dim iTestCount As Integer

        On Error GoTo ErrorHandler

        FileOpen(1, sMatrixFileName, OpenMode.Binary, OpenAccess.Read)

        FileGet(1, iTestCount)
        ' On a size mismatch the matrix is left unchanged and the sub returns.
        If iTestCount <> iRowCount Then
            MsgBox("Incorrect number of matrix rows in saved matrix")
            FileClose(1)
            Exit Sub
        End If
        FileGet(1, iTestCount)
        If iTestCount <> iColCount Then
            MsgBox("Incorrect number of matrix columns in saved matrix")
            FileClose(1)
            Exit Sub
        End If

        For iRow = 1 To iRowCount
            For iCol = 1 To iColCount
                FileGet(1, iTestCount)
                iMatrix(iRow, iCol) = iTestCount
            Next iCol
        Next iRow

        FileClose(1)

        Exit Sub

ErrorHandler:
        MsgBox("Error reading matrix " & sMatrixFileName & vbCrLf & Err.Description)

    End Sub


    Public Sub SaveLongMatrixToFile(ByRef iMatrix(,) As Integer, ByRef iRowCount As Integer, ByRef iColCount As Integer, ByRef sMatrixFileName As String)

        Dim iRow, iCol As Integer

        On Error GoTo ErrorHandler

        ' FileOpen in Binary mode does not truncate an existing file, so deleting it first stops
        ' bytes from a larger earlier matrix remaining at the end.
        If File.Exists(sMatrixFileName) = True Then File.Delete(sMatrixFileName)

        FileOpen(1, sMatrixFileName, OpenMode.Binary, OpenAccess.Write)

        ' LoadLongMatrixFromFile checks these two counts against the expected size before reading
        ' the values, which follow row by row.
        FilePut(1, iRowCount)
        FilePut(1, iColCount)

        For iRow = 1 To iRowCount
            For iCol = 1 To iColCount
                FilePut(1, iMatrix(iRow, iCol))
            Next iCol
        Next iRow

        FileClose(1)

        Exit Sub

ErrorHandler:
        MsgBox("Error saving matrix " & sMatrixFileName & vbCrLf & Err.Description)

    End Sub


    Public Sub SetUpTimeWordsArray()

        ' The list is filled only once, and later calls return straight away.
        If sgTimeWord(1) <> "" Then Exit Sub

        sgTimeWord(1) = "apr"
        sgTimeWord(2) = "april"
        sgTimeWord(3) = "aug"
        sgTimeWord(4) = "august"
        sgTimeWord(5) = "dec"
        sgTimeWord(6) = "december"
        sgTimeWord(7) = "feb"
        sgTimeWord(8) = "february"
        sgTimeWord(9) = "fri"
        sgTimeWord(10) = "friday"
        sgTimeWord(11) = "gmt"
        sgTimeWord(12) = "jan"
        sgTimeWord(13) = "january"
        sgTimeWord(14) = "jul"
        sgTimeWord(15) = "july"
        sgTimeWord(16) = "jun"
        sgTimeWord(17) = "june"
        sgTimeWord(18) = "mar"
        sgTimeWord(19) = "march"
        sgTimeWord(20) = "may"
        sgTimeWord(21) = "mon"
        sgTimeWord(22) = "monday"
        sgTimeWord(23) = "nov"
        sgTimeWord(24) = "november"
        sgTimeWord(25) = "oct"
        sgTimeWord(26) = "october"
        sgTimeWord(27) = "sat"
        sgTimeWord(28) = "saturday"
        sgTimeWord(29) = "sep"
        sgTimeWord(30) = "sept"
        sgTimeWord(31) = "september"
        sgTimeWord(32) = "sun"
        sgTimeWord(33) = "sunday"
        sgTimeWord(34) = "thu"
        sgTimeWord(35) = "thursday"
        sgTimeWord(36) = "tue"
        sgTimeWord(37) = "tuesday"
        sgTimeWord(38) = "wed"
        sgTimeWord(39) = "wednesday"

    End Sub
    ''' <summary>
    ''' With Option Strict Off the Boolean result converts to Integer, so a time word gives -1 and
    ''' any other word gives 0.
    ''' </summary>
    Public Function i_WordIsTimeDescriptor(ByRef sWord As String) As Integer
        ' Indicates when sword is a word describing time, i.e. a month or day of the week

        SetUpTimeWordsArray()
        ' True if Word is month or day
        i_WordIsTimeDescriptor = i_FindStringPositionInSortedArray(sWord, sgTimeWord, 1, TOTAL_TIME_WORDS) > 0

    End Function

End Module
