Imports System.Reflection

''' <summary>
''' Tests of the analysis windows (time-series graph and scanning, classification, language
''' classification, sentiment) and of the rules they rest on.
''' </summary>
Public Class AnalysisTests
    Private Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>Calls a form's own handler or method, as its event would.</summary>
    Private Shared Function Invoke(ByVal o As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(sName, BF).Invoke(o, args)
    End Function

    Private Shared Sub SetField(ByVal o As Object, ByVal sName As String, ByVal value As Object)
        o.GetType.GetField(sName, BF).SetValue(o, value)
    End Sub

    Private Shared Function GetField(ByVal o As Object, ByVal sName As String) As Object
        Return o.GetType.GetField(sName, BF).GetValue(o)
    End Function

    Private Shared Function NewFolder() As String
        Dim s As String = Path.Combine(Path.GetTempPath(), "analysis_" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(s)
        Return s & "/"
    End Function

    ''' <summary>A lexicon of each kind the sentiment loaders read.</summary>
    Private Shared Sub WriteLexicons(ByVal sFolder As String)
        File.WriteAllText(sFolder & "SentimentLookupTable.txt", "love" & vbTab & "3" & vbLf & "good" & vbTab & "2" & vbLf & "sad" & vbTab & "-3" & vbLf & "happ*" & vbTab & "3" & vbLf & "awful" & vbTab & "-4" & vbLf)
        File.WriteAllText(sFolder & "BoosterWordList.txt", "really" & vbTab & "1" & vbLf & "very" & vbTab & "1" & vbLf)
        File.WriteAllText(sFolder & "NegatingWordList.txt", "not" & vbLf & "never" & vbLf)
        File.WriteAllText(sFolder & "EmoticonLookupTable.txt", ":)" & vbTab & "1" & vbLf & ":(" & vbTab & "-1" & vbLf)
        File.WriteAllText(sFolder & "IdiomLookupTable.txt", "over the moon" & vbTab & "4" & vbLf)
        File.WriteAllText(sFolder & "QuestionWords.txt", "what" & vbLf)
        File.WriteAllText(sFolder & "Dictionary.txt", "it" & vbLf & "love" & vbLf)
    End Sub

    ''' <summary>Sentiment of a text as "positive,negative", tagged and scored as the detection does.</summary>
    Private Shared Function Score(ByVal sText As String) As String
        Dim iPos, iNeg As Integer
        Dim sRationale As String = "", sTranslation As String = ""
        ssthEmotionDetectionTagged.DetectEmotionInText(ssthShortInformalTextTagging.s_ParseAndTagComment(sText), iPos, iNeg, sRationale, sTranslation)
        Return iPos & "," & iNeg
    End Function

    <Fact>
    Public Sub SentimentOfATextCountsBoostersNegationEmoticonsAndIdioms()
        ssthEmotionDetectionTagged.sgSentiStrengthFolder = NewFolder()
        WriteLexicons(ssthEmotionDetectionTagged.sgSentiStrengthFolder)
        ssthEmotionDetectionTagged.InitialiseGlobalVariablesNeededForEmotionDetection(True)

        Assert.Equal("3,-1", Score("I love it"))
        Assert.Equal("4,-1", Score("I really love it"))
        Assert.Equal("1,-3", Score("I do not love it"))
        Assert.Equal("3,-1", Score("I am happy"))
        Assert.Equal("1,-1", Score("see you"))
        Assert.Equal("2,-1", Score("see you :)"))
        Assert.Equal("1,-2", Score("see you :("))
        Assert.Equal("4,-1", Score("I am over the moon"))
        ' Stretched to a word of the dictionary, and stressed by the extra letters.
        Assert.Equal("4,-1", Score("I looooove it"))
        ' Each sentence is scored alone and the text takes the strongest of each; "!!" stresses awful.
        Assert.Equal("3,-4", Score("I love it. This is sad and awful!"))
        Assert.Equal("3,-5", Score("I love it. This is sad and awful!!"))
    End Sub

    <Fact>
    Public Sub ScanFindsTheSpikeBurstAndChiSquareOfAKnownSeries()
        ' Ten days of 100 posts; the word is in 2 a day and in 12 on day 6, then 10 on day 7.
        Dim iTotal(10), iCumulative(10), iCount(10) As Integer
        Dim fProportion(10) As Single
        For i As Integer = 1 To 10
            iTotal(i) = 100
            iCumulative(i) = iCumulative(i - 1) + 100
            iCount(i) = If(i = 6, 12, If(i = 7, 10, 2))
            fProportion(i) = iCount(i) / 100.0!
        Next
        TestDialogs.Ui(Sub()
                           Dim frm As frmTimeSeriesScanning = frmTimeSeriesScanning.DefInstance
                           Dim fRelative, fAbsolute, fChi As Single
                           Dim iPeak As Integer
                           frm.CalculateMaxSpikeSizes(iCount, fProportion, 1, 10, 1, fRelative, fAbsolute, iPeak)
                           Assert.Equal(6, iPeak)
                           Assert.Equal(0.1!, fAbsolute, 4)
                           Assert.Equal(6.0!, fRelative, 3)

                           ' A two-day burst starts on day 6 and is held at least 0.1 - 0.02 = 0.08 above the earlier days.
                           frm.CalculateMaxBurstSizes(iCount, fProportion, 1, 10, fRelative, fAbsolute, 2, iPeak)
                           Assert.Equal(6, iPeak)
                           Assert.Equal(0.08!, fAbsolute, 4)

                           frm.CalculateMaxChiSquareSizes(iCount, fProportion, iCount, 1, 10, 1, iTotal, iCumulative, fRelative, fAbsolute, fChi, iPeak)
                           Assert.Equal(6, iPeak)
                           Assert.True(fChi > 15, "chi-square " & fChi)
                           Assert.Equal(frm.f_ChiSq(12, 88, 10, 490), fChi, 3)
                           frm.Close()
                       End Sub)
    End Sub

    <Fact>
    Public Sub LanguageOfATextIsTheClassWithTheMostSimilarLetterBigrams()
        Dim sTraining() As String = {"", "the weather is nice and the people are happy with the new house", "el tiempo es bueno y la gente está contenta con la casa nueva, mañana"}
        Dim iClasses(,,) As Integer, fLengths() As Double, iBigrams(,) As Integer
        modClassificationOfLanguage.InitialiseClassificationArray(iClasses, fLengths, 2)
        modClassificationOfLanguage.InitialiseBigramArray(iBigrams)
        For iClass As Integer = 0 To 2
            modClassificationOfLanguage.CountTextBigrams(sTraining(iClass), iBigrams)
            modClassificationOfLanguage.CopyBigramArrayToClassificationArrayAndResetArray(iBigrams, iClasses, fLengths, iClass)
        Next
        Dim fSimilarity() As Double, iText(,) As Integer, fLength As Double, iCount As Integer

        Assert.Equal(1, modClassificationOfLanguage.i_ClassifyText("where are the people with the house", iClasses, fLengths, 2, fSimilarity, iText, fLength, iCount, 1, 0.1))
        Assert.Equal(2, modClassificationOfLanguage.i_ClassifyText("la gente con la casa es buena", iClasses, fLengths, 2, fSimilarity, iText, fLength, iCount, 1, 0.1))
        Assert.True(fSimilarity(2) > fSimilarity(1))
        ' Too few bigrams to classify.
        Assert.Equal(0, modClassificationOfLanguage.i_ClassifyText("la", iClasses, fLengths, 2, fSimilarity, iText, fLength, iCount, 5, 0.1))
        ' Accented letters are letters: "ñá" is one bigram.
        modClassificationOfLanguage.CountTextBigrams("ñá", iBigrams, iCount)
        Assert.Equal(1, iCount)
    End Sub

    <Fact>
    Public Sub GraphSmoothsAndBucketsTheDailySeries()
        TestDialogs.Ui(Sub()
                           Dim frm As frmTimeSeriesGraph = frmTimeSeriesGraph.DefInstance
                           SetField(frm, "igGraphDataPoints", 4)
                           SetField(frm, "fgGraphYValues", New Double() {0, 3, 6, 9, 12})
                           Invoke(frm, "cmdSmoothLine_Click", frm, EventArgs.Empty)
                           Assert.Equal(New Double() {0, 4.5, 6, 9, 10.5}, CType(GetField(frm, "fgGraphYValues"), Double()))

                           ' Days with 3, 5, 4 and 1 posts in buckets of at least 8: days 1-2 and a short tail 3-4,
                           ' each the post-weighted average of its days.
                           SetField(frm, "igSearchDailyItemCount", New Integer() {0, 3, 5, 4, 1})
                           SetField(frm, "fgGraphYValues", New Double() {0, 8, 16, 10, 20})
                           frm.txtTimeSeriesBucketSize.Text = "8"
                           Invoke(frm, "cmdBucketTimeSeries_Click", frm, EventArgs.Empty)
                           Assert.Equal(New Double() {0, 13, 13, 12, 12}, CType(GetField(frm, "fgGraphYValues"), Double()))
                           frm.Close()
                       End Sub)
    End Sub
End Class
