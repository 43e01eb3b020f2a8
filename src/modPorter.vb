' Reduces English words to stems by stripping and rewriting suffixes in five passes. Entry points
' take a single word or a space-separated phrase and rewrite it in place, or return a stemmed
' copy. The first call fills the module's suffix tables, which every later pass reads. Each pass
' tests endings with b_WordEndsWith and allows a change only when the measure of the remaining
' stem is high enough; that measure is counted from a pattern of "v" and "c" letters built by
' s_ReturnCVCpattern. The passes run in order, each working on the word the previous one left.
Partial Module modPorter

    ''' <summary>
    ''' Four rows of ending and replacement for plural endings, tried in row order so that longer
    ''' endings win.
    ''' </summary>
    Dim step1a(3, 1) As String
    ''' <summary>
    ''' Twenty-one rows: column 0 holds the ending sought and column 1 what replaces it.
    ''' </summary>
    Dim step2(20, 1) As String
    Dim step3(6, 1) As String
    ''' <summary>
    ''' These endings are removed outright in step 4, so the table needs no replacement column.
    ''' </summary>
    Dim step4(18) As String
    ''' <summary>
    ''' Set once the tables are filled, so they are built only on the first stemming call.
    ''' </summary>
    Dim bgGlobalArraysInitialised As Boolean = False

    Public Sub PorterInitialiseGlobalArrays()
        'STEP 1a
        step1a(0, 0) = "sses" : step1a(0, 1) = "ss"
        step1a(1, 0) = "ies" : step1a(1, 1) = "i"
        step1a(2, 0) = "ss" : step1a(2, 1) = "ss"
        step1a(3, 0) = "s" : step1a(3, 1) = ""

        'STEP 2
        step2(0, 0) = "ational" : step2(0, 1) = "ate"
        step2(1, 0) = "tional" : step2(1, 1) = "tion"
        step2(2, 0) = "enci" : step2(2, 1) = "ence"
        step2(3, 0) = "anci" : step2(3, 1) = "ance"
        step2(4, 0) = "izer" : step2(4, 1) = "ize"
        step2(5, 0) = "bli" : step2(5, 1) = "ble"
        step2(6, 0) = "alli" : step2(6, 1) = "al"
        step2(7, 0) = "entli" : step2(7, 1) = "ent"
        step2(8, 0) = "eli" : step2(8, 1) = "e"
        step2(9, 0) = "ousli" : step2(9, 1) = "ous"
        step2(10, 0) = "ization" : step2(10, 1) = "ize"
        step2(11, 0) = "ation" : step2(11, 1) = "ate"
        step2(12, 0) = "ator" : step2(12, 1) = "ate"
        step2(13, 0) = "alism" : step2(13, 1) = "al"
        step2(14, 0) = "iveness" : step2(14, 1) = "ive"
        step2(15, 0) = "fulness" : step2(15, 1) = "ful"
        step2(16, 0) = "ousness" : step2(16, 1) = "ous"
        step2(17, 0) = "aliti" : step2(17, 1) = "al"
        step2(18, 0) = "iviti" : step2(18, 1) = "ive"
        step2(19, 0) = "biliti" : step2(19, 1) = "ble"
        step2(20, 0) = "logi" : step2(20, 1) = "log"

        'STEP 3
        step3(0, 0) = "icate" : step3(0, 1) = "ic"
        step3(1, 0) = "ative" : step3(1, 1) = ""
        step3(2, 0) = "alize" : step3(2, 1) = "al"
        step3(3, 0) = "iciti" : step3(3, 1) = "ic"
        step3(4, 0) = "ical" : step3(4, 1) = "ic"
        step3(5, 0) = "ful" : step3(5, 1) = ""
        step3(6, 0) = "ness" : step3(6, 1) = ""

        'STEP 4
        step4(0) = "al"
        step4(1) = "ance"
        step4(2) = "ence"
        step4(3) = "er"
        step4(4) = "ic"
        step4(5) = "able"
        step4(6) = "ible"
        step4(7) = "ant"
        step4(8) = "ement"
        step4(9) = "ment"
        step4(10) = "ent"
        step4(11) = "ion"
        step4(12) = "ou"
        step4(13) = "ism"
        step4(14) = "ate"
        step4(15) = "iti"
        step4(16) = "ous"
        step4(17) = "ive"
        step4(18) = "ize"

    End Sub


    ''' <summary>
    ''' Rewrites sWord in place, and fills the tables itself so callers need not. Words whose
    ''' trimmed length is 2 or less pass through unchanged. Longer words go through all five steps
    ''' in order, each step seeing the previous step's output.
    ''' </summary>
    Public Sub PorterAlgorithm(ByRef sWord As String)
        On Error Resume Next

        If bgGlobalArraysInitialised = False Then
            PorterInitialiseGlobalArrays()
            bgGlobalArraysInitialised = True
        End If

        'x.x Check any assumptions about the word - to date just length
        If Len(Trim(sWord)) > 2 Then
            'x. Perform the Porter algorithm
            PorterAlgorithmStep1(sWord)
            PorterAlgorithmStep2(sWord)
            PorterAlgorithmStep3(sWord)
            PorterAlgorithmStep4(sWord)
            PorterAlgorithmStep5(sWord)
        End If

    End Sub

    ''' <summary>
    ''' Stems each space-separated word and rebuilds the phrase with single spaces, so "running
    ''' dogs" becomes "run dog". A phrase with no space, or whose first space is at index 0, is
    ''' stemmed as one word. Empty parts from consecutive spaces stay empty but each still adds a
    ''' space, and the final Trim drops only leading and trailing spaces.
    ''' </summary>
    Public Sub PorterAlgorithmWordList(ByRef sPhrase As String)
        Dim sParts As String()
        If sPhrase.IndexOf(" ") > 0 Then
            sParts = sPhrase.Split(" "c)
            sPhrase = ""
            For Each sWord As String In sParts
                PorterAlgorithm(sWord)
                sPhrase &= " " & sWord
            Next sWord
            sPhrase = sPhrase.Trim(" "c)
        Else
            PorterAlgorithm(sPhrase)
        End If
    End Sub

    ''' <summary>
    ''' sWord is passed by value, so the caller's string is untouched and the stem comes back as the
    ''' result.
    ''' </summary>
    Public Function s_PorterAlgorithm(ByVal sWord As String) As String

        PorterAlgorithm(sWord)

        Return sWord

    End Function

    ''' <summary>
    ''' Step 1a removes plural endings (sses, ies, ss, s). Step 1b removes eed (to ee, when the stem's
    ''' measure is above 0), or ed and ing when the stem holds a vowel, then tidies the stem: at, bl
    ''' and iz gain an e, a double consonant other than l, s or z loses one letter, and a
    ''' consonant-vowel-consonant stem of measure 1 gains an e. Step 1c turns a final y into i when
    ''' the stem holds a vowel. For example "caresses" gives "caress", "agreed" "agree", "hopping"
    ''' "hop", "filing" "file" and "happy" "happi".
    ''' </summary>
    Private Sub PorterAlgorithmStep1(ByRef sWord As String)
        On Error Resume Next
        Dim i As Integer
        Dim sTemp As String
        Dim bEdOrIngRemoved As Boolean = False

        'Step 1a: the first (longest) matching plural ending is replaced
        For i = 0 To 3
            ' Row order matters here: "ss" maps to itself, so a word such as "caress" matches that
            ' row and stops before the "s" row could strip its last letter.
            If b_WordEndsWith(sWord, step1a(i, 0)) = True Then
                sWord = s_TrimWordEnd(sWord, Len(step1a(i, 0))) & step1a(i, 1)
                Exit For
            End If
        Next i

        'Step 1b
        If b_WordEndsWith(sWord, "eed") = True Then
            sTemp = s_TrimWordEnd(sWord, 3)
            If i_VowelConsontantSwapCountMeasure(sTemp) > 0 Then sWord = sTemp & "ee"
        ElseIf b_WordEndsWith(sWord, "ed") = True Then
            sTemp = s_TrimWordEnd(sWord, 2)
            If b_WordContainsVowel(sTemp) Then
                sWord = sTemp
                bEdOrIngRemoved = True
            End If
        ElseIf b_WordEndsWith(sWord, "ing") = True Then
            sTemp = s_TrimWordEnd(sWord, 3)
            If b_WordContainsVowel(sTemp) Then
                sWord = sTemp
                bEdOrIngRemoved = True
            End If
        End If

        ' This tidy-up runs only after ed or ing was actually removed, not after an eed rewrite.
        If bEdOrIngRemoved Then
            If b_WordEndsWith(sWord, "at") Or b_WordEndsWith(sWord, "bl") Or b_WordEndsWith(sWord, "iz") Then
                sWord = sWord & "e"
            ElseIf b_WordEndsInDoubleConsonant(sWord) AndAlso Not (b_WordEndsWith(sWord, "l") Or b_WordEndsWith(sWord, "s") Or b_WordEndsWith(sWord, "z")) Then
                sWord = s_TrimWordEnd(sWord, 1)
            ElseIf i_VowelConsontantSwapCountMeasure(sWord) = 1 AndAlso b_WordEndsCVCSpecial(sWord) Then
                sWord = sWord & "e"
            End If
        End If

        'Step 1c
        If b_WordEndsWith(sWord, "y") = True Then
            sTemp = s_TrimWordEnd(sWord, 1)
            If b_WordContainsVowel(sTemp) Then sWord = sTemp & "i"
        End If
    End Sub

    ''' <summary>
    ''' Replaces the first (longest) matching step2 suffix when the stem before it has a measure
    ''' above 0: "relational" gives "relate" but "rational" stays.
    ''' </summary>
    Private Sub PorterAlgorithmStep2(ByRef sWord As String)
        On Error Resume Next
        Dim i As Integer
        Dim sTemp As String
        For i = 0 To 20
            If b_WordEndsWith(sWord, step2(i, 0)) = True Then
                sTemp = s_TrimWordEnd(sWord, Len(step2(i, 0)))
                If i_VowelConsontantSwapCountMeasure(sTemp) > 0 Then sWord = sTemp & step2(i, 1)
                ' The loop stops at the first ending found even when the measure test fails. A
                ' shorter row listed later, such as "tional" after "ational", is therefore never
                ' tried on the same word.
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Replaces the first matching step3 suffix when the stem before it has a measure above 0:
    ''' "hopeful" gives "hope" and "goodness" "good".
    ''' </summary>
    Private Sub PorterAlgorithmStep3(ByRef sWord As String)
        On Error Resume Next
        Dim i As Integer
        Dim sTemp As String
        For i = 0 To 6
            If b_WordEndsWith(sWord, step3(i, 0)) = True Then
                sTemp = s_TrimWordEnd(sWord, Len(step3(i, 0)))
                If i_VowelConsontantSwapCountMeasure(sTemp) > 0 Then sWord = sTemp & step3(i, 1)
                ' As in step 2, the first matching ending ends the search whether or not it was
                ' replaced.
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Removes the first matching step4 ending when the stem left before it has a measure above 1.
    ''' Row order decides overlaps: "cement" matches "ement" with stem "c" of measure 0, so nothing
    ''' is removed and "ment" is never tried. "replacement" leaves "replac", whose measure is 2, so
    ''' the ending goes.
    ''' </summary>
    Private Sub PorterAlgorithmStep4(ByRef sWord As String)
        On Error Resume Next
        Dim i As Integer
        Dim sTemp As String
        For i = 0 To 18
            If b_WordEndsWith(sWord, step4(i)) = True Then
                sTemp = s_TrimWordEnd(sWord, Len(step4(i)))
                If i_VowelConsontantSwapCountMeasure(sTemp) > 1 Then
                    ' Only the "ion" row reaches this branch, since no earlier row ends in ion. It
                    ' is removed only after s or t, so "adoption" gives "adopt".
                    If b_WordEndsWith(sWord, "ion") Then
                        If b_WordEndsWith(sTemp, "s") Or b_WordEndsWith(sTemp, "t") Then
                            sWord = s_TrimWordEnd(sWord, Len(step4(i)))
                        End If
                    Else
                        sWord = s_TrimWordEnd(sWord, Len(step4(i)))
                    End If
                End If
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Drops a final e when the stem before it has a measure above 1, or a measure of 1 without a
    ''' closing consonant-vowel-consonant. So "probate" gives "probat" and "cease" gives "ceas". A
    ''' final double l then loses one letter when the word's measure is above 1, so "controll" gives
    ''' "control".
    ''' </summary>
    Private Sub PorterAlgorithmStep5(ByRef sWord As String)
        On Error Resume Next
        Dim sTemp As String

        If b_WordEndsWith(sWord, "e") = True Then
            sTemp = s_TrimWordEnd(sWord, 1)
            If i_VowelConsontantSwapCountMeasure(sTemp) > 1 Then
                sWord = s_TrimWordEnd(sWord, 1)
            ElseIf i_VowelConsontantSwapCountMeasure(sTemp) = 1 Then
                If b_WordEndsCVCSpecial(sTemp) = False Then
                    sWord = s_TrimWordEnd(sWord, 1)
                End If
            End If
        End If

        If i_VowelConsontantSwapCountMeasure(sWord) > 1 Then
            If b_WordEndsInDoubleConsonant(sWord) AndAlso b_WordEndsWith(sWord, "l") Then
                sWord = s_TrimWordEnd(sWord, 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Compares with StrComp's default binary mode, so the test is case-sensitive. The word must be
    ''' strictly longer than the ending, so a word equal to the ending never matches, and any match
    ''' leaves a stem of at least one letter.
    ''' </summary>
    Private Function b_WordEndsWith(ByRef sWord As String, ByRef sEnd As String) As Boolean
        On Error Resume Next
        Dim iWordLength As Integer
        Dim iEndLength As Integer
        Dim sTest As String
        iWordLength = Len(sWord)
        iEndLength = Len(sEnd)
        If iWordLength <= iEndLength Then
            Return False
        Else
            sTest = Right(sWord, iEndLength)
            If StrComp(sTest, sEnd) = 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' True when the letter pattern holds at least one "v", so a y after a consonant counts as a
    ''' vowel here.
    ''' </summary>
    Private Function b_WordContainsVowel(ByRef sWord As String) As Boolean
        Dim sCVC As String
        If Len(sWord) >= 0 Then
            sCVC = s_ReturnCVCpattern(sWord)
            If InStr(sCVC, "v") = 0 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when the last two letters are the same and are not a doubled a, e, i, o or u. For "yy"
    ''' the result depends on the letter before it: true after a vowel, false after any other
    ''' letter, and true when the word is just "yy".
    ''' </summary>
    Private Function b_WordEndsInDoubleConsonant(ByRef sWord As String) As Boolean
        On Error Resume Next
        Dim sTemp As String
        Dim sLetterBeforeYY As String
        If Len(sWord) >= 2 Then
            sTemp = Right(sWord, 2)
            If sTemp.Substring(0, 1) = sTemp.Substring(1, 1) Then
                If sTemp = "aa" OrElse sTemp = "ee" OrElse sTemp = "ii" OrElse sTemp = "oo" OrElse sTemp = "uu" Then
                    Return False
                ElseIf sTemp = "yy" Then
                    If Len(sWord) > 2 Then
                        sLetterBeforeYY = Left(Right(sWord, 3), 1)
                        If sLetterBeforeYY = "a" Or sLetterBeforeYY = "e" Or sLetterBeforeYY = "i" Or sLetterBeforeYY = "o" Or sLetterBeforeYY = "u" Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when the pattern ends in "cvc" and the last letter is not w, x or y, so "hop" qualifies
    ''' but "snow" does not. Words under three letters never qualify.
    ''' </summary>
    Private Function b_WordEndsCVCSpecial(ByRef sWord As String) As Boolean
        On Error Resume Next
        Dim sTemp As String
        If Len(sWord) >= 3 Then
            sTemp = s_ReturnCVCpattern(sWord)
            If Right(sTemp, 3) = "cvc" Then
                sTemp = sWord.Substring(sWord.Length - 1, 1)
                If sTemp = "w" Or sTemp = "x" Or sTemp = "y" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns sWord with its last iLength characters removed.
    ''' </summary>
    Private Function s_TrimWordEnd(ByRef sWord As String, ByRef iLength As Integer) As String
        On Error Resume Next
        Dim sReturn As String
        sReturn = Left(sWord, Len(sWord) - iLength)
        Return sReturn
    End Function

    ''' <summary>
    ''' Counts each switch from a vowel run to a consonant, the measure used by the step tests.
    ''' Traced on "troubles", pattern "ccvvccvc": the flag is set at the first v, the b after "ou"
    ''' counts 1 and clears it, the e sets it again, and the final s counts 2. Leading consonants
    ''' and a trailing vowel run add nothing.
    ''' </summary>
    Private Function i_VowelConsontantSwapCountMeasure(ByRef sWord As String) As Integer
        On Error Resume Next
        Dim sCVC As String
        Dim iLast As Integer
        Dim j As Integer
        Dim sCh As String
        Dim iConsonantCount As Integer
        Dim bVowelFlag As Boolean = False
        iConsonantCount = 0
        If Len(sWord) = 0 Then
            Return 0
        Else
            sCVC = s_ReturnCVCpattern(sWord)
            iLast = sCVC.Length
            For j = 0 To iLast - 1
                sCh = sCVC.Substring(j, 1)
                ' Once a vowel has set the flag, it stays set through further vowels until a
                ' consonant closes the run.
                If sCh = "v" Or bVowelFlag = True Then
                    bVowelFlag = True
                    If sCh = "c" Then
                        iConsonantCount += 1
                        bVowelFlag = False
                    End If
                End If
            Next j
            Return iConsonantCount
        End If
    End Function

    Private Function s_ReturnCVCpattern(ByRef sWord As String) As String
        'this function converts all characters to either "v" or "c" dependant upon whether the character is a vowel or not
        Dim sResults As String
        Dim sCh As String
        Dim j As Integer
        Dim iLast As Integer
        iLast = sWord.Length

        For j = 0 To iLast - 1
            sCh = sWord.Substring(j, 1)
            ' Only lower-case a, e, i, o and u are vowels, so capitals fall into the consonant
            ' branch.
            If sCh = "a" Or sCh = "e" Or sCh = "i" Or sCh = "o" Or sCh = "u" Then
                sResults &= "v"
            ElseIf sCh = "y" Then
                ' A y is a consonant at the start of the word or right after a vowel, and a vowel
                ' after any other letter. So "toy" gives "cvc" and "by" gives "cv".
                If j > 0 Then
                    sCh = sWord.Substring(j - 1, 1)
                    If sCh = "a" Or sCh = "e" Or sCh = "i" Or sCh = "o" Or sCh = "u" Then
                        sResults &= "c"
                    Else
                        sResults &= "v"
                    End If
                Else
                    sResults &= "c"
                End If
            Else
                sResults &= "c"
            End If
        Next j

        Return sResults

    End Function

End Module
