Imports System.IO

Module modDynamicVocabulary

    '//
    '// ================================================================================================================
    '// Dynamic vocabulary handler
    Public sgVocab() As String
    ''' <summary>
    ''' These arrays run in parallel with sgVocab: index i is the same word in each, index 0 is left
    ''' unused, and the top index is igVocalMaxTotalWords.
    ''' </summary>
    Public igVocabCount() As Integer
    ''' <summary>
    ''' Number of texts containing each word, read from or written to vocabulary_items.txt. It stays
    ''' Nothing until LoadVocabItemCountsIfNecessary fills it.
    ''' </summary>
    Public igVocabItemCount() As Integer
    Public igVocabInComparisonCorpusCount() As Integer
    Public igVocabInComparisonTotalTexts As Integer
    Public sgVocabInComparisionFile As String

    Private sgVocabSaveFileName As String

    ''' <summary>
    ''' Search-tree links for each word, saved to .left.dat and .right.dat.
    ''' </summary>
    Public igVocabArrayLessPtr() As Integer
    Public igVocabArrayMorePtr() As Integer
    Public igVocabTotalWords As Integer
    ''' <summary>
    ''' Upper bound of the vocabulary arrays, not the number of words in use. A non-zero value means
    ''' InitialiseVocabulary has run.
    ''' </summary>
    Private igVocalMaxTotalWords As Integer

    Public bgUseStopWords As Boolean
    Public bgNoTripleLetters As Boolean

    Const DEFAULT_INITIAL_VOCABULARY_SIZE As Integer = 100000

    Public Function s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(ByRef sWord As String) As String
        'Used for subset words which have gone through word hte word addition code, but will have had their start characters to at, hash at, replaced with h and a, to avoid messing up other aspects of he processing code.
        If sWord Is Nothing OrElse sWord.Length < 2 Then Return sWord
        Select Case sWord.Substring(0, 2)
            Case ("h#")
                Return sWord.Substring(1)
            Case ("a@")
                Return sWord.Substring(1)
            Case ("s$")
                Return sWord.Substring(1)
            Case Else
                Return sWord
        End Select
    End Function

    Public Sub InitialiseVocabulary(ByRef sFileNameAndPath As String, Optional ByRef iExpectedVocabularySize As Integer = 0, Optional ByRef bIgnoreExistingVocabulary As Boolean = False, Optional ByRef bIgnoreIfVocabularyAlreadyLoaded As Boolean = False)
        Dim i As Integer, sWordLast As String
        Dim iPosition As Integer

        ' A non-zero maximum marks a vocabulary as already set up.
        If igVocalMaxTotalWords > 0 And bIgnoreIfVocabularyAlreadyLoaded Then Exit Sub
        ' The message does not stop the load; execution continues with the empty name.
        If sFileNameAndPath = "" Then MsgBox("System error! A filename must be given in InitialiseVocabulary.")
        If iExpectedVocabularySize > 0 Then
            igVocalMaxTotalWords = iExpectedVocabularySize  'It is advantageous to start the vocab array with a huge array of strings to avoid redim preserve slowing down for very large files.
        Else
            igVocalMaxTotalWords = DEFAULT_INITIAL_VOCABULARY_SIZE
        End If
        igVocabTotalWords = 0
        If File.Exists(sFileNameAndPath & ".txt") And Not bIgnoreExistingVocabulary Then
            ' An existing file overrides the expected size: one slot per line plus one, as words
            ' are stored from index 1.
            igVocalMaxTotalWords = modBasicFileOperations.i_CountLinesInFile(sFileNameAndPath & ".txt", False) + 1
            System.Windows.Forms.Application.DoEvents()
            Try
                If igVocabTotalWords > 0 Then sWordLast = sgVocab(igVocabTotalWords)
                ' ReDim(n) gives indices 0 to n, so words 1 to n fit.
                ReDim sgVocab(igVocalMaxTotalWords), igVocabArrayLessPtr(igVocalMaxTotalWords), igVocabArrayMorePtr(igVocalMaxTotalWords), igVocabCount(igVocalMaxTotalWords)
            Catch ex As Exception
                MsgBox("Sorry, there are too many words in your dataset for this program to store, more than " & igVocalMaxTotalWords & ". The last word added was " & sWordLast & vbNewLine & "You might try again on a computer with more RAM, take a random sample of the texts for processing, or use more stringent filtering options." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "InitialiseVocabulary")
            End Try
            Dim srVocab As StreamReader = New StreamReader(sFileNameAndPath & ".txt")
            sWordLast = srVocab.ReadLine
            While Not sWordLast Is Nothing
                iPosition = InStr(sWordLast, vbTab)
                If iPosition > 0 Then
                    igVocabTotalWords = igVocabTotalWords + 1
                    sgVocab(igVocabTotalWords) = Left(sWordLast, iPosition - 1)
                    ' Val reads the leading number after the tab. A non-numeric count becomes 0.
                    igVocabCount(igVocabTotalWords) = Val(Mid(sWordLast, iPosition + 1))
                End If
                sWordLast = srVocab.ReadLine
            End While
            srVocab.Close()
            ' The binary files hold one Integer per word in the same order as the .txt lines, so
            ' word i's link is the i-th Integer. SaveVocabulary writes a tab on every line, which
            ' keeps the text and binary counts in step.
            FileSystem.FileOpen(1, sFileNameAndPath & ".left.dat", OpenMode.Binary)
            For i = 1 To igVocabTotalWords
                FileSystem.FileGet(1, igVocabArrayLessPtr(i))
            Next

            FileSystem.FileClose(1)
            FileSystem.FileOpen(1, sFileNameAndPath & ".right.dat", OpenMode.Binary)
            For i = 1 To igVocabTotalWords
                FileSystem.FileGet(1, igVocabArrayMorePtr(i))
            Next
            FileSystem.FileClose(1)
        Else
            ReDim sgVocab(igVocalMaxTotalWords), igVocabCount(igVocalMaxTotalWords), igVocabArrayLessPtr(igVocalMaxTotalWords), igVocabArrayMorePtr(igVocalMaxTotalWords)
        End If
        ' Stored without extension; SaveVocabulary appends .txt and .dat suffixes to it.
        sgVocabSaveFileName = sFileNameAndPath
    End Sub

    Public Function i_FindWordInVocabularyOrAddIt(ByRef sWord As String, ByRef iWordCount As Integer) As Integer
        'Returns Vocab pointer if it exists
        'If it is not currently in the vocabulary it adds it to the vocab and index

        On Error GoTo UtilError
        ' Once at most one spare slot remains, capacity doubles, e.g. from 100000 to 200000. ReDim
        ' Preserve keeps existing words and links. All four arrays must stay the same length
        ' because one index addresses a word in each.
        If igVocabTotalWords >= igVocalMaxTotalWords - 1 Then
            igVocalMaxTotalWords = igVocalMaxTotalWords * 2
            ReDim Preserve sgVocab(igVocalMaxTotalWords), igVocabArrayLessPtr(igVocalMaxTotalWords), igVocabArrayMorePtr(igVocalMaxTotalWords), igVocabCount(igVocalMaxTotalWords)
        End If
        i_FindWordInVocabularyOrAddIt = Trie.i_GetTriePositionForStringAndRecordCount(sWord, iWordCount, sgVocab, igVocabCount, igVocabArrayLessPtr, igVocabArrayMorePtr, igVocabTotalWords)
        Exit Function
UtilError:
        ' Any error here, including failure to grow, ends the whole application after the message.
        MsgBox("System error in i_FindWordInVocabularyOrAddIt! Probably not enough memory." & vbNewLine & "igVocabTotalWords:" & igVocabTotalWords & " igVocalMaxTotalWords:" & igVocalMaxTotalWords & vbNewLine & Err.Description)
        End
    End Function

    Public Sub SaveVocabulary()
        Dim i As Integer
        On Error GoTo UtilError

        ' Nothing is written until InitialiseVocabulary has set the file name.
        If sgVocabSaveFileName = "" Then MsgBox("Error! Vocabulary save file name not set!") : Exit Sub
        'Make a backup of the vocabulary
        If File.Exists(sgVocabSaveFileName & ".bak") Then File.Delete(sgVocabSaveFileName & ".bak")
        If File.Exists(sgVocabSaveFileName & ".left.dat.bak") Then File.Delete(sgVocabSaveFileName & ".left.dat.bak")
        If File.Exists(sgVocabSaveFileName & ".right.dat.bak") Then File.Delete(sgVocabSaveFileName & ".right.dat.bak")
        If File.Exists(sgVocabSaveFileName & ".txt") Then Rename(sgVocabSaveFileName & ".txt", sgVocabSaveFileName & ".bak")
        If File.Exists(sgVocabSaveFileName & ".left.dat") Then Rename(sgVocabSaveFileName & ".left.dat", sgVocabSaveFileName & ".left.dat.bak")
        If File.Exists(sgVocabSaveFileName & ".right.dat") Then Rename(sgVocabSaveFileName & ".right.dat", sgVocabSaveFileName & ".right.dat.bak")
        'Save the new vocabulary pointers
        Dim swVocab As StreamWriter = New StreamWriter(sgVocabSaveFileName & ".txt", False, System.Text.Encoding.UTF8)
        FileSystem.FileOpen(2, sgVocabSaveFileName & ".left.dat", OpenMode.Binary)
        FileSystem.FileOpen(3, sgVocabSaveFileName & ".right.dat", OpenMode.Binary)
        For i = 1 To igVocabTotalWords
            ' The tab separator and plain number are what InitialiseVocabulary splits on with
            ' InStr and Val.
            swVocab.WriteLine(sgVocab(i) & vbTab & Format$(igVocabCount(i), ""))
            FileSystem.FilePut(2, igVocabArrayLessPtr(i))
            FileSystem.FilePut(3, igVocabArrayMorePtr(i))
        Next
        swVocab.Close()
        FileSystem.FileClose(2)
        FileSystem.FileClose(3)
        Exit Sub
UtilError:
        MsgBox("Error saving vocabulary!" & vbNewLine & Err.Description)
        ' A failed step shows one message, closes the open files and abandons the save.
        If swVocab IsNot Nothing Then swVocab.Close()
        FileSystem.FileClose(2)
        FileSystem.FileClose(3)
        Exit Sub
    End Sub

    Public Sub CopyLastSavedVocabularyToNewLocation(ByRef sNewFileNameAndPath As String)
        Try
            FileSystem.FileCopy(sgVocabSaveFileName & ".txt", sNewFileNameAndPath)
        Catch ex As Exception
            MsgBox("System error trying to copy vocabulary to " & sNewFileNameAndPath & "." & vbNewLine & ex.Message)
        End Try
    End Sub

    '
    ' Handles text strings like Twitter corpora and (in the future) newspaper corpora, but not newsgroup corpora.
    Public Sub AddPlainTextWordListToVocabulary(ByRef sPlainTextWordList As String, ByRef iWordFrequencyToRecordInVocabulary As Integer)
        Dim iPositionWordStart As Integer = 1 'The text records are always started with a single strace so that a space can be observed at the start of the relevant array element
        Dim iPositionWordEndSpace As Integer
        Dim sNewWord As String


        ' Words are the lowercased runs between spaces. The text after the last space is added
        ' after the loop.
        If Left(sPlainTextWordList, 1) = " " Then iPositionWordStart = 2
        iPositionWordEndSpace = InStr(iPositionWordStart + 1, sPlainTextWordList, " ")
        While iPositionWordEndSpace > 0
            sNewWord = LCase(Mid$(sPlainTextWordList, iPositionWordStart, iPositionWordEndSpace - iPositionWordStart))
            i_FindWordInVocabularyOrAddIt(sNewWord, iWordFrequencyToRecordInVocabulary)
            iPositionWordStart = iPositionWordEndSpace + 1
            iPositionWordEndSpace = InStr(iPositionWordStart + 1, sPlainTextWordList, " ")
        End While
        'Add the last word
        If Len(sPlainTextWordList) >= iPositionWordStart Then
            sNewWord = LCase(Mid$(sPlainTextWordList, iPositionWordStart))
            i_FindWordInVocabularyOrAddIt(sNewWord, iWordFrequencyToRecordInVocabulary)
        End If
    End Sub

    ''' <summary>
    ''' Adds the words in sPlainTextWordList to the vocabulary and index, ignoring everything except words.
    ''' Words made invalid by punctuation are also removed. This preception may be questionable since , and . within numbers are not counted.
    ''' </summary>
    ''' <param name="sPlainTextWordList"></param>
    ''' <remarks>
    ''' Unlike in older versions of this code, words are not stemmed. This is just kept as an option in case the user wants to reverse this decision.
    ''' </remarks>
    Public Sub AddPlainTextWordListToVocabularyAndBuildIndex(ByRef sPlainTextWordList As String, ByRef iSourceID As Integer, ByRef iArraySourceID() As Integer, ByRef iArrayWordID() As Integer, ByRef iArrayItemCount As Integer, ByRef iArrayMaxItems As Integer, ByRef iWordFrequencyToRecordInVocabulary As Integer)
        'iWordFrequencyToRecordInVocabulary - the frequency with which to record words in sentences when counting their frequency within the Vocabulary
        'iArraySourceID() - the array of rssitem indexes in which words occur. Passed by reference so it's extension is automatically recorded in the parent procedure.
        'iArrayWordID() - array of word indexes for 2d array allowing all words to be looked up in
        'Build Index.
        'All index related activities are now copied to the modRSSItemsIndex module, but code remains here to allow fast invocation of simplified code when called from this code.
        Static bMayIncreaseArraySize As Boolean = True

        Dim iPositionWordStart As Integer
        Dim iPositionWordEndSpace As Integer
        Dim bGotArray As Boolean
        Dim iWordID As Integer
        Dim sNewWord As String

        ' bMayIncreaseArraySize is Static and is only ever set to False. Once the user declines
        ' growth, no later call in this run indexes anything.
        If Not bMayIncreaseArraySize Then Exit Sub 'The user chose to ignore all new words
        If sPlainTextWordList Is Nothing OrElse Len(sPlainTextWordList) = 0 Then Exit Sub 'Could just be first entry, which may well be a space
        ' A leading space is skipped, and a text that is only a space has nothing to index.
        If InStr(sPlainTextWordList, " ") = 1 Then
            If Len(sPlainTextWordList) = 1 Then Exit Sub
            iPositionWordStart = 2
        Else
            iPositionWordStart = 1 'The text records are always started with a single space so that a space can be observed at the start of the relevant array element
        End If

        ' Searching from one past the start means each word has at least one character before its
        ' end space.
        iPositionWordEndSpace = InStr(iPositionWordStart + 1, sPlainTextWordList, " ")

        While True

            'Find next word
            If iPositionWordEndSpace > 0 Then
                sNewWord = LCase(Mid(sPlainTextWordList, iPositionWordStart, iPositionWordEndSpace - iPositionWordStart))
            Else
                ' Substring is zero-based while Mid above is one-based, hence the -1.
                sNewWord = sPlainTextWordList.Substring(iPositionWordStart - 1).ToLower
            End If

            'Add word to index if it is validated for addition, i.e. it is genuinely lexical
            If modDynamicVocabulary.b_MakeWordValidToIndex(sNewWord) Then
                'Find/record word in (or to) vocabulary
                iWordID = modDynamicVocabulary.i_FindWordInVocabularyOrAddIt(sNewWord, iWordFrequencyToRecordInVocabulary)
                'Record word in index
                iArrayItemCount = iArrayItemCount + 1
                ' The count is raised before storing, so element 0 is never written. Entry k of
                ' the two parallel arrays records that word iWordID occurs in source iSourceID.
                If iArrayItemCount > iArrayMaxItems Then
                    bGotArray = False
                    Dim iOldMax As Integer = iArrayMaxItems
                    Try
                        ' If the doubling overflows Integer, the exception fires before the
                        ' assignment and iArrayMaxItems keeps its old value. If a ReDim fails, the
                        ' doubled value stays and the fallback below replaces it from iOldMax.
                        iArrayMaxItems = iArrayMaxItems * 2
                        ReDim Preserve iArraySourceID(iArrayMaxItems)
                        ReDim Preserve iArrayWordID(iArrayMaxItems)
                        bGotArray = True
                    Catch ex As Exception

                    End Try

                    If Not bGotArray Then
                        'Try something smaller
                        Dim iTryLimit As Integer = 2146435071
                        Try
                            ' When doubling would pass the limit, the arrays grow to the limit
                            ' itself. Otherwise they grow by half, e.g. 1,000,000 becomes
                            ' 1,500,000, with the Double product rounded back to Integer.
                            If iOldMax < iTryLimit AndAlso iTryLimit < iOldMax * 2 Then
                                iArrayMaxItems = iTryLimit
                            Else
                                iArrayMaxItems = iOldMax * 1.5
                            End If
                            ReDim Preserve iArraySourceID(iArrayMaxItems)
                            ReDim Preserve iArrayWordID(iArrayMaxItems)
                        Catch ex As Exception
                            If MsgBox("Sorry, Mozdeh is unable to store " & iArrayMaxItems & " words. The technical maximum is " & iTryLimit & vbNewLine & "Please try a smaller data set (can use Webometric Analyst to take a random sample of the imported text file)." & vbNewLine & "Would you like to continue but ignore all new words (likely to be rare words)?" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.YesNo, "AddPlainTextWordListToVocabularyAndBuildIndex: Continuing is experimental") = MsgBoxResult.Yes Then
                                ' Yes sets the Static flag that makes every later call return at
                                ' once. No ends the application.
                                bMayIncreaseArraySize = False
                                iArrayItemCount = iArrayItemCount - 1
                                iArrayMaxItems = iOldMax
                                Exit Sub
                            Else
                                End
                            End If
                        End Try
                    End If

                End If

                iArraySourceID(iArrayItemCount) = iSourceID
                iArrayWordID(iArrayItemCount) = iWordID
            End If

            ' The word after the last space has just been handled, so the loop ends.
            If iPositionWordEndSpace > 0 Then
                iPositionWordStart = iPositionWordEndSpace + 1
                iPositionWordEndSpace = InStr(iPositionWordStart + 1, sPlainTextWordList, " ")
            Else
                Exit While
            End If
        End While
    End Sub

    Public Sub RemovePlurals(ByRef sWord As String)
        'Remove plurals that are easy to identify!
        If sWord.IndexOf("#") >= 0 OrElse sWord.IndexOf("@") >= 0 Then Exit Sub 'Will not apply to @  or # word starts as used for counts of hashtags and users.
        If Right$(sWord, 1) = "s" Then
            'Hmm.. problem detecting possessives.
            If Len(sWord) > 2 Then
                If Right$(sWord, 2) <> "is" Then 'This is a valid ending in the English language
                    If Right$(sWord, 2) <> "us" Then  'This is a valid ending in the English language
                        If Right$(sWord, 2) <> "ss" Then 'This is a valid ending in the English language
                            If Right$(sWord, 2) <> "as" Then 'This is a valid ending in the English language
                                If Right$(sWord, 2) = "'s" Then
                                    sWord = Left$(sWord, Len(sWord) - 2)
                                Else
                                    sWord = Left$(sWord, Len(sWord) - 1)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub RemoveAllPlurals(ByRef sPhrase As String)
        Dim i As Integer
        Dim sWordList() As String, sTerm As String

        ' Only a space after the first character makes the phrase multi-word. Otherwise the whole
        ' phrase is treated as one word.
        If sPhrase.IndexOf(" ") > 0 Then
            sWordList = sPhrase.Split(" "c)
            sPhrase = ""
            For i = 0 To UBound(sWordList)
                sTerm = sWordList(i)
                ' Terms of two characters or fewer pass through untouched.
                If sTerm.Length > 2 Then
                    ' A closing quote is held back while the plural is removed, so "cats"" becomes
                    ' "cat"".
                    If sTerm.LastIndexOf("""") = sTerm.Length - 1 Then

                        sTerm = sTerm.Substring(0, sTerm.Length - 1)
                        RemovePlurals(sTerm)
                        sTerm = sTerm & """"
                    Else
                        RemovePlurals(sTerm)
                    End If
                End If
                sPhrase = sPhrase & " " & sTerm
            Next
            ' Removes the space put before the first term, plus any left at the ends by empty
            ' terms.
            sPhrase = sPhrase.Trim(" "c)
        Else
            RemovePlurals(sPhrase)
        End If
    End Sub

    ''' <summary>
    ''' Empties the word when any character appears three or more times in a row. "ahhh" and "zzz"
    ''' go, "aahh" stays, and words under three characters are kept.
    ''' </summary>
    Private Sub BanTripleLetterWords(ByRef sWord As String)
        'Bans triple letters, e.g. 'ahhh' and 'zzzzzz'
        'Now modified to ban triple or more letters!
        Dim i As Integer, j As Integer, l As Integer, sLetter As String

        l = Len(sWord)
        If l < 3 Then Exit Sub

        sLetter = Left$(sWord, 1)
        j = 1 'This counts number of repetions of this sletter so far
        For i = 2 To l
            If Mid$(sWord, i, 1) = sLetter Then
                j = j + 1
                If j > 2 Then
                    sWord = ""
                    Exit For
                End If
            Else
                j = 1
                sLetter = Mid$(sWord, i, 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The caller must pass the flag as False; this only ever sets it True.
    ''' </summary>
    Private Function b_WordContainsOnlyAllowedASCIICharacters(ByRef sWord As String, ByRef bWordContainsNonAphabeticChars As Boolean) As Boolean
        Dim i As Integer, sLetter As String
        For i = 1 To Len(sWord)
            sLetter = Mid(sWord, i, 1)
            ' Uppercase letters fall to Case Else and are accepted only with
            ' bgIndexWordsContainingNonUKASCIICharacters, so callers lowercase words before this
            ' check.
            Select Case sLetter
                Case "'", """", "&", ";", ":", ",", ".", "-", "(", ")", Chr(34) & ", " & Chr(34), "?", "!", "0" To "9"
                    bWordContainsNonAphabeticChars = True
                    'Removed apostrophe 4/Jan/2008
                    'Removed quotes as single columns suits such as Guardian Columns and othres where apostrophes ahve not been coded correctly.
                    'Remove comma followed by quote so that if author has two surnames expressed as e.g. Yu, "Ann" he is not counted as a different author.
                    'Removed ampersand as nearly always generates nonsense HTML remote ttile text.
                    'Remove semicolons as rougly half of these generate nonsense.
                    'Removed brackets as the program is likely to capture lots of short words that happen to be before or after a bracket
                    'Removed full stop and comma and hyphen as most words are taken to be the words between any two of these.
                    'Removed question mark and exclaimation mark and inverted versions to hopefully improve grammatical clarity.  2015.
                    'Removed colons and semicolons to further improve grammatical clarity.  2015.
                Case "a" To "z", "_" 'Allow lower case letters and underscores
                    'Accept
                Case "¡", "¿" 'Need to give an option here about spaces between the "¡"/¿ and the a word character.
                    bWordContainsNonAphabeticChars = True
                    If TextProcessing.bgIndexWordsContainingNonUKASCIICharacters Then
                        'Accept as letters
                    Else
                        Return False
                    End If
                ' # and @ are allowed only as the first character and only when
                ' bgIncludeAtAndHashAtWordStart is set.
                Case "#", "@"
                    If i > 1 Or Not TextProcessing.bgIncludeAtAndHashAtWordStart Then
                        Return False
                    Else
                        bWordContainsNonAphabeticChars = True
                    End If
                ' Any other character, such as a slash, rejects the word.
                Case Else
                    If Char.IsLetter(sLetter) Then
                        'Accept as lower case letters 
                        If TextProcessing.bgIndexWordsContainingNonUKASCIICharacters Then
                            'Accept as letters
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only ASCII digits are tested.
    ''' </summary>
    Private Function b_TextContainsDigit(ByRef sText As String) As Boolean
        If InStr(sText, "0") > 0 Then Return True
        If InStr(sText, "1") > 0 Then Return True
        If InStr(sText, "2") > 0 Then Return True
        If InStr(sText, "3") > 0 Then Return True
        If InStr(sText, "4") > 0 Then Return True
        If InStr(sText, "5") > 0 Then Return True
        If InStr(sText, "6") > 0 Then Return True
        If InStr(sText, "7") > 0 Then Return True
        If InStr(sText, "8") > 0 Then Return True
        If InStr(sText, "9") > 0 Then Return True
        Return False
    End Function

    Private Sub ReplaceEscapedCharacters(ByRef sWord As String)
        If InStr(sWord, "&") > 0 Then
            ' Both & and ; must be present for any entity to match. Words lacking either are left
            ' unchanged.
            If InStr(sWord, ";") > 0 Then 'Otherwise it could not possibly be replaced.
                ' &amp; is decoded first, so text written as &amp;quot; becomes &quot; and then an
                ' apostrophe on the next line.
                If InStr(sWord, "&amp;") > 0 Then sWord = Replace(sWord, "&amp;", "&")
                If InStr(sWord, "&quot;") > 0 Then sWord = Replace(sWord, "&quot;", "'")
                If InStr(sWord, "&rsquo;") > 0 Then sWord = Replace(sWord, "&rsquo;", "'")
                If InStr(sWord, "&rdquo;") > 0 Then sWord = Replace(sWord, "&rdquo;", "'")
                If InStr(sWord, "&apos;") > 0 Then sWord = Replace(sWord, "&apos;", "'")
                If InStr(sWord, "&#39;") > 0 Then sWord = Replace(sWord, "&#39;", "'")
                If InStr(sWord, "&#45;") > 0 Then sWord = Replace(sWord, "&#45;", "-")

                If InStr(sWord, "&#039;") > 0 Then sWord = Replace(sWord, "&#039;", "'")
                If InStr(sWord, "&#146;") > 0 Then sWord = Replace(sWord, "&#146;", "'")
                If InStr(sWord, "&#8211;") > 0 Then sWord = Replace(sWord, "&#8211;", "-")
                If InStr(sWord, "&#8212;") > 0 Then sWord = Replace(sWord, "&#8212;", "-")
                If InStr(sWord, "&#8217;") > 0 Then sWord = Replace(sWord, "&#8217;", "'")
                If InStr(sWord, "&#8220;") > 0 Then sWord = Replace(sWord, "&#8220;", """")
                If InStr(sWord, "&#8221;") > 0 Then sWord = Replace(sWord, "&#8221;", """")
                If InStr(sWord, "&#8230;") > 0 Then sWord = Replace(sWord, "&#8230;", "")

                ' From here the word is cut rather than decoded. Everything from the first &lt;,
                ' &nbsp;, &mdash; or &#160; onwards is dropped, then only the text after the last
                ' &gt; is kept, e.g. "a&gt;b" becomes "b".
                If InStr(sWord, "&lt;") > 0 Then sWord = Left$(sWord, InStr(sWord, "&lt;") - 1)
                If InStr(sWord, "&nbsp;") > 0 Then sWord = Left$(sWord, InStr(sWord, "&nbsp;") - 1)
                If InStr(sWord, "&mdash;") > 0 Then sWord = Left$(sWord, InStr(sWord, "&mdash;") - 1)
                If InStr(sWord, "&#160;") > 0 Then sWord = Left$(sWord, InStr(sWord, "&#160;") - 1)
                If InStr(sWord, "&gt;") > 0 Then sWord = Mid$(sWord, InStrRev(sWord, "&gt;") + 4)
            End If
        End If
    End Sub

    Private Sub RemovePunctuationFromRHS(ByRef sWord As String)
        ' Strips trailing punctuation repeatedly, e.g. "word?!." becomes "word", and a word of
        ' only punctuation becomes empty. Inverted marks are removed only from the left.
        While sWord <> ""
            Select Case Right(sWord, 1)
                Case ".", ",", ";", ":", "-", "'", """", "?", "!"
                    If sWord.Length = 1 Then
                        sWord = ""
                    Else
                        sWord = Left$(sWord, Len(sWord) - 1)
                    End If
                Case Else
                    Exit Sub
            End Select
        End While
    End Sub

    Private Sub RemovePunctuationFromLHS(ByRef sWord As String)
        While sWord <> ""
            Select Case Left$(sWord, 1)
                Case ".", ",", ";", ":", "-", "'", """", "?", "!", "¿", "¡"
                    If sWord.Length = 1 Then
                        sWord = ""
                    Else
                        sWord = sWord.Substring(1)
                    End If
                Case Else
                    Exit While
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Apostrophes, hyphens, colons and exclamation marks are not tested, so "don't" passes.
    ''' </summary>
    Private Function b_WordContainsPunctuation(ByRef sWord As String) As Boolean
        If InStr(sWord, ",") > 0 Then Return True
        If InStr(sWord, ".") > 0 Then Return True
        If InStr(sWord, ChrW(34)) > 0 Then Return True
        If InStr(sWord, ";") > 0 Then Return True
        If InStr(sWord, "?") > 0 Then Return True
        If InStr(sWord, "¿") > 0 Then Return True 'Inverted quesiton mark used in Spanish
        If InStr(sWord, "¡") > 0 Then Return True 'Inverted exclaimation used in Spanish
        If InStr(sWord, "|") > 0 Then Return True
        Return False
    End Function

    Private Sub TrimWordEdges(ByRef sWord As String)
        Dim i As Integer
        Dim s As String
        If sWord = "" Then Exit Sub
        '
        ' First trim up to 3 speech characters that may be at the start of a word.
        '   This loop trims words like ""blug" to "blug"  Having experimented with quotes boundary words, it appears these words are generally different words and should not be merged with the un-trimmed quoted words.  24 Jan 2009
        '   It can also hapen with apostrophe. Using an apostrophe boundary word can cause invalid words to be accepted in the index.
        '   It can occur with single quored item ie 'Martha
        '       by not including any of these in the left and right trim function, the unquoted version is always indexed as a separate distinct word from the quoted version.  28/11/09
        For i = 0 To 2
            ' At most three leading quotes, apostrophes or hyphens are removed; a fourth stays.
            s = Left$(sWord, 1)
            Select Case s
                Case """", "'", "-"
                    sWord = Mid$(sWord, 2)
                    If sWord = "" Then Exit Sub
                Case Else
                    Exit For
            End Select
        Next
        ' Trim from a closing bracket or double hyphen
        If InStr(sWord, ")") > 0 Then sWord = Left$(sWord, InStr(sWord, ")") - 1)
        ' Keeps only the text before the first ")" and the first "--", e.g. "abc)def" gives "abc".
        If InStr(sWord, "--") > 0 Then sWord = Left$(sWord, InStr(sWord, "--") - 1)
        ' Trim leading net of brackets
        If InStr(sWord, "(") > 0 Then
            If InStr(sWord, "linktocomments") > 0 Then
                'Exceptional case where whole word referred to, usually says linktocomments(x)
                sWord = ""
                Exit Sub
            End If
            '
            'Identified these problems and the resolutions
            '(slrevolution  ((((slrev/(360 = slrevolution
            '<a(hre  and (in links such as href=" href=& are removed
            '
            sWord = Mid$(sWord, InStrRev(sWord, "(") + 1)
        End If
        'Trim possible home pe if not removed in truncated part.
        If sWord = "" Then Exit Sub
        i = InStr(sWord, ":")
        If i > 0 Then
            If i = 1 Then
                sWord = ""
            Else
                sWord = Mid$(sWord, 1, i - 1)
            End If
        End If
    End Sub

    Public Function b_MakeWordValidToIndex(ByRef sWord As String) As Boolean
        'Checks word, add a or h sign (for hashtag) at start and removes various other stop words.
        'Returns false if word is dropped
        Dim iWordContainsNonAphabeticChars As Integer

        ' And evaluates both operands, so the character scan always runs and sets the flag even
        ' when the ASCII-only option is off. The Boolean written back into this Integer is -1 for
        ' True, which is why the test below is against 0.
        If TextProcessing.bgOnlyIndexWordsContainingASCIICharacters And Not b_WordContainsOnlyAllowedASCIICharacters(sWord, iWordContainsNonAphabeticChars) Then
            Return False
        End If
        ' Only words where the scan found a non-letter character get the cleaning below. Plain
        ' lowercase words go straight to stemming.
        If iWordContainsNonAphabeticChars <> 0 Then
            '
            ' Further processing of words that contain characters other than letters.
            '
            If TextProcessing.bgIgnoreWordsContainingURLs Then
                If InStr(sWord, "://") > 0 Then  'Not an ideal way of screening URLs. Consider further %23 to %27 ($&''), %2a (*), %2b (+), %28 (() %29 ()), %2f (/)
                    Return False
                End If
            End If
            If TextProcessing.bgIgnoreEscapedWords Then
                'This code carried out after the default processing since it only takes place if the option to exclude text with escape characters is selected.
                If InStr(sWord, "&") > 0 Then
                    Return False
                End If
                ' The h and a prefixes mark hashtags and user names;
                ' s_StripInitialAorHorSFromUsersAndHashtagsAndDollars removes them again.
                If InStr(sWord, "#") = 1 Then sWord = "h" & sWord
                If Left((sWord), 1) = "@" Then sWord = "a" & sWord
                If InStr(sWord, ";") > 0 Then
                    Return False
                End If
            Else
                If Left((sWord), 1) = "&" Then
                    Return False
                End If
                If Left(sWord, 1) = "#" Then
                    If TextProcessing.bgIncludeAtAndHashAtWordStart Then
                        sWord = "h" & sWord
                    Else
                        Return False
                    End If
                End If
                If Left(sWord, 1) = "@" Then
                    If TextProcessing.bgIncludeAtAndHashAtWordStart Then

                        sWord = "a" & sWord
                    Else
                        Return False
                    End If
                End If
                If Left(sWord, 1) = ";" Then  'Then word is drasticaly shortened.
                    Return False
                End If
                ReplaceEscapedCharacters(sWord)
            End If
            'Prvent readable numbers.
            If TextProcessing.bgIgnoreWordsContainingNumbers Then
                If b_TextContainsDigit(sWord) Then
                    Return False
                End If
            Else
                ' Even when digits are allowed, a word starting with a digit is rejected.
                If Left(sWord, 1) >= "0" AndAlso Left(sWord, 1) <= "9" Then
                    Return False
                End If
            End If

            ' This runs after prefixing, so a hashtag now starts with h and its # is not trimmed
            ' here.
            TrimWordEdges(sWord)
            If sWord = "" Then Return False
            If sWord = "" Then Return False
            '
            ' When we come to balance out punctuation at either end watch out for words enclosed in quotes, 
            '   some quote words may actually make little sense    e.g. I'm "low down" so ...
            '       or may get quoted in a sentence like this   (Gangan "low down" on ...)
            '   But quoted words, if same as single ose are treated as identical.
            '   But quoted words if paired stay together and are treated as a unit.
            'Remove the punctuation from the left hand side and the right  - punctuation preservation seems to make a mess of the word statistics.
            If TextProcessing.bgRemovePunctuationFromWords Then
                ' Right side first, then left. Any comma, period, double quote, semicolon,
                ' question mark or bar left inside then rejects the word, e.g. "e.g".
                RemovePunctuationFromRHS(sWord)
                If sWord = "" Then Return False
                RemovePunctuationFromLHS(sWord)
                If sWord = "" Then Return False
                If b_WordContainsPunctuation(sWord) Then Return False
            End If
        End If

        ' Stemming applies to every accepted word, including plain letter words that skipped the
        ' cleaning above.
        If TextProcessing.bgBasicStemmingNoPlurals Then RemovePlurals(sWord)
        If TextProcessing.bgPorterWordStemming Then modPorter.PorterAlgorithm(sWord)

        ' Any step above may empty the word, and an empty result is never indexed.
        If sWord = "" Then Return False

        Return True
    End Function

    ''' <summary>
    ''' removes substrings
    ''' </summary>
    ''' <param name="sText"></param>
    ''' <remarks></remarks>
    Public Sub RemoveEscapedCharactersFromText_unused(ByRef sText As String)
        'Removes substrings from web-derived content that start with & [alphanumeric character] and end with;
        'E.g. &ati; or &rqi; or &lgs
        'Needs to end with a ; for it to be recognised.

        Dim i, j As Integer
        Dim c As Integer
        Dim bIsEscapedCharcter As Boolean

        While i < sText.Length
            i = sText.IndexOf("&", i + 1)
            If i < 0 Then Exit Sub
            j = sText.IndexOf(";", i + 1)
            If j < 0 Then Exit Sub
            bIsEscapedCharcter = True
            For c = i To j - 1
                Select Case sText.Substring(c, 1)
                    Case "0" To "9", "a" To "z", "A" To "Z", "#"
                        'Okay
                    Case Else
                        bIsEscapedCharcter = False
                        Exit For
                End Select
            Next
            If bIsEscapedCharcter Then
                sText = sText.Substring(0, i - 1) & sText.Substring(j)
                i = i - 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' counts given words
    ''' </summary>
    ''' <param name="sText">The text for separate words in.</param>
    ''' <returns>Number of valid letter words.</returns>
    ''' <remarks></remarks>
    Public Function i_CountGenuineAsciiWordsInText(ByRef sText As String) As Integer
        'Nov 2008. Returns the total number of letter words with more than two characters.
        '
        'Valid two letter words 	 	 	 	 	 	 
        '  	ad 	ah 	am 	an 	as 	at 	be 	by 	do 	go 	he 	hi 	id 	if 	in 	is 	it 	me 	my 	no 
        '  	of 	oh 	ok 	on 	or 	ow 	ox 	pa 	pi 	so 	to 	up 	us 	we 	ye 	yo 	ya 	yd 	ex 	eh
        '
        'Invalid 2 letter words
        '	oi 	oo 	oy 	pt 	sf 	uh   xc xx
        '
        'Tricky words 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	 	
        '	ax 	lo
        '
        'Particals
        '   so, il, l 
        'Singular particular is pre fix or suffix. These should not be counted as words
        'o' 's 't
        'In source material
        '1st, 2nd, 3rd, 4th, .., 9th
        '2000. from: two 
        'thousand
        'th, nd, rd, st
        'One sentence counts as one word. All other forms of punctuation are ignored.
        'Valid ending to word flags sentence end or simple word end. Such word endings  flags
        '  :  ,  .  (  )  /  ;  &  Or a space.
        ' Alpha numbers are always valid unless they are a single [number]
        ' If a word contains any of the following chars other than at the start or end of the word, the word is invalid
        '    - _ [ ] " '
        'Words are simply latin alphabet words or unicode words that fit into the UTF-8 character set.
        'Acronyms such as h.i.v. and u.s.a. will count as one word containing two valid words and two single letters.
        'When an acronym ends in a full stop, like h.i.v., it can be detected as a word or sentence end, h.i.v looks
        '   to be too complicated to warrent special treatment though some patterns could easily be picked up.

        Dim i As Integer
        Dim iNumWords As Integer, iCharsInWord As Integer, iNonWordCharsInWord As Integer
        Dim bNumberAtStartOfWord As Boolean
        Dim sChar As String
        '
        ' Test for spaces and punctuation
        '
        If sText = "" Then Return 0
        For i = 0 To sText.Length - 1
            sChar = sText.Substring(i, 1)
            Select Case sChar
                ' A word is counted only when whitespace follows it, so the last word of a text
                ' with no trailing space or newline is never counted: "The cat sat" gives 2, "The
                ' cat sat " gives 3. A word is rejected if it holds a digit, slash, semicolon or
                ' ampersand, has fewer than three ASCII letters, or has more than one of . , : (
                ' ). So "end." counts and "a.b.c." does not.
                Case " ", vbCrLf, vbCr, vbLf
                    'End of word.
                    If bNumberAtStartOfWord Or iCharsInWord < 3 Or iNonWordCharsInWord > 1 Then
                        bNumberAtStartOfWord = False ' If we have found a word we have to exlude the word with the next number in it, even if the next number is a string of space+number*Number
                    Else
                        iNumWords += 1
                    End If
                    iCharsInWord = 0
                    iNonWordCharsInWord = 0
                Case ".", ",", ":", "(", ")" 'Sentence ending or snake case complicated word
                    iNonWordCharsInWord += 1
                Case "/", ";", "&", "0" To "9"
                    'Ampersand dropped and treated as a nuimerical dash / is now just a bad character set. In 100% html web pages these are automatically converted to a string of characters etc or ; for both basic and extended symbols.
                    'Flag numbers
                    bNumberAtStartOfWord = True 'New convention that all words containng a number are to be dropped.
                    'Numbers are generally harmless, but they affect statistical analysus programs that oveemphasise thes mathemtically. They also distor PCA in R.
                    'Numerical strings such as v8 v9 v10 would not be picked up accurately, 1 2 3 may be picked up as valid but are often to do with lost information about images.
                Case "a" To "z", "A" To "Z" 'Count letters
                    ' Only ASCII letters are counted. Other letters neither count towards the
                    ' three nor reject the word.
                    iCharsInWord += 1
            End Select
        Next
        Return iNumWords
    End Function

    Public Function s_StripTagsFromFeedItem(ByRef sItemHTML As String) As String

        Dim i As Integer
        Dim sTagName As String
        ' These Integer flags must hold only -1 or 0, because Not on an Integer is bitwise. Not -1
        ' is 0 and Not 0 is -1, but Not 1 is non-zero and would still count as True.
        Dim bLinkTagCountopen As Integer 'We do not wish to index Twitter links as legitimate words
        Dim bInsideTag As Integer
        Dim bUnwantedTag As Integer '-1 within tags such as pubdate, trackback, pingback, wfw and slash
        ' Starting at -1 drops leading whitespace instead of turning it into a space.
        Dim bPreviousCharacterWasSpace As Integer = -1
        Dim sOut As String

        If InStr(sItemHTML, "&gt;") > 0 AndAlso InStr(sItemHTML, "&lt;") > 0 Then 'some <author> xxxxxxx </author> items are pre encoded 28/06/07
            sItemHTML = Replace(sItemHTML, "&lt;", "<") 'convert the tags back to html text format <>
            sItemHTML = Replace(sItemHTML, "&gt;", ">")
        End If
        If InStr(sItemHTML, "<![CDATA[") > 0 AndAlso InStr(sItemHTML, "]]>") > 0 Then
            'Remove the CDATA markers
            sItemHTML = Replace(sItemHTML, "<![CDATA[", " ")
            sItemHTML = Replace(sItemHTML, "]]>", " ")
        End If
        For i = 1 To Len(sItemHTML)
            If Mid$(sItemHTML, i, 1) = "<" Then
                bInsideTag = -1
                sTagName = LCase(modSingleFeedAnalysis.s_RSSTagName(i, sItemHTML))
                Select Case sTagName
                    Case "link"
                        bLinkTagCountopen = -1
                    Case "/link"
                        bLinkTagCountopen = 0
                    Case Else
                        If InStr(sTagName, "pubdate") > 0 Or InStr(sTagName, "trackback") > 0 Or InStr(sTagName, "pingback") > 0 Or InStr(sTagName, "wfw") > 0 Or InStr(sTagName, "slash") > 0 Then  'slash + semi colon results in a bad word being included. Removed items are /- /^ /$
                            If Left(sTagName, 1) = "/" Then
                                bUnwantedTag = 0
                            Else
                                bUnwantedTag = -1
                            End If
                        End If
                End Select
            Else
                If Not bInsideTag Then
                    If Not bLinkTagCountopen And Not bUnwantedTag Then
                        'Copy the charcter to output
                        Select Case Mid$(sItemHTML, i, 1)
                            Case " ", vbTab, vbCr, vbLf
                                'Remove multiple spaces, otherwise the words -- will not show up on the correct startposition+1 for  later processing.
                                If Not bPreviousCharacterWasSpace Then
                                    sOut = sOut & " "
                                    bPreviousCharacterWasSpace = -1
                                End If
                            Case Else
                                sOut = sOut & Mid$(sItemHTML, i, 1)
                                bPreviousCharacterWasSpace = 0
                        End Select
                    End If
                Else
                    If Mid$(sItemHTML, i, 1) = ">" Then
                        bInsideTag = 0
                        If Not bPreviousCharacterWasSpace Then
                            sOut = sOut & " " 'Separate the text either side of a tag
                            bPreviousCharacterWasSpace = -1
                        End If
                    End If
                End If
            End If
        Next
        ' sOut is never initialised, so an item with no copied character returns Nothing, not an
        ' empty string.
        Return sOut
    End Function

    'Build a complex func(rawarraytoprocess, positionstart, startpostionend, maxarraylength) to return the string detailed between sor positions the given words. I need it to do the whole concatenation of text thing to tmph eaded coorect nsstringways along with the headline and supressing the headline on the front page of the results.
    Public Function s_ConvertArrayToStringUsingVocabulary(ByRef iWordID() As Integer, ByVal iFirstWord As Integer, ByRef iLastWord As Integer, Optional ByRef iMaxWords As Integer = 0, Optional ByRef iWordIDToHighlight As Integer = 0, Optional ByRef iWordIDToIgnore As Integer = 0) As String 'Converts the array into words, returning a string
        'Takes the array in word ID form and returns the lexical equivalent at the given position.

        Dim i As Integer, j As Integer
        Dim sOut As String

        ' Change first word ID to index of limiting word in knot.
        If iWordIDToHighlight > 0 Then  'Highlighting stuff is fine for this implementation of subset string, but will have to be removed to a preprocess loading function if I ever see myself rewriting everythin for an automatic latent semantic indexing system.
            'Change position of first word to reflect last occurence of highlighted word. These are displayed from halfway point in result display
            For i = iFirstWord To iLastWord
                ' With a highlight, output starts eight words before its first occurrence but
                ' never before iFirstWord. With first=100, a word at 120 starts output at 112; a
                ' word at 105 leaves it at 100. iFirstWord is ByVal, so the caller's value is
                ' unchanged.
                If iWordIDToHighlight = iWordID(i) Then
                    j = i - 8
                    If j > iFirstWord Then iFirstWord = j
                    Exit For
                End If
            Next i
        End If

        ' When the first word is the ignored ID it is skipped, and the output then begins with a
        ' space.
        If iWordIDToIgnore > 0 Then
            'remove ignor word
            If iLastWord >= iFirstWord AndAlso iWordID(iFirstWord) <> iWordIDToIgnore Then
                sOut = modDynamicVocabulary.sgVocab(iWordID(iFirstWord))
            End If
        Else
            If iLastWord >= iFirstWord Then
                sOut = modDynamicVocabulary.sgVocab(iWordID(iFirstWord))
            End If
        End If

        j = iLastWord
        ' The cap keeps positions iFirstWord to iFirstWord+iMaxWords, so up to iMaxWords+1 words.
        ' First=10, last=50 and max=20 give positions 10 to 30.
        If iMaxWords > 0 Then
            If iLastWord - iFirstWord > iMaxWords Then
                j = iMaxWords + iFirstWord
            End If
        End If

        If iWordIDToIgnore > 0 Then
            For i = iFirstWord + 1 To j
                If iWordID(i) <> iWordIDToIgnore Then
                    sOut = sOut & " " & modDynamicVocabulary.sgVocab(iWordID(i))
                End If
            Next i
        Else
            For i = iFirstWord + 1 To j
                sOut = sOut & " " & modDynamicVocabulary.sgVocab(iWordID(i))
            Next i
        End If
        Return sOut
    End Function

    Sub CommonWords250(ByRef sCommonWords() As String)

        Dim sTop250 As String = "the	name	of	very	to	through	and	just	a	form	in	sentence	is	great	it	think	you	say	that	help	he	low	was	line	for	differ	on	turn	are	cause	with	much	as	mean	i	before	his	move	they	right	be	boy	at	one	too	have	same	this	tell	from	does	or	set	had	three	by	want	hot	air	word	well	but	also	what	play	some	small	we	end	can	put	out	home	other	read	were	hand	all	port	there	large	when	spell	up	add	use	even	your	land	how	here	said	must	an	big	each	high	she	such	which	follow	do	act	their	why	time	ask	if	men	will	change	way	went	about	many	kind	then	off	them	need	write	house	would	picture	like	try	so	us	these	again	her	animal	long	point	make	mother	thing	world	see	near	him	build	two	self	has	earth	look	father	more	head	day	stand	could	own	go	page	come	should	did	country	number	found	sound	answer	no	school	most	grow	people	study	my	still	over	learn	know	than	food	call	sun	first	four	who	between	may	state	down	keep	side	eye	been	never	now	last	find	let	any	thought	new	city	work	tree	part	cross	take	farm	get	hard	place	start	made	might	live	story	where	saw	after	far	back	sea	little	draw	only	left	round	late	man	run	year	don't	came	while	show	press	every	close	good	night	me	real	give	life	our	few	under	north"

        ' Split gives a zero-based array with one entry per tab-separated word, in the listed
        ' order.
        sCommonWords = Split(sTop250, vbTab)
    End Sub

    ''' <summary>
    ''' Counts are computed only when the array is Nothing and vocabulary_items.txt cannot be
    ''' loaded. The result is saved, so later runs load it instead. frmForm must not be Nothing
    ''' here.
    ''' </summary>
    Public Sub LoadVocabItemCountsIfNecessary(ByRef frmForm As Form)
        'Loads cound of lowercase letter words which are within the given days range for
        If igVocabItemCount Is Nothing AndAlso Not b_LoadVocabWithItemCountsFromFile() Then
            frmForm.Text = "Please wait - Calculating item counts for the entire project for the first time"
            System.Windows.Forms.Application.DoEvents()
            ' Subproject item IDs are loaded first so the counts cover only the selected
            ' subproject.
            If bgSubProjectSelected Then 'Load subproject item ids is neccessary to make sure that the vocabulary items index is works for the subproject.
                Dim sSubprojectMustBeEmpty As String = ""
                modSubProject.LoadSelectedSubprojectItemIDsFromFile(sSubprojectMustBeEmpty)
            End If
            'Most of the work needs to be done when the program is first run after installation of an new version that includes this functionality, no matter how hacky.
            'Run twice on monthly data Total Time of Day GPS All TDA TCL TML TNC TBB TCO TFR TIN TMA TMR TPH TSG TAP TAH TAT TAU TAW
            'Run 541.5945212 seconds on total data
            'Run 143.9499924 seconds on monthly data
            'Run 240.7036684 seconds on week of data
            'Very disappointing compared with what I hoped.
            CreateVocabItemCountsForCurrentSubproject(igVocabItemCount)
            SaveVocabWithItemCountsToFile()
        End If
    End Sub
    Public Sub LoadVocabItemCountsIfNecessary(ByRef frmForm As frmSearch, bIncludeProgressBar As Boolean)
        'Loads cound of lowercase letter words which are within the given days range for
        If igVocabItemCount Is Nothing AndAlso Not b_LoadVocabWithItemCountsFromFile() Then
            If bIncludeProgressBar Then frmForm.ProgressBarStart(100)
            If frmForm IsNot Nothing Then
                frmForm.Text = "Please wait - Calculating item counts for the entire project for the first time"
                System.Windows.Forms.Application.DoEvents()
            End If
            If bgSubProjectSelected Then 'Load subproject item ids is neccessary to make sure that the vocabulary items index is works for the subproject.
                Dim sSubprojectMustBeEmpty As String = ""
                modSubProject.LoadSelectedSubprojectItemIDsFromFile(sSubprojectMustBeEmpty)
            End If
            'Most of the work needs to be done when the program is first run after installation of an new version that includes this functionality, no matter how hacky.
            'Run twice on monthly data Total Time of Day GPS All TDA TCL TML TNC TBB TCO TFR TIN TMA TMR TPH TSG TAP TAH TAT TAU TAW
            'Run 541.5945212 seconds on total data
            'Run 143.9499924 seconds on monthly data
            'Run 240.7036684 seconds on week of data
            'Very disappointing compared with what I hoped.
            If bIncludeProgressBar Then frmForm.ProgressBarContinue(10)
            CreateVocabItemCountsForCurrentSubproject(igVocabItemCount)
            ' Progress is set to 10 before counting and 90 after, as counting is the long step.
            If bIncludeProgressBar Then frmForm.ProgressBarContinue(90)
            SaveVocabWithItemCountsToFile()
            If bIncludeProgressBar Then frmForm.ProgressBarStop()
        End If
    End Sub

    Public Function b_LoadVocabWithItemCountsFromFile() As Boolean
        'Loading lasts 5.7 seconds for 58MB file on laptop, compared with 60.1 hours for online totalling of wordcounts or 134.6 minutes for all files cached.
        'Conclude that it is probably advisable to cache the ability to do this count as this significantly reduces starup time.
        Dim sVocabLine As String, lineParts() As String, i As Integer

        If Not File.Exists(sgRSSDataFolder & sgActiveProject & "vocabulary_items.txt") Then
            Return False
        Else
            'Redim and load. Redim here because it would not be good to entirely empty arrays when they are just not relevant for a particular analysis.
            Dim srVocabItems As StreamReader = New StreamReader(sgRSSDataFolder & sgActiveProject & "vocabulary_items.txt")
            ' Sized one past igVocabTotalWords, so the file must not hold more data lines than
            ' that.
            If igVocabItemCount Is Nothing OrElse UBound(igVocabItemCount) < igVocabTotalWords Then ReDim igVocabItemCount(igVocabTotalWords + 1)
            If igVocabCount Is Nothing Then MsgBox("Technical error, igVocabcount is Nothing. Project may crash", , "b_LoadVocabWithItemCountsFromFile")
            sVocabLine = srVocabItems.ReadLine
            While Not sVocabLine Is Nothing
                If sVocabLine <> "" Then

                    lineParts = sVocabLine.Split(vbTab)
                    ' Lines need at least three tab fields, and the third is the item count. Only
                    ' such lines advance i, so the k-th one belongs to word k. The word text in
                    ' the first field is not compared with sgVocab.
                    If UBound(lineParts) >= 2 Then
                        i = i + 1
                        igVocabItemCount(i) = Val(lineParts(2))
                        ' A word cannot occur in more texts than its total occurrences, so a
                        ' larger value means the file does not match this vocabulary.
                        If igVocabItemCount(i) > igVocabCount(i) Then
                            If MsgBox("Error loading " & sgRSSDataFolder & sgActiveProject & "vocabulary_items.txt" & vbNewLine & _
                                     "More items matching word than word! At line: " & sVocabLine & vbNewLine & _
                                     "For vocab term " & i & " which is " & sgVocab(i) & vbNewLine & _
                                      "And has recorded word frequency " & igVocabCount(i) & vbNewLine & vbNewLine & _
                                      "Give up and quit?", MsgBoxStyle.YesNo, "May need to delete vocabulary_items.txt and restart") = MsgBoxResult.Yes Then
                                End
                            End If
                        End If
                    End If
                End If
                sVocabLine = srVocabItems.ReadLine
            End While
            srVocabItems.Close()
            Return True
        End If
    End Function

    ''' <summary>
    ''' From scratch takes 4 seconds for small corpus. 1.6 seconds at 10K article limit.
    ''' </summary>
    ''' <param name="iVocabItemCount"></param>
    ''' <remarks></remarks>
    Public Sub CreateVocabItemCountsForCurrentSubproject(ByRef iVocabItemCount() As Integer)
        'Note inelegant hard coding given the circumstances.
        Dim i, iWordID As Integer

        ' Starting capacity of the source-ID buffer handed to the lookup.
        Dim iMaxPairs As Integer = 10000
        'Since this subroutine could run for a long time, perhaps even days, on a very large dataset, it must be well hacked for speed.
        'Hack 1. Only record the item count where the project hol;ds more than one intance of the item identified by the given word.  Currently it just ignores them, though some imprecision may remain.
        'Hack 2. Do not consider the word if iVocabCount(i) < 2
        If igVocabItemCount Is Nothing OrElse UBound(igVocabItemCount) < igVocabTotalWords Then ReDim igVocabItemCount(igVocabTotalWords + 1)
        Dim iArrayOfWordsSourceID(iMaxPairs) As Integer

        For iWordID = 1 To igVocabTotalWords
            ' In the whole project, a word seen fewer than twice is in at most that many texts, so
            ' its total is copied without a lookup. A subproject always needs the lookup.
            If Not bgSubProjectSelected And igVocabCount(iWordID) < 2 Then
                iVocabItemCount(iWordID) = igVocabCount(iWordID)
            Else
                ' i is reset for each word, and the stored count is what i holds after the lookup
                ' and pruning.
                i = 0
                GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iWordID, iArrayOfWordsSourceID, i, iMaxPairs, 0)
                PruneZeroElementsOutOfArray(iArrayOfWordsSourceID, i, False)
                iVocabItemCount(iWordID) = i
            End If
        Next
    End Sub

    Public Sub SaveVocabWithItemCountsToFile()
        Dim i As Integer
        Dim swVocabItems As StreamWriter = New StreamWriter(sgRSSDataFolder & sgActiveProject & "vocabulary_items.txt", False, System.Text.Encoding.UTF8)
        For i = 1 To igVocabTotalWords
            ' Three tab fields (word, total count, item count): the layout
            ' b_LoadVocabWithItemCountsFromFile reads.
            swVocabItems.WriteLine(sgVocab(i) & vbTab & igVocabCount(i) & vbTab & igVocabItemCount(i))
        Next
        swVocabItems.Close()
    End Sub

    Public Sub SaveVocabItemCountsForSubproject(ByRef iVocabItemCount() As Integer, ByRef sVocabFileName As String) 'Saving in plain text as subproject may be stored on a readonly web stie.
        Dim i As Integer
        ' An existing file is kept and never overwritten.
        If File.Exists(sVocabFileName) Then  'no point repeting a search when we already know the result.
            Exit Sub
        End If
        Dim swVocabItems As StreamWriter = New StreamWriter(sVocabFileName, False, System.Text.Encoding.UTF8)
        For i = 1 To igVocabTotalWords
            ' The empty middle field keeps the item count in the third field, where the loader
            ' reads it.
            swVocabItems.WriteLine(sgVocab(i) & vbTab & vbTab & iVocabItemCount(i))
        Next
        swVocabItems.Close()
    End Sub

End Module
