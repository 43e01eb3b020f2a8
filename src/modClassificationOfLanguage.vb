Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Stores the learned bigram counts for each language class and compares text with them using
''' cosine similarity.
''' </summary>
Module modClassificationOfLanguage

    'DATA STRUCTURE FOR CLASSIFICATION OF LANGUAGE
    Public Const MAX_VALID_LETTER_CODE As Short = 89

    ''' <summary>
    ''' Global class data, indexed by class number 0 to igLanguageClassLast and then by the two
    ''' letter codes 0 to MAX_VALID_LETTER_CODE.
    ''' </summary>
    Public igLanguageClassBigramArray(,,) As Integer
    Public fgLanguageClassBigramArrayLength() As Double
    Public sgLanguageClassName() As String
    Public igLanguageClassLast As Integer

    'CODE FOR CLASSIFYING LANGUAGES
    'Based on counting frequencies of character bigrams
    Public Function s_AboutLanguageBigramsCalculation() As String
        s_AboutLanguageBigramsCalculation = "The bigrams are calculated for " & vbNewLine &
            "all pairs of consecutive letters in the same word" & vbNewLine &
            "This includes" & vbNewLine &
            "    lower and upper-case letters (treated as equal)" & vbNewLine &
            "    accented ASCII letters" & vbNewLine & vbNewLine &
            "More specifically, ASCII 97-122 & 192-255" & vbNewLine &
            "after conversion of upper case to lower case." & vbNewLine & vbNewLine &
            "The training is done on the indexed version of the data, not the raw data." & vbNewLine &
            "The indexed version is the one shown by the search function." & vbNewLine &
            "The pseudo-word itemend is always ignored" & vbNewLine & vbNewLine &
            "Frequencies counted AFTER the stemming used in indexing."
    End Function

    ''' <summary>
    ''' Adds the counts of adjacent letter pairs in sText to iFrequencyArray without clearing it
    ''' first. Only iBigramCount is reset.
    ''' </summary>
    Public Sub CountTextBigrams(ByRef sText As String, ByRef iFrequencyArray(,) As Integer, Optional ByRef iBigramCount As Integer = 0)
        'INPUT: pointer to text, INPUT: frequency array ByRef
        'PURPOSE: Analyse text and load relevant details in iFrequencyArray
        'ASSUMPTION: iFrequencyArray is reinitialised elsewhere
        'iLetter1 and 2 are ASCII values for the lower case letters in the
        'bigram. This assumes that text has been converted to lower case
        'already as part of the stemming process
        '
        'iBigramCount is the number of bigrams recorded in the array.
        'This is instead of counting the characters, since in applications
        'like splitign text into words and then counting the letters pairs
        'can occur if valid letters are separated by invalid letters

        Dim iCharCount, iCharLo As Integer
        Dim iPrevCharLo As Integer
        Dim sChar As String
        Dim iLenText As Integer

        ' The count covers this text only, even when the array already holds counts from earlier
        ' texts.
        iBigramCount = 0
        iLenText = Len(sText)
        ' Starts at the second character, so empty or one-character text adds nothing.
        For iCharCount = 2 To iLenText
            sChar = Mid(sText, iCharCount - 1, 1)
            iPrevCharLo = i_ValidLetterCode(sChar)
            If iPrevCharLo >= 0 Then
                sChar = Mid(sText, iCharCount, 1)
                iCharLo = i_ValidLetterCode(sChar)
                If iCharLo >= 0 Then
                    ' A pair counts only when both characters are valid letters. For example, "ab
                    ' c" adds only "ab", giving a count of 1.
                    iFrequencyArray(iPrevCharLo, iCharLo) = iFrequencyArray(iPrevCharLo, iCharLo) + 1
                    iBigramCount = iBigramCount + 1
                End If
            End If
        Next iCharCount
    End Sub

    ''' <summary>
    ''' Same counting as CountTextBigrams, but applied to each line of a file. Pairs never span a
    ''' line break, and the array is not cleared.
    ''' </summary>
    Public Sub CountTextBigramsFromFile(ByRef sFileName As String, ByRef iFrequencyArray(,) As Integer)
        'INPUT: pointer to filename, INPUT: frequency array ByRef
        'PURPOSE: Analyse text file line-by-line and load relevant details in iFrequencyArray
        'ASSUMPTION: iFrequencyArray is reinitialised elsewhere
        'iLetter1 and 2 are ASCII values for the lower case letters in the
        'bigram. This assumes that text has been converted to lower case
        'already as part of the stemming process
        'Does not require return of number of bigrams, because assumes file
        'has been read after stemming, removal of whitespace, etc.

        Dim sText As String
        Dim iCharCount, iCharLo As Integer
        Dim iPrevCharLo As Integer
        Dim sChar As String
        Dim iLenText As Integer

        ' Uses file number 1, so no other file may hold number 1 during the call.
        FileOpen(1, sFileName, OpenMode.Input)
        Do While Not EOF(1)
            sText = LineInput(1)
            iLenText = Len(sText)
            For iCharCount = 2 To iLenText
                sChar = Mid(sText, iCharCount - 1, 1)
                iPrevCharLo = i_ValidLetterCode(sChar)
                If iPrevCharLo >= 0 Then
                    sChar = Mid(sText, iCharCount, 1)
                    iCharLo = i_ValidLetterCode(sChar)
                    If iCharLo >= 0 Then
                        iFrequencyArray(iPrevCharLo, iCharLo) += 1
                    End If
                End If
            Next iCharCount
        Loop
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Cosine similarity of two bigram arrays. For example, {ab=1, bc=1} against {ab=1} gives 1 /
    ''' √2 / 1 ≈ 0.707. Counts are non-negative, so the result lies between 0 and 1.
    ''' </summary>
    Public Function f_CompareTwoBigramArrays(ByRef iFrequencyArray1(,) As Integer, ByRef fLength1 As Double, ByRef iFrequencyArray2(,) As Integer, ByRef fLength2 As Double) As Double
        'Utility function for testing functions like i_ClassifyText
        'Computes the bigram similarity as the dot-product
        'of the normalised bigram vectors
        'INPUT: iFrequencyArray1 and 2 are the bigram arrays by value
        '       fLength1 and 2 are the values of the vector lengths of bigram arrays by value
        'RETURN: normalised dot-product  (ie similarity) of iFrequencyArray1 and 2
        Dim iCharCount1, iCharCount2, iDotProduct As Integer
        'Exit if one of the articles has no frequencies
        If fLength1 * fLength2 = 0 Then
            ' A zero length means one array is empty. Returning 0 avoids dividing by zero.
            f_CompareTwoBigramArrays = 0
            Exit Function
        End If
        'Compute the dot product
        For iCharCount1 = 0 To MAX_VALID_LETTER_CODE
            For iCharCount2 = 0 To MAX_VALID_LETTER_CODE
                iDotProduct = iDotProduct + iFrequencyArray1(iCharCount1, iCharCount2) * iFrequencyArray2(iCharCount1, iCharCount2)
            Next
        Next
        'Now normalise it
        f_CompareTwoBigramArrays = iDotProduct / fLength1 / fLength2
    End Function

    ''' <summary>
    ''' Same cosine similarity as f_CompareTwoBigramArrays, taking one class from the
    ''' three-dimensional class array.
    ''' </summary>
    Public Function f_CompareBigramArrayToClass(ByRef iBigramArray(,) As Integer, ByRef fBigramLength As Double, ByRef iBigramArrayClass(,,) As Integer, ByRef fBigramArrayClassLength() As Double, ByRef iBigramArrayClassNumber As Integer) As Double
        'INPUT: iFrequencyArray1 = language 1 letter-frequency array
        '       iBigramArrayClass and fBigramArrayClassLength to be searched
        '       iClass = column in iBigramArrayClass to search
        'OUTPUT: f_SimilarTwoBigramArrays = similarity measure
        'Computes the bigram similarity as the dot-product
        'of the normalised bigram vectors
        'Based on code for f_SimilarTwoBigramArrays

        Dim iCharCount1, iCharCount2, iDotProduct As Integer

        'Exit if one of the articles has no frequencies
        If fBigramLength * fBigramArrayClassLength(iBigramArrayClassNumber) = 0 Then
            f_CompareBigramArrayToClass = 0
            Exit Function
        End If

        'Compute the dot product
        For iCharCount1 = 0 To MAX_VALID_LETTER_CODE
            For iCharCount2 = 0 To MAX_VALID_LETTER_CODE
                iDotProduct = iDotProduct + iBigramArray(iCharCount1, iCharCount2) * iBigramArrayClass(iBigramArrayClassNumber, iCharCount1, iCharCount2)
            Next
        Next
        'Now normalise it
        f_CompareBigramArrayToClass = iDotProduct / fBigramLength / fBigramArrayClassLength(iBigramArrayClassNumber)
    End Function

    ''' <summary>
    ''' Euclidean length of the bigram counts. For example, counts of 3 and 4 give 5. It is used as
    ''' the divisor in the similarity functions.
    ''' </summary>
    Public Function f_BigramArrayLength(ByRef iBigramArray(,) As Integer) As Double
        'INPUT: iFrequencyArray to be tested and analysed
        'OUTPUT: f_BigramArrayLength = lenght of the vector
        'Computes the bigram frequency array's vector length
        'for use as a divider in the previous function
        'Used only internally
        Dim iCharCount1, iCharCount2 As Integer, iVectorLengthSquared As Double
        For iCharCount1 = 0 To MAX_VALID_LETTER_CODE
            For iCharCount2 = 0 To MAX_VALID_LETTER_CODE
                iVectorLengthSquared = iVectorLengthSquared + iBigramArray(iCharCount1, iCharCount2) ^ 2
            Next
        Next
        ' An empty array gives 0, which the similarity functions treat as "no frequencies".
        f_BigramArrayLength = System.Math.Sqrt(iVectorLengthSquared)
    End Function

    'Capital letters wdith accent 192-255 and no multiplication symbol 215
    Public Function i_Letter_OLD(ByRef iAscii As Integer) As Integer
        'Returns zero if the ASCII code is invalid
        If iAscii >= 97 And iAscii <= 122 Then i_Letter_OLD = -1 : Exit Function
        If iAscii >= 192 And iAscii <= 255 Then i_Letter_OLD = -1 : Exit Function
        i_Letter_OLD = 0
    End Function

    ''' <summary>
    ''' Upper and lower case map to the same code from 0 to 25, so "Ab" and "ab" count as the same
    ''' bigram. Accented letters 192-255 map to 26-89. Any other character gives -1.
    ''' </summary>
    Public Function i_ValidLetterCode(ByRef sChar As String) As Integer
        'Returns -1 if the ASCII code is invalid
        Select Case Microsoft.VisualBasic.Asc(sChar)
            Case 97 To 122  'a - z
                i_ValidLetterCode = Asc(sChar) - 97
            Case 65 To 90   'A-Z
                i_ValidLetterCode = Asc(sChar) - 65
            Case 192 To 255
                i_ValidLetterCode = Asc(sChar) - 166
            Case Else
                i_ValidLetterCode = -1
        End Select
    End Function

    ''' <summary>
    ''' Returns the best class when its similarity exceeds fMinSimilarity, and a negated class
    ''' number when it does not. Text whose bigram length is below fMinLength gives 0.
    ''' fClassSimilarity is reallocated on each call.
    ''' </summary>
    Public Function i_ClassifyText(ByRef sText As String, ByRef iBigramArrayClass(,,) As Integer, ByRef fBigramArrayLength() As Double, ByRef iLastBigramArrayClass As Integer, ByRef fClassSimilarity() As Double, ByRef iTextBigramArray(,) As Integer, ByRef fTextBigramArrayLength As Double, ByRef iBigramCount As Integer, Optional ByRef fMinLength As Double = 0, Optional ByRef fMinSimilarity As Double = 0) As Integer
        'INPUT: sText = text to analyse
        '       iBigramArrayClass, fBigramArrayLength, iLastBigramArrayClass = array of classes for analysis against the sample text
        '       fMinLength=10 = minimum number of bigrams for classification to be attempted
        '       fMinSimilarity=0.1 = minimum similarity for classification to be allowed
        'OUTPUT: i_ClassifyText = class number, or negative if the calculated class is invalid
        '        iTextBigramArray(,), iTextBigramCount = sample text bigram info which cab save reanalysis
        '        fClassSimilarity() = similarities to classes
        'Original version is labelled "modClassifiers7.xlsm"

        Dim iClassCount As Integer
        Dim iBestClass As Integer
        Dim fBestSimilarity As Double
        
        'Set defaults for the optional inputs
        iTextBigramArray = New Integer(MAX_VALID_LETTER_CODE, MAX_VALID_LETTER_CODE) {}
        ' These parameters are ByRef, so a caller passing 0 gets its own variable changed to 10 or
        ' 0.1.
        If fMinLength = 0 Then fMinLength = 10
        If fMinSimilarity = 0 Then fMinSimilarity = 0.1
        ' The array is freshly allocated above, so counts from earlier texts never carry over.
        Call CountTextBigrams(sText, iTextBigramArray, iBigramCount)
        fTextBigramArrayLength = f_BigramArrayLength(iTextBigramArray)

        'Now find the similarities and classify
        ReDim fClassSimilarity(iLastBigramArrayClass)
        ' This compares the vector length, not the number of bigrams. Ten different bigrams seen
        ' once each give about 3.16, while one bigram seen ten times gives 10.
        If fTextBigramArrayLength < fMinLength Then
            'If too few letters, can't classify it
            i_ClassifyText = 0
            Exit Function
        Else
            For iClassCount = 0 To iLastBigramArrayClass
                fClassSimilarity(iClassCount) = f_CompareBigramArrayToClass(iTextBigramArray, fTextBigramArrayLength, iBigramArrayClass, fBigramArrayLength, iClassCount)
                ' The best similarity starts at 0, so a class is chosen only if it scores above 0.
                ' On a tie the lower class number wins.
                If fClassSimilarity(iClassCount) > fBestSimilarity Then
                    iBestClass = iClassCount
                    fBestSimilarity = fClassSimilarity(iClassCount)
                End If
            Next iClassCount
            'Now take the best class if it exceeds the minimum similarity
            If fBestSimilarity > fMinSimilarity Then
                ' A result of 0 can mean class 0, too few bigrams, or class 0 below the threshold.
                ' Negative results are other classes below the threshold.
                i_ClassifyText = iBestClass
            Else
                'Invalid class should always be negative
                i_ClassifyText = -iBestClass
            End If
        End If
    End Function


    ''' <summary>
    ''' Upper bounds are inclusive, so this holds iLastBigramClass + 1 classes of 90 × 90 cells.
    ''' ReDim discards any previous contents.
    ''' </summary>
    Public Sub InitialiseClassificationArray(ByRef iBigramArrayClass(,,) As Integer, ByRef fBigramArrayClassLength() As Double, ByRef iLastBigramClass As Integer)
        ReDim iBigramArrayClass(iLastBigramClass, MAX_VALID_LETTER_CODE, MAX_VALID_LETTER_CODE)
        ReDim fBigramArrayClassLength(iLastBigramClass)
    End Sub

    ''' <summary>
    ''' Allocates a zeroed 90 × 90 array, ready for counting to add to.
    ''' </summary>
    Public Sub InitialiseBigramArray(ByRef iBigramArray(,) As Integer)
        ReDim iBigramArray(MAX_VALID_LETTER_CODE, MAX_VALID_LETTER_CODE)
    End Sub

    ''' <summary>
    ''' The length must be computed before the copy loop, because the loop zeroes iBigramArray. This
    ''' leaves the array ready for the next class to be counted.
    ''' </summary>
    Public Sub CopyBigramArrayToClassificationArrayAndResetArray(ByRef iBigramArray(,) As Integer, ByRef iBigramArrayClass(,,) As Integer, ByRef fBigramArrayClassLength() As Double, ByRef iBigramClass As Integer)
        'Copies and resets iBigramArray()
        Dim iBigram1 As Integer
        Dim iBigram2 As Integer

        'Set the length too
        fBigramArrayClassLength(iBigramClass) = f_BigramArrayLength(iBigramArray)

        'Make a copy and then reset the bigram array
        For iBigram1 = 0 To MAX_VALID_LETTER_CODE
            For iBigram2 = 0 To MAX_VALID_LETTER_CODE
                iBigramArrayClass(iBigramClass, iBigram1, iBigram2) = iBigramArray(iBigram1, iBigram2)
                iBigramArray(iBigram1, iBigram2) = 0
            Next
        Next
    End Sub

End Module
