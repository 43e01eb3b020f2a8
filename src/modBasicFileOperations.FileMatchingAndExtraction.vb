' Joins, counts, samples and extracts lines of tab-delimited text files, and includes a few small
' string and file-encoding helpers. The two file-joining functions index one file's key column
' with ReadFileAndIndexColumn. They then stream the second file, look each key up in that index,
' and write joined lines, using a flag array to list file-1 lines that never matched. Other
' routines stream a file once or twice, keeping per-group or per-line state in arrays sized from a
' prior line count. No state is shared between routines, and each opens and closes its own readers
' and writers. Some routines take zero-based column numbers, while others subtract one from
' 1-based arguments before use.
Imports System.IO
Imports System.Text
Partial Module modBasicFileOperations

    ''' <summary>
    ''' For each file in sSourceFiles2, writes a "&lt;name&gt;_merged.txt" that joins every line of
    ''' that file to the file-1 line with the same key, ignoring case. It returns the number of data
    ''' lines written across all the files.
    ''' </summary>
    Function i_Match2FilesByColsAllFiles(ByRef sSourceFile1 As String, ByRef sSourceFiles2() As String, iCol1 As Int32, iCol2 As Int32, bPrintLine2AndBlankIfNoMatchingLine1 As Boolean, bPrintLine1AndBlankIfNoMatchingLine2 As Boolean, ByRef frmSearch As Form, Optional bFilesContainHeaderLines As Boolean = False) As Int32

        Dim bCaseInsensitiveMatch As Boolean = True
        frmSearch.Text = "Reading file 1..."
        Application.DoEvents()

        Dim sLine As String
        Dim sElementLine2() As String
        Dim iMatchHashIndex As Int32
        Dim iLinesWritten As Int32

        'read lines of File 1 in hashtable
        Dim sHashTable() As String, sHashLines() As String, iHashIDs() As Int32, iHashIndex() As Int32, iLinesInHashTable As Int32
        ' Keys are stored lower-cased and the header is not skipped, so the code treats position 1
        ' as file 1's first line; iCol1 is used as a zero-based column.
        ReadFileAndIndexColumn(sSourceFile1, iCol1, sHashTable, sHashLines, iHashIDs, iHashIndex, iLinesInHashTable, True, False)
        Dim bHashLineMatched(iLinesInHashTable + 2) As Boolean
        Dim sHeaderLine1 As String

        'set up blank strin with columns
        Dim sBlankLine As String
        ' When the index holds fewer than two entries, sBlankLine stays Nothing and concatenates
        ' as an empty string, so unmatched file-2 lines then start with a bare tab.
        sHeaderLine1 = s_GetFirstLineOfFile(sSourceFile1)
        If iLinesInHashTable > 1 Then
            sBlankLine = s_MakeTextWithSameNumberOfTabs(sHashLines(2))
        End If

        Dim sSourceFile2 As String
        For Each sSourceFile2 In sSourceFiles2

            'reset hash index for file
            For i1 = 1 To iLinesInHashTable
                ' The flags are cleared for each file 2, so each merged file lists its own
                ' unmatched file-1 lines.
                bHashLineMatched(i1) = False
            Next
            'read lines of File 2, print matching lines of file1 and line2 etc
            Dim srIn2 As New StreamReader(sSourceFile2)
            frmSearch.Text = "Merging with file 2..." & sSourceFile2
            Application.DoEvents()
            ' The writer opens in append mode, so running again adds to any existing merged file
            ' instead of replacing it.
            Dim swOut As New StreamWriter(s_ChopFileNameExtension(sSourceFile2) & "_merged.txt", True, System.Text.Encoding.UTF8)

            ' The first line of every file 2 is always treated as a header and joined to file 1's
            ' first line, whatever bFilesContainHeaderLines says.
            sLine = srIn2.ReadLine
            Dim sBlankLine1 As String = s_MakeTextWithSameNumberOfTabs(sLine)
            swOut.WriteLine(sHeaderLine1 & Chr(9) & sLine)

            sLine = srIn2.ReadLine
            If bFilesContainHeaderLines Then
                ' Marking position 1 as matched keeps file 1's header from being written again as
                ' an unmatched line at the end.
                bHashLineMatched(1) = True
            End If

            While Not sLine Is Nothing
                sElementLine2 = sLine.Split(Chr(9))
                If UBound(sElementLine2) >= iCol2 Then
                    ' bCaseInsensitiveMatch is always True here, so an empty key never matches and
                    ' the line falls to the unmatched branch.
                    If bCaseInsensitiveMatch And sElementLine2(iCol2) = "" Then
                        iMatchHashIndex = -1
                    Else
                        ' For example, a file-2 value "ABC" is looked up as "abc" and finds the
                        ' file-1 line whose key was stored as "abc"; iCol2 is zero-based, and
                        ' shorter lines are dropped even when unmatched lines are wanted.
                        iMatchHashIndex = i_GetTriePositionForString(sElementLine2(iCol2).ToLower, sHashTable, iHashIDs, iHashIndex, iLinesInHashTable, True)
                    End If

                    If iMatchHashIndex > 0 Then
                        bHashLineMatched(iMatchHashIndex) = True
                        ' Several file-2 lines with the same key each repeat the same file-1 line.
                        swOut.WriteLine(sHashLines(iMatchHashIndex) & Chr(9) & sLine)
                        iLinesWritten += 1
                    Else
                        If bPrintLine2AndBlankIfNoMatchingLine1 Then
                            swOut.WriteLine(sBlankLine & Chr(9) & sLine)
                            iLinesWritten += 1
                        End If
                    End If

                End If
                sLine = srIn2.ReadLine
            End While
            srIn2.Close()

            If bPrintLine1AndBlankIfNoMatchingLine2 Then
                For i = 1 To iLinesInHashTable
                    If Not bHashLineMatched(i) Then
                        ' Unmatched file-1 lines are padded with sBlankLine1, derived from file
                        ' 2's first line, so file-2 columns stay aligned.
                        swOut.WriteLine(sHashLines(i) & Chr(9) & sBlankLine1)
                        iLinesWritten += 1
                    End If
                Next
            End If

            swOut.Close()
        Next
        Return iLinesWritten
    End Function
    ''' <summary>
    ''' Counts how often each pair of cited values occurs under the same user, then writes the pairs
    ''' sorted by count, highest first. The input must have each user's lines consecutive, because a
    ''' user's citations are paired only when the user column changes.
    ''' </summary>
    Sub MakeCocitationCountFromUsersAndResources(ByRef sSourceFile As String, iUserCol As Int32, iCitedCol As Int32, sSeparator As String, ByRef sSaveFile As String, ByRef frmSearch As Form)
        Dim iMaxCitedPairs As Int32 = 1000000
        Dim sCitedPairs(iMaxCitedPairs) As String
        Dim iCoCitationCount1(iMaxCitedPairs) As Int32
        Dim iCoCitationCount2(iMaxCitedPairs) As Int32
        Dim iCoCitationCountForSortingData(iMaxCitedPairs) As Int32
        Dim iIndexCitedPairs As Int32
        ' Both column arguments are 1-based.
        iCitedCol -= 1 : iUserCol -= 1
        Dim iMaxCited As Int32 = 1000000
        Dim sUsersCited(iMaxCited) As String
        Dim iUserCount As Int32
        Dim sCurrentUser As String
        Dim sLine As String
        Dim sElement() As String
        Dim sCitedPair As String

        Dim srIn As New StreamReader(sSourceFile)
        sLine = srIn.ReadLine
        While Not sLine Is Nothing
            ' CChar keeps only the first character of sSeparator.
            sElement = sLine.Split(CChar(sSeparator))
            If UBound(sElement) >= iCitedCol Then
                If sElement(iUserCol) <> "" Then
                    ' On the very first line sCurrentUser is Nothing and iUserCount is 0, so no
                    ' pairs are formed and only the user is recorded.
                    If sElement(iUserCol) <> sCurrentUser Then
                        For i = 1 To iUserCount - 1
                            For i2 = i + 1 To iUserCount
                                ' Ordering the two values makes "b","a" and "a","b" the same key
                                ' "a<tab>b"; a value cited twice by one user yields a pair with
                                ' itself.
                                If sUsersCited(i) < sUsersCited(i2) Then
                                    sCitedPair = sUsersCited(i) & Chr(9) & sUsersCited(i2)
                                Else
                                    sCitedPair = sUsersCited(i2) & Chr(9) & sUsersCited(i)
                                End If
                                ' The pair arrays are doubled once the next index would reach the
                                ' current bound, so their four parallel arrays always grow
                                ' together.
                                If iMaxCitedPairs = iIndexCitedPairs Then
                                    iMaxCitedPairs *= 2
                                    ReDim Preserve sCitedPairs(iMaxCitedPairs), iCoCitationCount1(iMaxCitedPairs), iCoCitationCount2(iMaxCitedPairs), iCoCitationCountForSortingData(iMaxCitedPairs)
                                End If
                                ' A user citing n values adds n(n-1)/2 pair counts; for example,
                                ' citing "b","a","c" records "a<tab>b", "b<tab>c" and "a<tab>c".
                                i_GetTriePositionForStringAndRecordCount(sCitedPair, 1, sCitedPairs, iCoCitationCountForSortingData, iCoCitationCount1, iCoCitationCount2, iIndexCitedPairs)
                            Next
                        Next

                        ' The caption reports the user whose pairs were just counted, before
                        ' sCurrentUser moves on.
                        frmSearch.Text = iIndexCitedPairs & " pairs. Last user: " & sCurrentUser
                        sCurrentUser = sElement(iUserCol)
                        iUserCount = 0
                        Application.DoEvents()
                    End If

                    iUserCount += 1
                    If iMaxCited = iUserCount Then
                        iMaxCited *= 2
                        ReDim Preserve sUsersCited(iMaxCited)
                    End If
                    sUsersCited(iUserCount) = sElement(iCitedCol)
                End If
            End If
            sLine = srIn.ReadLine
        End While

        ' This repeats the pairing for the last user, whose block is not closed by a user change
        ' inside the loop.
        For i = 1 To iUserCount - 1
            For i2 = i + 1 To iUserCount
                If sUsersCited(i) < sUsersCited(i2) Then
                    sCitedPair = sUsersCited(i) & Chr(9) & sUsersCited(i2)
                Else
                    sCitedPair = sUsersCited(i2) & Chr(9) & sUsersCited(i)
                End If
                If iMaxCitedPairs = iIndexCitedPairs Then
                    iMaxCitedPairs *= 2
                    ReDim Preserve sCitedPairs(iMaxCitedPairs), iCoCitationCount1(iMaxCitedPairs), iCoCitationCount2(iMaxCitedPairs), iCoCitationCountForSortingData(iMaxCitedPairs)
                End If
                i_GetTriePositionForStringAndRecordCount(sCitedPair, 1, sCitedPairs, iCoCitationCountForSortingData, iCoCitationCount1, iCoCitationCount2, iIndexCitedPairs)
            Next
        Next

        srIn.Close()

        Dim iPointersToSort(iIndexCitedPairs + 1) As Int32
        For i = 1 To iIndexCitedPairs
            iPointersToSort(i) = i
        Next
        ' The counts are not moved; only iPointersToSort is reordered, so pair i and count i stay
        ' linked through the pointer.
        QuickSortNumbersDescendingViaIndex(iCoCitationCountForSortingData, iPointersToSort, 1, iIndexCitedPairs)

        Dim swOut As New StreamWriter(sSaveFile)
        swOut.WriteLine("Cited1" & Chr(9) & "Cited2" & Chr(9) & "CocitationCount")
        For i = 1 To iIndexCitedPairs
            swOut.WriteLine(sCitedPairs(iPointersToSort(i)) & Chr(9) & iCoCitationCountForSortingData(iPointersToSort(i)))
        Next

        swOut.Close()

    End Sub

    ''' <summary>
    ''' For each data line of file 2, counts the file-1 lines whose column iFile1Col contains either
    ''' of two file-2 column values as a substring. It writes the count per line to sSaveFile and
    ''' each individual match to sSaveFile.log.
    ''' </summary>
    Public Sub CountContentOfColInFile1With2ColsInFile2(ByRef sSourceFile1 As String, iFile1Col As Int32, sSourceFile2 As String, iFile2Col1 As Int32, ByRef sCol1MatchCharsToRemove As String, iFile2Col2 As Int32, ByRef sCol2MatchCharsToRemove As String, ByRef sSaveFile As String)
        Dim iMaxLines As Int32 = i_CountLinesInFile(sSourceFile1, False) + 1
        Application.DoEvents()
        Dim sCol1Content(iMaxLines) As String
        Dim sCol2Content(iMaxLines) As String
        Dim sElement() As String
        Dim sLine As String
        ' All three column arguments are 1-based.
        iFile1Col -= 1
        iFile2Col1 -= 1 : iFile2Col2 -= 1
        Dim iLinesInFile1 As Int32
        Dim sMatchCharsToRemove1(sCol1MatchCharsToRemove.Length + 1) As String
        Dim sMatchCharsToRemove2(sCol2MatchCharsToRemove.Length + 1) As String

        ' Each character of the removal string is stripped separately; for example, "-." turns
        ' "a-b.c" into "abc".
        If sCol1MatchCharsToRemove <> "" Then
            For i = 0 To sCol1MatchCharsToRemove.Length - 1
                sMatchCharsToRemove1(i) = sCol1MatchCharsToRemove.Substring(i, 1)
            Next
        End If
        If sCol2MatchCharsToRemove <> "" Then
            For i = 0 To sCol2MatchCharsToRemove.Length - 1
                sMatchCharsToRemove2(i) = sCol2MatchCharsToRemove.Substring(i, 1)
            Next
        End If

        Dim srIn As New StreamReader(sSourceFile1)
        sLine = srIn.ReadLine
        While Not sLine Is Nothing
            sElement = sLine.Split(Chr(9))
            If UBound(sElement) >= iFile1Col Then
                iLinesInFile1 += 1
                sCol1Content(iLinesInFile1) = sElement(iFile1Col)
                If sCol1MatchCharsToRemove <> "" Then
                    For i = 0 To sCol1MatchCharsToRemove.Length - 1
                        If sCol1Content(iLinesInFile1).IndexOf(sMatchCharsToRemove1(i)) >= 0 Then
                            sCol1Content(iLinesInFile1) = sCol1Content(iLinesInFile1).Replace(sMatchCharsToRemove1(i), "")
                        End If
                    Next
                End If

                ' Both content arrays come from the same file-1 column, iFile1Col, and differ only
                ' in which character set was stripped from them.
                sCol2Content(iLinesInFile1) = sElement(iFile1Col)
                If sCol2MatchCharsToRemove <> "" Then
                    For i = 0 To sCol2MatchCharsToRemove.Length - 1
                        If sCol2Content(iLinesInFile1).IndexOf(sMatchCharsToRemove2(i)) >= 0 Then
                            sCol2Content(iLinesInFile1) = sCol2Content(iLinesInFile1).Replace(sMatchCharsToRemove2(i), "")
                        End If
                    Next
                End If

            End If
            sLine = srIn.ReadLine
        End While
        srIn.Close()
        Application.DoEvents()

        Dim swout As New StreamWriter(sSaveFile)
        Dim swoutLog As New StreamWriter(sSaveFile & ".log")
        ' The first line of file 2 is treated as a header, gains a "Matches" column and supplies
        ' the labels written to the log.
        srIn = New StreamReader(sSourceFile2)
        sLine = srIn.ReadLine
        Dim sHeader2() As String
        If Not sLine Is Nothing Then
            swout.WriteLine(sLine & Chr(9) & "Matches")
            sHeader2 = sLine.Split(Chr(9))
            sLine = srIn.ReadLine
        End If

        Dim iLineCounter As Int32
        While Not sLine Is Nothing
            sElement = sLine.Split(Chr(9))
            ' Only the second column's reach is checked, so the row is assumed to be at least as
            ' wide at iFile2Col1.
            If UBound(sElement) >= iFile2Col2 Then
                If sCol1MatchCharsToRemove <> "" Then
                    For i = 0 To sCol1MatchCharsToRemove.Length - 1
                        If sElement(iFile2Col1).IndexOf(sMatchCharsToRemove1(i)) >= 0 Then
                            sElement(iFile2Col1) = sElement(iFile2Col1).Replace(sMatchCharsToRemove1(i), "")
                        End If
                    Next
                End If
                If sCol2MatchCharsToRemove <> "" Then
                    For i = 0 To sCol2MatchCharsToRemove.Length - 1
                        If sElement(iFile2Col2).IndexOf(sMatchCharsToRemove2(i)) >= 0 Then
                            sElement(iFile2Col2) = sElement(iFile2Col2).Replace(sMatchCharsToRemove2(i), "")
                        End If
                    Next
                End If
                iLineCounter = 0
                For i = 1 To iLinesInFile1
                    ' String.IndexOf("") returns 0, so an empty file-2 value matches every file-1
                    ' line. ElseIf counts each file-1 line at most once, even when both columns
                    ' match.
                    If sCol1Content(i).IndexOf(sElement(iFile2Col1)) >= 0 Then
                        iLineCounter += 1
                        swoutLog.WriteLine(sLine & Chr(9) & "matches " & sHeader2(iFile2Col1) & Chr(9) & sCol1Content(i))
                    ElseIf sCol2Content(i).IndexOf(sElement(iFile2Col2)) >= 0 Then
                        iLineCounter += 1
                        swoutLog.WriteLine(sLine & Chr(9) & "matches " & sHeader2(iFile2Col2) & Chr(9) & sCol2Content(i))
                    End If
                Next
                swout.WriteLine(sLine & Chr(9) & iLineCounter)
            End If

            sLine = srIn.ReadLine
        End While
        srIn.Close()
        swout.Close()
        swoutLog.Close()
    End Sub 'CountContentOfColInFile1With2ColsInFile2

    ''' <summary>
    ''' Joins each line of file 2 to the file-1 line whose key in iCol1 equals file 2's key in
    ''' iCol2, appending the result to sResultsFile. When exact matching fails and
    ''' bWholeLine1MatchOnly is False, it accepts a nearby sorted file-1 key that contains the
    ''' file-2 value. Returns the count of data lines written.
    ''' </summary>
    Function i_Match2FilesByCols(ByRef sSourceFile1 As String, ByRef sSourceFile2 As String, iCol1 As Int32, iCol2 As Int32, bWholeLine1MatchOnly As Boolean, bPrintLine2AndBlankIfNoMatchingLine1 As Boolean, bPrintLine1AndBlankIfNoMatchingLine2 As Boolean, ByRef sResultsFile As String, Optional bFilesContainHeaderLines As Boolean = False) As Int32
        'note that this can be speeded by using shortest file as file1

        'read lines of File 1 in hashtable
        Dim iHashIndexSorted() As Int32
        Dim sHashTable() As String, sHashLines() As String, iHashIDs() As Int32, iHashIDPosition() As Int32, iLinesInHashTable As Int32
        ' Here the keys keep their case, and both column numbers are zero-based.
        ReadFileAndIndexColumn(sSourceFile1, iCol1, sHashTable, sHashLines, iHashIDs, iHashIDPosition, iLinesInHashTable, False, False)
        Dim bHashLineMatched(iLinesInHashTable + 2) As Boolean
        Dim iHashMatchIndex As Int32
        Dim iLinesWritten As Int32
        Dim sBlankLine As String

        If Not bWholeLine1MatchOnly Then
            ReDim iHashIndexSorted(iLinesInHashTable)
            For i = 1 To iLinesInHashTable
                iHashIndexSorted(i) = i
            Next
            ' The sorted pointer list lets the closest-match search run over the keys in order
            ' without moving them.
            QuickSortStringsViaIndex(sHashTable, iHashIndexSorted, 1, iLinesInHashTable)
        End If

        For i As Int32 = 1 To iLinesInHashTable
            bHashLineMatched(i) = False
        Next
        If iLinesInHashTable > 1 Then
            sBlankLine = s_MakeTextWithSameNumberOfTabs(sHashLines(2))
        End If
        'read lines of File 2, print matching lines of file1 and line2 etc
        Dim sElementLine2() As String
        Dim srIn2 As New StreamReader(sSourceFile2)
        Dim swOut As New StreamWriter(sResultsFile, True, System.Text.Encoding.UTF8)
        Dim sLine2 As String = srIn2.ReadLine
        ' The padding is built from file 2's first line whether or not it is a header, and is used
        ' after unmatched file-1 lines.
        Dim sHeaderLine2 As String = s_MakeTextWithSameNumberOfTabs(sLine2)

        If bFilesContainHeaderLines Then
            ' With headers, position 1 is taken as file 1's header line and marked matched so it
            ' is not listed again as unmatched.
            swOut.WriteLine(sHashLines(1) & Chr(9) & sLine2)
            bHashLineMatched(1) = True
            sLine2 = srIn2.ReadLine
        End If

        While Not sLine2 Is Nothing
            sElementLine2 = sLine2.Split(Chr(9))
            If UBound(sElementLine2) >= iCol2 Then
                iHashMatchIndex = i_GetTriePositionForString(sElementLine2(iCol2), sHashTable, iHashIDs, iHashIDPosition, iLinesInHashTable, True)
                'if not direct match, may be getting a difference in trailingspaces or punctuation, try find equivalent
                If iHashMatchIndex <= 0 Then
                    If Not bWholeLine1MatchOnly Then
                        Dim iClosestMatchIndex As Int32
                        ' When the nearest sorted key does not contain the value, the keys just
                        ' before and after it are tried, in that order. For example, "Smith" can
                        ' match a file-1 key "Smith " that differs only by a trailing space,
                        ' because that key contains "Smith".
                        iClosestMatchIndex = i_FastFindStringInIndexSortedListClosestMatch(sElementLine2(iCol2), sHashTable, iHashIndexSorted, 1, iLinesInHashTable)
                        If iClosestMatchIndex >= 1 Then
                            If iClosestMatchIndex <= iLinesInHashTable Then
                                If sHashTable(iHashIndexSorted(iClosestMatchIndex)).IndexOf(sElementLine2(iCol2)) >= 0 Then
                                    iHashMatchIndex = iHashIndexSorted(iClosestMatchIndex)
                                ElseIf iClosestMatchIndex > 1 AndAlso sHashTable(iHashIndexSorted(iClosestMatchIndex - 1)).IndexOf(sElementLine2(iCol2)) >= 0 Then
                                    iHashMatchIndex = iHashIndexSorted(iClosestMatchIndex - 1)
                                ElseIf iClosestMatchIndex < iLinesInHashTable AndAlso sHashTable(iHashIndexSorted(iClosestMatchIndex + 1)).IndexOf(sElementLine2(iCol2)) >= 0 Then
                                    iHashMatchIndex = iHashIndexSorted(iClosestMatchIndex + 1)
                                End If
                            End If
                        End If
                    End If
                End If

                ' Matching works one way only: the file-1 key must contain the file-2 value, not
                ' the reverse.
                If iHashMatchIndex > 0 Then
                    bHashLineMatched(iHashMatchIndex) = True
                    swOut.WriteLine(sHashLines(iHashMatchIndex) & Chr(9) & sLine2)
                    iLinesWritten += 1
                Else
                    If bPrintLine2AndBlankIfNoMatchingLine1 Then
                        swOut.WriteLine(sBlankLine & Chr(9) & sLine2)
                        iLinesWritten += 1
                    End If
                End If
            End If
            sLine2 = srIn2.ReadLine
        End While
        srIn2.Close()

        If bPrintLine1AndBlankIfNoMatchingLine2 Then
            For i = 1 To iLinesInHashTable
                If Not bHashLineMatched(i) Then
                    swOut.WriteLine(sHashLines(i) & Chr(9) & sHeaderLine2)
                    iLinesWritten += 1
                End If
            Next
        End If
        swOut.Close()
        Return iLinesWritten

    End Function

    ''' <summary>
    ''' Joins the inclusive range of elements with sDivider; for example, elements "a","b","c" from
    ''' 0 to 2 with "," give "a,b,c".
    ''' </summary>
    Function s_ConvertArrayToList(ByRef sArray() As String, iFirstElement As Int32, iLastElement As Int32, ByRef sDivider As String) As String

        If iLastElement < iFirstElement Then Return ""
        Dim sOutput As String = sArray(iFirstElement)
        For i As Int32 = iFirstElement + 1 To iLastElement
            sOutput &= sDivider & sArray(i)
        Next
        Return sOutput
    End Function

    Function s_GetContentsOfFile(ByRef sFilename As String) As String
        'get it
        Dim sr As New StreamReader(sFilename)
        Dim sContents As String = sr.ReadToEnd
        sr.Close()
        'return
        Return sContents
    End Function

    Sub AppendTextToFile(ByRef sText As String, ByRef sFilename As String)
        Dim swout As New StreamWriter(sFilename, True)
        swout.Write(sText)
        swout.Close()
    End Sub

    Sub SaveTextToFile(ByRef sText As String, ByRef sFilename As String, Optional bAppend As Boolean = False)
        ' With bAppend False, an existing file is overwritten.
        Dim swout As New StreamWriter(sFilename, bAppend)
        swout.Write(sText)
        swout.Close()
    End Sub
    ''' <summary>
    ''' Writes the array as one tab-separated line; an empty array gives a blank line. The caller
    ''' owns swOut and must close it.
    ''' </summary>
    Sub SaveArrayToFile(ByRef sArray() As String, ByRef swOut As StreamWriter)
        Dim i As Int32
        If UBound(sArray) < 0 Then
            swOut.WriteLine()
        ElseIf UBound(sArray) = 0 Then
            swOut.WriteLine(sArray(0))
        Else
            swOut.Write(sArray(0))
            For i = 1 To UBound(sArray)
                swOut.Write(Chr(9) & sArray(i))
            Next
            swOut.WriteLine()
        End If
    End Sub
    Sub RemoveEscapedCharacters(ByRef sText As String)
        ' &amp; is decoded first, so "&amp;quot;" ends up as a single quote. Both &quot; and &#34;
        ' become a single quote, not a double one.
        If sText.IndexOf("&amp;") >= 0 Then sText = sText.Replace("&amp;", "&")
        If sText.IndexOf("&quot;") >= 0 Then sText = sText.Replace("&quot;", "'")
        If sText.IndexOf("&#34;") >= 0 Then sText = sText.Replace("&#34;", "'")
        If sText.IndexOf("&nbsp;") >= 0 Then sText = sText.Replace("&nbsp;", " ")
    End Sub
    Sub RemoveStrangeCharacters(ByRef sText As String)
        If sText.IndexOf(Chr(34)) >= 0 Then sText = sText.Replace(Chr(34), "") : ' quote
        If sText.IndexOf("(") >= 0 Then sText = sText.Replace("(", "") : 'bracket
        If sText.IndexOf(")") >= 0 Then sText = sText.Replace(")", "") : 'bracket
        If sText.IndexOf("[") >= 0 Then sText = sText.Replace("[", "") : 'bracket
        If sText.IndexOf("]") >= 0 Then sText = sText.Replace("]", "") : 'bracket
        If sText.IndexOf("/") >= 0 Then sText = sText.Replace("/", " ") : 'replace slash with " "..it is a word-divider in some countries
        If sText.IndexOf("\") >= 0 Then sText = sText.Replace("\", " ") : 'replace slash with " "..it is a word-divider in some countries
        If sText.IndexOf("?") >= 0 Then sText = sText.Replace("?", "") : 'questionmark

        If sText.IndexOf(":") >= 0 Then sText = sText.Replace(":", "") : 'specific to match files for timeactivity because files names like A:20110511
    End Sub
    Function s_RemoveStrangeCharacters(ByRef sText As String) As String
        ' RemoveStrangeCharacters reassigns only this local variable, so the caller's own variable
        ' is left unchanged.
        Dim sReturn As String = sText
        RemoveStrangeCharacters(sReturn)
        Return sReturn
    End Function
    ''' <summary>
    ''' Picks iLinesToSelect distinct lines at random and writes them in their original file order.
    ''' </summary>
    Sub ExtractRandomLinesOfFile(ByRef sSourceFile As String, iLinesToSelect As Int32, ByRef sTargetFile As String)
        Dim iLinesinFile As Int32 = i_CountLinesInFile(sSourceFile, False)
        Application.DoEvents()
        If iLinesToSelect > iLinesinFile Then
            MsgBox("Not enough lines in file!")
            Exit Sub
        End If
        Dim sLine As String
        Dim iCounter As Int32
        Dim iOrderArray(iLinesinFile) As Int32
        Dim bChosenArray(iLinesinFile) As Boolean
        Dim fOrderArray(iLinesinFile) As Single
        Randomize()
        For i = 1 To iLinesinFile
            iOrderArray(i) = i
            fOrderArray(i) = Rnd()
        Next
        ' Sorting the random keys carries the line numbers along, so the first iLinesToSelect
        ' entries form a random sample without repeats.
        QuickSortNumbersWithNumbers(fOrderArray, iOrderArray, 1, iLinesinFile)
        Application.DoEvents()
        For i = 1 To iLinesToSelect
            bChosenArray(iOrderArray(i)) = True
        Next
        Dim srIn As New StreamReader(sSourceFile)
        Dim swOut As New StreamWriter(sTargetFile)
        sLine = srIn.ReadLine
        iCounter = 0
        While Not sLine Is Nothing
            iCounter += 1
            ' bChosenArray is indexed by 1-based line number, which matches how iCounter counts
            ' lines here.
            If bChosenArray(iCounter) Then
                swOut.WriteLine(sLine)
                Application.DoEvents()
            End If
            sLine = srIn.ReadLine
        End While
        swOut.Close()
        srIn.Close()

    End Sub

    Sub ExtractFirstLinesOfFile(ByRef sSourceFile As String, iStart As Int32, iLines As Int32, ByRef sTargetFile As String, Optional bAddFileNameToFileStart As Boolean = False, Optional bCountLines As Boolean = False)
        'remove first section of lines, crucially not loading it in memory! eg five header lines of cvs file
        Dim sLine As String
        Dim iCount As Int32
        Dim iLineCount As Int32
        Dim srIn As New StreamReader(sSourceFile)
        Dim swOut As New StreamWriter(sTargetFile, True)
        sLine = srIn.ReadLine
        While Not sLine Is Nothing AndAlso iLineCount < iLines
            iCount += 1
            If iCount >= iStart Then
                iLineCount += 1
                If bAddFileNameToFileStart Then
                    swOut.WriteLine(sSourceFile & Chr(9) & sLine)
                Else
                    swOut.WriteLine(sLine)
                End If
            End If
            sLine = srIn.ReadLine
        End While
        If bCountLines Then
            ' The line already read when the copy loop stopped is counted here, so iCount ends as
            ' the file's total line count.
            While Not sLine Is Nothing
                iCount += 1
                sLine = srIn.ReadLine
            End While
            swOut.WriteLine(sSourceFile & Chr(9) & iCount)
        End If
        swOut.Close()
        srIn.Close()
    End Sub

    ''' <summary>
    ''' Streams the whole file so only two lines are held in memory, then appends the line count and
    ''' the last line. An empty file gives a count of 0 and a blank line.
    ''' </summary>
    Sub ExtractLastLineOfFile(ByRef sSourceFile As String, ByRef sTargetFile As String)
        Dim sLine As String
        Dim sLinePrevious As String
        Dim iCount As Int32
        Dim srIn As New StreamReader(sSourceFile)
        Dim swOut As New StreamWriter(sTargetFile, True)
        sLine = srIn.ReadLine
        While Not sLine Is Nothing
            iCount += 1
            sLinePrevious = sLine
            sLine = srIn.ReadLine
        End While
        swOut.WriteLine(sSourceFile & " linecount: " & iCount)
        swOut.WriteLine(sLinePrevious)
        swOut.Close()
        srIn.Close()
    End Sub
    Public Function e_GetFileEncoding(ByVal sFilePath As String) As Text.Encoding
        Using r As IO.StreamReader = New IO.StreamReader(sFilePath, True)
            ' The reader settles on an encoding only after its first read, from the byte-order
            ' mark; without a mark, it reports its default UTF-8.
            r.Read()
            e_GetFileEncoding = r.CurrentEncoding
        End Using
    End Function

    Function s_GetFileEncoding(ByVal sFilePath As String) As String
        Dim encoding As Text.Encoding = e_GetFileEncoding(sFilePath)
        ' Comparisons use Is, so they test object identity: an equal encoding object that is a
        ' different instance, or any encoding without a branch such as little-endian UTF-16, gives
        ' "Unknown".
        If encoding Is Text.Encoding.ASCII Then Return "ASCII"
        If encoding Is Text.Encoding.BigEndianUnicode Then Return "BigEndianUnicode"
        If encoding Is Text.Encoding.UTF32 Then Return "UTF32"
        If encoding Is Text.Encoding.UTF7 Then Return "UTF7"
        If encoding Is Text.Encoding.UTF8 Then Return "UTF8"
        Return "Unknown"
    End Function
    ''' <summary>
    ''' For each run of consecutive lines sharing the 1-based iNameCol value, writes the run's first
    ''' line, the line just before the next run, and the lines with the lowest and highest iDataCol
    ''' value. For example, rows A 3, A 7, A 1 give "A 3", "A 1", "A 1", "A 7".
    ''' </summary>
    Public Sub ExtractRowsWithMaxCol2ForEachSameCol1(ByRef sInFileName As String, iNameCol As Int32, iDataCol As Int32, ByRef sSaveFileName As String)
        iNameCol -= 1 : iDataCol -= 1
        Dim sLine As String
        Dim sElement() As String
        Dim sNameLast As String
        Dim sMaxLine As String
        Dim sLineLast As String

        Dim dMax As Double
        Dim dMin As Double
        Dim sMinLine As String

        Dim srIn As New StreamReader(sInFileName)
        Dim swOut As New StreamWriter(sSaveFileName)
        sLine = srIn.ReadLine
        ' The header line is copied through unchanged.
        swOut.WriteLine(sLine)
        sLine = srIn.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                sElement = sLine.Split(Chr(9))
                If UBound(sElement) >= iNameCol Then
                    If UBound(sElement) >= iDataCol Then
                        If sElement(iNameCol) <> sNameLast Then
                            If sNameLast <> "" Then
                                swOut.WriteLine(sLineLast)
                                swOut.WriteLine(sMinLine)

                                swOut.WriteLine(sMaxLine)
                            End If
                            swOut.WriteLine(sLine)
                            sNameLast = sElement(iNameCol)
                            sMaxLine = sLine
                            sMinLine = sLine
                            ' Val reads the leading number of the text, so non-numeric data counts
                            ' as 0.
                            dMax = Val(sElement(iDataCol))
                            dMin = dMax
                        Else
                            ' The strict comparisons keep the first line of a tie as the minimum
                            ' or maximum.
                            If Val(sElement(iDataCol)) > dMax Then
                                sMaxLine = sLine
                                dMax = Val(sElement(iDataCol))
                            End If
                            If Val(sElement(iDataCol)) < dMin Then
                                sMinLine = sLine
                                dMin = Val(sElement(iDataCol))
                            End If
                        End If
                    End If
                End If
            End If
            ' sLineLast is updated for every line, including blank ones, so a blank line before a
            ' new run is what gets written as that run's last line.
            sLineLast = sLine
            sLine = srIn.ReadLine
        End While
        If sNameLast <> "" Then
            swOut.WriteLine(sLineLast)
            swOut.WriteLine(sMinLine)
            swOut.WriteLine(sMaxLine)
        End If

        srIn.Close()
        swOut.Close()
    End Sub

    ''' <summary>
    ''' Looks up each line of sDomainSpaceNameFile first by the name after its first space and then
    ''' by the word before it, and writes the line with the ID found, or with an empty column if
    ''' none is found.
    ''' </summary>
    Sub DetroitIDMatch(ByRef sBellarexIDTabNameTabDomainFile As String, ByRef sDomainSpaceNameFile As String, ByRef sResultsFile As String)
        Dim iSizeOfArrays As Int32 = i_CountLinesInFile(sBellarexIDTabNameTabDomainFile, False)
        'declare arrays to be filled below
        Dim sMatch1(iSizeOfArrays + 1), sMatch2(iSizeOfArrays + 1) As String
        Dim sNameArray(iSizeOfArrays + 1), sDomainNameArray(iSizeOfArrays + 1) As String
        Dim sElement() As String, sLine As String
        Dim iNameIDs(iSizeOfArrays), iNamePosition(iSizeOfArrays) As Int32
        Dim iDomainIDs(iSizeOfArrays), iDomainPosition(iSizeOfArrays) As Int32
        Dim iTriePosition As Int32, iTrieNextPosition As Int32, iDomainTrieNextPosition As Int32

        'read all
        Dim srIn As New StreamReader(sBellarexIDTabNameTabDomainFile)
        ' The first line is read and dropped as a header.
        sLine = srIn.ReadLine
        sLine = srIn.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" AndAlso (sLine.IndexOf(vbTab) > 0) Then
                sElement = sLine.Split(Chr(9))
                'only names, make with spaces and without..^sMatch1^sMatch2
                If (sElement(0) <> "") AndAlso (sElement(1) <> "") Then
                    ' The last argument False adds the value to the index; sMatch1 keeps the first
                    ' ID seen for each name.
                    iTriePosition = i_GetTriePositionForString(sElement(1), sNameArray, iNameIDs, iNamePosition, iTrieNextPosition, False)
                    If sMatch1(iTriePosition) = "" Then sMatch1(iTriePosition) = sElement(0)
                End If
                'domain names
                If (sElement(0) <> "") AndAlso UBound(sElement) >= 2 AndAlso (sElement(2) <> "") Then
                    iTriePosition = i_GetTriePositionForString(sElement(2), sDomainNameArray, iDomainIDs, iDomainPosition, iDomainTrieNextPosition, False)
                    If sMatch2(iTriePosition) = "" Then sMatch2(iTriePosition) = sElement(0)
                End If
            End If
            sLine = srIn.ReadLine
        End While
        srIn.Close()
        Application.DoEvents()

        Dim bFirstMatched As Boolean
        Dim swOut As New StreamWriter(sResultsFile)
        srIn = New StreamReader(sDomainSpaceNameFile)
        sLine = srIn.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" AndAlso (sLine.IndexOf(" ") > 0) Then
                ' For example, "example.org Some Name" gives the name "Some Name"; lines with no
                ' space after the first character produce no output at all.
                Dim sToMatch As String = sLine.Substring(sLine.IndexOf(" ")).Trim
                bFirstMatched = False

                If sToMatch <> "" Then
                    ' The last argument True is used for lookups, and a result above zero is taken
                    ' as found; matching is case-sensitive.
                    iTriePosition = i_GetTriePositionForString(sToMatch, sNameArray, iNameIDs, iNamePosition, iTrieNextPosition, True)
                    If iTriePosition > 0 Then
                        swOut.WriteLine(sLine & Chr(9) & sMatch1(iTriePosition))
                        bFirstMatched = True
                    End If
                End If
                If Not bFirstMatched Then
                    ' The text before the first space is used as the domain key.
                    sElement = sLine.Split(" "c)
                    If sElement(0) <> "" Then
                        iTriePosition = i_GetTriePositionForString(sElement(0), sDomainNameArray, iDomainIDs, iDomainPosition, iDomainTrieNextPosition, True)
                        If iTriePosition > 0 Then
                            swOut.WriteLine(sLine & Chr(9) & sMatch2(iTriePosition))
                        Else
                            swOut.WriteLine(sLine & Chr(9))
                        End If
                    Else
                        swOut.WriteLine(sLine & Chr(9))
                    End If
                End If
            End If
            sLine = srIn.ReadLine
        End While
        swOut.Close() : srIn.Close()
    End Sub
    ''' <summary>
    ''' Upper-cases the first character that is not a space; tabs count as non-space, and a string
    ''' of only spaces is returned unchanged. For example, "  hello" gives "  Hello".
    ''' </summary>
    Function s_CapilaliseFirstNonWhitespace(ByRef sText As String) As String
        If sText = "" Then Return ""
        Dim i As Int32
        For i = 0 To sText.Length - 1
            If sText.Substring(i, 1) <> " " Then
                If i = 0 Then
                    If sText.Length = 1 Then Return sText.ToUpper
                    Return sText.Substring(0, 1).ToUpper & sText.Substring(1)
                Else
                    If i >= sText.Length - 1 Then Return sText.Substring(0, i) & sText.Substring(i, 1).ToUpper
                    Return sText.Substring(0, i) & sText.Substring(i, 1).ToUpper & sText.Substring(i + 1)
                End If
            End If
        Next
        Return sText
    End Function 'capitalises 1st letter of a string

    ''' <summary>
    ''' Reads a tab-delimited file into a trie of the values in column iCol (for
    ''' i_GetTriePositionForString with sKeys, iLessPtr, iMorePtr and iCount), keeping each whole
    ''' line in sLines at its value's position. A value met again keeps the first line that had it.
    ''' Lines too short to reach the column are skipped, as is the first line when
    ''' bFirstLineIsHeader is set. bLowerCase stores the values in lower case.
    ''' </summary>
    Sub ReadFileAndIndexColumn(ByVal sFileName As String, ByVal iCol As Int32, ByRef sKeys() As String, ByRef sLines() As String, ByRef iLessPtr() As Int32, ByRef iMorePtr() As Int32, ByRef iCount As Int32, ByVal bLowerCase As Boolean, ByVal bFirstLineIsHeader As Boolean)
        ' The arrays are sized from the line count plus spare slots, so each line can add a new
        ' key.
        Dim iMax As Int32 = i_CountLinesInFile(sFileName) + 2
        ReDim sKeys(iMax), sLines(iMax), iLessPtr(iMax), iMorePtr(iMax)
        iCount = 0
        Using srIn As New StreamReader(sFileName)
            Dim sLine As String = srIn.ReadLine
            If bFirstLineIsHeader AndAlso sLine IsNot Nothing Then sLine = srIn.ReadLine
            While sLine IsNot Nothing
                Dim sParts() As String = sLine.Split(Chr(9))
                ' iCol is zero-based here, and the join functions pass their column numbers in
                ' unchanged.
                If UBound(sParts) >= iCol Then
                    Dim sKey As String = sParts(iCol)
                    If bLowerCase Then sKey = sKey.ToLower
                    Dim iCountBefore As Int32 = iCount
                    Dim iPos As Int32 = i_GetTriePositionForString(sKey, sKeys, iLessPtr, iMorePtr, iCount)
                    ' iCount grows only when the key is new, which is how the line is stored
                    ' against a key only the first time.
                    If iCount > iCountBefore Then sLines(iPos) = sLine
                End If
                sLine = srIn.ReadLine
            End While
        End Using
    End Sub
End Module
