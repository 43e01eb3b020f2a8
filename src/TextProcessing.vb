' Tab-separated text files are filtered, split, reshaped and counted here, and single words are
' prepared for indexing. Most routines stream a file line by line with a StreamReader, split each
' line on tabs, test or change one column, and write the kept lines through a StreamWriter. Most
' column arguments are 1-based and decremented on entry, but several are used as given as 0-based
' indexes. The counting routines keep distinct strings in parallel arrays (word, count,
' less-pointer, more-pointer) handed to the Trie helpers, and double those arrays together before
' they fill. b_MakeWordValidToIndex filters and rewrites one word under the module-level bg
' switches, and the citation routines call it before grouping log-transformed citation counts by
' word or phrase.
Imports MozdehTextProcessing
Imports MozdehDTM
Imports System.Math
Imports System.Text.RegularExpressions

Module TextProcessing
    ''' <summary>
    ''' These switches are read by b_MakeWordValidToIndex and the character checks it calls. Because
    ''' they are module-level, a change affects every later indexing call in the process, whoever
    ''' makes it.
    ''' </summary>
    Public bgOnlyIndexWordsContainingASCIICharacters As Boolean = True
    Public bgIgnoreWordsContainingURLs As Boolean = True
    Public bgIgnoreEscapedWords As Boolean = True
    ''' <summary>
    ''' When True, RemovePlurals runs on every word that survives the filters, before optional
    ''' Porter stemming. Both can apply to the same word.
    ''' </summary>
    Public bgBasicStemmingNoPlurals As Boolean = False
    ''' <summary>
    ''' Covers accented or other non-basic letters and the inverted ¡ and ¿ marks. When False, any
    ''' such character rejects the whole word.
    ''' </summary>
    Public bgIndexWordsContainingNonUKASCIICharacters As Boolean = True
    ''' <summary>
    ''' Governs a leading # or @. When False, such words are rejected. When True, they are kept and
    ''' prefixed with h or a so they stay distinct from the plain word.
    ''' </summary>
    Public bgIncludeAtAndHashAtWordStart As Boolean = True
    ''' <summary>
    ''' When False, digits may appear inside a word, but a word that starts with a digit is still
    ''' rejected.
    ''' </summary>
    Public bgIgnoreWordsContainingNumbers As Boolean = True
    Public bgPorterWordStemming As Boolean = False
    ''' <summary>
    ''' Only consulted for words that contain non-alphabetic characters. Punctuation is stripped at
    ''' both ends, and the word is then rejected if interior punctuation remains.
    ''' </summary>
    Public bgRemovePunctuationFromWords As Boolean = True
    Public bgUseRealSentimentAnalysis As Boolean = True

    Public Sub CopyFileWhenColFreqHighEnough(ByRef sInFile As String, iCol As Integer, iMinFreq As Integer, bAlwaysCopyFirstLine As Boolean, ByRef sMatchOutFile As String, Optional bReport As Boolean = True)
        Dim sLine As String
        Dim sLineParts() As String
        Dim iNonDuplicateCount As Integer
        Dim iCount As Integer
        Dim iMatchCount As Integer
        Dim iTriePos As Integer
        ' The arrays start with one million slots. All four are doubled in step whenever the
        ' distinct-value count reaches the current upper bound.
        Dim iInitialTriePosArraysDimension As Integer = 1000000
        Dim sTrieWord(iInitialTriePosArraysDimension) As String
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTrieMorePtr(iInitialTriePosArraysDimension) As Integer
        Dim iTrieFrequency(iInitialTriePosArraysDimension) As Integer

        ' The caller passes a 1-based column, converted once here for all indexing below.
        iCol = iCol - 1

        Dim SR As New System.IO.StreamReader(sInFile)
        sLine = SR.ReadLine
        ' When the header is to be copied it is skipped in this counting pass, so its text never
        ' adds to any frequency.
        If (Not sLine Is Nothing) Then
            If (bAlwaysCopyFirstLine) Then
                sLine = SR.ReadLine
            End If
        End If
        While Not sLine Is Nothing
            sLineParts = sLine.Split(vbTab)
            If (UBound(sLineParts) >= iCol) Then
                ' Growth happens before the insert, so there is always a free slot for a new
                ' distinct value. All four parallel arrays must be resized together to keep their
                ' indexes aligned.
                If (iNonDuplicateCount = iInitialTriePosArraysDimension) Then
                    iInitialTriePosArraysDimension = iInitialTriePosArraysDimension * 2
                    ReDim Preserve sTrieWord(iInitialTriePosArraysDimension)
                    ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                    ReDim Preserve iTrieMorePtr(iInitialTriePosArraysDimension)
                    ReDim Preserve iTrieFrequency(iInitialTriePosArraysDimension)
                End If
                ' Each line adds an increment of 1. The arrays are passed as word, frequency,
                ' less-pointer and more-pointer, and the distinct count is updated by reference.
                Trie.i_GetTriePositionForStringAndRecordCount(sLineParts(iCol), 1, sTrieWord, iTrieFrequency, iTrieLessPtr, iTrieMorePtr, iNonDuplicateCount)
            End If
            sLine = SR.ReadLine
        End While

        SR.Close()

        ' Lets the form process pending messages between the two passes of a long run.
        Application.DoEvents()

        Dim SW As New System.IO.StreamWriter(sMatchOutFile)
        Application.DoEvents()

        ' The second pass reopens the input from the start. From here the arrays built above are
        ' only looked up.
        SR = New System.IO.StreamReader(sInFile)
        sLine = SR.ReadLine
        If (bAlwaysCopyFirstLine And Not sLine Is Nothing) Then
            SW.WriteLine(sLine)
            sLine = SR.ReadLine
        End If
        While Not sLine Is Nothing
            sLineParts = sLine.Split(vbTab)
            If (UBound(sLineParts) >= iCol) Then
                iCount += 1
                ' The first pass recorded the same column of the same lines, so the value looked
                ' up here was already entered and its frequency is complete.
                iTriePos = Trie.i_GetTriePositionForString(sLineParts(iCol), sTrieWord, iTrieLessPtr, iTrieMorePtr, iNonDuplicateCount, True)
                If (iTrieFrequency(iTriePos) >= iMinFreq) Then
                    SW.WriteLine(sLine)
                    iMatchCount += 1
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()
        SW.Close()

        ' Skipped when no line was counted, which also avoids dividing by zero in the percentage.
        If iCount > 0 And bReport Then
            MsgBox(iMatchCount & " copied out of " & iCount & " lines, which is " & Format(iMatchCount / iCount, "0.000000%"), , "Header ignored for counting, if ignored for processing")
        End If
    End Sub
    ''' <summary>
    ''' Copies lines whose column iMatchCol equals any of the |-separated texts, or contains one
    ''' when bAllowPartialMatch is set; iMatchCol is used as a 0-based index and not decremented.
    ''' Exit For writes each line at most once, however many texts match. Blank lines are skipped
    ''' and not counted. In partial mode an empty alternative, such as one left by a trailing |,
    ''' matches every long-enough line, because IndexOf of an empty string returns 0.
    ''' </summary>
    Public Sub CopyFileWhenColMatchesSetOfTexts(ByRef sInFile As String, ByRef sMatchText As String, iMatchCol As Integer, bAllowPartialMatch As Boolean, bAlwaysCopyFirstLine As Boolean, ByRef sMatchOutFile As String, Optional bReport As Boolean = True)
        Dim sLine As String
        Dim sLineParts() As String
        Dim sMatchTexts() As String
        Dim iMatchTextUbound As Integer
        Dim iMatchTextCount As Integer
        Dim iCount As Integer
        Dim iMatchCount As Integer

        ' Example: cat|dog gives two texts, and with partial matching a column value hotdog is
        ' copied.
        sMatchTexts = sMatchText.Split("|")
        iMatchTextUbound = UBound(sMatchTexts)

        Dim SR As New System.IO.StreamReader(sInFile)
        Dim SW As New System.IO.StreamWriter(sMatchOutFile)

        sLine = SR.ReadLine
        ' The header is written before counting starts, so it is not included in iCount or in the
        ' reported percentage.
        If (bAlwaysCopyFirstLine And Not sLine Is Nothing) Then
            SW.WriteLine(sLine)
            sLine = SR.ReadLine
        End If
        While Not sLine Is Nothing
            If (sLine <> "") Then
                iCount += 1
                sLineParts = sLine.Split(vbTab)
                If (sLineParts.GetUpperBound(0) >= iMatchCol) Then
                    For iMatchTextCount = 0 To iMatchTextUbound
                        If (bAllowPartialMatch) Then
                            If (sLineParts(iMatchCol).IndexOf(sMatchTexts(iMatchTextCount)) >= 0) Then
                                SW.WriteLine(sLine)
                                iMatchCount += 1
                                Exit For
                            End If
                        Else
                            If (sLineParts(iMatchCol) = sMatchTexts(iMatchTextCount)) Then
                                SW.WriteLine(sLine)
                                iMatchCount += 1
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()
        SW.Close()

        If iCount > 0 And bReport Then
            MsgBox(iMatchCount & " found out of " & iCount & " lines, which is " & Format(iMatchCount / iCount, "0.000000%"), , "Header ignored for counting, if ignored for processing")
        End If
    End Sub

    ''' <summary>
    ''' Routes each non-blank line into exactly one of two files, the match file or the no-match
    ''' file, by testing column iMatchCol (0-based, used as given). Lines too short to have that
    ''' column go to the no-match file, and blank lines go to neither. With bCopyHeading, the first
    ''' line is written to both outputs.
    ''' </summary>
    Public Sub SplitFileBasedOnColSearch(ByRef sInFile As String, ByRef sMatchText As String, iMatchCol As Integer, bSaveAsUTF8 As Boolean, bCopyHeading As Boolean, bToLower As Boolean, bMatchWholeColumn As Boolean, ByRef sMatchOutFile As String, ByRef sNoMatchOutFile As String)
        Dim sLine As String
        Dim sLineParts() As String
        Dim iMatchPtr As Integer
        Dim bLineMatches As Boolean
        Dim sMatchTexts() As String
        Dim bMatch As Boolean = False

        ' sMatchText is ByRef, so lower-casing it here also changes the caller's string.
        If bToLower Then
            sMatchText = sMatchText.ToLower
        End If
        ' Only a | switches to list mode. A single text without one is compared directly in the
        ' branch further down.
        If sMatchText.IndexOf("|") >= 0 Then
            sMatchTexts = sMatchText.Split("|")
            bMatch = True
        End If

        Dim SR As New System.IO.StreamReader(sInFile)
        Dim SWmatch As System.IO.StreamWriter
        Dim SWnoMatch As System.IO.StreamWriter
        ' Encoding.UTF8 writes a byte-order mark at the start of each file. Otherwise the
        ' StreamWriter default encoding is used.
        If bSaveAsUTF8 Then
            SWmatch = New System.IO.StreamWriter(sMatchOutFile, False, System.Text.Encoding.UTF8)
            SWnoMatch = New System.IO.StreamWriter(sNoMatchOutFile, False, System.Text.Encoding.UTF8)
        Else
            SWmatch = New System.IO.StreamWriter(sMatchOutFile, False)
            SWnoMatch = New System.IO.StreamWriter(sNoMatchOutFile, False)
        End If

        sLine = SR.ReadLine
        If bCopyHeading Then
            If Not sLine Is Nothing Then
                SWmatch.WriteLine(sLine)
                SWnoMatch.WriteLine(sLine)
                sLine = SR.ReadLine
            End If
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If sLineParts.GetUpperBound(0) >= iMatchCol Then
                    If bToLower Then
                        ' Only the split copy is lowered. The line written out is the original
                        ' sLine, so the output keeps its case.
                        sLineParts(iMatchCol) = sLineParts(iMatchCol).ToLower
                    End If
                    If bMatch Then
                        'if any match terms then write to the
                        bLineMatches = False

                        For iMatchPtr = 0 To UBound(sMatchTexts)
                            If bMatchWholeColumn Then
                                If sLineParts(iMatchCol) = sMatchTexts(iMatchPtr) Then
                                    bLineMatches = True
                                    Exit For
                                End If
                            Else
                                ' Containment test: in list mode, a column value abc matches the
                                ' texts x|b because b occurs inside it.
                                If sLineParts(iMatchCol).IndexOf(sMatchTexts(iMatchPtr)) >= 0 Then
                                    bLineMatches = True
                                    Exit For
                                End If
                            End If

                        Next
                        If bLineMatches Then
                            SWmatch.WriteLine(sLine)
                        Else
                            SWnoMatch.WriteLine(sLine)
                        End If
                    Else
                        If bMatchWholeColumn Then
                            If sLineParts(iMatchCol) = sMatchText Then
                                SWmatch.WriteLine(sLine)
                            Else
                                SWnoMatch.WriteLine(sLine)
                            End If
                        Else
                            If sLineParts(iMatchCol).IndexOf(sMatchText) >= 0 Then
                                SWmatch.WriteLine(sLine)
                            Else
                                SWnoMatch.WriteLine(sLine)
                            End If
                        End If
                    End If
                Else
                    'Line not long enough
                    SWnoMatch.WriteLine(sLine)
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()
        SWmatch.Close()
        SWnoMatch.Close()
    End Sub

    ''' <summary>
    ''' sColList is comma-separated. iColList is filled from index 1, so the last listed column is
    ''' at iColListUbound + 1, and the largest listed column is checked against the line length.
    ''' Example: "3,1,5" with subtraction gives 2,0,4 and needs at least 5 parts.
    ''' </summary>
    Public Function i_ExtractColsFomFile(ByRef sSourceFile As String, sColList As String, ByRef sTargetFile As String, Optional bSubtract1FromCols As Boolean = False) As Integer
        'returns lines not printed, because not long enough, assuming every line is supposed to be as long as the largest col

        Dim iCounter As Integer
        Dim sLine As String
        Dim sLineParts() As String
        ' Each comma-separated entry is parsed with Val, so a non-numeric entry becomes column 0.
        Dim sColListParts As String() = sColList.Split(",")
        Dim iColListUbound As Integer = sColListParts.GetUpperBound(0)
        Dim iLinesNotPrinted As Integer
        Dim iMaxCol As Integer
        Dim iColList(iColListUbound + 1) As Integer
        Dim SR As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter

        For iCounter = 1 To iColListUbound + 1
            iColList(iCounter) = Val(sColListParts(iCounter - 1))
            If bSubtract1FromCols Then
                iColList(iCounter) -= 1
            End If
            ' iMaxCol starts at 0 and only rises, so it ends as the largest listed index, and the
            ' single length check below covers every listed column.
            If iColList(iCounter) > iMaxCol Then iMaxCol = iColList(iCounter)
        Next iCounter

        SR = New System.IO.StreamReader(sSourceFile)
        SW = New System.IO.StreamWriter(sTargetFile)

        sLine = SR.ReadLine
        Do Until sLine Is Nothing
            ' Blank lines are skipped without a trace and are not included in the returned count.
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If sLineParts.GetUpperBound(0) >= iMaxCol Then
                    ' Every listed column except the last is followed by a tab; the last ends the
                    ' row with a newline, so rows carry no trailing tab.
                    For iCounter = 1 To iColListUbound
                        SW.Write(sLineParts(iColList(iCounter)) & vbTab)
                    Next iCounter
                    SW.WriteLine(sLineParts(iColList(iColListUbound + 1)))
                Else
                    iLinesNotPrinted += 1
                End If
            End If
            sLine = SR.ReadLine
        Loop
        SR.Close()
        SW.Close()

        Return iLinesNotPrinted

    End Function

    ''' <summary>
    ''' Runs ExtractColFomFile on every .txt file in the folder that holds sSourceFile. Each output
    ''' sits beside its input, named as the input without its extension plus .colN.txt, where N is
    ''' the 1-based iCol. GetFiles returns its list once, so outputs created here are not processed
    ''' again in the same call.
    ''' </summary>
    Public Sub ExtractColFomAllFilesInFolder(ByRef sSourceFile As String, iCol As Integer)
        Dim sFolder As String = s_FolderOfFile(sSourceFile)
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, "*.txt")
        For Each sFile As String In sFiles
            ExtractColFomFile(sFile, iCol, modSiteNameExtractionAndSiteADMs.s_ChopFileNameExtension(sFile) & ".col" & iCol.ToString & ".txt")
        Next
    End Sub

    ''' <summary>
    ''' Writes one quoted phrase per .txt file in the folder, in the order GetFiles returns them. A
    ''' file with fewer than iWords words adds no line.
    ''' </summary>
    Public Sub SaveFirstNWordsOfEachFileInFolder(sSourceFolder As String, iWords As Integer, sTargetFile As String)
        Dim SW As New System.IO.StreamWriter(sTargetFile)
        Dim sFiles() As String = IO.Directory.GetFiles(sSourceFolder, "*.txt")
        For Each sFile As String In sFiles
            WriteFirstWordsOfFileAsPhrase(sFile, iWords, SW)
        Next
        SW.Close()

    End Sub

    ''' <summary>
    ''' Collects the first iWords words of sFile and writes them as one double-quoted line. Quotes,
    ''' the marks . , ( ) : ; ? ! and tabs become spaces before the line is split on single spaces,
    ''' and a token counts only if it holds a letter with case. Example: a first line He said, "Go."
    ''' with iWords 3 writes "He said Go".
    ''' </summary>
    Public Sub WriteFirstWordsOfFileAsPhrase(ByRef sFile As String, iWords As Integer, ByRef swOutput As System.IO.StreamWriter)
        Dim sLine As String
        Dim sWords() As String
        Dim sFirstWords As String
        Dim iWordPtr As Integer
        Dim iWordCount As Integer
        Dim SR As New System.IO.StreamReader(sFile)

        sLine = SR.ReadLine
        ' Both conditions are evaluated on each pass. The word target is also enforced inside the
        ' loop by Exit While, which skips the next read.
        While Not sLine Is Nothing And iWordCount < iWords
            If sLine.IndexOf(ChrW(34)) >= 0 Then
                sLine = sLine.Replace(ChrW(34), " ")
            End If
            If sLine.IndexOf(".") >= 0 Then
                sLine = sLine.Replace(".", " ")
            End If
            If sLine.IndexOf(",") >= 0 Then
                sLine = sLine.Replace(",", " ")
            End If
            If sLine.IndexOf("(") >= 0 Then
                sLine = sLine.Replace("(", " ")
            End If
            If sLine.IndexOf(")") >= 0 Then
                sLine = sLine.Replace(")", " ")
            End If
            If sLine.IndexOf(":") >= 0 Then
                sLine = sLine.Replace(":", " ")
            End If
            If sLine.IndexOf(";") >= 0 Then
                sLine = sLine.Replace(";", " ")
            End If
            If sLine.IndexOf("?") >= 0 Then
                sLine = sLine.Replace("?", " ")
            End If
            If sLine.IndexOf("!") >= 0 Then
                sLine = sLine.Replace("!", " ")
            End If
            If sLine.IndexOf(vbTab) >= 0 Then
                sLine = sLine.Replace(vbTab, " ")
            End If
            sWords = sLine.Split(" ")
            For iWordPtr = 0 To UBound(sWords)
                If sWords(iWordPtr).Length > 0 Then
                    ' ToLower differs from ToUpper only when the token has a cased letter, so
                    ' tokens such as 42 or -- are not counted as words.
                    If sWords(iWordPtr).ToLower <> sWords(iWordPtr).ToUpper Then
                        If iWordCount = 0 Then
                            sFirstWords = sWords(iWordPtr)
                            iWordCount = 1
                            If iWordCount = iWords Then Exit While
                        Else
                            sFirstWords &= " " & sWords(iWordPtr)
                            iWordCount += 1
                            If iWordCount = iWords Then
                                Exit While
                            End If
                        End If
                    End If
                End If
            Next
            sLine = SR.ReadLine
        End While
        SR.Close()
        ' Nothing is written if the file ran out of words first. With iWords 0 the loop never
        ' runs, and an empty quoted phrase is written.
        If iWordCount = iWords Then
            swOutput.WriteLine(ChrW(34) & sFirstWords & ChrW(34))
        End If
    End Sub
    ''' <summary>
    ''' Copies column iCol (1-based) of each line to its own output line. With bPrintBlankLines, a
    ''' blank or too-short source line gives an empty output line, so output row N matches source
    ''' row N; otherwise such lines are dropped.
    ''' </summary>
    Public Sub ExtractColFomFile(ByRef sSourceFile As String, iCol As Integer, ByRef sTargetFile As String, Optional bPrintBlankLines As Boolean = False)
        Dim sLine As String
        Dim sLineParts() As String

        iCol = iCol - 1

        Dim SR As New System.IO.StreamReader(sSourceFile)
        Dim SW As New System.IO.StreamWriter(sTargetFile)

        sLine = SR.ReadLine
        Do Until sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If sLineParts.GetUpperBound(0) >= iCol Then
                    SW.WriteLine(sLineParts(iCol))
                Else
                    If bPrintBlankLines Then
                        SW.WriteLine()
                    End If
                End If
            Else
                If bPrintBlankLines Then
                    SW.WriteLine()
                End If
            End If
            sLine = SR.ReadLine
        Loop
        SR.Close()
        SW.Close()
    End Sub

    ''' <summary>
    ''' Same as ExtractColFomFile, but reads and writes with Encoding.UTF8, so the output starts
    ''' with a UTF-8 byte-order mark.
    ''' </summary>
    Public Sub ExtractColFomFileUtf8(ByRef sSourceFile As String, iCol As Integer, ByRef sTargetFile As String, Optional bPrintBlankLines As Boolean = False)
        Dim sLine As String
        Dim sLineParts() As String

        iCol = iCol - 1

        Dim SR As New System.IO.StreamReader(sSourceFile, System.Text.Encoding.UTF8)
        Dim SW As New System.IO.StreamWriter(sTargetFile, False, System.Text.Encoding.UTF8)

        sLine = SR.ReadLine
        Do Until sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If sLineParts.GetUpperBound(0) >= iCol Then
                    SW.WriteLine(sLineParts(iCol))
                Else
                    If bPrintBlankLines Then
                        SW.WriteLine()
                    End If
                End If
            Else
                If bPrintBlankLines Then
                    SW.WriteLine()
                End If
            End If
            sLine = SR.ReadLine
        Loop
        SR.Close()
        SW.Close()
    End Sub

    ''' <summary>
    ''' Rewrites the file with column iCol (1-based) upper- or lower-cased. Every line is kept:
    ''' short lines are rejoined unchanged and blank lines stay blank, so the line count never
    ''' changes.
    ''' </summary>
    Public Sub ConvertColumnCase(ByRef sSourceFile As String, iCol As Integer, bConvertToLowerCase As Boolean, ByRef sTargetFile As String)
        Dim sLine As String
        Dim sLineParts() As String

        iCol = iCol - 1

        Dim SR As New System.IO.StreamReader(sSourceFile)
        Dim SW As New System.IO.StreamWriter(sTargetFile)

        sLine = SR.ReadLine
        Do Until sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If sLineParts.GetUpperBound(0) >= iCol Then
                    If bConvertToLowerCase Then
                        sLineParts(iCol) = sLineParts(iCol).ToLower
                    Else
                        sLineParts(iCol) = sLineParts(iCol).ToUpper
                    End If
                End If
                ' Rejoining with tabs restores the original layout, including any empty fields.
                SW.WriteLine(s_ConvertStringArrayToString(sLineParts, vbTab))
            Else
                SW.WriteLine()
            End If
            sLine = SR.ReadLine
        Loop
        SR.Close()
        SW.Close()
    End Sub
    ''' <summary>
    ''' Joins the elements with sSeparator between them. Example: a, b, c joined with a tab give a,
    ''' tab, b, tab, c. Nothing gives an empty string, and a single element is returned as it is.
    ''' </summary>
    Public Function s_ConvertStringArrayToString(ByRef sData() As String, ByRef sSeparator As String) As String
        Dim i As Integer
        If sData Is Nothing Then
            Return ""
        ElseIf UBound(sData) = 0 Then
            Return sData(0)
        Else
            Dim sOut As String = sData(0)
            For i = 1 To UBound(sData)
                sOut &= sSeparator & sData(i)
            Next
            Return sOut
        End If
    End Function

    ''' <summary>
    ''' Keeps non-blank lines whose upper field index reaches iCols, which means at least iCols + 1
    ''' fields. For example, iCols 3 needs four tab-separated fields.
    ''' </summary>
    Public Sub SaveLinesWithAtLeastNCols(ByRef sInFile As String, iCols As Integer, ByRef sOutFile As String)
        Dim sLine As String
        Dim sLineParts() As String

        Dim SR As New System.IO.StreamReader(sInFile)
        Dim SW As New System.IO.StreamWriter(sOutFile)

        sLine = SR.ReadLine
        Do Until sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If sLineParts.GetUpperBound(0) >= iCols Then
                    SW.WriteLine(sLine)
                End If
            End If
            sLine = SR.ReadLine
        Loop
        SR.Close()
        SW.Close()

    End Sub

    ''' <summary>
    ''' Copies a run of lines. Copying begins at the first line whose column iCol (1-based) contains
    ''' sTextToStartAt, including that line, and ends just before the next line whose column
    ''' contains sTextToStopAt. Returns the number of data lines written, header excluded. With
    ''' bIncludeHeader, the header is written whenever the file is non-empty.
    ''' </summary>
    Public Function i_CopyLinesOfFileUntilTextInColN(ByRef sSourceFile As String, iCol As Integer, ByRef sTextToStartAt As String, ByRef sTextToStopAt As String, bIncludeHeader As Boolean, ByRef sTargetFile As String) As Integer
        'if text not found then file will be blank with no header

        Dim sLine As String
        Dim sLineParts() As String
        Dim bCopy As Boolean = False
        Dim iCount As Integer

        iCol = iCol - 1
        ' An empty start text means copying begins at the first data line.
        If sTextToStartAt = "" Then
            bCopy = True
        End If

        Dim SR As New System.IO.StreamReader(sSourceFile)
        Dim SW As New System.IO.StreamWriter(sTargetFile)

        sLine = SR.ReadLine
        If bIncludeHeader Then
            If Not sLine Is Nothing Then
                SW.WriteLine(sLine)
                sLine = SR.ReadLine
            End If
        End If
        While Not sLine Is Nothing
            sLineParts = sLine.Split(vbTab)
            If sLineParts.GetUpperBound(0) >= iCol Then
                ' The stop test below only runs once copying has started, so a stop text seen
                ' earlier is ignored. If the start and stop texts are on the same line, that line
                ' ends the copy and is not written.
                If bCopy = False Then
                    If Not sLineParts(iCol).IndexOf(sTextToStartAt) < 0 Then
                        bCopy = True
                    End If
                End If
                If bCopy Then
                    If sTextToStopAt <> "" Then
                        If Not sLineParts(iCol).IndexOf(sTextToStopAt) < 0 Then
                            SR.Close()
                            SW.Close()
                            Return iCount
                        End If
                    End If
                End If
            End If
            ' Lines too short for the column are never tested, but they are still copied while
            ' copying is on.
            If bCopy Then
                SW.WriteLine(sLine)
                iCount += 1
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()
        SW.Close()

        Return iCount

    End Function

    ''' <summary>
    ''' Treats each row as repeating groups of iPeriodicity fields and, after each group, appends
    ''' the group's main value minus its two subtract values. iMainCol and the first two entries of
    ''' iSubtractCols are 1-based positions inside a group. Example: period 3, main 1, subtract 2
    ''' and 3, and the group 10, 3, 2 give 10, 3, 2, 5. Fields after the last whole group are
    ''' dropped: 7 fields with period 3 give 2 groups.
    ''' </summary>
    Public Sub SubtractCols(ByRef sSourceFile As String, iMainCol As Integer, iSubtractCols As Integer(), iPeriodicity As Integer, ByRef sTargetFile As String)
        Dim sLine As String
        Dim sLineParts() As String
        Dim iPtrRow As Integer
        Dim iPtrCol As Integer

        iMainCol = iMainCol - 1
        ' Arrays are reference types, so these decrements change the caller's array. Calling again
        ' with the same array would shift the positions once more.
        iSubtractCols(0) -= 1
        iSubtractCols(1) -= 1

        Dim SR As New System.IO.StreamReader(sSourceFile)
        Dim SW As New System.IO.StreamWriter(sTargetFile)

        sLine = SR.ReadLine
        ' The first line is taken as the header. Each group's labels are copied, followed by the
        ' main column's label with _sub added.
        sLineParts = sLine.Split(vbTab)

        'header 
        For iPtrRow = 0 To Int((UBound(sLineParts) + 1) / iPeriodicity) - 1
            For iPtrCol = 0 To iPeriodicity - 1
                SW.Write(sLineParts(iPtrRow * iPeriodicity + iPtrCol) & vbTab)
            Next
            SW.Write(sLineParts(iPtrRow * iPeriodicity + iMainCol) & "_sub" & vbTab)
        Next
        SW.WriteLine()

        sLine = SR.ReadLine
        While Not sLine Is Nothing
            sLineParts = sLine.Split(vbTab)
            For iPtrRow = 0 To Int((UBound(sLineParts) + 1) / iPeriodicity) - 1
                For iPtrCol = 0 To iPeriodicity - 1
                    SW.Write(sLineParts(iPtrRow * iPeriodicity + iPtrCol) & vbTab)
                Next
                ' An empty or -1 main value gives an empty cell, which keeps the columns aligned.
                If sLineParts(iPtrRow * iPeriodicity + iMainCol) = "" Or sLineParts(iPtrRow * iPeriodicity + iMainCol) = "-1" Then
                    SW.Write(vbTab)
                Else
                    Try
                        ' Val reads only leading numeric text, so a non-numeric subtract field
                        ' counts as 0. Any exception still leaves an empty cell.
                        SW.Write(Val(sLineParts(iPtrRow * iPeriodicity + iMainCol)) - Val(sLineParts(iPtrRow * iPeriodicity + iSubtractCols(0))) - Val(sLineParts(iPtrRow * iPeriodicity + iSubtractCols(1))) & vbTab)
                    Catch ex As Exception
                        SW.Write(vbTab)
                    End Try
                End If
            Next
            ' Every cell, including the last, is followed by a tab, so each row ends with a tab
            ' before the newline.
            SW.WriteLine()
            sLine = SR.ReadLine
        End While
        SR.Close()
        SW.Close()
    End Sub

    ''' <summary>
    ''' Merges named columns from several files side by side into one file. sColList names the
    ''' columns by header text, separated by semicolons. Each file's header row maps the names to
    ''' positions, and a name missing from a file leaves that file's cells empty. Lines are kept
    ''' only if the column named sColToMatchName contains sStringToMatchInCol. Kept lines are packed
    ''' from row 1 in each file, so rows line up by kept order, not by source line number.
    ''' </summary>
    Public Sub ExtractColsFomFileAllFilesInFolderToOneFileTextMatch(ByRef sFilenameList() As String, sColToMatchName As String, ByRef sStringToMatchInCol As String, ByRef sColList As String, ByRef sTextToRemoveFromFilenames As String, ByRef sSaveFile As String, ByRef frmSearch As Form)
        'for each file and col get name (excluding, filtered out file title text) and col to be extracted, lines with the match string are filtered out
        'NB IF match col is not found then no filtering takes place
        Dim iFilePtr As Integer
        Dim iColPtr As Integer
        Dim iMatchcolPtr As Integer
        Dim iLinePtr As Integer
        Dim iSaveFileLineptr As Integer
        Dim iLineCount As Integer
        Dim iMaxLines As Integer
        Dim iMatchCol As Integer
        Dim sColParts As String() = sColList.Split(";")
        Dim sLineLineParts As String()
        Dim sLine As String
        Dim sLineParts() As String
        Dim sArray(,,) As String
        Dim iColsToExtract() As Integer
        Dim SR As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter

        'find max lines
        For iColPtr = 0 To UBound(sColParts)
            sColParts(iColPtr) = sColParts(iColPtr).Trim
        Next

        For iFilePtr = 0 To UBound(sFilenameList)
            frmSearch.Text = sFilenameList(iFilePtr)
            Application.DoEvents()
            ' The longest file sets the first dimension of the three-dimensional buffer, which is
            ' indexed by row, file and column.
            iLineCount = modBasicFileOperations.i_CountLinesInFile(sFilenameList(iFilePtr), False)
            If iLineCount > iMaxLines Then
                iMaxLines = iLineCount
            End If
        Next

        ReDim sArray(iMaxLines, UBound(sFilenameList), UBound(sColParts))
        ReDim iColsToExtract(UBound(sColParts))

        For iFilePtr = 0 To UBound(sFilenameList)
            frmSearch.Text = sFilenameList(iFilePtr)
            Application.DoEvents()
            For iColPtr = 0 To UBound(sColParts)
                ' -1 marks a column not found in this file's header; such cells are never filled.
                iColsToExtract(iColPtr) = -1
            Next
            SR = New System.IO.StreamReader(sFilenameList(iFilePtr))
            'just extract one line to get col labels
            sLine = SR.ReadLine
            sLineParts = sLine.Split(vbTab)
            For iColPtr = 0 To UBound(sColParts)
                For iMatchcolPtr = 0 To UBound(sLineParts)
                    If sColParts(iColPtr) = sLineParts(iMatchcolPtr) Then
                        iColsToExtract(iColPtr) = iMatchcolPtr
                        Exit For
                    End If
                Next
            Next

            '**************match col
            iMatchCol = -1
            If sColToMatchName <> "" Then
                For iMatchcolPtr = 0 To UBound(sLineParts)
                    If sColToMatchName = sLineParts(iMatchcolPtr) Then
                        iMatchCol = iMatchcolPtr
                        Exit For
                    End If
                Next
                If iMatchCol = -1 Then
                    MsgBox("Warning! Column to match " & sColToMatchName & " not found in " & sFilenameList(iFilePtr) & ". No filtering will be peformed on this file.")
                End If
            End If

            sLine = SR.ReadLine
            iSaveFileLineptr = 1
            While Not sLine Is Nothing

                sLineLineParts = sLine.Split(vbTab)

                ' AndAlso binds tighter than OrElse, so the field is read only when the match
                ' column exists on this line. An empty match string matches every such line.
                If iMatchCol = -1 OrElse (iMatchCol <= UBound(sLineLineParts)) AndAlso (Not sLineLineParts(iMatchCol).IndexOf(sStringToMatchInCol) < 0) Then
                    For iColPtr = 0 To UBound(sColParts)
                        'only if iColsToExtract(iColPtr <> -1 then extratc is done. 
                        If UBound(sLineLineParts) >= iColsToExtract(iColPtr) AndAlso iColsToExtract(iColPtr) >= 0 Then
                            sArray(iSaveFileLineptr, iFilePtr, iColPtr) = sLineLineParts(iColsToExtract(iColPtr))
                        End If
                    Next iColPtr
                    iSaveFileLineptr += 1
                End If
                sLine = SR.ReadLine
            End While
            SR.Close()

            Application.DoEvents()
        Next

        'now save
        SW = New System.IO.StreamWriter(sSaveFile)
        'print header

        For iFilePtr = 0 To UBound(sFilenameList)
            For iColPtr = 0 To UBound(sColParts)
                ' Each header cell is the file name without folder or extension, taken after
                ' sTextToRemoveFromFilenames is removed from the path, then _ and the column name.
                SW.Write(modSiteNameExtractionAndSiteADMs.s_ChopFileNameExtension(modBasicFileOperations.s_GetFileNameOfFile(If(sTextToRemoveFromFilenames = "", sFilenameList(iFilePtr), sFilenameList(iFilePtr).Replace(sTextToRemoveFromFilenames, ""))) & "_" & sColParts(iColPtr) & vbTab))
            Next
        Next
        SW.WriteLine()
        'write cols
        For iLinePtr = 1 To iMaxLines
            For iFilePtr = 0 To UBound(sFilenameList)
                For iColPtr = 0 To UBound(sColParts)
                    SW.Write(sArray(iLinePtr, iFilePtr, iColPtr) & vbTab)
                Next
            Next
            SW.WriteLine()
        Next
        SW.Close()

    End Sub

    ''' <summary>
    ''' Loads a tab-separated file into sArray with the header in row 0. The header sets the column
    ''' count, so extra fields on later lines are dropped and missing ones stay Nothing. On return
    ''' iRows is the last filled row index, equal to the number of non-blank data lines, and iCols
    ''' is the last column index. An empty file sets iRows to -1 and leaves sArray and iCols
    ''' untouched.
    ''' </summary>
    Public Sub ReadTabSepFileIntoZeroIndexedTextArray(ByRef sSourceFile As String, ByRef sArray(,) As String, ByRef iRows As Integer, ByRef iCols As Integer)
        Dim sLine As String
        Dim sLineParts() As String
        Dim iCol As Integer
        Dim SR As System.IO.StreamReader

        'initialise and dimension sArray
        iRows = modBasicFileOperations.i_CountLinesInFile(sSourceFile, False)
        If (iRows < 1) Then
            iRows = -1
            Exit Sub
        End If

        SR = New System.IO.StreamReader(sSourceFile)
        sLine = SR.ReadLine
        sLineParts = sLine.Split(vbTab)
        iCols = UBound(sLineParts)

        ' Rows are sized by the total line count. Blank lines are skipped later, so trailing rows
        ' can remain Nothing.
        ReDim sArray(iRows, iCols)
        iRows = 0 'to get ptr to largest index

        'col headers
        For iCol = 0 To iCols
            sArray(iRows, iCol) = sLineParts(iCol)
        Next

        If Not sLine Is Nothing Then
            sLine = SR.ReadLine
        End If
        Do Until sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                iRows += 1
                For iCol = 0 To iCols
                    If iCol <= UBound(sLineParts) Then
                        sArray(iRows, iCol) = sLineParts(iCol)
                    End If
                Next iCol
            End If
            sLine = SR.ReadLine
        Loop
        SR.Close()

    End Sub

    ''' <summary>
    ''' Counts non-blank lines, including those too short for the column, into iLineCount, and
    ''' counts the distinct trimmed values of column iSourceCol (1-based) into iNonDuplicateCount.
    ''' The per-value counts are discarded. bIgnoreHeader skips the first line.
    ''' </summary>
    Public Sub CountFrequencyOfTextsInColumnNNoDuplicates(ByRef sSourceFile As String, iSourceCol As Integer, bIgnoreHeader As Boolean, ByRef iLineCount As Integer, ByRef iNonDuplicateCount As Integer)
        Dim iInitialTriePosArraysDimension As Integer = 10000
        Dim iNonDuplicateCountLocal As Integer
        Dim sLine As String
        Dim sLineParts() As String
        Dim sTrieWord(iInitialTriePosArraysDimension) As String
        Dim iTrieFrequency(iInitialTriePosArraysDimension) As Integer
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTriePtr(iInitialTriePosArraysDimension) As Integer

        iSourceCol = iSourceCol - 1
        iLineCount = 0

        Dim SR As New System.IO.StreamReader(sSourceFile)
        sLine = SR.ReadLine
        If bIgnoreHeader AndAlso Not sLine Is Nothing Then
            sLine = SR.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                iLineCount += 1
                If UBound(sLineParts) >= iSourceCol Then
                    If iNonDuplicateCountLocal = iInitialTriePosArraysDimension Then
                        iInitialTriePosArraysDimension = iInitialTriePosArraysDimension * 2
                        ReDim Preserve sTrieWord(iInitialTriePosArraysDimension)
                        ReDim Preserve iTrieFrequency(iInitialTriePosArraysDimension)
                        ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                        ReDim Preserve iTriePtr(iInitialTriePosArraysDimension)
                    End If
                    ' Trimming merges values that differ only in surrounding spaces. The arrays
                    ' are passed in the same positional order used by the other counting routines
                    ' in this module.
                    Trie.i_GetTriePositionForStringAndRecordCount(sLineParts(iSourceCol).Trim, 1, sTrieWord, iTriePtr, iTrieFrequency, iTrieLessPtr, iNonDuplicateCountLocal)
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()

        iNonDuplicateCount = iNonDuplicateCountLocal
    End Sub

    ''' <summary>
    ''' Works like the three-argument overload, but each value is first cut at the first occurrence
    ''' of sTruncateSourceColAtText: cutting at a semicolon, a;b and a;c both count as a. A value
    ''' that starts with the text becomes empty and is counted as such. An empty truncation text
    ''' hands the work to the overload, whose output header differs.
    ''' </summary>
    Public Sub CountFrequencyOfTextsInColumnN(ByRef sSourceFile As String, iSourceCol As Integer, sTruncateSourceColAtText As String, sTargetFile As String)
        Dim iInitialTriePosArraysDimension As Integer = 10000
        Dim sLine As String
        Dim sLineParts() As String
        Dim sTrieWord(iInitialTriePosArraysDimension) As String
        Dim iTrieOrderOfEncounter(iInitialTriePosArraysDimension) As Integer
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTriePtr(iInitialTriePosArraysDimension) As Integer
        Dim iPtr As Integer
        Dim iNonDuplicateCount As Integer
        Dim iIndexFound As Integer

        Dim SR As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter

        If sTruncateSourceColAtText = "" Then
            CountFrequencyOfTextsInColumnN(sSourceFile, iSourceCol, sTargetFile)
            Exit Sub
        End If


        iSourceCol = iSourceCol - 1

        SR = New System.IO.StreamReader(sSourceFile)
        ' There is no header skip: the first line's value is counted like any other.
        sLine = SR.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If UBound(sLineParts) >= iSourceCol Then
                    iIndexFound = sLineParts(iSourceCol).IndexOf(sTruncateSourceColAtText)
                    If iIndexFound >= 0 Then
                        sLineParts(iSourceCol) = sLineParts(iSourceCol).Substring(0, iIndexFound)
                    End If
                    If iNonDuplicateCount = iInitialTriePosArraysDimension Then
                        iInitialTriePosArraysDimension = iInitialTriePosArraysDimension * 2
                        ReDim Preserve sTrieWord(iInitialTriePosArraysDimension)
                        ReDim Preserve iTrieOrderOfEncounter(iInitialTriePosArraysDimension)
                        ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                        ReDim Preserve iTriePtr(iInitialTriePosArraysDimension)
                    End If
                    Trie.i_GetTriePositionForStringAndRecordCount(sLineParts(iSourceCol), 1, sTrieWord, iTriePtr, iTrieOrderOfEncounter, iTrieLessPtr, iNonDuplicateCount)
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()

        SW = New System.IO.StreamWriter(sTargetFile)

        SW.WriteLine("Text_truncated_at_" & sTruncateSourceColAtText & vbTab & "Frequency")
        ' Entries are written in index order 1 to count, without sorting. The array passed fourth
        ' to the counting call supplies the Frequency column.
        For iPtr = 1 To iNonDuplicateCount
            SW.WriteLine(sTrieWord(iPtr) & vbTab & iTriePtr(iPtr))
        Next
        SW.Close()

    End Sub

    ''' <summary>
    ''' Counts each distinct value of column iSourceCol (1-based) over every non-blank line, header
    ''' included, and writes a Text and Frequency table in trie index order.
    ''' </summary>
    Public Sub CountFrequencyOfTextsInColumnN(ByRef sSourceFile As String, iSourceCol As Integer, sTargetFile As String)
        Dim iInitialTriePosArraysDimension As Integer = 10000
        Dim sLine As String
        Dim sLineParts() As String
        Dim sTrieWord(iInitialTriePosArraysDimension) As String
        Dim iTrieOrderOfEncounter(iInitialTriePosArraysDimension) As Integer
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTriePtr(iInitialTriePosArraysDimension) As Integer
        Dim iPtr As Integer
        Dim iNonDuplicateCount As Integer

        Dim SR As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter

        iSourceCol = iSourceCol - 1

        SR = New System.IO.StreamReader(sSourceFile)
        sLine = SR.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If UBound(sLineParts) >= iSourceCol Then
                    If iNonDuplicateCount = iInitialTriePosArraysDimension Then
                        iInitialTriePosArraysDimension = iInitialTriePosArraysDimension * 2
                        ReDim Preserve sTrieWord(iInitialTriePosArraysDimension)
                        ReDim Preserve iTrieOrderOfEncounter(iInitialTriePosArraysDimension)
                        ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                        ReDim Preserve iTriePtr(iInitialTriePosArraysDimension)
                    End If
                    Trie.i_GetTriePositionForStringAndRecordCount(sLineParts(iSourceCol), 1, sTrieWord, iTriePtr, iTrieOrderOfEncounter, iTrieLessPtr, iNonDuplicateCount)
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()

        SW = New System.IO.StreamWriter(sTargetFile)

        SW.WriteLine("Text" & vbTab & "Frequency")
        For iPtr = 1 To iNonDuplicateCount
            SW.WriteLine(sTrieWord(iPtr) & vbTab & iTriePtr(iPtr))
        Next
        SW.Close()

    End Sub
    ''' <summary>
    ''' Counts the parts of a multi-valued column. Each cell is split on sSeparator, parts are
    ''' trimmed, empty parts are ignored, and each remaining part is counted. With
    ''' bEliminateDuplicatesWithinCells, a part repeated inside one cell counts once, so a; b; a
    ''' adds one to a and one to b. The output is sorted by frequency, highest first.
    ''' </summary>
    Public Sub CountFrequencyOfTextsInColumnNVariableSeparator(ByRef sSourceFile As String, iSourceCol As Integer, sTargetFile As String, sSeparator As String, bEliminateDuplicatesWithinCells As Boolean)
        Dim iInitialTriePosArraysDimension As Integer = 10000
        Dim sLine As String
        Dim sLineParts() As String
        Dim sLineCellParts() As String
        Dim sTrieWord(iInitialTriePosArraysDimension) As String
        Dim iTrieOrderOfEncounter(iInitialTriePosArraysDimension) As Integer
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTriePtr(iInitialTriePosArraysDimension) As Integer
        Dim iPtr As Integer
        Dim iNonDuplicateCount As Integer

        Dim SR As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter

        iSourceCol = iSourceCol - 1

        SR = New System.IO.StreamReader(sSourceFile)
        sLine = SR.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If UBound(sLineParts) >= iSourceCol Then
                    If sLineParts(iSourceCol) <> "" Then
                        'first if required remove duplicates in cells
                        sLineCellParts = sLineParts(iSourceCol).Split(sSeparator)
                        If bEliminateDuplicatesWithinCells Then
                            If UBound(sLineCellParts) > 0 Then
                                ' A fresh local trie per cell, sized for its parts plus spare
                                ' slots, so duplicate detection never spans cells.
                                Dim sTrieWordLocal(UBound(sLineCellParts) + 2) As String
                                Dim iTrieOrderOfEncounterLocal(UBound(sLineCellParts) + 2) As Integer
                                Dim iTrieLessPtrLocal(UBound(sLineCellParts) + 2) As Integer
                                Dim iNonDuplicateCountLocal As Integer = 0

                                For iPtr = 0 To UBound(sLineCellParts)
                                    sLineCellParts(iPtr) = sLineCellParts(iPtr).Trim
                                    If sLineCellParts(iPtr) <> "" Then
                                        Dim iOldCount As Integer = iNonDuplicateCountLocal
                                        Trie.i_GetTriePositionForString(sLineCellParts(iPtr), sTrieWordLocal, iTrieOrderOfEncounterLocal, iTrieLessPtrLocal, iNonDuplicateCountLocal, False)
                                        ' An unchanged distinct count means the part was already
                                        ' in this cell's trie. Blanking it makes the counting loop
                                        ' below skip it.
                                        If iOldCount = iNonDuplicateCountLocal Then
                                            sLineCellParts(iPtr) = ""
                                        End If
                                    End If
                                Next

                            End If
                        End If
                        For iPtr = 0 To UBound(sLineCellParts)
                            sLineCellParts(iPtr) = sLineCellParts(iPtr).Trim
                            If sLineCellParts(iPtr) <> "" Then
                                If iNonDuplicateCount = iInitialTriePosArraysDimension Then
                                    iInitialTriePosArraysDimension = iInitialTriePosArraysDimension * 2
                                    ReDim Preserve sTrieWord(iInitialTriePosArraysDimension)
                                    ReDim Preserve iTrieOrderOfEncounter(iInitialTriePosArraysDimension)
                                    ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                                    ReDim Preserve iTriePtr(iInitialTriePosArraysDimension)
                                End If
                                Trie.i_GetTriePositionForStringAndRecordCount(sLineCellParts(iPtr), 1, sTrieWord, iTriePtr, iTrieOrderOfEncounter, iTrieLessPtr, iNonDuplicateCount)
                            End If
                        Next
                    End If
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()

        SW = New System.IO.StreamWriter(sTargetFile)

        ' The header line is written even when nothing was counted.
        SW.WriteLine("Text" & vbTab & "Frequency")
        If iNonDuplicateCount > 0 Then
            ' Sorting an index array leaves the trie arrays in place, so words and counts stay
            ' aligned by trie position.
            Dim iOrder(iNonDuplicateCount) As Integer
            For iPtr = 1 To iNonDuplicateCount
                iOrder(iPtr) = iPtr
            Next

            Sort.QuickSortNumbersDescendingViaIndex(iTriePtr, iOrder, 1, iNonDuplicateCount)

            For iPtr = 1 To iNonDuplicateCount
                SW.WriteLine(sTrieWord(iOrder(iPtr)) & vbTab & iTriePtr(iOrder(iPtr)))
            Next
        End If
        SW.Close()

    End Sub

    ''' <summary>
    ''' Splits column iSourceCol on sSeparator, optionally lower-cased. For each part it records the
    ''' number of occurrences, written as Lines, and the sum of the numeric iFreqCol values on those
    ''' lines. Example: rows x;y with 5 and x with 2 give x with 2 and 7, and y with 1 and 5. Both
    ''' columns are 1-based.
    ''' </summary>
    Public Sub CountFrequencyOfTextsInColumnNVariableSeparatorAndFreq(ByRef sSourceFile As String, iSourceCol As Integer, iFreqCol As Integer, bToLower As Boolean, sTargetFile As String, sSeparator As String)
        Dim iInitialTriePosArraysDimension As Integer = 10000
        Dim sLine As String
        Dim sLineParts() As String
        Dim sLineCellParts() As String
        Dim sTrieWord(iInitialTriePosArraysDimension) As String
        Dim iTrieOrderOfEncounter(iInitialTriePosArraysDimension) As Integer
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTriePtr(iInitialTriePosArraysDimension) As Integer
        Dim iTrieFrequencyTotal(iInitialTriePosArraysDimension) As Integer
        Dim iPtr As Integer
        Dim iNonDuplicateCount As Integer
        Dim iIndex As Integer

        Dim SR As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter

        iSourceCol = iSourceCol - 1
        iFreqCol = iFreqCol - 1

        SR = New System.IO.StreamReader(sSourceFile)
        sLine = SR.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                sLineParts = sLine.Split(vbTab)
                If UBound(sLineParts) >= iSourceCol Then
                    If sLineParts(iSourceCol) <> "" Then
                        If bToLower Then
                            sLineCellParts = sLineParts(iSourceCol).ToLower.Split(sSeparator)
                        Else
                            sLineCellParts = sLineParts(iSourceCol).Split(sSeparator)
                        End If

                        For iPtr = 0 To UBound(sLineCellParts)
                            sLineCellParts(iPtr) = sLineCellParts(iPtr).Trim
                            If sLineCellParts(iPtr) <> "" Then
                                If iNonDuplicateCount = iInitialTriePosArraysDimension Then
                                    iInitialTriePosArraysDimension = iInitialTriePosArraysDimension * 2
                                    ReDim Preserve sTrieWord(iInitialTriePosArraysDimension)
                                    ReDim Preserve iTrieOrderOfEncounter(iInitialTriePosArraysDimension)
                                    ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                                    ReDim Preserve iTriePtr(iInitialTriePosArraysDimension)
                                    ReDim Preserve iTrieFrequencyTotal(iInitialTriePosArraysDimension)
                                End If
                                ' The returned index is the part's trie entry, reused to add to
                                ' the parallel totals array. That array has to grow with the
                                ' others to stay aligned.
                                iIndex = Trie.i_GetTriePositionForStringAndRecordCount(sLineCellParts(iPtr), 1, sTrieWord, iTriePtr, iTrieOrderOfEncounter, iTrieLessPtr, iNonDuplicateCount)
                                ' If the frequency column is missing, the part is still counted
                                ' but its total is unchanged. Val makes non-numeric values add 0.
                                If UBound(sLineParts) >= iFreqCol Then iTrieFrequencyTotal(iIndex) += Val(sLineParts(iFreqCol))
                            End If
                        Next
                    End If
                End If
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()

        SW = New System.IO.StreamWriter(sTargetFile)

        SW.WriteLine("Text" & vbTab & "Lines" & vbTab & "FrequencyTotal")
        For iPtr = 1 To iNonDuplicateCount
            SW.WriteLine(sTrieWord(iPtr) & vbTab & iTriePtr(iPtr) & vbTab & iTrieFrequencyTotal(iPtr))
        Next
        SW.Close()

    End Sub

    Public Function s_MakeListOfHyperlinksFromText(ByRef sHTML As String, sSeparator As String) As String
        'assumes that text is HTML scraped from the web page and and only href attributes of <a> tags have been preserves
        'hyperlinks can be in either direction "..." separator "..."
        'returns separator separated list of urls
        Dim sLink As String
        Dim sLinkHttps As String

        sLink = s_MakeListOfHyperlinksFromTextSpecifiedStart(sHTML, "http://", sSeparator)
        sLinkHttps = s_MakeListOfHyperlinksFromTextSpecifiedStart(sHTML, "https://", sSeparator)

        ' Joining only non-empty lists avoids a stray separator.
        If sLink = "" Then
            Return sLinkHttps
        ElseIf sLinkHttps = "" Then
            Return sLink
        Else
            Return sLink & sSeparator & sLinkHttps
        End If

    End Function

    Public Function s_MakeListOfHyperlinksFromTextSpecifiedStart(ByRef sHTML As String, ByRef sHyperlinkStart As String, sSeparator As String) As String
        Dim sUrlList As String
        Dim iPtrStart As Integer
        Dim iPtrEnd As Integer

        iPtrStart = sHTML.IndexOf(sHyperlinkStart)
        If iPtrStart < 0 Then
            Return ""
        End If
        Do While iPtrStart >= 0
            iPtrEnd = iPtrStart + sHyperlinkStart.Length
            For iPtrEnd = iPtrEnd To sHTML.Length - 1
                ' & and ; are in the allowed set, so HTML entities stay inside the link and are
                ' dealt with by s_TrimBadCharsFromURLinText.
                If Not "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789-._~:/?#[]@!$&'()*+,;=%".IndexOf(sHTML.Substring(iPtrEnd, 1)) >= 0 Then
                    Exit For
                End If
            Next
            ' A link that runs to the end of the text ends the scan here, since no later prefix
            ' can follow.
            If iPtrEnd >= sHTML.Length Then
                Return (sUrlList & sSeparator & s_TrimBadCharsFromURLinText(sHTML.Substring(iPtrStart))).Trim(sSeparator)
            Else
                sUrlList &= sSeparator & s_TrimBadCharsFromURLinText(sHTML.Substring(iPtrStart, iPtrEnd - iPtrStart))
                ' Searching from iPtrEnd prevents a match inside the link just taken.
                iPtrStart = sHTML.IndexOf(sHyperlinkStart, iPtrEnd)
            End If
        Loop
        ' Each link was added with a leading separator; the trim removes the one before the first
        ' link.
        Return sUrlList.Trim(sSeparator)
    End Function

    ''' <summary>
    ''' Cleans one extracted link. It first trims dots, commas and closing brackets from both ends
    ''' and strips the subscript tag entities, then handles the remaining entities, and ends by
    ''' trimming ; and . again. Order matters: &amp;amp;quot; becomes &amp;quot; and is then
    ''' removed. The final dot trim catches dots exposed by entity removal, as in x.org.&amp;quot;.
    ''' </summary>
    Private Function s_TrimBadCharsFromURLinText(ByVal sURL As String) As String
        If sURL.IndexOf(".") >= 0 Then
            sURL = sURL.Trim(".")
        End If
        If sURL.IndexOf(",") >= 0 Then
            sURL = sURL.Trim(",")
        End If
        If sURL.IndexOf(")") >= 0 Then
            sURL = sURL.Trim(")")
        End If
        If sURL.IndexOf("&lt;SUB&gt;") >= 0 Then
            sURL = sURL.Replace("&lt;SUB&gt;", "")
        End If
        If sURL.IndexOf("&lt;/SUB&gt;") >= 0 Then
            sURL = sURL.Replace("&lt;/SUB&gt;", "")
        End If
        If sURL.IndexOf("&amp;") >= 0 Then
            sURL = sURL.Replace("&amp;", "&")
        End If
        If sURL.IndexOf("&gt;") >= 0 Then
            ' &amp; is decoded to "&", while &gt;, &lt; and &quot; are removed entirely.
            sURL = sURL.Replace("&gt;", "")
        End If
        If sURL.IndexOf("&lt;") >= 0 Then
            sURL = sURL.Replace("&lt;", "")
        End If
        If sURL.IndexOf("&quot;") >= 0 Then
            sURL = sURL.Replace("&quot;", "")
        End If
        If sURL.IndexOf(";") >= 0 Then
            sURL = sURL.Trim(";")
        End If
        If sURL.IndexOf(".") >= 0 Then
            sURL = sURL.Trim(".")
        End If

        Return sURL
    End Function

    ''' <summary>
    ''' For every .txt file in the folder, writes two sentence files: one that ends sentences at . !
    ''' ?, and one that also ends them at ; and :. Output names add a suffix to the full input name,
    ''' so play.txt gives play.txt long sentences.txt. GetFiles lists the files once, so these
    ''' outputs are not processed again in this call.
    ''' </summary>
    Public Sub CreateShakespeareSentencesAllFilesInFolder(ByRef sInputFolder As String)
        Dim iFileCounter As Integer
        Dim sLongSentences As String() = "!|?".Split("|")
        Dim sLongSentencesAppendage As String = " long sentences"
        Dim sShortSentences As String() = "!|?|;|:".Split("|")
        Dim sShortSentencesAppendage As String = " short sentences"
        Dim sFiles() As String = IO.Directory.GetFiles(sInputFolder, "*.txt")
        For iFileCounter = 0 To UBound(sFiles)
            CreateShakespeareSentences(sFiles(iFileCounter), sLongSentences, sFiles(iFileCounter) & sLongSentencesAppendage & ".txt")
            CreateShakespeareSentences(sFiles(iFileCounter), sShortSentences, sFiles(iFileCounter) & sShortSentencesAppendage & ".txt")
        Next
    End Sub

    ''' <summary>
    ''' Reads sInput as UTF-8 and writes one sentence per line. A sentence may span lines: text
    ''' after the last ender on a line is carried in sSentence and joined with a space to the next
    ''' line. Example: the lines Go. Now and then! write Go. and then Now then!.
    ''' </summary>
    Private Sub CreateShakespeareSentences(ByRef sInput As String, ByRef sSentenceEnders As String(), ByRef sOutput As String)

        Dim sLine As String
        Dim sSentence As String = ""
        Dim iSentenceEndPtr As Integer
        Dim bIsRubbishline As Boolean


        Dim SR As New IO.StreamReader(sInput, System.Text.Encoding.UTF8)
        Dim SW As New IO.StreamWriter(sOutput)

        sLine = SR.ReadLine
        While Not sLine Is Nothing
            ' A <STAGE DIR> marker line and the two lines after it are skipped, and processing
            ' resumes with the third line after the marker.
            If sLine = "<STAGE DIR>" Then
                sLine = SR.ReadLine
                sLine = SR.ReadLine
                sLine = SR.ReadLine
                If sLine Is Nothing Then Exit While
            End If
            ' Any line containing < ends the pending sentence and is itself discarded.
            If sLine.IndexOf("<") >= 0 Then
                bIsRubbishline = True
            Else
                bIsRubbishline = False
            End If
            If bIsRubbishline Then
                PrintIfNotNull(sSentence, SW)
            Else
                iSentenceEndPtr = i_SentenceEnd(sLine, sSentenceEnders)
                ' Loops so that a line with several sentence ends writes each sentence in turn.
                Do While iSentenceEndPtr >= 0
                    ' The ender character is included. PrintIfNotNull then clears sSentence
                    ' through its ByRef parameter.
                    sSentence &= " " & sLine.Substring(0, iSentenceEndPtr + 1).Trim
                    PrintIfNotNull(sSentence, SW)

                    Try
                        ' iSentenceEndPtr + 1 is at most the line length, so Substring returns the
                        ' rest of the line, possibly empty.
                        sLine = sLine.Substring(iSentenceEndPtr + 1)
                    Catch ex As Exception
                        sSentence = ""
                    End Try
                    iSentenceEndPtr = i_SentenceEnd(sLine, sSentenceEnders)
                Loop
                If sLine <> "" Then
                    sSentence &= " " & sLine
                End If
            End If
            sLine = SR.ReadLine
        End While
        ' Writes out any sentence still pending at the end of the file.
        PrintIfNotNull(sSentence, SW)

        SR.Close()
        SW.Close()
    End Sub

    ''' <summary>
    ''' Returns the index of the earliest sentence end in sLine: the first full stop, an earlier
    ''' occurrence of any listed ender, or -1 if there is none. Example: Why? Yes. with enders ! and
    ''' ? gives 3, the position of the question mark.
    ''' </summary>
    Public Function i_SentenceEnd(ByRef sLine As String, ByRef sSentenceEnders As String()) As Integer
        Dim iEnd As Integer
        Dim iThisEnd As Integer
        Dim iPtr As Integer

        iEnd = sLine.IndexOf(".")
        For iPtr = 0 To UBound(sSentenceEnders)
            iThisEnd = sLine.IndexOf(sSentenceEnders(iPtr))
            ' And binds tighter than OrElse. An ender at index 0 only counts when no end has been
            ' found yet, and a missing ender (-1) cannot replace one already found.
            If iEnd < 0 OrElse iThisEnd > 0 And iThisEnd < iEnd Then
                iEnd = iThisEnd
            End If

        Next
        Return iEnd
    End Function

    ''' <summary>
    ''' Normalises the whitespace, writes the text if anything is left, then empties it. This ByRef
    ''' reset is what lets callers start a new sentence after each write.
    ''' </summary>
    Public Sub PrintIfNotNull(ByRef sText As String, ByRef swOut As System.IO.StreamWriter)
        'test for zero because of requirement for multiple sentencens per line
        sText = s_StripMultipleSpaces(sText).Trim
        If sText <> "" Then
            swOut.WriteLine(sText)
            sText = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns a copy with tabs turned into spaces and runs of spaces collapsed to one; the
    ''' caller's string is not changed. Text with no double space and no tab is returned at once,
    ''' unchanged.
    ''' </summary>
    Public Function s_StripMultipleSpaces(ByRef sText As String) As String
        If (sText.IndexOf("  ") < 0) AndAlso (sText.IndexOf(vbTab) < 0) Then
            Return sText
        End If
        Dim sTmp As String = sText
        StripMultipleSpaces(sTmp)
        Return sTmp
    End Function

    ''' <summary>
    ''' Returns a copy in which runs of sChar are collapsed to one, leaving the caller's string as
    ''' it was. If no doubled sChar exists, the text is returned at once.
    ''' </summary>
    Public Function s_StripMultipleCharacters(ByRef sText As String, ByRef sChar As String) As String
        If (sText.IndexOf(sChar & sChar) < 0) Then
            Return sText
        End If
        Dim sTmp As String = sText
        StripMultipleCharacters(sTmp, sChar)
        Return sTmp
    End Function

    ''' <summary>
    ''' Collapses every run of sChar to one, in place, by replacing runs of 8, then 4, then 2 until
    ''' none remain. Example: nine in a row become 2 after the 8-pass and 1 after the 2-pass. If a
    ''' replace fails to shorten the text, the routine stops instead of looping again.
    ''' </summary>
    Public Sub StripMultipleCharacters(ByRef sText As String, ByRef sChar As String)
        If (sText.IndexOf(sChar & sChar) < 0) Then
            Exit Sub
        End If

        Dim iLength As Integer
        Do Until sText.IndexOf(sChar & sChar & sChar & sChar & sChar & sChar & sChar & sChar) < 0
            iLength = sText.Length
            sText = sText.Replace(sChar & sChar & sChar & sChar & sChar & sChar & sChar & sChar, sChar)
            If iLength <= sText.Length Then
                Exit Sub
            End If
        Loop
        Do Until sText.IndexOf(sChar & sChar & sChar & sChar) < 0
            iLength = sText.Length
            sText = sText.Replace(sChar & sChar & sChar & sChar, sChar)
            If iLength <= sText.Length Then
                Exit Sub
            End If
        Loop
        Do Until sText.IndexOf(sChar & sChar) < 0
            iLength = sText.Length
            sText = sText.Replace(sChar & sChar, sChar)
            If iLength <= sText.Length Then
                Exit Sub
            End If
        Loop
    End Sub

    ''' <summary>
    ''' In-place version for spaces. Tabs become spaces first, then runs of 8, 4 and 2 spaces are
    ''' collapsed, so a, two tabs, two spaces, b becomes a b.
    ''' </summary>
    Public Sub StripMultipleSpaces(ByRef sText As String)
        If (sText.IndexOf("  ") < 0) AndAlso (sText.IndexOf(vbTab) < 0) Then
            Exit Sub
        End If

        Dim iLength As Integer
        If (sText.IndexOf(vbTab) >= 0) Then
            sText = sText.Replace(vbTab, " ")
        End If
        Do Until sText.IndexOf("        ") < 0
            iLength = sText.Length
            sText = sText.Replace("        ", " ")
            If iLength <= sText.Length Then
                Exit Sub
            End If
        Loop
        Do Until sText.IndexOf("    ") < 0
            iLength = sText.Length
            sText = sText.Replace("    ", " ")
            If iLength <= sText.Length Then
                Exit Sub
            End If
        Loop
        Do Until sText.IndexOf("  ") < 0
            iLength = sText.Length
            sText = sText.Replace("  ", " ")
            If iLength <= sText.Length Then
                Exit Sub
            End If
        Loop


    End Sub


    ''' <summary>
    ''' Adds each value of column iNameCol, used as a 0-based index, to the trie in sName, skipping
    ''' the header line. When iNameMax is already set, the existing trie is extended rather than
    ''' reset, so several files can be read into one trie.
    ''' </summary>
    Public Sub ReadTrieOfColumnValues(ByRef sTabSepDataFile As String, ByRef iNameCol As Integer, ByRef sName() As String, ByRef iNameLessPtr As Integer(), ByRef iNameMorePtr As Integer(), ByRef iNameCount As Integer, ByRef iNameMax As Integer)
        'read the names of each commenter from iNameCol and put them into a trie
        Dim sLine As String
        Dim sLineParts() As String

        If iNameMax < 1 Then
            iNameMax = 1000
            ReDim sName(iNameMax)
            ReDim iNameLessPtr(iNameMax)
            ReDim iNameMorePtr(iNameMax)
            iNameCount = 0
        End If


        Dim SR As New System.IO.StreamReader(sTabSepDataFile)

        sLine = SR.ReadLine

        If sLine IsNot Nothing Then 'assume header row
            sLine = SR.ReadLine
        End If

        While sLine IsNot Nothing
            sLineParts = sLine.Split(ControlChars.Tab)
            If UBound(sLineParts) >= iNameCol Then
                ' The arrays are doubled before the insert whenever the count reaches the bound,
                ' which keeps one free slot.
                If iNameCount = iNameMax Then
                    iNameMax *= 2
                    ReDim Preserve sName(iNameMax)
                    ReDim Preserve iNameLessPtr(iNameMax)
                    ReDim Preserve iNameMorePtr(iNameMax)
                End If
                Trie.i_GetTriePositionForString(sLineParts(iNameCol), sName, iNameLessPtr, iNameMorePtr, iNameCount, False)
            End If
            sLine = SR.ReadLine
        End While
        SR.Close()

    End Sub
    ''' <summary>
    ''' Writes one row per file and phrase with the article count, the mean and SD of normalised log
    ''' citations, and a 95% interval. The extra last file index is written as the All row and the
    ''' extra last phrase index as Any; combinations with no articles are left out. A second file,
    ''' named from sSaveFile with _info.txt, lists articles and log mean per file.
    ''' </summary>
    Public Sub CalculateAverageCitationImpactOfPhrases(ByRef sFilenames() As String, ByRef sPhrases() As String, ByRef iTextColList() As Integer, ByRef sDelimterList() As String, iCitationCol As Integer, ByRef sSaveFile As String)
        Dim iFilePtr As Integer
        Dim iPhrasePtr As Integer
        Dim iTextPtr As Integer
        Dim fLogTextmean(UBound(sFilenames)) As Double
        Dim iArticles(UBound(sFilenames)) As Integer
        Dim fErrorbar As Double

        ' Each dimension has one extra slot: the last file index totals all files, and the last
        ' phrase index counts articles with any phrase.
        Dim iPhraseArticleCount(UBound(sFilenames) + 1, UBound(sPhrases) + 1) As Integer 'last index is for all phrases
        Dim fNormalisedCitationImpactLogMean(UBound(sFilenames) + 1, UBound(sPhrases) + 1) As Double
        Dim fNormalisedCitationImpactLogSD(UBound(sFilenames) + 1, UBound(sPhrases) + 1) As Double
        'sFilenames always corresponds to iCiationList and iArticles, so the same index is used for these

        CalculateAverageCitationImpactOfPhrasesInFiles(sFilenames, sPhrases, iTextColList, sDelimterList, iCitationCol, fNormalisedCitationImpactLogMean, fNormalisedCitationImpactLogSD, iPhraseArticleCount, fLogTextmean, iArticles)

        Dim SW As New System.IO.StreamWriter(sSaveFile)

        SW.WriteLine("File" & vbTab & "Phrase" & vbTab & "Articles" & vbTab & "MeanLogTransformedNormalised" & vbTab & "SDLogTransformedNormalised" & vbTab & "Lower95" & vbTab & "Upper95" & vbTab & "ErrorBar95")

        For iFilePtr = 0 To UBound(sFilenames) + 1
            For iPhrasePtr = 0 To UBound(sPhrases) + 1
                If iPhraseArticleCount(iFilePtr, iPhrasePtr) > 0 Then
                    ' Half-width of a normal 95% interval, 1.96 × SD / √n. An SD of 0.5 over 25
                    ' articles gives 0.196.
                    fErrorbar = 1.96 * fNormalisedCitationImpactLogSD(iFilePtr, iPhrasePtr) / Sqrt(iPhraseArticleCount(iFilePtr, iPhrasePtr))
                    Dim sFilename As String
                    If iFilePtr <= UBound(sFilenames) Then
                        sFilename = sFilenames(iFilePtr)
                    Else
                        sFilename = "All"
                    End If
                    Dim sPhrase As String
                    If iPhrasePtr <= UBound(sPhrases) Then
                        sPhrase = sPhrases(iPhrasePtr)
                    Else
                        sPhrase = "Any"
                    End If

                    SW.WriteLine(sFilename & vbTab & sPhrase & vbTab & iPhraseArticleCount(iFilePtr, iPhrasePtr) & vbTab & Format(fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr), "0.000") & vbTab & Format(fNormalisedCitationImpactLogSD(iFilePtr, iPhrasePtr), "0.000") & vbTab & Format(fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr) - fErrorbar, "0.000") & vbTab & Format(fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr) + fErrorbar, "0.000") & vbTab & Format(fErrorbar, "0.000"))
                End If
            Next
        Next

        SW.Close()

        Application.DoEvents()

        'make file with infor about corpus size and impact of click logmean

        SW = New System.IO.StreamWriter(modSiteNameExtractionAndSiteADMs.s_ChopFileNameExtension(sSaveFile) & "_info.txt")
        SW.WriteLine("File" & vbTab & "Articles" & vbTab & "Logmean")
        For iTextPtr = 0 To UBound(sFilenames)
            SW.WriteLine(sFilenames(iTextPtr) & vbTab & iArticles(iTextPtr) & vbTab & Format(fLogTextmean(iTextPtr), "0.000"))
        Next
        SW.Close()

    End Sub
    ''' <summary>
    ''' Groups terms by how many articles use them. For each such frequency it reports the mean and
    ''' SD of normalised log citations of articles using terms of that frequency, how many terms
    ''' share it, and one example term. It also writes _list.txt with each term and its article
    ''' count in sorted order, and _info.txt with per-file article counts and log means.
    ''' </summary>
    Public Sub CalculateAverageCitationImpactOfTerms(ByRef sFilenames() As String, ByRef iTextColList() As Integer, ByRef sDelimterList() As String, iCitationCol As Integer, ByRef sSaveFile As String)
        Dim sWord() As String
        Dim iWordLessPtr() As Integer
        Dim iWordMorePtr() As Integer
        Dim iTextPtr As Integer
        Dim fLogTextmean(UBound(sFilenames)) As Double
        Dim iArticles(UBound(sFilenames)) As Integer
        Dim fErrorbar As Double

        Dim iWordCount As Integer
        Dim iMaxOrderOfEncounter As Integer
        Dim iMaxFreq As Integer
        Dim iPtr As Integer
        Dim iWordPtr As Integer
        Dim iWordFreq() As Integer
        Dim iFreqSampleSize() As Integer
        Dim fFreqNormalisedTransformedSum() As Double
        Dim fFreqNormalisedTransformedSumSq() As Double
        Dim fFreqNormalisedTransformedMean() As Double
        Dim fFreqNormalisedTransformedSD() As Double

        Dim iWordFreqRanks() As Integer
        Dim iTermCount() As Integer
        Dim SW As System.IO.StreamWriter

        ' iMaxOrderOfEncounter is 0 here, so the called routine allocates fresh word arrays.
        ' iWordFreq then holds, for each term, the number of articles that contain it.
        MakeWordFrequencyArrayOfTermsInFiles(sFilenames, iTextColList, sDelimterList, sWord, iWordLessPtr, iWordMorePtr, iWordCount, iMaxOrderOfEncounter, iWordFreq)
        'find maxfreq
        For iPtr = 1 To iWordCount
            If iWordFreq(iPtr) > iMaxFreq Then
                iMaxFreq = iWordFreq(iPtr)
            End If
        Next
        ' The statistics arrays are indexed by article frequency, from 1 to iMaxFreq.
        ReDim iFreqSampleSize(iMaxFreq), fFreqNormalisedTransformedSum(iMaxFreq), fFreqNormalisedTransformedSumSq(iMaxFreq), fFreqNormalisedTransformedMean(iMaxFreq), fFreqNormalisedTransformedSD(iMaxFreq)

        MakeWordFrequencyArrayOfTermFrequenciesForTermsInFiles(sFilenames, iTextColList, sDelimterList, iCitationCol, sWord, iWordLessPtr, iWordMorePtr, iWordCount, iWordFreq, iFreqSampleSize, fFreqNormalisedTransformedSum, fFreqNormalisedTransformedSumSq, fLogTextmean, iArticles)

        'output alphabetical list with freq rank order
        ReDim iWordFreqRanks(iWordCount)
        ReDim iTermCount(iMaxFreq)
        For iPtr = 1 To iWordCount
            iWordFreqRanks(iPtr) = iPtr
            ' iTermCount(f) becomes the number of distinct terms used in exactly f articles.
            iTermCount(iWordFreq(iPtr)) += 1
        Next
        ' Sorting only the rank indexes leaves the trie arrays in place. Both the example-term
        ' scan and the _list file read terms in this order.
        Sort.QuickSortNumbersViaIndex(iWordFreq, iWordFreqRanks, 1, iWordCount)

        SW = New System.IO.StreamWriter(sSaveFile)

        SW.WriteLine("TermFreq" & vbTab & "ArticleTerms" & vbTab & "MeanLogTransformedNormalised" & vbTab & "SDLogTransformedNormalised" & vbTab & "Lower95" & vbTab & "Upper95" & vbTab & "ErrorBar95" & vbTab & "UniqueTerms" & vbTab & "ExampleTerm")
        For iPtr = 1 To iMaxFreq
            If iFreqSampleSize(iPtr) > 0 Then
                fFreqNormalisedTransformedMean(iPtr) = fFreqNormalisedTransformedSum(iPtr) / iFreqSampleSize(iPtr)
                ' Population SD from running sums: the square root of the mean of squares minus
                ' the square of the mean.
                fFreqNormalisedTransformedSD(iPtr) = Sqrt(fFreqNormalisedTransformedSumSq(iPtr) / iFreqSampleSize(iPtr) - fFreqNormalisedTransformedMean(iPtr) * fFreqNormalisedTransformedMean(iPtr))

                fErrorbar = 1.96 * fFreqNormalisedTransformedSD(iPtr) / Sqrt(iFreqSampleSize(iPtr))
                ' Scans the sorted ranks from the end for the first term with frequency iPtr,
                ' which gives one example term.
                For iWordPtr = iWordCount To 1 Step -1
                    If iWordFreq(iWordFreqRanks(iWordPtr)) = iPtr Then
                        Exit For
                    End If
                Next
                SW.WriteLine(iPtr & vbTab & iFreqSampleSize(iPtr) & vbTab & Format(fFreqNormalisedTransformedMean(iPtr), "0.000") & vbTab & Format(fFreqNormalisedTransformedSD(iPtr), "0.000") & vbTab & Format(fFreqNormalisedTransformedMean(iPtr) - fErrorbar, "0.000") & vbTab & Format(fFreqNormalisedTransformedMean(iPtr) + fErrorbar, "0.000") & vbTab & Format(fErrorbar, "0.000") & vbTab & iTermCount(iPtr) & vbTab & sWord(iWordFreqRanks(iWordPtr)))
            End If
        Next
        SW.Close()

        Application.DoEvents()

        'make file mapping word to word freq
        SW = New System.IO.StreamWriter(modSiteNameExtractionAndSiteADMs.s_ChopFileNameExtension(sSaveFile) & "_list.txt")

        SW.WriteLine("Term" & vbTab & "Articles")
        For iPtr = 1 To iWordCount
            SW.WriteLine(sWord(iWordFreqRanks(iPtr)) & vbTab & iWordFreq(iWordFreqRanks(iPtr)))
        Next
        SW.Close()

        'make file with infor about corpus size and impact of click logmean
        'and impact of click logmean

        SW = New System.IO.StreamWriter(modSiteNameExtractionAndSiteADMs.s_ChopFileNameExtension(sSaveFile) & "_info.txt")
        SW.WriteLine("File" & vbTab & "Articles" & vbTab & "Logmean")
        For iTextPtr = 0 To UBound(sFilenames)
            SW.WriteLine(sFilenames(iTextPtr) & vbTab & iArticles(iTextPtr) & vbTab & Format(fLogTextmean(iTextPtr), "0.000"))
        Next
        SW.Close()

    End Sub
    ''' <summary>
    ''' Reads each file whose fLogMean entry is positive, skipping the header and any line with
    ''' fewer fields than the highest citation or text column. For each article it computes
    ''' ln(citations + 1) / fLogMean, flags which phrases appear in any text column, and adds the
    ''' value and its square to every found phrase and, once, to the extra Any slot. Per-file means
    ''' and SDs follow, and the file sums are gathered into the extra All row.
    ''' </summary>
    Public Sub CalculateAverageCitationImpactOfPhrasesInFiles(ByRef sFilenames() As String, ByRef sPhrases() As String, ByRef iTextColList() As Integer, ByRef sDelimterList() As String, iCitationCol As Integer, ByRef fNormalisedCitationImpactLogMean(,) As Double, ByRef fNormalisedCitationImpactLogSD(,) As Double, ByRef iPhraseArticleCount(,) As Integer, ByRef fLogMean() As Double, ByRef iArticles() As Integer)
        'calculates the normalised impact of phrases for a list of files
        'if fLogMean() has been calculated already and has values these will be used to calculate the logsum and logSD (this method should then be used always)
        'if fLogMean has not been calculated then only the sum of logs and the squared sum of logs and the true count are output, with logs but not normalised
        'to normalise first call the calculate total citations and pass in fLogMean, with logmean calculated from the same sFilename list, iTextColList, sDelimterlist and Citationcol
        'iArticles() and fLogMean() are always indexed by the file indexes from filenames
        'fNormalisedCitationImpactLogSD() and fNormalisedCitationImpactLogSD() and iPhraseArticleCount have phrase count as the first index, phrase 0 being ALL phrases
        'fLogMean() and iArticles() and indexed only by file number
        Dim iFilePtr As Integer
        Dim iPhrasePtr As Integer
        Dim iTextPtr As Integer
        Dim sTexts() As String
        Dim iSeparator As Integer
        Dim iTextCol As Integer
        Dim fCLog As Double 'log citation
        Dim fCLogSq As Double 'log squared citation
        Dim bSuccess As Boolean
        'values for the current file and phrase being analysed
        Dim fSumLogs(UBound(sFilenames) + 1, UBound(sPhrases) + 1) As Double
        Dim fSumLogsSq(UBound(sFilenames) + 1, UBound(sPhrases) + 1) As Double
        Dim bThisArticleContainsPhrase(UBound(sPhrases) + 1) As Boolean 'fag set for each line (text) treated

        ' iTextCol becomes the highest column a line must have, so every index used below exists.
        iTextCol = iCitationCol
        For iTextPtr = 0 To UBound(iTextColList)
            If iTextColList(iTextPtr) > iTextCol Then
                iTextCol = iTextColList(iTextPtr)
            End If
        Next

        For iFilePtr = 0 To UBound(sFilenames)
            MsgBox("Not done! Next line remed out")
            'return if no mean stored for that file then cannot calculate ratio and SD
            If fLogMean(iFilePtr) > 0 Then
                Dim SR As New System.IO.StreamReader(sFilenames(iFilePtr))
                Dim sLine As String = SR.ReadLine

                If sLine <> "" Then
                    sLine = SR.ReadLine 'first line is assumed to be a header row, so always read it but do not treat as data till cols are iniitalized
                End If
                While Not sLine Is Nothing
                    ' The line is lower-cased before splitting, so phrases must be lower-case to
                    ' match.
                    sTexts = sLine.ToLower.Split(vbTab)
                    If UBound(sTexts) >= iTextCol Then 'ignores the last line of the file if short incase it is an incomplete line
                        'first get the logs since this is common to all phrases and then increment the relevant counts for each phrase and the total for that file
                        Try
                            fCLog = Val(sTexts(iCitationCol))
                            ' Negative citation values are treated as 0, so the logarithm is never
                            ' taken of a number below 1.
                            If fCLog < 0 Then
                                fCLog = 0
                            End If
                            ' Example: 9 citations and a file log mean of 1.15 give ln 10 / 1.15,
                            ' about 2.00.
                            fCLog = Math.Log(fCLog + 1) / fLogMean(iFilePtr)
                            fCLogSq = fCLog * fCLog
                            bSuccess = True
                        Catch ex As Exception
                            bSuccess = False
                        End Try
                        If bSuccess Then
                            iArticles(iFilePtr) += 1

                            For iPhrasePtr = 0 To UBound(sPhrases)
                                bThisArticleContainsPhrase(iPhrasePtr) = False
                            Next
                            For iTextPtr = 0 To UBound(iTextColList)
                                If sDelimterList(iTextPtr) <> "" Then
                                    iSeparator = sTexts(iTextColList(iTextPtr)).IndexOf(sDelimterList(iTextPtr))
                                Else
                                    iSeparator = -1
                                End If
                                ' A delimiter at position 0 leaves the text whole; otherwise the
                                ' text is cut just before the delimiter.
                                If iSeparator > 0 Then
                                    sTexts(iTextColList(iTextPtr)) = sTexts(iTextColList(iTextPtr)).Substring(0, iSeparator)
                                End If
                                For iPhrasePtr = 0 To UBound(sPhrases)
                                    If Not sTexts(iTextColList(iTextPtr)).IndexOf(sPhrases(iPhrasePtr)) < 0 Then
                                        ' A flag rather than a count, so a phrase found in several
                                        ' columns still adds the article only once.
                                        bThisArticleContainsPhrase(iPhrasePtr) = True
                                    End If
                                Next
                            Next
                            Dim bAtLeastOnePahseFound As Boolean = False
                            For iPhrasePtr = 0 To UBound(sPhrases)
                                If bThisArticleContainsPhrase(iPhrasePtr) = True Then
                                    iPhraseArticleCount(iFilePtr, iPhrasePtr) += 1
                                    bAtLeastOnePahseFound = True
                                    fSumLogs(iFilePtr, iPhrasePtr) += fCLog
                                    fSumLogsSq(iFilePtr, iPhrasePtr) += fCLogSq
                                End If
                            Next
                            If bAtLeastOnePahseFound = True Then
                                'steps subtotals for any of the phrases being found
                                iPhrasePtr = UBound(sPhrases) + 1
                                iPhraseArticleCount(iFilePtr, iPhrasePtr) += 1
                                fSumLogs(iFilePtr, iPhrasePtr) += fCLog
                                fSumLogsSq(iFilePtr, iPhrasePtr) += fCLogSq
                            End If

                        End If
                    End If
                    sLine = SR.ReadLine
                End While
                SR.Close()
                Application.DoEvents()
            End If
        Next

        'Calculate file totals from phrase par, including the extra 'ANY' phrase category
        For iPhrasePtr = 0 To UBound(sPhrases) + 1
            For iFilePtr = 0 To UBound(sFilenames)
                ' Only combinations with at least one article are divided, which avoids division
                ' by zero.
                If iPhraseArticleCount(iFilePtr, iPhrasePtr) > 0 Then
                    fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr) = fSumLogs(iFilePtr, iPhrasePtr) / iPhraseArticleCount(iFilePtr, iPhrasePtr)
                    fNormalisedCitationImpactLogSD(iFilePtr, iPhrasePtr) = Sqrt(fSumLogsSq(iFilePtr, iPhrasePtr) / iPhraseArticleCount(iFilePtr, iPhrasePtr) - fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr) * fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr))
                    ' Raw per-file sums are added into the extra file row, so the All figures come
                    ' from pooled sums and not from an average of per-file means.
                    iPhraseArticleCount(UBound(sFilenames) + 1, iPhrasePtr) += iPhraseArticleCount(iFilePtr, iPhrasePtr)
                    fSumLogs(UBound(sFilenames) + 1, iPhrasePtr) += fSumLogs(iFilePtr, iPhrasePtr)
                    fSumLogsSq(UBound(sFilenames) + 1, iPhrasePtr) += fSumLogsSq(iFilePtr, iPhrasePtr)
                End If
            Next
            If iPhraseArticleCount(UBound(sFilenames) + 1, iPhrasePtr) > 0 Then
                iFilePtr = UBound(sFilenames) + 1
                fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr) = fSumLogs(iFilePtr, iPhrasePtr) / iPhraseArticleCount(iFilePtr, iPhrasePtr)
                fNormalisedCitationImpactLogSD(iFilePtr, iPhrasePtr) = Sqrt(fSumLogsSq(iFilePtr, iPhrasePtr) / iPhraseArticleCount(iFilePtr, iPhrasePtr) - fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr) * fNormalisedCitationImpactLogMean(iFilePtr, iPhrasePtr))
            End If

        Next

    End Sub
    ''' <summary>
    ''' For each article, collects its distinct valid lower-case words in a temporary trie. For each
    ''' of those words it then looks up how many articles use it, from iWordFreq, and adds the
    ''' article's normalised log citation and its square to that frequency's bucket. The caller
    ''' turns these sums into means and SDs per frequency.
    ''' </summary>
    Public Sub MakeWordFrequencyArrayOfTermFrequenciesForTermsInFiles(ByRef sFilenames() As String, ByRef iTextColList() As Integer, ByRef sDelimterList() As String, iCitationCol As Integer, ByRef sWord() As String, ByRef iWordLessPtr() As Integer, ByRef iWordMorePtr() As Integer, ByRef iWordCount As Integer, ByRef iWordFreq() As Integer, ByRef iFreqSampleSize() As Integer, ByRef fFreqNormalisedTransformedSum() As Double, ByRef fFreqNormalisedTransformedSumSq() As Double, ByRef fLogMean() As Double, ByRef iArticles() As Integer)
        'WARNING THIS WORKS BUT VERY SLOWLY. DO NOT USE IT, STILL NEEDS FIXING
        'given a list of files, the vol column and the word column
        'IGNORES ANY LINE WITH THE TERM ANYWHERE IN IT
        'count the words and record the sums for the citation impact of using the word. The citation data is read from sDataFile based on the vol number, only if iCitationCol >0 else the files in sfilenames() must include a citation column,
        'logs and squares of logs (already normalised) are summed
        'a later procedure calculates the means and SDs

        'sWord() and iWordLessPtr() iWordMorePtr() and iWordCount are the Trie index to the words found. These arrays are used
        'iWordFreq() is used to record the word freqeuncy of the word whose Trie position is increased each time the word is found
        'iFreqSampleSize() and fFreqNormalisedTransformedSum() are also initialized here and updated according to the citation o the article
        'iArticles counts all articles read
        Dim iInitialTriePosArraysDimension As Integer = 10000
        Dim sTriePhrase(iInitialTriePosArraysDimension) As String
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTrieMorePtr(iInitialTriePosArraysDimension) As Integer
        Dim iTriePhraseCount As Integer

        Dim sLine As String
        Dim sLineParts() As String
        Dim iFilePtr As Integer
        Dim iWordPtr As Integer
        Dim iWordTriePtr As Integer
        Dim sWordsLocal() As String
        Dim iFileTriePtr As Integer
        Dim iTextPtr As Integer
        Dim iSeparator As Integer
        Dim iTextCol As Integer
        Dim fCLog As Double 'log citation
        Dim fCLogSq As Double 'log squared citation
        Dim bSuccess As Boolean

        iTextCol = iCitationCol
        For iTextPtr = 0 To UBound(iTextColList)
            If iTextColList(iTextPtr) > iTextCol Then
                iTextCol = iTextColList(iTextPtr)
            End If
        Next

        For iFilePtr = 0 To UBound(sFilenames)
            MsgBox("Not done, next line remmed out")
            'return if no mean stored for that file then cannot calculate ratio and SD
            If fLogMean(iFilePtr) > 0 Then
                Dim SR As New System.IO.StreamReader(sFilenames(iFilePtr))
                sLine = SR.ReadLine
                If sLine <> "" Then
                    sLine = SR.ReadLine 'first line is assumed to be a header row, so always read it but do not treat as data till cols are iniitalized
                End If
                While Not sLine Is Nothing
                    sLineParts = sLine.Split(vbTab)
                    If UBound(sLineParts) >= iTextCol Then 'ignores the last line of the file if short incase it is an incomplete line
                        Try
                            fCLog = Val(sLineParts(iCitationCol))
                            If fCLog < 0 Then
                                fCLog = 0
                            End If
                            fCLog = Math.Log(fCLog + 1) / fLogMean(iFilePtr)
                            fCLogSq = fCLog * fCLog
                            bSuccess = True
                        Catch ex As Exception
                            bSuccess = False
                        End Try
                        If bSuccess Then
                            iArticles(iFilePtr) += 1

                            For iTextPtr = 0 To UBound(iTextColList)
                                If sDelimterList(iTextPtr) <> "" Then
                                    iSeparator = sLineParts(iTextColList(iTextPtr)).IndexOf(sDelimterList(iTextPtr))
                                Else
                                    iSeparator = -1
                                End If
                                If iSeparator > 0 Then
                                    sLineParts(iTextColList(iTextPtr)) = sLineParts(iTextColList(iTextPtr)).Substring(0, iSeparator)
                                End If
                                'only use single spaces
                                sWordsLocal = sLineParts(iTextColList(iTextPtr)).Split(" ")
                                For iWordPtr = 0 To UBound(sWordsLocal)
                                    ' The temporary trie is doubled before any insert that could
                                    ' overflow it.
                                    If iTriePhraseCount = iInitialTriePosArraysDimension Then
                                        iInitialTriePosArraysDimension *= 2
                                        ReDim Preserve sTriePhrase(iInitialTriePosArraysDimension)
                                        ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                                        ReDim Preserve iTrieMorePtr(iInitialTriePosArraysDimension)
                                    End If
                                    ' b_MakeWordValidToIndex may rewrite the word in place. Only
                                    ' words it accepts are added, after lower-casing.
                                    If b_MakeWordValidToIndex(sWordsLocal(iWordPtr)) Then
                                        Trie.i_GetTriePositionForString(sWordsLocal(iWordPtr).ToLower, sTriePhrase, iTrieLessPtr, iTrieMorePtr, iTriePhraseCount, False)
                                    End If
                                Next iWordPtr
                            Next
                            For iWordPtr = 1 To iTriePhraseCount
                                'only increment the word trie since if the word is not already in the trie then it cannot be present
                                iWordTriePtr = Trie.i_GetTriePositionForString(sTriePhrase(iWordPtr), sWord, iWordLessPtr, iWordMorePtr, iWordCount, True)
                                ' Despite its name, this holds the word's article frequency, which
                                ' serves as the bucket index.
                                iFileTriePtr = iWordFreq(iWordTriePtr)
                                iFreqSampleSize(iFileTriePtr) += 1
                                fFreqNormalisedTransformedSum(iFileTriePtr) += fCLog
                                fFreqNormalisedTransformedSumSq(iFileTriePtr) += fCLogSq
                            Next
                            If iTriePhraseCount > 0 Then
                                ' The temporary trie is reset after each article, so the next
                                ' article's words are collected afresh.
                                Trie.SetTrieToZero(iTrieLessPtr, iTrieMorePtr, iTriePhraseCount)
                            End If
                        End If
                    End If
                    sLine = SR.ReadLine
                End While
                SR.Close()
                Application.DoEvents()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the global word trie and stores, for each word, the number of lines (articles) that
    ''' contain it rather than its total occurrences. Each line's distinct valid words are gathered
    ''' in a temporary trie first, then each is counted once. When iWordCountMax is 0, the arrays
    ''' are allocated with 100000 slots; otherwise they are extended in place.
    ''' </summary>
    Public Sub MakeWordFrequencyArrayOfTermsInFiles(ByRef sFilenames() As String, iTextColList() As Integer, ByRef sDelimterList() As String, ByRef sWord() As String, ByRef iWordLessPtr() As Integer, ByRef iWordMorePtr() As Integer, ByRef iWordCount As Integer, ByRef iWordCountMax As Integer, ByRef iWordFreq() As Integer)
        'Makes a real word frequency list indexed by a Trie position

        Dim iInitialTriePosArraysDimension As Integer = 10000
        Dim sTriePhrase(iInitialTriePosArraysDimension) As String
        Dim iTrieLessPtr(iInitialTriePosArraysDimension) As Integer
        Dim iTrieMorePtr(iInitialTriePosArraysDimension) As Integer

        If iWordCountMax = 0 Then
            iWordCountMax = 100000
            iWordCount = 0
            ReDim sWord(iWordCountMax)
            ReDim iWordLessPtr(iWordCountMax)
            ReDim iWordMorePtr(iWordCountMax)
            ReDim iWordFreq(iWordCountMax)
        End If
        Dim iTriePhraseCount As Integer
        Dim iWordPtr As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iTextPtr As Integer
        Dim iFilePtr As Integer
        Dim sLine As String
        Dim sLineParts() As String
        Dim iSeparator As Integer
        ' Starting from the first text column, iTextCol ends as the largest one, which is the
        ' minimum field index a line needs to be processed.
        Dim iTextCol As Integer = iTextColList(0)


        For i = 1 To UBound(iTextColList)
            If iTextColList(i) > iTextCol Then
                iTextCol = iTextColList(i)
            End If
        Next

        For iFilePtr = 0 To UBound(sFilenames)
            Dim SR As New System.IO.StreamReader(sFilenames(iFilePtr))
            sLine = SR.ReadLine
            ' The first line is skipped as a header when it is non-empty.
            If sLine <> "" Then
                sLine = SR.ReadLine 'first line is assumed to be a header row, so always read it but do not treat as data till cols are initialised
            End If
            While Not sLine Is Nothing
                sLineParts = sLine.Split(vbTab)
                If UBound(sLineParts) >= iTextCol Then
                    For iTextPtr = 0 To UBound(iTextColList)
                        If sDelimterList(iTextPtr) <> "" Then
                            iSeparator = sLineParts(iTextColList(iTextPtr)).IndexOf(sDelimterList(iTextPtr))
                        Else
                            iSeparator = -1
                        End If
                        ' The text is cut before its delimiter only when the delimiter is past
                        ' position 0.
                        If iSeparator > 0 Then
                            sLineParts(iTextColList(iTextPtr)) = sLineParts(iTextColList(iTextPtr)).Substring(0, iSeparator)
                        End If
                        'only use single spaces
                        Dim sWordsLocal() As String
                        sWordsLocal = sLineParts(iTextColList(iTextPtr)).Split(" ")
                        For iWordPtr = 0 To UBound(sWordsLocal)
                            If iTriePhraseCount = iInitialTriePosArraysDimension Then
                                iInitialTriePosArraysDimension *= 2
                                ReDim Preserve sTriePhrase(iInitialTriePosArraysDimension)
                                ReDim Preserve iTrieLessPtr(iInitialTriePosArraysDimension)
                                ReDim Preserve iTrieMorePtr(iInitialTriePosArraysDimension)
                            End If
                            If b_MakeWordValidToIndex(sWordsLocal(iWordPtr)) Then
                                Trie.i_GetTriePositionForString(sWordsLocal(iWordPtr).ToLower, sTriePhrase, iTrieLessPtr, iTrieMorePtr, iTriePhraseCount, False)
                            End If
                        Next iWordPtr
                    Next
                    ' Makes room for every word this line could add before counting. With 100000
                    ' slots, 99990 used and 15 new words, 99990 ≥ 99985, so the arrays are
                    ' doubled.
                    If iWordCount >= iWordCountMax - iTriePhraseCount Then
                        iWordCountMax = iWordCountMax * 2
                        ReDim Preserve sWord(iWordCountMax)
                        ReDim Preserve iWordLessPtr(iWordCountMax)
                        ReDim Preserve iWordMorePtr(iWordCountMax)
                        ReDim Preserve iWordFreq(iWordCountMax)
                    End If
                    For j = 1 To iTriePhraseCount
                        ' Each distinct word of the line adds 1, which makes iWordFreq a count of
                        ' articles.
                        Trie.i_GetTriePositionForStringAndRecordCount(sTriePhrase(j), 1, sWord, iWordFreq, iWordLessPtr, iWordMorePtr, iWordCount)
                    Next
                    If iTriePhraseCount > 0 Then
                        ' Clears the temporary trie so the next line's distinct words are gathered
                        ' on their own.
                        Trie.SetTrieToZero(iTrieLessPtr, iTrieMorePtr, iTriePhraseCount) 'this is necessary as the sort does not clear the trie
                    End If
                End If
                sLine = SR.ReadLine
            End While
            SR.Close()
            Application.DoEvents()
        Next

    End Sub
    ''' <summary>
    ''' Checks one word for indexing and rewrites it in place. Words made only of a to z and _ go
    ''' straight to stemming. Others pass through URL and escape handling, digit rules, edge
    ''' trimming and punctuation removal, any of which can reject the word. Example with the default
    ''' switches: don't, loses its trailing comma and is accepted as don't, since apostrophes are
    ''' not treated as interior punctuation.
    ''' </summary>
    Public Function b_MakeWordValidToIndex(ByRef sWord As String) As Boolean
        'given a processed words slighly modifies so that it is valid for indexing
        'these functions are made public for background text processing
        'only returns false if word should not be indexed
        Dim bWordContainsNonAphabeticChars As Boolean 'set true if word contains anything other than characters a..z, 0..9, _, characters with accents in UTF8chars, UKASCII
        ' And, not AndAlso, means the character scan always runs, so the non-alphabetic flag is
        ' set even when the ASCII-only rule is off.
        If b_WordContainsOnlyAllowedASCIICharacters(sWord, bWordContainsNonAphabeticChars) = False And bgOnlyIndexWordsContainingASCIICharacters Then
            Return False
        End If
        If bWordContainsNonAphabeticChars Then
            If bgIgnoreWordsContainingURLs Then
                If InStr(sWord, "://") > 0 Then
                    Return False
                End If
            End If
            'deal with special decoded characters
            If bgIgnoreEscapedWords = True Then
                ' With escaped words ignored, any & or ; rejects the word before entities could be
                ' decoded.
                If InStr(sWord, "&") > 0 Then
                    Return False
                End If
                ' Words starting with a hash or at-sign get a letter in front, giving h#tag or
                ' a@name, which keeps them apart from the plain word.
                If InStr(sWord, "#") = 1 Then
                    sWord = "h" & sWord
                End If
                If Left(sWord, 1) = "@" Then sWord = "a" & sWord
                If InStr(sWord, ";") > 0 Then
                    Return False
                End If
            Else
                If Left(sWord, 1) = "&" Then
                    Return False
                End If
                If Left(sWord, 1) = "#" Then
                    If bgIncludeAtAndHashAtWordStart = False Then
                        Return False
                    Else
                        sWord = "h" & sWord
                    End If
                End If
                If Left(sWord, 1) = "@" Then
                    If bgIncludeAtAndHashAtWordStart = False Then
                        Return False
                    Else
                        sWord = "a" & sWord
                    End If
                End If
                If Left(sWord, 1) = ";" Then
                    Return False
                End If
                ' Only reached when escaped words are kept. Entities are decoded, or the word is
                ' cut short, before further trimming.
                ReplaceEscapedCharacters(sWord)
            End If
            'other restrictions
            If bgIgnoreWordsContainingNumbers Then
                If b_TextContainsDigit(sWord) Then
                    Return False
                End If
            Else
                ' A range test on a one-character string, matching only the ASCII digits 0 to 9.
                Select Case Left(sWord, 1)
                    Case "0" To "9"
                        Return False
                End Select
            End If
            ' TrimWordEdges can empty the word, for example a word starting with a colon or a
            ' linktocomments token.
            TrimWordEdges(sWord)
            If sWord = "" Then Return False
            If sWord = "" Then Return False
            If bgRemovePunctuationFromWords Then
                RemovePunctuationFromRHS(sWord)
                If sWord = "" Then Return False
                RemovePunctuationFromLHS(sWord)
                If sWord = "" Then Return False
                ' After edge stripping, an interior comma, full stop, double quote, semicolon,
                ' question mark, inverted mark or | still rejects the word.
                If b_WordContainsPunctuation(sWord) Then Return False
            End If
        End If
        ' Stemming applies to every accepted word, including plain alphabetic ones that skipped
        ' the checks above.
        If bgBasicStemmingNoPlurals Then
            RemovePlurals(sWord)
        End If
        If bgPorterWordStemming Then
            PorterAlgorithm(sWord)
        End If
        If sWord = "" Then
            Return False
        Else
            Return True
        End If


    End Function
    ''' <summary>
    ''' Returns False at the first character not allowed under the current switches. Punctuation,
    ''' digits, inverted marks and a leading # or @ set bWordContainsNonAphabeticChars; plain a to z
    ''' and _ leave it alone. The flag is only ever set here, never cleared, so the caller must pass
    ''' it in as False.
    ''' </summary>
    Private Function b_WordContainsOnlyAllowedASCIICharacters(ByRef sWord As String, ByRef bWordContainsNonAphabeticChars As Boolean) As Boolean
        'if the word contains any characters other than those passed back false
        'if all characters a..z, numbers, _ then true
        'if char in accent char is in string set
        'if contains at sign, alltherest is letters or digits and there is no space or tab
        Dim iCharPtr As Integer
        Dim sChar As String
        Dim iWordLen As Integer

        iWordLen = Len(sWord)
        For iCharPtr = 1 To iWordLen
            sChar = Mid(sWord, iCharPtr, 1)
            Select Case sChar
                Case "'", ChrW(34), "&", ";", ":", ",", ".", "-", "(", ")", """, """, "?", "!", "0" To "9"
                    bWordContainsNonAphabeticChars = True
                Case "a" To "z", "_"
                Case "¡", "¿"
                    bWordContainsNonAphabeticChars = True
                    If Not bgIndexWordsContainingNonUKASCIICharacters Then
                        Return False
                    End If
                Case "#", "@"
                    ' # or @ is allowed only as the first character, and only when the
                    ' start-of-word switch is on.
                    If iCharPtr > 1 Or Not bgIncludeAtAndHashAtWordStart Then
                        Return False
                    End If
                    bWordContainsNonAphabeticChars = True
                Case Else
                    ' Other letters, such as accented ones, are allowed only when non-UK-ASCII
                    ' letters are enabled. Anything that is not a letter, such as a space or
                    ' slash, rejects the word.
                    If Char.IsLetter(CChar(sChar)) Then
                        'not allowed so already known that and non standard ASCII characters
                        If Not bgIndexWordsContainingNonUKASCIICharacters Then
                            Return False
                        End If
                    Else
                        Return False
                    End If
            End Select
        Next iCharPtr
        Return True
    End Function

    ''' <summary>
    ''' True if any ASCII digit from 0 to 9 appears. Other Unicode digits are not checked.
    ''' </summary>
    Private Function b_TextContainsDigit(ByRef sText As String) As Boolean
        If InStr(sText, "0") > 0 Then
            Return True
        ElseIf InStr(sText, "1") > 0 Then
            Return True
        ElseIf InStr(sText, "2") > 0 Then
            Return True
        ElseIf InStr(sText, "3") > 0 Then
            Return True
        ElseIf InStr(sText, "4") > 0 Then
            Return True
        ElseIf InStr(sText, "5") > 0 Then
            Return True
        ElseIf InStr(sText, "6") > 0 Then
            Return True
        ElseIf InStr(sText, "7") > 0 Then
            Return True
        ElseIf InStr(sText, "8") > 0 Then
            Return True
        ElseIf InStr(sText, "9") > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Acts only when the word contains both &amp; and ;. Quote and dash entities become plain ', "
    ''' or -, and the ellipsis entity is removed. The text is cut before &amp;lt;, &amp;nbsp;,
    ''' &amp;mdash; or &amp;#160;, and only the text after the last &amp;gt; is kept. Example:
    ''' word&amp;nbsp;more becomes word.
    ''' </summary>
    Private Sub ReplaceEscapedCharacters(ByRef sWord As String)
        'removes apostrophes and deals with urls with sWord badly encapsulated with apostrophes at the start and and of the url
        If InStr(sWord, "&") > 0 Then
            If InStr(sWord, ";") > 0 Then
                ' Decoding &amp; first means &amp;quot; turns into &quot;, which the next step
                ' replaces with an apostrophe.
                If InStr(sWord, "&amp;") > 0 Then
                    sWord = Replace(sWord, "&amp;", "&")
                End If
                If InStr(sWord, "&quot;") > 0 Then
                    sWord = Replace(sWord, "&quot;", "'")
                End If
                If InStr(sWord, "&rsquo;") > 0 Then
                    sWord = Replace(sWord, "&rsquo;", "'")
                End If
                If InStr(sWord, "&rdquo;") > 0 Then
                    sWord = Replace(sWord, "&rdquo;", "'")
                End If
                If InStr(sWord, "&apos;") > 0 Then
                    sWord = Replace(sWord, "&apos;", "'")
                End If
                If InStr(sWord, "&#39;") > 0 Then
                    sWord = Replace(sWord, "&#39;", "'")
                End If
                If InStr(sWord, "&#45;") > 0 Then
                    sWord = Replace(sWord, "&#45;", "-")
                End If
                If InStr(sWord, "&#039;") > 0 Then
                    sWord = Replace(sWord, "&#039;", "'")
                End If
                If InStr(sWord, "&#146;") > 0 Then
                    sWord = Replace(sWord, "&#146;", "'")
                End If
                If InStr(sWord, "&#8211;") > 0 Then
                    sWord = Replace(sWord, "&#8211;", "-")
                End If
                If InStr(sWord, "&#8212;") > 0 Then
                    sWord = Replace(sWord, "&#8212;", "-")
                End If
                If InStr(sWord, "&#8217;") > 0 Then
                    sWord = Replace(sWord, "&#8217;", "'")
                End If
                If InStr(sWord, "&#8220;") > 0 Then
                    sWord = Replace(sWord, "&#8220;", ChrW(34))
                End If
                If InStr(sWord, "&#8221;") > 0 Then
                    sWord = Replace(sWord, "&#8221;", ChrW(34))
                End If
                If InStr(sWord, "&#8230;") > 0 Then
                    sWord = Replace(sWord, "&#8230;", "")
                End If
                If InStr(sWord, "&lt;") > 0 Then
                    sWord = Left(sWord, InStr(sWord, "&lt;") - 1)
                End If
                If InStr(sWord, "&nbsp;") > 0 Then
                    sWord = Left(sWord, InStr(sWord, "&nbsp;") - 1)
                End If
                If InStr(sWord, "&mdash;") > 0 Then
                    sWord = Left(sWord, InStr(sWord, "&mdash;") - 1)
                End If
                If InStr(sWord, "&#160;") > 0 Then
                    sWord = Left(sWord, InStr(sWord, "&#160;") - 1)
                End If
                If InStr(sWord, "&gt;") > 0 Then
                    sWord = Mid(sWord, InStrRev(sWord, "&gt;") + 4)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops trailing . , ; : - ' " ? ! one at a time, so wow?! becomes wow. A word made only of
    ''' these characters becomes empty.
    ''' </summary>
    Private Sub RemovePunctuationFromRHS(ByRef sWord As String)
        'returns false of the entire word is punctuation
        Dim sLastChar As String

        Do Until sWord = ""
            sLastChar = Right(sWord, 1)

            Select Case sLastChar
                Case ".", ",", ";", ":", "-", "'", ChrW(34), "?", "!"
                    If sWord.Length = 1 Then
                        sWord = ""
                        Exit Sub
                    Else
                        sWord = Left(sWord, Len(sWord) - 1)
                    End If
                Case Else
                    'not a puncction character so exit
                    Exit Do
            End Select
        Loop

    End Sub

    ''' <summary>
    ''' Mirror of the right-hand trim, which also removes the inverted ¿ and ¡ from the start.
    ''' </summary>
    Private Sub RemovePunctuationFromLHS(ByRef sWord As String)
        'returns false of the entire word is punctuation
        Dim sFirstChar As String

        Do Until sWord = ""
            sFirstChar = Left(sWord, 1)
            Select Case sFirstChar
                Case ".", ",", ";", ":", "-", "'", ChrW(34), "?", "!", "¿", "¡"
                    If sWord.Length = 1 Then
                        sWord = ""
                        Exit Sub
                    Else
                        sWord = sWord.Substring(1)
                    End If
                Case Else
                    'not a puncction character so exit
                    Exit Do
            End Select
        Loop

    End Sub

    ''' <summary>
    ''' Hyphens, apostrophes and exclamation marks are not on this list, so well-known and don't are
    ''' accepted.
    ''' </summary>
    Private Function b_WordContainsPunctuation(ByRef sWord As String) As Boolean
        If InStr(sWord, ",") > 0 Then
            Return True
        ElseIf InStr(sWord, ".") > 0 Then
            Return True
        ElseIf InStr(sWord, ChrW(34)) > 0 Then
            Return True
        ElseIf InStr(sWord, ";") > 0 Then
            Return True
        ElseIf InStr(sWord, "?") > 0 Then
            Return True
        ElseIf InStr(sWord, "¿") > 0 Then
            Return True
        ElseIf InStr(sWord, "¡") > 0 Then
            Return True
        ElseIf InStr(sWord, "|") > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Removes up to three leading " ' - characters, cuts the word at the first ) or --, keeps only
    ''' what follows the last (, and cuts before the first colon. Examples: --"quote becomes quote,
    ''' (see becomes see, foo) becomes foo, and a word starting with a colon becomes empty.
    ''' </summary>
    Private Sub TrimWordEdges(ByRef sWord As String)
        Dim iPunct As Integer
        If sWord = "" Then Exit Sub
        Select Case Left(sWord, 1)
            Case ChrW(34), "'", "-"
                sWord = Mid(sWord, 2) 'remove punctuation from front
                If sWord = "" Then Exit Sub
                Select Case Left(sWord, 1)
                    Case ChrW(34), "'", "-"
                        sWord = Mid(sWord, 2) 'remove punctuation from front
                        If sWord = "" Then Exit Sub
                        Select Case Left(sWord, 1)
                            Case ChrW(34), "'", "-"
                                sWord = Mid(sWord, 2) 'remove punctuation from front
                                If sWord = "" Then Exit Sub
                        End Select
                End Select
        End Select
        If InStr(sWord, ")") > 0 Then
            sWord = Left(sWord, InStr(sWord, ")") - 1)
        End If
        If InStr(sWord, "--") > 0 Then
            sWord = Left(sWord, InStr(sWord, "--") - 1)
        End If
        'the following added to deal with comment links in wikipedia blog
        If InStr(sWord, "(") > 0 Then
            ' A word containing both ( and linktocomments is rejected entirely.
            If InStr(sWord, "linktocomments") > 0 Then
                sWord = ""
                Exit Sub
            End If
            sWord = Mid(sWord, InStrRev(sWord, "(") + 1)
        End If
        If sWord = "" Then Exit Sub
        iPunct = InStr(sWord, ":")
        If iPunct > 0 Then
            If iPunct = 1 Then
                sWord = ""
                Exit Sub
            Else
                sWord = Mid(sWord, 1, iPunct - 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns header labels numbered from 1, each cut to iMaxChars. Columns 1 to 9 get a line
    ''' each; from column 10 on, a new line starts at each multiple of 10 and the others are joined
    ''' with semicolons. Example for 12 columns: nine separate lines, then 10 j; 11 k; 12 l. Listing
    ''' stops after column 101, but iColCount is the full field count.
    ''' </summary>
    Public Function s_ListColumnHeaders(ByRef sFilename As String, Optional ByRef iColCount As Integer = 0, Optional iMaxChars As Integer = 12) As String
        'lists all the col headers from a file, stopping once more than 100 columns or two lines are read
        'returns string with col number preceeding label
        'iMaxChars an optional parameter which if present shortens any text in a column header ro iMaxChars length
        'iColCount is also optional and is a back way of passing the number of columns in sFilename

        Dim sLine As String
        Dim sLineParts() As String
        Dim iPtr As Integer
        Dim sCols As String

        iColCount = 0
        Dim SR As New System.IO.StreamReader(sFilename)
        sLine = SR.ReadLine
        If sLine <> "" Then
            sLineParts = sLine.Split(vbTab)
            iColCount = sLineParts.Length
            sCols = "1 " & s_ChopTextIfNecessary(sLineParts(0), iMaxChars)
            For iPtr = 2 To UBound(sLineParts) + 1
                If iPtr < 10 OrElse iPtr Mod 10 = 0 Then
                    sCols &= vbCrLf & iPtr & " " & s_ChopTextIfNecessary(sLineParts(iPtr - 1), iMaxChars)
                Else
                    sCols &= "; " & iPtr & " " & s_ChopTextIfNecessary(sLineParts(iPtr - 1), iMaxChars)

                End If
                ' The check comes after the append, so column 101 is the last one listed.
                If iPtr > 100 Then Exit For
            Next iPtr
        End If
        SR.Close()
        Application.DoEvents()

        Return sCols
    End Function
    ''' <summary>
    ''' Returns the first line's tab-separated fields, or Nothing when the file is empty or its
    ''' first line is blank.
    ''' </summary>
    Public Function s_ColumnHeaders(ByRef sFilename As String) As String()
        Dim sLine As String
        Dim sLineParts() As String


        Dim SR As New System.IO.StreamReader(sFilename)
        sLine = SR.ReadLine

        If sLine <> "" Then
            sLineParts = sLine.Split(vbTab)
        End If
        SR.Close()
        Application.DoEvents()

        Return sLineParts

    End Function
    ''' <summary>
    ''' Returns the first iMaxLen characters, or the text unchanged when it is no longer than that.
    ''' </summary>
    Public Function s_ChopTextIfNecessary(ByRef sText As String, iMaxLen As Integer) As String
        If sText.Length <= iMaxLen Then
            Return sText
        Else
            Return sText.Substring(0, iMaxLen)
        End If
    End Function

    ''' <summary>
    ''' Returns the whole file through the function-name assignment, read with the StreamReader
    ''' default encoding detection.
    ''' </summary>
    Public Function s_ReadWholeFile(ByRef sFilename As String) As String
        Dim SR As New System.IO.StreamReader(sFilename)
        s_ReadWholeFile = SR.ReadToEnd
        SR.Close()
    End Function

    Public Function b_AnyArrayElementExactlyMatchesText(ByRef sArray() As String, ByRef sText As String) As Boolean
        Dim iPtr As Integer
        For iPtr = 0 To UBound(sArray)
            If sArray(iPtr) = sText Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' An empty array element matches any text, since IndexOf of an empty string returns 0.
    ''' </summary>
    Public Function b_AnyArrayElementFoundWithinText(ByRef sArray() As String, ByRef sText As String) As Boolean
        Dim iPtr As Integer
        For iPtr = 0 To UBound(sArray)
            If Not sText.IndexOf(sArray(iPtr)) < 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub ExtractFirstLinesOfFile2(ByRef sSourceFile As String, iStart As Integer, iLines As Integer, ByRef sTargetFile As String, Optional bAddFileNameToFileStart As Boolean = False, Optional bCountLines As Boolean = False)
        Dim sLine As String
        Dim iNumber As Integer
        Dim iWrittenLines As Integer

        Dim SR As New System.IO.StreamReader(sSourceFile)
        Dim SW As New System.IO.StreamWriter(sTargetFile, True)

        sLine = SR.ReadLine
        Do While Not sLine Is Nothing AndAlso iWrittenLines < iLines
            iNumber += 1
            If iNumber >= iStart Then
                iWrittenLines += 1
                If bAddFileNameToFileStart Then
                    SW.WriteLine(sSourceFile & vbTab & sLine)
                Else
                    SW.WriteLine(sLine)
                End If
            End If

            sLine = SR.ReadLine
        Loop
        ' After the copy loop, sLine holds a line already read but not yet numbered. This loop
        ' numbers it and the rest, so iNumber ends as the total line count: a 5-line file with
        ' iStart 1 and iLines 2 writes 5.
        If bCountLines Then
            Do While Not sLine Is Nothing
                sLine = SR.ReadLine
                iNumber += 1
            Loop
            SW.WriteLine(sSourceFile & vbTab & iNumber)
        End If

        SW.Close()
        SR.Close()

    End Sub
    ''' <summary>
    ''' Merges two line-aligned UTF-8 files: the Nth line of sReplacementTextFile replaces column
    ''' iTextCol (1-based) of the Nth line of sColumnsFile. Stops at the end of either file. A line
    ''' too short for the column is dropped but still uses up a replacement line, so pairing stays
    ''' strictly by position.
    ''' </summary>
    Public Sub ReplaceUnsegmentedColInFileWithSegmentedFileUTF8(ByRef sColumnsFile As String, iTextCol As Integer, ByRef sReplacementTextFile As String, ByRef sOutputFile As String)
        Dim sLine As String
        Dim sLineParts() As String
        Dim sTextCol As String

        iTextCol = iTextCol - 1

        Dim SRcolumns As New System.IO.StreamReader(sColumnsFile, System.Text.Encoding.UTF8)
        Dim SRreplText As New System.IO.StreamReader(sReplacementTextFile, System.Text.Encoding.UTF8)
        Dim SWoutput As New System.IO.StreamWriter(sOutputFile, False, System.Text.Encoding.UTF8)

        sLine = SRcolumns.ReadLine
        Do Until sLine Is Nothing
            sTextCol = SRreplText.ReadLine
            If sTextCol Is Nothing Then
                Exit Do
            End If
            sLineParts = sLine.Split(vbTab)
            If sLineParts.GetUpperBound(0) >= iTextCol Then
                sLineParts(iTextCol) = sTextCol
                SaveArrayToFile(sLineParts, SWoutput)
            End If
            sLine = SRcolumns.ReadLine
        Loop
        SRcolumns.Close()
        SRreplText.Close()
        SWoutput.Close()

    End Sub
    ''' <summary>
    ''' Calls one Anonymiser instance over every file matching the pattern: first its ID pass, which
    ''' is given a fixed URL prefix to remove and fixed column numbers, then its username pass on
    ''' another fixed column. Each index is saved under the active project's data folder when
    ''' bSaveIndexes is set. Sharing one instance lets each saved index cover all the files.
    ''' </summary>
    Public Sub AnonymiseAllYouTubeCommentFilesInFolder(ByRef sFolder As String, ByRef sFilenamePattern As String, bSaveIndexes As Boolean, bSaveOriginals As Boolean, ByRef frmForm As Form)
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim AnonymiserA As New Anonymiser(100000)
        With AnonymiserA
            .AnonymiseBareIDsRemovingStringInEntireFileColAndSecondCol_Folder(sFolder, sFilenamePattern, True, "http://www.youtube.com/channel/", 8, 7, bSaveOriginals, frmForm)
            If bSaveIndexes Then
                .SaveBareIdIndex(sgRSSDataFolder & sgActiveProject & "IdIndex.tab")
            End If
            .AnonymiseUsernamesInFileColText_Folder(sFolder, sFilenamePattern, True, 6, False, frmForm)
            If bSaveIndexes Then
                .SaveUsernameIndex(sgRSSDataFolder & sgActiveProject & "UserAndIdIndex.tab")
            End If
        End With

    End Sub
    ''' <summary>
    ''' A single username pass over whole files. One shared Anonymiser means the saved index spans
    ''' every file matched by the pattern.
    ''' </summary>
    Public Sub AnonymiseAllTextFilesInFolder(ByRef sFolder As String, ByRef sFilenamePattern As String, bSaveIndex As Boolean, bSaveOriginals As Boolean, ByRef frmForm As Form)
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim AnonymiserA As New Anonymiser(100000)

        AnonymiserA.AnonymiseUsernamesInFile_Folder(sFolder, sFilenamePattern, True, bSaveOriginals, frmForm)
        If bSaveIndex Then
            AnonymiserA.SaveUsernameIndex(sgRSSDataFolder & sgActiveProject & "UserIndex.tab")
        End If
    End Sub
    ''' <summary>
    ''' Two username passes with fixed column numbers run on the same Anonymiser, so the single
    ''' saved index covers both passes.
    ''' </summary>
    Public Sub AnonymiseAllTwitterFilesInFolder(ByRef sFolder As String, ByRef sFilenamePattern As String, bSaveIndex As Boolean, bSaveOriginals As Boolean, ByRef frmForm As Form)
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim AnonymiserA As New Anonymiser(100000)

        AnonymiserA.AnonymiseUsernamesInFileColText_Folder(sFolder, sFilenamePattern, True, 3, bSaveOriginals, frmForm)
        AnonymiserA.AnonymiseUsernamesInFileCol_Folder(sFolder, sFilenamePattern, True, 8, 7, bSaveOriginals, frmForm)
        If bSaveIndex Then
            AnonymiserA.SaveUsernameIndex(sgRSSDataFolder & sgActiveProject & "UserIndex.tab")
        End If
    End Sub
    ''' <summary>
    ''' Runs a text-column pass and then a column pass with the fixed column arguments shown on one
    ''' Anonymiser, so the saved index covers both.
    ''' </summary>
    Public Sub AnonymiseAllRedditFilesInFolder(ByRef sFolder As String, ByRef sFilenamePattern As String, bSaveIndex As Boolean, bSaveOriginals As Boolean, ByRef frmForm As Form)
        Dim sFiles() As String = IO.Directory.GetFiles(sFolder, sFilenamePattern)
        Dim AnonymiserA As New Anonymiser(100000)


        AnonymiserA.AnonymiseUsernamesInFileColText_Folder(sFolder, sFilenamePattern, True, 10, bSaveOriginals, frmForm)
        AnonymiserA.AnonymiseUsernamesInFileCol_Folder(sFolder, sFilenamePattern, True, 0, -1, bSaveOriginals, frmForm)

        If bSaveIndex Then
            AnonymiserA.SaveUsernameIndex(sgRSSDataFolder & sgActiveProject & "UserIndex.tab")
        End If
    End Sub

End Module
