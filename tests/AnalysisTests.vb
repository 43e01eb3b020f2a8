Imports System.Reflection

''' <summary>
''' Tests of the analysis windows (time-series graph and scanning, classification, language
''' classification, sentiment) and of the rules they rest on.
''' </summary>
Public Class AnalysisTests
    ''' <summary>
    ''' Instance members of any visibility are found, so the tests can reach the forms' private
    ''' event handlers and fields. Shared members are not found, because BindingFlags.Static is not
    ''' included.
    ''' </summary>
    Private Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>Calls a form's own handler or method, as its event would.</summary>
    Private Shared Function Invoke(ByVal o As Object, ByVal sName As String, ParamArray args() As Object) As Object
        ' The method is looked up by name alone. If the name is overloaded, GetMethod throws
        ' AmbiguousMatchException, and if no method has that name, the call fails on Nothing. The
        ' args array is passed as the method's parameters, for example (sender, EventArgs.Empty)
        ' for a click handler. An exception thrown inside the method reaches the test wrapped in a
        ' TargetInvocationException.
        Return o.GetType.GetMethod(sName, BF).Invoke(o, args)
    End Function

    ''' <summary>
    ''' Writes a form's private field directly, so a handler can be run on chosen data. The value
    ''' must be assignable to the field's type, or SetValue throws.
    ''' </summary>
    Private Shared Sub SetField(ByVal o As Object, ByVal sName As String, ByVal value As Object)
        o.GetType.GetField(sName, BF).SetValue(o, value)
    End Sub

    ''' <summary>
    ''' Returns what the field holds now. For an array field this is the array object itself, so an
    ''' assertion sees exactly what the handler left there.
    ''' </summary>
    Private Shared Function GetField(ByVal o As Object, ByVal sName As String) As Object
        Return o.GetType.GetField(sName, BF).GetValue(o)
    End Function

    ''' <summary>
    ''' Lets the dialog answerer see that a file dialog has closed, before the same dialog is shown
    ''' again.
    ''' </summary>
    Private Shared Sub LetDialogsClose()
        ' Five rounds of a 50 ms sleep and a message pump, about a quarter of a second in all.
        ' This gives the closing dialog's messages time to be processed before the next Answer is
        ' queued.
        For i As Integer = 1 To 5
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        Next
    End Sub

    Private Shared Function NewFolder() As String
        ' The first 8 of the 32 hex digits of a fresh GUID ("N" format has no hyphens) give each
        ' call its own folder under the temp path. Runs and tests therefore do not share files.
        Dim s As String = Path.Combine(Path.GetTempPath(), "analysis_" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(s)
        ' The trailing "/" lets callers append a file name directly, as in sFolder &
        ' "Dictionary.txt". Windows accepts the mixed separators this produces.
        Return s & "/"
    End Function

    ''' <summary>A lexicon of each kind the sentiment loaders read.</summary>
    Private Shared Sub WriteLexicons(ByVal sFolder As String)
        ' Each line is a word or stem, a tab and a strength. The stem "happ*" is what lets "happy"
        ' score 3 in the sentiment test. Negative strengths such as -3 for "sad" and -4 for
        ' "awful" set the negative score.
        File.WriteAllText(sFolder & "SentimentLookupTable.txt", "love" & vbTab & "3" & vbLf & "good" & vbTab & "2" & vbLf & "sad" & vbTab & "-3" & vbLf & "happ*" & vbTab & "3" & vbLf & "awful" & vbTab & "-4" & vbLf)
        ' Boosters add their strength to the following sentiment word: "really love" gives 3 + 1 =
        ' 4.
        File.WriteAllText(sFolder & "BoosterWordList.txt", "really" & vbTab & "1" & vbLf & "very" & vbTab & "1" & vbLf)
        ' Negating words carry no strength. A sentiment word after one of them is scored on the
        ' opposite side.
        File.WriteAllText(sFolder & "NegatingWordList.txt", "not" & vbLf & "never" & vbLf)
        ' Emoticons shift a neutral text from 1 to 2, or from -1 to -2.
        File.WriteAllText(sFolder & "EmoticonLookupTable.txt", ":)" & vbTab & "1" & vbLf & ":(" & vbTab & "-1" & vbLf)
        File.WriteAllText(sFolder & "IdiomLookupTable.txt", "over the moon" & vbTab & "4" & vbLf)
        File.WriteAllText(sFolder & "QuestionWords.txt", "what" & vbLf)
        ' The dictionary is the list that stretched spellings are matched against: "looooove" is
        ' reduced to "love", which is listed here.
        File.WriteAllText(sFolder & "Dictionary.txt", "it" & vbLf & "love" & vbLf)
        File.WriteAllText(sFolder & "SlangLookupTable.txt", "luv" & vbTab & "love" & vbLf)
        File.WriteAllText(sFolder & "IronyTerms.txt", "yeah right" & vbLf)
    End Sub

    ''' <summary>Sentiment of a text as "positive,negative", tagged and scored as the detection does.</summary>
    Private Shared Function Score(ByVal sText As String) As String
        ' The positive and negative scores come back through iPos and iNeg after the call. The
        ' rationale and translation strings are filled by the call but not used here.
        Dim iPos, iNeg As Integer
        Dim sRationale As String = "", sTranslation As String = ""
        ssthEmotionDetectionTagged.DetectEmotionInText(ssthShortInformalTextTagging.s_ParseAndTagComment(sText), iPos, iNeg, sRationale, sTranslation)
        ' The result is formatted as "positive,negative", for example "3,-1". A text with no
        ' lexicon word gives the baseline "1,-1".
        Return iPos & "," & iNeg
    End Function

    ''' <summary>
    ''' Folder of the shared test project, with a trailing "/". It stays Nothing until the first
    ''' OpenProject builds the project, and it is then kept for every later test in the same
    ''' process.
    ''' </summary>
    Private Shared sData As String

    ''' <summary>
    ''' Opens the test project as the wizard opens one, making and indexing it on first use: ten
    ''' days of posts by four English and two Spanish authors, with "earthquake" in six posts on
    ''' day 6, sentiment detected with small lexicons.
    ''' </summary>
    Private Shared Sub OpenProject()
        ' The dialog answerer is reset on every opening, whether or not the project is built on
        ' this call.
        TestDialogs.Reset()
        If sData Is Nothing Then
            sData = NewFolder()
            ' Feeds 1 to 4 post these eight English texts, chosen by (day + feed) Mod 8. For
            ' example, day 3 feed 1 gives index 4, "This is so sad".
            Dim sEnglish() As String = {"I love this sunny weather", "The food was really good today", "I hate waiting for the bus", "What a nice day in the park",
                                        "This is so sad", "We had a great time with friends", "Reading a book about history and science", "See you tomorrow at the market :)"}
            ' Feeds 5 and 6 post these five Spanish texts, chosen by (day + feed) Mod 5. "tren"
            ' (index 1) therefore falls on days 1 and 6 for feed 5 and on days 5 and 10 for feed
            ' 6.
            Dim sSpanish() As String = {"me gusta mucho la comida de hoy", "el tren llega tarde otra vez", "que dia tan bonito en la playa", "vamos a la fiesta con los amigos", "mañana hay un partido de futbol"}
            Dim sQuake() As String = {"There was an earthquake this morning", "The earthquake shook the whole city", "Earthquake damage is awful",
                                      "Everyone is talking about the earthquake", "I felt the earthquake at work", "Earthquake news everywhere, so sad"}
            ' Entry 0 is empty, so a feed number from 1 to 6 indexes its author directly: alice to
            ' dave are English, juan and maria are Spanish.
            Dim sAuthors() As String = {"", "alice", "bob", "carol", "dave", "juan", "maria"}
            Directory.CreateDirectory(sData & "anaproj/time series")
            Dim sbIndex As New System.Text.StringBuilder
            For iFeed As Integer = 1 To 6
                ' Each index row holds the feed ID, a twitter.com URL built from the author, the
                ' fixed fields "60" and "q", and the author name, separated by tabs.
                sbIndex.Append(iFeed & vbTab & "http://twitter.com/" & sAuthors(iFeed) & vbTab & "60" & vbTab & "q" & vbTab & sAuthors(iFeed) & vbCrLf)
            Next
            File.WriteAllText(sData & "anaproj/rssindex.txt", sbIndex.ToString)
            Dim iItem As Integer
            For iDay As Integer = 1 To 10
                Dim sb As New System.Text.StringBuilder
                ' The date is day/month/year. The feed digit is appended to the "1", so feed 3 on
                ' day 6 posts at "06/03/2023 13:00:00".
                Dim sDate As String = Format(iDay, "00") & "/03/2023 1"
                For iFeed As Integer = 1 To 6
                    ' Item IDs run on across all days. Day 6's six regular posts are items 31 to
                    ' 36 and its earthquake posts 37 to 42, so item 31 is feed 1's "See you
                    ' tomorrow at the market :)" and item 39 is "Earthquake damage is awful".
                    iItem += 1
                    ' Each post is a marker line "<!--itemstart ID feed date time-->" followed by
                    ' the post's text on its own line.
                    sb.Append("<!--itemstart " & iItem & " " & iFeed & " " & sDate & iFeed & ":00:00-->" & vbCrLf & If(iFeed <= 4, sEnglish((iDay + iFeed) Mod 8), sSpanish((iDay + iFeed) Mod 5)) & vbCrLf)
                Next
                ' Day 6 gets six extra posts, all at 17:00, from feeds (i Mod 4) + 1, that is 1,
                ' 2, 3, 4, 1, 2. That day then has 12 posts, half of them containing "earthquake".
                If iDay = 6 Then
                    For i As Integer = 0 To 5
                        iItem += 1
                        sb.Append("<!--itemstart " & iItem & " " & (i Mod 4) + 1 & " " & sDate & "7:00:00-->" & vbCrLf & sQuake(i) & vbCrLf)
                    Next
                End If
                ' Each day's file is named 2023.3.<day>.xml, without zero padding.
                File.WriteAllText(sData & "anaproj/time series/2023.3." & iDay & ".xml", sb.ToString)
            Next
            Directory.CreateDirectory(sData & "SentiStrength_Data")
            WriteLexicons(sData & "SentiStrength_Data/")
            ' The project is loaded first so the globals point at its folders before indexing. On
            ' this first pass the branch that needs vocabulary.txt is skipped.
            LoadProject()
            bgIndexUpToLastDay = True
            ' Indexing and scoring every post run only when the project is first built. Later
            ' openings reuse the files these steps left in the cached folder.
            IndexWholeProject(mdiMain.DefInstance, True)
            ssthEmotionDetectionTagged.DetectSentimentAndCountCitationsInAllTexts(True, True, True, "", mdiMain.DefInstance, Nothing, Nothing)
        End If
        ' Loading again picks up what indexing produced, including the item feed IDs, the
        ' sentiment file and the search window's dates guarded by vocabulary.txt.
        LoadProject()
    End Sub

    ''' <summary>The loading steps of frmWizard.OpenSelectedProject for the test project.</summary>
    Private Shared Sub LoadProject()
        ' sData ends with "/" while the project parts use "\", so the paths mix separators.
        ' Windows accepts this.
        sgRSSDataFolder = sData
        sgActiveProject = "anaproj\"
        sgTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
        sgTimeSeriesDateSortedDirectory = sgRSSDataFolder & sgActiveProject & "time series date sorted\"
        ' These counters are cleared so that state left by an earlier test does not carry into
        ' this load.
        igOrderedTimeSeriesFileCount = 0
        igLastFeedItemIDUsed = 0
        bgSubProjectSelected = False
        ' The order follows the wizard: feed list, indexing options, then the time-series arrays
        ' and the file list that rely on them.
        LoadFeedDataFromRssindex()
        LoadRSSIndexingOptionsFile(True, False)
        LoadTimeSeriesGlobalArrays(0)
        LoadTimeSeriesFileListIntoGlobalVariables(0)
        InitialiseVocabulary(sgRSSDataFolder & sgActiveProject & "vocabulary", 10000, False, True)
        ssthEmotionDetectionTagged.sgSentiStrengthFolder = sgRSSDataFolder & "SentiStrength_Data\"
        sgReportsFolder = sgRSSDataFolder & sgActiveProject & "reports"
        sgSubprojectFolder = sgRSSDataFolder & sgActiveProject & "subprojects"
        sgItemAndFeedIDFolder = sgRSSDataFolder & sgActiveProject & "Item and Feed IDs"
        ' The reports folder is created here because every test writes its report files into it.
        Directory.CreateDirectory(sgReportsFolder)
        ' vocabulary.txt exists only once the project has been indexed. Before that, the
        ' item-to-feed map, the sentiment scores and the search dates are left unloaded.
        If File.Exists(sgRSSDataFolder & sgActiveProject & "vocabulary.txt") Then
            LoadFeedIDsOfAllItemsFromFile()
            ' Sentiment scores are loaded only if a previous detection has saved them.
            If File.Exists(sgItemAndFeedIDFolder & "\sentiment.txt") Then LoadSentimentStrengths(sgItemAndFeedIDFolder & "\sentiment.txt")
            ' The search window's date control is filled through TestDialogs.Ui, like all other
            ' form work in these tests.
            TestDialogs.Ui(Sub() frmSearch.DefInstance.InitialiseDateControlFromIndex())
        End If
    End Sub

    ''' <summary>The tab-separated row of a file whose first field is sKey.</summary>
    Private Shared Function s_Row(ByVal sFile As String, ByVal sKey As String) As String
        ' Reads the whole file and compares the first tab-separated field exactly. The first
        ' matching row is returned, or Nothing if no row matches.
        Return File.ReadAllLines(sFile).FirstOrDefault(Function(l) l.Split(CChar(vbTab))(0) = sKey)
    End Function

    <Fact>
    Public Sub SentimentOfATextCountsBoostersNegationEmoticonsAndIdioms()
        ' The lexicons go into a fresh folder of their own, so this test does not depend on the
        ' project.
        ssthEmotionDetectionTagged.sgSentiStrengthFolder = NewFolder()
        WriteLexicons(ssthEmotionDetectionTagged.sgSentiStrengthFolder)
        ssthEmotionDetectionTagged.InitialiseGlobalVariablesNeededForEmotionDetection(True)

        ' "love" scores 3; with no negative word, the negative side stays at the baseline -1.
        Assert.Equal("3,-1", Score("I love it"))
        Assert.Equal("4,-1", Score("I really love it"))
        ' After "not", the 3 of "love" counts as -3, and the positive side falls back to 1.
        Assert.Equal("1,-3", Score("I do not love it"))
        ' "happy" matches the stem "happ*" and scores 3.
        Assert.Equal("3,-1", Score("I am happy"))
        ' No word is in any lexicon, so both sides stay at their baselines of 1 and -1.
        Assert.Equal("1,-1", Score("see you"))
        Assert.Equal("2,-1", Score("see you :)"))
        Assert.Equal("1,-2", Score("see you :("))
        Assert.Equal("4,-1", Score("I am over the moon"))
        ' Stretched to a word of the dictionary, and stressed by the extra letters.
        Assert.Equal("4,-1", Score("I looooove it"))
        ' Each sentence is scored alone and the text takes the strongest of each; "!!" stresses awful.
        Assert.Equal("3,-4", Score("I love it. This is sad and awful!"))
        ' With "!!" the -4 of "awful" rises to -5, while the single "!" of the case above leaves
        ' it at -4.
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
            ' The proportions are 0.02 on most days, 0.12 on day 6 and 0.10 on day 7. The ! suffix
            ' keeps the division in Single.
            fProportion(i) = iCount(i) / 100.0!
        Next
        ' The project is opened so the scanning window has a loaded project, even though the
        ' series here is passed in directly.
        OpenProject()
        TestDialogs.Ui(Sub()
                           Dim frm As frmTimeSeriesScanning = frmTimeSeriesScanning.DefInstance
                           Dim fRelative, fAbsolute, fChi As Single
                           Dim iPeak As Integer
                           ' The days run from 1 to 10. The largest spike is on day 6: absolute
                           ' 0.12 - 0.02 = 0.1, and relative 0.12 / 0.02 = 6.
                           frm.CalculateMaxSpikeSizes(iCount, fProportion, 1, 10, 1, fRelative, fAbsolute, iPeak)
                           Assert.Equal(6, iPeak)
                           Assert.Equal(0.1!, fAbsolute, 4)
                           Assert.Equal(6.0!, fRelative, 3)

                           ' A two-day burst starts on day 6 and is held at least 0.1 - 0.02 = 0.08 above the earlier days.
                           frm.CalculateMaxBurstSizes(iCount, fProportion, 1, 10, fRelative, fAbsolute, 2, iPeak)
                           Assert.Equal(6, iPeak)
                           Assert.Equal(0.08!, fAbsolute, 4)

                           ' The chi-square scan gets the counts and both the daily and the
                           ' cumulative totals, and it also peaks on day 6.
                           frm.CalculateMaxChiSquareSizes(iCount, fProportion, iCount, 1, 10, 1, iTotal, iCumulative, fRelative, fAbsolute, fChi, iPeak)
                           Assert.Equal(6, iPeak)
                           Assert.True(fChi > 15, "chi-square " & fChi)
                           ' The expected value is f_ChiSq for day 6's 12 posts with the word and
                           ' 88 without, against days 1 to 5's 10 with and 490 without, the latter
                           ' taken from iCumulative(5) = 500.
                           Assert.Equal(frm.f_ChiSq(12, 88, 10, 490), fChi, 3)
                           frm.Close()
                       End Sub)
    End Sub

    <Fact>
    Public Sub LanguageOfATextIsTheClassWithTheMostSimilarLetterBigrams()
        ' Class 0 is trained on an empty text and stays empty. Class 1 is English and class 2 is
        ' Spanish.
        Dim sTraining() As String = {"", "the weather is nice and the people are happy with the new house", "el tiempo es bueno y la gente está contenta con la casa nueva, mañana"}
        Dim iClasses(,,) As Integer, fLengths() As Double, iBigrams(,) As Integer
        ' The 2 is the last class index, so the arrays hold classes 0 to 2.
        modClassificationOfLanguage.InitialiseClassificationArray(iClasses, fLengths, 2)
        modClassificationOfLanguage.InitialiseBigramArray(iBigrams)
        For iClass As Integer = 0 To 2
            modClassificationOfLanguage.CountTextBigrams(sTraining(iClass), iBigrams)
            ' Each class's bigram counts are copied into its row of iClasses, and its vector
            ' length is stored in fLengths. The count array is then cleared for the next class.
            modClassificationOfLanguage.CopyBigramArrayToClassificationArrayAndResetArray(iBigrams, iClasses, fLengths, iClass)
        Next
        Dim fSimilarity() As Double, iText(,) As Integer, fLength As Double, iCount As Integer

        ' The 1 and 0.1 are the minimum bigram count and the last parameter. English wins for this
        ' text.
        Assert.Equal(1, modClassificationOfLanguage.i_ClassifyText("where are the people with the house", iClasses, fLengths, 2, fSimilarity, iText, fLength, iCount, 1, 0.1))
        Assert.Equal(2, modClassificationOfLanguage.i_ClassifyText("la gente con la casa es buena", iClasses, fLengths, 2, fSimilarity, iText, fLength, iCount, 1, 0.1))
        Assert.True(fSimilarity(2) > fSimilarity(1))
        ' Too few bigrams to classify.
        Assert.Equal(0, modClassificationOfLanguage.i_ClassifyText("la", iClasses, fLengths, 2, fSimilarity, iText, fLength, iCount, 5, 0.1))
        ' Accented letters are letters: "ñá" is one bigram.
        modClassificationOfLanguage.CountTextBigrams("ñá", iBigrams, iCount)
        Assert.Equal(1, iCount)
        ' Training text where one bigram comes 50,000 times: its square is beyond a 32-bit integer.
        modClassificationOfLanguage.InitialiseBigramArray(iBigrams)
        ' 50,001 letters "a" give 50,000 "aa" bigrams.
        modClassificationOfLanguage.CountTextBigrams(New String("a"c, 50001), iBigrams)
        modClassificationOfLanguage.CopyBigramArrayToClassificationArrayAndResetArray(iBigrams, iClasses, fLengths, 1)
        ' The length is the square root of the sum of squared counts: 50,000² = 2.5e9 exceeds
        ' Int32.MaxValue (2,147,483,647), yet the result is exactly 50,000.
        Assert.Equal(50000.0, fLengths(1))
    End Sub

    <Fact>
    Public Sub GraphSmoothsAndBucketsTheDailySeries()
        OpenProject()
        TestDialogs.Ui(Sub()
                           Dim frm As frmTimeSeriesGraph = frmTimeSeriesGraph.DefInstance
                           ' Index 0 is outside the graph; points 1 to 4 hold 3, 6, 9 and 12.
                           SetField(frm, "igGraphDataPoints", 4)
                           SetField(frm, "fgGraphYValues", New Double() {0, 3, 6, 9, 12})
                           Invoke(frm, "cmdSmoothLine_Click", frm, EventArgs.Empty)
                           ' Each point becomes the mean of itself and its neighbours. Inner
                           ' points use three values, (3+6+9)/3 = 6 and (6+9+12)/3 = 9, while the
                           ' ends use two, (3+6)/2 = 4.5 and (9+12)/2 = 10.5.
                           Assert.Equal(New Double() {0, 4.5, 6, 9, 10.5}, CType(GetField(frm, "fgGraphYValues"), Double()))

                           ' Days with 3, 5, 4 and 1 posts in buckets of at least 8: days 1-2 and a short tail 3-4,
                           ' each the post-weighted average of its days.
                           SetField(frm, "igSearchDailyItemCount", New Integer() {0, 3, 5, 4, 1})
                           SetField(frm, "fgGraphYValues", New Double() {0, 8, 16, 10, 20})
                           frm.txtTimeSeriesBucketSize.Text = "8"
                           Invoke(frm, "cmdBucketTimeSeries_Click", frm, EventArgs.Empty)
                           ' Days 1 and 2 hold 8 posts: (3×8 + 5×16)/8 = 13. The tail, days 3 and
                           ' 4, holds 5 posts: (4×10 + 1×20)/5 = 12. Each day then takes its
                           ' bucket's value.
                           Assert.Equal(New Double() {0, 13, 13, 12, 12}, CType(GetField(frm, "fgGraphYValues"), Double()))
                           frm.Close()
                       End Sub)
    End Sub
    <Fact>
    Public Sub GraphTimeSeriesCountsAQueryDailyShowsADayAndSavesTheSeries()
        OpenProject()
        ' The other saved files are named from this path by adding suffixes such as "_neg" and
        ' "_joined_emo".
        Dim sSaved As String = sgReportsFolder & "/quake series.txt"
        TestDialogs.Ui(Sub()
                           Dim frm As frmTimeSeriesGraph = frmTimeSeriesGraph.DefInstance
                           ' Without plural stemming (the indexing default) as with it, the graph is of the query's matches.
                           bgBasicStemmingNoPlurals = False
                           frm.txtSearch.Text = "earthquake"
                           frm.chkSaveTimeSeriesToFile.Checked = True
                           ' The queued answer fills the save dialog that opens because
                           ' chkSaveTimeSeriesToFile is ticked.
                           TestDialogs.Answer(sSaved)
                           ' The sender is the button itself, as it is when the button is clicked.
                           Invoke(frm, "cmdSearch_Click", frm.cmdSearch, EventArgs.Empty)
                           ' The array holds index 0 and then days 1 to 10. Day 6's 50 comes from
                           ' its 6 matches out of 12 posts.
                           Dim fCounts() As Double = CType(GetField(frm, "fgGraphYValues"), Double())
                           ' As a percentage of each day's posts.
                           Assert.Equal(New Double() {0, 0, 0, 0, 0, 0, 50, 0, 0, 0, 0}, fCounts)
                           ' Day 6's line: 6 matches of 12 posts, and the saved series with its sentiment files.
                           Assert.StartsWith("6" & vbTab & "12" & vbTab, frm.txtDailyCounts.Text.Split({vbCrLf, vbLf}, StringSplitOptions.None)(6))
                           Assert.Equal(frm.txtDailyCounts.Text.Split({vbCrLf}, StringSplitOptions.None)(6), File.ReadAllLines(sSaved)(6))
                           Assert.True(File.Exists(sgReportsFolder & "/quake series_neg.txt"))
                           Assert.Contains("Sentiment", File.ReadAllText(sgReportsFolder & "/quake series_joined_emo.txt"))

                           ' Save Emo data to files: the positive and negative 1-5 counts per day.
                           Invoke(frm, "cmdSaveEmoDataToFiles_Click", frm, EventArgs.Empty)
                           ' These files are named after the query, "earthquake", inside the
                           ' reports folder.
                           Dim sNeg() As String = File.ReadAllLines(sgReportsFolder & "/earthquake.neg.txt")
                           Assert.StartsWith("NegSentiment" & vbTab & "1", sNeg(0))
                           Assert.StartsWith("PosSentiment" & vbTab & "1", File.ReadAllText(sgReportsFolder & "/earthquake.pos.txt"))
                           ' Of day 6's six matches, "awful" scores -4 and the closing "so sad" -3.
                           Assert.EndsWith(vbTab & "4" & vbTab & "0" & vbTab & "1" & vbTab & "1" & vbTab & "0", sNeg(6))

                           ' Clicking day 6 on the graph shows that day's matches in the search window.
                           frm.Location = New System.Drawing.Point(200, 10)
                           Application.DoEvents()
                           ' Days 1 to 10 are taken to span x = 100 to 1000 on the form, so day 6
                           ' lies 5/9 of the way across: 100 + 900 × 5/9 = 600.
                           Dim iX As Integer = 100 + CInt((1000 - 100) * 5 / 9)
                           ' The Click event's arguments carry no point, so the cursor is placed
                           ' over day 6 before the handler runs.
                           Cursor.Position = frm.PointToScreen(New System.Drawing.Point(iX, 300))
                           Invoke(frm, "frmTimeSeriesGraph_Click", frm, EventArgs.Empty)
                           ' Index 5 is day 6, because the list of days starts at index 0.
                           Assert.Equal(5, frmSearch.DefInstance.cboFirstDate.SelectedIndex)
                           Assert.Equal("earthquake", frmSearch.DefInstance.txtSearch.Text)

                           ' A query that cannot name a file: the failed save is reported.
                           frm.txtSearch.Text = "earthquake/day"
                           ' The "/" in the query makes the output name point into a folder that
                           ' does not exist, so the write fails and the handler shows "Did not
                           ' save".
                           Invoke(frm, "cmdSaveEmoDataToFiles_Click", frm, EventArgs.Empty)
                           Assert.Contains(TestDialogs.Seen, Function(s) s.StartsWith("Did not save") AndAlso s.Contains("earthquake/day.neg.txt"))
                           frm.Close()
                       End Sub)
    End Sub

    <Fact>
    Public Sub TimeSeriesScanningFindsTheSpikeWordReportsTopStoriesAndMergesDays()
        OpenProject()
        Dim sScan As String = sgReportsFolder & "/scan.txt"
        TestDialogs.Ui(Sub()
                           Dim frm As frmTimeSeriesScanning = frmTimeSeriesScanning.DefInstance
                           ' Index 0 is the first indexed day. Running the Validating handler
                           ' copies it into the day box as "1".
                           frm.cboFirstDate.SelectedIndex = 0
                           Invoke(frm, "cboFirstDate_Validating", frm.cboFirstDate, New System.ComponentModel.CancelEventArgs)
                           Assert.Equal("1", frm.txtFirstDayToConsider.Text)
                           frm.optSpikeTest.Checked = True
                           frm.chkCalculatePerFeed.Checked = False
                           ' A word must reach 3 times its average proportion and at least 0.2.
                           ' Only "earthquake", at 0.5 on day 6 and 0 on every other day, does.
                           frm.txtSpikeSizeOverAverageSize.Text = "3"
                           frm.txtMinSpikeSize.Text = "0.2"
                           TestDialogs.Answer(sScan)
                           ' The report files are named from "scan.txt" with the measure inserted
                           ' before the extension.
                           Invoke(frm, "cmdTimeSeriesFileForAllWordsMatchingConditions_Click", frm, EventArgs.Empty)
                           ' Only "earthquake" rises from nothing to half of day 6's posts.
                           Dim sRows() As String = File.ReadAllLines(sgReportsFolder & "/scan.proportion of Items containing word.txt").
                               SkipWhile(Function(l) Not l.StartsWith("ID" & vbTab)).Skip(1).ToArray
                           Assert.Single(sRows)
                           Dim sRow() As String = sRows(0).Split(CChar(vbTab))
                           ' Field 7 is the word and field 6 its peak day. The daily values start
                           ' at field 8 for day 1, so day 6 is field 8 + 5. Its 0.500000 is 6 of
                           ' day 6's 12 posts.
                           Assert.Equal("earthquake", sRow(7))
                           Assert.Equal("6", sRow(6))
                           Assert.Equal("0.500000", sRow(8 + 5))
                           Assert.Contains("earthquake", File.ReadAllLines(sgReportsFolder & "/scan.proportion of Items containing word.clusters+time.txt")(1))

                           ' The chi-square scan reporting totals makes its top stories from the totals file.
                           frm.optChiTest.Checked = True
                           frm.txtMinChiSquare.Text = "10"
                           ' Totals are reported instead of proportions, so the chi-square scan
                           ' writes "total Items containing word" files.
                           frm.optReportFeedsPerDayContainingEachWord.Checked = True
                           TestDialogs.Answer(sgReportsFolder & "/chi.txt")
                           Invoke(frm, "cmdTimeSeriesFileForAllWordsMatchingConditions_Click", frm, EventArgs.Empty)
                           Assert.Contains("earthquake", File.ReadAllLines(sgReportsFolder & "/chi.total Items containing word.clusters+time.txt")(1))

                           ' Edit Time Series File: days joined in pairs from the chosen first day.
                           frm.txtDaysToJoinTogether.Text = "2"
                           Dim sFile As String = sgReportsFolder & "/chi.total Items containing word.txt"
                           TestDialogs.Answer(sFile)
                           ' The merged file is named from the chosen file by replacing its final
                           ' "txt" with "merged.txt".
                           Invoke(frm, "cmdEditTimeSeriesFile_Click", frm, EventArgs.Empty)
                           Dim sMerged() As String = File.ReadAllLines(sFile.Substring(0, sFile.Length - 3) & "merged.txt").
                               SkipWhile(Function(l) Not l.StartsWith("ID" & vbTab)).ToArray
                           ' Days are joined in pairs from day 1, so fields 8, 9 and 10 hold days
                           ' 1-2, 3-4 and 5-6.
                           Assert.Equal("2023.3.5-2023.3.6", sMerged(0).Split(CChar(vbTab))(10))
                           Assert.Equal("3.000000", sMerged(1).Split(CChar(vbTab))(10))

                           ' Daily counts of a word, "tren", whose posts fall on days 1, 5, 6 and the last day, 10.
                           Dim iCounts(0) As Integer, iSize As Integer
                           ' The counts array starts with one element and comes back holding index
                           ' 0 plus days 1 to 10. iSize returns the item array size that the next
                           ' call reuses.
                           frm.GetItemFrequencyListForWord("tren", iCounts, iSize, 0, 0)
                           Assert.Equal({0, 1, 0, 0, 0, 1, 1, 0, 0, 0, 1}, iCounts)
                           ' Again with the item array size that the first call handed back.
                           frm.GetItemFrequencyListForWord("tren", iCounts, iSize, 0, 0)
                           Assert.Equal({0, 1, 0, 0, 0, 1, 1, 0, 0, 0, 1}, iCounts)
                           frm.Close()
                       End Sub)
    End Sub
    <Fact>
    Public Sub GeneralClassificationListsKnownBlogsLoadsAClassificationAndSavesFeedStatistics()
        OpenProject()
        Dim sBlogs As String = sgReportsFolder & "/spanish feeds.txt"
        Dim sClasses As String = sgReportsFolder & "/feed classes.txt"
        ' Feed 1 is class 1 "english" and feed 5 is class 2 "spanish". Feed 6 is also class 2 but
        ' gives no name, which makes three classifications in two classes.
        File.WriteAllText(sClasses, "1" & vbTab & "1" & vbTab & "english" & vbCrLf & "5" & vbTab & "2" & vbTab & "spanish" & vbCrLf & "6" & vbTab & "2" & vbCrLf)
        TestDialogs.Ui(Sub()
                           Dim frm As frmClassification = frmClassification.DefInstance
                           frm.txtKnownBlogs.Text = "juan" & vbCrLf & "maria" & vbCrLf
                           TestDialogs.Answer(sBlogs)
                           Invoke(frm, "cmdListFeedURLsMatchingKnownBlogs_Click", frm, EventArgs.Empty)
                           ' Only the feeds whose URLs contain "juan" or "maria" are listed, as
                           ' feed ID, a tab and the URL.
                           Assert.Equal({"5" & vbTab & "http://twitter.com/juan", "6" & vbTab & "http://twitter.com/maria"}, File.ReadAllLines(sBlogs))
                           ' The four feeds that do not match go to a second file named by adding
                           ' ".not.txt".
                           Assert.Equal(4, File.ReadAllLines(sBlogs & ".not.txt").Length)
                           ' A blank line between keywords matches no feed.
                           frm.txtKnownBlogs.Text = "juan" & vbCrLf & vbCrLf & "maria" & vbCrLf
                           ' The same save dialog opens again, so the previous one must be seen to
                           ' close first.
                           LetDialogsClose()
                           TestDialogs.Answer(sgReportsFolder & "/blogs.txt")
                           Invoke(frm, "cmdListFeedURLsMatchingKnownBlogs_Click", frm, EventArgs.Empty)
                           ' Skipping the blank line gives the same two feeds as before.
                           Assert.Equal(File.ReadAllLines(sBlogs), File.ReadAllLines(sgReportsFolder & "/blogs.txt"))

                           TestDialogs.Answer(sClasses)
                           Invoke(frm, "cmdLoadFeedClassification_Click", frm, EventArgs.Empty)
                           Assert.Contains("3 classifications loaded in 2 different classes.", TestDialogs.Seen)

                           frm.chkRSSID.Checked = True
                           frm.chkDomainNameInList.Checked = True
                           frm.chkLoadedFeedClassifications.Checked = True
                           TestDialogs.Answer(sgReportsFolder & "/feeds.arff")
                           Invoke(frm, "cmdSaveBlogStatistics_Click", frm, EventArgs.Empty)
                           Dim sArff() As String = File.ReadAllLines(sgReportsFolder & "/feeds.arff")
                           ' Class 0 appears as "Unknown", followed by the two loaded class names.
                           Assert.Contains("@attribute Classification { ""Unknown"", ""english"", ""spanish"" }", sArff)
                           Dim sData() As String = sArff.SkipWhile(Function(l) l <> "@data").Skip(1).ToArray
                           ' Each feed's row is its ID, its domain field and its class. Feeds 2 to
                           ' 4 have no class and get "?". Feed 6 carries "spanish", the name of
                           ' its class 2.
                           Assert.Equal({"1, ""other"", ""english""", "2, ""other"", ?", "3, ""other"", ?", "4, ""other"", ?", "5, ""other"", ""spanish""", "6, ""other"", ""spanish"""}, sData)

                           ' A class name that starts with a digit is not part of the class number.
                           File.WriteAllText(sClasses, "2" & vbTab & "3" & vbTab & "4 stars" & vbCrLf)
                           LetDialogsClose()
                           TestDialogs.Answer(sClasses)
                           Invoke(frm, "cmdLoadFeedClassification_Click", frm, EventArgs.Empty)
                           Assert.Contains("1 classifications loaded in 3 different classes.", TestDialogs.Seen)
                           ' The class number comes from the second field alone, so "4 stars" is
                           ' stored whole as the name of class 3.
                           Assert.Equal("4 stars", sgClassificationName(3))
                           frm.Close()
                       End Sub)
    End Sub

    <Fact>
    Public Sub LanguageClassificationLearnsFromItemsAndClassifiesTextItemsAndFeeds()
        OpenProject()
        ' Alice's posts are the English training items and Juan's the Spanish ones.
        Dim sTraining As String = sgReportsFolder & "/languages.txt"
        Dim sb As New System.Text.StringBuilder
        ' The training file lists each item of feed 1 as class 1 english and each item of feed 5
        ' as class 2 spanish, using the item-to-feed map loaded with the project.
        For iItem As Integer = 1 To igLastFeedItemIDUsed
            If igFeedOfItem(iItem) = 1 Then sb.Append(iItem & vbTab & "1" & vbTab & "english" & vbCrLf)
            If igFeedOfItem(iItem) = 5 Then sb.Append(iItem & vbTab & "2" & vbTab & "spanish" & vbCrLf)
        Next
        File.WriteAllText(sTraining, sb.ToString)
        Dim sItems As String = sgReportsFolder & "/item languages.txt"
        Dim sFeeds As String = sgReportsFolder & "/feed languages.txt"
        TestDialogs.Ui(Sub()
                           ' Clearing the last class makes the window ask for a training file when
                           ' it is created.
                           igLanguageClassLast = 0
                           ' The answers are used in order: "Yes" to the first question, then the
                           ' training file's path.
                           TestDialogs.Answer("Yes", sTraining)
                           Dim frm As frmLanguageClassification = frmLanguageClassification.DefInstance
                           ' Each class is shown as its number, a colon and its name, with class 0
                           ' as "none".
                           Assert.Equal({"0:none", "1:english", "2:spanish"}, frm.cboLanguageClasses.Items.Cast(Of String).ToArray)

                           frm.txtMinimumBigramSize.Text = "3"
                           frm.txtLanguageText.Text = "el perro come la comida en la playa con los amigos"
                           ' The Spanish text has well over the minimum of 3 bigrams and is
                           ' reported as spanish.
                           Invoke(frm, "cmdClassifyText_Click", frm, EventArgs.Empty)
                           Assert.Contains("Your text seems to be in spanish", TestDialogs.Seen)

                           ' Every item, with an ARFF file of bigram proportions.
                           frm.txtFromID.Text = "1"
                           frm.chkReportResultsAsARFF.Checked = True
                           TestDialogs.Answer(sItems)
                           Invoke(frm, "cmdClassifyAllIDsInTheAboveRange_Click", frm, EventArgs.Empty)
                           For iItem As Integer = 1 To igLastFeedItemIDUsed
                               ' None of maria's posts (feed 6) were in the training, yet each is
                               ' classed as 2, Spanish.
                               If igFeedOfItem(iItem) = 6 Then Assert.Equal("2", s_Row(sItems, iItem.ToString).Split(CChar(vbTab))(1))
                           Next
                           Dim sArff() As String = File.ReadAllLines(sgReportsFolder & "/item languages.arff")
                           Assert.Equal("@attribute language { none, english, spanish }", sArff(1 + 90 * 90))
                           ' The class and snippet follow the 90 x 90 bigram attributes.
                           Assert.EndsWith(", 8100 spanish, 8101 ""el tren llega tarde otra vez"" }", sArff.Last(Function(l) l.Contains("tren")))

                           LetDialogsClose()
                           TestDialogs.Answer(sFeeds)
                           Invoke(frm, "cmdClassifyFeeds_Click", frm, EventArgs.Empty)
                           ' Feed 6 is classed Spanish. Feed 2 (bob), untrained like feed 6, is
                           ' classed English.
                           Assert.StartsWith("6" & vbTab & "2" & vbTab, s_Row(sFeeds, "6"))
                           Assert.StartsWith("2" & vbTab & "1" & vbTab, s_Row(sFeeds, "2"))

                           ' One subproject feed list per language; an old English list is replaced after asking.
                           Directory.CreateDirectory(sgSubprojectFolder & "/feedlists")
                           File.WriteAllText(sgSubprojectFolder & "/feedlists/english.dat", "")
                           ' The answers follow the dialogs in order: the classification file, the
                           ' English list name, "Yes" to replacing the existing english.dat, and
                           ' then the Spanish list name.
                           TestDialogs.Answer(sFeeds, sgSubprojectFolder & "/feedlists/english", "Yes", sgSubprojectFolder & "/feedlists/spanish")
                           Invoke(frm, "cmdConvertClassificationFileToFeedLists_Click", frm, EventArgs.Empty)
                           Assert.Contains("2 classifications saved.", TestDialogs.Seen)
                           ' spanish.dat is expected to be 8 + 4 bytes long.
                           Assert.Equal(8 + 4, New FileInfo(sgSubprojectFolder & "/feedlists/spanish.dat").Length)
                           frm.Close()
                       End Sub)
    End Sub
    <Fact>
    Public Sub SentimentDownloadsLexiconsDetectsReloadsAndReportsWordsFeedsSpikesAndEmotions()
        OpenProject()
        ' Nothing until started, so the Finally block stops the server only if it was started.
        Dim server As WebStandIn.WebStandInServer = Nothing
        ' The current address setting is kept so the Finally block can restore it after the server
        ' run.
        Dim sWebRoot As String = CStr(MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress"))
        Dim sLexicons As String = sgRSSDataFolder & "SentiStrength_Data"
        Dim sIDs As String = sgItemAndFeedIDFolder & "/"
        ' Every lexicon file is removed, so detection has to fetch the lexicons again.
        For Each sFile As String In Directory.GetFiles(sLexicons, "*.txt")
            File.Delete(sFile)
        Next
        Try
            server = StartWebStandIn(sStandInSampleData)
            TestDialogs.Ui(Sub()
                               ' The sentiment window opens from the main window once scores exist.
                               Invoke(mdiMain.DefInstance, "mnuEmotionAnalysis_Click", mdiMain.DefInstance, EventArgs.Empty)
                               ' The menu handler keeps the window it opens in a private field of
                               ' the main window, and it is read from there.
                               Dim frm As frmSentimentAnalysis = CType(GetField(mdiMain.DefInstance, "frmgSentimentAnalysis"), frmSentimentAnalysis)

                               ' Detect: the lexicons come from the web (English), then every post is scored.
                               TestDialogs.Answer("1")
                               Invoke(frm, "cmdDetectSentiment_Click", frm, EventArgs.Empty)
                               Assert.Contains("excellent" & vbTab & "4", File.ReadAllText(sLexicons & "/SentimentLookupTable.txt"))
                               ' Detection first backs up the existing scores, as
                               ' sentiment1_bak.txt.
                               Assert.True(File.Exists(sIDs & "sentiment1_bak.txt"))
                               ' Each post's last word and closing emoticon count: "This is so sad", "... at the market :)".
                               Assert.Equal("31" & vbTab & "2" & vbTab & "1", s_Row(sIDs & "sentiment.txt", "31"))
                               Assert.Equal("13" & vbTab & "1" & vbTab & "3", s_Row(sIDs & "sentiment.txt", "13"))
                               Assert.Equal("Item" & vbTab & "Citations", File.ReadAllLines(sIDs & "Citations.txt")(0))
                               Assert.Contains("Reclassified sentiment: ", File.ReadAllText(sgRSSDataFolder & sgActiveProject & "about.txt"))

                               ' Reload the dictionaries from a chosen folder.
                               TestDialogs.Answer(sLexicons)
                               Invoke(frm, "cmdReloadSentimentDictionaries_Click", frm, EventArgs.Empty)
                               ' The chosen folder is stored with a trailing backslash.
                               Assert.Equal(sLexicons & "\", ssthEmotionDetectionTagged.sgSentiStrengthFolder)
                               ' Reloading rescores the posts, so a second backup, numbered 2,
                               ' appears.
                               Assert.True(File.Exists(sIDs & "sentiment2_bak.txt"))
                               ' Cancelling the folder choice changes nothing.
                               LetDialogsClose()
                               ' No answer is queued, so the folder choice is cancelled and no
                               ' third backup is made.
                               Invoke(frm, "cmdReloadSentimentDictionaries_Click", frm, EventArgs.Empty)
                               Assert.Contains("No folder selected - change not made", TestDialogs.Seen)
                               Assert.False(File.Exists(sIDs & "sentiment3_bak.txt"))

                               ' Average strength of each word of at least 6 posts, and the same list for spikes.
                               frm.txtMinWordFreq.Text = "6"
                               TestDialogs.Answer(sgReportsFolder & "/word emo.txt")
                               Invoke(frm, "cmdListAverageEmotionStrengthsOfWords_Click", frm, EventArgs.Empty)
                               Assert.Equal("earthquake" & vbTab & "6" & vbTab & "6" & vbTab & "2" & vbTab & "1.000" & vbTab & "1.833" & vbTab & "1.000" & vbTab & "3.500", s_Row(sgReportsFolder & "/word emo.txt", "earthquake"))
                               LetDialogsClose()
                               TestDialogs.Answer(sgReportsFolder & "/emo spikes.txt")
                               Invoke(frm, "cmdFindSentimentSpikes_Click", frm, EventArgs.Empty)
                               ' The spike list gives "earthquake" the same row as the word list.
                               Assert.Equal(s_Row(sgReportsFolder & "/word emo.txt", "earthquake"), s_Row(sgReportsFolder & "/emo spikes.txt", "earthquake"))

                               ' Average sentiment of each feed.
                               LetDialogsClose()
                               TestDialogs.Answer(sgReportsFolder & "/feeds.txt")
                               Invoke(frm, "cmdListAverageSentimentOfAllFeeds_Click", frm, EventArgs.Empty)
                               ' The report has a header line and one line per feed, 1 + 6 = 7.
                               Assert.Equal(7, File.ReadAllLines(sgReportsFolder & "/feeds.txt").Length)
                               ' Each feed row starts with the feed ID and the author name taken
                               ' from rssindex.
                               Assert.StartsWith("5" & vbTab & "juan" & vbTab, s_Row(sgReportsFolder & "/feeds.txt", "5"))

                               ' Emotion changes around the peak of a day-by-strength table saved by the graph.
                               Dim frmGraph As frmTimeSeriesGraph = frmTimeSeriesGraph.DefInstance
                               frmGraph.txtSearch.Text = "earthquake"
                               Invoke(frmGraph, "cmdSearch_Click", frmGraph.cmdSearch, EventArgs.Empty)
                               Invoke(frmGraph, "cmdSaveEmoDataToFiles_Click", frmGraph, EventArgs.Empty)
                               Dim sSplit As String = sgReportsFolder & "/split"
                               Directory.CreateDirectory(sSplit)
                               ' The copied table is named "quake - emo split neg.txt", and its
                               ' results row is labelled "quake".
                               File.Copy(sgReportsFolder & "/earthquake.neg.txt", sSplit & "/quake - emo split neg.txt")
                               TestDialogs.Answer(sSplit)
                               ' Day 6's six matches are four at strength 1, one at 3 and one at
                               ' 4. That gives proportions 4/6 = 0.667 and 1/6 = 0.167, and a mean
                               ' strength of (4×1 + 3 + 4)/6 = 1.833.
                               Invoke(frm, "cmdCheckEmoChanges_Click", frm, EventArgs.Empty)
                               ' Day 6 holds every match: high-frequency days have four posts at -1, one at -3 and one at -4.
                               Assert.Equal("quake" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" &
                                            vbTab & "0.667" & vbTab & "0.000" & vbTab & "0.167" & vbTab & "0.167" & vbTab & "0.000" & vbTab & "1.833",
                                            String.Join(vbTab, File.ReadAllLines(sSplit & "/emosplit-negResults.txt")(1).Split(CChar(vbTab)).Take(13)))

                               ' A named emotion from its own lexicon, then loaded back.
                               File.WriteAllText(sLexicons & "/EmotionAngerLookupTable.txt", "hate" & vbTab & "-4" & vbLf & "awful" & vbTab & "-3" & vbLf)
                               ' The answer names the emotion whose lexicon,
                               ' EmotionAngerLookupTable.txt, is read.
                               TestDialogs.Answer("Anger")
                               Invoke(mdiMain.DefInstance, "mnuDetectEmotionInAllTexts_Click", mdiMain.DefInstance, EventArgs.Empty)
                               Assert.Equal("Anger", ssthEmotionDetectionTagged.sgEmotionTypeLoaded)
                               Assert.Equal("39" & vbTab & "1" & vbTab & "3", s_Row(sIDs & "EmotionAnger.txt", "39"))
                               TestDialogs.Answer("Anger")
                               ' Loading the saved anger scores puts item 39's 3 back into
                               ' igItemNegEmo.
                               Invoke(mdiMain.DefInstance, "mnuLoadEmotionScores_Click", mdiMain.DefInstance, EventArgs.Empty)
                               Assert.Equal(3, igItemNegEmo(39))
                               frmGraph.Close()
                               frm.Close()
                           End Sub)
        Finally
            ' Runs even when an assertion fails, so the server is stopped and the setting
            ' restored.
            If server IsNot Nothing Then server.Stop()
            MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress") = sWebRoot
            ' The loaded emotion type is set back to "Sentiment" so that later tests work with
            ' sentiment scores again.
            ssthEmotionDetectionTagged.sgEmotionTypeLoaded = "Sentiment"
        End Try
    End Sub
End Class
