' Runs a text search over the time-ordered item files, counts the matches in each period and draws
' the counts (or match percentages) as a line graph, with an optional sentiment panel below it.
' SearchAndMakeGraph fills the form-level arrays, which run from 1 to the period count. It also
' writes tab-separated tables to the text boxes and optional files, then invalidates the form so
' that OnPaint redraws from those arrays. The smoothing, bucketing, minimum-emotion and
' missing-value actions rewrite the arrays in place and repaint, so they only make sense after a
' search, and their effects stack until the next search reallocates everything. Mouse moves and
' clicks map the pointer's x position to a period, for a tooltip or to send the query and date to
' the search form.
Imports System.ComponentModel
Imports System.Text

Friend Class frmTimeSeriesGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared default instance in the VB6 style, returned by DefInstance; the constructor stores
    ''' itself here when DefInstance is building it or when this form's type is the program's entry
    ''' type.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmTimeSeriesGraph
    ''' <summary>
    ''' True only while the DefInstance getter runs New, so the constructor knows to register the
    ''' instance being built.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Built by SearchAndMakeGraph from the query, filters and first and last period names, and
    ''' drawn as the main graph's title.
    ''' </summary>
    Private sgGraphTitle As String

    ''' <summary>
    ''' Per-period series, each sized to igOrderedTimeSeriesFileCount + 1 by ReDim and used from
    ''' index 1, so element 0 is never read.
    ''' </summary>
    Private sgGraphXLabels() As String
    Private fgGraphYValues() As Double
    ''' <summary>
    ''' Number of matching items in each period; it is the tooltip count and also the weight used
    ''' when averages are bucketed.
    ''' </summary>
    Private igSearchDailyItemCount() As Integer
    ''' <summary>
    ''' Number of plotted periods; it stays 0 until a search finds matches, and the mouse handlers
    ''' exit early while it is 0.
    ''' </summary>
    Private igGraphDataPoints As Integer

    ''' <summary>
    ''' Client-pixel x range shared by the main graph and the sentiment panel; the sentiment panel
    ''' reuses the main y range shifted down by igGraphEmoYOffset, which gives 520 to 820 with these
    ''' defaults.
    ''' </summary>
    Private igGraphMinXPos As Integer = 100
    Private igGraphMaxXPos As Integer = 1000
    Private igGraphEmoYOffset As Integer = 370

    ''' <summary>
    ''' The mouse hit test and the print layout also derive their positions from this y range, so a
    ''' change here moves them too.
    ''' </summary>
    Private igGraphMinYPos As Integer = 150
    Private igGraphMaxYPos As Integer = 450

    ''' <summary>
    ''' These hold per-period score sums while the hits are counted, and SearchAndMakeGraph then
    ''' divides them in place into averages. They remain Nothing until a search with emotion data
    ''' finds matches, and the paint and option code tests fgAvPos for that.
    ''' </summary>
    Private fgAvPos() As Double
    Private fgAvNeg() As Double
    ''' <summary>
    ''' Averages rescaled so that a score of 5 maps to the largest per-word match rate; for example,
    ''' an average of 2.5 with a maximum rate of 0.02 gives 0.01.
    ''' </summary>
    Private fgAvPosGraphScaled() As Double
    Private fgAvNegGraphScaled() As Double
    ''' <summary>
    ''' Items in each period whose positive or negative score is above 1; it weights the subjective
    ''' averages when they are bucketed.
    ''' </summary>
    Private igSubjectiveCount() As Integer
    Private fgAvPosSubjective() As Double
    Private fgAvNegSubjective() As Double
    ''' <summary>
    ''' Subjective items divided by matching items in each period, so it lies between 0 and 1 unless
    ''' it is set to the missing marker.
    ''' </summary>
    Private fgProportionSubjective() As Double

    ''' <summary>
    ''' Registers the default instance when needed, builds the controls, then makes this form an MDI
    ''' child of the main window and shows both, so constructing the form also displays it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' EntryPoint is Nothing when the assembly has no entry point; the exception that
                ' follows is swallowed, and no default instance is set in that case.
                Try
                    'The first instance of the start-up form is the default instance
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
        ' The main window's default instance is fetched, and created if needed, before it becomes
        ' the parent.
        Me.MdiParent = mdiMain.DefInstance
        mdiMain.DefInstance.Show()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Creates a new form lazily when none exists or the previous one has been disposed, so
    ''' reopening a closed window gives empty arrays and no graph until a new search.
    ''' </summary>
    Public Shared Property DefInstance() As frmTimeSeriesGraph
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag makes the constructor store the new form as the default instance even
                ' when it is not the start-up form.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTimeSeriesGraph()
                m_InitializingDefInstance = False
            End If
            ' The setter allows another form to replace or clear the shared instance.
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmTimeSeriesGraph)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Draws only from the stored arrays and never recomputes them, so any change to the data must
    ''' be followed by Invalidate to show up.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Const sEmoHeader As String = "Average post sentiment (1 to 5) +ve = red, -ve = black (0 = no posts), Grey/Pink: subjective posts only; Green = proportion subjective"

        Dim eGraphColour As System.Drawing.Graphics

        ' Val turns non-numeric text into 0; every call in the sentiment panel receives this same
        ' value, so all of its lines share one setting.
        Dim fMaxY As Double = Val(txtMaxSentiment.Text)
        Dim iXAxisValuesOffset As Integer = 0
        ' Only the first line drawn in the sentiment panel draws x labels: the green line when it
        ' is shown, otherwise the red one.
        Dim bDrawXValues As Boolean = True
        ' The main graph is marked as a percentage only when the box is ticked and the query is
        ' not blank.
        Dim bAsPercentage As Boolean = False

        If chkShowPercentages.Checked Then
            If Not txtSearch.Text.Trim = "" Then
                bAsPercentage = True
            End If
        End If

        'Draw main time series - single graph
        eGraphColour = e.Graphics
        ' The main series is drawn on every paint, in blue, with the search title.
        Call GraphDrawing.DrawLineGraph(eGraphColour, igGraphMinXPos, igGraphMaxXPos, igGraphMinYPos, igGraphMaxYPos, sgGraphXLabels, fgGraphYValues, igGraphDataPoints, sgGraphTitle, System.Drawing.Color.Blue, True, 0, bAsPercentage, 1)

        'Draw joint emo graph
        If bgEmoLoaded = True AndAlso Not fgAvPos Is Nothing Then

            ' The proportion line goes in green with a horizontal reference line at 1, which is
            ' the top of its 0 to 1 range, and the red line then skips the x labels.
            If chkShowSubjectiveObjectiveLine.Checked Then
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, igGraphMinXPos, igGraphMaxXPos, igGraphMinYPos + igGraphEmoYOffset, igGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgProportionSubjective, igGraphDataPoints, "", System.Drawing.Color.Green, bDrawXValues, fMaxY, False, 1)
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawHorizontalLineOnLineGraph(eGraphColour, igGraphMinXPos, igGraphMaxXPos, igGraphMinYPos + igGraphEmoYOffset, igGraphMaxYPos + igGraphEmoYOffset, 1, fMaxY, "1")
                bDrawXValues = False
            Else
                iXAxisValuesOffset = 1
            End If

            eGraphColour = e.Graphics
            ' Red shows the average positive score and black the average negative score, and the
            ' black call carries the colour key as the panel title.
            Call GraphDrawing.DrawLineGraph(eGraphColour, igGraphMinXPos, igGraphMaxXPos, igGraphMinYPos + igGraphEmoYOffset, igGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvPos, igGraphDataPoints, "", System.Drawing.Color.Red, bDrawXValues, fMaxY, False, 2)
            eGraphColour = e.Graphics
            Call GraphDrawing.DrawLineGraph(eGraphColour, igGraphMinXPos, igGraphMaxXPos, igGraphMinYPos + igGraphEmoYOffset, igGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvNeg, igGraphDataPoints, sEmoHeader, System.Drawing.Color.Black, False, fMaxY, False, 2)

            ' Subjective-only averages are drawn in pink (positive) and grey (negative) only when
            ' their checkbox is ticked.
            If chkShowSubjectiveOnlySeniment.Checked Then
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, igGraphMinXPos, igGraphMaxXPos, igGraphMinYPos + igGraphEmoYOffset, igGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvPosSubjective, igGraphDataPoints, "", System.Drawing.Color.Pink, False, fMaxY, False, 1)
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, igGraphMinXPos, igGraphMaxXPos, igGraphMinYPos + igGraphEmoYOffset, igGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvNegSubjective, igGraphDataPoints, "", System.Drawing.Color.Gray, False, fMaxY, False, 1)
            End If

        End If

        ' Bucketing needs emotion data, so its button is enabled on any paint after emotion scores
        ' are loaded.
        If bgEmoLoaded = True Then
            cmdBucketEmotion.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs the search with a wait cursor, then reveals the close button and warning label at y =
    ''' 900.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        ' A static local keeps its value between calls; it stops a second click that DoEvents lets
        ' through from starting a nested search.
        Static bSelectingADate As Boolean = False

        If bSelectingADate = True Then
            Exit Sub
        End If
        bSelectingADate = True

        Me.Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the long search starts.
        Application.DoEvents()
        ' Clears the placeholder prompt so that it is not searched as a query.
        BlankSearchTextField()
        Call SearchAndMakeGraph()
        Me.Cursor = Cursors.Default

        cmdClose.Visible = True
        cmdClose.Top = 900
        lblWarning.Top = 900
        lblWarning.Visible = True
        bSelectingADate = False

    End Sub

    ''' <summary>
    ''' Normalises the query, collects matching item IDs and applies the topic, URL and on-screen
    ''' filters. It then counts matches and emotion scores per period, builds the title and the
    ''' tab-separated rate table, and chooses the main Y values. After optionally saving, it turns
    ''' the emotion sums into averages, subjective averages and proportions, fills the count tables
    ''' and invalidates the form. When there are no matches, it clears the table instead.
    ''' </summary>
    Private Sub SearchAndMakeGraph()
        Dim lHitID() As Integer
        Dim lID() As Integer
        Dim lIDCount As Integer
        Dim i As Integer
        Dim j As Integer

        Dim fPerSearchHit As Single
        Dim fPerWordMatch As Single
        Dim fMaxPerWord As Single
        ' The query is lower-cased and only space characters are trimmed from its ends.
        Dim s_FullString As String = LCase(Me.txtSearch.Text).Trim(" ")
        Dim sbDailySearchHitDetails As New StringBuilder(4000)
        Dim lSearchHitCount As Integer
        Dim lTotalWordCount As Integer
        Dim sSaveFile As String
        Dim iEmoPosCount(,) As Integer
        Dim iEmoNegCount(,) As Integer
        Dim iPosTotal As Integer
        Dim iNegTotal As Integer
        Dim iSubjectiveTotal As Integer
        ' True means the main graph plots total posts per day rather than matches. It is cleared
        ' below when there is a query or filter, or by a topic or URL filter.
        Dim bDoTimeSeriesAnalysis As Boolean = True
        Dim iMinItemsInPeriod As Integer
        Dim lUseFeedID As Integer

        ' Bare hashtags are rewritten with an h prefix, so "#cats" becomes "h#cats"; if "h#"
        ' already appears anywhere, no "#" is rewritten, so "h#a #b" stays as it is.
        If s_FullString.IndexOf("#") >= 0 Then
            If s_FullString.IndexOf("h#") < 0 Then
                s_FullString = s_FullString.Replace("#", "h#")
            End If
        End If
        ' Mentions get the same treatment: "@" becomes "a@" unless "a@" is already present.
        If s_FullString.IndexOf("@") >= 0 Then

            If s_FullString.IndexOf("a@") < 0 Then
                s_FullString = s_FullString.Replace("@", "a@")
            End If
        End If

        ' A period must contain more items than this before its per-item rate is computed;
        ' otherwise that rate is 0. Non-numeric text gives 0.
        iMinItemsInPeriod = Val(txtMinItemsToDrawOnGraph.Text)

        If bgBasicStemmingNoPlurals Then
            Call RemoveAllPlurals(s_FullString)
        End If
        ' Only a blank query with no search-form filter keeps the all-posts mode; the topic and
        ' URL filters below can still turn it off.
        If Not s_FullString = "" OrElse frmSearch.DefInstance.b_AnySearchFilterSet() Then
            bDoTimeSeriesAnalysis = False
        End If

        If bgPorterWordStemming = True Then
            Call PorterAlgorithmWordList(s_FullString)
        End If

        lUseFeedID = Val(txtFeedIDToMatch.Text)
        ' The feed index file is loaded only when a positive feed ID is given; 0 or text means no
        ' feed restriction.
        If lUseFeedID > 0 Then
            Call LoadIndexOfFeedsOfAllItemsFromFile()
        End If

        ' The loop below reads lHitID(1) to lHitID(lSearchHitCount), so the hit list is 1-based.
        Call GetArrayOfRSSItemsContainingBooleanString(s_FullString, lID, lIDCount, lHitID, lSearchHitCount, lTotalWordCount, lUseFeedID, Nothing)

        If txtFeedTypeName.Text <> "" Then
            ' Removing hits for another topic or URL shrinks the hit list and its count, and
            ' switches the graph to plotting matches.
            Call RemoveItemsWithWrongTopic(txtFeedTypeName.Text, lHitID, lSearchHitCount)
            bDoTimeSeriesAnalysis = False
        End If

        If txtURLPart.Text <> "" Then
            Call RemoveItemsWithWrongURLs(txtURLPart.Text, lHitID, lSearchHitCount, False)
            bDoTimeSeriesAnalysis = False
        End If

        If chkUseSearchOptions.Checked Then
            Call FilterOutUnwantedMatchesUsingOnscreenFilters(0, 0, lHitID, lSearchHitCount, frmSearch.DefInstance)          'Filter out unwanted results from hits[]
        End If

        ' The caption shows the hit count and the first ID in lID.
        Me.Text = Format(lSearchHitCount, "") & " matches found! (1st ID=" & Format(lID(1), "") & ")"
        Application.DoEvents()

        If lSearchHitCount > 0 Then

            ' Header of the tab-separated table; its first column is labelled with the query, and
            ' the other columns follow the row layout built below.
            sbDailySearchHitDetails.Append(s_FullString & vbTab & "Tot_Items" & vbTab & "Tot_Words" & vbTab & "Per Item" & vbTab & "Per word" & vbTab & "Date")

            If bgSubProjectSelected Then
                Me.txtDailyCounts.Text = "NB word counts for whole project, not subproject" & vbNewLine & Me.txtDailyCounts.Text
            End If

            ' ReDim creates fresh zeroed arrays, so every search throws away earlier results along
            ' with any smoothing or bucketing.
            ReDim igSearchDailyItemCount(igOrderedTimeSeriesFileCount)
            If bgEmoLoaded Then
                ReDim fgAvPos(igOrderedTimeSeriesFileCount)
                ReDim fgAvNeg(igOrderedTimeSeriesFileCount)
                ReDim fgAvPosGraphScaled(igOrderedTimeSeriesFileCount)
                ReDim fgAvNegGraphScaled(igOrderedTimeSeriesFileCount)
                ' The first index is the score, 0 to 5, and the tables below report scores 1 to 5.
                ReDim iEmoPosCount(5, igOrderedTimeSeriesFileCount)
                ReDim iEmoNegCount(5, igOrderedTimeSeriesFileCount)
                ReDim igSubjectiveCount(igOrderedTimeSeriesFileCount)
                ReDim fgAvPosSubjective(igOrderedTimeSeriesFileCount)
                ReDim fgAvNegSubjective(igOrderedTimeSeriesFileCount)
                ReDim fgProportionSubjective(igOrderedTimeSeriesFileCount)
            End If

            'Fill graph data
            For i = 1 To lSearchHitCount
                ' j is the period of this hit; each hit adds 1 to its period's count and its
                ' scores to that period's sums.
                j = i_DayOfItem(lHitID(i))
                igSearchDailyItemCount(j) += 1
                If bgEmoLoaded Then
                    fgAvPos(j) += igItemPosEmo(lHitID(i))
                    fgAvNeg(j) += igItemNegEmo(lHitID(i))
                    iEmoPosCount(igItemPosEmo(lHitID(i)), j) += 1
                    iEmoNegCount(igItemNegEmo(lHitID(i)), j) += 1
                    ' An item is subjective when either score is above 1; for example, positive 1
                    ' and negative 3 counts, while 1 and 1 does not.
                    If igItemPosEmo(lHitID(i)) > 1 OrElse igItemNegEmo(lHitID(i)) > 1 Then
                        igSubjectiveCount(j) += 1
                    End If
                End If
            Next i
            ReDim sgGraphXLabels(igOrderedTimeSeriesFileCount)
            ReDim fgGraphYValues(igOrderedTimeSeriesFileCount)
            ' Labels and Y values get the same bounds as the counts, and the plotted point count
            ' equals the number of periods.
            igGraphDataPoints = igOrderedTimeSeriesFileCount

            If bDoTimeSeriesAnalysis = False Then
                sgGraphTitle = "Posts containing '" & s_FullString & "'"
            Else
                sgGraphTitle = "Time series for all posts"
            End If
            If frmSearch.DefInstance.b_AnySearchFilterSet() Then
                sgGraphTitle &= " and filters"
            End If
            ' Projects whose name contains "Whole Feeds" show the first and last file names
            ' converted to date and time; other projects show the raw names.
            If InStr(sgActiveProject, "Whole Feeds") > 0 Then
                sgGraphTitle = sgGraphTitle & " from " & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(1)) & " to " & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(igOrderedTimeSeriesFileCount))
            Else
                sgGraphTitle = sgGraphTitle & " from " & sgOrderedTimeSeriesFileName(1) & " to " & sgOrderedTimeSeriesFileName(igOrderedTimeSeriesFileCount)
            End If

            ' For each period, a table row and the plotted Y value are computed; a selected
            ' subproject swaps its own item counts in as the per-item denominator.
            For j = 1 To igOrderedTimeSeriesFileCount
                If bgSubProjectSelected Then
                    ' Per-item rate: for example, 12 matches out of 400 items with a threshold of
                    ' 0 gives 0.03, which plots as 3 when percentages are shown.
                    If igSubProjectDailyItemCount(j) > iMinItemsInPeriod Then
                        fPerSearchHit = CDbl(igSearchDailyItemCount(j)) / CDbl(igSubProjectDailyItemCount(j))
                    Else
                        fPerSearchHit = 0
                    End If
                    ' Per-word rate divides the matches by the number of unique words in the
                    ' period, and a zero word count gives 0 instead of a division error.
                    If igOrderedTimeSeriesUniqueWordsInEachFeedCount(j) > 0 Then
                        fPerWordMatch = CDbl(igSearchDailyItemCount(j)) / CDbl(igOrderedTimeSeriesUniqueWordsInEachFeedCount(j))
                    Else
                        fPerWordMatch = 0
                    End If
                    sbDailySearchHitDetails.Append(vbNewLine & Format(igSearchDailyItemCount(j), "") & vbTab & Format(igSubProjectDailyItemCount(j), "") & vbTab & Format(igOrderedTimeSeriesUniqueWordsInEachFeedCount(j), "") & vbTab & Format(fPerSearchHit, "0.000000") & vbTab & Format(fPerWordMatch, "0.000000") & vbTab & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(j)))
                Else
                    If igOrderedTimeSeriesItemCount(j) > iMinItemsInPeriod Then
                        fPerSearchHit = CDbl(igSearchDailyItemCount(j)) / CDbl(igOrderedTimeSeriesItemCount(j))
                    Else
                        fPerSearchHit = 0
                    End If
                    If igOrderedTimeSeriesUniqueWordsInEachFeedCount(j) > 0 Then
                        fPerWordMatch = CDbl(igSearchDailyItemCount(j)) / CDbl(igOrderedTimeSeriesUniqueWordsInEachFeedCount(j))
                    Else
                        fPerWordMatch = 0
                    End If
                    sbDailySearchHitDetails.Append(vbNewLine & Format(igSearchDailyItemCount(j), "") & vbTab & Format(igOrderedTimeSeriesItemCount(j), "") & vbTab & Format(igOrderedTimeSeriesUniqueWordsInEachFeedCount(j), "") & vbTab & Format(fPerSearchHit, "0.000000") & vbTab & Format(fPerWordMatch, "0.000000") & vbTab & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(j)))
                End If
                ' fMaxPerWord starts at 0 and ends as the largest per-word rate of any period; it
                ' scales the sentiment averages later.
                If fPerWordMatch > fMaxPerWord Then
                    fMaxPerWord = fPerWordMatch
                End If
                sgGraphXLabels(j) = s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(j))
                ' Percentages apply only when plotting matches; a count is plotted otherwise. The
                ' all-posts mode plots total items per period, taken from the subproject counts
                ' when one is selected.
                If chkShowPercentages.Checked = True AndAlso bDoTimeSeriesAnalysis = False Then
                    fgGraphYValues(j) = fPerSearchHit * 100
                Else
                    If bDoTimeSeriesAnalysis = False Then
                        fgGraphYValues(j) = igSearchDailyItemCount(j)
                    Else
                        If txtFeedTypeName.Text = "" Then
                            If bgSubProjectSelected Then
                                fgGraphYValues(j) = igSubProjectDailyItemCount(j)
                            Else
                                fgGraphYValues(j) = igOrderedTimeSeriesItemCount(j)
                            End If
                        Else
                            fgGraphYValues(j) = igSearchDailyItemCount(j)
                        End If
                    End If
                End If
            Next j

            'Display feed data in text box
            txtDailyCounts.Text = sbDailySearchHitDetails.ToString

            ' The chosen file name is kept in sSaveFile as the base for the emotion files; if the
            ' dialog is cancelled it stays Nothing, which VB compares as equal to "", so those
            ' files are skipped.
            If chkSaveTimeSeriesToFile.Checked Then
                mdiMain.DefInstance.sfdSaveFile.Title = "Enter file to save main time series"
                mdiMain.DefInstance.sfdSaveFile.InitialDirectory = sgReportsFolder
                mdiMain.DefInstance.sfdSaveFile.FileName = txtSearch.Text & ".txt"
                If mdiMain.DefInstance.sfdSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sSaveFile = mdiMain.DefInstance.sfdSaveFile.FileName
                    Call SaveTextToFile(txtDailyCounts.Text, sSaveFile, False)
                End If
            End If

            'if emotion analysis performed use the 1 to 5 scale
            If bgEmoLoaded = True Then

                'Output av +ve and -ve for all searches
                For j = 1 To igOrderedTimeSeriesFileCount
                    ' The overall totals take the sums before the averages overwrite them; for
                    ' example, scores of 2, 4 and 3 give a sum of 9 and an average of 3.
                    If igSearchDailyItemCount(j) > 0 Then
                        iPosTotal += fgAvPos(j)
                        iNegTotal += fgAvNeg(j)
                        fgAvPos(j) /= igSearchDailyItemCount(j)
                        fgAvNeg(j) /= igSearchDailyItemCount(j)
                        fgAvPosGraphScaled(j) = (fgAvPos(j) * fMaxPerWord) / 5
                        fgAvNegGraphScaled(j) = (fgAvNeg(j) * fMaxPerWord) / 5
                    Else
                        ' Periods without matches get the missing marker when the box is ticked;
                        ' otherwise they keep 0.
                        If chkDontShowZeroSentiment.Checked = True Then
                            fgAvPos(j) = GraphDrawingMissingValue
                            fgAvNeg(j) = GraphDrawingMissingValue
                        End If
                    End If
                Next j

                'Fill in subjective only counts
                For j = 1 To igOrderedTimeSeriesFileCount
                    If igSearchDailyItemCount(j) > 0 Then
                        ' This loop needs the averages from the previous loop; for example, 1
                        ' subjective item out of 4 gives a proportion of 0.25.
                        fgProportionSubjective(j) = CDbl(igSubjectiveCount(j)) / CDbl(igSearchDailyItemCount(j))
                        If igSubjectiveCount(j) > 0 Then
                            ' Rebuilds the sum, then removes one point for each non-subjective
                            ' item and divides by the subjective count. With positive scores of 1,
                            ' 1, 1 and 4, that is (7 − 3) / 1 = 4, which matches the
                            ' subjective-only average whenever each non-subjective item scored 1.
                            fgAvPosSubjective(j) = (fgAvPos(j) * igSearchDailyItemCount(j) - igSearchDailyItemCount(j) + igSubjectiveCount(j)) / igSubjectiveCount(j)
                            fgAvNegSubjective(j) = (fgAvNeg(j) * igSearchDailyItemCount(j) - igSearchDailyItemCount(j) + igSubjectiveCount(j)) / igSubjectiveCount(j)
                            iSubjectiveTotal += igSubjectiveCount(j)
                        Else
                            If chkDontShowZeroSentiment.Checked = True Then
                                fgAvPosSubjective(j) = GraphDrawingMissingValue
                                fgAvNegSubjective(j) = GraphDrawingMissingValue
                            End If
                        End If
                    Else
                        If chkDontShowZeroSentiment.Checked = True Then
                            fgAvPosSubjective(j) = GraphDrawingMissingValue
                            fgAvNegSubjective(j) = GraphDrawingMissingValue
                            fgProportionSubjective(j) = GraphDrawingMissingValue
                        End If
                    End If
                Next j

                ' Appends the averages table to the daily counts box, and also saves it as a
                ' _joined_emo file when a save file was chosen.
                Call WriteEmoCountsInMainTextBox(sSaveFile)
                txtSentimentCounts.Visible = True

                'Now display emo counts
                Dim sbEmoPosCounts As System.Text.StringBuilder
                Dim sbEmoNegCounts As System.Text.StringBuilder
                sbEmoPosCounts = New StringBuilder(2000)
                sbEmoNegCounts = New StringBuilder(2000)
                ' One row per period, holding how many matches received each score from 1 to 5.
                sbEmoPosCounts.Append("Pos" & sgEmotionTypeLoaded & vbTab & "1" & vbTab & "2" & vbTab & "3" & vbTab & "4" & vbTab & "5")
                For j = 1 To igOrderedTimeSeriesFileCount
                    sbEmoPosCounts.Append(vbNewLine & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(j)) & vbTab & iEmoPosCount(1, j) & vbTab & iEmoPosCount(2, j) & vbTab & iEmoPosCount(3, j) & vbTab & iEmoPosCount(4, j) & vbTab & iEmoPosCount(5, j))
                Next j
                sbEmoNegCounts.Append("Neg" & sgEmotionTypeLoaded & vbTab & "1" & vbTab & "2" & vbTab & "3" & vbTab & "4" & vbTab & "5")
                For j = 1 To igOrderedTimeSeriesFileCount
                    sbEmoNegCounts.Append(vbNewLine & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(j)) & vbTab & iEmoNegCount(1, j) & vbTab & iEmoNegCount(2, j) & vbTab & iEmoNegCount(3, j) & vbTab & iEmoNegCount(4, j) & vbTab & iEmoNegCount(5, j))
                Next j
                ' Both tables share one box; SaveEmoDataToFiles later splits this text at the
                ' "Neg" header, so that header format must not change.
                txtSentimentCounts.Text = sbEmoPosCounts.ToString & vbNewLine & vbNewLine & sbEmoNegCounts.ToString

                ' The extra files are named from the save file without its extension, with _pos
                ' and _neg added.
                If sSaveFile <> "" Then
                    'Save these files
                    Call SaveTextToFile(sbEmoPosCounts.ToString, s_ChopFileNameExtension(sSaveFile) & "_pos.txt", False)
                    Call SaveTextToFile(sbEmoNegCounts.ToString, s_ChopFileNameExtension(sSaveFile) & "_neg.txt", False)
                End If

                ' The overall boxes are updated only when a subjective item exists, which also
                ' avoids dividing by zero; otherwise they keep their previous text. The subjective
                ' totals use the same one-point correction as the per-period values.
                If iSubjectiveTotal > 0 Then
                    txtPos.Text = Format(iPosTotal / lSearchHitCount, "0.0000")
                    txtNeg.Text = Format(iNegTotal / lSearchHitCount, "0.0000")
                    txtPosSubj.Text = Format((iPosTotal - lSearchHitCount + iSubjectiveTotal) / iSubjectiveTotal, "0.0000")
                    txtNegSubj.Text = Format((iNegTotal - lSearchHitCount + iSubjectiveTotal) / iSubjectiveTotal, "0.0000")
                End If
                pnlEmoInfo.Visible = True
                txtDailyCounts.Text = txtDailyCounts.Text & vbNewLine & vbNewLine & s_FiltersDescribe(frmSearch.DefInstance)
                ' With the default bounds, the caption reads x 1000 − 100 + 170 = 1070 and y 450 +
                ' 370 − 150 + 30 = 700 when the sentiment panel is present, or y 330 without it.
                Me.Text = "Print dimensions x:" & CDbl(igGraphMaxXPos.ToString) - CDbl(igGraphMinXPos.ToString) + 170 & " pix, y: " & CDbl(igGraphMaxYPos.ToString) + igGraphEmoYOffset - CDbl(igGraphMinYPos.ToString) + 30 & " pix (27.5 x 18cm?)"

            Else
                Me.Text = "Print dimensions x:" & CDbl(igGraphMaxXPos.ToString) - CDbl(igGraphMinXPos.ToString) + 170 & " pix, y: " & CDbl(igGraphMaxYPos.ToString) - CDbl(igGraphMinYPos.ToString) + 30 & " pix"
            End If

            cmdSmoothLine.Visible = True
            ' Invalidate queues OnPaint, which redraws from the arrays just filled.
            Call Me.Invalidate()

        Else
            txtDailyCounts.Text = ""
            ' When nothing is found, the index-building menu item is disabled, and the old graph
            ' arrays stay as they were.
            mdiMain.DefInstance.mnuBuildNewIndex.Enabled = False
            MsgBox("Sorry, this search could not be found anywhere in the data set.")
        End If

    End Sub

    ''' <summary>
    ''' Appends the per-period average negative, average positive and subjective proportion to the
    ''' daily counts box; missing markers are printed as plain numbers. The search passes a save
    ''' base, so the table is also written to a file, while bucketing calls it without one, so
    ''' nothing is saved.
    ''' </summary>
    Private Sub WriteEmoCountsInMainTextBox(Optional ByRef sBaseSaveFileName As String = "")
        Dim i As Integer

        Dim sb As System.Text.StringBuilder
        sb = New StringBuilder(4000)

        'Display av pos and neg posts in display text box
        sb.Append(vbNewLine & "AvNeg" & sgEmotionTypeLoaded & vbTab & "AvPos" & sgEmotionTypeLoaded & vbTab & "PropSubjective" & vbTab & "DateAndTime")
        For i = 1 To igOrderedTimeSeriesFileCount
            sb.Append(vbNewLine & Format(fgAvNeg(i), "0.000000") & vbTab & Format(fgAvPos(i), "0.000000") & vbTab & Format(fgProportionSubjective(i), "0.0000") & vbTab & s_ConvertFilenameDateToDateAndTime(sgOrderedTimeSeriesFileName(i)))
        Next i
        With txtDailyCounts
            .Text = .Text & sb.ToString
        End With

        If sBaseSaveFileName <> "" Then
            'Save file
            Call SaveTextToFile(sb.ToString, s_ChopFileNameExtension(sBaseSaveFileName) & "_joined_emo.txt", False)
        End If

    End Sub

    ''' <summary>
    ''' Each key press first clears the placeholder. Enter on a non-empty box runs the search, and
    ''' the search button is disabled meanwhile so that it cannot start a second search.
    ''' </summary>
    Private Sub txtSearch_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        BlankSearchTextField()
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And txtSearch.Text <> "" Then
            Me.Cursor = Cursors.WaitCursor
            cmdSearch.Enabled = False
            Application.DoEvents()
            Call SearchAndMakeGraph()
            Me.Cursor = Cursors.Default
            cmdSearch.Enabled = True
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows a tooltip for the period under the pointer. The hit box spans the plot's x range and
    ''' runs from the main graph's top to 80 pixels below the sentiment panel, so y goes from 151 to
    ''' 899 with the defaults.
    ''' </summary>
    Private Sub frmTimeSeriesGraph_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        'identify data point being indicated by the mouse pointer
        Dim iDataPoint As Integer
        Dim sPointDetails As String
        ' The graph is drawn in the form's client pixels, and MousePosition is on the screen.
        Dim ptMouse As Point = PointToClient(MousePosition)

        If igGraphDataPoints = 0 Then
            Exit Sub
        End If

        If ptMouse.X > igGraphMinXPos And ptMouse.X < igGraphMaxXPos And ptMouse.Y > igGraphMinYPos And ptMouse.Y < (igGraphMaxYPos + igGraphEmoYOffset + 80) Then

            ' The period comes from the x position alone, so the same point is reported over
            ' either graph.
            iDataPoint = i_DataPointOnGraph()
            If iDataPoint > 0 And iDataPoint <= igGraphDataPoints Then
                ' Shows the label, the plotted value and the match count, plus the sentiment
                ' figures once they exist.
                sPointDetails = "(" & sgGraphXLabels(iDataPoint) & ", " & Format(fgGraphYValues(iDataPoint), "0.00") & "): " & igSearchDailyItemCount(iDataPoint) & " items"
                If bgEmoLoaded = True AndAlso Not fgAvPos Is Nothing Then
                    sPointDetails = sPointDetails & " +: " & Format(fgAvPos(iDataPoint), "0.0") & " -: " & Format(fgAvNeg(iDataPoint), "0.0") & " subj. p=" & Format(fgProportionSubjective(iDataPoint), "0.00") & " +: " & Format(fgAvPosSubjective(iDataPoint), "0.0") & " -: " & Format(fgAvNegSubjective(iDataPoint), "0.0")
                End If
                ttToolTip.SetToolTip(Me, sPointDetails)
            Else
                ttToolTip.SetToolTip(Me, "Off graph")
            End If
        End If
    End Sub

    Private Sub chkSearchSelectedProject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSearchSelectedProject.CheckedChanged
        If chkSearchSelectedProject.Checked = False Then
            MsgBox("Sorry - if option is unchecked then only single word searches can be done")
        End If
    End Sub

    Private Sub txtSearch_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSearch.MouseClick
        Call BlankSearchTextField()
    End Sub

    ''' <summary>
    ''' Only the exact placeholder text is cleared, so it must match the text set in the designer.
    ''' </summary>
    Private Sub BlankSearchTextField()
        If Me.txtSearch.Text = "[enter query or leave blank to show all data]" Then
            Me.txtSearch.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Shows the subproject checkbox only while a subproject is selected, checked again on every
    ''' edit.
    ''' </summary>
    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        If bgSubProjectSelected = True Then
            chkSearchSelectedProject.Visible = True
        Else
            chkSearchSelectedProject.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Three-point moving average with two-point averages at the ends, built in a temporary array
    ''' so that every point uses unsmoothed neighbours; for example, 3, 6, 9 becomes 4.5, 6, 7.5.
    ''' Each click smooths the main series again, and the next search discards the result.
    ''' </summary>
    Private Sub cmdSmoothLine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSmoothLine.Click
        'Repeated smooth line using moving average
        Dim i As Integer
        Dim fSmoothedInput() As Double

        ' The end formulas read indices 2 and n − 1, so at least two points are required.
        If igGraphDataPoints < 2 Then
            Exit Sub
        End If

        'Calculated smoothed series to temp array
        ReDim fSmoothedInput(igGraphDataPoints)
        fSmoothedInput(1) = (fgGraphYValues(1) + fgGraphYValues(2)) / 2
        For i = 2 To igGraphDataPoints - 1
            fSmoothedInput(i) = (fgGraphYValues(i - 1) + fgGraphYValues(i) + fgGraphYValues(i + 1)) / 3
        Next i
        fSmoothedInput(igGraphDataPoints) = (fgGraphYValues(igGraphDataPoints) + fgGraphYValues(igGraphDataPoints - 1)) / 2

        'Copy back into orginial array
        For i = 1 To igGraphDataPoints
            fgGraphYValues(i) = fSmoothedInput(i)
        Next i

        Call Me.Invalidate()

    End Sub

    ''' <summary>
    ''' The emotion-only buttons appear only when the options are shown and a search has produced
    ''' emotion averages.
    ''' </summary>
    Private Sub chkShowGraphFormattingOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowGraphFormattingOptions.CheckedChanged
        'when emo graph is present not all options are displayed
        Dim bShowExtraOptions As Boolean
        bShowExtraOptions = False

        gpGraphFormattingOptions.Visible = chkShowGraphFormattingOptions.Checked
        If chkShowGraphFormattingOptions.Checked = True AndAlso bgEmoLoaded = True AndAlso Not fgAvPos Is Nothing Then
            bShowExtraOptions = True
        End If
        cmdSetMinimumEmotionTo1.Visible = bShowExtraOptions
        txtEmotionBucketSize.Visible = bShowExtraOptions
        cmdBucketEmotion.Visible = bShowExtraOptions
        cmdSaveEmoDataToFiles.Visible = bShowExtraOptions

    End Sub

    ''' <summary>
    ''' Raises the average positive and negative values below 1 to 1, including the zeros left in
    ''' empty periods, then repaints; the subjective series are not changed.
    ''' </summary>
    Private Sub cmdSetMinimumEmotionTo1_Click(sender As Object, e As EventArgs) Handles cmdSetMinimumEmotionTo1.Click
        Dim i As Integer
        For i = 1 To igGraphDataPoints
            If fgAvPos(i) < 1 Then
                fgAvPos(i) = 1
            End If
            If fgAvNeg(i) < 1 Then
                fgAvNeg(i) = 1
            End If
        Next i
        Call Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Merges neighbouring periods until each group holds at least the entered number of items,
    ''' replacing their values with a count-weighted average. Missing markers are turned to 0 first
    ''' so they are not averaged as numbers, and they are not restored afterwards. The subjective
    ''' averages are weighted by subjective counts and the rest by match counts. The averages table
    ''' is then rewritten without saving.
    ''' </summary>
    Private Sub cmdBucketEmotion_Click(sender As Object, e As EventArgs) Handles cmdBucketEmotion.Click
        Dim iMinBucketSize As Integer
        iMinBucketSize = Val(txtEmotionBucketSize.Text)
        If iMinBucketSize < 2 Then
            Exit Sub
        End If

        If chkDontShowZeroSentiment.Checked = True Then
            Call SetMissingValuesToZero(fgAvPos, igGraphDataPoints)
            Call SetMissingValuesToZero(fgAvNeg, igGraphDataPoints)
            Call SetMissingValuesToZero(fgAvPosSubjective, igGraphDataPoints)
            Call SetMissingValuesToZero(fgAvNegSubjective, igGraphDataPoints)
            Call SetMissingValuesToZero(fgProportionSubjective, igGraphDataPoints)
        End If
        Call BucketDataSeries(1, igGraphDataPoints, iMinBucketSize, igSearchDailyItemCount, fgAvPos)
        Call BucketDataSeries(1, igGraphDataPoints, iMinBucketSize, igSearchDailyItemCount, fgAvNeg)
        Call BucketDataSeries(1, igGraphDataPoints, iMinBucketSize, igSubjectiveCount, fgAvPosSubjective)
        Call BucketDataSeries(1, igGraphDataPoints, iMinBucketSize, igSubjectiveCount, fgAvNegSubjective)
        Call BucketDataSeries(1, igGraphDataPoints, iMinBucketSize, igSearchDailyItemCount, fgProportionSubjective)
        Call WriteEmoCountsInMainTextBox()

        Call Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Applies SetMissingValuesToZero to all five emotion series over the plotted periods.
    ''' </summary>
    Public Sub SetAllFiveGraphsMissingValuesToZero()
        Call SetMissingValuesToZero(fgAvPos, igGraphDataPoints)
        Call SetMissingValuesToZero(fgAvNeg, igGraphDataPoints)
        Call SetMissingValuesToZero(fgAvPosSubjective, igGraphDataPoints)
        Call SetMissingValuesToZero(fgAvNegSubjective, igGraphDataPoints)
        Call SetMissingValuesToZero(fgProportionSubjective, igGraphDataPoints)
    End Sub

    ''' <summary>
    ''' The reverse of the previous helper: every exact zero in the five series becomes the missing
    ''' marker.
    ''' </summary>
    Public Sub SetAllFiveGraphsZeroValuesToMissing()
        Call SetZeroValuesToMissing(fgAvPos, igGraphDataPoints)
        Call SetZeroValuesToMissing(fgAvNeg, igGraphDataPoints)
        Call SetZeroValuesToMissing(fgAvPosSubjective, igGraphDataPoints)
        Call SetZeroValuesToMissing(fgAvNegSubjective, igGraphDataPoints)
        Call SetZeroValuesToMissing(fgProportionSubjective, igGraphDataPoints)
    End Sub

    ''' <summary>
    ''' Replaces entries equal to the missing marker with 0, for indices 1 to iPoints, modifying the
    ''' caller's array in place.
    ''' </summary>
    Public Sub SetMissingValuesToZero(ByRef fVals() As Double, ByVal iPoints As Integer)
        Dim i As Integer
        For i = 1 To iPoints
            If fVals(i) = GraphDrawingMissingValue Then
                fVals(i) = 0
            End If
        Next i
    End Sub

    ''' <summary>
    ''' This also marks true zeros as missing; for example, a period with matches but no subjective
    ''' items loses its 0 proportion.
    ''' </summary>
    Public Sub SetZeroValuesToMissing(ByRef fVals() As Double, ByVal iPoints As Integer)
        Dim i As Integer
        For i = 1 To iPoints
            If fVals(i) = 0 Then
                fVals(i) = GraphDrawingMissingValue
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Walks the periods, adding up their counts, and each time the running count reaches
    ''' iBucketSize it overwrites that run's values with their count-weighted mean; a run of one
    ''' period is left unchanged. A short tail gets its own weighted mean, or copies the value
    ''' before it when it holds no items. For example, counts 1, 0, 2, 5, 1 and values 2, 0, 5, 4, 3
    ''' with a size of 3 give 4, 4, 4, 4, 3.
    ''' </summary>
    Private Sub BucketDataSeries(iMinDataPoints As Integer, iMaxDataPoints As Integer, iBucketSize As Integer, ByRef iDataCount() As Integer, ByRef fVal() As Double)
        ' Runs start counting from 1 regardless of iMinDataPoints, so callers pass 1.
        Dim iMinDateToCopyFrom As Integer = 1
        Dim fTotal As Double
        Dim iTotalCount As Integer
        Dim i, j As Integer
        Dim fAv As Double

        iTotalCount = 0
        For i = iMinDataPoints To iMaxDataPoints
            iTotalCount += iDataCount(i)
            If iTotalCount >= iBucketSize Then
                If iMinDateToCopyFrom < i Then
                    fTotal = 0
                    For j = iMinDateToCopyFrom To i
                        fTotal += iDataCount(j) * fVal(j)
                    Next j
                    fAv = fTotal / iTotalCount
                    For j = iMinDateToCopyFrom To i
                        fVal(j) = fAv
                    Next j
                End If
                ' The count resets only after a run closes, so the tail's count covers only the
                ' periods after the last full run.
                iTotalCount = 0
                iMinDateToCopyFrom = i + 1
            End If
        Next i

        If iMinDateToCopyFrom <= iMaxDataPoints Then
            fTotal = 0
            For j = iMinDateToCopyFrom To iMaxDataPoints
                fTotal += iDataCount(j) * fVal(j)
            Next j
            If iTotalCount > 0 Then
                fAv = fTotal / iTotalCount
            Else
                ' A tail with no items takes the last value before it, or 0 when the whole series
                ' had no items.
                If iMinDateToCopyFrom > 1 Then
                    fAv = fVal(iMinDateToCopyFrom - 1)
                Else
                    fAv = 0
                End If
            End If
            For j = iMinDateToCopyFrom To iMaxDataPoints
                fVal(j) = fAv
            Next j
        End If

    End Sub

    ''' <summary>
    ''' Buckets the main series by match counts, using the entered minimum of at least 2, then
    ''' repaints.
    ''' </summary>
    Private Sub cmdBucketTimeSeries_Click(sender As Object, e As EventArgs) Handles cmdBucketTimeSeries.Click
        Dim iMinBucketSize As Integer
        iMinBucketSize = Val(txtTimeSeriesBucketSize.Text)
        If iMinBucketSize < 2 Then
            Exit Sub
        End If
        Call BucketDataSeries(1, igGraphDataPoints, iMinBucketSize, igSearchDailyItemCount, fgGraphYValues)
        Call BucketDataSeries(1, igGraphDataPoints, iMinBucketSize, igSearchDailyItemCount, fgGraphYValues)
        Call Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Maps the pointer's client x to the nearest period, treating points as evenly spaced across
    ''' the x range and rounding with +0.5; for example, 11 points with x = 550 gives Int(0.5 × 10 +
    ''' 1.5) = 6.
    ''' </summary>
    Private Function i_DataPointOnGraph() As Integer
        i_DataPointOnGraph = Int((PointToClient(MousePosition).X - igGraphMinXPos) / (igGraphMaxXPos - igGraphMinXPos) * (igGraphDataPoints - 1) + 1.5)
    End Function

    ''' <summary>
    ''' Sends the query and topic to the search form and runs the search, then selects the clicked
    ''' period (as a 0-based index) in its first-date list and searches again; an invalid index only
    ''' changes this form's caption.
    ''' </summary>
    Private Sub frmTimeSeriesGraph_Click(sender As Object, e As EventArgs) Handles Me.Click
        'identify data point being indicated by the mouse pointer
        Dim iDataPoint As Integer
        Dim sPointDetails As String
        ' The graph is drawn in the form's client pixels, and MousePosition is on the screen.
        Dim ptMouse As Point = PointToClient(MousePosition)

        If igGraphDataPoints = 0 Then
            Exit Sub
        End If

        If ptMouse.X > igGraphMinXPos And ptMouse.X < igGraphMaxXPos And ptMouse.Y > igGraphMinYPos And ptMouse.Y < (igGraphMaxYPos + igGraphEmoYOffset + 80) Then

            iDataPoint = i_DataPointOnGraph()
            If iDataPoint > 0 And iDataPoint <= igGraphDataPoints Then
                sPointDetails = "(" & sgGraphXLabels(iDataPoint) & ", " & Format(fgGraphYValues(iDataPoint), "0.00") & "): " & igSearchDailyItemCount(iDataPoint) & " items"

                frmSearch.DefInstance.txtSearch.Text = Me.txtSearch.Text
                frmSearch.DefInstance.cboFeedTypeName.Text = Me.txtFeedTypeName.Text
                frmSearch.DefInstance.Show()
                frmSearch.DefInstance.Search(True)
                frmSearch.DefInstance.BringToFront()
                If iDataPoint > 0 Then
                    Try
                        frmSearch.DefInstance.cboFirstDate.SelectedIndex = iDataPoint - 1
                        frmSearch.DefInstance.Search(True)
                    Catch ex As Exception
                        Me.Text = "Could not select date " & iDataPoint - 1
                    End Try
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Print raises PrintPage, which draws the graphs onto the page.
    ''' </summary>
    Private Sub cmdPrintGraphs_Click(sender As Object, e As EventArgs) Handles cmdPrintGraphs.Click
        pdgPrint.Document = prdPrintDocument
        If (pdgPrint.ShowDialog() = DialogResult.OK) Then
            prdPrintDocument.Print()
        End If
    End Sub

    ''' <summary>
    ''' Prints the main graph 10 pixels left of its screen position with its top at 1, keeping the
    ''' screen height of 300, and puts the sentiment panel 370 pixels lower. All six sentiment lines
    ''' are drawn regardless of the checkboxes, and no titles are printed.
    ''' </summary>
    Private Sub prdPrintDocument_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles prdPrintDocument.PrintPage
        Dim eGraphColour As System.Drawing.Graphics

        Dim lGraphMinXPos As Integer
        Dim lGraphMaxXPos As Integer

        Dim lGraphMinYPos As Integer
        Dim lGraphMaxYPos As Integer

        Dim sGraphEmoTitle1 As String
        Dim sGraphEmoTitle2 As String
        Dim fMaxY As Double

        ' With the defaults, this gives x from 90 to 990 and y from 1 to 300, with the sentiment
        ' panel at 371 to 670.
        lGraphMinXPos = igGraphMinXPos - 10
        lGraphMaxXPos = igGraphMaxXPos - 10
        lGraphMinYPos = 1
        lGraphMaxYPos = igGraphMaxYPos - igGraphMinYPos

        sGraphEmoTitle1 = ""
        sGraphEmoTitle2 = ""
        fMaxY = Val(txtMaxSentiment.Text)

        eGraphColour = e.Graphics
        Call GraphDrawing.DrawLineGraph(eGraphColour, lGraphMinXPos, lGraphMaxXPos, lGraphMinYPos, lGraphMaxYPos, sgGraphXLabels, fgGraphYValues, igGraphDataPoints, sGraphEmoTitle1, System.Drawing.Color.Blue, True, 0, True, 1)

        If bgEmoLoaded = True Then
            If Not fgAvPos Is Nothing Then
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, lGraphMinXPos, lGraphMaxXPos, lGraphMinYPos + igGraphEmoYOffset, lGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvPos, igGraphDataPoints, "", System.Drawing.Color.Red, True, fMaxY, False, 2)
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, lGraphMinXPos, lGraphMaxXPos, lGraphMinYPos + igGraphEmoYOffset, lGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvNeg, igGraphDataPoints, sGraphEmoTitle2, System.Drawing.Color.Black, False, fMaxY, False, 2)
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, lGraphMinXPos, lGraphMaxXPos, lGraphMinYPos + igGraphEmoYOffset, lGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgProportionSubjective, igGraphDataPoints, "", System.Drawing.Color.Green, False, fMaxY, False, 1)
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, lGraphMinXPos, lGraphMaxXPos, lGraphMinYPos + igGraphEmoYOffset, lGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvPosSubjective, igGraphDataPoints, "", System.Drawing.Color.Pink, False, fMaxY, False, 1)
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawLineGraph(eGraphColour, lGraphMinXPos, lGraphMaxXPos, lGraphMinYPos + igGraphEmoYOffset, lGraphMaxYPos + igGraphEmoYOffset, sgGraphXLabels, fgAvNegSubjective, igGraphDataPoints, "", System.Drawing.Color.Gray, False, fMaxY, False, 1)
                eGraphColour = e.Graphics
                Call GraphDrawing.DrawHorizontalLineOnLineGraph(eGraphColour, lGraphMinXPos, lGraphMaxXPos, lGraphMinYPos + igGraphEmoYOffset, lGraphMaxYPos + igGraphEmoYOffset, 1, fMaxY, "1")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds both file names from the reports folder and the query, replacing double quotes with
    ''' _Q_ because quotes cannot appear in Windows file names.
    ''' </summary>
    Private Sub cmdSaveEmoDataToFiles_Click(sender As Object, e As EventArgs) Handles cmdSaveEmoDataToFiles.Click
        'Save pos and neg data
        Dim sFile1 As String

        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        sFile1 = sgReportsFolder & "\" & txtSearch.Text.Trim
        If Not sFile1.IndexOf("""") < 0 Then
            sFile1 = sFile1.Replace("""", "_Q_")
        End If
        SaveEmoDataToFiles(sFile1 & ".neg.txt", sFile1 & ".pos.txt")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Splits the sentiment counts box at the "Neg" header: the positive table before it goes to
    ''' sPosFile, and the header onwards goes to sNegFile. No file is written when the header is
    ''' missing or at position 0, and a write error is reported instead of raised.
    ''' </summary>
    Private Sub SaveEmoDataToFiles(ByRef sNegFile As String, sPosFile As String)
        Dim iNegStart As Integer

        'Write the main working string to drive
        Try
            iNegStart = txtSentimentCounts.Text.IndexOf("Neg" & sgEmotionTypeLoaded & vbTab & "1")
            If iNegStart > 0 Then
                Dim oWriteStreamNeg As System.IO.StreamWriter
                Dim oWriteStreamPos As System.IO.StreamWriter
                ' A new StreamWriter replaces any existing file of the same name.
                oWriteStreamNeg = New System.IO.StreamWriter(sNegFile)
                oWriteStreamPos = New System.IO.StreamWriter(sPosFile)

                oWriteStreamPos.WriteLine(txtSentimentCounts.Text.Substring(0, iNegStart - 1))
                oWriteStreamNeg.WriteLine(txtSentimentCounts.Text.Substring(iNegStart))

                oWriteStreamNeg.Close()
                oWriteStreamPos.Close()
            Else
                MsgBox("Did not save - could not find Neg" & sgEmotionTypeLoaded & vbTab & "1")
            End If
        Catch ex As Exception
            MsgBox("Did not save - could not write " & sNegFile & " or " & sPosFile & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub txtSearch_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSearch.Validating

    End Sub

    ''' <summary>
    ''' Toggling converts existing zeros to the missing marker and back in place, but only while the
    ''' formatting options are shown.
    ''' </summary>
    Private Sub chkDontShowZeroSentiment_CheckedChanged(sender As Object, e As EventArgs) Handles chkDontShowZeroSentiment.CheckedChanged
        If chkShowGraphFormattingOptions.Checked Then
            If chkDontShowZeroSentiment.Checked Then
                Call SetAllFiveGraphsZeroValuesToMissing()
            Else
                Call SetAllFiveGraphsMissingValuesToZero()
            End If
            Call Me.Invalidate()
        End If
    End Sub

    Private Sub chkShowSubjectiveOnlySeniment_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowSubjectiveOnlySeniment.CheckedChanged
        If chkShowGraphFormattingOptions.Checked Then
            Call Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The minimum is 0 while the proportion line (range 0 to 1) is shown, and 1 otherwise.
    ''' </summary>
    Private Sub chkShowSubjectiveObjectiveLine_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowSubjectiveObjectiveLine.CheckedChanged
        If chkShowSubjectiveObjectiveLine.Checked Then
            txtMinSentiment.Text = "0"
        Else
            txtMinSentiment.Text = "1"
        End If
        If chkShowGraphFormattingOptions.Checked Then
            Call Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' An empty value, or one outside 0 to 5, resets the box to 0 and cancels the focus change. Val
    ''' keeps fractions, and storing one in the Integer rounds it, so "2.7" is checked as 3.
    ''' </summary>
    Private Sub txtMinSentiment_Validating(sender As Object, e As CancelEventArgs) Handles txtMinSentiment.Validating
        'Otherwise values below 1 and zero are distorted in proportions and subjectivity
        Dim iTestSentVal As Integer
        If txtMinSentiment.Text = "" Then
            MsgBox("Minimum sentiment value to plot must be a whole number between 0 and 5")
            txtMinSentiment.Text = "0"
            e.Cancel = True
        Else
            Try
                iTestSentVal = Val(txtMinSentiment.Text)
            Catch ex As Exception
                MsgBox("Minimum sentiment value to plot must be a whole number between 0 and 5")
                txtMinSentiment.Text = "0"
                e.Cancel = True
                Exit Sub
            End Try
            If iTestSentVal > 5 Or iTestSentVal < 0 Then
                MsgBox("Minimum sentiment value to plot must be a whole number between 0 and 5")
                txtMinSentiment.Text = "0"
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blank text and non-zero numbers are accepted as they are; any other text is looked up as a
    ''' feed name and replaced by its ID. Text such as "0" is therefore also looked up as a name,
    ''' and an unknown name blocks leaving the box.
    ''' </summary>
    Private Sub txtFeedIDToMatch_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFeedIDToMatch.Validating
        Dim lID As Integer

        'Convert name of feed to its ID if a string is entered
        Try
            If txtFeedIDToMatch.Text = "" Then
                Exit Sub
            End If
            If Not Val(txtFeedIDToMatch.Text) = 0 Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        lID = i_GetIDForFeedName(txtFeedIDToMatch.Text)
        If lID > 0 Then
            txtFeedIDToMatch.Text = lID
        Else
            MsgBox("The Feed ID to match cell must be either a number or blank" & vbNewLine & "You did not enter the name of a recognised feed either (search is case-sensitive)")
            e.Cancel = True
        End If

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmTimeSeriesGraph_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
