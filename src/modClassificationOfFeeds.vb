Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Groups feed items by language by comparing each item's letter-bigram counts with per-class
''' counts learned from labelled items, and writes tab-separated reports and optional ARFF files.
''' </summary>
Module modClassificationOfFeeds
    
    '*********START OF CODE FOR CLASSIFYING FEEDS
    Public Const ARFF_LANGUAGE_NONE As Short = 0
    ''' <summary>
    ''' Sparse ARFF output: per-item bigram proportions plus class name and snippet. Matches case 1
    ''' of iARFFType in ClassifyItemsByLanguage.
    ''' </summary>
    Public Const ARFF_LANGUAGE_BIGRAMS As Short = 1
    ''' <summary>
    ''' Dense ARFF output: per-class similarities plus class name and snippet. Matches case 2 of
    ''' iARFFType.
    ''' </summary>
    Public Const ARFF_LANGUAGE_SIMILARITY As Short = 2
    Public igFeedClassification() As Integer
    
    ''' <summary>
    ''' Fills the class bigram arrays and lengths for classes 0 to iHighestClassNumber, either from
    ''' .dat files cached in a folder named after the classification file without its extension, or
    ''' by counting bigrams in the labelled items and then saving them there.
    ''' </summary>
    Public Sub LoadLanguageClassificationArraysForItems(ByRef sClassificationFileName As String, ByRef iClassificationBigramArray(,,) As Integer, ByRef fClassificationBigramArrayLength() As Double, ByRef iClassifiedItemID() As Integer, ByRef iItemClassification() As Integer, ByRef iTotalClassifiedItems As Integer, ByRef sClassName() As String, ByRef iHighestClassNumber As Integer)
        Dim sItembuffer As String
        Dim iBigramArray(,) As Integer
        Dim iItemCount, iClassCount As Integer
        Dim sDataDirectoryName As String
        Dim iDummy As Integer
        Dim sFileName As String
        Dim iItemend As Integer

        'First load the classifications
        Call LoadClassification(sClassificationFileName, iClassifiedItemID, iItemClassification, iTotalClassifiedItems, sClassName, iHighestClassNumber)

        'Create the bigram array
        Call InitialiseBigramArray(iBigramArray)
        'Create the classification array
        Call InitialiseClassificationArray(iClassificationBigramArray, fClassificationBigramArrayLength, iHighestClassNumber)


        'Now see if the classification has already been calculated and saved
        sDataDirectoryName = s_ChopExtension(sClassificationFileName)
        ' The cache is reused if any .dat file is present. Whether every class file exists is not
        ' checked here.
        If Dir(sDataDirectoryName & "\*.dat") <> "" Then
            'data has previously been calculated and saved, read it in
            If MsgBox("Some classification results are already saved - would you like to use these instead of recalculating the language classifications? Choose yes unless you have changed the language file.", MsgBoxStyle.YesNo, sDataDirectoryName & "\*.dat") = MsgBoxResult.Yes Then
                ' One class_N.dat file per class, numbered from 0, the same as in the save loop
                ' below.
                For iClassCount = 0 To iHighestClassNumber
                    sFileName = sDataDirectoryName & "\class_" & Format(iClassCount) & ".dat"
                    Call Load2DLongArrayFromBinaryFile(sFileName, iBigramArray, MAX_VALID_LETTER_CODE, MAX_VALID_LETTER_CODE)
                    'Copy the newly loaded bigrams into the loaded-bigram array
                    Call CopyBigramArrayToClassificationArrayAndResetArray(iBigramArray, iClassificationBigramArray, fClassificationBigramArrayLength, iClassCount)
                Next iClassCount
                ' The stored lengths overwrite the lengths that the copy step just computed from
                ' the loaded arrays.
                sFileName = sDataDirectoryName & "\lengths.dat"
                Call LoadDoubleVectorFromBinaryFile(sFileName, fClassificationBigramArrayLength, iHighestClassNumber)
                '???Fudge required because class numbers should start at 1 to avoid confusing bigram arrays with items classified as irrelevant ???
                If sClassName(0) = "" Then sClassName(0) = "none"
                ' Returns early, so the folder is not recreated and no items are recounted.
                Exit Sub
              Else
                'delete the existing to recalculate with a new language type
                Kill(sDataDirectoryName & "\*.dat")
            End If
        End If
        'Otherwise must calculate
        Call SafeMakeFolder(sDataDirectoryName)

        'Get the itemend item ID
        sItembuffer = "itemend"
        iDummy = 0
        iItemend = i_FindWordInVocabularyOrAddIt(sItembuffer, iDummy)

        ' iBigramArray must be all zeros at the start of each class because CountTextBigrams adds
        ' to it. The copy step at the end of each pass resets it.
        For iClassCount = 0 To iHighestClassNumber
            'Calculate the bigrams for the current class
            For iItemCount = 1 To iTotalClassifiedItems
                If iItemClassification(iItemCount) = iClassCount Then
                    Call GetRSSItemFromID(iClassifiedItemID(iItemCount), sItembuffer, 0, 0, iItemend)
                    iDummy = 0
                    ' Counts build up across all items labelled with this class, so a class with
                    ' no items keeps a zero array and a length of 0.
                    Call CountTextBigrams(sItembuffer, iBigramArray, iDummy)
                End If
            Next iItemCount
            'Save the current class bigrams to the database
            sFileName = sDataDirectoryName & "\class_" & Format(iClassCount) & ".dat"
            ' Saving must come before the copy step, because that step zeroes iBigramArray.
            Call Save2DLongArrayAsBinaryFile(iBigramArray, MAX_VALID_LETTER_CODE, MAX_VALID_LETTER_CODE, sFileName)
            'Copy the newly calculated current bigrams into the bigram array
            Call CopyBigramArrayToClassificationArrayAndResetArray(iBigramArray, iClassificationBigramArray, fClassificationBigramArrayLength, iClassCount)
        Next iClassCount
        ' Saves the lengths after the loop, so lengths.dat holds every class.
        Call SaveDoubleVectorAsBinaryFile(fClassificationBigramArrayLength, iHighestClassNumber, sDataDirectoryName & "\lengths.dat")
        '???Fudge required because class numbers should start at 1 to avoid confusing bigram arrays with items classified as irrelevant ???
        If sClassName(0) = "" Then sClassName(0) = "none"
    End Sub

    ''' <summary>
    ''' Writes one results row per item from iFromItemID to iToItemID inclusive. If iARFFType is 1
    ''' or 2 it also writes an ARFF file. The class arrays must already be loaded, and the two file
    ''' names must be writable.
    ''' </summary>
    Public Sub ClassifyItemsByLanguage(ByRef iFromItemID As Integer, ByRef iToItemID As Integer, ByRef iBigramArrayClass(,,) As Integer, ByRef fBigramArrayLength() As Double, ByRef iLastBigramArrayClass As Integer, ByRef sClassName() As String, ByRef fMinLength As Double, ByRef fMinSimilarity As Double, ByRef iMaxWordsToParse As Integer, ByRef sResultsFileName As String, ByRef sARFFFileName As String, ByRef iARFFType As Integer, ByRef fARFFMinBigramProportion As Single)
        'Assumes initialisation performed elsewhere
        'to set iLastBigramArrayClass + 1 classes with names in sClassname? and bigram frequency
        'arrays iBigramArrayClass with lengths fBigramArrayLength
        'See frmClassificationOfFeedsTest.Initialisation()

        'IN iMaxWordsToParse
        '<=0 none
        '1 only first word
        '... etc.
        'Parameters iLanguageClassBigramArray, fLanguageClassBigramArrayLength, iLastLanguageClass, sLanguageClassName ByRef
        Dim iItemID, lDummy As Integer
        Dim sItemText As String
        Dim iItemClass As Integer
        Dim fItemToClassSimilarity() As Double
        Dim fItemBigramLength As Double
        Dim iItemBigramArray(,) As Integer
        Dim iItemBigramCount As Integer
        Dim iItemend As Integer
        Dim sClownString As String
        Dim iClassCount As Integer

        'Make the arff first values string
        Dim iBigram1, iBigram2 As Integer

        ' A negative or reversed range is rejected before either output file is opened.
        If iFromItemID > iToItemID Or iFromItemID < 0 Then
            MsgBox("System error! From Item ID > To Item ID in ClassifyItemsByLanguage. Not classifying by language.")
            Exit Sub
        End If

        'Get the itemend item ID
        sClownString = "itemend"
        lDummy = 0
        iItemend = i_FindWordInVocabularyOrAddIt(sClownString, lDummy)

        'Work through rows and classify
        FileOpen(222, sResultsFileName, OpenMode.Output)
        ' Headers list classes 1 to iLastBigramArrayClass only. The class 0 similarity is computed
        ' but never written.
        Print(222, "Item" & vbTab & "Class" & vbTab & "Chars" & vbTab & "BiLength")
        For iClassCount = 1 To iLastBigramArrayClass
            Print(222, vbTab & sClassName(iClassCount))
        Next iClassCount
        PrintLine(222, vbTab & "Start of item")
        ' File 223 is opened only for types 1 and 2, and only those types write to it or close it
        ' below. Any other value writes no ARFF output.
        Select Case iARFFType
            Case 0
                'No action
            Case 1
                FileOpen(223, sARFFFileName, OpenMode.Output)
                PrintLine(223, "@relation language_bigrams")
                For iBigram1 = 0 To MAX_VALID_LETTER_CODE
                    For iBigram2 = 0 To MAX_VALID_LETTER_CODE
                        ' Each attribute is named by its two letters: codes 0-25 are a-z and 26-89
                        ' the accented letters 192-255.
                        PrintLine(223, "@attribute " & ChrW(iBigram1 + If(iBigram1 < 26, 97, 166)) & ChrW(iBigram2 + If(iBigram2 < 26, 97, 166)) & " numeric")
                    Next iBigram2
                Next iBigram1
                ' The nominal class list starts with class 0, so every value returned as a class
                ' name has a declared label.
                sClownString = sClassName(0)
                For iClassCount = 1 To iLastBigramArrayClass
                    sClownString = sClownString & ", " & sClassName(iClassCount)
                Next iClassCount
                PrintLine(223, "@attribute language { " & sClownString & " }")
                PrintLine(223, "@attribute snippet string")
                PrintLine(223, "@data")
            ' One numeric similarity attribute per class from 1 upward, followed by the class and
            ' the snippet. Data rows must keep the same order.
            Case 2
                FileOpen(223, sARFFFileName, OpenMode.Output)
                PrintLine(223, "@relation languages")
                sClownString = sClassName(0)
                For iClassCount = 1 To iLastBigramArrayClass
                    PrintLine(223, "@attribute " & sClassName(iClassCount) & "_similarity numeric")
                    sClownString = sClownString & ", " & sClassName(iClassCount)
                Next iClassCount
                PrintLine(223, "@attribute language {" & sClownString & " }")
                PrintLine(223, "@attribute snippet string")
                PrintLine(223, "@data")
        End Select
        ' Inclusive range, so iFromItemID = iToItemID classifies one item.
        For iItemID = iFromItemID To iToItemID
            If iItemID Mod 100 = 0 Then
                'Update the user every 100th item
                mdiMain.DefInstance.Text = Format(iItemID) & "/" & Format(iToItemID)

                ' Lets the window repaint and show progress during long runs.
                Call Application.DoEvents()
            End If

            Call GetRSSItemFromID(iItemID, sItemText, iMaxWordsToParse, 0, iItemend)
            ' Also returns the item's own bigram array and bigram count, which are reused below
            ' for the ARFF row instead of counting again.
            iItemClass = i_ClassifyText(sItemText, iBigramArrayClass, fBigramArrayLength, iLastBigramArrayClass, fItemToClassSimilarity, iItemBigramArray, fItemBigramLength, iItemBigramCount, fMinLength, fMinSimilarity)
            ' BiLength is the Euclidean length of the item's bigram counts, rounded to a whole
            ' number. It is not a character count.
            Print(222, Format(iItemID) & vbTab & Format(iItemClass) & vbTab & Format(Len(sItemText)) & vbTab & Format(fItemBigramLength, "0"))
            For iClassCount = 1 To iLastBigramArrayClass
                Print(222, vbTab & Format(fItemToClassSimilarity(iClassCount), "0.000"))
            Next iClassCount

            ' Snippets are cut to their first 100 characters in both the results file and the ARFF
            ' file.
            If Len(sItemText) > 100 Then
                PrintLine(222, vbTab & Left(sItemText, 100))
            Else
                PrintLine(222, vbTab & sItemText)
            End If
            Select Case iARFFType
                Case 0
                    'No action
                Case 1
                    Dim iMinBigramCount As Integer
                    ' Assigning a Single to an Integer rounds it, so a proportion of 0.05 with 30
                    ' bigrams gives 1.5, which rounds to 2. Only bigrams that occur more than 2
                    ' times are written.
                    iMinBigramCount = fARFFMinBigramProportion * iItemBigramCount
                    Print(223, "{ ")
                    For iBigram1 = 0 To MAX_VALID_LETTER_CODE
                        For iBigram2 = 0 To MAX_VALID_LETTER_CODE
                            ' The comparison is strict, so an item with no bigrams writes no pairs
                            ' and never divides by a zero iItemBigramCount.
                            If iItemBigramArray(iBigram1, iBigram2) > iMinBigramCount Then
                                Print(223, Format(iBigram1 * (MAX_VALID_LETTER_CODE + 1) + iBigram2) & " " & Format(iItemBigramArray(iBigram1, iBigram2) / iItemBigramCount, "0.000") & ", ")
                            End If
                        Next iBigram2
                    Next iBigram1
                    ' The class name and the quoted snippet, the two attributes after the 90 x 90
                    ' bigrams, close each sparse row. An item below the minimum similarity (a
                    ' negative class) is written as class 0.
                    Print(223, Format((MAX_VALID_LETTER_CODE + 1) ^ 2) & " " & sClassName(Math.Max(iItemClass, 0)) & ", ")
                    If Len(sItemText) > 100 Then
                        PrintLine(223, Format((MAX_VALID_LETTER_CODE + 1) ^ 2 + 1) & " " & Chr(34) & Left(sItemText, 100) & Chr(34) & " }")
                    Else
                        PrintLine(223, Format((MAX_VALID_LETTER_CODE + 1) ^ 2 + 1) & " " & Chr(34) & sItemText & Chr(34) & " }")
                    End If
                Case 2
                    'No text, but similarities
                    For iClassCount = 1 To iLastBigramArrayClass
                        Print(223, Format(fItemToClassSimilarity(iClassCount), "0.000") & ", ")
                    Next iClassCount
                    ' The class label follows the similarities in the same order as the header
                    ' attributes.
                    Print(223, sClassName(Math.Max(iItemClass, 0)) & ", ")
                    If Len(sItemText) > 100 Then
                        PrintLine(223, Chr(34) & Left(sItemText, 100) & Chr(34))
                    Else
                        PrintLine(223, Chr(34) & sItemText & Chr(34))
                    End If
            End Select
        Next iItemID

        FileClose(222)
        Select Case iARFFType
            Case 0
                'No action
            Case 2, 1
                ' Closes file 223 only for the types that opened it.
                FileClose(223)
        End Select
    End Sub

    ''' <summary>
    ''' Counts classified items per feed and writes, for each feed, the class with the most items,
    ''' that count, the count for every class, and a sample snippet.
    ''' </summary>
    Public Sub ClassifyFeedsByLanguage(ByRef iFromItemID As Integer, ByRef iToItemID As Integer, ByRef iBigramArrayClass(,,) As Integer, ByRef fBigramArrayLength() As Double, ByRef iLastBigramArrayClass As Integer, ByRef sClassName() As String, ByRef fMinLength As Double, ByRef fMinSimilarity As Double, ByRef iMaxWordsToParse As Integer, ByRef sResultsFileName As String)
        'Assumes initialisation performed elsewhere
        'to set iLastBigramArrayClass + 1 classes with names in sClassname? and bigram frequency
        'arrays iBigramArrayClass with lengths fBigramArrayLength
        'See frmClassificationOfFeedsTest.Initialisation()

        'IN iMaxWordsToParse
        '<=0 none
        '1 only first word
        '... etc.
        'Parameters iLanguageClassBigramArray, fLanguageClassBigramArrayLength, iLastLanguageClass, sLanguageClassName ByRef
        Dim iItemID, lDummy As Integer
        Dim sText As String
        Dim sFeedBestSnippet() As String
        Dim iItemClass As Integer
        Dim fItemToClassSimilarity() As Double
        Dim fItemBigramLength As Double
        Dim iItemBigramArray(,) As Integer
        Dim iItemBigramCount As Integer
        Dim iFeedCount(,) As Integer
        Dim iItemend As Integer
        Dim sClownString As String
        Dim iClassCount As Integer
        Dim iMaxFeedClass, iMaxFeedClassCount As Integer
        Dim iFeedID As Integer

        If iFromItemID > iToItemID Or iFromItemID < 0 Then
            MsgBox("System error! From Item ID > To Item ID in ClassifyItemsByLanguage. Not classifying by language.")
            Exit Sub
        End If

        'Get the itemend item ID
        sClownString = "itemend"
        lDummy = 0
        iItemend = i_FindWordInVocabularyOrAddIt(sClownString, lDummy)

        'Intialise the counting structures
        ReDim iFeedCount(modRSSData.igFeedCount, iLastBigramArrayClass)
        ' Rows go up to igFeedCount and columns up to iLastBigramArrayClass. Both arrays start at
        ' zero or empty each run.
        ReDim sFeedBestSnippet(modRSSData.igFeedCount)

        For iItemID = iFromItemID To iToItemID
            If iItemID Mod 100 = 0 Then
                'Update the user every 100th item
                mdiMain.DefInstance.Text = Format(iItemID)
                Call Application.DoEvents()
            End If

            Call GetRSSItemFromID(iItemID, sText, iMaxWordsToParse, 0, iItemend)
            iItemClass = i_ClassifyText(sText, iBigramArrayClass, fBigramArrayLength, iLastBigramArrayClass, fItemToClassSimilarity, iItemBigramArray, fItemBigramLength, iItemBigramCount, fMinLength, fMinSimilarity)
            iFeedID = igFeedOfItem(iItemID)
            ' Negative results are below the similarity threshold and are not counted. A result of
            ' 0 is counted in column 0, which the report never prints.
            If iItemClass >= 0 Then
                iFeedCount(iFeedID, iItemClass) = iFeedCount(iFeedID, iItemClass) + 1
            End If

            ' Keeps the longest text seen so far for each feed, cut to 100 characters. Once a
            ' snippet reaches 100 characters it no longer changes.
            If Len(sFeedBestSnippet(iFeedID)) < 100 Then
                If Len(sText) > Len(sFeedBestSnippet(iFeedID)) Then
                    If Len(sText) > 100 Then
                        sFeedBestSnippet(iFeedID) = Left(sText, 100)
                    Else
                        sFeedBestSnippet(iFeedID) = sText
                    End If
                End If
            End If
        Next iItemID

        'Now print out the results
        FileOpen(222, sResultsFileName, OpenMode.Output)
        Print(222, "Feed" & vbTab & "Class" & vbTab & "Times")
        For iClassCount = 1 To iLastBigramArrayClass
            Print(222, vbTab & sClassName(iClassCount))
        Next iClassCount
        PrintLine(222, vbTab & "Start of first item")

        ' Feed rows start at 1, so any counts held under feed 0 are not reported.
        For iFeedID = 1 To modRSSData.igFeedCount
            ' Class 0 with a count of 0 is reported when no class from 1 upward has any items. The
            ' strict comparison means a tie goes to the lower class number.
            iMaxFeedClass = 0
            iMaxFeedClassCount = 0
            For iClassCount = 1 To iLastBigramArrayClass
                If iFeedCount(iFeedID, iClassCount) > iMaxFeedClassCount Then
                    iMaxFeedClassCount = iFeedCount(iFeedID, iClassCount)
                    iMaxFeedClass = iClassCount
                End If
            Next iClassCount

            Print(222, Format(iFeedID) & vbTab & Format(iMaxFeedClass) & vbTab & Format(iMaxFeedClassCount))
            For iClassCount = 1 To iLastBigramArrayClass
                Print(222, vbTab & Format(iFeedCount(iFeedID, iClassCount)))
            Next iClassCount
            PrintLine(222, vbTab & sFeedBestSnippet(iFeedID))
        Next iFeedID

        FileClose(222)
    End Sub
    '*********END OF CODE FOR CLASSIFYING FEEDS

End Module
