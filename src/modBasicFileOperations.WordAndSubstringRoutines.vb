' Provides text and tab-separated file utilities: time and remaining-time estimates, splitting
' text into words, removing minus-prefixed search terms, extracting text between delimiters,
' counting files and folders, updating progress bars, and column-based deduplication, word
' counting and per-user text merging. The file routines share one pattern: a string array, two
' pointer arrays and a count are passed together to Trie.i_GetTriePositionForString as a lookup
' table of distinct values, and callers spot a new value by the count rising. Tables are sized
' from a line count first, so each distinct value has a slot. CountFreqOfWordsInColN feeds each
' line to ListWordsInLine, which calls UnAccent before scanning, and RemoveMinusWordsAndPhrases
' relies on RemoveNextWordOrPhrase. Each routine keeps its own arrays, so no state is shared
' between calls.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Text
Imports System.Runtime.CompilerServices
Partial Module modBasicFileOperations


    ''' <summary>
    ''' Returns the whole number of units between the two dates, where the first letter of
    ''' sDaysHoursMinutesSeconds picks the unit (d, h, m or s, either case); any other letter
    ''' returns 0. DateDiff counts unit boundaries crossed, so 10:59 to 11:01 in hours gives 1, and
    ''' the result is negative when dEndTime is before dStartTime. An empty unit string makes
    ''' Substring throw.
    ''' </summary>
    Public Function i_TimeLeft(ByVal dStartTime As Date, ByVal dEndTime As Date, ByRef sDaysHoursMinutesSeconds As String) As Integer

        ' Only the first letter counts, so "month" selects minutes, not months.
        Dim sInitialChar As String = sDaysHoursMinutesSeconds.Substring(0, 1).ToLower

        Select Case sInitialChar
            Case "d"
                Return DateDiff(DateInterval.Day, dStartTime, dEndTime)
            Case "h"
                Return DateDiff(DateInterval.Hour, dStartTime, dEndTime)
            Case "m"
                Return DateDiff(DateInterval.Minute, dStartTime, dEndTime)
            Case "s"
                Return DateDiff(DateInterval.Second, dStartTime, dEndTime)
        End Select

        Return 0

    End Function

    ''' <summary>
    ''' Estimates the hours still needed by taking the average seconds per item so far and
    ''' multiplying by the items left. Example: 600 seconds with 200 of 1000 done gives 3 seconds
    ''' per item, times 800 items, which is 2400 seconds or about 0.67 hours.
    ''' </summary>
    Function f_HoursLeft(ByVal dStartTime As Date, ByVal iDoneSoFar As Integer, ByVal iTotalToDo As Integer) As Double

        ' Elapsed time is measured up to the current clock, so dStartTime must be when the counted
        ' work began.
        Dim iSecondsSoFar As Integer = DateDiff(DateInterval.Second, dStartTime, Date.Now)

        ' A run that started less than a second ago, or a clock that moved backwards, would give a
        ' zero or negative rate, so the elapsed time is held at a minimum of 1 second.
        If iSecondsSoFar <= 0 Then iSecondsSoFar = 1

        Try
            ' With nothing done there is no rate to go on, and 0 is returned rather than dividing
            ' by zero.
            If iDoneSoFar = 0 Then Return 0
            Dim fRateOfDoing As Double = iSecondsSoFar / iDoneSoFar
            ' If iDoneSoFar is greater than iTotalToDo, the items left are negative and so is the
            ' estimate.
            Return fRateOfDoing * (iTotalToDo - iDoneSoFar) / 3600
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Keeps letters and digits (Unicode-wide, so accented letters stay) and turns each run of
    ''' other characters into a single space. Example: "--Hi,  there!" builds "Hi there " and
    ''' returns "Hi there". Text with no letters or digits returns "".
    ''' </summary>
    Function s_StripNonAlphaNumeric(ByRef sText As String) As String

        Dim k As Integer
        Dim s_NewText As String = ""
        Dim sChar As Char
        ' Starting as if a space had just been written stops a leading run of separators from
        ' producing a leading space.
        Dim bPreviousCharWasSpace As Boolean = True

        For k = 0 To sText.Length - 1

            sChar = sText(k)
            If Char.IsLetterOrDigit(sChar) Then
                s_NewText &= sChar
                bPreviousCharWasSpace = False
            Else
                If bPreviousCharWasSpace = False Then
                    s_NewText &= " "
                    bPreviousCharWasSpace = True
                End If
            End If

        Next k

        ' Only a trailing space can be left over, and only when the text ended in separators, so
        ' Trim removes just that one.
        If bPreviousCharWasSpace AndAlso s_NewText.Length > 0 Then Return s_NewText.Trim

        Return s_NewText

    End Function

    ''' <summary>
    ''' Fills sWordArray with the space-separated words that s_StripNonAlphaNumeric leaves, or sets
    ''' it to Nothing when the text is blank. Text that is not blank but has no letters or digits,
    ''' such as "!!!", gives a one-element array holding "".
    ''' </summary>
    Public Sub ConvertTextToWordArray(ByVal sText As String, ByVal bToLowerCase As Boolean, ByRef sWordArray() As String)

        If sText.Trim = "" Then
            sWordArray = Nothing
            Exit Sub
        End If

        If bToLowerCase Then
            ' Lower-casing happens before stripping, so the words come out already lower-cased.
            sWordArray = s_StripNonAlphaNumeric(sText.ToLower).Split(" "c)
        Else
            sWordArray = s_StripNonAlphaNumeric(sText).Split(" "c)
        End If

    End Sub

    ''' <summary>
    ''' Builds a lookup table of the distinct words in sText. All three arrays get an upper bound
    ''' one past the last word, which leaves room even if every word is new. iWordArrayCount is
    ''' reset to 0 and then counts the distinct words. On blank text the count is 0 and the arrays
    ''' are left as they were.
    ''' </summary>
    Public Sub ConvertTextToWordTrie(ByVal sText As String, ByVal bToLowerCase As Boolean, ByRef sWordArray() As String, ByRef iWordArrayLessPtr() As Integer, ByRef iWordArrayMorePtr() As Integer, ByRef iWordArrayCount As Integer)

        iWordArrayCount = 0

        If sText.Trim = "" Then
            Exit Sub
        End If

        Dim sWords() As String
        If bToLowerCase Then
            sWords = s_StripNonAlphaNumeric(sText.ToLower).Split(" "c)
        Else
            sWords = s_StripNonAlphaNumeric(sText).Split(" "c)
        End If

        If UBound(sWords) < 0 Then
            Exit Sub
        End If

        ' ReDim throws away earlier contents, so each call starts with an empty table.
        ReDim iWordArrayLessPtr(UBound(sWords) + 1)
        ReDim iWordArrayMorePtr(UBound(sWords) + 1)

        ReDim sWordArray(UBound(sWords) + 1)

        ' ----------------------- populate the word databases ------------------------
        For i = 0 To UBound(sWords)
            ' The returned position is not needed here. A repeated word is expected to leave the
            ' count unchanged, and the column routines below rely on the same rule.
            Trie.i_GetTriePositionForString(sWords(i), sWordArray, iWordArrayLessPtr, iWordArrayMorePtr, iWordArrayCount, False)
        Next i

    End Sub

    ''' <summary>
    ''' Removes search terms marked with a leading dash, either at the start of the text or after a
    ''' space, together with the word or quoted phrase that follows. Example: 'cat -dog "big fish"
    ''' -"red hat" mouse' becomes 'cat "big fish"  mouse'. The double space is left because only the
    ''' character after a closing quote is kept.
    ''' </summary>
    Public Sub RemoveMinusWordsAndPhrases(ByRef sText As String)

        Dim iDashPos As Integer = sText.IndexOf("-")

        If iDashPos < 0 Then
            Exit Sub
        End If

        ' Dashes at the very start are handled one at a time, because removing a term can bring
        ' another dash to position 0.
        While iDashPos = 0
            If sText.Length = 1 Then
                sText = ""
                Exit Sub
            End If
            ' A dash followed by a space marks no term, so only the dash and the space are
            ' removed, as in "- foo" becoming "foo".
            If sText.Substring(1, 1) = " " Then
                sText = sText.Substring(2)
            Else
                sText = sText.Substring(1)
                RemoveNextWordOrPhrase(sText, 0)
            End If
            iDashPos = sText.IndexOf("-")
        End While

        ' Only a dash preceded by a space starts a term, so hyphenated words such as "e-mail" are
        ' left alone.
        iDashPos = sText.IndexOf(" -")
        While iDashPos >= 0
            ' Only the dash is removed. The space before it stays at iDashPos, so the term now
            ' begins at iDashPos + 1.
            sText = sText.Substring(0, iDashPos + 1) & sText.Substring(iDashPos + 2)
            RemoveNextWordOrPhrase(sText, iDashPos + 1)
            iDashPos = sText.IndexOf(" -")
        End While

    End Sub

    ''' <summary>
    ''' Copies only the first line for each distinct value in column iCol, in file order. Lines with
    ''' too few tab-separated columns are left out, and the first line is treated like any data
    ''' line. The returned message gives the distinct values, which equal the lines written, and the
    ''' lines that reached the column.
    ''' </summary>
    Public Function s_CopyLinesWithColnValueNew(ByRef sSourceFile As String, ByVal iCol As Integer, ByRef sTargetFile As String) As String

        ' The table needs at most one slot per line, so the line count plus one bounds every
        ' array.
        Dim iSourceFileSize As Integer = i_CountLinesInFile(sSourceFile, False) + 1
        ' Lets the UI process pending events after the line count pass and before the copy pass.
        Application.DoEvents()

        Dim sDataArray(iSourceFileSize) As String
        Dim iDataArrayLessPtr(iSourceFileSize) As Integer
        Dim iDataArrayMorePtr(iSourceFileSize) As Integer
        Dim iDataArrayCount As Integer
        Dim sLine As String, sLineSplit() As String
        Dim iLineCount As Integer

        ' open source file
        Dim srSourceFile As New StreamReader(sSourceFile)
        ' open target file
        Dim swTargetFile As New StreamWriter(sTargetFile)

        ' Loop through the source file and copy each line whose value in the column has not been seen before
        sLine = srSourceFile.ReadLine
        While Not sLine Is Nothing

            sLineSplit = sLine.Split(vbTab)
            ' make sure there's enough columns
            If UBound(sLineSplit) >= iCol Then

                ' Does the target column on this row have a string we've found before?
                Dim iArrayCountInitial As Integer = iDataArrayCount
                ' Only lines that reach the column are counted, so this total can be lower than
                ' the file's line count.
                iLineCount += 1

                ' record what it is if new and return the position in the array
                Trie.i_GetTriePositionForString(sLineSplit(iCol), sDataArray, iDataArrayLessPtr, iDataArrayMorePtr, iDataArrayCount, False)

                ' has the count changed?
                If Not iArrayCountInitial = iDataArrayCount Then
                    ' output this line
                    swTargetFile.WriteLine(sLine)
                End If
            End If

            sLine = srSourceFile.ReadLine
        End While

        srSourceFile.Close()
        swTargetFile.Close()

        Return "Copied " & iDataArrayCount & " out of " & iLineCount & " lines to " & sTargetFile

    End Function

    ''' <summary>
    ''' Removes the term that begins at iStartPos, keeping everything before it. An unquoted word is
    ''' removed together with the one space after it. A term starting with a quote is removed
    ''' through the closing quote. When iStartPos is at or past the end, a start of 0 gives "" and
    ''' any other start cuts the text to iStartPos characters.
    ''' </summary>
    Public Sub RemoveNextWordOrPhrase(ByRef sText As String, ByVal iStartPos As Integer)

        Dim k As Integer
        Dim bQuotationMode As Boolean = False

        If sText.Length < iStartPos + 1 Then
            If iStartPos = 0 Then
                sText = ""
                Exit Sub
            Else
                sText = sText.Substring(0, iStartPos)
                Exit Sub
            End If
        End If

        ' In quote mode, spaces do not end the term, so a whole phrase such as "red hat" is
        ' removed at once.
        If sText.Substring(iStartPos, 1) = """" Then bQuotationMode = True

        For k = iStartPos + 1 To sText.Length - 1
            ' A quote ends both quoted and unquoted terms and is removed with them. For example,
            ' 'ab"c d' with a start of 0 becomes "c d".
            Select Case sText.Substring(k, 1)
                Case " "
                    If bQuotationMode = False Then
                        If iStartPos = 0 Then
                            sText = sText.Substring(k + 1)
                            Exit Sub
                        Else
                            sText = sText.Substring(0, iStartPos) & sText.Substring(k + 1)
                            Exit Sub
                        End If
                    End If
                Case """"
                    If iStartPos = 0 Then
                        sText = sText.Substring(k + 1)
                        Exit Sub
                    Else
                        sText = sText.Substring(0, iStartPos) & sText.Substring(k + 1)
                        Exit Sub
                    End If
            End Select
        Next k

        ' No closing space or quote was found, so the term runs to the end of the text and
        ' everything from iStartPos on is dropped.
        If iStartPos = 0 Then
            sText = ""
            Exit Sub
        Else
            sText = sText.Substring(0, iStartPos)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Counts how often each word appears in one tab-separated column of sInputFile and writes a
    ''' "Term&lt;tab&gt;Freq" file. Words come from ListWordsInLine and go into a lookup table with
    ''' a parallel frequency array. The table is then put in frequency order through an index array
    ''' and written out. Every 5000 lines the form's title shows progress. If no words are found,
    ''' the save file is not created.
    ''' </summary>
    Public Sub CountFreqOfWordsInColN(ByRef sInputFile As String, ByVal iColToUse As Integer, ByVal bConvertToLowerCase As Boolean, ByVal bFirstLineIsHeader As Boolean, ByRef sSaveFile As String, ByRef frmSearch As Form)

        Dim iFileSize As Integer = i_CountLinesInFile(sInputFile, False)

        ' sWord is filled from index 1 upward. Because iMaxWordsPerPost is passed ByRef,
        ' ListWordsInLine can enlarge it and the larger size carries over to later lines.
        Dim iMaxWordsPerPost As Integer = 1000
        Dim sWord(iMaxWordsPerPost) As String
        Dim iWordCount As Integer

        ' The table starts at one million entries and doubles whenever it fills.
        Dim iWordDictionarySize As Integer = 1000000
        Dim sUniqueWord(iWordDictionarySize) As String
        Dim iUniqueWordLessPtr(iWordDictionarySize) As Integer
        Dim iUniqueWordMorePtr(iWordDictionarySize) As Integer
        Dim iUniqueWordFreq(iWordDictionarySize) As Integer
        Dim iUniqueWordCount As Integer

        Dim l As Integer

        Dim iFileCount As Integer

        'Read the file a line at a time
        Dim sr As New StreamReader(sInputFile)
        ' When the file is empty, the header check is skipped and the loop below does not run.
        Dim sLine As String = sr.ReadLine

        If Not sLine Is Nothing Then
            ' is there a header?
            If bFirstLineIsHeader Then
                'skip the header line
                sLine = sr.ReadLine
            End If
        End If


        While Not sLine Is Nothing

            iFileCount += 1
            If iFileCount Mod 5000 = 0 Then
                ' Format with "0.0%" multiplies by 100, so 10000 of 40000 lines shows "25.0%:
                ' 10000/40000 lines. Words:" followed by the distinct word count.
                frmSearch.Text = Format((iFileCount / iFileSize), "0.0%") & ": " & iFileCount & "/" & iFileSize & " lines. Words:" & iUniqueWordCount
                Application.DoEvents()
            End If

            ' Column 0 of a line with no tab is the whole line, so splitting is skipped there. A
            ' line too short to reach the column contributes no words.
            If iColToUse > 0 OrElse sLine.IndexOf(vbTab) >= 0 Then
                Dim sLineDatasplit() As String = sLine.Split(vbTab)

                If UBound(sLineDatasplit) >= iColToUse Then
                    sLine = sLineDatasplit(iColToUse)
                Else
                    sLine = ""
                End If
            End If

            If bConvertToLowerCase Then
                sLine = sLine.ToLower
            End If

            ' ListWordsInLine drops a word that ends at an underscore. "big_cat" would yield only
            ' "cat", while "big cat" yields both words.
            If sLine.IndexOf("_") >= 0 Then
                ' we don't want underscore to be treated as a word char
                sLine = sLine.Replace("_", " ")
            End If

            ' extract array of individual words from line
            ListWordsInLine(sLine, sWord, iWordCount, iMaxWordsPerPost, 0)

            For l = 1 To iWordCount

                ' The table is doubled before the insert. Provided each insert adds at most one
                ' entry, the count never passes the arrays' upper bound.
                If iUniqueWordCount = iWordDictionarySize Then
                    iWordDictionarySize *= 2
                    ReDim Preserve sUniqueWord(iWordDictionarySize)
                    ReDim Preserve iUniqueWordLessPtr(iWordDictionarySize)
                    ReDim Preserve iUniqueWordMorePtr(iWordDictionarySize)
                    ReDim Preserve iUniqueWordFreq(iWordDictionarySize)
                End If

                ' record what it is if new and return the position in the array
                Dim iWordTriePos As Integer = Trie.i_GetTriePositionForString(sWord(l), sUniqueWord, iUniqueWordLessPtr, iUniqueWordMorePtr, iUniqueWordCount, False)

                ' Frequencies are indexed by the word's table position, so the two arrays stay
                ' aligned.
                iUniqueWordFreq(iWordTriePos) += 1

            Next l

            ' ListWordsInLine appends after the current count, so the count must be reset before
            ' the next line.
            iWordCount = 0

            sLine = sr.ReadLine
        End While

        sr.Close()

        If iUniqueWordCount < 1 Then
            Exit Sub
        End If

        ' -------------------- sort words by frequency ------------------

        ' load array of indexes to enable sorting of words by frequency
        Dim iIndexOfSortedUniqueWordFreq(iUniqueWordCount) As Integer
        Dim i As Integer
        ' The index array starts as 1 to the count. Only this array is reordered, so each
        ' frequency stays at its word's position.
        For i = 1 To iUniqueWordCount
            iIndexOfSortedUniqueWordFreq(i) = i
        Next i

        ' call the modified quicksort algorithm
        Sort.QuickSortNumbersDescendingViaIndex(iUniqueWordFreq, iIndexOfSortedUniqueWordFreq, 1, iUniqueWordCount)

        ' -------------------- output data ------------------
        Dim swWordFreqFile As New StreamWriter(sSaveFile)
        ' Words are written in the order the index array gives, each with its own frequency looked
        ' up through the same index.
        swWordFreqFile.WriteLine("Term" & vbTab & "Freq")
        For i = 1 To iUniqueWordCount
            swWordFreqFile.WriteLine(sUniqueWord(iIndexOfSortedUniqueWordFreq(i)) & vbTab & iUniqueWordFreq(iIndexOfSortedUniqueWordFreq(i)))
        Next i

        swWordFreqFile.Close()

    End Sub

    ''' <summary>
    ''' Splits a line into words, stored from sWord(1) upward after the words already counted in
    ''' iWordCount. A word is a run of ASCII letters and hyphens. Apostrophes inside it are kept but
    ''' never start or end one. It is recorded when it ends at one of the punctuation marks below or
    ''' at the end of the line. A digit discards it. Any other character discards it unless
    ''' bIncludeBadWords is nonzero. Example: "Don't pay $5 for e-mail." gives Don't, pay, for and
    ''' e-mail.
    ''' </summary>
    Public Sub ListWordsInLine(ByRef sLine As String, ByRef sWord() As String, ByRef iWordCount As Integer, ByRef iMaxWords As Integer, ByVal bIncludeBadWords As Integer)

        Dim i As Integer
        Dim iWordStart As Integer = -1 'array element for start of word

        ' Accents are stripped first so that letters such as é count as ASCII letters. Because
        ' sLine is ByRef, the caller's variable also ends up holding the unaccented text.
        UnAccent(sLine)

        ' go through the characters in the line 1 at a time
        For i = 0 To sLine.Length - 1

            Dim sChar As String = sLine.Substring(i, 1)

            ' Only ASCII letters and the hyphen are word characters. Other letters, such as ß,
            ' take the "any other character" branch.
            If (sChar >= "a" AndAlso sChar <= "z") OrElse (sChar >= "A" AndAlso sChar <= "Z") OrElse sChar = "-" Then
                If iWordStart < 0 Then ' start of a new word

                    If i = 0 Then
                        iWordStart = i ' nothing to the left
                    Else
                        Dim sCharToLeft As String = sLine.Substring(i - 1, 1)
                        ' don't start a word after a digit, a full stop or a letter
                        If (sCharToLeft >= "0" AndAlso sCharToLeft <= "9") OrElse (sCharToLeft = ".") OrElse (sCharToLeft >= "a" AndAlso sCharToLeft <= "z") OrElse (sCharToLeft >= "A" AndAlso sCharToLeft <= "Z") Then
                            ' ignore it
                        ElseIf sCharToLeft = "'" Then ' apostrophe - as long as it's not after a digit
                            If i = 1 Then ' "dog' " - the apostrophe is the first character
                                iWordStart = i
                            Else
                                Dim sCharTwoToLeft As String = sLine.Substring(i - 2, 1)
                                If (sCharTwoToLeft >= "0" AndAlso sCharTwoToLeft <= "9") Then
                                    ' ignore word - this is stuff like 50's or 80's or 3's (currencies)
                                    ' "with a vs. 34's Eagles"
                                Else
                                    ' OK to start a word
                                    iWordStart = i
                                End If
                            End If
                        Else   ' not in our list of disallowed characters to the left - OK to start a word
                            iWordStart = i 'record the start of the word
                        End If
                    End If
                End If
            ElseIf sChar = "'" OrElse sChar = "’" Then

            Else
                ' A digit throws away the word in progress without recording it, so "abc1" yields
                ' nothing.
                If sChar >= "0" AndAlso sChar <= "9" Then ' digit
                    'end word
                    iWordStart = -1
                Else ' not a digit
                    ' These characters end a word and always record it.
                    If sChar = " " OrElse sChar = """" OrElse sChar = ")" OrElse sChar = "]" OrElse sChar = "!" OrElse sChar = "," OrElse sChar = ":" OrElse sChar = ";" OrElse sChar = "." OrElse sChar = "?" Then
                        If iWordStart >= 0 Then 'word just ended
                            iWordCount += 1
                            ' The array grows before the store, so slot iWordCount always exists.
                            ' iMaxWords is ByRef, so the caller sees the new size.
                            If iWordCount >= iMaxWords Then
                                iMaxWords *= 2
                                ReDim Preserve sWord(iMaxWords)
                            End If
                            sWord(iWordCount) = sLine.Substring(iWordStart, i - iWordStart)
                            iWordStart = -1
                            ' A trailing apostrophe is removed unless it follows "s": "dog'"
                            ' becomes "dog" while "dogs'" is kept. A trailing ’ is not removed.
                            If sWord(iWordCount).Length > 1 AndAlso sWord(iWordCount).Substring(sWord(iWordCount).Length - 1, 1) = "'" AndAlso sWord(iWordCount).Substring(sWord(iWordCount).Length - 2, 2) <> "s'" Then
                                sWord(iWordCount) = sWord(iWordCount).Substring(0, sWord(iWordCount).Length - 1)
                            End If
                        End If
                    Else
                        'end word
                        'any other char like $ etc -> end word
                        If bIncludeBadWords <> 0 Then
                            ' Words ending at characters such as $, /, ( or _ are recorded only
                            ' when bIncludeBadWords is nonzero.
                            If iWordStart >= 0 Then 'word just ended
                                iWordCount += 1
                                If iWordCount >= iMaxWords Then
                                    iMaxWords *= 2
                                    ReDim Preserve sWord(iMaxWords)
                                End If
                                sWord(iWordCount) = sLine.Substring(iWordStart, i - iWordStart)
                                If sWord(iWordCount).Length > 1 AndAlso sWord(iWordCount).Substring(sWord(iWordCount).Length - 1, 1) = "'" AndAlso sWord(iWordCount).Substring(sWord(iWordCount).Length - 2, 2) <> "s'" Then
                                    sWord(iWordCount) = sWord(iWordCount).Substring(0, sWord(iWordCount).Length - 1)
                                End If
                            End If
                        End If
                        ' The reset happens whether or not the word was recorded, so a letter
                        ' after the odd character can start a new word.
                        iWordStart = -1

                    End If
                End If
            End If
        Next i

        ' A word still open at the end of the line is recorded, since no terminator follows it.
        If iWordStart >= 0 Then 'word at end of line
            iWordCount += 1
            If iWordCount >= iMaxWords Then
                iMaxWords *= 2
                ReDim Preserve sWord(iMaxWords)
            End If
            sWord(iWordCount) = sLine.Substring(iWordStart)
            If sWord(iWordCount).Length > 1 AndAlso sWord(iWordCount).Substring(sWord(iWordCount).Length - 1, 1) = "'" AndAlso sWord(iWordCount).Substring(sWord(iWordCount).Length - 2, 2) <> "s'" Then
                sWord(iWordCount) = sWord(iWordCount).Substring(0, sWord(iWordCount).Length - 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Replaces each character of the first string with the character at the same position in the
    ''' second. The spaces in the two strings line up and map to themselves. Each character gets its
    ''' own pass with Replace, and sString is changed in place through ByRef.
    ''' </summary>
    Public Sub UnAccent(ByRef sString As String)

        Dim sAccent() As Char = "àèìòùÀÈÌÒÙ äëïöüÄËÏÖÜ âêîôûÂÊÎÔÛ áéíóúÁÉÍÓÚðÐýÝ ãñõÃÑÕšŠžŽçÇåÅøØ āēīōū".ToCharArray
        Dim sUnAccent() As Char = "aeiouAEIOU aeiouAEIOU aeiouAEIOU aeiouAEIOUdDyY anoANOsSzZcCaAoO aeiou".ToCharArray

        For i = 0 To sAccent.GetUpperBound(0)
            sString = sString.Replace(sAccent(i), sUnAccent(i))
        Next i

    End Sub

    ''' <summary>
    ''' Returns the text between the first sStart found at or after iStartPos and the next sEnd
    ''' after it, or "" when either is missing. Example: "&lt;b&gt;hi&lt;/b&gt;" with "&lt;b&gt;",
    ''' "&lt;/b&gt;" and 0 gives "hi". An empty result cannot be told apart from a missing
    ''' delimiter.
    ''' </summary>
    Public Function s_GetTextInMiddle(ByRef sMainText As String, ByRef sStart As String, ByVal sEnd As String, ByVal iStartPos As Integer) As String

        Dim i As Integer

        i = sMainText.IndexOf(sStart, iStartPos)
        If i < 0 Then
            Return ""
        End If
        ' The search for sEnd begins after sStart, so the same delimiter can serve for both:
        ' "a|b|c" with "|" and "|" gives "b".
        i += sStart.Length

        Dim j As Integer = sMainText.IndexOf(sEnd, i)
        If j < 0 Then
            Return ""
        Else
            Return sMainText.Substring(i, j - i)
        End If


    End Function

    ''' <summary>
    ''' Like the overload above, but sEnd must begin at or before iEndPos. Example: "x[ab]" with
    ''' "[", "]", 0 and an iEndPos of 3 finds "]" at 4 and returns "".
    ''' </summary>
    Public Function s_GetTextInMiddle(ByRef sMainText As String, ByRef sStart As String, ByRef sEnd As String, ByVal iStartPos As Integer, ByVal iEndPos As Integer) As String

        Dim i As Integer

        i = sMainText.IndexOf(sStart, iStartPos)
        If i < 0 Then
            Return ""
        End If
        i += sStart.Length

        Dim j As Integer = sMainText.IndexOf(sEnd, i)
        If j < 0 Or j > iEndPos Then
            Return ""
        Else
            Return sMainText.Substring(i, j - i)
        End If


    End Function

    ''' <summary>
    ''' Same as the first overload but always searches from the beginning of sMainText.
    ''' </summary>
    Public Function s_GetTextInMiddle(ByRef sMainText As String, ByRef sStart As String, ByRef sEnd As String) As String

        Dim i As Integer

        i = sMainText.IndexOf(sStart)
        If i < 0 Then
            Return ""
        End If
        i += sStart.Length

        Dim j As Integer = sMainText.IndexOf(sEnd, i)
        If j < 0 Then
            Return ""
        Else
            Return sMainText.Substring(i, j - i)
        End If

    End Function

    ''' <summary>
    ''' Joins, with sSeparator, the text between every sStart and the next sEnd after it, scanning
    ''' left to right. Example: "|a|b|c|" with "|" twice and "," gives "a,b,c". An empty first match
    ''' leaves s empty, so the next match is not preceded by a separator.
    ''' </summary>
    Public Function s_TextInMiddleAll(ByRef sMainText As String, ByRef sStart As String, ByVal sEnd As String, ByRef sSeparator As String) As String

        Dim s As String = ""
        Dim i As Integer

        i = sMainText.IndexOf(sStart)
        While Not i < 0

            i += sStart.Length

            Dim j As Integer = sMainText.IndexOf(sEnd, i)
            If j < 0 Then
                Exit While
            End If
            If s = "" Then
                s = sMainText.Substring(i, j - i)
            Else
                s &= sSeparator & sMainText.Substring(i, j - i)
            End If

            ' The next start is searched from the end delimiter's position, so an end delimiter
            ' can also be the next start delimiter, which is what lets "|a|b|" yield both a and b.
            i = sMainText.IndexOf(sStart, j)

        End While
        Return s

    End Function

    ''' <summary>
    ''' Returns the text after the first occurrence of sChar, which may be longer than one
    ''' character, such as "value" from "key=value" with "=". It returns "" when either argument is
    ''' Nothing, sChar is empty, the text is no longer than sChar, sChar is absent, or nothing
    ''' follows it.
    ''' </summary>
    Public Function s_TextAfterCharacter(ByRef sText As String, ByRef sChar As String) As String
        If sText Is Nothing OrElse sChar Is Nothing OrElse sChar.Length < 1 OrElse sText.Length <= sChar.Length Then
            Return ""
        End If

        Dim iPos As Integer = sText.IndexOf(sChar)
        If iPos < 0 OrElse iPos + sChar.Length >= sText.Length Then
            Return ""
        End If
        Return sText.Substring(iPos + sChar.Length)
    End Function

    ''' <summary>
    ''' Example: "a[x[y]z]" with "[" and "]" finds the first "]" at 5 and the nearest "[" before it
    ''' at 3, giving "y".
    ''' </summary>
    Public Function s_TextInMiddleStartingWithEndText(ByRef sMainText As String, ByRef sStart As String, ByRef sEnd As String) As String

        ' find the first end string and the last start string before it

        Dim i As Integer

        i = sMainText.IndexOf(sEnd)
        If i < 0 Then
            Return ""
        End If

        Dim j As Integer = sMainText.LastIndexOf(sStart, i)
        If j < 0 Then
            Return ""
        Else
            j += sStart.Length
            Return sMainText.Substring(j, i - j)
        End If

    End Function

    ''' <summary>
    ''' Example: "[a][b]" with "[" and "]" finds the last "]" at 5 and the "[" at 3 before it,
    ''' giving "b".
    ''' </summary>
    Public Function s_TextInMiddleStartingWithLastMatchingEnd(ByRef sMainText As String, ByRef sStart As String, ByRef sEnd As String) As String

        ' find the last end string that matches a start string

        Dim i As Integer

        i = sMainText.LastIndexOf(sEnd)
        If i < 0 Then
            Return ""
        End If

        Dim j As Integer = sMainText.LastIndexOf(sStart, i)
        If j < 0 Then
            Return ""
        Else
            j += sStart.Length
            Return sMainText.Substring(j, i - j)
        End If

    End Function

    ''' <summary>
    ''' Example: "[a][b" with "[" and "]" takes the last "[" at 3, finds no "]" after it and returns
    ''' "", even though "a" was enclosed.
    ''' </summary>
    Public Function s_TextInMiddleStartingWithLastMatchingStart(ByRef sMainText As String, ByRef sStart As String, ByRef sEnd As String) As String

        ' find the last start string and the first end string after it

        Dim i As Integer

        i = sMainText.LastIndexOf(sStart)
        If i < 0 Then
            Return ""
        End If
        i += sStart.Length

        Dim j As Integer = sMainText.IndexOf(sEnd, i)
        If j < 0 Then
            Return ""
        Else
            Return sMainText.Substring(i, j - i)
        End If

    End Function

    ''' <summary>
    ''' GetFiles matches only the folder's own files, so recursion adds each subfolder's matching
    ''' files at every depth. Any exception from Directory, such as a folder that cannot be read,
    ''' ends the whole count.
    ''' </summary>
    Public Function i_CountFilesInFolderAndSubfolders(ByRef sFolder As String, ByRef sFilenamePattern As String) As Integer

        Dim i As Integer

        For Each sFilename As String In System.IO.Directory.GetFiles(sFolder, sFilenamePattern)
            i += 1
        Next

        For Each sSubFolder As String In System.IO.Directory.GetDirectories(sFolder)
            i = i + i_CountFilesInFolderAndSubfolders(sSubFolder, sFilenamePattern)
        Next

        Return i

    End Function
    ''' <summary>
    ''' Counts every folder below sFolder at any depth, not counting sFolder itself. Example: A
    ''' holding B and C, with B holding D, gives 2 + (1 + 0) + 0 = 3.
    ''' </summary>
    Public Function i_CountSubFoldersAndSubSubfolders(ByRef sFolder As String) As Integer

        Dim i As Integer

        For Each sSubFolder As String In System.IO.Directory.GetDirectories(sFolder)
            i += 1
        Next

        For Each sSubFolder As String In System.IO.Directory.GetDirectories(sFolder)
            i = i + i_CountSubFoldersAndSubSubfolders(sSubFolder)
        Next

        Return i

    End Function

    ''' <summary>
    ''' Sets the bar to the percentage done, assuming a Maximum of at least 100. The value only ever
    ''' rises, and DoEvents runs only when it changes, which keeps repaints few. A bar reused for a
    ''' new run needs its Value reset first.
    ''' </summary>
    Public Sub UpdateProgressBarPercentIfNecessary(ByRef pbProgress As ProgressBar, ByVal fProgressVal As Double, ByVal fProgressMax As Double)

        If pbProgress Is Nothing OrElse fProgressMax = 0 Then
            Exit Sub
        End If

        ' Assigning the Double to an Integer rounds to the nearest whole number, with halves going
        ' to even: 37 of 200 is 18.5, which becomes 18.
        Dim iNewValue As Integer = fProgressVal / fProgressMax * 100
        If pbProgress.Value < iNewValue Then
            pbProgress.Value = iNewValue
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Same as the percentage version but on a 0 to 1000 scale, so the bar's Maximum should be at
    ''' least 1000.
    ''' </summary>
    Public Sub UpdateProgressBarThousandthsIfNecessary(ByRef pbProgress As ProgressBar, ByVal fProgressVal As Double, ByVal fProgressMax As Double)

        If pbProgress Is Nothing OrElse fProgressMax = 0 Then
            Exit Sub
        End If

        Dim iNewValue As Integer = fProgressVal / fProgressMax * 1000
        If pbProgress.Value < iNewValue Then
            pbProgress.Value = iNewValue
            Application.DoEvents()
        End If

    End Sub
    ''' <summary>
    ''' Integer overload. Example: 3 of 7 is 428.57 thousandths, which becomes 429.
    ''' </summary>
    Public Sub UpdateProgressBarThousandthsIfNecessary(ByRef pbProgress As ProgressBar, ByVal iProgressVal As Integer, ByVal iProgressMax As Integer)

        If pbProgress Is Nothing OrElse iProgressMax < 1 Then
            Exit Sub
        End If

        Dim iNewValue As Integer = CDbl(iProgressVal) / CDbl(iProgressMax) * 1000
        If pbProgress.Value < iNewValue Then
            pbProgress.Value = iNewValue
            Application.DoEvents()
        End If

    End Sub
    ''' <summary>
    ''' Merges every row of the same user, wherever it appears, into one row whose text column holds
    ''' all that user's texts joined with spaces. The other columns come from the first row of the
    ''' user's group in sorted order. The header is copied as is. Rows missing either column are
    ''' dropped. If the line count is below 3, the file is copied unchanged.
    ''' </summary>
    Public Sub MergeNonConsecutiveUserTexts(ByRef sSourceFile As String, ByVal iUserCol As Integer, ByVal iTextCol As Integer, ByRef sTargetFile As String)

        Dim iSourceFileSize As Integer = i_CountLinesInFile(sSourceFile, False) + 1
        Application.DoEvents()

        If iSourceFileSize < 4 Then
            File.Copy(sSourceFile, sTargetFile)
            Exit Sub
        End If

        Dim sDataArray(iSourceFileSize) As String
        Dim iDataArrayLessPtr(iSourceFileSize) As Integer
        Dim iDataArrayMorePtr(iSourceFileSize) As Integer
        ' iDataArrayCountSorted, not this array, is the count passed to the table. This array
        ' counts rows per table position.
        Dim iDataArrayCount(iSourceFileSize) As Integer
        ' For each kept row, numbered from 1, this holds its user's table position, and that
        ' position is the sort key.
        Dim iIndexOfSortedDataArray(iSourceFileSize) As Integer
        Dim iDataArrayCountSorted As Integer
        ReDim iIndexOfSortedDataArray(iSourceFileSize)
        ' Kept rows are stored in read order, so sorted indexes can point back into this array.
        Dim sNewDataArray(iSourceFileSize) As String
        Dim sLine As String, sLineSplit() As String
        Dim i As Integer, j As Integer

        ' A row is kept only if it reaches both the user and the text column.
        Dim iMaxColUsed As Integer = Math.Max(iUserCol, iTextCol)

        ' Loop through the source file and record the user col and decide on a sort order
        ' Create an array that contains just the records to be included

        Dim iDataArrayPos As Integer
        Dim iNewDataArrayCount As Integer

        Dim b As New System.Text.StringBuilder(100000)

        Dim srSourceFile As New StreamReader(sSourceFile)

        Dim swTargetFile As New StreamWriter(sTargetFile)

        ' Finally closes both files even when a step inside throws.
        Try
            ' save the header
            sLine = srSourceFile.ReadLine
            If Not sLine Is Nothing Then
                swTargetFile.WriteLine(sLine)
                sLine = srSourceFile.ReadLine
            End If

            While Not sLine Is Nothing

                sLineSplit = sLine.Split(vbTab)
                ' make sure there's enough columns
                If UBound(sLineSplit) >= iMaxColUsed Then
                    ' record what it is if new and return the position in the array
                    iDataArrayPos = Trie.i_GetTriePositionForString(sLineSplit(iUserCol), sDataArray, iDataArrayLessPtr, iDataArrayMorePtr, iDataArrayCountSorted, False)
                    iDataArrayCount(iDataArrayPos) += 1
                    iNewDataArrayCount += 1
                    sNewDataArray(iNewDataArrayCount) = sLine
                    ' put the index of the post into a different array that will be sorted later
                    iIndexOfSortedDataArray(iNewDataArrayCount) = iDataArrayPos
                End If

                sLine = srSourceFile.ReadLine
            End While

            srSourceFile.Close()

            ' sort the lines so that each user's lines are together
            Dim iIndexOfNewDataArray(iNewDataArrayCount + 1) As Integer
            For i = 1 To iNewDataArrayCount
                iIndexOfNewDataArray(i) = i
            Next
            Sort.QuickSortNumbersViaIndex(iIndexOfSortedDataArray, iIndexOfNewDataArray, 1, iNewDataArrayCount)

            ' i is the current row, j is where the target goes
            i = 1

            ' split current line into columns
            sLineSplit = sNewDataArray(iIndexOfNewDataArray(i)).Split(vbTab)
            b.Append(sLineSplit(iTextCol) & " ")

            ' i marks the first row of the current user's group. Example: sorted users A, A, B
            ' appends A's second text at j = 2. At j = 3 it writes the merged A row, moves i to 3
            ' and starts B's text.
            For j = 2 To iNewDataArrayCount
                If iIndexOfSortedDataArray(iIndexOfNewDataArray(j)) <> iIndexOfSortedDataArray(iIndexOfNewDataArray(i)) Then
                    Dim sLineDataSplit() As String = sNewDataArray(iIndexOfNewDataArray(i)).Split(vbTab)
                    ' The group's first row is reused with its text column replaced, and Trim
                    ' removes the space added after the last text.
                    sLineDataSplit(iTextCol) = b.ToString.Trim
                    SaveArrayToFile(sLineDataSplit, swTargetFile)
                    b.Clear()

                    i = j
                End If
                sLineSplit = sNewDataArray(iIndexOfNewDataArray(j)).Split(vbTab)
                b.Append(sLineSplit(iTextCol) & " ")
            Next

            ' The last group has no following user to trigger its write, so it is flushed here.
            If i > 0 Then
                Dim sLineDataSplit() As String = sNewDataArray(iIndexOfNewDataArray(i)).Split(vbTab)
                sLineDataSplit(iTextCol) = b.ToString.Trim
                SaveArrayToFile(sLineDataSplit, swTargetFile)
            End If

        Finally
            srSourceFile.Close()
            swTargetFile.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Merges only runs of adjacent rows with the same user, keeping file order. Example: A "hi", A
    ''' "there", B "x", A "y" gives A "hi there", B "x", A "y". Each merged row keeps the other
    ''' columns of its run's first row. Data rows after the first are skipped if they miss either
    ''' column.
    ''' </summary>
    Public Sub MergeConsecutiveUserTexts(ByRef sSourceFile As String, ByVal iUserCol As Integer, ByVal iTextCol As Integer, ByRef sTargetFile As String)

        Dim sLine As String, sLineData() As String
        Dim sLineDataPrevious() As String
        Dim iMaxColUsed As Integer = Math.Max(iUserCol, iTextCol)

        Dim srSourceFile As New StreamReader(sSourceFile)

        Dim swTargetFile As New StreamWriter(sTargetFile)

        Dim b As New System.Text.StringBuilder(100000)

        ' save the header
        sLine = srSourceFile.ReadLine
        If Not sLine Is Nothing Then
            swTargetFile.WriteLine(sLine)
            sLine = srSourceFile.ReadLine
        End If

        ' The first data row opens the first run without a column check.
        If Not sLine Is Nothing Then
            ' split current line into columns
            sLineDataPrevious = sLine.Split(vbTab)
            b.Append(sLineDataPrevious(iTextCol) & " ")
            sLine = srSourceFile.ReadLine
        End If

        While Not sLine Is Nothing

            sLineData = sLine.Split(vbTab)
            ' make sure there's enough columns
            If UBound(sLineData) >= iMaxColUsed Then
                ' is it a new user?
                If sLineDataPrevious(iUserCol) <> sLineData(iUserCol) Then
                    ' output previous user
                    sLineDataPrevious(iTextCol) = b.ToString.Trim
                    ' The finished run is written with its text column replaced by the joined,
                    ' trimmed texts.
                    SaveArrayToFile(sLineDataPrevious, swTargetFile)
                    b.Clear()

                    ' start new user
                    sLineDataPrevious = sLine.Split(vbTab)
                End If

                ' add to text set
                b.Append(sLineData(iTextCol) & " ")
            End If

            sLine = srSourceFile.ReadLine
        End While

        ' sLineDataPrevious stays Nothing only when the file has no data rows, and then only the
        ' header is written.
        If Not sLineDataPrevious Is Nothing Then
            sLineDataPrevious(iTextCol) = b.ToString.Trim
            SaveArrayToFile(sLineDataPrevious, swTargetFile)
        End If

        srSourceFile.Close()
        swTargetFile.Close()

    End Sub

    ''' <summary>
    ''' Copies to sTargetFile one line for each value in column iCol of sSourceFile, chosen at
    ''' random among the lines with that value, in the order in which the values first appear.
    ''' Lines too short to reach the column are left out. Returns a summary of what was copied.
    ''' </summary>
    Public Function s_CopyLinesWithColnValueRandomSelectLine(ByVal sSourceFile As String, ByVal iCol As Integer, ByVal sTargetFile As String) As String

        Dim iSourceFileSize As Integer = i_CountLinesInFile(sSourceFile, False) + 1
        Application.DoEvents()

        Dim sDataArray(iSourceFileSize) As String
        Dim iDataArrayLessPtr(iSourceFileSize) As Integer
        Dim iDataArrayMorePtr(iSourceFileSize) As Integer
        ' sChosenLine and iLinesWithValue are indexed by table position, so each distinct value
        ' has its own current pick and its own line count.
        Dim sChosenLine(iSourceFileSize) As String
        Dim iLinesWithValue(iSourceFileSize) As Integer
        Dim iDataArrayCount As Integer
        Dim iLineCount As Integer
        Dim rnd As New Random

        Using srSourceFile As New StreamReader(sSourceFile)
            Dim sLine As String = srSourceFile.ReadLine
            While Not sLine Is Nothing
                Dim sLineSplit() As String = sLine.Split(vbTab)
                If UBound(sLineSplit) >= iCol Then
                    iLineCount += 1
                    Dim iPos As Integer = Trie.i_GetTriePositionForString(sLineSplit(iCol), sDataArray, iDataArrayLessPtr, iDataArrayMorePtr, iDataArrayCount, False)
                    ' The n-th line with a value replaces the choice with chance 1/n, so each of
                    ' the value's lines is kept with the same chance.
                    iLinesWithValue(iPos) += 1
                    ' rnd.Next(n) returns 0 to n-1, so the first line always becomes the pick.
                    ' With three lines, the first survives the second (1/2) and the third (2/3),
                    ' which is 1/3 overall.
                    If rnd.Next(iLinesWithValue(iPos)) = 0 Then sChosenLine(iPos) = sLine
                End If
                sLine = srSourceFile.ReadLine
            End While
        End Using

        Using swTargetFile As New StreamWriter(sTargetFile)
            ' The picks are written by table position from 1 to the count.
            For i As Integer = 1 To iDataArrayCount
                swTargetFile.WriteLine(sChosenLine(i))
            Next
        End Using

        ' The first number is the count of distinct values, which equals the lines written.
        Return "Copied " & iDataArrayCount & " out of " & iLineCount & " lines to " & sTargetFile

    End Function

    ''' <summary>
    ''' Writes to sTargetFile each different value of column iColN (0-based) found in all the
    ''' files, once, in the order first met, followed by a tab and its column iColM value when
    ''' iColM is another column. bFirstLineIsHeader skips each file's first line. The form's title
    ''' shows progress.
    ''' </summary>
    Public Sub ExtractUniqueColNWithColMFromAllFiles(ByVal sSourceFiles() As String, ByVal iColN As Integer, ByVal iColM As Integer, ByVal bFirstLineIsHeader As Boolean, ByVal sTargetFile As String, ByVal frmForm As Form)

        ' One table spans all the files and is sized by their total line count, so a value seen in
        ' an earlier file is not written again.
        Dim iMax As Integer = i_CountLinesInAllFiles(sSourceFiles) + 1
        Dim sDataArray(iMax) As String
        Dim iDataArrayLessPtr(iMax) As Integer
        Dim iDataArrayMorePtr(iMax) As Integer
        Dim iDataArrayCount As Integer
        Dim iMaxCol As Integer = Math.Max(iColN, iColM)

        ' Encoding.UTF8 makes StreamWriter start the file with a byte order mark.
        Using swTargetFile As New StreamWriter(sTargetFile, False, Encoding.UTF8)
            For iFile As Integer = 0 To UBound(sSourceFiles)
                If frmForm IsNot Nothing Then
                    frmForm.Text = "Extracting " & CStr(iFile + 1) & "/" & CStr(UBound(sSourceFiles) + 1) & " " & s_GetFileNameOfFile(sSourceFiles(iFile))
                    Application.DoEvents()
                End If
                Using srSourceFile As New StreamReader(sSourceFiles(iFile))
                    Dim sLine As String = srSourceFile.ReadLine
                    If bFirstLineIsHeader AndAlso sLine IsNot Nothing Then sLine = srSourceFile.ReadLine
                    While Not sLine Is Nothing
                        Dim sLineSplit() As String = sLine.Split(vbTab)
                        ' Rows with an empty column N value, or too few columns for either index,
                        ' are skipped.
                        If UBound(sLineSplit) >= iMaxCol AndAlso sLineSplit(iColN) <> "" Then
                            Dim iCountBefore As Integer = iDataArrayCount
                            Trie.i_GetTriePositionForString(sLineSplit(iColN), sDataArray, iDataArrayLessPtr, iDataArrayMorePtr, iDataArrayCount, False)
                            ' Only a value's first row writes output, so a later row with the same
                            ' column N value but a different column M value is ignored.
                            If iDataArrayCount > iCountBefore Then
                                If iColM = iColN Then
                                    swTargetFile.WriteLine(sLineSplit(iColN))
                                Else
                                    swTargetFile.WriteLine(sLineSplit(iColN) & vbTab & sLineSplit(iColM))
                                End If
                            End If
                        End If
                        sLine = srSourceFile.ReadLine
                    End While
                End Using
            Next
        End Using

    End Sub
End Module
