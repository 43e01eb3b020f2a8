''' <summary>
''' Scores tagged text for positive strength 1 to 5 and negative strength -1 to -5, using lexicons
''' read from tab-separated files into module-level arrays filled from index 1, each with a count
''' and a capacity. DetectEmotionInText cuts the text at "&lt;br&gt;" into sentences, and
''' DetectEmotionInSentence turns the per-word scores from GetEmotionWordList into one pair per
''' sentence. The sentence pairs are then combined by maximum or average, as the global settings
''' choose. The Initialise routines must fill the tables first, and each skips reloading once loaded
''' unless overridden. Batch routines fetch missing lexicon files, then score each item in a folder
''' of .xml files into tab-separated output rows.
''' </summary>
Module ssthEmotionDetectionTagged

    ''' <summary>
    ''' Every lexicon path in this module is built by plain concatenation with this folder, so the
    ''' value must keep its trailing backslash.
    ''' </summary>
    Public sgSentiStrengthFolder As String = "C:\SentStrength_Data\"
    ''' <summary>
    ''' Besides naming the primary word-score table, this value decides path handling: both emotion
    ''' table loaders treat the names as full paths when this one holds a backslash after its first
    ''' character.
    ''' </summary>
    Public sgEmotionLookupTable As String = "SentimentLookupTable.txt"
    ''' <summary>
    ''' Fallback name, read only when the file named by sgEmotionLookupTable is not found at the
    ''' chosen location.
    ''' </summary>
    Public sgEmotionLookupTable2 As String = "EmotionLookupTable.txt" 'second option for compatability with renamed by SentiStrength files
    ''' <summary>
    ''' The secondary loader treats a missing file as optional and returns quietly, with no message.
    ''' </summary>
    Public sgEmotionLookupTableSecondary As String = "EmotionLookupTableSecondary.txt"
    Public sgEmoticonLookupTable As String = "EmoticonLookupTable.txt"
    Public sgBoosterWordList As String = "BoosterWordList.txt"
    ''' <summary>
    ''' When this file is absent, InitialiseQuestionWords falls back to three built-in phrases
    ''' instead of stopping the program.
    ''' </summary>
    Public sgQuestionWordList As String = "QuestionWords.txt"
    Public sgNegatingWordList As String = "NegatingWordList.txt"
    Public sgEnglishWordList As String = "Dictionary.txt"
    Public sgEnglishWordList2 As String = "EnglishWordList.txt" 'second option for compatability with SentiStrength
    Public sgSlangLookupTable As String = "SlangLookupTable.txt"
    Public sgIdiomLookupTable As String = "IdiomLookupTable.txt"
    ''' <summary>
    ''' Passed on to ReadFileSortFileSaveFile and InitialiseDictionary; the StreamReader objects
    ''' opened in this module take no encoding argument of their own.
    ''' </summary>
    Public bgOpenFilesInUTF8 As Boolean = False

    ''' <summary>
    ''' The paragraph pair numbers Max as 1 and Average as 2, while the sentence pair below numbers
    ''' them the other way round, so a method variable must only be compared with the constants of
    ''' its own pair.
    ''' </summary>
    Public EmotionParagraphCombineMax As Integer = 1
    Public EmotionParagraphCombineAverage As Integer = 2
    ''' <summary>
    ''' Read by DetectEmotionInText; a value matching neither paragraph constant leaves the
    ''' paragraph result at 0, which is then mapped to 1 and -1.
    ''' </summary>
    Public igEmotionParagraphCombineMethod As Integer = EmotionParagraphCombineMax
    Public EmotionSentenceCombineAverage As Integer = 1
    Public EmotionSentenceCombineMax As Integer = 2

    ''' <summary>
    ''' Read by DetectEmotionInSentence; a value matching neither sentence constant leaves the
    ''' sentence pair at its incoming value, 0 for a fresh slot, before the keyword and idiom
    ''' adjustments.
    ''' </summary>
    Public igEmotionSentenceCombineMethod As Integer = EmotionSentenceCombineMax
    ''' <summary>
    ''' When true, a word scoring above 1 right after another word above 1 gains +1; the negative
    ''' flag below does the same for two words in a row below -1.
    ''' </summary>
    Public bgAllowMultiplePositiveWordsToIncreasePositiveEmotion As Boolean = True
    Public bgAllowMultipleNegativeWordsToIncreaseNegativeEmotion As Boolean = True
    ''' <summary>
    ''' If true, a sentence whose negative is below -1 is capped to -1 when its lower-cased
    ''' translation contains any question word, including the "?" kept at index 0.
    ''' </summary>
    Public bgIgnoreNegativeEmotionInQuestionSentences As Boolean = False
    ''' <summary>
    ''' Lets a neutral word take the +0.6 emphasis from repeated letters or an exclamation; when
    ''' false, only scores above 1 receive it.
    ''' </summary>
    Public bgCountNeutralEmotionsAsPositiveForEmphasis As Boolean = True
    Public bgCountMultipleLettersAsEmotionBoosters As Boolean = True
    Public bgNegatingWordsFlipEmotion As Boolean = True
    ''' <summary>
    ''' When true, a booster word after a negator does not advance the word distance, so the
    ''' negation can still reach the emotion word behind the booster.
    ''' </summary>
    Public bgIgnoreBoosterWordsAfterNegatives As Boolean = True
    ''' <summary>
    ''' The distance test in GetEmotionWordList runs before the distance grows, so with 1 the first
    ''' two words after a negator can be flipped; e.g. in "not a good", "a" is tested at 0 and
    ''' raises it to 1, and "good" at 1 is still flipped.
    ''' </summary>
    Public igMaxWordsSinceNegativeToFlip As Integer = 1
    Public bgBoosterWordsIncreaseEmotion As Boolean = True
    ''' <summary>
    ''' Raises a sentence positive of exactly 1 to 2 when " miss " appears in its lower-cased
    ''' translation.
    ''' </summary>
    Public bgMissCountsAsPlus2 As Boolean = True
    ''' <summary>
    ''' Only used when the sentence is fully neutral, 1 and -1; any "!" in the translation then
    ''' makes the positive 2.
    ''' </summary>
    Public bgExclamationCountsAsPlus2 As Boolean = False
    Public bgCorrectSpellingsWithRepeatedLetter As Boolean = True
    ''' <summary>
    ''' Only applies to a neutral 1/-1 sentence; the test is the substring " you", so "your" or any
    ''' word beginning with those letters matches too.
    ''' </summary>
    Public bgYouOrYourIsPlus2UnlessSentenceNegative As Boolean = False
    ''' <summary>
    ''' Compared with the length of the sPunctuationAfter text that GetWordFromTaggedText returns
    ''' for a word; at or above this length the word gets the 0.6 repeated-letter emphasis.
    ''' </summary>
    Public igMinRepeatedLettersForBoost As Integer = 2
    Public bgUseEmoticons As Boolean = True 'obviously!
    Public bgUseMultiplePunctuationExclamationMarks As Boolean = True '??? no progam seems to check this
    ''' <summary>
    ''' When true, DetectEmotionInSentence lets idiom matches overwrite the sentence scores after
    ''' all other adjustments.
    ''' </summary>
    Public bgUseIdiomLookupTable As Boolean = True
    Public bgCorrectRepeatedLetters As Boolean = True 'this requires a null lexicon file over writes to be sure
    Public sgLettersThatCantOccurTwiceWithinWords As String = "ahijkquvxyz" 'these letters don't have repeated external sounds eg "hi" only one h sound and no repeated h sounds internally
    Public sgLettersThatCantOccurTwiceAtWordEndings As String = "achijkmnpqruvwxyz"

    Public sgEmotionTypeLoaded As String = "Sentiment"

    Public bgReportSentimentStrengthClassifications As Boolean = True
    Public bgReportTranslation As Boolean = True
    Public bgReportTaggedText As Boolean = False
    Public bgReportTextConvertedFromTags As Boolean = False
    ''' <summary>
    ''' Gates every rationale string built during scoring; both folder-scoring routines set it to
    ''' False and leave it so for later calls.
    ''' </summary>
    Public bgReportClassificationRationale As Boolean = True
    ''' <summary>
    ''' When true, each sentence substring is written to the debug output before it is scored.
    ''' </summary>
    Public bgDebugLogResults As Boolean = False

    ''' <summary>
    ''' Builds a CRLF-separated name=value list from the current globals; Boolean values become
    ''' "True" or "False" through string concatenation, and the last line has no trailing CRLF.
    ''' </summary>
    Public Function s_ListCurrentOptions() As String
        Dim sSO As String

        sSO = "SentiStrengthFolder=" & sgSentiStrengthFolder & vbCrLf _
            & "EmotionLookupTable=" & sgEmotionLookupTable & vbCrLf

        ' Any method value that is not the Average constant is reported as Max, so an out-of-range
        ' setting still prints as Max.
        If igEmotionSentenceCombineMethod = EmotionSentenceCombineAverage Then sSO &= "EmotionSentenceCombineMethod =EmotionSentenceCombineAverage" & vbCrLf Else sSO &= "EmotionSentenceCombineMethod =EmotionSentenceCombineMax" & vbCrLf
        If igEmotionParagraphCombineMethod = EmotionParagraphCombineAverage Then sSO &= "EmotionParagraphCombineMethod =EmotionParagraphCombineAverage" & vbCrLf Else sSO &= "EmotionParagraphCombineMethod =EmotionParagraphCombineMax" & vbCrLf

        sSO &= "AllowMultiplePositiveWordsToIncreasePositiveEmotion=" & bgAllowMultiplePositiveWordsToIncreasePositiveEmotion & vbCrLf _
        & "AllowMultipleNegativeWordsToIncreaseNegativeEmotion=" & bgAllowMultipleNegativeWordsToIncreaseNegativeEmotion & vbCrLf _
        & "IgnoreNegativeEmotionInQuestionSentences=" & bgIgnoreNegativeEmotionInQuestionSentences & vbCrLf _
        & "CountNeutralEmotionsAsPositiveForEmphasis=" & bgCountNeutralEmotionsAsPositiveForEmphasis & vbCrLf _
        & "CountMultipleLettersAsEmotionBoosters=" & bgCountMultipleLettersAsEmotionBoosters & vbCrLf _
        & "NegatingWordsFlipEmotion=" & bgNegatingWordsFlipEmotion & vbCrLf _
        & "BoosterWordsIncreaseEmotion=" & bgBoosterWordsIncreaseEmotion & vbCrLf _
        & "MissCountsAsPlus2=" & bgMissCountsAsPlus2 & vbCrLf _
        & "ExclamationCountsAsPlus2=" & bgExclamationCountsAsPlus2 & vbCrLf _
        & "CorrectSpellingsWithRepeatedLetters=" & bgCorrectSpellingsWithRepeatedLetter & vbCrLf _
        & "YouOrYourIsPlus2UnlessSentenceNegative=" & bgYouOrYourIsPlus2UnlessSentenceNegative & vbCrLf _
      & "MinRepeatedLettersForBoost=" & igMinRepeatedLettersForBoost & vbCrLf _
        & "UseEmoticons=" & bgUseEmoticons & vbCrLf _
        & "UseMultiplePunctuationExclamationMarks=" & bgUseMultiplePunctuationExclamationMarks & vbCrLf _
      & "UseIdiomLookupTable=" & bgUseIdiomLookupTable

        Return sSO
    End Function

    ''' <summary>
    ''' Parallel arrays sized by igEmotionWordMax and filled from index 1 to igEmotionWordCount;
    ''' index 0 stays empty, and lookups search only the 1-to-count range.
    ''' </summary>
    Public sgEmotionWord() As String
    ''' <summary>
    ''' Holds each score moved one step toward zero from the file value, e.g. 1 or -1 in the file
    ''' becomes base 0 here.
    ''' </summary>
    Public igEmotionWordStrengthTake1() As Integer
    ''' <summary>
    ''' Incremented by GetEmotionWordList each time an entry matches during scoring; the counts
    ''' build up across texts until the dictionary is reloaded.
    ''' </summary>
    Public igEmotionWordFreq() As Integer
    Public igEmotionWordCount As Integer
    Public igEmotionWordMax As Integer
    Private bgEmotionDictionaryLoaded As Boolean

    ''' <summary>
    ''' Picks the table path, stops the program if the file is missing, passes the file to
    ''' ReadFileSortFileSaveFile, then reads every line of the form word, tab, number. With sEmotion
    ''' set, the name becomes emotion-specific: "Fear" turns the default name into the folder plus
    ''' "EmotionFearLookupTable.txt", but only while sgEmotionLookupTable still contains
    ''' "SentimentLookupTable.txt". A reload replaces all three arrays and restarts the count.
    ''' </summary>
    Public Sub InitialiseEmotionDictionary(ByVal bOverrideAllLoadedData As Boolean, Optional ByRef sEmotion As String = "")
        'format is word <tab> integer score
        If bgEmotionDictionaryLoaded And bOverrideAllLoadedData = False Then Exit Sub
        Dim strLine, strArray() As String, sFN As String

        If sEmotion = "" Then
            ' IndexOf greater than 0 means a backslash after the first character, so both names
            ' are then used as given, without the folder prefix.
            If sgEmotionLookupTable.IndexOf("\") > 0 OrElse sgEmotionLookupTable2.IndexOf("\") > 0 Then
                If IO.File.Exists(sgEmotionLookupTable) Then
                    sFN = sgEmotionLookupTable
                Else
                    sFN = sgEmotionLookupTable2
                End If
            Else
                If IO.File.Exists(sgSentiStrengthFolder & sgEmotionLookupTable) Then
                    sFN = sgSentiStrengthFolder & sgEmotionLookupTable
                Else
                    sFN = sgSentiStrengthFolder & sgEmotionLookupTable2
                End If
            End If
        Else
            sFN = sgSentiStrengthFolder & sgEmotionLookupTable.Replace("SentimentLookupTable.txt", "Emotion" & sEmotion & "LookupTable.txt")
        End If

        ' End terminates the whole application, not just this routine, so callers never see a
        ' missing table as a return value.
        If IO.File.Exists(sFN) = False Then
            MsgBox("Can't find sentiment/emotion dictionary! Program will close." & vbCrLf & sFN)
            End
        End If

        ' The same path is given as source and destination, so the file on disk may change before
        ' the StreamReader below opens it.
        ReadFileSortFileSaveFile(sFN, sFN, bgOpenFilesInUTF8)

        ' ReDim to 5000 gives 5001 slots, 0 to 5000; the count restarts at 0 so a reload
        ' overwrites from index 1.
        igEmotionWordMax = 5000 'initial value
        igEmotionWordCount = 0
        ReDim sgEmotionWord(igEmotionWordMax)
        ReDim igEmotionWordStrengthTake1(igEmotionWordMax)
        ReDim igEmotionWordFreq(igEmotionWordMax)
        Dim oSR As New IO.StreamReader(sFN)
        strLine = oSR.ReadLine
        Do Until strLine Is Nothing
            If strLine <> "" Then
                strArray = strLine.Split(Chr(9))
                ' Lines with no tab split into one field and are skipped; any fields after the
                ' second are ignored.
                If UBound(strArray) >= 1 Then
                    igEmotionWordCount += 1
                    ' Capacity doubles only when the count passes it, e.g. the 5001st entry grows
                    ' all three arrays to 10000 with ReDim Preserve, keeping earlier entries.
                    If igEmotionWordCount > igEmotionWordMax Then
                        igEmotionWordMax *= 2
                        ReDim Preserve sgEmotionWord(igEmotionWordMax)
                        ReDim Preserve igEmotionWordStrengthTake1(igEmotionWordMax)
                        ReDim Preserve igEmotionWordFreq(igEmotionWordMax)
                    End If
                    ' Only the word is trimmed; the score field goes straight to Val.
                    sgEmotionWord(igEmotionWordCount) = strArray(0).Trim
                    ' Val reads leading numeric text and stops at the first character it cannot
                    ' use, so "3 extra" gives 3 and text with no leading number gives 0.
                    igEmotionWordStrengthTake1(igEmotionWordCount) = Val(strArray(1)) 'val ignores certain issues
                    ' Positive file scores drop by one and negative ones rise by one, e.g. 4
                    ' becomes 3 and -4 becomes -3; the sentence scorer adds the step back when it
                    ' shifts the maxima by one.
                    If igEmotionWordStrengthTake1(igEmotionWordCount) > 0 Then igEmotionWordStrengthTake1(igEmotionWordCount) -= 1 Else igEmotionWordStrengthTake1(igEmotionWordCount) += 1 'since have increased strength by 1 (ie reduce to base 0)
                End If
            End If
            strLine = oSR.ReadLine
        Loop
        oSR.Close()
        ' The flag is set only after a full read; a later call with bOverrideAllLoadedData False
        ' then returns at once.
        bgEmotionDictionaryLoaded = True
    End Sub

    ''' <summary>
    ''' Same layout and base-0 scores as the primary table, filled by
    ''' InitialiseSedondaryEmotionDictionary.
    ''' </summary>
    Public sgEmotionWordSecondary() As String
    Public igEmotionWordSecondaryStrengthTake1() As Integer
    Public igEmotionWordSecondaryFreq() As Integer
    Public igEmotionWordSecondaryCount As Integer
    Public igEmotionWordSecondaryMax As Integer
    Private bgEmotionWordSecondaryDictionaryLoaded As Boolean

    ''' <summary>
    ''' Loads the secondary table the same way as the primary one. The full-path test looks at the
    ''' primary table name, not the secondary one. A missing file returns quietly, leaving any
    ''' earlier arrays and the loaded flag as they were.
    ''' </summary>
    Public Sub InitialiseSedondaryEmotionDictionary(ByVal bOverrideAllLoadedData As Boolean)
        'format is word <tab> integer score
        If bgEmotionWordSecondaryDictionaryLoaded And bOverrideAllLoadedData = False Then Exit Sub
        Dim strLine, strArray() As String, sFN As String

        If sgEmotionLookupTable IsNot Nothing AndAlso sgEmotionLookupTable.IndexOf("\") > 0 Then
            sFN = sgEmotionLookupTableSecondary
        Else
            sFN = sgSentiStrengthFolder & sgEmotionLookupTableSecondary
        End If

        ' No message and no End here, unlike the primary loader, so this table is optional.
        If IO.File.Exists(sFN) = False Then Exit Sub

        ReadFileSortFileSaveFile(sFN, sFN, bgOpenFilesInUTF8)
        ' The arrays start at 101 slots and double as needed, exactly as in the primary loader.
        igEmotionWordSecondaryMax = 100 'initial value
        igEmotionWordSecondaryCount = 0
        ReDim sgEmotionWordSecondary(igEmotionWordSecondaryMax)
        ReDim igEmotionWordSecondaryStrengthTake1(igEmotionWordSecondaryMax)
        ReDim igEmotionWordSecondaryFreq(igEmotionWordSecondaryMax)
        Dim oSR As New IO.StreamReader(sFN)
        strLine = oSR.ReadLine
        Do Until strLine Is Nothing
            If strLine <> "" Then
                strArray = strLine.Split(Chr(9))
                If UBound(strArray) >= 1 Then
                    igEmotionWordSecondaryCount += 1
                    If igEmotionWordSecondaryCount > igEmotionWordSecondaryMax Then
                        igEmotionWordSecondaryMax *= 2
                        ReDim Preserve sgEmotionWordSecondary(igEmotionWordSecondaryMax)
                        ReDim Preserve igEmotionWordSecondaryStrengthTake1(igEmotionWordSecondaryMax)
                        ReDim Preserve igEmotionWordSecondaryFreq(igEmotionWordSecondaryMax)
                    End If
                    sgEmotionWordSecondary(igEmotionWordSecondaryCount) = strArray(0).Trim
                    igEmotionWordSecondaryStrengthTake1(igEmotionWordSecondaryCount) = Val(strArray(1)) 'val ignores certain issues
                    If igEmotionWordSecondaryStrengthTake1(igEmotionWordSecondaryCount) > 0 Then igEmotionWordSecondaryStrengthTake1(igEmotionWordSecondaryCount) -= 1 Else igEmotionWordSecondaryStrengthTake1(igEmotionWordSecondaryCount) += 1 'since have increased strength by 1 (ie reduce to base 0)
                End If
            End If
            strLine = oSR.ReadLine
        Loop
        oSR.Close()
        bgEmotionWordSecondaryDictionaryLoaded = True

    End Sub

    ''' <summary>
    ''' Writes the primary table back out as word, tab, score, undoing the load-time shift: a stored
    ''' 2 is written as 3, -3 as -4, and 0 as 1. An empty file name is replaced through the ByRef
    ''' argument by the default path, chosen as in the loader, and the file is overwritten.
    ''' </summary>
    Public Sub SaveEmotionLookupTable_NOTUSED(ByRef sFileName As String, Optional ByVal bOnlySaveUsedWords As Boolean = False)
        If sFileName = "" Then
            If sgEmotionLookupTable IsNot Nothing AndAlso sgEmotionLookupTable.IndexOf("\") > 0 Then
                sFileName = sgEmotionLookupTable
            Else
                sFileName = sgSentiStrengthFolder & sgEmotionLookupTable
            End If
        End If
        Dim oSW As New IO.StreamWriter(sFileName, False)
        Dim i As Integer
        For i = 1 To igEmotionWordCount
            ' With bOnlySaveUsedWords, only entries that matched at least once during scoring, per
            ' igEmotionWordFreq, are written.
            If bOnlySaveUsedWords = False OrElse igEmotionWordFreq(i) > 0 Then
                If igEmotionWordStrengthTake1(i) >= 0 Then
                    oSW.WriteLine(sgEmotionWord(i) & Chr(9) & igEmotionWordStrengthTake1(i) + 1)
                Else
                    oSW.WriteLine(sgEmotionWord(i) & Chr(9) & igEmotionWordStrengthTake1(i) - 1)
                End If
            End If
        Next
        oSW.Close()

    End Sub

    ''' <summary>
    ''' Booster strengths are kept as read, without the one-step shift used for emotion words,
    ''' because GetEmotionWordList adds them directly to the next word's score.
    ''' </summary>
    Public sgBoosterWord() As String
    Public igBoosterWordStrength() As Integer
    Public igBoosterWordCount As Integer
    Public igBoosterWordMax As Integer
    Private bgBoosterWordListLoaded As Boolean

    ''' <summary>
    ''' Loads the booster list from the data folder only, with no full-path form, and ends the
    ''' program with a message if the file is absent; lines need a tab and a number after the word.
    ''' </summary>
    Public Sub InitialiseBoosterWordList(ByVal bOverrideAllLoadedData As Boolean)
        'format is word <tab> integer score
        If bgBoosterWordListLoaded And bOverrideAllLoadedData = False Then Exit Sub
        If IO.File.Exists(sgSentiStrengthFolder & sgBoosterWordList) = False Then
            MsgBox("Can't find Booster word list! Program will close.", , sgBoosterWordList)
            End
        End If

        Dim strLine, strArray() As String
        ReadFileSortFileSaveFile(sgSentiStrengthFolder & sgBoosterWordList, sgSentiStrengthFolder & sgBoosterWordList, bgOpenFilesInUTF8)
        igBoosterWordMax = 5000 'initial value
        igBoosterWordCount = 0
        ReDim sgBoosterWord(igBoosterWordMax)
        ReDim igBoosterWordStrength(igBoosterWordMax)
        Dim oSR As New IO.StreamReader(sgSentiStrengthFolder & sgBoosterWordList)
        strLine = oSR.ReadLine
        Do Until strLine Is Nothing
            If strLine <> "" Then
                strArray = strLine.Split(Chr(9))
                If UBound(strArray) >= 1 Then
                    igBoosterWordCount += 1
                    If igBoosterWordCount > igBoosterWordMax Then
                        igBoosterWordMax *= 2
                        ReDim Preserve sgBoosterWord(igBoosterWordMax)
                        ReDim Preserve igBoosterWordStrength(igBoosterWordMax)
                    End If
                    ' Unlike emotion words, booster words are not trimmed, so stray spaces in the
                    ' file stay part of the stored word.
                    sgBoosterWord(igBoosterWordCount) = strArray(0)
                    igBoosterWordStrength(igBoosterWordCount) = Val(strArray(1)) 'val ignores certain issues
                End If
            End If
            strLine = oSR.ReadLine
        Loop
        oSR.Close()
        bgBoosterWordListLoaded = True
    End Sub

    ''' <summary>
    ''' Filled from index 0, where "?" is always placed, so loops over it run from 0 to
    ''' igQuestionWordCount.
    ''' </summary>
    Public sgQuestionWord() As String
    Public igQuestionWordCount As Integer
    Public igQuestionWordMax As Integer
    Private bgQuestionWordsLoaded As Boolean

    ''' <summary>
    ''' Each non-empty line of the file is one question phrase, taken whole with no tab split or
    ''' trim, so spaces in the file are part of the match text. Without the file, three fixed
    ''' phrases are used and the program carries on.
    ''' </summary>
    Public Sub InitialiseQuestionWords(ByVal bOverrideAllLoadedData As Boolean)
        'format is word <tab> integer score
        If bgQuestionWordsLoaded And bOverrideAllLoadedData = False Then Exit Sub
        igQuestionWordMax = 10
        igQuestionWordCount = 0
        ReDim sgQuestionWord(igQuestionWordMax)
        ' Because index 0 is set, a sentence with no question words but a "?" in its translation
        ' still counts as a question.
        sgQuestionWord(0) = "?" 'just in case the ? symbols was still apropos, eg "here?" could do better
        If IO.File.Exists(sgSentiStrengthFolder & sgQuestionWordList) = False Then
            igQuestionWordCount += 1
            sgQuestionWord(igQuestionWordCount) = "what's" 'sort them so find longest ones first
            igQuestionWordCount += 1
            ' The trailing spaces in "whats " and "what " mean these only match when a space
            ' follows in the translation.
            sgQuestionWord(igQuestionWordCount) = "whats "
            igQuestionWordCount += 1
            sgQuestionWord(igQuestionWordCount) = "what "
        Else
            Dim strLine As String
            ReadFileSortFileSaveFile(sgSentiStrengthFolder & sgQuestionWordList, sgSentiStrengthFolder & sgQuestionWordList, bgOpenFilesInUTF8)

            Dim oSR As New IO.StreamReader(sgSentiStrengthFolder & sgQuestionWordList)
            strLine = oSR.ReadLine
            Do Until strLine Is Nothing
                ' The Length test repeats the empty-string test, so only empty lines are skipped;
                ' a line of spaces is kept as a phrase.
                If strLine <> "" AndAlso strLine.Length > 0 Then
                    igQuestionWordCount += 1
                    If igQuestionWordCount > igQuestionWordMax Then
                        igQuestionWordMax *= 2
                        ReDim Preserve sgQuestionWord(igQuestionWordMax)
                    End If
                    sgQuestionWord(igQuestionWordCount) = strLine
                End If
                strLine = oSR.ReadLine
            Loop

            oSR.Close()
        End If
        bgQuestionWordsLoaded = True
    End Sub

    ''' <summary>
    ''' Read by AdjustSentenceEmotionForIdioms from index 1 to igIdiomCount; each phrase is matched
    ''' as a substring of the lower-cased sentence translation.
    ''' </summary>
    Public sgIdiom() As String
    Public igIdiomStrength() As Integer
    Public igIdiomCount As Integer
    Public igIdiomMax As Integer

    ''' <summary>
    ''' Negators are held as bare words with no score; GetEmotionWordList only needs to know whether
    ''' a word is in the list.
    ''' </summary>
    Public sgNegatingWord() As String
    Public igNegatingWordCount As Integer
    Public igNegatingWordMax As Integer
    Private bgNegatingWordListLoaded As Boolean

    ''' <summary>
    ''' Same file handling as the booster list, but every non-empty line counts: the part before the
    ''' first tab is taken, or the whole line when it has no tab.
    ''' </summary>
    Public Sub InitialiseNegatingWordList(ByVal bOverrideAllLoadedData As Boolean)
        'format is word <tab> integer score
        If bgNegatingWordListLoaded And bOverrideAllLoadedData = False Then Exit Sub
        If IO.File.Exists(sgSentiStrengthFolder & sgNegatingWordList) = False Then
            MsgBox("Can't find negating word list! Program will close.", , sgNegatingWordList)
            End
        End If

        Dim strLine, strArray() As String
        ReadFileSortFileSaveFile(sgSentiStrengthFolder & sgNegatingWordList, sgSentiStrengthFolder & sgNegatingWordList, bgOpenFilesInUTF8)
        igNegatingWordMax = 5000 'initial value
        igNegatingWordCount = 0
        ReDim sgNegatingWord(igNegatingWordMax)

        Dim oSR As New IO.StreamReader(sgSentiStrengthFolder & sgNegatingWordList)
        strLine = oSR.ReadLine
        Do Until strLine Is Nothing

            If strLine <> "" Then
                strArray = strLine.Split(Chr(9))

                igNegatingWordCount += 1
                If igNegatingWordCount > igNegatingWordMax Then
                    igNegatingWordMax *= 2
                    ReDim Preserve sgNegatingWord(igNegatingWordMax)
                End If
                sgNegatingWord(igNegatingWordCount) = strArray(0)

            End If
            strLine = oSR.ReadLine
        Loop
        oSR.Close()
        bgNegatingWordListLoaded = True
    End Sub

    ''' <summary>
    ''' Emoticon text and its strength, filled from index 1 like the other tables.
    ''' </summary>
    Public sgEmoticon() As String
    Public igEmoticonStrength() As Integer
    Public igEmoticonCount As Integer
    Public igEmoticonMax As Integer
    Private bgEmoticonLookupTableLoaded As Boolean

    ''' <summary>
    ''' Loads the emoticon table from the data folder, ending the program if the file is absent;
    ''' lines without a tab are skipped.
    ''' </summary>
    Public Sub InitialiseEmoticonLookupTable(ByVal bOverrideAllLoadedData As Boolean)
        'format is emoticon <tab> strength
        If bgEmoticonLookupTableLoaded And bOverrideAllLoadedData = False Then Exit Sub
        If IO.File.Exists(sgSentiStrengthFolder & sgEmoticonLookupTable) = False Then
            MsgBox("Can't find emoticon dictionary :-( Program will close.")
            End
        End If

        Dim strLine, strArray() As String
        ReadFileSortFileSaveFile(sgSentiStrengthFolder & sgEmoticonLookupTable, sgSentiStrengthFolder & sgEmoticonLookupTable, bgOpenFilesInUTF8)
        igEmoticonMax = 5000 'initial value
        igEmoticonCount = 0
        ReDim sgEmoticon(igEmoticonMax)
        ReDim igEmoticonStrength(igEmoticonMax)
        Dim oSR As New IO.StreamReader(sgSentiStrengthFolder & sgEmoticonLookupTable)
        strLine = oSR.ReadLine
        Do Until strLine Is Nothing
            If strLine <> "" Then
                strArray = strLine.Split(Chr(9))
                If UBound(strArray) >= 1 Then
                    igEmoticonCount += 1
                    If igEmoticonCount > igEmoticonMax Then
                        igEmoticonMax *= 2
                        ReDim Preserve sgEmoticon(igEmoticonMax)
                        ReDim Preserve igEmoticonStrength(igEmoticonMax)
                    End If
                    sgEmoticon(igEmoticonCount) = strArray(0)
                    igEmoticonStrength(igEmoticonCount) = Val(strArray(1)) 'val ignores certain issues
                End If
            End If
            strLine = oSR.ReadLine
        Loop
        oSR.Close()
        bgEmoticonLookupTableLoaded = True
    End Sub
    ''' <summary>
    ''' Loads the tables in a fixed order, and each loader skips its work if already loaded unless
    ''' bOverrideAllLoadedData is True. sEmotion reaches only the emotion table and idiom loaders,
    ''' so boosters, negators and emoticons are shared by every emotion.
    ''' </summary>
    Public Sub InitialiseGlobalVariablesNeededForEmotionDetection(ByVal bOverrideAllLoadedData As Boolean, Optional ByRef sEmotion As String = "")
        InitialiseEmotionDictionary(bOverrideAllLoadedData, sEmotion)
        InitialiseEmoticonLookupTable(bOverrideAllLoadedData)
        InitialiseBoosterWordList(bOverrideAllLoadedData)
        InitialiseNegatingWordList(bOverrideAllLoadedData)
        InitialiseIdiomLookupTable(bOverrideAllLoadedData, sEmotion)
        InitialiseQuestionWords(bOverrideAllLoadedData)
        ' The word list lets the tagger shorten stretched words such as "loooove" to a known word.
        InitialiseDictionary(bgOpenFilesInUTF8, bOverrideAllLoadedData)
    End Sub

    '*** ---------------------------------------------------------------------------------------------------------------------

    'Get emotion for whole text:
    'GetEmotionFromText(String text)
    'Gets as input the string in HTML format.
    'Returns Emotion object (an int array of length 2 with values -1,1 and can take values -5,-1 and 1,5 with 0,0 if there is no sentiment) for this text
    'Algorithm:
    'Divide text into sentences.
    'For each sentence:
    '1. Get Emotion object
    'Return:
    'Max positive score for individual sentences (from higher score)
    'Min negative score for individual sentences (from lower score)

    Public Sub DetectEmotionInText(ByRef sTaggedText As String, ByRef iPositive As Integer, ByRef iNegative As Integer, ByRef sEmotionRationale As String, ByRef sTranslation As String, Optional ByRef iEmotionWordFreq() As Integer = Nothing)
        'split passage into Sentences
        Dim iSentenceTotal, iLastSentenceEndIndex, iSentenceStart As Integer
        ' Sentence slots 1 to 1000 are used and slot 0 never is; the loop below stops at 1000
        ' sentences, so text past that is not scored.
        Dim iSentencePos(1000), iSentenceNeg(1000) As Integer, iPosMax, iNegMin, iPosSum, iNegSum As Integer
        Dim sSentenceEmotionRationale As String = "", sSentenceTranslation As String = ""

        ' An empty text returns the neutral pair 1 and -1 with empty rationale and translation.
        iPositive = 1
        iNegative = -1
        sEmotionRationale = ""
        sTranslation = ""
        If sTaggedText = "" Then Exit Sub
        ' When no dictionary words are loaded, this triggers a full load without override, so
        ' tables already loaded are kept.
        If igEmotionWordCount < 1 Then InitialiseGlobalVariablesNeededForEmotionDetection(False)

        ' The first search starts at index 1, so a "<br>" at the very start is not taken as the
        ' first sentence end.
        iLastSentenceEndIndex = sTaggedText.IndexOf("<br>", iLastSentenceEndIndex + 1)
        ' Text without any "<br>" is one sentence running to the end.
        If iLastSentenceEndIndex < 0 Then iLastSentenceEndIndex = sTaggedText.Length
        iSentenceStart = 0
        ' The loop ends when the end index is set to 0 below, or when it stays at -1 because the
        ' text ends with "<br>".
        Do While iLastSentenceEndIndex > 0 AndAlso iSentenceTotal < 1000
            iSentenceTotal += 1
            If bgDebugLogResults Then Debug.WriteLine(sTaggedText.Substring(iSentenceStart, iLastSentenceEndIndex - iSentenceStart))
            DetectEmotionInSentence(sTaggedText, iSentenceStart, iLastSentenceEndIndex, iSentencePos(iSentenceTotal), iSentenceNeg(iSentenceTotal), sSentenceEmotionRationale, sSentenceTranslation, iEmotionWordFreq)

            If bgReportClassificationRationale Then sEmotionRationale &= sSentenceEmotionRationale
            sTranslation &= sSentenceTranslation
            ' Adding 4 steps past the "<br>" just found, the four characters of the tag.
            iSentenceStart = iLastSentenceEndIndex + 4
            ' Trace for "a<br>b", length 6: the first sentence runs from 0 to 1 and start moves to
            ' 5; the next search finds nothing, so the end becomes 6 and "b" is scored; then start
            ' is 10, the end equals the length, and the end is set to 0 to stop.
            If iLastSentenceEndIndex < sTaggedText.Length Then
                iLastSentenceEndIndex = sTaggedText.IndexOf("<br>", iLastSentenceEndIndex + 1)
                ' When the text ends in "<br>", start equals the length and the end stays -1, so
                ' the loop condition fails without scoring an empty last sentence.
                If iLastSentenceEndIndex < 0 AndAlso iSentenceStart < sTaggedText.Length Then iLastSentenceEndIndex = sTaggedText.Length
            Else
                iLastSentenceEndIndex = 0
            End If
        Loop

        'For Minimum (negative emotion score) and Maximum (positive emotion score) over longer text (paragraph) from the score for individual sentences
        'Return:
        'Max positive score for individual sentences (from higher score)
        'Min negative score for individual sentences (from lower score)

        iPositive = 0
        ' iPosMax and iNegMin begin at 0, so only sentences above 0 or below 0 move them;
        ' sentences scored 0,0 leave them alone.
        iNegative = 0
        For iSentence = 1 To iSentenceTotal

            ' In this loop iNegSum and iPosSum collect sums of sentence scores, while iNegMin and iPosMax keep
            ' the single lowest and highest. The branch below picks which pair is used.
            iNegSum += iSentenceNeg(iSentence)
            If iNegMin > iSentenceNeg(iSentence) Then iNegMin = iSentenceNeg(iSentence)

            iPosSum += iSentencePos(iSentence)
            If iPosMax < iSentencePos(iSentence) Then iPosMax = iSentencePos(iSentence)

        Next

        ' Int rounds down toward minus infinity, e.g. sentence positives 3 and 1 give Int(4.5 / 2)
        ' = 2, and negatives -3 and -1 give Int(-3.5 / 2) = Int(-1.75) = -2.
        If igEmotionParagraphCombineMethod = EmotionParagraphCombineAverage Then
            iPositive = Int((iPosSum + 0.5) / iSentenceTotal)
            iNegative = Int((iNegSum + 0.5) / iSentenceTotal)
            sEmotionRationale &= "[[[" & iPositive & "," & iNegative & " av of " & iSentenceTotal & " sentences]]]"
        ElseIf igEmotionParagraphCombineMethod = EmotionParagraphCombineMax Then
            iPositive = iPosMax
            iNegative = iNegMin
            sEmotionRationale &= "[[[" & iPositive & "," & iNegative & " max of sentences]]]"
        End If
        ' Maps a zero result, from text with no scored words or an unknown combine method, back to
        ' the neutral 1 and -1.
        If iPositive = 0 Then iPositive = 1
        If iNegative = 0 Then iNegative = -1

    End Sub

    '-----------------------------------------------------------------------------------------------------
    'For each sentence
    'Get Emotion object for Sentence
    'Input:
    '   String sentence
    'Algorithm:
    '   Split sentence by tokeniser into words (BISTotal set to no of words)
    '	For each word:
    '       increment EmotionObject in the direction of higher positive or lower negative scores from Dictionaries (T1,T2,T3)
    '       If BoosterWord (T4) found
    '       	Increase total for future emotion word by strength of booster word
    '	    If NegatingWord (T5)
    '           Flip sign of next emotion word (ignoring BoosterWords)
    '       Skip any IdiomPhrases (T6)
    '       Find longest matching emotion phrase from (T1...T6)
    'Return:
    'EmotionObject

    Private Sub DetectEmotionInSentence(ByRef sTaggedSentence As String, iStart As Integer, iEnd As Integer, ByRef iPositive As Integer, ByRef iNegative As Integer, ByRef sSentenceEmotionRationale As String, ByRef sSentenceTranslation As String, ByRef iEmotionWordFreq() As Integer)
        'Potentially good or bad:
        'Water/coffee close to bedside= "Please leave a glass of water|coffee near my bedside"
        ' "+ =0= "In Finland there are more cows than people" 
        ' With the river nearby, she hoped there wouldn’t be any mosquitos. 
        'But restrict ( Neutral and subject to negation)?
        Dim iSentenceWordTotal As Integer
        ' Word scores are Single so the 0.6 emphasis steps can add up before rounding; the word
        ' walk stops at 100 words, well within these 1001 slots.
        Dim fSentenceWordEmotion(1000) As Single

        ' iSentenceWordTotal starts at 0 here; GetEmotionWordList adds to the value it is given
        ' rather than resetting it, so the caller must supply 0.
        GetEmotionWordList(sTaggedSentence, iStart, iEnd, fSentenceWordEmotion, iSentenceWordTotal, sSentenceEmotionRationale, sSentenceTranslation, iEmotionWordFreq)

        ' A sentence with no words, not even an emoticon, gives 0 and 0, which DetectEmotionInText
        ' treats as no contribution.
        If iSentenceWordTotal = 0 Then
            iPositive = 0
            iNegative = 0
        Else
            'Get Max value of positive term
            'Get Min value of negative term
            'Put result in order
            'Combine different sentence orders (average or max)
            Dim sSentenceTranslationLC As String
            Dim iPosSum, iPosMax, iNegSum, iNegMin As Integer
            ' Slot 0 is skipped here, so punctuation emphasis applied before the first word never
            ' reaches the result.
            For i = 1 To iSentenceWordTotal
                If fSentenceWordEmotion(i) < 0 Then
                    iNegSum += fSentenceWordEmotion(i)
                    ' The minimum is kept as a rounded Integer, e.g. a word at -2.6 gives
                    ' CInt(-2.6) = -3, and then -4 after the shift below.
                    If iNegMin > fSentenceWordEmotion(i) Then iNegMin = CInt(Math.Round(fSentenceWordEmotion(i), 1))
                ElseIf fSentenceWordEmotion(i) > 0 Then
                    iPosSum += fSentenceWordEmotion(i)
                    If iPosMax < fSentenceWordEmotion(i) Then iPosMax = CInt(Math.Round(fSentenceWordEmotion(i), 1))
                End If
            Next
            ' Undoes the load-time shift toward zero; with no emotion words the max pair ends as 1
            ' and -1.
            iNegMin -= 1 'Uncomment if NegEmo is changed to start at 1 in weighting terms
            iPosMax += 1
            ' Shifts each word's base-0 value by one so the average lands on the 1-5 scale. E.g. 4
            ' words with positive values summing 2 give iPosSum = 6, and Int((6 + 0.5) / 4) = 1.
            iNegSum = iNegSum - iSentenceWordTotal
            iPosSum = iPosSum + iSentenceWordTotal
            'value decrease due to a negation is multiplied greater when there are lots of words

            If igEmotionSentenceCombineMethod = EmotionSentenceCombineAverage Then
                'For Minimum (negative emotion score) and Maximum (positive emotion score) over sentence term from the mean positive and negative weighted score			
                iPositive = Int((iPosSum + 0.5) / iSentenceWordTotal) 'round (up) from 0.5
                ' E.g. 3 words with one at -2 give iNegSum -2 - 3 = -5 and Int(-4.5 / 3) =
                ' Int(-1.5) = -2.
                iNegative = Int((iNegSum + 0.5) / iSentenceWordTotal)
                If bgReportClassificationRationale Then sSentenceEmotionRationale &= " [[Sentence=" & iNegative & "," & iPositive & "=word average, 1-5]]"

            ElseIf igEmotionSentenceCombineMethod = EmotionSentenceCombineMax Then
                iPositive = iPosMax
                iNegative = iNegMin
                If bgReportClassificationRationale Then sSentenceEmotionRationale &= " [[Sentence=" & iNegative & "," & iPositive & "=word max, 1-5]]"
            End If

            ' Every keyword check below uses this lower-cased text, in which each word,
            ' punctuation mark and emoticon is preceded by one space and nothing follows the last
            ' one.
            sSentenceTranslationLC = sSentenceTranslation.ToLower

            ' The cap applies only when the negative is already stronger than -1, and stops at the
            ' first matching question word.
            If bgIgnoreNegativeEmotionInQuestionSentences AndAlso iNegative < -1 Then
                For q = 0 To igQuestionWordCount
                    If sSentenceTranslationLC.IndexOf(sgQuestionWord(q)) >= 0 Then
                        iNegative = -1
                        If bgReportClassificationRationale Then sSentenceEmotionRationale &= " [[capped to -1 due to question]]"
                        Exit For
                    End If
                Next
            End If

            ' The pattern needs spaces on both sides, so "miss" as the last element of the
            ' translation does not match.
            If iPositive = 1 AndAlso bgMissCountsAsPlus2 Then
                If sSentenceTranslationLC.IndexOf(" miss ") >= 0 Then
                    iPositive = 2
                    If bgReportClassificationRationale Then sSentenceEmotionRationale &= " [[changed to +2 due to 'miss']]"
                End If
            End If

            ' Both this and the next check require a fully neutral sentence, so they never change
            ' a sentence that already holds emotion.
            If iPositive = 1 AndAlso iNegative = -1 AndAlso bgExclamationCountsAsPlus2 Then
                If sSentenceTranslationLC.IndexOf("!") >= 0 Then
                    iPositive = 2
                    If bgReportClassificationRationale Then sSentenceEmotionRationale &= " [[changed to +2 due to '!']]"
                End If
            End If
            If iPositive = 1 AndAlso iNegative = -1 AndAlso bgYouOrYourIsPlus2UnlessSentenceNegative Then
                If sSentenceTranslationLC.IndexOf(" you") >= 0 Then
                    iPositive = 2
                    If bgReportClassificationRationale Then sSentenceEmotionRationale &= " [[changed to +2 due to 'you'/you*]]"
                End If
            End If

            ' Runs after every other adjustment, so a matching idiom overrides boosters and
            ' keyword rules; the clamp below still limits the result.
            If bgUseIdiomLookupTable Then AdjustSentenceEmotionForIdioms(sSentenceTranslationLC, iPositive, iNegative, sSentenceEmotionRationale)

            ' Boosters, emphasis and consecutive-word bonuses can push values past the scale, so
            ' both sides are clamped to 5 and -5.
            If iPositive > 5 Then iPositive = 5
            If iNegative < -5 Then iNegative = -5
        End If
    End Sub

    ''' <summary>
    ''' Each idiom found as a substring replaces the positive score when its strength is above 0 and
    ''' the negative score otherwise, so with several matches the last one in table order wins for
    ''' each side.
    ''' </summary>
    Private Sub AdjustSentenceEmotionForIdioms(ByRef sExtract As String, ByRef iPositive As Integer, ByRef iNegative As Integer, ByRef sSentenceEmotionRationale As String)
        For pp = 1 To igIdiomCount
            If sExtract.IndexOf(sgIdiom(pp)) >= 0 Then
                If igIdiomStrength(pp) > 0 Then iPositive = igIdiomStrength(pp) Else iNegative = igIdiomStrength(pp)
                If bgReportClassificationRationale Then sSentenceEmotionRationale &= " [[changed to " & igIdiomStrength(pp) & " due to idiom]]"
            End If
        Next
    End Sub

    '*** ---------------------------------------------------------------------------------------------------------------------

    Public Sub GetEmotionWordList(ByRef sTaggedSentence As String, iStart As Integer, iEnd As Integer, ByRef fWordEmotion() As Single, ByRef iWordTotal As Integer, Optional ByRef sEmotionInterpretation As String = "", Optional ByRef sSentenceTranslation As String = "", Optional ByRef iEmotionWordFreq() As Integer = Nothing)
        'Deal with sentences as a whole to extract:
        '   (a) bare list of words
        '   (b) sentiment rationale (for debugging etc)
        '   (c) interpretation (translation) - sentence converted from tagged text to corrected text
        Dim sTaggedWord As String = "", sUntaggedWord As String = "", sTaggedPunctuation As String = "", sPunctuationBefore As String = "", sPunctuationAfter As String = "" 'Initialise empty string
        ' Walks the tagged text from iStart to iEnd one element at a time, filling fWordEmotion
        ' from index 1 with base-0 word scores and building a rationale and a spaced plain-text
        ' translation. Each word's score is adjusted in order: repeated-letter emphasis, the
        ' booster from the previous word, the negation flip, then the consecutive-word bonus.
        ' Punctuation emphasis and emoticons change the score of the latest slot, and booster tags
        ' add no entry of their own.
        Dim sTaggedEmoticon As String = "", sUntaggedEmoticon As String = "", sPunctuationEmphasis As String = "" 'Initialise empty string
        ' t indexes the whole text; for word, punctuation and emoticon tags the loop itself does
        ' not move t, so those calls must move it on.
        Dim t As Integer = iStart
        Dim iLookupWordID As Integer 'the ID of the word in the lookup dictionary
        ' Carries the booster strength of the previous word to the current one; any word that is
        ' not a booster sets it back to 0.
        Dim iLastBooster As Integer
        Dim bNegated As Boolean = False
        ' Counts words since the last negator; reset to 0 on each negator and compared with
        ' igMaxWordsSinceNegativeToFlip before it grows.
        Dim iMinusWordsSinceNegative As Integer
        Dim sTaggedElement As String
        sEmotionInterpretation = ""
        sSentenceTranslation = ""

        'MAIN LOOP
        While t < iEnd AndAlso iWordTotal < 100
            sTaggedElement = sTaggedSentence.Substring(t, 1)
            If sTaggedElement = "<" Then
                ' The character after "<" picks the handler: "w" word, "p" punctuation, "b" or "B"
                ' booster, "e" emoticon.
                sTaggedElement = sTaggedSentence.Substring(t + 1, 1) 'is ignoring the / and focus on the tag
                Select Case sTaggedElement
                    Case "w"
                        GetWordFromTaggedText(sTaggedSentence, t, sTaggedWord, sUntaggedWord, sPunctuationAfter)
                        If sUntaggedWord <> "" Then
                            iWordTotal += 1
                            sSentenceTranslation = sSentenceTranslation & " " & sUntaggedWord
                            ' The word is lower-cased before lookup; a result of 0 or less means
                            ' no match, and the word then scores 0.
                            iLookupWordID = i_FindStringPositionInSortedArrayWithWildcardsInArray(sUntaggedWord.ToLower, sgEmotionWord, 1, igEmotionWordCount)
                            If iLookupWordID > 0 Then
                                ' Besides the score, the global hit count for the entry goes up;
                                ' the caller's optional array, if given, is indexed by the same
                                ' entry numbers and so needs at least igEmotionWordCount + 1
                                ' slots.
                                fWordEmotion(iWordTotal) = igEmotionWordStrengthTake1(iLookupWordID) : igEmotionWordFreq(iLookupWordID) += 1
                                If iEmotionWordFreq IsNot Nothing Then iEmotionWordFreq(iLookupWordID) += 1
                            Else
                                fWordEmotion(iWordTotal) = 0
                            End If
                            If sTaggedWord = sUntaggedWord Then
                                If bgReportClassificationRationale Then sEmotionInterpretation &= " " & sTaggedWord & "[" & fWordEmotion(iWordTotal) & "]"
                            Else
                                If bgReportClassificationRationale Then sEmotionInterpretation &= " " & sTaggedWord & "/" & sUntaggedWord & "[" & fWordEmotion(iWordTotal) & "]"
                            End If

                            ' E.g. a word at -2 drops to -2.6, which DetectEmotionInSentence
                            ' rounds to -3 and shifts to -4.
                            If bgCountMultipleLettersAsEmotionBoosters AndAlso sPunctuationAfter.Length >= igMinRepeatedLettersForBoost Then
                                If fWordEmotion(iWordTotal) < 0 Then
                                    fWordEmotion(iWordTotal) -= 0.6
                                    If bgReportClassificationRationale Then sEmotionInterpretation &= "[-0.6MultipleLetters]"
                                ElseIf bgCountNeutralEmotionsAsPositiveForEmphasis OrElse fWordEmotion(iWordTotal) > 1 Then 'need to check this against sentiment loaded in
                                    ' The boost is skipped when sPunctuationAfter contains "xx" or
                                    ' "ww", or contains both "h" and "a".
                                    If sPunctuationAfter.IndexOf("xx") < 0 AndAlso sPunctuationAfter.IndexOf("ww") < 0 AndAlso (sPunctuationAfter.IndexOf("h") < 0 OrElse sPunctuationAfter.IndexOf("a") < 0) Then 'these are often for emphasis but not new sentiment
                                        fWordEmotion(iWordTotal) += 0.6
                                        If bgReportClassificationRationale Then sEmotionInterpretation &= "[+0.6 MultipleLetters]"
                                    End If
                                End If
                            End If

                            ' The previous word's booster strength pushes the current score
                            ' further from zero, e.g. strength 1 before a word at 2 gives 3; a
                            ' neutral word takes no boost, and the booster is then replaced below.
                            If iLastBooster <> 0 Then
                                If bgBoosterWordsIncreaseEmotion Then
                                    If fWordEmotion(iWordTotal) < 0 Then
                                        fWordEmotion(iWordTotal) -= iLastBooster
                                        If bgReportClassificationRationale Then sEmotionInterpretation &= "[-" & iLastBooster & " LastWordBoosterStrength]"
                                    ElseIf fWordEmotion(iWordTotal) > 0 Then
                                        fWordEmotion(iWordTotal) += iLastBooster
                                        If bgReportClassificationRationale Then sEmotionInterpretation &= "[" & iLastBooster & " LastWordBoosterStrength]"
                                    End If
                                End If
                            End If

                            ' Looked up after the boost above, so a booster only ever affects the
                            ' word that follows it.
                            iLookupWordID = i_FindStringPositionInSortedArrayWithWildcardsInArray(sUntaggedWord.ToLower, sgBoosterWord, 1, igBoosterWordCount) 'The booster strength (if any) of the current working word
                            If iLookupWordID > 0 Then iLastBooster = igBoosterWordStrength(iLookupWordID) Else iLastBooster = 0

                            ' Runs after emphasis and boosting, so the whole boosted value changes
                            ' sign; neutral words are never flipped.
                            If fWordEmotion(iWordTotal) <> 0 Then
                                If bNegated AndAlso bgNegatingWordsFlipEmotion AndAlso iMinusWordsSinceNegative <= igMaxWordsSinceNegativeToFlip Then 'flip sign of word
                                    fWordEmotion(iWordTotal) = -fWordEmotion(iWordTotal)
                                    If bgReportClassificationRationale Then sEmotionInterpretation &= "[NegatedDueToPreviousWord]"
                                End If
                            End If

                            ' Checked after the flip test, so a negator cannot flip itself and
                            ' only words after it are reached.
                            iLookupWordID = i_FindStringPositionInSortedArrayWithWildcardsInArray(sUntaggedWord.ToLower, sgNegatingWord, 1, igNegatingWordCount) 'The negative word (if any) of the preceding (last) working word
                            If iLookupWordID > 0 Then
                                bNegated = True
                                iMinusWordsSinceNegative = 0
                            Else
                                ' A word that is neither a negator nor, with the ignore flag on, a
                                ' booster adds one to the distance.
                                If iLastBooster = 0 Or bgIgnoreBoosterWordsAfterNegatives = False Then iMinusWordsSinceNegative += 1
                            End If

                            ' Uses the values after negation, e.g. two words at 2 in a row make
                            ' the second 3, while 2 followed by 1 changes nothing.
                            If iWordTotal > 1 Then
                                If fWordEmotion(iWordTotal) > 1 AndAlso fWordEmotion(iWordTotal - 1) > 1 Then
                                    If bgAllowMultiplePositiveWordsToIncreasePositiveEmotion Then
                                        fWordEmotion(iWordTotal) += 1
                                        If bgReportClassificationRationale Then sEmotionInterpretation &= "[+1 MultiplePositiveWords]"
                                    End If
                                ElseIf fWordEmotion(iWordTotal) < -1 AndAlso fWordEmotion(iWordTotal - 1) < -1 Then
                                    If bgAllowMultipleNegativeWordsToIncreaseNegativeEmotion Then
                                        fWordEmotion(iWordTotal) -= 1
                                        If bgReportClassificationRationale Then sEmotionInterpretation &= "[-1 MultiplePositiveWords]"
                                    End If
                                End If
                            End If

                        End If
                    Case "p" 'PUNCTUATION
                        GetPunctuationFromTaggedText(sTaggedSentence, t, sPunctuationBefore, sTaggedPunctuation, sPunctuationEmphasis)

                        If sPunctuationEmphasis <> "" AndAlso sPunctuationEmphasis.IndexOf("!") >= 0 Then
                            ' The emphasis goes to the latest word; with no word yet it lands in
                            ' slot 0, which the sentence scorer never reads.
                            If fWordEmotion(iWordTotal) < 0 Then
                                fWordEmotion(iWordTotal) -= 0.6
                                If bgReportClassificationRationale Then sEmotionInterpretation &= "[-0.6 EmphasisInPunctuation]"
                            ElseIf bgCountNeutralEmotionsAsPositiveForEmphasis OrElse fWordEmotion(iWordTotal) > 1 Then
                                fWordEmotion(iWordTotal) += 0.6
                                If bgReportClassificationRationale Then sEmotionInterpretation &= "[+0.6 EmphasisInPunctuation]"
                            End If

                        End If
                        ' Punctuation is added to the translation with a leading space, the same
                        ' as words.
                        sSentenceTranslation = sSentenceTranslation & " " & sTaggedPunctuation

                    Case "b", "B" 'BOOSTER WORD		
                        'booster words flow through code as words
                        t += 1 'skip booster start/end tags
                    Case "e" 'EMOTICON	
                        GetEmoticonFromTaggedText(sTaggedSentence, t, sUntaggedEmoticon, sTaggedEmoticon)
                        ' An emoticon before any word takes slot 1 as its own entry; the first
                        ' real word then goes to slot 2.
                        If iWordTotal = 0 Then iWordTotal = 1 'just in case still 0 index
                        If sTaggedEmoticon <> "" Then
                            ' Only the first character of the tagged emoticon is tested: a leading
                            ' "-" subtracts 1 from the latest slot and anything else adds 1,
                            ' whatever its table strength.
                            If sTaggedEmoticon.IndexOf("-", 0, 1) >= 0 Then
                                fWordEmotion(iWordTotal) -= 1
                                If bgReportClassificationRationale Then sEmotionInterpretation &= "[-1 Emoticon]"
                            Else
                                fWordEmotion(iWordTotal) += 1
                                If bgReportClassificationRationale Then sEmotionInterpretation &= "[+1 Emoticon]"
                            End If
                            sSentenceTranslation = sSentenceTranslation & " " & sUntaggedEmoticon
                        End If

                    Case Else
                        ' The message box blocks for each unknown tag; the walk then moves one
                        ' character on.
                        MsgBox("Error or unknown tag at" & vbCrLf & sTaggedSentence.Substring(t))
                        t += 1
                End Select
            Else
                t += 1
            End If

            'LOOP TO NEXT ELEMENT OR UP TO END
        End While
    End Sub

    '-----------------------------------------------------------------------------------------------------
    Public Sub GetWordList(ByRef sTaggedSentence As String, iStart As Integer, iEnd As Integer, ByRef iWordIDList() As Integer, ByRef iWordTotal As Integer, bIncludeEmoticons As Boolean, bIncludeNonstandardPunctuation As Boolean, bIncludeCorrectedSpellings As Boolean)
        'Currently just going to put untagged version of every extracted word into the tokenVector
        'if needs be, tags can be put back on (although this wat lose links)
        'Return all words (as tokens)
        '   If spellings need correcting, cYes, then also include corrected spellings and punctuation (AND words with repeated letters inside such words?)
        '   If need emoticons or non standard prinetables (eg punctuation ascent includes these)
        Dim sTaggedWord As String = "", sUntaggedWord As String = "", sTaggedPunctuation As String = "", sPunctuationBefore As String = "", sPunctuationAfter As String = "" 'Initialise empty string
        ' Appends vocabulary IDs from i_FindWordInVocabularyOrAddIt for the words between iStart
        ' and iEnd to iWordIDList, after any already counted in iWordTotal. Options add the tagged
        ' spelling when it differs, "punc_" tokens for "?" and "!", "puncEmph_" tokens for
        ' punctuation emphasis, and "emo_" tokens for emoticons. The tag walk matches
        ' GetEmotionWordList, including the stop at 100 words.
        Dim sTaggedEmoticon As String = "", sUntaggedEmoticon As String = "", sPunctuationEmphasis As String = "" 'Initialise empty string
        Dim iRenewSize As Integer = 1000

        Dim t As Integer = iStart
        Dim bNegated As Boolean = False
        Dim sTaggedElement As String

        ' The list always ends up with at least 1001 slots; a longer list supplied by the caller
        ' keeps its size, and that size becomes the growth point.
        If iWordIDList Is Nothing OrElse UBound(iWordIDList) < iRenewSize Then
            ReDim Preserve iWordIDList(iRenewSize)
        Else
            iRenewSize = UBound(iWordIDList)
        End If

        'MAIN LOOP
        While t < iEnd AndAlso iWordTotal < 100
            sTaggedElement = sTaggedSentence.Substring(t, 1)
            If sTaggedElement = "<" Then
                sTaggedElement = sTaggedSentence.Substring(t + 1, 1) 'is ignoring the / and focus on the tag
                Select Case sTaggedElement
                    Case "w"
                        GetWordFromTaggedText(sTaggedSentence, t, sTaggedWord, sUntaggedWord, sPunctuationAfter)
                        If sUntaggedWord <> "" Then
                            iWordTotal += 1
                            ' Grows by doubling when the count reaches the upper bound, before
                            ' writing, so the write index is always in range.
                            If iWordTotal = iRenewSize Then iRenewSize *= 2 : ReDim Preserve iWordIDList(iRenewSize)
                            iWordIDList(iWordTotal) = i_FindWordInVocabularyOrAddIt(sUntaggedWord.ToLower, 1)
                            ' With bIncludeCorrectedSpellings, a word whose tagged form differs
                            ' yields two IDs, the untagged form first and then the tagged form.
                            If bIncludeCorrectedSpellings AndAlso sUntaggedWord <> sTaggedWord AndAlso sTaggedWord <> "" Then
                                iWordTotal += 1
                                If iWordTotal = iRenewSize Then iRenewSize *= 2 : ReDim Preserve iWordIDList(iRenewSize)
                                iWordIDList(iWordTotal) = i_FindWordInVocabularyOrAddIt(sTaggedWord.ToLower, 1)
                            End If
                        End If
                    Case "p" 'PUNCTUATION
                        GetPunctuationFromTaggedText(sTaggedSentence, t, sPunctuationBefore, sTaggedPunctuation, sPunctuationEmphasis)
                        If bIncludeNonstandardPunctuation Then 'Alternative punctuation is "real" information and can be dealt with separately and <quotes/word> originally normal text
                            ' Only a tagged punctuation of exactly "?" or "!" becomes a token,
                            ' e.g. "punc_?"; other marks add nothing.
                            If sTaggedPunctuation = "?" OrElse sTaggedPunctuation = "!" Then 'If QUESTION MARK OR EXCLAMATION MARK
                                iWordTotal += 1 'add as regular word
                                If iWordTotal = iRenewSize Then iRenewSize *= 2 : ReDim Preserve iWordIDList(iRenewSize)
                                iWordIDList(iWordTotal) = i_FindWordInVocabularyOrAddIt("punc_" & sTaggedPunctuation, 1)
                            End If

                            If sPunctuationEmphasis <> "" Then 'NonStan-punctuation
                                iWordTotal += 1 'add as regular word
                                If iWordTotal = iRenewSize Then iRenewSize *= 2 : ReDim Preserve iWordIDList(iRenewSize)
                                iWordIDList(iWordTotal) = i_FindWordInVocabularyOrAddIt("puncEmph_" & sPunctuationEmphasis, 1)
                            End If
                        End If

                    Case "b", "B" 'BOOSTER WORD		
                        'booster words flow through code as words
                        t += 1 'skip booster start/end tags
                    Case "e" 'EMOTICON	
                        GetEmoticonFromTaggedText(sTaggedSentence, t, sUntaggedEmoticon, sTaggedEmoticon)
                        ' GetEmoticonFromTaggedText is called whether or not bIncludeEmoticons is
                        ' set; only the token depends on the flag.
                        If bIncludeEmoticons Then
                            iWordTotal += 1 'add as regular word
                            If iWordTotal = iRenewSize Then iRenewSize *= 2 : ReDim Preserve iWordIDList(iRenewSize)
                            iWordIDList(iWordTotal) = i_FindWordInVocabularyOrAddIt("emo_" & sTaggedEmoticon, 1)
                        End If

                    Case Else
                        MsgBox("Error or unknown tag at" & vbCrLf & sTaggedSentence.Substring(t))
                        t += 1
                End Select
            Else
                t += 1
            End If

            'LOOP TO NEXT ELEMENT OR UP TO END
        End While
    End Sub

    ''' <summary>
    ''' Loads one word per line, trimmed, into sgCorrectWord from index 1, restarting the count but
    ''' not clearing old entries past it. The array is allocated at 100001 slots only when
    ''' igCorrectWordMax is still 0; a read error shows a message and keeps the words read so far.
    ''' </summary>
    Public Sub LoadCorrectSpellingWords(ByRef sCorrectSpellingFileName As String)
        'precondition: sgCorrectSpellingFileName path has been set
        ' 1 word per line assumed
        If Not IO.File.Exists(sCorrectSpellingFileName) Then Exit Sub

        If igCorrectWordMax = 0 Then
            igCorrectWordMax = 100000
            ReDim sgCorrectWord(igCorrectWordMax)
        End If

        igCorrectWordCount = 0
        Try

            Dim strLine As String
            Dim oSR As New IO.StreamReader(sCorrectSpellingFileName)
            strLine = oSR.ReadLine
            Do Until strLine Is Nothing
                ' Grows before the increment, so when the count equals the bound the array doubles
                ' and index bound + 1 is valid.
                If igCorrectWordCount = igCorrectWordMax Then
                    igCorrectWordMax *= 2
                    ReDim Preserve sgCorrectWord(igCorrectWordMax)
                End If
                igCorrectWordCount += 1
                ' Empty lines are stored too, as empty strings.
                sgCorrectWord(igCorrectWordCount) = strLine.Trim
                strLine = oSR.ReadLine
            Loop
            oSR.Close()
        Catch ex As Exception
            MsgBox("Error reading file " & sCorrectSpellingFileName & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts .txt files only: UBound of 8 or more means at least nine files, with no check of
    ''' which files they are.
    ''' </summary>
    Public Function b_SentimentFilesSavedLocally() As Boolean
        If IO.Directory.Exists(sgSentiStrengthFolder) Then
            Dim sFileNames() As String = IO.Directory.GetFiles(sgSentiStrengthFolder, "*.txt")
            If UBound(sFileNames) >= 8 Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Lists emotion names from the data folder's file names, e.g. "EmotionFearLookupTable.txt"
    ''' gives "Fear"; the plain "EmotionLookupTable.txt" matches the pattern too but becomes empty
    ''' and is left out of a multi-file list.
    ''' </summary>
    Public Function s_ListEmotions() As String
        If IO.Directory.Exists(sgSentiStrengthFolder) Then
            Dim sFileNames() As String = IO.Directory.GetFiles(sgSentiStrengthFolder, "Emotion*LookupTable.txt")
            If UBound(sFileNames) < 0 Then
                Return ""
            Else
                Dim sCurrent As String
                For f = 0 To UBound(sFileNames)
                    sFileNames(f) = s_GetFileNameOfFile(sFileNames(f))
                    ' Replace removes every "Emotion" in the name, including any inside its middle
                    ' part.
                    sFileNames(f) = sFileNames(f).Replace("Emotion", "").Replace("LookupTable.txt", "")
                    If sFileNames(f) <> "" Then sCurrent &= sFileNames(f) & ", "
                Next
                ' With exactly one file its cleaned name is returned, even if that name is empty.
                If UBound(sFileNames) = 0 Then
                    Return sFileNames(0)
                Else
                    ' Trimming spaces then commas removes the trailing ", ", e.g. "Fear, Joy, "
                    ' becomes "Fear, Joy".
                    Return sCurrent.Trim(" "c).Trim(","c)
                End If
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Lists the Emotion*.txt files in sgItemAndFeedIDFolder with "Emotion" and ".txt" removed,
    ''' comma-separated like s_ListEmotions; unlike that function, empty names are not skipped.
    ''' </summary>
    Public Function s_ListEmotionsAlreadyCalculated() As String
        If IO.Directory.Exists(sgSentiStrengthFolder) Then
            Dim sFileNames() As String = IO.Directory.GetFiles(sgItemAndFeedIDFolder, "Emotion*.txt")
            If UBound(sFileNames) < 0 Then
                Return ""
            Else
                Dim sCurrent As String
                For f = 0 To UBound(sFileNames)
                    sFileNames(f) = s_GetFileNameOfFile(sFileNames(f))
                    sFileNames(f) = sFileNames(f).Replace("Emotion", "").Replace(".txt", "")
                    sCurrent &= sFileNames(f) & ", "
                Next
                If UBound(sFileNames) = 0 Then
                    Return sFileNames(0)
                Else
                    Return sCurrent.Trim(" "c).Trim(","c)
                End If
            End If
        Else
            Return ""
        End If

    End Function

    Public Sub DownloadSentimentFilesFromInternet()
        Dim strSentiStrengthDataURL As String = sgSentiStrengthUrl & "SentStrength_Data/"
        Dim sDirectory As String = sgRSSDataFolder & "SentiStrength_Data"

        Dim sLanguage(15) As String
        ' Val of the reply turns cancel or non-numeric input into 0, which falls to Case Else and
        ' exits without downloading.
        Dim iLanguage As Integer = CInt(Val(InputBox("Which language would you like to classify sentiment in?" & vbCrLf _
                                               & "1 English" & vbCrLf _
                                              & "2 Dutch" & vbCrLf _
                                              & "3 German" & vbCrLf _
                                              & "4 Russian" & vbCrLf _
                                              & "5 Spanish" & vbCrLf _
                                              & "Very basic classifications below that work badly" & vbCrLf _
                                              & "6 French" & vbCrLf _
                                              & "7 Polish" & vbCrLf _
                                              & "8 Greek" & vbCrLf _
                                              & "9 Swedish" & vbCrLf _
                                              & "10 Portuguese" & vbCrLf _
                                              & "11 Persian" & vbCrLf _
                                              & "12 Arabic" & vbCrLf _
                                              & "13 Turkish" & vbCrLf _
                                              & "14 Welsh" & vbCrLf _
                                              & "15 Italian", _
                   "Language resources to download", "1")))

        ' Choice 1 uses the base data URL unchanged; choices 2 to 15 append a language folder with
        ' a trailing slash.
        Select Case iLanguage
            Case 1
                'nothing
            Case 2
                strSentiStrengthDataURL &= "dutch/"
            Case 3
                strSentiStrengthDataURL &= "german/"
            Case 4
                strSentiStrengthDataURL &= "russian/"
            Case 5
                strSentiStrengthDataURL &= "spanish/"
            Case 6
                strSentiStrengthDataURL &= "french/"
            Case 7
                strSentiStrengthDataURL &= "polish/"
            Case 8
                strSentiStrengthDataURL &= "greek/"
            Case 9
                strSentiStrengthDataURL &= "swedish/"
            Case 10
                strSentiStrengthDataURL &= "portuguese/"
            Case 11
                strSentiStrengthDataURL &= "persian/"
            Case 12
                strSentiStrengthDataURL &= "arabic/"
            Case 13
                strSentiStrengthDataURL &= "turkish/"
            Case 14
                strSentiStrengthDataURL &= "welsh/"
            Case 15
                strSentiStrengthDataURL &= "italian/"
            Case Else
                Exit Sub
        End Select

        DownloadSentimentFiles(strSentiStrengthDataURL)

    End Sub
    ''' <summary>
    ''' Saves each of a fixed list of lexicon files from sLanguageURL into a data folder under
    ''' sgRSSDataFolder, creating the folder if needed, and first records a language label in
    ''' about.txt.
    ''' </summary>
    Private Sub DownloadSentimentFiles(ByRef sLanguageURL As String)
        Dim sDirectory As String = sgRSSDataFolder & "SentiStrength_Data"

        Dim bDownloadFile As Boolean
        Dim sCurrentContent As String
        Dim iLanguagePos As Integer = sLanguageURL.IndexOf("_Data/")
        ' A URL with text after "_Data/" yields a label from its last segment: "..._Data/dutch/"
        ' is trimmed to "..._Data/dutch", and Substring from the last "/" keeps "/dutch" with its
        ' slash; otherwise the label is "English".
        If iLanguagePos > 0 AndAlso iLanguagePos < sLanguageURL.Length - 6 Then
            sCurrentContent = sLanguageURL.Trim("/"c)
            iLanguagePos = sCurrentContent.LastIndexOf("/")
            If iLanguagePos > 0 Then sCurrentContent = sCurrentContent.Substring(iLanguagePos)
        Else
            sCurrentContent = "English"
        End If


        If Not IO.Directory.Exists(sDirectory) Then
            Try
                IO.Directory.CreateDirectory(sDirectory)
            Catch ex As Exception
                MsgBox("Can't create folder for sentiment files - sentiment analysis not done." & vbCrLf & ex.Message & vbCrLf & sDirectory)
                Exit Sub
            End Try
        End If
        ' The backslash is added only after the folder check, so later paths are plain
        ' concatenations.
        sDirectory &= "\"
        'save which language is saved here
        Dim oSW As IO.StreamWriter
        ' A failure to write about.txt is ignored and downloading carries on.
        Try
            oSW = New IO.StreamWriter(sDirectory & "about.txt")
            oSW.WriteLine(sCurrentContent)
            oSW.Close()
        Catch ex As Exception
        End Try


        ' All eleven names are tried, each fetched through
        ' s_GetPageWaitAndTryAgainIfCantGetSimple.
        Dim strSentiStrengthFiles() As String = New String() {"BoosterWordList.txt", "EmoticonLookupTable.txt", "SentimentLookupTable.txt", "EmotionLookupTable.txt", "EnglishWordList.txt", "Dictionary.txt", "IdiomLookupTable.txt", "IronyTerms.txt", "NegatingWordList.txt", "QuestionWords.txt", "SlangLookupTable.txt"}
        Dim sSavedSentimentFile As String = ""
        For f = 0 To UBound(strSentiStrengthFiles)
            Dim sURL As String = sLanguageURL & strSentiStrengthFiles(f)
            sCurrentContent = s_GetPageWaitAndTryAgainIfCantGetSimple(sURL, Nothing)
            Select Case strSentiStrengthFiles(f)
                ' Empty content for these four table names is not written, so an existing local
                ' file keeps its contents; every other name is written even when empty.
                Case "SentimentLookupTable.txt", "EmotionLookupTable.txt"
                    If sCurrentContent = "" Then bDownloadFile = False Else bDownloadFile = True

                Case "Dictionary.txt", "EnglishWordList.txt" 'either of these should exist
                    If sCurrentContent = "" Then bDownloadFile = False Else bDownloadFile = True
                Case Else
                    bDownloadFile = True
            End Select

            If bDownloadFile Then
                Try
                    Dim oSW2 As New IO.StreamWriter(sDirectory & strSentiStrengthFiles(f))
                    oSW2.WriteLine(sCurrentContent)
                    oSW2.Close()
                    ' DoEvents lets the form repaint between files.
                    System.Windows.Forms.Application.DoEvents()
                Catch ex As Exception
                    MsgBox("Can't save sentiment files - sentiment analysis not done." & vbCrLf & ex.Message & vbCrLf & sDirectory & strSentiStrengthFiles(f))
                    ' The first failed save stops the remaining files.
                    Exit For
                End Try
            End If

        Next

    End Sub

    ''' <summary>
    ''' Downloads only when sgSentiStrengthFolder is missing or holds fewer than nine .txt files.
    ''' </summary>
    Public Sub DownloadSentimentFilesFromInternetIfNotSavedLocally()
        If Not b_SentimentFilesSavedLocally() Then
            DownloadSentimentFilesFromInternet()
        End If
    End Sub

    ''' <summary>
    ''' With bSaveSentimentIndex, makes sure the lexicon files exist, loads them, and scores the
    ''' project's plain-text folder, writing sentiment.txt or Emotion&lt;name&gt;.txt and, if asked,
    ''' Citations.txt. Without it, only citations are written, and only when bSaveCitationIndex is
    ''' set. The splash screen label, if given, is updated between steps.
    ''' </summary>
    Public Sub DetectSentimentAndCountCitationsInAllTexts(ByVal bSaveSentimentIndex As Boolean, ByVal bSaveCitationIndex As Boolean, ByVal bForceReload As Boolean, ByRef sEmotion As String, ByRef frmForm As Form, ByRef pbProgressBar As ProgressBar, Optional ByRef wssWaitSplashScreen As WaitSplashScreen = Nothing)
        If bSaveSentimentIndex Then
            If wssWaitSplashScreen IsNot Nothing Then wssWaitSplashScreen.lblTechnical.Text = "Downloading sentiment files.."
            DownloadSentimentFilesFromInternetIfNotSavedLocally()
            If wssWaitSplashScreen IsNot Nothing Then wssWaitSplashScreen.lblTechnical.Text = "Downloaded sentiment files.."
            ' Checked again after the download attempt, so a failed download gives the message
            ' below rather than a scoring run.
            If b_SentimentFilesSavedLocally() Then
                ' An empty sEmotion means general sentiment; a name switches both the loaded table
                ' and the output file to the emotion-specific ones.
                If sEmotion = "" Then
                    If wssWaitSplashScreen IsNot Nothing Then wssWaitSplashScreen.lblTechnical.Text = "Initialising emotion files.."

                    InitialiseGlobalVariablesNeededForEmotionDetection(bForceReload)

                    If wssWaitSplashScreen IsNot Nothing Then wssWaitSplashScreen.lblTechnical.Text = "Detecting emotion..."
                    ' Input is the project's "time series plain text" folder; output files go to
                    ' its "Item and Feed IDs" folder.
                    DetectSentimentInMozdehPlainTextFolder(sgRSSDataFolder & sgActiveProject & "\time series plain text", sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\sentiment.txt", sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\Citations.txt", bSaveCitationIndex, frmForm, pbProgressBar)
                Else
                    If wssWaitSplashScreen IsNot Nothing Then wssWaitSplashScreen.lblTechnical.Text = "Initialising sentiment files.."

                    InitialiseGlobalVariablesNeededForEmotionDetection(bForceReload, sEmotion)

                    If wssWaitSplashScreen IsNot Nothing Then wssWaitSplashScreen.lblTechnical.Text = "Detecting sentiment..."
                    DetectSentimentInMozdehPlainTextFolder(sgRSSDataFolder & sgActiveProject & "\time series plain text", sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\Emotion" & sEmotion & ".txt", sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\Citations.txt", bSaveCitationIndex, frmForm, pbProgressBar)
                End If
            Else
                MsgBox("Could not find the sentiment data files locally or download them. Please connect to the internet and try again. If you can't do this, please use another computer to download SentiStrength and its datafiles, then unzip its data files to the folder: " & sgRSSDataFolder & "SentiStrength_Data")
            End If
        Else
            ' Without sentiment scoring, the lexicons are neither downloaded nor loaded.
            If bSaveCitationIndex Then DetectCitationsInMozdehPlainTextFolder(sgRSSDataFolder & sgActiveProject & "\time series plain text", sgRSSDataFolder & sgActiveProject & "\Item and Feed IDs\Citations.txt", frmForm, pbProgressBar)
        End If
    End Sub

    Public Sub DetectCitationsInMozdehPlainTextFolder(ByVal sMozdehPlainTextPath As String, ByVal sSaveCitationsFile As String, ByRef frmForm As Form, ByRef pbProgressBar As ProgressBar)
        ' Rationale text is not needed for bulk output, and the flag stays off after this routine
        ' returns.
        bgReportClassificationRationale = False

        Dim oSWCitations As System.IO.StreamWriter
        'save file must be sorted! This is of course sorted in file name order
        Dim sFileNames() As String = IO.Directory.GetFiles(sMozdehPlainTextPath, "*.xml")

        Dim iTotalTexts As Integer = UBound(sFileNames) + 1
        Dim sFile As String, iTextCount As Integer
        If Not iTotalTexts > 0 Then
            MsgBox("Couldn't find any xml files in " & sMozdehPlainTextPath)
            Exit Sub
        End If

        'sort filenames then shouldnt need to sort feedid list!
        QuickSortStrings(sFileNames, 0, UBound(sFileNames), 0)

        Try
            'file exists check already been made
            oSWCitations = New IO.StreamWriter(sSaveCitationsFile, False)
            ' A header row comes first, then one row per item in sorted file-name order.
            oSWCitations.WriteLine("Item" & Chr(9) & "Citations")
        Catch ex2 As Exception
            MsgBox("Error, can't open file " & sSaveCitationsFile & vbCrLf & ex2.Message)
            Exit Sub
        End Try

        For Each sFile In sFileNames
            iTextCount += 1
            ' Format of 0.25 with "0.0%" gives "25.0%", shown in the form caption beside the file
            ' name.
            frmForm.Text = Format(iTextCount / iTotalTexts, "0.0%") & " " & sFile
            UpdateProgressBarThousandthsIfNecessary(pbProgressBar, iTextCount, iTotalTexts)
            System.Windows.Forms.Application.DoEvents()
            DetectCitationsInMozdehPlainTextFile(sFile, oSWCitations)
            ' Uses the default instance of WaitSplashScreen, not a parameter.
            WaitSplashScreen.lblTechnical.Text = "Citations " & Format(iTextCount / iTotalTexts, "0.0%")
        Next
        oSWCitations.Close()

    End Sub

    ''' <summary>
    ''' Same walk as the citation routine, but each file goes to
    ''' DetectSentimentInMozdehPlainTextFile; the citation writer exists only when
    ''' bAlsoSaveCitationIndex is True and stays Nothing otherwise, which the per-file routine
    ''' checks before writing.
    ''' </summary>
    Public Sub DetectSentimentInMozdehPlainTextFolder(ByVal sMozdehPlainTextPath As String, ByVal sSaveSentimentFile As String, ByVal sSaveCitationsFile As String, ByVal bAlsoSaveCitationIndex As Boolean, ByRef frmForm As Form, ByRef pbProgressBar As ProgressBar)
        bgReportClassificationRationale = False

        Dim oSWCitations, oSWSentiment As System.IO.StreamWriter
        'save file must be sorted! This is of course sorted in file name order
        Dim sFileNames() As String = IO.Directory.GetFiles(sMozdehPlainTextPath, "*.xml")

        Dim iTotalTexts As Integer = UBound(sFileNames) + 1
        Dim sFile As String, iTextCount As Integer
        If Not iTotalTexts > 0 Then
            MsgBox("Couldn't find any xml files in " & sMozdehPlainTextPath)
            Exit Sub
        End If

        'sort filenames then shouldnt need to sort feedid list!
        QuickSortStrings(sFileNames, 0, UBound(sFileNames), 0)

        Try
            'file exists check already been made
            If bAlsoSaveCitationIndex Then
                oSWCitations = New IO.StreamWriter(sSaveCitationsFile, False)
                oSWCitations.WriteLine("Item" & Chr(9) & "Citations")
            End If
            oSWSentiment = New IO.StreamWriter(sSaveSentimentFile, False)
            oSWSentiment.WriteLine("Item" & Chr(9) & "PosEmo" & Chr(9) & "NegEmo")

        Catch ex2 As Exception
            MsgBox("Error, can't open file " & sSaveSentimentFile & " or " & sSaveCitationsFile & vbCrLf & ex2.Message)
            ' Closes a citation writer that opened before the sentiment writer failed.
            If oSWCitations IsNot Nothing Then oSWCitations.Close()
            Exit Sub
        End Try

        For Each sFile In sFileNames
            iTextCount += 1
            frmForm.Text = Format(iTextCount / iTotalTexts, "0.0%") & " " & sFile
            UpdateProgressBarThousandthsIfNecessary(pbProgressBar, iTextCount, iTotalTexts)
            System.Windows.Forms.Application.DoEvents()
            DetectSentimentInMozdehPlainTextFile(sFile, oSWSentiment, oSWCitations)
            WaitSplashScreen.lblTechnical.Text = "Senti prog " & Format(iTextCount / iTotalTexts, "0.0%")
        Next
        oSWSentiment.Close()
        If bAlsoSaveCitationIndex Then oSWCitations.Close()
    End Sub

    ''' <summary>
    ''' Reads a file line by line: a line over 25 characters holding "&lt;!--itemstart " starts a
    ''' new item, and every other line joins a text buffer. When a new header arrives, the previous
    ''' item's ID and citations are written if its buffer is not empty, then the header is parsed
    ''' into those variables. An item with no body lines writes no row.
    ''' </summary>
    Public Sub DetectCitationsInMozdehPlainTextFile(ByVal sMozdehPlainTextFile As String, ByVal swSaveCitations As IO.StreamWriter)
        Dim sLine, sName As String
        Dim oSR As IO.StreamReader
        'open file for reading
        Dim strBuffer As String = "", iItemID, iPos, iCitations As Integer, dDate As Date

        Try
            oSR = New IO.StreamReader(sMozdehPlainTextFile)
        Catch ex As Exception
            MsgBox("Error, can't open file " & sMozdehPlainTextFile & vbCrLf & ex.Message)
            Exit Sub
        End Try

        sLine = oSR.ReadLine
        Do Until sLine Is Nothing
            If sLine.Length > 25 AndAlso sLine.IndexOf("<!--itemstart ") >= 0 Then
                If strBuffer <> "" Then
                    swSaveCitations.WriteLine(iItemID & Chr(9) & iCitations)
                    strBuffer = ""
                End If
                ExtractDataFromFeedItemHeading(sLine, dDate, iItemID, iPos, iCitations, False, sName, "")
            Else
                strBuffer &= sLine & vbCrLf
            End If
            sLine = oSR.ReadLine
        Loop

        ' The final item is written only when it has body text and a nonzero ID.
        If strBuffer <> "" AndAlso iItemID <> 0 Then swSaveCitations.WriteLine(iItemID & Chr(9) & iCitations)
        oSR.Close() 'close/NO-reset file after use

    End Sub


    ''' <summary>
    ''' Same item walk as the citation reader, but each buffered item is tagged by
    ''' s_ParseAndTagComment and scored by DetectEmotionInText before its row is written.
    ''' </summary>
    Public Sub DetectSentimentInMozdehPlainTextFile(ByVal sMozdehPlainTextFile As String, ByVal swSaveSentiment As IO.StreamWriter, ByVal swSaveCitations As IO.StreamWriter)
        Dim strEmotionTranslation As String = "", strRationale As String = "", strFeedEmotion As String = ""
        Dim sLine, sContent, sName As String
        Dim oSR As IO.StreamReader
        'open file for reading
        Dim strBuffer As String = ""
        Dim iItemID, iPositive, iNegative, iFeed, iCitations As Integer, dDate As Date

        Try
            oSR = New IO.StreamReader(sMozdehPlainTextFile)
        Catch ex As Exception
            MsgBox("Error, can't open file " & sMozdehPlainTextFile & vbCrLf & ex.Message)
            Exit Sub
        End Try

        sLine = oSR.ReadLine
        Do Until sLine Is Nothing
            If sLine.Length > 25 AndAlso sLine.IndexOf("<!--itemstart ") >= 0 Then
                If strBuffer <> "" Then
                    sContent = s_ParseAndTagComment(strBuffer)
                    DetectEmotionInText(sContent, iPositive, iNegative, strRationale, strEmotionTranslation)

                    ' The negative score is written as a positive number, so -3 appears as 3 in
                    ' the NegEmo column.
                    swSaveSentiment.WriteLine(iItemID & Chr(9) & iPositive & Chr(9) & -iNegative)
                    If swSaveCitations IsNot Nothing Then swSaveCitations.WriteLine(iItemID & Chr(9) & iCitations)
                    strBuffer = ""
                End If
                ExtractDataFromFeedItemHeading(sLine, dDate, iItemID, iFeed, iCitations, False, sName, "")
            Else
                ' Lines are joined with a space: the tagger ends words and emoticons only at a
                ' space, so a line break would stick to the last word of the line.
                strBuffer &= sLine & " "
            End If
            sLine = oSR.ReadLine
        Loop

        ' The last item has no following header to flush it, so it is scored here, provided a
        ' header gave it a nonzero ID.
        If strBuffer <> "" AndAlso iItemID <> 0 Then 'should be but needed incase last article isn't actually an article!		
            sContent = s_ParseAndTagComment(strBuffer)
            DetectEmotionInText(sContent, iPositive, iNegative, strRationale, strEmotionTranslation)

            swSaveSentiment.WriteLine(iItemID & Chr(9) & iPositive & Chr(9) & -iNegative)
            If swSaveCitations IsNot Nothing Then swSaveCitations.WriteLine(iItemID & Chr(9) & iCitations)
        End If
        oSR.Close() 'close/NO-reset file after use
    End Sub

    ''' <summary>
    ''' Parses a header with one-based Mid and InStr positions: t is set two before the first "/"
    ''' found from character 8, or before the first "." when there is no "/". The date text runs
    ''' from t to the next "--&gt;" or, failing that, the next "-", and without either separator the
    ''' date becomes Now. The item and feed IDs are then cut from position 15 around the first space
    ''' after it.
    ''' </summary>
    Public Sub ExtractDataFromFeedItemHeading2(ByRef sHeaderLine As String, ByRef dDate As Date, ByRef iItemID As Integer, ByRef iFeedID As Integer, ByRef iCitations As Integer)
        '<!--itemstart_08/12/2006 22:11:39_5924 (102) - 1 citations-->
        Dim t, iStart, iEnd, iBracketStart As Integer, sDateStr As String
        t = InStr(8, sHeaderLine, "/") - 2 'normal start for date positions before 15 chars total. -2 slash at 16,other at 19
        If t < 0 Then t = InStr(8, sHeaderLine, ".") - 2 'dd.mm.yy date format

        If t < 0 Then
            dDate = Now()
        Else
            ' A space at t moves the start one character on.
            If Mid(sHeaderLine, t, 1) = " " Then t += 1
            iStart = InStr(t, sHeaderLine, "-->")
            If iStart < 1 Then
                iStart = InStr(t, sHeaderLine, "-")
                If iStart < 1 Then
                    ' With no "-->" and no "-", any answer but Yes to the prompt leaves without
                    ' setting the IDs.
                    If MsgBox("Date error in " & sHeaderLine & "  Do you wish to continue index (its safe to stop here and resume later)??", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
                End If
            End If
            ' A date that cannot be cut out or parsed goes to the handler, which asks for a
            ' replacement and resumes at the next line.
            On Error GoTo HandleItemDateError
            sDateStr = Mid(sHeaderLine, t, iStart - t)
            dDate = CDate(sDateStr)
        End If

        ' From here on, errors skip to the next statement, so a failed cut leaves the IDs as they
        ' were or only partly set.
        On Error Resume Next
        ' A t of exactly 15 sets both IDs to 0.
        If t = 15 Then
            iItemID = 0
            iFeedID = 0
        Else
            iEnd = InStr(15, sHeaderLine, " ")
            ' When the first space after position 15 lies past t, only the item ID is read and the
            ' feed ID is set to 0; otherwise both IDs are read from the text before t.
            If iEnd > t Then
                iItemID = Val(Mid(sHeaderLine, 15, iEnd - 1))
                iFeedID = 0
            Else
                iItemID = Val(Mid(sHeaderLine, 15, iEnd - 14 - 1))
                iFeedID = Val(Mid(sHeaderLine, iEnd + 1, t - iEnd - 1))
            End If
        End If


        Exit Sub
' Asks for a replacement date string, then Resume Next continues with the statement after the one
' that failed.
HandleItemDateError:
        MsgBox("ExtractDataFromFeedItemHeading2: Item header format error!" & vbCrLf & sHeaderLine)
        sDateStr = InputBox("Enter new correct date string - IT MUST BE EXACT", , sHeaderLine)
        dDate = CDate(sDateStr)
        Resume Next
    End Sub

End Module
