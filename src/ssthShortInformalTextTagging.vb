''' <summary>
''' Turns short informal comments into inline-tagged text, then uses that text for feature
''' extraction and sentiment scoring. The two parse functions scan a comment one character at a
''' time. Letter runs go to s_MakeWordTag, punctuation runs go to s_PunctuationTag and table
''' emoticons go to s_ExtractEmoticon, which together produce &lt;w&gt;, &lt;p&gt;, &lt;e&gt; and
''' &lt;br&gt; markup with equiv and em attributes. TagAllCommentsInFile loads the dictionary, slang
''' and emoticon tables, tags one column of a tab-separated file, and can keep the raw text, tags
''' and gold scores in the module's loaded arrays. The tagged text is read back either to grow the
''' shared word, bigram and trigram tables and print ARFF rows, or to run
''' ssthEmotionDetectionTagged.DetectEmotionInText and accumulate accuracy totals; TranslateComment
''' and the Get...FromTaggedText helpers undo the markup.
''' </summary>
Module ssthShortInformalTextTagging
    Public bgInitialised As Boolean = False
    ''' <summary>
    ''' Capacity passed by reference to ReadLookupTableInFile for the slang table. That routine sets
    ''' it to 5000 when it is below 2 and doubles it whenever rows exceed it, so after loading it is
    ''' at least the row count.
    ''' </summary>
    Public igMySpaceWordMax As Integer
    Public igCorrectWordMax As Integer
    ''' <summary>
    ''' Initial capacity of the five bigram arrays. When igBigramTotal reaches it,
    ''' AddToVocabularyAndBigramListAllWordsInTaggedComments doubles it and enlarges all five arrays
    ''' with Preserve before adding the next bigram.
    ''' </summary>
    Public igBigramMax As Integer = 10000
    ''' <summary>
    ''' Same role for the six trigram arrays, which
    ''' AddToVocabularyAndTrigramListAllWordsInTaggedComments doubles together.
    ''' </summary>
    Public igTrigramMax As Integer = 10000

    ''' <summary>
    ''' Slang table filled by ReadLookupTableInFile. Column one of each row goes here and column two
    ''' goes into sgMySpaceStandardWord at the same 1-based index, for entries 1 to
    ''' igMySpaceWordCount. ReplaceWithEquivalentMySpaceWord finds a word here and returns its
    ''' partner.
    ''' </summary>
    Public sgMySpaceWord() As String
    Public sgMySpaceStandardWord() As String
    Public igMySpaceWordCount As Integer
    ''' <summary>
    ''' Dictionary of accepted spellings, searched over entries 1 to igCorrectWordCount by
    ''' CorrectSpellingInWord. It is filled by ssthEmotionDetectionTagged.LoadCorrectSpellingWords
    ''' from the file chosen in InitialiseDictionary.
    ''' </summary>
    Public sgCorrectWord() As String
    Public igCorrectWordCount As Integer
    ''' <summary>
    ''' Parallel bigram arrays indexed by the position that
    ''' Trie.i_GetTriePositionForTwoIntegerArraysAndRecordCount returns: the two word ids, the
    ''' occurrence count and the two link arrays the trie uses. They are always resized together,
    ''' and igBigramTotal is the number of positions in use.
    ''' </summary>
    Public igBigramFirst() As Integer
    Public igBigramSecond() As Integer
    Public igBigramCount() As Integer
    Public igBigramLessPointer() As Integer
    Public igBigramMorePointer() As Integer
    Public igBigramTotal As Integer
    ''' <summary>
    ''' Trigram counterpart of the bigram arrays, indexed by the position from
    ''' Trie.i_GetTriePositionForThreeIntegerArraysAndRecordCount, with igTrigramTotal positions in
    ''' use.
    ''' </summary>
    Public igTrigram1() As Integer
    Public igTrigram2() As Integer
    Public igTrigram3() As Integer
    Public igTrigramCount() As Integer
    Public igTrigramLessPointer() As Integer
    Public igTrigramMorePointer() As Integer
    Public igTrigramTotal As Integer

    'loaded text comments and their scores
    Public sgLoadedTextFilesRaw() As String
    ''' <summary>
    ''' Filled by TagAllCommentsInFile when bLoadData is True. Slot i of the raw, tagged, positive
    ''' and negative arrays all describe the same data row; rows are numbered from 1 and slot 0 is
    ''' unused.
    ''' </summary>
    Public sgLoadedTextFilesTagged() As String
    Public igLoadedTextFilesPos() As Integer
    Public igLoadedTextFilesNeg() As Integer
    ''' <summary>
    ''' Number of rows held in the loaded arrays. Any value above 0 makes
    ''' TranslateOrCategoriseAllCommentsInFileOrLoadedData score these rows instead of reading a
    ''' file.
    ''' </summary>
    Public igLoadedTextFilesCount As Integer

    'normalise ordinary punctuation, don't include non-standard punctuation
    'only use English words
    'support < > tags
    Public Function s_ParseAndTagComment_EnglishOnly(ByRef sComment As String) As String
        'create sentences annotated with words
        Dim sTaggedSentence As String = ""

        ' Tokenises a comment with a small state machine whose four values only label what kind of
        ' run is pending. Letters a-z and A-Z and the apostrophe extend a word; a space, a '<' or
        ' one of the listed punctuation marks ends it. When the kind of character changes, the
        ' text from iStartPos up to the current position is flushed: word runs go through
        ' s_MakeWordTag, punctuation runs through s_PunctuationTag, and space runs are copied
        ' unchanged.
        Const iNotInWord As Integer = 3
        Const iInWord As Integer = 1
        Const iInPunct As Integer = 2
        Const iInTag As Integer = 4

        Dim iCurrentLength As Integer = sComment.Length
        Dim iCurrentPos As Integer = 0
        ' iState starts at 0, which matches no Case, so the first character only sets a state. An
        ' empty comment skips both the loop and the final Select and returns an empty string.
        Dim iState As Integer
        Dim iStartPos As Integer = 0
        Dim sEmo As String
        Dim sEmoEmphasis As String
        Dim sCurrentChar As String
        Dim bIsWordChar As Boolean

        ' Example, assuming spelling correction is off, emoticons are on, "!!" is not in the
        ' emoticon table and ":)" is with strength 1. For "Hi!! :)", the first '!' flushes
        ' <w>Hi</w>, the space flushes <p equiv="!" em="!">!!</p><br>, the ':' flushes the raw
        ' space, and then <e em="+">:)</e> is written. The scan ends in the emoticon state, so the
        ' final Select adds nothing.
        Do While iCurrentPos < iCurrentLength
            sCurrentChar = sComment.Substring(iCurrentPos, 1)
            ' Only ASCII letters count here. Other letters fall to the final Else, which also
            ' moves to the word state but does not flush a pending punctuation run.
            bIsWordChar = (sCurrentChar >= "a" _
           AndAlso sCurrentChar <= "z") OrElse (sCurrentChar >= "A" _
            AndAlso sCurrentChar <= "Z") OrElse sCurrentChar = "'"
            If bIsWordChar Then
                Select Case iState
                    Case iInWord
                    Case iInPunct
                        ' Punctuation followed directly by a letter, as in "no!way", is closed off
                        ' here, so the punctuation and the next word become separate tags.
                        sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iNotInWord
                        ' Pending spaces, together with any "<br>" skipped earlier, are copied
                        ' verbatim with no tag.
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                    Case iInTag
                        ' After an emoticon, iStartPos holds a placeholder. The word therefore
                        ' starts fresh here with nothing flushed, because the emoticon text has
                        ' already been written.
                        iStartPos = iCurrentPos
                End Select
                iState = iInWord
            ElseIf sCurrentChar = " " Then
                ' A space closes a word or punctuation run. Consecutive spaces stay in the
                ' not-in-word state and are copied together later.
                Select Case iState
                    Case iInWord
                        sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iInPunct
                        sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos)) 'treat apostrophe on its own as punctuation, not as part of word
                        iStartPos = iCurrentPos
                    Case iNotInWord
                    Case iInTag
                        iStartPos = iCurrentPos
                End Select
                iState = iNotInWord
            ElseIf sCurrentChar = "<" Then
                ' A '<' ends a word or whitespace run. A pending punctuation run stays open,
                ' because it may be closed by "<br>" below or may absorb a lone '<'.
                Select Case iState
                    Case iInWord
                        sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iInPunct
                    Case iNotInWord
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                    Case iInTag
                        iStartPos = iCurrentPos
                End Select
                'start of possible tag, look for next >
                If iCurrentPos + 3 < iCurrentLength AndAlso sComment.Substring(iCurrentPos, 4).ToLower = "<br>" Then
                    ' A punctuation run directly before "<br>" is closed here, and iStartPos moves
                    ' to the '<' so the break itself is copied raw along with the whitespace that
                    ' follows.
                    If iState = iInPunct Then
                        sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos)) 'treat apostrophe on its own as punctuation, not as part of word
                        iStartPos = iCurrentPos
                    End If
                    'skip to end of tag
                    iCurrentPos = iCurrentPos + 3
                    ' Adding 3 here and 1 at the loop end moves past all four characters of
                    ' "<br>", which is matched in any letter case. The not-in-word state makes the
                    ' next flush copy it unchanged.
                    iState = iNotInWord
                Else
                    ' A '<' that does not start "<br>" is treated as punctuation and joins any run
                    ' already pending.
                    iState = iInPunct
                End If
            ElseIf sCurrentChar = ">" OrElse sCurrentChar = "(" OrElse sCurrentChar = ")" _
        OrElse sCurrentChar = """" OrElse sCurrentChar = "," OrElse sCurrentChar = ":" _
        OrElse sCurrentChar = ";" OrElse sCurrentChar = "." OrElse sCurrentChar = "?" _
        OrElse sCurrentChar = "!" OrElse sCurrentChar = "~" OrElse sCurrentChar = "-" _
        OrElse sCurrentChar = "*" Then
                ' Listed punctuation closes a word or whitespace run but extends a punctuation run
                ' that is already open, so "?!" becomes one <p> tag.
                Select Case iState
                    Case iInWord
                        sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iInPunct
                    Case iNotInWord
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                    Case iInTag
                        iStartPos = iCurrentPos
                End Select
                ' Each punctuation character is also tried as the start of an emoticon that
                ' reaches to the next space or "<br>". On a match, the emoticon replaces the
                ' punctuation handling, and its em attribute gets "+", "-" or "" from the table
                ' strength.
                sEmo = s_ExtractEmoticon(sComment, iCurrentPos, sEmoEmphasis)
                If sEmo <> "" Then
                    sTaggedSentence = sTaggedSentence & "<e em=""" & sEmoEmphasis & """>" & sEmo & "</e>"
                    ' Moves to the emoticon's last character so that the loop-end increment lands
                    ' just after it. For ":-)" found at position 6 this gives 8, then 9.
                    iCurrentPos = iCurrentPos + sEmo.Length - 1
                    ' The placeholder start is replaced by the current position when a letter,
                    ' space, '<' or listed punctuation follows, and the final Select emits nothing
                    ' for this state.
                    iStartPos = 10000
                    iState = iInTag
                Else
                    iState = iInPunct
                End If
            Else
                ' Digits and other symbols continue a word run. Coming from whitespace, the spaces
                ' are flushed first so the token starts here.
                Select Case iState
                    Case iInWord
                    Case iInPunct
                    Case iNotInWord
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                End Select
                iState = iInWord
            End If
            iCurrentPos += 1
        Loop
        ' Flushes whatever run is still pending when the comment ends, using the same routine its
        ' state would have used mid-text.
        Select Case iState
            Case iInWord
                sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos))
            Case iInPunct
                sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos))
            Case iNotInWord
                sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos)
        End Select
        s_ParseAndTagComment_EnglishOnly = sTaggedSentence
    End Function

    ''' <summary>
    ''' Same scanner as s_ParseAndTagComment_EnglishOnly, and the one TagAllCommentsInFile uses. The
    ''' difference is that Char.IsLetter accepts letters from any script as word characters, so
    ''' accented or non-Latin words become &lt;w&gt; tags and close a pending punctuation run.
    ''' </summary>
    Public Function s_ParseAndTagComment(ByRef sComment As String) As String
        'create sentences annotated with words
        Dim sTaggedSentence As String = ""

        Const iNotInWord As Integer = 3
        Const iInWord As Integer = 1
        Const iInPunct As Integer = 2
        Const iInTag As Integer = 4

        Dim iCurrentLength As Integer = sComment.Length
        Dim iCurrentPos As Integer = 0
        Dim iState As Integer
        Dim iStartPos As Integer = 0
        Dim sEmo As String
        Dim sEmoEmphasis As String

        Do While iCurrentPos < iCurrentLength
            If Char.IsLetter(sComment(iCurrentPos)) OrElse sComment(iCurrentPos) = "'" Then
                Select Case iState
                    Case iInWord
                    Case iInPunct
                        sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iNotInWord
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                    Case iInTag
                        iStartPos = iCurrentPos
                End Select
                iState = iInWord
            ElseIf sComment(iCurrentPos) = " " Then
                Select Case iState
                    Case iInWord
                        sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iInPunct
                        sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos)) 'treat apostrophe on its own as punctuation, not as part of word
                        iStartPos = iCurrentPos
                    Case iNotInWord
                    Case iInTag
                        iStartPos = iCurrentPos
                End Select
                iState = iNotInWord
            ElseIf sComment(iCurrentPos) = "<" Then
                Select Case iState
                    Case iInWord
                        sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iInPunct
                    Case iNotInWord
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                    Case iInTag
                        iStartPos = iCurrentPos
                End Select
                'start of possible tag, look for next >
                If iCurrentPos + 3 < iCurrentLength AndAlso sComment.Substring(iCurrentPos, 4).ToLower = "<br>" Then
                    If iState = iInPunct Then
                        sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos)) 'treat apostrophe on its own as punctuation, not as part of word
                        iStartPos = iCurrentPos
                    End If
                    'skip to end of tag
                    iCurrentPos = iCurrentPos + 3
                    iState = iNotInWord
                Else
                    iState = iInPunct
                End If
            ElseIf ">()"",:;.?!~-*".IndexOf(sComment(iCurrentPos)) >= 0 Then
                ' The IndexOf test against the string literal covers the same characters as the
                ' long OrElse chain in the English-only version; the doubled quote inside the
                ' literal is one '"' character.
                Select Case iState
                    Case iInWord
                        sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos, iCurrentPos - iStartPos))
                        iStartPos = iCurrentPos
                    Case iInPunct
                    Case iNotInWord
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                    Case iInTag
                        iStartPos = iCurrentPos
                End Select
                sEmo = s_ExtractEmoticon(sComment, iCurrentPos, sEmoEmphasis)
                If sEmo <> "" Then
                    sTaggedSentence = sTaggedSentence & "<e em=""" & sEmoEmphasis & """>" & sEmo & "</e>"
                    iCurrentPos = iCurrentPos + sEmo.Length - 1
                    iStartPos = 10000
                    iState = iInTag
                Else
                    iState = iInPunct
                End If
            Else
                Select Case iState
                    Case iInWord
                    Case iInPunct
                    Case iNotInWord
                        sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos, iCurrentPos - iStartPos)
                        iStartPos = iCurrentPos
                End Select
                iState = iInWord
            End If
            iCurrentPos += 1
        Loop
        Select Case iState
            Case iInWord
                sTaggedSentence = sTaggedSentence & s_MakeWordTag(sComment.Substring(iStartPos))
            Case iInPunct
                sTaggedSentence = sTaggedSentence & s_PunctuationTag(sComment.Substring(iStartPos))
            Case iNotInWord
                sTaggedSentence = sTaggedSentence & sComment.Substring(iStartPos)
        End Select
        s_ParseAndTagComment = sTaggedSentence
    End Function

    'sEmphasis returns "+","-","" for positive, negative or neutral emoticon
    Public Function s_ExtractEmoticon(ByRef sText As String, ByVal iStartPos As Integer, Optional ByRef sEmphasis As String = "") As String
        ' Returns the emoticon that starts at iStartPos, or an empty string. The candidate runs
        ' from iStartPos to the next space or "<br>", whichever comes first, or to the end of the
        ' text, and must be at least two characters long. It is accepted only if found in
        ' ssthEmotionDetectionTagged.sgEmoticon, entries 1 to igEmoticonCount, and sEmphasis is
        ' then set from igEmoticonStrength.
        Dim iFoundpos As Integer
        Dim iLen As Integer = sText.Length - iStartPos
        Dim iCurrentPos As Integer = iStartPos
        Dim sEmo As String
        Dim iQuotePos As Integer

        ' With emoticons turned off, every punctuation character is left to the caller's
        ' punctuation handling.
        If bgUseEmoticons = False Then s_ExtractEmoticon = "" : Exit Function
        ' Fewer than two characters remaining from iStartPos cannot hold an emoticon.
        If iLen < 2 Then s_ExtractEmoticon = "" : Exit Function
        ' A candidate starting with '.' is rejected outright, so an ellipsis or sentence end is
        ' never looked up.
        If sText.Substring(iStartPos, 1) = "." Then s_ExtractEmoticon = "" : Exit Function

        'don't use if next char is not space or next tag starts
        iQuotePos = sText.IndexOf(" ", iStartPos + 1)
        ' Both searches start one past iStartPos, so the first character itself is never taken as
        ' the delimiter. A "<br>" found before the next space shortens the candidate.
        iCurrentPos = sText.IndexOf("<br>", iStartPos + 1)
        If iQuotePos < 0 Then
            If iCurrentPos > 0 Then
                iQuotePos = iCurrentPos
            Else
                iQuotePos = iLen + iStartPos
            End If
        Else
            If iCurrentPos > 0 Then
                If iCurrentPos < iQuotePos Then iQuotePos = iCurrentPos
            End If
        End If
        ' A candidate shorter than two characters, such as a single mark directly before a space,
        ' is not looked up.
        If iQuotePos - iStartPos < 2 Then s_ExtractEmoticon = "" : Exit Function

        ' Example: in "great :-) ok" with iStartPos 6, iLen is 6, the next space is at 9 and there
        ' is no "<br>", so the candidate is the three characters ":-)".
        sEmo = sText.Substring(iStartPos, iQuotePos - iStartPos)
        ' A result below 1 means not found. The whole candidate must match an entry, so ":-)."
        ' with its trailing full stop is looked up as four characters.
        iFoundpos = modFind.i_FindStringPositionInSortedArray(sEmo, ssthEmotionDetectionTagged.sgEmoticon, 1, ssthEmotionDetectionTagged.igEmoticonCount)
        If iFoundpos < 1 Then
            s_ExtractEmoticon = ""
        Else
            ' Strengths -1, 1 and 0 map to "-", "+" and "". Any other strength leaves sEmphasis as
            ' the caller passed it.
            Select Case ssthEmotionDetectionTagged.igEmoticonStrength(iFoundpos)
                Case -1
                    sEmphasis = "-"
                Case 1
                    sEmphasis = "+"
                Case 0
                    sEmphasis = ""
            End Select
            s_ExtractEmoticon = sEmo
        End If
        Exit Function
    End Function

    Public Function s_ExtractEmoticon_old(ByRef sText As String, ByVal iStartPos As Integer) As String
        Dim iLen As Integer = sText.Length - iStartPos
        Dim sPrevChar As String

        If iLen < 2 Then s_ExtractEmoticon_old = "" : Exit Function

        sPrevChar = sText.Substring(iStartPos, 1)
        Select Case sPrevChar
            Case ":", ";"
                Select Case sText.Substring(iStartPos + 1, 1)
                    Case "-", "o"
                    Case "(", ")"
                End Select
            Case "(", ")"
        End Select

        s_ExtractEmoticon_old = ""
    End Function

    ''' <summary>
    ''' Matcher that ignores the loaded table and bgUseEmoticons. It tests a hardcoded set of
    ''' emoticons, four-character forms first, then three, then two, so the longest form at
    ''' iStartPos wins, and sets sEmphasis to "+" or "-" per pattern.
    ''' </summary>
    Public Function s_ExtractEmoticon_old2(ByRef sText As String, ByVal iStartPos As Integer, Optional ByRef sEmphasis As String = "") As String
        Dim iLen As Integer = sText.Length - iStartPos

        If iLen < 2 Then s_ExtractEmoticon_old2 = "" : Exit Function

        ' IndexOf with a count equal to the pattern length can only match at iStartPos itself.
        If iLen >= 4 Then
            If sText.IndexOf("~:-)", iStartPos, 4) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
            If sText.IndexOf("~;-)", iStartPos, 4) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
            If sText.IndexOf("~:-(", iStartPos, 4) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
            If sText.IndexOf("~;-(", iStartPos, 4) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
            If sText.IndexOf(")-:~", iStartPos, 4) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
            If sText.IndexOf(")-;~", iStartPos, 4) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
            If sText.IndexOf("(-:~", iStartPos, 4) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
            If sText.IndexOf("(-;~", iStartPos, 4) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 4)
                Exit Function
            End If
        End If
        If iLen >= 3 Then
            If sText.IndexOf(":-)", iStartPos, 3) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
            If sText.IndexOf(";-)", iStartPos, 3) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
            If sText.IndexOf(":-(", iStartPos, 3) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
            If sText.IndexOf(";-(", iStartPos, 3) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
            If sText.IndexOf(")-:", iStartPos, 3) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
            If sText.IndexOf(")-;", iStartPos, 3) > 0 Then
                sEmphasis = "-"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
            If sText.IndexOf("(-:", iStartPos, 3) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
            If sText.IndexOf("(-;", iStartPos, 3) > 0 Then
                sEmphasis = "+"
                s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 3)
                Exit Function
            End If
        End If
        If sText.IndexOf(":)", iStartPos, 2) > 0 Then
            sEmphasis = "+"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        ElseIf sText.IndexOf(";)", iStartPos, 2) > 0 Then
            sEmphasis = "+"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        ElseIf sText.IndexOf(":(", iStartPos, 2) > 0 Then
            sEmphasis = "-"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        ElseIf sText.IndexOf(";(", iStartPos, 2) > 0 Then
            sEmphasis = "-"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        ElseIf sText.IndexOf("):", iStartPos, 2) > 0 Then
            sEmphasis = "-"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        ElseIf sText.IndexOf(");", iStartPos, 2) > 0 Then
            sEmphasis = "-"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        ElseIf sText.IndexOf("(:", iStartPos, 2) > 0 Then
            sEmphasis = "+"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        ElseIf sText.IndexOf("(;", iStartPos, 2) > 0 Then
            sEmphasis = "+"
            s_ExtractEmoticon_old2 = sText.Substring(iStartPos, 2)
            Exit Function
        Else
            s_ExtractEmoticon_old2 = ""
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Builds the &lt;p&gt; tag for one run of punctuation. The first character becomes the equiv
    ''' value and the rest becomes the em value; a single character gets a bare &lt;p&gt; tag. If
    ''' the run contains '.', '!' or '?' anywhere, "&lt;br&gt;" is appended to mark a sentence end.
    ''' Example: "?!!" gives &lt;p equiv="?" em="!!"&gt;?!!&lt;/p&gt;&lt;br&gt;, while "," gives
    ''' &lt;p&gt;,&lt;/p&gt;.
    ''' </summary>
    Private Function s_PunctuationTag(ByRef sPunctuation As String) As String
        Dim i As Integer
        Dim sPunctuationTag As String
        Dim sEmphasisInPunct As String
        Dim iLen As Integer = sPunctuation.Length - 1
        Dim sSentenceTag As String

        For i = 0 To iLen
            Select Case sPunctuation.Substring(i, 1)
                Case ".", "!", "?"
                    sSentenceTag = "<br>"
                    ' Setting i to its limit ends the For loop after the first sentence-ending
                    ' mark, since one is enough.
                    i = iLen
            End Select
        Next
        If sPunctuation.Length > 1 Then
            sEmphasisInPunct = sPunctuation.Substring(1)
            sPunctuationTag = sPunctuation.Substring(0, 1)
        End If
        ' sEmphasisInPunct is never assigned for a one-character run. VB treats the unassigned
        ' string as equal to "", so that case takes the plain form, and the unassigned
        ' sSentenceTag likewise adds nothing.
        If sEmphasisInPunct = "" Then
            s_PunctuationTag = "<p>" + sPunctuation + "</p>" + sSentenceTag
        Else
            s_PunctuationTag = "<p equiv=""" + sPunctuationTag + """ em=""" + sEmphasisInPunct + """>" + sPunctuation + "</p>" + sSentenceTag
        End If
    End Function

    ''' <summary>
    ''' Builds the &lt;w&gt; tag for one word. With bgCorrectSpellingsWithRepeatedLetter off, the
    ''' word is wrapped as it stands. Otherwise, when bgCorrectRepeatedLetters is on, letter runs
    ''' are cut back and the removed letters are collected as emphasis. CorrectSpellingInWord may
    ''' then drop one more doubled letter using the dictionary, and the result is written as equiv
    ''' and em attributes around the original spelling.
    ''' </summary>
    Private Function s_MakeWordTag(ByRef sWord As String) As String
        Dim sCorrect As String = ""
        Dim sEmphasisInWord As String = ""
        Dim iRepeatedCount As Integer
        Dim i As Integer
        Dim iLen As Integer

        If bgCorrectSpellingsWithRepeatedLetter = False Then
            s_MakeWordTag = "<w>" + sWord + "</w>"
            Exit Function
        End If

        ' iRepeatedCount counts adjacent equal pairs in the current run, so a run of n identical
        ' letters gives n - 1.
        iLen = sWord.Length - 1
        Dim iTagStart As Integer
        ' Example, assuming 'o' is not in sgLettersThatCantOccurTwiceWithinWords: "goooood" has a
        ' run of five o's, so at i = 6 the count is 4. sCorrect becomes the first 3 characters,
        ' "goo", and the emphasis becomes the 3 characters from index 2, "ooo". After the loop,
        ' the tail from iTagStart adds "d", giving "good" with em "ooo".
        For i = 1 To iLen
            If sWord.Substring(i, 1) = sWord.Substring(i - 1, 1) Then
                iRepeatedCount += 1
            Else
                If bgCorrectRepeatedLetters AndAlso iRepeatedCount > 0 Then
                    ' For letters in sgLettersThatCantOccurTwiceWithinWords, a run of two already
                    ' counts as excess, so such a letter is cut back to a single copy instead of
                    ' two.
                    If sgLettersThatCantOccurTwiceWithinWords.IndexOf(sWord.Substring(i - 1, 1).ToLower) >= 0 Then iRepeatedCount += 1
                End If
                ' Runs with more than one excess letter keep two copies in sCorrect and move the
                ' rest to the emphasis. iTagStart records where the next untouched stretch of the
                ' word begins.
                If bgCorrectRepeatedLetters AndAlso iRepeatedCount > 1 Then
                    If sEmphasisInWord = "" Then
                        sCorrect = sWord.Substring(0, i - iRepeatedCount + 1)
                        sEmphasisInWord = sWord.Substring(i - iRepeatedCount, iRepeatedCount - 1)
                        iTagStart = i
                    Else
                        ' Later runs append the stretch from the previous run's end up to two
                        ' letters into this run, and add their excess to the same emphasis string.
                        sCorrect &= sWord.Substring(iTagStart, i - iRepeatedCount - iTagStart + 1)
                        sEmphasisInWord &= sWord.Substring(i - iRepeatedCount, iRepeatedCount - 1)
                        iTagStart = i
                    End If
                End If
                iRepeatedCount = 0
            End If
        Next
        ' After the loop, i is one past the last index, so sWord.Substring(i - 1, 1) is the final
        ' letter. Letters in sgLettersThatCantOccurTwiceAtWordEndings are cut to one copy at the
        ' end of a word.
        If bgCorrectRepeatedLetters AndAlso iRepeatedCount > 0 Then
            If sgLettersThatCantOccurTwiceAtWordEndings.IndexOf(sWord.Substring(i - 1, 1).ToLower) >= 0 Then iRepeatedCount += 1
        End If
        ' Handles a run that reaches the end of the word, which the loop never closes because no
        ' differing letter follows it. The whole tail after the kept letters becomes emphasis.
        If bgCorrectRepeatedLetters AndAlso iRepeatedCount > 1 Then
            If sEmphasisInWord = "" Then
                sCorrect = sWord.Substring(0, i - iRepeatedCount + 1)
                sEmphasisInWord = sWord.Substring(i - iRepeatedCount + 1)
            Else
                sCorrect &= sWord.Substring(iTagStart, i - iRepeatedCount - iTagStart + 1)
                sEmphasisInWord &= sWord.Substring(i - iRepeatedCount + 1)
            End If
        Else
            ' No excess run at the end: if an earlier run was cut, the rest of the word from
            ' iTagStart is appended unchanged.
            If sEmphasisInWord <> "" Then
                sCorrect &= sWord.Substring(iTagStart)
            End If
        End If
        ' No run was cut, so correction starts from the word as typed.
        If sCorrect = "" Then sCorrect = sWord
        ' CorrectSpellingInWord can shorten sCorrect and extend sEmphasisInWord through its ByRef
        ' parameters.
        If bgCorrectRepeatedLetters Then CorrectSpellingInWord(sCorrect, sEmphasisInWord) 'do before ! emphasis is added to word
        If sCorrect.IndexOf(" ") > 0 Then
            'contraction or hypenated word
            If sEmphasisInWord = "" Then
                s_MakeWordTag = sCorrect & "<w equiv=""" & sCorrect.Substring(sCorrect.IndexOf(" ")) + """>" + sWord + "</w>"
            Else
                s_MakeWordTag = sCorrect & "<w equiv=""" & sCorrect.Substring(sCorrect.IndexOf(" ")) + """ em=""" + sEmphasisInWord + """>" + sWord + "</w>"
            End If
        Else
            ' An unchanged word gets a bare <w> tag. Any change or emphasis writes both
            ' attributes, so em may be an empty string.
            If sEmphasisInWord = "" AndAlso sCorrect = sWord Then
                s_MakeWordTag = "<w>" + sWord + "</w>"
            Else
                s_MakeWordTag = "<w equiv=""" & sCorrect & """ em=""" & sEmphasisInWord & """>" + sWord + "</w>"
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses the dictionary to decide whether one letter of a doubled pair is a typo. It stops at
    ''' the first doubled pair where either the word itself or the word minus one letter of the pair
    ''' is found in sgCorrectWord. A known word is left alone; otherwise the shorter form replaces
    ''' sWord and the dropped letter is appended to sEm. Example: with "soo" not in the list but
    ''' "so" in it, sWord becomes "so" and "o" is added to sEm.
    ''' </summary>
    Public Sub CorrectSpellingInWord(ByRef sWord As String, ByRef sEm As String)
        Dim i As Integer
        Dim iLen As Integer = sWord.Length - 1
        Dim sCorrect As String

        For i = 1 To iLen
            If sWord.Substring(i, 1) = sWord.Substring(i - 1, 1) Then
                sCorrect = sWord.Substring(0, i) & sWord.Substring(i + 1)
                ' The word as it stands is checked first, so a listed word containing a double
                ' letter is never shortened.
                If modFind.i_FindStringPositionInSortedArray(sWord, sgCorrectWord, 1, igCorrectWordCount) > 0 Then
                    Exit Sub
                ElseIf modFind.i_FindStringPositionInSortedArray(sCorrect, sgCorrectWord, 1, igCorrectWordCount) > 0 Then
                    sEm = sEm & sWord.Substring(i, 1)
                    sWord = sCorrect
                    Exit Sub
                End If
            End If
        Next
        ' Only words of at least seven characters reach the laughter checks. "haha" or "hehe" must
        ' appear after the first character; the word is then replaced by it, and a slice of the
        ' original is appended to sEm.
        If iLen <= 5 Then
        ElseIf sWord.IndexOf("haha") > 0 Then
            sEm = sEm & sWord.Substring(3, sWord.IndexOf("haha") - 1)
            sWord = "haha"
            Exit Sub
        ElseIf sWord.IndexOf("hehe") > 0 Then
            sEm = sEm & sWord.Substring(3, sWord.IndexOf("hehe") - 1)
            sWord = "hehe"
        End If
    End Sub

    ''' <summary>
    ''' Loads the slang table into sgMySpaceWord and sgMySpaceStandardWord once per process, or
    ''' again when bOverrideAllLoadedData is True. A name containing '\' after its first character
    ''' is used as a full path; any other name is looked up inside sgSentiStrengthFolder. A missing
    ''' file leaves the tables as they were but still marks the table as initialised, so later calls
    ''' without the override do not look again.
    ''' </summary>
    Public Sub InitialiseSlangLookupTable(ByVal bOverrideAllLoadedData As Boolean)
        ' Static, so the flag survives between calls and is shared by every caller in the process.
        Static bgInitialisedSlangTable As Boolean
        Dim sTableFile As String = ""

        If bOverrideAllLoadedData = True OrElse bgInitialisedSlangTable = False Then
            'check if global files folder set
            If ssthEmotionDetectionTagged.sgSlangLookupTable.IndexOf("\") > 0 Then
                If System.IO.File.Exists(ssthEmotionDetectionTagged.sgSlangLookupTable) Then
                    sTableFile = ssthEmotionDetectionTagged.sgSlangLookupTable
                End If
            Else
                If System.IO.File.Exists(ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgSlangLookupTable) Then
                    sTableFile = ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgSlangLookupTable
                End If
            End If
            If sTableFile <> "" Then ReadLookupTableInFile(sTableFile, sgMySpaceWord, sgMySpaceStandardWord, igMySpaceWordCount, igMySpaceWordMax)
            bgInitialisedSlangTable = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the idiom table into ssthEmotionDetectionTagged.sgIdiom and igIdiomStrength, using the
    ''' same path rules as the slang table. A non-empty sEmotion swaps the name IdiomLookupTable.txt
    ''' for Emotion, then sEmotion, then IdiomLookupTable.txt; for example, "Anger" reads
    ''' EmotionAngerIdiomLookupTable.txt. Unlike the slang loader, a missing file empties the table
    ''' by setting igIdiomCount to 0.
    ''' </summary>
    Public Sub InitialiseIdiomLookupTable(Optional ByVal bReloadWithNewData As Boolean = False, Optional ByRef sEmotion As String = "")
        Static bgInitialisedIdiomTable As Boolean
        If bReloadWithNewData = True OrElse bgInitialisedIdiomTable = False Then
            Dim sTableFile As String = ""

            'check if global files folder set
            If ssthEmotionDetectionTagged.sgIdiomLookupTable.IndexOf("\") > 0 Then
                If System.IO.File.Exists(ssthEmotionDetectionTagged.sgIdiomLookupTable) Then
                    sTableFile = ssthEmotionDetectionTagged.sgIdiomLookupTable
                End If
            Else
                If System.IO.File.Exists(ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgIdiomLookupTable) Then
                    sTableFile = ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgIdiomLookupTable
                End If
            End If
            If sEmotion <> "" Then
                ' Replace only changes names that contain IdiomLookupTable.txt exactly; any other
                ' configured name is read unchanged.
                sTableFile = sTableFile.Replace("IdiomLookupTable.txt", "Emotion" & sEmotion & "IdiomLookupTable.txt")
            End If
            ' The existence test is repeated because the emotion-specific name may not exist even
            ' when the base file does.
            If sTableFile <> "" AndAlso System.IO.File.Exists(sTableFile) Then
                ReadLookupTableInFile(sTableFile, ssthEmotionDetectionTagged.sgIdiom, ssthEmotionDetectionTagged.igIdiomStrength, ssthEmotionDetectionTagged.igIdiomCount, ssthEmotionDetectionTagged.igIdiomMax)
            Else
                ssthEmotionDetectionTagged.igIdiomCount = 0
            End If
            bgInitialisedIdiomTable = True
        End If
    End Sub

    ''' <summary>
    ''' Reads a tab-separated two-column table into 1-based parallel arrays, parsing the second
    ''' column as an integer. The file is first passed to Sort.ReadFileSortFileSaveFile as both
    ''' source and target, so it is rewritten on disk before reading. Lines that are empty or have
    ''' no tab are skipped, and columns after the second are ignored. Capacity starts at iDataMax,
    ''' or 5000 when that is below 2, and doubles whenever a row would overflow it.
    ''' </summary>
    Public Sub ReadLookupTableInFile(ByRef sTableFile As String, _
                                    ByRef sData() As String, ByRef iDataValue() As Integer, _
                                    ByRef iDataCount As Integer, ByRef iDataMax As Integer)
        Dim sLine As String
        Dim sLookupData() As String

        'sort file, assume already sorted
        Sort.ReadFileSortFileSaveFile(sTableFile, sTableFile, ssthEmotionDetectionTagged.bgOpenFilesInUTF8)

        'initialise arrays
        If iDataMax < 2 Then iDataMax = 5000
        ' Existing contents are discarded: the count restarts at 0 and the arrays are reallocated,
        ' so a reload replaces rather than merges.
        iDataCount = 0
        ReDim sData(iDataMax)
        ReDim iDataValue(iDataMax)

        Dim srTable As IO.StreamReader
        srTable = New IO.StreamReader(sTableFile)
        ' Try/Finally closes the reader even when CInt throws on a non-numeric second column,
        ' which ends the load with an exception.
        Try
            sLine = srTable.ReadLine
            While Not sLine Is Nothing
                If sLine <> "" Then
                    sLookupData = sLine.Split(vbTab)
                    ' A UBound below 1 means the split gave a single field, that is, the line has
                    ' no tab.
                    If Not UBound(sLookupData) < 1 Then
                        iDataCount += 1
                        ' Example: with iDataMax at 5000, row 5001 doubles capacity to 10000
                        ' before it is stored.
                        If iDataCount > iDataMax Then
                            iDataMax *= 2
                            ReDim Preserve sData(iDataMax)
                            ReDim Preserve iDataValue(iDataMax)
                        End If
                        sData(iDataCount) = sLookupData(0)
                        iDataValue(iDataCount) = CInt(sLookupData(1))
                    End If
                End If
                sLine = srTable.ReadLine
            End While
        Finally
            srTable.Close()
        End Try
    End Sub

    ''' <summary>
    ''' String-valued form of the loader above, chosen for the slang table, where column two is kept
    ''' as text. It follows the same sorting, skipping and growth rules.
    ''' </summary>
    Public Sub ReadLookupTableInFile(ByRef sTableFile As String, _
                                    ByRef sData() As String, ByRef sDataValue() As String, _
                                    ByRef iDataCount As Integer, ByRef iDataMax As Integer)
        Dim sLine As String
        Dim sLookupData() As String

        'sort file, assume already sorted
        Sort.ReadFileSortFileSaveFile(sTableFile, sTableFile, ssthEmotionDetectionTagged.bgOpenFilesInUTF8)

        'initialise arrays
        If iDataMax < 2 Then iDataMax = 5000
        iDataCount = 0
        ReDim sData(iDataMax)
        ReDim sDataValue(iDataMax)

        Dim srTable As IO.StreamReader
        srTable = New IO.StreamReader(sTableFile)
        sLine = srTable.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                sLookupData = sLine.Split(vbTab)
                If Not UBound(sLookupData) < 1 Then
                    iDataCount += 1
                    If iDataCount > iDataMax Then
                        iDataMax *= 2
                        ReDim Preserve sData(iDataMax)
                        ReDim Preserve sDataValue(iDataMax)
                    End If
                    sData(iDataCount) = sLookupData(0)
                    sDataValue(iDataCount) = sLookupData(1)
                End If
            End If
            sLine = srTable.ReadLine
        End While
        srTable.Close()
    End Sub

    ''' <summary>
    ''' Loads the spelling dictionary once per process, or again when bForceReload is True.
    ''' sgEnglishWordList is preferred, and sgEnglishWordList2 is used only if the first does not
    ''' exist. If either name contains '\' after its first character, both are treated as full
    ''' paths; otherwise both are looked up in sgSentiStrengthFolder. The chosen file is rewritten
    ''' by Sort.ReadFileSortFileSaveFile before LoadCorrectSpellingWords reads it.
    ''' </summary>
    Public Sub InitialiseDictionary(ByVal bOpenFilesInUTF8 As Boolean, ByVal bForceReload As Boolean)
        Static bgInitialisedDictionary As Boolean
        Dim sWordFile As String = ""

        If bForceReload = True OrElse bgInitialisedDictionary = False Then
            'check if global files folder set
            If ssthEmotionDetectionTagged.sgEnglishWordList.IndexOf("\") > 0 Or ssthEmotionDetectionTagged.sgEnglishWordList2.IndexOf("\") > 0 Then
                If System.IO.File.Exists(ssthEmotionDetectionTagged.sgEnglishWordList) Then
                    sWordFile = ssthEmotionDetectionTagged.sgEnglishWordList
                ElseIf System.IO.File.Exists(ssthEmotionDetectionTagged.sgEnglishWordList2) Then
                    sWordFile = ssthEmotionDetectionTagged.sgEnglishWordList2
                End If
            Else
                If System.IO.File.Exists(ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgEnglishWordList) Then
                    sWordFile = ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgEnglishWordList
                ElseIf System.IO.File.Exists(ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgEnglishWordList2) Then
                    sWordFile = ssthEmotionDetectionTagged.sgSentiStrengthFolder & ssthEmotionDetectionTagged.sgEnglishWordList2
                End If
            End If
            If sWordFile <> "" Then
                Sort.ReadFileSortFileSaveFile(sWordFile, sWordFile, bOpenFilesInUTF8)
                ssthEmotionDetectionTagged.LoadCorrectSpellingWords(sWordFile)
            End If
            ' Marked initialised even when no file was found, so a missing dictionary is not
            ' searched for again until a forced reload.
            bgInitialisedDictionary = True
        End If
    End Sub

    ''' <summary>
    ''' Tags every data row of a tab-separated file and writes each row followed by a tab and its
    ''' tagged text. The first line is read and dropped as a header rather than copied, and empty
    ''' lines are skipped. iTextColumn is 1-based, and on return iTagCol holds the largest 1-based
    ''' column number the tagged text occupied. With bLoadData, the raw comment, the tagged comment
    ''' and the first two columns as scores are also kept in the loaded arrays for later scoring.
    ''' </summary>
    Public Sub TagAllCommentsInFile(ByRef sSourceFile As String, _
            ByVal iTextColumn As Integer, ByRef sTaggedTargetFile As String, _
            ByRef iTagCol As Integer, Optional ByVal bLoadData As Boolean = False)
        Dim sLine As String
        Dim sData() As String
        Dim sComment As String
        Dim sTaggedComment As String
        Dim iMaxTagCol As Integer

        If bLoadData = True Then
            ' The line count minus one for the header sizes the arrays. A file with no data rows
            ' shows a message, and End then terminates the whole application.
            igLoadedTextFilesCount = modBasicFileOperations.i_CountLinesInFile(sSourceFile, False) - 1
            If igLoadedTextFilesCount < 1 Then
                MsgBox("Error! No data found in file:" & vbCrLf & sSourceFile & vbCrLf & "Perhaps your searches gave no matches or (if you used geographic searches) no results were marked geographically?")
                End
            End If

            ReDim sgLoadedTextFilesRaw(igLoadedTextFilesCount)
            ReDim sgLoadedTextFilesTagged(igLoadedTextFilesCount)
            ReDim igLoadedTextFilesPos(igLoadedTextFilesCount)
            ReDim igLoadedTextFilesNeg(igLoadedTextFilesCount)
            ' The count is reset after sizing so it can serve as the fill index below; rows
            ' skipped later leave it below the array size.
            igLoadedTextFilesCount = 0
        End If

        Dim srReader As New IO.StreamReader(sSourceFile)
        Dim swWriter As New IO.StreamWriter(sTaggedTargetFile)
        ' The dictionary and emoticon tables are read during tagging, so they are loaded here
        ' before the first row if not already loaded; the slang table is read later by
        ' TranslateComment.
        InitialiseDictionary(ssthEmotionDetectionTagged.bgOpenFilesInUTF8, False)
        InitialiseSlangLookupTable(False)
        Call ssthEmotionDetectionTagged.InitialiseEmoticonLookupTable(False)

        ' Converted to a 0-based index into the split array.
        iTextColumn -= 1
        sLine = srReader.ReadLine
        ' The first ReadLine discards the header, and the second fetches the first data row.
        sLine = srReader.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                ' The stripped text replaces sLine, so the output row carries it in every column,
                ' not only in the tagged copy. The characters '<', '>' and '~' are kept, so "<br>"
                ' and emoticons reach s_ParseAndTagComment intact.
                StripBadUTF8FromString(sLine)
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    ' Rows too short to contain the text column are copied unchanged, with no tag,
                    ' and do not change iTagCol.
                    If iTextColumn <= UBound(sData) Then
                        sComment = sData(iTextColumn)
                        sTaggedComment = s_ParseAndTagComment(sComment)
                        swWriter.WriteLine(sLine & vbTab & sTaggedComment)
                        ' Column count plus one, 1-based: a row with 3 columns has UBound 2, so
                        ' its tag sits in column 4.
                        iTagCol = UBound(sData) + 2
                        If bLoadData = True Then
                            igLoadedTextFilesCount += 1
                            sgLoadedTextFilesRaw(igLoadedTextFilesCount) = sComment
                            sgLoadedTextFilesTagged(igLoadedTextFilesCount) = sTaggedComment
                            ' Val reads a leading number and yields 0 for text. Rows whose first
                            ' columns are not numbers therefore get zero scores, which the
                            ' loaded-data scoring leaves out of the statistics.
                            igLoadedTextFilesPos(igLoadedTextFilesCount) = CInt(Val(sData(0)))
                            igLoadedTextFilesNeg(igLoadedTextFilesCount) = CInt(Val(sData(1)))
                        End If
                    Else
                        swWriter.WriteLine(sLine)
                    End If
                Else
                    sComment = sLine
                    sTaggedComment = s_ParseAndTagComment(sComment)
                    swWriter.WriteLine(sLine & vbTab & sTaggedComment)
                    ' A row with no tab becomes two columns, the text and its tags; its scores are
                    ' not stored and stay 0.
                    iTagCol = 2
                    If bLoadData = True Then
                        igLoadedTextFilesCount += 1
                        sgLoadedTextFilesRaw(igLoadedTextFilesCount) = sComment
                        sgLoadedTextFilesTagged(igLoadedTextFilesCount) = sTaggedComment
                    End If
                End If
            End If
            ' Runs for blank lines too, carrying the previous row's iTagCol forward.
            If iMaxTagCol < iTagCol Then iMaxTagCol = iTagCol
            sLine = srReader.ReadLine
        End While
        srReader.Close()
        swWriter.Close()
        ' Returns the widest row's tag column, so one value covers rows with differing column
        ' counts.
        iTagCol = iMaxTagCol
    End Sub

    ''' <summary>
    ''' Replaces every character that is not a letter, digit, punctuation, whitespace, '&lt;', '&gt;'
    ''' or '~' with a space, so the length never changes. A new string is only built when at least
    ''' one character was replaced.
    ''' </summary>
    Public Sub StripBadUTF8FromString(ByRef sText As String)
        Dim c() As Char = sText.ToCharArray
        Dim i As Integer
        Dim bBad As Boolean

        ' An empty string gives UBound -1, so the loop does not run and sText is returned
        ' unchanged.
        For i = 0 To UBound(c)
            ' Char.IsPunctuation is false for Unicode symbol characters, so '+', '=', '|', '^'
            ' and '$' are replaced with spaces here along with control characters, while '<',
            ' '>' and '~' are kept for tags and emoticons.
            ' Each half of a surrogate pair is replaced separately, so one emoji becomes two
            ' spaces.
            If Char.IsLetterOrDigit(c(i)) OrElse Char.IsPunctuation(c(i)) OrElse Char.IsWhiteSpace(c(i)) _
                    OrElse c(i) = "<"c OrElse c(i) = ">"c OrElse c(i) = "~"c Then
            Else
                c(i) = " "c
                bBad = True
            End If
        Next

        If bBad Then
            sText = New String(c)
        End If
    End Sub

    ''' <summary>
    ''' Writes one ARFF data row per tagged comment, with trigram counts as features. Each comment's
    ''' trigrams are added to the shared trigram table and counted in iVocabWordsInLineCount. The
    ''' row then holds the class value or values, the comment's total trigram count, and the count
    ''' of each trigram whose bUseTrigram entry is True, comma-separated in trigram-id order.
    ''' Example in binary mode: positive class 3, five trigrams in total, and two selected trigrams
    ''' seen 2 and 0 times gives "3, 5, 2, 0".
    ''' </summary>
    Public Sub PrintARFFVersionOfAllTrigramsInTaggedCommentsFile(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, ByRef bUseTrigram() As Boolean, ByRef swARFF As IO.StreamWriter, _
            ByVal bIncludeEmoticons As Boolean, ByVal bIncludeNonstandardPunctuation As Boolean, _
            ByVal bIncludeCorrectedSpellings As Boolean, ByVal bBinaryOrTrinary As Boolean)
        Dim sLine As String
        Dim sData() As String
        Dim sTaggedComment As String
        Dim i As Integer
        Dim iTotalValue As Integer
        ' Sized to the trigram total at entry. The callee enlarges it with ReDim Preserve when a
        ' new trigram gets a higher position, which is why it is passed by reference.
        Dim iVocabWordsInLineCount(igTrigramTotal) As Integer
        Dim iPosValue As Integer
        Dim iNegValue As Integer

        Dim srReader As New IO.StreamReader(sTaggedSourceFile)
        iTaggedColumn -= 1
        ' The first line is treated as a header and skipped; an empty file leaves sLine as
        ' Nothing, so the loop never runs.
        sLine = srReader.ReadLine
        If Not sLine Is Nothing Then
            sLine = srReader.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    If iTaggedColumn <= UBound(sData) Then
                        sTaggedComment = sData(iTaggedColumn)
                        If bBinaryOrTrinary = True Then
                            ' Binary mode reads only column 1 as the class, and only when the
                            ' tagged column is the third or later. Trinary mode reads columns 1
                            ' and 2 when the tagged column is the fourth or later.
                            If iTaggedColumn > 1 Then
                                iPosValue = CInt(Val(sData(0)))
                            End If
                        Else
                            If iTaggedColumn > 2 Then
                                iPosValue = CInt(Val(sData(0)))
                                iNegValue = CInt(Val(sData(1)))
                            End If
                        End If
                    Else
                        ' If the row is shorter than the requested column, its last column is
                        ' taken as the tagged text.
                        sTaggedComment = sData(UBound(sData))
                    End If
                Else
                    sTaggedComment = sLine
                End If
                AddToVocabularyAndTrigramListAllWordsInTaggedComments(sTaggedComment, iVocabWordsInLineCount, True, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)
                ' Summed over every trigram id, so the total counts all trigrams in the comment,
                ' selected or not.
                For i = 1 To igTrigramTotal
                    iTotalValue += iVocabWordsInLineCount(i)
                Next
                If bBinaryOrTrinary = True Then
                    swARFF.Write(iPosValue & ", " & iTotalValue)
                    iTotalValue = 0
                Else
                    swARFF.Write(iPosValue & ", " & iNegValue & ", " & iTotalValue)
                    iTotalValue = 0
                End If
                For i = 1 To igTrigramTotal
                    ' Trigram ids beyond bUseTrigram's bound are never written, so features added
                    ' after the selection was made are left out of the row.
                    If i <= UBound(bUseTrigram) AndAlso bUseTrigram(i) Then
                        swARFF.Write(", " & iVocabWordsInLineCount(i))
                    End If
                    ' Counts are cleared here for the next comment, including unselected ids, so
                    ' the array is reused rather than reallocated per row.
                    iVocabWordsInLineCount(i) = 0 'reset array
                Next
                swARFF.WriteLine()
            End If
            sLine = srReader.ReadLine
        End While
        srReader.Close()
    End Sub

    ''' <summary>
    ''' Bigram form of PrintARFFVersionOfAllTrigramsInTaggedCommentsFile, with the same row layout,
    ''' header skip and column rules. Counts come from
    ''' AddToVocabularyAndBigramListAllWordsInTaggedComments, and columns are selected by
    ''' bUseBigram.
    ''' </summary>
    Public Sub PrintARFFVersionOfAllBigramsInTaggedCommentsFile(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, ByRef bUseBigram() As Boolean, ByRef swARFF As IO.StreamWriter, _
            ByVal bIncludeEmoticons As Boolean, ByVal bIncludeNonstandardPunctuation As Boolean, _
            ByVal bIncludeCorrectedSpellings As Boolean, ByVal bBinaryOrTrinary As Boolean)
        Dim sLine As String
        Dim sData() As String
        Dim sTaggedComment As String
        Dim i As Integer
        Dim iTotalValue As Integer
        Dim iVocabWordsInLineCount(igBigramTotal) As Integer
        Dim iPosValue As Integer
        Dim iNegValue As Integer

        Dim srReader As New IO.StreamReader(sTaggedSourceFile)
        iTaggedColumn -= 1
        sLine = srReader.ReadLine
        If Not sLine Is Nothing Then
            sLine = srReader.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    If iTaggedColumn <= UBound(sData) Then
                        sTaggedComment = sData(iTaggedColumn)
                        If bBinaryOrTrinary = True Then
                            If iTaggedColumn > 1 Then
                                iPosValue = CInt(Val(sData(0)))
                            End If
                        Else
                            If iTaggedColumn > 2 Then
                                iPosValue = CInt(Val(sData(0)))
                                iNegValue = CInt(Val(sData(1)))
                            End If
                        End If
                    Else
                        sTaggedComment = sData(UBound(sData))
                    End If
                Else
                    sTaggedComment = sLine
                End If
                AddToVocabularyAndBigramListAllWordsInTaggedComments(sTaggedComment, iVocabWordsInLineCount, True, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)
                For i = 1 To igBigramTotal
                    iTotalValue += iVocabWordsInLineCount(i)
                Next
                If bBinaryOrTrinary = True Then
                    swARFF.Write(iPosValue & ", " & iTotalValue)
                    iTotalValue = 0
                Else
                    swARFF.Write(iPosValue & ", " & iNegValue & ", " & iTotalValue)
                    iTotalValue = 0
                End If
                For i = 1 To igBigramTotal
                    If i <= UBound(bUseBigram) AndAlso bUseBigram(i) Then
                        swARFF.Write(", " & iVocabWordsInLineCount(i))
                    End If
                    iVocabWordsInLineCount(i) = 0 'reset array
                Next
                swARFF.WriteLine()
            End If
            sLine = srReader.ReadLine
        End While
        srReader.Close()
    End Sub

    ''' <summary>
    ''' Single-word form of the same ARFF writer, counting vocabulary ids from modDynamicVocabulary
    ''' and selecting columns by bUseWord.
    ''' </summary>
    Public Sub PrintARFFVersionOfAllWordsInTaggedCommentsFile(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, ByRef bUseWord() As Boolean, ByRef swARFF As IO.StreamWriter, _
            ByVal bIncludeEmoticons As Boolean, ByVal bIncludeNonstandardPunctuation As Boolean, _
            ByVal bIncludeCorrectedSpellings As Boolean, ByVal bBinaryOrTrinary As Boolean)
        Dim sLine As String
        Dim sData() As String
        Dim sTaggedComment As String
        Dim i As Integer
        Dim iTotalValue As Integer
        ' Sized to the vocabulary at entry and enlarged by the callee when a word id lies beyond
        ' it.
        Dim iVocabWordsInLineCount(modDynamicVocabulary.igVocabTotalWords) As Integer
        Dim iPosValue As Integer
        Dim iNegValue As Integer

        Dim srReader As New IO.StreamReader(sTaggedSourceFile)
        iTaggedColumn -= 1
        sLine = srReader.ReadLine
        If Not sLine Is Nothing Then
            sLine = srReader.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    If iTaggedColumn <= UBound(sData) Then
                        sTaggedComment = sData(iTaggedColumn)
                        If bBinaryOrTrinary = True Then
                            If iTaggedColumn > 1 Then
                                iPosValue = CInt(Val(sData(0)))
                            End If
                        Else
                            If iTaggedColumn > 2 Then
                                iPosValue = CInt(Val(sData(0)))
                                iNegValue = CInt(Val(sData(1)))
                            End If
                        End If
                    Else
                        sTaggedComment = sData(UBound(sData))
                    End If
                Else
                    sTaggedComment = sLine
                End If
                AddToVocabularyAllWordsInTaggedComments(sTaggedComment, iVocabWordsInLineCount, True, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)
                For i = 1 To modDynamicVocabulary.igVocabTotalWords
                    iTotalValue += iVocabWordsInLineCount(i)
                Next
                If bBinaryOrTrinary = True Then
                    swARFF.Write(iPosValue & ", " & iTotalValue)
                    iTotalValue = 0
                Else
                    swARFF.Write(iPosValue & ", " & iNegValue & ", " & iTotalValue)
                    iTotalValue = 0
                End If
                For i = 1 To modDynamicVocabulary.igVocabTotalWords
                    If i <= UBound(bUseWord) AndAlso bUseWord(i) Then
                        swARFF.Write(", " & iVocabWordsInLineCount(i))
                    End If
                    iVocabWordsInLineCount(i) = 0 'reset array
                Next
                swARFF.WriteLine()
            End If
            sLine = srReader.ReadLine
        End While
        srReader.Close()
    End Sub

    ''' <summary>
    ''' Adds every trigram in one column of a tagged file to the shared trigram table without
    ''' producing per-comment counts; Nothing and False are passed, so the callee only updates the
    ''' global arrays. The header skip and the fallback to the last column match the ARFF writers,
    ''' so both see the same comments.
    ''' </summary>
    Public Sub AddToVocabularyAndTrigramListAllWordsInTaggedCommentsInFile(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, _
            ByVal bIncludeEmoticons As Boolean, ByVal bIncludeNonstandardPunctuation As Boolean, _
            ByVal bIncludeCorrectedSpellings As Boolean)
        Dim sLine As String
        Dim sData() As String
        Dim sTaggedComment As String
        Dim iPosValue As Integer
        Dim iNegValue As Integer

        Dim srReader As New IO.StreamReader(sTaggedSourceFile)
        iTaggedColumn -= 1
        sLine = srReader.ReadLine
        If Not sLine Is Nothing Then
            sLine = srReader.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    If iTaggedColumn <= UBound(sData) Then
                        sTaggedComment = sData(iTaggedColumn)
                        If iTaggedColumn > 2 Then
                            iPosValue = CInt(Val(sData(0)))
                            iNegValue = CInt(Val(sData(1)))
                        End If
                    Else
                        sTaggedComment = sData(UBound(sData))
                    End If
                Else
                    sTaggedComment = sLine
                End If
                AddToVocabularyAndTrigramListAllWordsInTaggedComments(sTaggedComment, Nothing, False, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)
            End If
            sLine = srReader.ReadLine
        End While
        srReader.Close()
    End Sub

    ''' <summary>
    ''' Bigram form: each comment's bigrams are added to the shared bigram table, and no per-comment
    ''' counts are kept.
    ''' </summary>
    Public Sub AddToVocabularyAndBigramListAllWordsInTaggedCommentsInFile(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, _
            ByVal bIncludeEmoticons As Boolean, ByVal bIncludeNonstandardPunctuation As Boolean, _
            ByVal bIncludeCorrectedSpellings As Boolean)
        Dim sLine As String
        Dim sData() As String
        Dim sTaggedComment As String
        Dim iPosValue As Integer
        Dim iNegValue As Integer

        Dim srReader As New IO.StreamReader(sTaggedSourceFile)
        iTaggedColumn -= 1
        sLine = srReader.ReadLine
        If Not sLine Is Nothing Then
            sLine = srReader.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    If iTaggedColumn <= UBound(sData) Then
                        sTaggedComment = sData(iTaggedColumn)
                        If iTaggedColumn > 2 Then
                            iPosValue = CInt(Val(sData(0)))
                            iNegValue = CInt(Val(sData(1)))
                        End If
                    Else
                        sTaggedComment = sData(UBound(sData))
                    End If
                Else
                    sTaggedComment = sLine
                End If
                AddToVocabularyAndBigramListAllWordsInTaggedComments(sTaggedComment, Nothing, False, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)
            End If
            sLine = srReader.ReadLine
        End While
        srReader.Close()
    End Sub

    ''' <summary>
    ''' Word form: each comment is passed through AddToVocabularyAllWordsInTaggedComments so
    ''' GetWordList sees its words, and no per-comment counts are kept.
    ''' </summary>
    Public Sub AddToVocabularyAllWordsInTaggedCommentsInFile(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, _
            ByVal bIncludeEmoticons As Boolean, ByVal bIncludeNonstandardPunctuation As Boolean, _
            ByVal bIncludeCorrectedSpellings As Boolean)
        Dim sLine As String
        Dim sData() As String
        Dim sTaggedComment As String
        Dim iPosValue As Integer
        Dim iNegValue As Integer

        Dim srReader As New IO.StreamReader(sTaggedSourceFile)
        iTaggedColumn -= 1
        sLine = srReader.ReadLine
        If Not sLine Is Nothing Then
            sLine = srReader.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    If iTaggedColumn <= UBound(sData) Then
                        sTaggedComment = sData(iTaggedColumn)
                        If iTaggedColumn > 2 Then
                            iPosValue = CInt(Val(sData(0)))
                            iNegValue = CInt(Val(sData(1)))
                        End If
                    Else
                        sTaggedComment = sData(UBound(sData))
                    End If
                Else
                    sTaggedComment = sLine
                End If
                AddToVocabularyAllWordsInTaggedComments(sTaggedComment, Nothing, False, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)
            End If
            sLine = srReader.ReadLine
        End While
        srReader.Close()
    End Sub

    ''' <summary>
    ''' Splits tagged text into sentences at each "&lt;br&gt;", turns each sentence into word ids
    ''' with GetWordList, and registers every run of three consecutive ids in the shared trigram
    ''' arrays with a count of 1. Trigrams never span a "&lt;br&gt;", and a sentence of fewer than
    ''' three words adds none. With bRecordTrigramList, each trigram's position is also counted in
    ''' iTrigramsInComment.
    ''' </summary>
    Public Sub AddToVocabularyAndTrigramListAllWordsInTaggedComments(ByRef sTaggedText As String, _
      ByRef iTrigramsInComment() As Integer, ByVal bRecordTrigramList As Boolean, ByVal bIncludeEmoticons As Boolean, _
      ByVal bIncludeNonstandardPunctuation As Boolean, ByVal bIncludeCorrectedSpellings As Boolean)
        Dim iEndPos As Integer
        Dim iLoopCount As Integer
        Dim iWordList() As Integer
        Dim iWordsInTextTotal As Integer
        Dim iTrigramPos As Integer
        Dim iStartOfTextPos As Integer

        ' Empty text returns at once, leaving the tables and iTrigramsInComment untouched.
        If sTaggedText = "" Then Exit Sub

        ' iEndPos is 0 here, so the first search starts at index 1. With no "<br>", the whole text
        ' is one sentence.
        iEndPos = sTaggedText.IndexOf("<br>", iEndPos + 1)
        If iEndPos < 0 Then iEndPos = sTaggedText.Length
        iStartOfTextPos = 0
        ' Example: "a<br>b" gives the sentence from 0 to 1, then start 5 with no further "<br>",
        ' so the end becomes the length, 6. On the next pass the end equals the length and is set
        ' to 0, which stops the loop.
        Do While iEndPos > 0 AndAlso iLoopCount < 10000
            iLoopCount += 1 'prevent forever loop

            'record details of the words in the comment, to do this remove tags,
            'and record the word positions and lengths in arrays and total number in sentence
            Call GetWordList(sTaggedText, iStartOfTextPos, iEndPos, iWordList, iWordsInTextTotal, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)

            'Loop over words, adding each word (n-grams of words) as needed
            For iWord As Integer = 3 To iWordsInTextTotal
                ' Growth happens before the insert so the trie always has a free slot. When the
                ' total reaches capacity, capacity doubles, for example from 10000 to 20000, and
                ' all six arrays are enlarged together.
                If igTrigramTotal = igTrigramMax Then
                    igTrigramMax *= 2
                    ReDim Preserve igTrigram1(igTrigramMax)
                    ReDim Preserve igTrigram2(igTrigramMax)
                    ReDim Preserve igTrigram3(igTrigramMax)
                    ReDim Preserve igTrigramCount(igTrigramMax)
                    ReDim Preserve igTrigramLessPointer(igTrigramMax)
                    ReDim Preserve igTrigramMorePointer(igTrigramMax)
                End If
                ' The trie returns the position of the existing or newly added trigram and adds 1
                ' to its count.
                iTrigramPos = Trie.i_GetTriePositionForThreeIntegerArraysAndRecordCount(iWordList(iWord - 2), _
                        iWordList(iWord - 1), iWordList(iWord), 1, _
                        igTrigram1, igTrigram2, igTrigram3, igTrigramCount, igTrigramLessPointer, _
                        igTrigramMorePointer, igTrigramTotal)
                If bRecordTrigramList Then
                    ' The caller's counts array is grown to full trigram capacity when a new
                    ' position lies past its end.
                    If iTrigramPos > UBound(iTrigramsInComment) Then ReDim Preserve iTrigramsInComment(igTrigramMax)
                    iTrigramsInComment(iTrigramPos) += 1
                End If
            Next
            ' Reset so the next sentence's word list is counted from zero.
            iWordsInTextTotal = 0

            ' Skips the four characters of "<br>" to reach the next sentence's first character.
            iStartOfTextPos = iEndPos + 4
            If iEndPos < sTaggedText.Length Then
                iEndPos = sTaggedText.IndexOf("<br>", iEndPos + 1)
                ' Text after the last "<br>" becomes a final sentence ending at the text length; a
                ' trailing "<br>" with nothing after it does not.
                If iEndPos < 0 AndAlso iStartOfTextPos < sTaggedText.Length Then iEndPos = sTaggedText.Length
            Else
                ' Once the end has reached the text length, nothing is left, and 0 stops the loop.
                iEndPos = 0
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Bigram version of the routine above, with the same sentence splitting at "&lt;br&gt;". Each
    ''' pair of consecutive word ids in a sentence is registered through
    ''' Trie.i_GetTriePositionForTwoIntegerArraysAndRecordCount, and all five bigram arrays double
    ''' together when full.
    ''' </summary>
    Public Sub AddToVocabularyAndBigramListAllWordsInTaggedComments(ByRef sTaggedText As String, _
     ByRef iBigramsInComment() As Integer, ByVal bRecordBigramList As Boolean, ByVal bIncludeEmoticons As Boolean, _
     ByVal bIncludeNonstandardPunctuation As Boolean, ByVal bIncludeCorrectedSpellings As Boolean)
        Dim iEndPos As Integer
        Dim iLoopCount As Integer
        Dim iWordList() As Integer
        Dim iWordsInTextTotal As Integer
        Dim iBigramPos As Integer
        Dim iStartOfTextPos As Integer

        If sTaggedText = "" Then Exit Sub

        iEndPos = sTaggedText.IndexOf("<br>", iEndPos + 1)
        If iEndPos < 0 Then iEndPos = sTaggedText.Length
        iStartOfTextPos = 0
        Do While iEndPos > 0 AndAlso iLoopCount < 10000
            iLoopCount += 1 'prevent forever loop

            'record details of the words in the comment, to do this remove tags,
            'and record the word positions and lengths in arrays and total number in sentence
            Call GetWordList(sTaggedText, iStartOfTextPos, iEndPos, iWordList, iWordsInTextTotal, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)

            'bigrams
            'Loop over words, adding each word (n-grams of words) as needed
            For iWord As Integer = 2 To iWordsInTextTotal
                If igBigramTotal = igBigramMax Then
                    igBigramMax *= 2
                    ReDim Preserve igBigramFirst(igBigramMax)
                    ReDim Preserve igBigramSecond(igBigramMax)
                    ReDim Preserve igBigramLessPointer(igBigramMax)
                    ReDim Preserve igBigramMorePointer(igBigramMax)
                    ReDim Preserve igBigramCount(igBigramMax)
                End If
                iBigramPos = Trie.i_GetTriePositionForTwoIntegerArraysAndRecordCount(iWordList(iWord - 1), iWordList(iWord), _
                        1, igBigramFirst, igBigramSecond, igBigramCount, _
                        igBigramLessPointer, igBigramMorePointer, igBigramTotal)
                If bRecordBigramList Then
                    If iBigramPos > UBound(iBigramsInComment) Then ReDim Preserve iBigramsInComment(igBigramMax)
                    iBigramsInComment(iBigramPos) += 1
                End If
            Next
            iWordsInTextTotal = 0

            iStartOfTextPos = iEndPos + 4
            If iEndPos < sTaggedText.Length Then
                iEndPos = sTaggedText.IndexOf("<br>", iEndPos + 1)
                If iEndPos < 0 AndAlso iStartOfTextPos < sTaggedText.Length Then iEndPos = sTaggedText.Length
            Else
                iEndPos = 0
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Runs GetWordList over each "&lt;br&gt;"-separated sentence, then, when bRecordWordList is
    ''' True, counts word ids into iVocabWordsInComment. Unlike the bigram and trigram versions,
    ''' iWordsInTextTotal is not reset between sentences, and the counting loop reads iWordList
    ''' once, after all sentences.
    ''' </summary>
    Public Sub AddToVocabularyAllWordsInTaggedComments(ByRef sTaggedText As String, _
     ByRef iVocabWordsInComment() As Integer, ByVal bRecordWordList As Boolean, ByVal bIncludeEmoticons As Boolean, _
     ByVal bIncludeNonstandardPunctuation As Boolean, ByVal bIncludeCorrectedSpellings As Boolean)
        Dim iEndPos As Integer
        Dim iLoopCount As Integer
        Dim iWordList() As Integer
        Dim iWordsInTextTotal As Integer
        Dim iStartOfTextPos As Integer

        If sTaggedText = "" Then Exit Sub

        iEndPos = sTaggedText.IndexOf("<br>", iEndPos + 1)
        If iEndPos < 0 Then iEndPos = sTaggedText.Length
        iStartOfTextPos = 0
        ' This loop stops after 1000 sentences, compared with 10000 in the bigram and trigram
        ' versions.
        Do While iEndPos > 0 AndAlso iLoopCount < 1000
            iLoopCount += 1 'prevent forever loop
            ' With bgDebugLogResults set, each sentence slice, tags included, is written to the
            ' debug output.
            If bgDebugLogResults Then Debug.WriteLine(sTaggedText.Substring(iStartOfTextPos, iEndPos - iStartOfTextPos))
            'record details of the words in the comment, to do this remove tags,
            'and record the word positions and lengths in arrays and total number in sentence
            Call GetWordList(sTaggedText, iStartOfTextPos, iEndPos, iWordList, iWordsInTextTotal, bIncludeEmoticons, bIncludeNonstandardPunctuation, bIncludeCorrectedSpellings)

            iStartOfTextPos = iEndPos + 4
            If iEndPos < sTaggedText.Length Then
                iEndPos = sTaggedText.IndexOf("<br>", iEndPos + 1)
                If iEndPos < 0 AndAlso iStartOfTextPos < sTaggedText.Length Then iEndPos = sTaggedText.Length
            Else
                iEndPos = 0
            End If
        Loop

        If bRecordWordList Then
            For i As Integer = 1 To iWordsInTextTotal
                ' The counts array is grown to the current vocabulary size when a word id lies
                ' past its end.
                If iWordList(i) > UBound(iVocabWordsInComment) Then ReDim Preserve iVocabWordsInComment(modDynamicVocabulary.igVocabTotalWords)
                iVocabWordsInComment(iWordList(i)) += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Chooses the data source for scoring. Once rows have been loaded by TagAllCommentsInFile with
    ''' bLoadData, the loaded arrays are used and sTaggedSourceFile and iTaggedColumn are ignored;
    ''' otherwise the tagged file is read. The statistics arguments are passed through by reference
    ''' and are added to, not reset.
    ''' </summary>
    Public Sub TranslateOrCategoriseAllCommentsInFileOrLoadedData(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, ByRef bCategoriseEmotion As Boolean, _
            ByRef sTargetResultsFile As String, _
            ByRef iTotalCorrectPos As Integer, ByRef iTotalCorrectNeg As Integer, _
            ByRef iTotalDiffPos As Integer, ByRef iTotalDiffNeg As Integer, _
            ByRef iTotalDiffPosAbs As Integer, ByRef iTotalDiffNegAbs As Integer, _
            ByRef iTotal As Integer, _
            ByRef iCorrectPosA() As Integer, ByRef iCorrectNegA() As Integer, _
            ByRef iPredictPosA() As Integer, ByRef iPredictNegA() As Integer)
        'returns statistics on the correct match, and the difference
        If igLoadedTextFilesCount > 0 Then
            TranslateOrCategoriseAllCommentsInLoadedData(bCategoriseEmotion, sTargetResultsFile, _
                iTotalCorrectPos, iTotalCorrectNeg, iTotalDiffPos, _
                iTotalDiffNeg, iTotalDiffPosAbs, iTotalDiffNegAbs, iTotal, iCorrectPosA, iCorrectNegA, iPredictPosA, iPredictNegA)
        Else
            i_TranslateOrCategoriseAllCommentsInFile(sTaggedSourceFile, iTaggedColumn, bCategoriseEmotion, sTargetResultsFile, _
                iTotalCorrectPos, iTotalCorrectNeg, iTotalDiffPos, _
                iTotalDiffNeg, iTotalDiffPosAbs, iTotalDiffNegAbs, iTotal, iCorrectPosA, iCorrectNegA, iPredictPosA, iPredictNegA)
        End If
    End Sub

    ''' <summary>
    ''' Scores each loaded row with DetectEmotionInText and compares the result with the stored gold
    ''' scores. A row counts towards the statistics only when both gold values are non-zero. The
    ''' predicted negative strength is compared with the negated gold value, so gold 3 matches a
    ''' prediction of -3. When sTargetResultsFile is not empty, one tab-separated line per row is
    ''' written with the gold scores, the raw text and whichever report columns the global flags
    ''' enable.
    ''' </summary>
    Public Sub TranslateOrCategoriseAllCommentsInLoadedData(ByRef bCategoriseEmotion As Boolean, _
        ByRef sTargetResultsFile As String, _
      ByRef iTotalCorrectPos As Integer, ByRef iTotalCorrectNeg As Integer, _
      ByRef iTotalDiffPos As Integer, ByRef iTotalDiffNeg As Integer, _
      ByRef iTotalDiffPosAbs As Integer, ByRef iTotalDiffNegAbs As Integer, ByRef iTotal As Integer, _
      ByRef iCorrectPosArray() As Integer, ByRef iCorrectNegArray() As Integer, _
      ByRef iPredictPosArr() As Integer, ByRef iPredictNegArr() As Integer)
        'returns statistics on the correct match, and the difference
        Dim sOriginal As String = ""
        Dim sTranslation As String = ""
        Dim iPredictPos As Integer
        Dim iPredictNeg As Integer
        Dim sExplanation As String = ""
        Dim sEmoticon As String = ""
        Dim sResultString As String = ""
        Dim i As Integer
        Dim bClassCorrect As Boolean
        Dim bIncludeID As Boolean
        Dim swResultsFile As IO.StreamWriter
        Dim iCount As Integer

        'count how many data points already in data for computing ROC for linear regression
        If Not iCorrectPosArray Is Nothing Then
            ' Finds the first zero entry from index 1 so that new ROC rows are appended after
            ' those from earlier calls. The array must hold a zero after its filled part for this
            ' scan to stop inside the array.
            iCount = 1
            Do While iCorrectPosArray(iCount) > 0
                iCount += 1
            Loop
        End If

        ' An empty target file name turns off all file output and the summary message; scoring and
        ' statistics still run.
        If sTargetResultsFile <> "" Then
            bIncludeID = True
        Else
            bIncludeID = False
        End If
        If bIncludeID Then swResultsFile = New IO.StreamWriter(sTargetResultsFile)
        For i = 1 To igLoadedTextFilesCount
            If igLoadedTextFilesPos(i) = 0 Or igLoadedTextFilesNeg(i) = 0 Then
                bClassCorrect = False
            Else
                bClassCorrect = True
            End If
            If bIncludeID Then swResultsFile.Write(igLoadedTextFilesPos(i) & vbTab & igLoadedTextFilesNeg(i) & vbTab & sgLoadedTextFilesRaw(i))

            ' TranslateComment fills sOriginal and sTranslation only when either report needs
            ' them.
            If bgReportTextConvertedFromTags Or bgReportTranslation Then
                TranslateComment(sgLoadedTextFilesTagged(i), sOriginal, sTranslation)
            End If
            If bgReportTaggedText And bIncludeID Then
                swResultsFile.Write(vbTab & sgLoadedTextFilesTagged(i))
            End If
            If bgReportTextConvertedFromTags And bIncludeID Then
                swResultsFile.Write(vbTab & sOriginal)
            End If
            If bgReportTranslation And bIncludeID Then
                swResultsFile.Write(vbTab & sTranslation)
            End If

            'SentiStrength
            If bgReportSentimentStrengthClassifications Then
                ' The predicted negative value is compared below with the negated gold value and
                ' stored negated for ROC, so the two use opposite signs.
                ssthEmotionDetectionTagged.DetectEmotionInText(sgLoadedTextFilesTagged(i), iPredictPos, iPredictNeg, sExplanation, sEmoticon, Nothing)
                If bIncludeID Then swResultsFile.Write(vbTab & iPredictPos & vbTab & iPredictNeg)
                If bgReportClassificationRationale And bIncludeID Then swResultsFile.Write(vbTab & sExplanation)

                'add data for ROC linear regression calculation
                If Not iCorrectPosArray Is Nothing AndAlso igLoadedTextFilesPos(i) > 0 Then
                    ' ROC rows are stored only for rows with a positive gold score, with the
                    ' predicted negative strength negated to the gold scale.
                    iCorrectPosArray(iCount) = igLoadedTextFilesPos(i)
                    iCorrectNegArray(iCount) = igLoadedTextFilesNeg(i)
                    iPredictPosArr(iCount) = iPredictPos
                    iPredictNegArr(iCount) = -iPredictNeg
                    iCount += 1
                End If

            End If
            If bIncludeID Then swResultsFile.WriteLine()

            'Add to results statistics
            If bClassCorrect Then
                ' Repeats the bClassCorrect test, so only rows with both gold values set reach the
                ' totals.
                If igLoadedTextFilesPos(i) <> 0 AndAlso igLoadedTextFilesNeg(i) <> 0 Then
                    iTotal += 1
                    If iPredictPos = igLoadedTextFilesPos(i) Then iTotalCorrectPos += 1
                    If iPredictNeg = -igLoadedTextFilesNeg(i) Then iTotalCorrectNeg += 1
                    ' Example: gold 3 and 2 with predictions 4 and -2. The positive score is
                    ' wrong, with absolute and signed differences of 1 and 1. The negative score
                    ' is correct, with |-2 + 2| = 0 and -(-2) - 2 = 0.
                    iTotalDiffPosAbs += Math.Abs(iPredictPos - igLoadedTextFilesPos(i))
                    iTotalDiffPos += iPredictPos - igLoadedTextFilesPos(i)
                    iTotalDiffNegAbs += Math.Abs(iPredictNeg + igLoadedTextFilesNeg(i))
                    iTotalDiffNeg += -iPredictNeg - igLoadedTextFilesNeg(i)
                End If
            End If
        Next
        If bIncludeID Then swResultsFile.Close()
        ' Format rounds percentages to one decimal place and averages to two, so 7 correct out of
        ' 9 shows as 77.8%.
        If iTotal > 0 Then sResultString = "Total correct pos: " & iTotalCorrectPos & " neg: " & iTotalCorrectNeg & " out of " & iTotal & " classifications " & vbCrLf _
                & "% correct pos: " & Format(100 * iTotalCorrectPos / iTotal, "0.0") & "% neg: " & Format(100 * iTotalCorrectNeg / iTotal, "0.0") & "%" & vbCrLf _
                & "Total absolute difference pos: " & iTotalDiffPosAbs & " neg: " & iTotalDiffNegAbs & vbCrLf _
                & "Average absolute difference pos: " & Format(iTotalDiffPosAbs / iTotal, "0.00") & " neg: " & Format(iTotalDiffNegAbs / iTotal, "0.00") & vbCrLf _
                & "Total predict-correct pos: " & iTotalDiffPos & " neg: " & iTotalDiffNeg & vbCrLf _
                & "Average difference pos: " & Format(iTotalDiffPos / iTotal, "0.00") & " neg: " & Format(iTotalDiffNeg / iTotal, "0.00")

        ' The summary is shown and logged only when output goes to a file and at least one row was
        ' scored.
        If iTotal > 0 And sTargetResultsFile <> "" Then
            MsgBox(sResultString)
            LogResultsIfInLogResultsMode(sTargetResultsFile, sResultString)
        End If
    End Sub

    ''' <summary>
    ''' File version of the scoring loop, returning the number of non-empty lines read; every
    ''' non-empty line, the first included, is treated as data. iTaggedColumn is 1-based. Gold
    ''' scores are read from the first two columns only when the tagged column is the fourth or
    ''' later, and a row enters the statistics only when both scores lie between 1 and 5 in
    ''' magnitude.
    ''' </summary>
    Public Function i_TranslateOrCategoriseAllCommentsInFile(ByRef sTaggedSourceFile As String, _
            ByVal iTaggedColumn As Integer, ByRef bCategoriseEmotion As Boolean, _
            ByRef sTargetResultsFile As String, _
            ByRef iTotalCorrectPos As Integer, ByRef iTotalCorrectNeg As Integer, _
            ByRef iTotalDiffPos As Integer, ByRef iTotalDiffNeg As Integer, _
            ByRef iTotalDiffPosAbs As Integer, ByRef iTotalDiffNegAbs As Integer, _
            ByRef iTotal As Integer, _
            ByRef iCorrectPosA() As Integer, ByRef iCorrectNegA() As Integer, _
            ByRef iPredictPosA() As Integer, ByRef iPredictNegA() As Integer) As Integer
        'tabs should be just before tagged text
        'returns statistics on the correct match, and the difference
        Dim sLine As String
        Dim sData() As String
        Dim sOriginal As String = ""
        Dim sTranslation As String = ""
        Dim sTaggedComment As String = ""
        Dim iPredictPos As Integer
        Dim iPredictNeg As Integer
        Dim sExplanation As String = ""
        Dim sEmoticon As String = ""
        Dim sResultString As String = ""
        Dim bClassCorrect As Boolean
        Dim bIncludeID As Boolean
        Dim iCorrectPos As Integer
        Dim iCorrectNeg As Integer
        Dim swResultsFile As IO.StreamWriter
        Dim srReader As New IO.StreamReader(sTaggedSourceFile)
        Dim iCount As Integer
        Dim iCount2 As Integer

        'count how many data points already in data for computing ROC for linear regression
        If Not iCorrectPosA Is Nothing Then
            ' Same append-after-existing-rows scan as in the loaded-data version.
            iCount2 = 1
            Do While iCorrectPosA(iCount2) > 0
                iCount2 += 1
            Loop
        End If

        If sTargetResultsFile <> "" Then
            bIncludeID = True
        Else
            bIncludeID = False
        End If
        If bIncludeID Then swResultsFile = New IO.StreamWriter(sTargetResultsFile)
        iTaggedColumn -= 1
        sLine = srReader.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then
                bClassCorrect = False
                iCorrectPos = 0
                ' Counted before parsing, so lines without gold scores or with too few columns
                ' still count towards the return value.
                iCount += 1 'count lines read in
                If sLine.IndexOf(vbTab) >= 0 Then
                    sData = sLine.Split(vbTab)
                    If iTaggedColumn <= UBound(sData) Then
                        sTaggedComment = sData(iTaggedColumn)
                        If iTaggedColumn > 2 Then
                            Try
                                ' Val accepts any text and returns 0 for non-numbers. CInt throws
                                ' only when the value is outside the Integer range, and that row
                                ' is then left out of the statistics.
                                iCorrectPos = CInt(Val(sData(0)))
                                iCorrectNeg = CInt(Val(sData(1)))
                                bClassCorrect = True
                            Catch ex As Exception
                                iCorrectPos = 1
                                iCorrectNeg = 1
                                bClassCorrect = False
                            End Try
                        End If
                    Else
                        sTaggedComment = sData(UBound(sData))
                    End If
                    ' The results line starts with the source line minus its last column, normally
                    ' the tagged text, so report columns follow the original data. A four-column
                    ' row of scores 3 and 2, the text and its tags starts its results with the
                    ' first three columns.
                    If bIncludeID Then swResultsFile.Write(sLine.Substring(0, sLine.LastIndexOf(vbTab)))
                Else
                    sTaggedComment = sLine
                    ' A line without tabs is copied whole, since it is itself the tagged text.
                    If bIncludeID Then swResultsFile.Write(sLine)
                End If

                If bgReportTextConvertedFromTags Or bgReportTranslation Then
                    TranslateComment(sTaggedComment, sOriginal, sTranslation)
                End If
                If bgReportTaggedText And bIncludeID Then
                    swResultsFile.Write(vbTab & sTaggedComment)
                End If
                If bgReportTextConvertedFromTags And bIncludeID Then
                    swResultsFile.Write(vbTab & sOriginal)
                End If
                If bgReportTranslation And bIncludeID Then
                    swResultsFile.Write(vbTab & sTranslation)
                End If

                'SentiStrength
                If bgReportSentimentStrengthClassifications Then
                    ssthEmotionDetectionTagged.DetectEmotionInText(sTaggedComment, iPredictPos, iPredictNeg, sExplanation, sEmoticon, Nothing)
                    If bIncludeID Then swResultsFile.Write(vbTab & iPredictPos & vbTab & iPredictNeg)
                    If bgReportClassificationRationale And bIncludeID Then
                        Try
                            ' Errors while writing the explanation are ignored so that the rest of
                            ' the line and the file still get written.
                            swResultsFile.Write(vbTab & sExplanation)
                        Catch
                        End Try
                    End If

                    'add data for ROC linear regression calculation
                    If Not iCorrectPosA Is Nothing AndAlso iCorrectPos > 0 Then
                        iCorrectPosA(iCount2) = iCorrectPos
                        iCorrectNegA(iCount2) = iCorrectNeg
                        iPredictPosA(iCount2) = iPredictPos
                        iPredictNegA(iCount2) = -iPredictNeg
                        iCount2 += 1
                    End If

                End If
                If bIncludeID Then swResultsFile.WriteLine()

                'Add to results statistics
                If bClassCorrect Then
                    ' Only gold values with magnitude 1 to 5 are scored; the Catch above has
                    ' already cleared bClassCorrect for rows that failed to parse.
                    If iCorrectPos > 0 AndAlso Math.Abs(iCorrectNeg) > 0 _
                            AndAlso iCorrectPos < 6 AndAlso Math.Abs(iCorrectNeg) < 6 Then
                        iTotal += 1
                        If iPredictPos = iCorrectPos Then iTotalCorrectPos += 1
                        If iPredictNeg = -iCorrectNeg Then iTotalCorrectNeg += 1
                        iTotalDiffPosAbs += Math.Abs(iPredictPos - iCorrectPos)
                        iTotalDiffPos += iPredictPos - iCorrectPos
                        iTotalDiffNegAbs += Math.Abs(iPredictNeg + iCorrectNeg)
                        iTotalDiffNeg += -iPredictNeg - iCorrectNeg
                    End If
                End If
            Else
                ' Blank source lines reappear as blank lines in the results file.
                If bIncludeID Then swResultsFile.WriteLine(sLine)
            End If
            sLine = srReader.ReadLine
        End While
        srReader.Close()
        If bIncludeID Then swResultsFile.Close()

        If iTotal > 0 Then sResultString = "Total correct pos: " & iTotalCorrectPos & " neg: " & iTotalCorrectNeg & " out of " & iTotal & " classifications " & vbCrLf _
                & "% correct pos: " & Format(100 * iTotalCorrectPos / iTotal, "0.0") & "% neg: " & Format(100 * iTotalCorrectNeg / iTotal, "0.0") & "%" & vbCrLf _
                & "Total absolute difference pos: " & iTotalDiffPosAbs & " neg: " & iTotalDiffNegAbs & vbCrLf _
                & "Average absolute difference pos: " & Format(iTotalDiffPosAbs / iTotal, "0.00") & " neg: " & Format(iTotalDiffNegAbs / iTotal, "0.00") & vbCrLf _
                & "Total predict-correct pos: " & iTotalDiffPos & " neg: " & iTotalDiffNeg & vbCrLf _
                & "Average difference pos: " & Format(iTotalDiffPos / iTotal, "0.00") & " neg: " & Format(iTotalDiffNeg / iTotal, "0.00")

        If iTotal > 0 And sTargetResultsFile <> "" Then
            MsgBox(sResultString)
            LogResultsIfInLogResultsMode(sTargetResultsFile, sResultString)
        End If

        ' The return value counts lines read, not rows scored; iTotal holds the scored count.
        i_TranslateOrCategoriseAllCommentsInFile = iCount
    End Function

    ''' <summary>
    ''' Appends the given results to a log file in the application's startup folder, together with
    ''' the date, time, file name, the two combine methods and the current option list, but only
    ''' when twitter.bgLogResults is set. Any exception while logging is swallowed, so logging never
    ''' interrupts scoring.
    ''' </summary>
    Public Sub LogResultsIfInLogResultsMode(ByRef sFileName As String, ByRef sResults As String)
        If Not twitter.bgLogResults Then Exit Sub
        Try
            Dim swLog As New IO.StreamWriter(Windows.Forms.Application.StartupPath & "\SentiStrengthResultsLog.txt", True)
            ' Date and time use the long formats of the current culture, and the file name follows
            ' the time with no separator.
            swLog.WriteLine(Format(Now(), "Long Date") & " " & Format(Now(), "Long Time") & sFileName)
            ' Any method other than the average constant is logged as the max setting.
            If igEmotionSentenceCombineMethod = EmotionSentenceCombineAverage Then
                swLog.WriteLine("EmotionSentenceCombineMethod =EmotionSentenceCombineAverage")
            Else
                swLog.WriteLine("EmotionSentenceCombineMethod =EmotionSentenceCombineMax")
            End If
            If igEmotionParagraphCombineMethod = EmotionParagraphCombineAverage Then
                swLog.WriteLine("EmotionParagraphCombineMethod =EmotionParagraphCombineAverage")
            Else
                swLog.WriteLine("EmotionParagraphCombineMethod =EmotionParagraphCombineMax")
            End If
            swLog.WriteLine(ssthEmotionDetectionTagged.s_ListCurrentOptions())
            swLog.WriteLine(sResults)
            swLog.WriteLine()
            swLog.Close()
        Catch ex As Exception

        End Try
    End Sub

    'Remove tagging for <br> <w> <e> and <p> tags
    Public Sub TranslateComment(ByRef sTaggedComment As String, ByRef sOriginalComment As String, _
            ByRef sTranslatedComment As String)
        ' Rebuilds two plain texts from tagged text. sOriginalComment restores what was typed,
        ' while sTranslatedComment uses each tag's equiv form with slang replaced by standard
        ' words. Text outside tags is copied to both, "<br>" is kept in both, and emoticons appear
        ' as typed. Example, with "good" absent from the slang table: <w equiv="good"
        ' em="ooo">goooood</w><p>!</p><br> gives the original "goooood!<br>" and the translation
        ' "good!" once the trailing break is removed.
        Dim i As Integer
        Dim sPiece As String = ""
        Dim sPunct As String = ""
        Dim sEm As String = ""
        Dim iLength As Integer = sTaggedComment.Length - 1
        Dim sCurrentChar As String = ""

        ' Both outputs are cleared first, since the pieces below are appended to them.
        If sOriginalComment <> "" Then sOriginalComment = ""
        If sTranslatedComment <> "" Then sTranslatedComment = ""

        If sTaggedComment = "" Then Exit Sub
        ' The loop stops before the last character; a single leftover trailing character is copied
        ' after the loop.
        While i < iLength
            sCurrentChar = sTaggedComment.Substring(i, 1)
            If sCurrentChar = "<" Then
                sCurrentChar = sTaggedComment.Substring(i + 1, 1)
                Select Case sCurrentChar
                    Case "w"
                        ' The helpers move i past the closing tag. When a closing tag is missing
                        ' they move it past the end, which ends the loop.
                        Call GetWordFromTaggedText(sTaggedComment, i, sPiece, sPunct, sEm)
                        sOriginalComment &= sPiece
                        ' Only the translation goes through the slang table, after equiv has
                        ' replaced the typed spelling.
                        ReplaceWithEquivalentMySpaceWord(sPunct)
                        sTranslatedComment &= sPunct
                    Case "p"
                        Call GetPunctuationFromTaggedText(sTaggedComment, i, sPiece, sPunct, sEm)
                        sOriginalComment &= sPiece
                        sTranslatedComment &= sPunct
                    Case "b", "B"
                        'assume has to be <br>
                        If i < iLength - 2 AndAlso sTaggedComment.Substring(i + 2, 2).ToLower = "r>" Then
                            ' Recognises "<br>" in any letter case but writes it back in lower
                            ' case.
                            sOriginalComment &= "<br>"
                            sTranslatedComment &= "<br>"
                            ' Together with the increment below, this moves i over all four
                            ' characters of the break.
                            i += 3
                        Else
                            MsgBox("Error or unknown tag at" & vbCrLf & sTaggedComment.Substring(i))
                            i += 1
                        End If
                        i += 1
                    Case "e"
                        Call GetEmoticonFromTaggedText(sTaggedComment, i, sPiece, sEm)
                        sOriginalComment &= sPiece
                        sTranslatedComment &= sPiece
                    Case Else
                        ' An unrecognised tag, including an upper-case <W>, shows the rest of the
                        ' text and then skips only the '<', so the tag's remaining characters are
                        ' copied as plain text.
                        MsgBox("Error or unknown tag at" & vbCrLf & sTaggedComment.Substring(i))
                        i += 1
                End Select
            Else
                sOriginalComment &= sCurrentChar
                sTranslatedComment &= sCurrentChar
                i += 1
            End If
        End While
        ' Copies a final character the loop did not reach, so text ending outside a tag is not
        ' truncated.
        If i <= iLength Then
            sCurrentChar = sTaggedComment.Substring(i)
            sOriginalComment &= sCurrentChar
            sTranslatedComment &= sCurrentChar
        End If
        'remove end <br>
        Do While sTranslatedComment.Length > 4 AndAlso sTranslatedComment.LastIndexOf("<br>") = sTranslatedComment.Length - 4
            ' Removes every trailing "<br>" from the translation only; the original keeps them.
            ' The length test needs more than four characters, so a translation of exactly "<br>"
            ' is kept.
            sTranslatedComment = sTranslatedComment.Substring(0, sTranslatedComment.Length - 4)
        Loop
    End Sub

    ''' <summary>
    ''' Reads one &lt;w&gt; tag starting at iPos. The raw word lies between the last '&gt;' before
    ''' "&lt;/w&gt;" and that closing tag. The equiv and em values are taken only when found before
    ''' the opening tag's end, so an attribute in a later tag is never used. On return, iPos points
    ''' just past "&lt;/w&gt;", or past the end of the text when there is no closing tag. Example:
    ''' for &lt;w equiv="good" em="ooo"&gt;goooood&lt;/w&gt; at 0, the opening tag ends at 24 and
    ''' the closing tag is at 32, giving "goooood", "good", "ooo" and iPos 36.
    ''' </summary>
    Public Sub GetWordFromTaggedText(ByRef sTagged As String, ByRef iPos As Integer, _
            ByRef sOriginalWord As String, ByRef sTranslatedWord As String, ByRef sEmphasisInWord As String)
        Dim i As Integer
        Dim j As Integer
        Dim iEndTagPos As Integer
        Dim iStartTagPos As Integer

        If sOriginalWord <> "" Then sOriginalWord = ""
        If sEmphasisInWord <> "" Then sEmphasisInWord = ""
        If sTranslatedWord <> "" Then sTranslatedWord = ""
        iEndTagPos = sTagged.IndexOf("</w>", iPos + 3)
        ' Searching backwards from the closing tag finds the end of this word's opening tag, even
        ' though attribute values vary in length.
        If iEndTagPos > 0 Then iStartTagPos = sTagged.LastIndexOf(">", iEndTagPos - 1)
        If iStartTagPos > 0 Then
            sOriginalWord = sTagged.Substring(iStartTagPos + 1, iEndTagPos - iStartTagPos - 1)
            sTranslatedWord = sOriginalWord
            i = sTagged.IndexOf("equiv=""", iPos + 2)
            ' Requiring i above 0 and before the opening tag's end ensures the attribute belongs
            ' to this tag; i is then moved past equiv=" to the value's first character.
            If i > 0 AndAlso i < iStartTagPos Then
                i += 7
                j = sTagged.IndexOf("""", i + 1)
                If j > 0 Then
                    sTranslatedWord = sTagged.Substring(i, j - i)
                End If
            End If
            i = sTagged.IndexOf("em=""", iPos + 3)
            If i > 0 AndAlso i < iStartTagPos Then
                i += 4
                j = sTagged.IndexOf("""", i + 1)
                If j > 0 Then
                    sEmphasisInWord = sTagged.Substring(i, j - i)
                End If
            End If
            iPos = iEndTagPos + 4
        Else
            iPos = sTagged.Length + 1
        End If
    End Sub

    ''' <summary>
    ''' Reads one &lt;e&gt; tag in the same way as GetWordFromTaggedText, returning the emoticon as
    ''' typed and its em value, and moves iPos past "&lt;/e&gt;", or past the end of the text if it
    ''' is missing. Emoticon tags have no equiv, so the typed form is the only text.
    ''' </summary>
    Public Sub GetEmoticonFromTaggedText(ByRef sTagged As String, ByRef iPos As Integer, _
            ByRef sOriginaleEmo As String, ByRef sEmphasisInEmo As String)
        Dim i As Integer
        Dim j As Integer
        Dim iEndTagPos As Integer
        Dim iStartTagPos As Integer

        If sOriginaleEmo <> "" Then sOriginaleEmo = ""
        If sEmphasisInEmo <> "" Then sEmphasisInEmo = ""
        iEndTagPos = sTagged.IndexOf("</e>", iPos + 2)
        If iEndTagPos > 0 Then iStartTagPos = sTagged.LastIndexOf(">", iEndTagPos - 1)
        If iStartTagPos > 0 Then
            sOriginaleEmo = sTagged.Substring(iStartTagPos + 1, iEndTagPos - iStartTagPos - 1)
            i = sTagged.IndexOf("em=""", iPos + 3)
            If i > 0 AndAlso i < iStartTagPos Then
                i += 4
                j = sTagged.IndexOf("""", i + 1)
                If j > 0 Then
                    sEmphasisInEmo = sTagged.Substring(i, j - i)
                End If
            End If
            iPos = iEndTagPos + 4
        Else
            iPos = sTagged.Length + 1
        End If
    End Sub

    ''' <summary>
    ''' Reads one &lt;p&gt; tag exactly as GetWordFromTaggedText reads a word, returning the typed
    ''' punctuation, its equiv form and its em value. For "!!!" as tagged by s_PunctuationTag this
    ''' gives "!!!", "!" and "!!"; a single mark has no equiv, so both texts are the mark itself.
    ''' </summary>
    Public Sub GetPunctuationFromTaggedText(ByRef sTagged As String, ByRef iPos As Integer, _
           ByRef sOriginal As String, ByRef sTranslated As String, ByRef sEmphasis As String)
        Dim i As Integer
        Dim j As Integer
        Dim iEndTagPos As Integer
        Dim iStartTagPos As Integer

        If sOriginal <> "" Then sOriginal = ""
        If sEmphasis <> "" Then sEmphasis = ""
        If sTranslated <> "" Then sTranslated = ""
        iEndTagPos = sTagged.IndexOf("</p>", iPos + 3)
        If iEndTagPos > 0 Then iStartTagPos = sTagged.LastIndexOf(">", iEndTagPos - 1)
        If iStartTagPos > 0 Then
            sOriginal = sTagged.Substring(iStartTagPos + 1, iEndTagPos - iStartTagPos - 1)
            sTranslated = sOriginal
            i = sTagged.IndexOf("equiv=""", iPos + 2)
            If i > 0 AndAlso i < iStartTagPos Then
                i += 7
                j = sTagged.IndexOf("""", i + 1)
                If j > 0 Then
                    sTranslated = sTagged.Substring(i, j - i)
                End If
            End If
            i = sTagged.IndexOf("em=""", iPos + 3)
            If i > 0 AndAlso i < iStartTagPos Then
                i += 4
                j = sTagged.IndexOf("""", i + 1)
                If j > 0 Then
                    sEmphasis = sTagged.Substring(i, j - i)
                End If
            End If
            iPos = iEndTagPos + 4
        Else
            iPos = sTagged.Length + 1
        End If
    End Sub

    'convert orignal to standard text, based on MySPace table
    Public Sub ReplaceWithEquivalentMySpaceWord(ByRef sWord As String)
        ' Replaces sWord with its standard form when it appears in the slang column of the table
        ' loaded by InitialiseSlangLookupTable. An empty table, or a word that is not found,
        ' leaves it unchanged.
        Dim iFoundPos As Integer

        If igMySpaceWordCount > 0 Then
            ' A positive result is the 1-based index shared by sgMySpaceWord and
            ' sgMySpaceStandardWord.
            iFoundPos = modFind.i_FindStringPositionInSortedArray(sWord, sgMySpaceWord, 1, igMySpaceWordCount)
            If iFoundPos > 0 Then
                sWord = sgMySpaceStandardWord(iFoundPos)
            End If
        End If
    End Sub
End Module
