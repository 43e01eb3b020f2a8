' Turns the frequency tables and counters left by a search into charts on the form and into
' plain-text summaries for the snippet box and tooltips, and prepares the form when it loads. Each
' chart routine resets the axes, titles and series of chtSentiment or chtRetweets before adding
' points, so whichever routine ran last decides what the shared chtRetweets chart shows. The
' summary functions read shared global counts and arrays, mostly indexed from 1, and return an
' empty string when there is nothing to report. On load, the nouns for the data source are chosen
' before the interface is configured, because the reposts caption is built from them.
Imports System.Text
Imports System.Windows.Forms.DataVisualization.Charting

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills chtSentiment from proportion arrays indexed 1 to 5, then writes the same statistics
    ''' text to the chart tooltip and the snippet box. Nothing happens until an emotion lexicon is
    ''' loaded and proportions exist. In stacked mode, series i-1 holds score i as two points,
    ''' positive then negative, so each strength stacks inside the Pos and Neg columns. Otherwise
    ''' series 0 holds the positive proportions and series 1 the negative ones across the five
    ''' strengths.
    ''' </summary>
    Private Sub DrawSentimentGraphs(ByRef fPosProportion() As Double, fNegProportion() As Double, ByRef iPosTexts() As Integer, ByRef iNegTexts() As Integer)

        Dim i As Integer
        Dim sS As String

        If bgEmoLoaded = False Or fPosProportion Is Nothing Then Exit Sub

        If chtSentiment.Visible = False Then chtSentiment.Visible = True

        If bgSentimentGraphUseStacked = True Then

            chtSentiment.Legends(0).Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top

            'clear the chart (should be already)
            chtSentiment.Series(0).Points.Clear()
            chtSentiment.Series(1).Points.Clear()

            chtSentiment.ChartAreas(0).AxisY.Maximum = 1

            chtSentiment.ChartAreas(0).AxisY.Title = "Proportion of texts"
            chtSentiment.ChartAreas(0).AxisX.Title = "Sentiment"

            ' Series(i-1) needs the chart to already have at least five series, and each is
            ' cleared again here so that it holds exactly two points.
            For i = 1 To 5
                chtSentiment.Series(i - 1).Points.Clear()
                chtSentiment.Series(i - 1).Points.Add(fPosProportion(i))
                chtSentiment.Series(i - 1).Points.Add(fNegProportion(i))
            Next i

            ' Only series 0 gets labels, because all series share the same two X positions.
            chtSentiment.Series(0).Points(0).AxisLabel = "Pos"
            chtSentiment.Series(0).Points(1).AxisLabel = "Neg"
        Else

            chtSentiment.Legends(0).Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top

            'clear the chart (should be already)
            chtSentiment.Series(0).Points.Clear()
            chtSentiment.Series(1).Points.Clear()

            chtSentiment.ChartAreas(0).AxisY.Maximum = 1

            chtSentiment.ChartAreas(0).AxisY.Title = "Proportion of texts"
            chtSentiment.ChartAreas(0).AxisX.Title = "Sentiment strength"

            ' Series 0 and 1 were cleared above, so each ends with five points, index 0 for score
            ' 1 up to index 4 for score 5, which match the five labels below.
            For i = 1 To 5
                chtSentiment.Series(0).Points.Add(fPosProportion(i))
                chtSentiment.Series(1).Points.Add(fNegProportion(i))
            Next i

            chtSentiment.Series(0).Points(0).AxisLabel = "None"
            chtSentiment.Series(0).Points(1).AxisLabel = "Weak"
            chtSentiment.Series(0).Points(2).AxisLabel = "Moderate"
            chtSentiment.Series(0).Points(3).AxisLabel = "Strong"
            chtSentiment.Series(0).Points(4).AxisLabel = "V. strong"
        End If

        ' s_MakeSentimentInfo also sets fgAveragePos and fgAverageNeg, so those globals are
        ' current once the graph is drawn.
        sS = s_MakeSentimentInfo(fPosProportion, fNegProportion, iPosTexts, iNegTexts)

        'assign the tooltip to the chart
        ToolTip1.SetToolTip(Me.chtSentiment, sS)

        txtSnippet.Text = sgEmotionTypeLoaded & " analyis results" & vbCrLf & sS
    End Sub


    ''' <summary>
    ''' Returns the geometric mean of the retweet-style values of the matches with its interval, or
    ''' a hint on how to turn it on. The global table keeps values in igCitationVal and their counts
    ''' in igCitationFreq, both from index 0 to igCitationValCount inclusive. Tables with fewer than
    ''' 1000 distinct values are always processed; larger ones only when bgRetweetCountsCIs is set.
    ''' </summary>
    Private Function s_CalculateAverageRetweetsOfSearchMatches() As String

        '25 July 2014
        Dim sS As String
        Dim i, j, k As Integer
        Dim iVals() As Integer
        Dim fMeanLog, fUpper, fLower As Double

        If igCitationValCount = 0 Then Return ""

        If bgRetweetCountsCIs = True Or igCitationValCount < 1000 Then
            'calculate confidence intervals

            'extend the values
            For i = 0 To igCitationValCount
                k = k + igCitationFreq(i)
            Next i
            ' k now holds the number of texts; with no texts there is nothing to average.
            If k = 0 Then Return ""
            ' The table is expanded to one entry per text from index 1, e.g. values 0 and 2 with
            ' counts 3 and 1 give iVals(1..4) = 0, 0, 0, 2.
            ReDim iVals(k)
            k = 0
            For i = 0 To igCitationValCount
                For j = 1 To igCitationFreq(i)
                    k = k + 1
                    iVals(k) = igCitationVal(i)
                Next j
            Next

            'should work with 0 valued data
            Stats.ConfidenceIntervalGeometric1(iVals, k, fMeanLog, fLower, fUpper)

            ' sS starts as Nothing, which VB concatenates as an empty string, so the result begins
            ' with a blank line.
            sS = sS & vbCrLf & vbCrLf & "Geometric mean retweets/ratings/scores " & Format(fMeanLog, "0.0000") _
            & " (" & Format(fLower, "0.0000") & ", " & Format(fUpper, "0.0000") & ")"

        Else

            sS = sS & vbCrLf & vbCrLf & "To see average retweet/ratings for the search matches recalculate after ticking: Analyse menu, Calculate geometric mean retweet counts and confidence intervals for new searches"
        End If

        Return sS

    End Function

    ''' <summary>
    ''' Returns the geometric mean number of words per matching text with its interval, taken from
    ''' igSearchMatchWordCount, or an empty string when no text was counted.
    ''' </summary>
    Private Function s_AverageTextLengthForQueryResults() As String

        Dim fMean, fUpper, fLower As Double

        If igSearchMatchWordCountCount < 1 Then Return ""

        'get confidence intervals for the mean number of words per text
        Stats.ConfidenceIntervalGeometric1(igSearchMatchWordCount, igSearchMatchWordCountCount, fMean, fLower, fUpper)

        Return "Average (geometric mean) text length and 95% confidence interval:" & vbCrLf & Format(fMean, "0.000") & " (" & Format(fLower, "0.000") & "," & Format(fUpper, "0.000") & ")"

    End Function

    ''' <summary>
    ''' Lists the match count and name of each project label from 1 to igProjectLabelsCount that has
    ''' at least one match. The closing line counts labels with matches, not matching texts; e.g.
    ''' labels matched 4 and 1 times give "2 matches". An error while reading one label is swallowed
    ''' and that label is left out.
    ''' </summary>
    Private Function s_LabelsForQueryResults() As String
        Dim sb As New StringBuilder(10000)
        Dim i, k As Integer

        sb.Append(vbCrLf & "Matches" & vbTab & "Label" & vbCrLf)

        For i = 1 To igProjectLabelsCount
            Try
                If igSearchMatchLabelsFreq(i) > 0 Then
                    sb.Append(igSearchMatchLabelsFreq(i) & vbTab & sgProjectLabels(i) & vbCrLf)
                    k = k + 1
                End If
            Catch ex As Exception

            End Try
        Next i

        sb.Append(vbCrLf & k & " matches" & vbCrLf)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds a table of the countries of the matches, in the order the sort leaves in
    ''' iTempRanking, with each count shown as a share of all country matches. Countries with no
    ''' matches are left out, and the whole table is empty when the total is zero.
    ''' </summary>
    Private Function s_CountriesForQueryResults() As String
        Dim sb As New StringBuilder(10000)
        Dim i, iTotal As Integer
        ' Sized to the country count so positions 1 to igProjectCountriesCount exist; index 0 is
        ' not used.
        Dim iTempRanking(igProjectCountriesCount) As Integer

        sb.Append(vbCrLf & "Matches" & vbTab & "%" & vbTab & "Country" & vbCrLf)


        For i = 1 To igProjectCountriesCount
            iTempRanking(i) = i
            iTotal = iTotal + igSearchMatchCountriesFreq(i)
        Next i

        'don't just produce a list of zero matches
        If iTotal = 0 Then Return ""

        ' Afterwards only iTempRanking is read, as positions into igSearchMatchCountriesFreq, so
        ' rows appear in the order this call leaves in the ranking array.
        Call Sort.QuickSortNumbersDescendingViaIndex(igSearchMatchCountriesFreq, iTempRanking, 1, igProjectCountriesCount)

        For i = 1 To igProjectCountriesCount
            Try
                If igSearchMatchCountriesFreq(iTempRanking(i)) > 0 Then
                    ' Share example: 3 matches out of a total of 12 format as 25.0%.
                    sb.Append(igSearchMatchCountriesFreq(iTempRanking(i)) & vbTab & Format(igSearchMatchCountriesFreq(iTempRanking(i)) / iTotal, "0.0%") & vbTab & sgProjectCountries(iTempRanking(i)) & vbCrLf)
                End If
            Catch ex As Exception

            End Try
        Next i

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Same layout as the country table, for the users of the matches. Each slot holds a count in
    ''' igSearchMatchUserIdFreq and an id into sgFeedURL, which supplies the name shown. Unlike the
    ''' country table, rows are not filtered by count, so every slot from 1 to
    ''' igSearchMatchUserIdCount is printed, and a row whose lookup throws is skipped.
    ''' </summary>
    Private Function s_UsersForQueryResults() As String
        Dim sb As New StringBuilder(10000)
        Dim i, iTotal As Integer
        Dim iTempRanking(igSearchMatchUserIdCount) As Integer

        sb.Append(vbCrLf & "Matches" & vbTab & "%" & vbTab & "User" & vbCrLf)


        For i = 1 To igSearchMatchUserIdCount
            iTempRanking(i) = i
            iTotal = iTotal + igSearchMatchUserIdFreq(i)
        Next i

        'don't just produce a list of zero matches
        If iTotal = 0 Then Return ""

        'sort the array
        Call Sort.QuickSortNumbersDescendingViaIndex(igSearchMatchUserIdFreq, iTempRanking, 1, igSearchMatchUserIdCount)

        For i = 1 To igSearchMatchUserIdCount
            Try
                sb.Append(igSearchMatchUserIdFreq(iTempRanking(i)) & vbTab & Format(igSearchMatchUserIdFreq(iTempRanking(i)) / iTotal, "0.0%") & vbTab & sgFeedURL(igSearchMatchUserId(iTempRanking(i))) & vbCrLf)
            Catch ex As Exception

            End Try
        Next i

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Lists gender counts. The array slot is the gender code plus one, so code -1 sits in slot 0
    ''' and codes 0 to 9 sit in slots 1 to 10. Percentages are relative only to the MALE, FEMALE and
    ''' NONBINARY slots.
    ''' </summary>
    Private Function s_GendersForQueryResults() As String
        Dim sb As New StringBuilder(10000)
        Dim iGender As Integer
        Dim iTotal As Integer

        sb.Append(vbCrLf & "Matches" & vbTab & "%" & vbTab & "Gender" & vbCrLf)

        iTotal = igSearchMatchGendersFreq(MALE + 1) + igSearchMatchGendersFreq(FEMALE + 1) + igSearchMatchGendersFreq(NONBINARY + 1)

        ' When those three slots are all zero the divisor becomes 1, so the divisions below never
        ' fail.
        If iTotal = 0 Then iTotal = 1

        ' Code 0 is printed first and without a percentage, which leaves its % column empty.
        iGender = 0
        If igSearchMatchGendersFreq(iGender + 1) > 0 Then
            sb.Append(igSearchMatchGendersFreq(iGender + 1) & vbTab & vbTab & s_GenderName(iGender) & vbCrLf)
        End If

        'now other popular genders
        iGender = -1
        ' Code -1 comes next, then codes 1 to 9; a slot the array lacks throws inside the Try and
        ' is skipped.
        If igSearchMatchGendersFreq(iGender + 1) > 0 Then
            sb.Append(igSearchMatchGendersFreq(iGender + 1) & vbTab & Format(igSearchMatchGendersFreq(iGender + 1) / iTotal, "0.0%") & vbTab & s_GenderName(iGender) & vbCrLf)
        End If

        For iGender = 1 To 9
            Try
                If igSearchMatchGendersFreq(iGender + 1) > 0 Then
                    sb.Append(igSearchMatchGendersFreq(iGender + 1) & vbTab & Format(igSearchMatchGendersFreq(iGender + 1) / iTotal, "0.0%") & vbTab & s_GenderName(iGender) & vbCrLf)
                End If
            Catch ex As Exception

            End Try
        Next iGender

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds the score table and statistics text for the sentiment results and stores the mean
    ''' positive and negative scores in fgAveragePos and fgAverageNeg. The means come from the
    ''' proportions, e.g. positive proportions 0.5, 0.3, 0.2, 0, 0 for scores 1 to 5 give 1*0.5 +
    ''' 2*0.3 + 3*0.2 = 1.7. The spread comes from the per-score text counts and gives a
    ''' normal-approximation interval of mean ± 1.96 × SD / √n.
    ''' </summary>
    Private Function s_MakeSentimentInfo(ByRef fPosProportion() As Double, fNegProportion() As Double, ByRef iPosTexts() As Integer, ByRef iNegTexts() As Integer) As String
        'make a string showing number and percentage of positive and negative texts

        'cursing bug fix 2021-07-11

        Dim sS As String
        Dim i As Integer
        Dim iTexts As Integer
        Dim fTotalPos, fTotalNeg As Double
        Dim fSDPos, fSDNeg As Double
        Dim fBootStrapPos, fBootStrapNeg, fBootStrapPosLower, fBootStrapNegLower, fBootStrapPosUpper, fBootStrapNegUpper As Double

        sS = "Score" & vbTab & "Pos" & vbTab & "Neg" & vbCrLf

        ' Reset first because the loop below adds into these globals.
        fgAveragePos = 0
        fgAverageNeg = 0

        For i = 1 To 5
            sS = sS & i & vbTab & Format(fPosProportion(i), "0.00%").PadLeft(6) & vbTab & Format(fNegProportion(i), "0.00%").PadLeft(6) & vbCrLf
            fgAveragePos = fgAveragePos + (i * fPosProportion(i))
            fgAverageNeg = fgAverageNeg + (i * fNegProportion(i))
        Next i

        'calculate average emotion
        For i = 1 To 5
            fTotalPos = fTotalPos + iPosTexts(i) * ((i - fgAveragePos) ^ 2)
            fTotalNeg = fTotalNeg + iNegTexts(i) * ((i - fgAverageNeg) ^ 2)
            ' n is taken from the positive counts alone and also divides the negative sum, so both
            ' intervals use the same number of texts.
            iTexts = iTexts + iPosTexts(i)
        Next i
        fSDPos = Math.Sqrt(fTotalPos / iTexts)
        fSDNeg = Math.Sqrt(fTotalNeg / iTexts)

        sS = sS & vbCrLf _
        & "Average and 95% confidence intervals:" & vbCrLf _
        & "Pos" & " " & Format(fgAveragePos, "0.0000") _
        & " (" & Format(fgAveragePos - (1.96 * fSDPos / Math.Sqrt(iTexts)), "0.0000") _
        & ", " & Format(fgAveragePos + (1.96 * fSDPos / Math.Sqrt(iTexts)), "0.0000") _
        & ")" & vbCrLf _
        & "Neg" & " " & Format(fgAverageNeg, "0.0000") _
        & " (" & Format(fgAverageNeg - (1.96 * fSDNeg / Math.Sqrt(iTexts)), "0.0000") _
        & ", " & Format(fgAverageNeg + (1.96 * fSDNeg / Math.Sqrt(iTexts)), "0.0000") _
        & ")" & vbCrLf _
        & "Av pos  -  Av neg:" & vbTab & Format(fgAveragePos - fgAverageNeg, "0.0000")

        'some bootstrap sentiment confidence intervals
        If bgBootstrapSentimentCIs = True Or iTexts < 1000 Then
            'calculate confidence intervals

            If iTexts > 1000 Then ProgressBarStart(2)

            ' Bootstrap intervals run when the option is ticked or there are fewer than 1000
            ' texts. Above 1000 texts a two-step progress bar is started, advanced once between
            ' the two calls and stopped after the second.
            Dim iScores(5) As Integer

            For i = 1 To 5
                iScores(i) = i
            Next i

            ' iScores maps table positions 1 to 5 to scores 1 to 5, and the proportions serve as
            ' the frequency table; both calls get the same count and settings.
            Call Stats.BootStrapMeanConfidenceIntervalFromFrequencyTable(iScores, fPosProportion, 5, iTexts, 0.05, 1000, _
            fBootStrapPos, fBootStrapPosLower, fBootStrapPosUpper)

            If iTexts > 1000 Then ProgressBarContinue(1)

            Call Stats.BootStrapMeanConfidenceIntervalFromFrequencyTable(iScores, fNegProportion, 5, iTexts, 0.05, 1000, _
            fBootStrapNeg, fBootStrapNegLower, fBootStrapNegUpper)

            If iTexts > 1000 Then ProgressBarStop()

            sS = sS & vbCrLf & vbCrLf _
            & "Bootstrap 95% CIs" & vbCrLf _
            & "Pos" & " " & Format(fBootStrapPos, "0.0000") _
            & " (" & Format(fBootStrapPosLower, "0.0000") _
            & ", " & Format(fBootStrapPosUpper, "0.0000") _
            & ")" & vbCrLf _
            & "Neg" _
            & " " & Format(fBootStrapNeg, "0.0000") _
            & " (" & Format(fBootStrapNegLower, "0.0000") _
            & ", " & Format(fBootStrapNegUpper, "0.0000") _
            & ")"
        Else
            'only warn about bootstrap sentiment confidence intervals if there are more than 10000 texts
            If iTexts > 10000 Then
                ' Reached only when the option is off and there are at least 1000 texts; above
                ' 10000 texts the hint warns more strongly.
                sS = sS & vbCrLf & vbCrLf & "To see bootstrap " & sgEmotionTypeLoaded & " confidence intervals" & " (very very slow)" _
            & " recalculate after ticking: Analyse menu, Calculate bootstrap sentiment confidence intervals"
            Else
                sS = sS & vbCrLf & vbCrLf & "To see bootstrap " & sgEmotionTypeLoaded & " confidence intervals" & " (slow)" _
            & " recalculate after ticking: Analyse menu, Calculate bootstrap sentiment confidence intervals"
            End If
        End If

        Return sS
    End Function

    ''' <summary>
    ''' Draws the rating distribution as five columns of proportions. The divisor sums the counts at
    ''' positions 1 to iCitationValCount, while the columns read positions 1 to 5. Example: counts
    ''' 2, 0, 3, 5, 10 give columns 0.1, 0, 0.15, 0.25, 0.5. Axis labels are ten times the position,
    ''' so rating 1 is labelled 10 and rating 5 is labelled 50.
    ''' </summary>
    Private Sub DrawTripAdvisorGraphs(ByRef iCitationVal() As Integer, iCitationFreq() As Integer, iCitationValCount As Integer)

        Dim i, iTotalCitations As Integer

        'draw a simple chart
        For i = 1 To iCitationValCount
            iTotalCitations = iTotalCitations + iCitationFreq(i)
        Next i

        ' With no reviews the chart is left as it was.
        If iTotalCitations < 1 Then Exit Sub


        chtRetweets.Visible = True

        'reset the zoom
        chtRetweets.ResetAutoValues()

        ' The ResetAutoValues call just before this clears automatic axis values left over from
        ' the previous chart.
        chtRetweets.Series(0).ChartType = SeriesChartType.Column
        chtRetweets.ChartAreas(0).AxisX.Title = "Overall rating"
        chtRetweets.ChartAreas(0).AxisY.Title = "Proportion of reviews"
        chtRetweets.Legends(0).Enabled = False
        chtRetweets.Series(0).Points.Clear()

        chtRetweets.ChartAreas(0).AxisY.Maximum = 1

        For i = 1 To 5
            chtRetweets.Series(0).Points.Add(iCitationFreq(i) / iTotalCitations)
            chtRetweets.Series(0).Points(i - 1).AxisLabel = CStr(i * 10)
        Next i

    End Sub

    ''' <summary>
    ''' Plots the number of matching texts per date as a line on chtRetweets, reading both arrays
    ''' from index 0 to iDateTimeSearchMatchesCount inclusive. Only dates with at least one match
    ''' become points, so the line joins across empty dates instead of dropping to zero.
    ''' </summary>
    Private Sub DrawTimeSeriesGraphs(ByRef iDateTimeSearchMatches() As Integer, ByRef dDateTimeSearchMatchesDate() As Date, iDateTimeSearchMatchesCount As Integer)

        Dim i As Integer

        If iDateTimeSearchMatchesCount < 1 Then Exit Sub
        If chtRetweets.Visible = False Then chtRetweets.Visible = True

        '27 May 2012
        'show a special case for retweets...
        chtRetweets.Series(0).ChartType = SeriesChartType.Line
        chtRetweets.Series(0).XValueType = ChartValueType.DateTime
        chtRetweets.ChartAreas(0).AxisX.Title = "Publication date"
        chtRetweets.ChartAreas(0).AxisY.Title = sgDataSource & " texts"
        chtRetweets.Legends(0).Enabled = False
        chtRetweets.Series(0).Name = sgRetweetsName
        chtRetweets.Series(0).Points.Clear()

        ' NaN hands the X range back to the chart's automatic scaling, which clears any limits a
        ' previous chart set.
        chtRetweets.ChartAreas(0).AxisX.Minimum = Double.NaN
        chtRetweets.ChartAreas(0).AxisX.Maximum = Double.NaN


        ' The Y axis is pinned to start at 0, while its top stays automatic.
        chtRetweets.ChartAreas(0).AxisY.Minimum = 0
        chtRetweets.ChartAreas(0).AxisY.Maximum = Double.NaN


        For i = 0 To iDateTimeSearchMatchesCount
            If iDateTimeSearchMatches(i) > 0 Then
                '27 May 2012
                chtRetweets.Series(0).Points.AddXY(dDateTimeSearchMatchesDate(i), iDateTimeSearchMatches(i))
            End If
        Next i
    End Sub


    ''' <summary>
    ''' Plots each distinct value against the share of texts that have it, for positions 0 to
    ''' iCitationValCount. For example, counts 6 and 2 for values 0 and 5 give the points (0, 0.75)
    ''' and (5, 0.25). Values with no texts are not plotted, and nothing is drawn when all counts
    ''' are zero.
    ''' </summary>
    Private Sub DrawCitationGraphs(ByRef iCitationVal() As Integer, iCitationFreq() As Integer, iCitationValCount As Integer)

        Dim i, iTotalCitations As Integer

        'draw a simple chart
        For i = 0 To iCitationValCount
            iTotalCitations = iTotalCitations + iCitationFreq(i)
        Next i

        If iTotalCitations < 1 Then Exit Sub

        chtRetweets.Visible = True

        'reset the zoom
        chtRetweets.ResetAutoValues()

        chtRetweets.Series(0).ChartType = SeriesChartType.Point
        chtRetweets.Series(0).XValueType = ChartValueType.Int64
        chtRetweets.ChartAreas(0).AxisX.Title = sgRetweetsName
        chtRetweets.ChartAreas(0).AxisY.Title = "Proportion of texts"
        chtRetweets.Legends(0).Enabled = False
        chtRetweets.Series(0).Name = sgRetweetsName
        chtRetweets.Series(0).Points.Clear()

        chtRetweets.ChartAreas(0).AxisX.Minimum = 0
        chtRetweets.ChartAreas(0).AxisY.Minimum = 0

        ' Proportions cannot go above 1, so the Y axis is fixed to the range 0 to 1.
        chtRetweets.ChartAreas(0).AxisY.Maximum = 1
        For i = 0 To iCitationValCount
            If iCitationFreq(i) > 0 Then
                chtRetweets.Series(0).Points.AddXY(iCitationVal(i), iCitationFreq(i) / iTotalCitations)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Prepares the search form: fills the subproject list and the sort, label and country boxes,
    ''' sets the source-specific nouns and controls, the title, the shared tooltips and the charts.
    ''' </summary>
    Private Sub frmSearch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim bMakeProjectFolder, bQuick As Boolean

        bQuick = False
        bMakeProjectFolder = False


        If bgCompulsoryAnonymityVersion = True Then
            txtSearch.BackColor = Color.LightCyan
        End If

        Call InitialiseDateControlFromIndex()

        'for v4.0 and later:
        'allow use of subprojects...
        cboSubProject.Items.Clear()

        ' These three fixed entries always take positions 0 to 2, so the subproject files listed
        ' after them start at position 3.
        cboSubProject.Items.Add("[Using current subproject (if any)]")
        cboSubProject.Items.Add("[Use all data - ignore all subprojects]")
        cboSubProject.Items.Add("[Use all subprojects consecutively - only if saving data]")

        If System.IO.Directory.Exists(sgSubprojectFolder) Then

            ' Dir with a pattern starts a listing, and each Dir() without arguments returns the
            ' next match until it returns an empty string; .dat files are listed before .txt
            ' files.
            Dim s As String = Dir(sgSubprojectFolder & "\*.dat", FileAttribute.Normal)
            Do While s <> ""
                cboSubProject.Items.Add(s)
                s = Dir()
            Loop
            '14 Nov 2013 allow old school text files as well
            s = Dir(sgSubprojectFolder & "\*.txt", FileAttribute.Normal)
            Do While s <> ""
                cboSubProject.Items.Add(s)
                s = Dir()
            Loop
        End If
        lnkResourceLink.Text = ""

        'call this only once
        Call PopulateSortBox()

        'only call this if necessary
        Call PopulateLabelBoxIfNecessary()
        ' Among the calls below, ChooseAppropriateVariableNames must run before
        ' ConfigureInterfaceForDataType, which builds the reposts caption from sgRetweetsName.
        Call PopulateCountryBoxIfNecessary()

        'ok do this properly i.e. move it here for Twitter
        Call ChooseAppropriateVariableNames()

        'put the interface back to its original config
        Call ConfigureInterfaceForDataType()

        'activate the last item loaded in the listbox
        Call ShowSelectedSubproject()

        'the form is the application (mainly)
        Me.Text = Application.ProductName & s_CurrentProjectAndSubproject()

        'actual size at 122,439 but this doesn't work when de-maximised!
        pbProgressBar.Width = 1024
        pbProgressBar.Location = New Point(122, 439)

        'put the tooltips on a general place to avoid repeated code below
        ToolTip1.SetToolTip(Me.lblPositiveSentiment, ToolTip1.GetToolTip(Me.txtMinPos))
        ' These tooltips copy their text from txtMinPos and txtMinNeg, so those controls must
        ' already have tooltips; each label and max box then shows the same help as its min box.
        ToolTip1.SetToolTip(Me.txtMaxPos, ToolTip1.GetToolTip(Me.txtMinPos))
        ToolTip1.SetToolTip(Me.lblNegativeSentiment, ToolTip1.GetToolTip(Me.txtMinNeg))
        ToolTip1.SetToolTip(Me.txtMaxNeg, ToolTip1.GetToolTip(Me.txtMinNeg))
        ToolTip1.SetToolTip(Me.txtSearch, lblAdvancedHelp.Text)
        ToolTip1.SetToolTip(Me, "Project: " & zPARSEURL.s_Chop(sgActiveProject))

        'set-up the various charts. Note this just sets them up on the form
        Call SetupCharts()

        Call EmptyUnusedFoldersIfNecessary()

        '15 Oct 2014
        'don't change the query record here... only do this when you do a new search

    End Sub

    ''' <summary>
    ''' Shows or hides controls and renames captions for the current data source, matched exactly on
    ''' its lower-case name. Sources other than youtube and tiktok keep their controls as they are.
    ''' </summary>
    Private Sub ConfigureInterfaceForDataType()

        'called initially and after you load a new index to the one it was before
        'bespoke interface design for different datatypes except Google+, YouTube and Flickr are all basically the same

        '6 July 2016
        'stick all the singular defaults in modRSSData.. throughout
        Select Case sgDataSource.ToLower
            Case "youtube"
                chkSearchByVideo.Visible = True
                lblVideoId.Visible = True
                txtVideoId.Visible = True
                cboUserCountry.Visible = False
                lblUserCountry.Visible = False
            Case "tiktok"
                ' One message explains every disabled or renamed TikTok control in its tooltip.
                Dim s As String = "No commenter name or gender information available from TikTok"

                'GENDER
                cboGender.Enabled = False
                lblGender.Text = "No genders"
                ToolTip1.SetToolTip(cboGender, s)
                ToolTip1.SetToolTip(lblGender, s)

                'TWEETER
                ToolTip1.SetToolTip(lblRestrictToLabelAuthors, s)
                cboTweeterTweets.Visible = False
                txtMinTweetsToExcludeTweeter.Visible = False
                lblUsernameURL.Text = "Must be in comment ID"
                lblRestrictToThisUserId.Text = "Restrict to this comment ID"
                lblRestrictToLabelAuthors.Text = "Only comments on this TikToker's videos"

                'YOUTUBE
                chkReportOneMatchPerFeedPerDay.Visible = False

                'LABEL, TEXT and TEXT INFO
                sgMozLabelName = "TikToker: "

                'TEXT is the 'source' for Moz, apparently
                sgMozSourceName = "Comment_ID: "

                'most columns are generic but COMMENTER and AT_MENTIONED need splitting
                sgMozAuthorName = "Comment_ID: "

                'TEXT INFO  in TikTok includes the TikTok_ID and the Description (if any) of the video
                sgMozExtraInfoName = "TikTok_ID|Description: "


                ' Both YouTube and TikTok hide the user country filter.
                cboUserCountry.Visible = False
                lblUserCountry.Visible = False
        End Select

        ' sgRetweetsName is set by ChooseAppropriateVariableNames, e.g. "Likes" gives the caption
        ' "≤ likes ≤".
        If sgRetweetsName <> "" Then
            lblReposts.Text = "≤ " & sgRetweetsName.ToLower & " ≤"
        End If

    End Sub

    ''' <summary>
    ''' Sets the nouns that captions, charts and the snippet use for texts, authors and reposts
    ''' from the data source of the project; sources without nouns of their own get the generic
    ''' post ones.
    ''' </summary>
    Private Sub ChooseAppropriateVariableNames()
        Dim sSource As String = sgDataSource.ToLower

        ' The substring tests run in this order and the first match wins, so a source name
        ' containing both "youtube" and "reddit" gets the YouTube nouns.
        If sSource.IndexOf("twitter") >= 0 Then
            sgRetweetsName = "Retweets"
            sgAuthorTypeName = "Tweeter "
            sgItemNameHash = "Tweet #"
            sgItemName = "tweet"
        ElseIf sSource.IndexOf("youtube") >= 0 OrElse sSource.IndexOf("tiktok") >= 0 Then
            ' YouTube and TikTok share the comment nouns, with likes taking the place of reposts.
            sgRetweetsName = "Likes"
            sgAuthorTypeName = "Commenter "
            sgItemNameHash = "Comment #"
            sgItemName = "comment"
        ElseIf sSource.IndexOf("reddit") >= 0 Then
            sgRetweetsName = "Score"
            sgAuthorTypeName = "Redditor "
            sgItemNameHash = "Post #"
            ' Reddit and sources that match nothing reuse sgPostName as the singular item noun.
            sgItemName = sgPostName
        ElseIf sSource.IndexOf("tripadvisor") >= 0 Then
            sgRetweetsName = "Rating"
            sgAuthorTypeName = "Reviewer "
            sgItemNameHash = "Review #"
            sgItemName = "review"
        Else
            sgRetweetsName = "Reposts"
            sgAuthorTypeName = "Author "
            sgItemNameHash = "Post #"
            sgItemName = sgPostName
        End If
    End Sub

End Class
