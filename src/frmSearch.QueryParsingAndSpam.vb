' Parses a free-text search query for embedded filter markup, runs the remaining words as a
' Boolean search, and then narrows the matches with form settings, counts word frequencies over
' those matches and writes them to a tab-separated file. GetListOfComplexQueryMatches is the hub:
' it strips date, gender, country, emotion, topic and retweet markup from the query through the
' parsers, searches, and then applies filters one after another to a 1-based ID array and its
' count. CalculateWordFrequenciesForQuery feeds that match list into shared word-frequency lists,
' and SaveWordFrequencies reports them against whole-collection counts. The spam handlers share
' the array bgItemIsSpam, which each one loads on first use. They turn the save button red while
' changes are unsaved, and they reuse BooleanWordSearch to mark, hide or export items.
Imports System.Threading

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    '**Word Frequency Analysis
    Public Sub SaveWordFrequencies(ByRef sWord As String, ByRef iWordFrequencies() As Integer, ByVal iMinFreqForWordCounts As Integer, ByVal iMaxFreqForWordCounts As Integer, ByVal iQueryTotalMatches As Integer, ByVal iSystemTotalDocuments As Integer, ByRef sSaveFile As String)
        'saves a word frequency file that is either for one word or the whole vocabulary
        Dim i As Integer
        ' fQueryProportion is the share of matching items that contain the word, and
        ' fOtherProportion is the share of all other items that contain it. fZ is the z statistic
        ' for the difference between these two shares.
        Dim fQueryProportion As Double, fOtherProportion As Double, fZ As Double
        Dim oWriter As IO.StreamWriter

        ' The loop repeats until a writer opens or the user cancels the dialog. Because sSaveFile
        ' is ByRef, the caller gets back whichever filename was finally used.
        Do
            Try
                oWriter = New IO.StreamWriter(sSaveFile)
            Catch excep As Exception
                MsgBox("Error! Cannot create file " & sSaveFile & vbNewLine & "Please use another filename" & vbNewLine & vbNewLine & excep.Message)
                GoTo ShowSaveDialog
            End Try
            ' Reached only when the file opened, so the dialog below is skipped on the first
            ' successful try.
            Exit Do

ShowSaveDialog:
            'show save dialog
            Me.sfdSaveFile.Title = "Please choose a filename for the word frequency results"
            ' Cancelling the dialog returns from this sub without writing a file.
            If Me.sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            sSaveFile = Me.sfdSaveFile.FileName
        Loop

        'write in the save file
        oWriter.WriteLine("Word" & vbTab & "Freq with " & sWord & "[" & iQueryTotalMatches & " matches]" & vbTab & "p of Word in " & sWord & " matches" & vbTab & "Overall Freq [" & iSystemTotalDocuments & " total documents]" & vbTab & "p of items not matching " & sWord & " that contain word" & vbTab & "Differences in proportions test z")

        'work out how many times in all items the word occurs
        'Using dynamic vocabulary for counts rather than doing same work dynamically
        For i = 1 To igVocabTotalWords
            ' Only words whose whole-collection item count lies inside the min/max range get a
            ' row, so the file can cover a chosen band of vocabulary.
            If igVocabItemCount(i) >= iMinFreqForWordCounts AndAlso igVocabItemCount(i) <= iMaxFreqForWordCounts Then

                Try
                    ' Example: a word in 30 of 100 matches and in 50 of 1000 documents overall
                    ' gives 30/100 = 0.300000 here. The next line gives (50-30)/(1000-100) =
                    ' 0.022222 for items outside the matches.
                    fQueryProportion = iWordFrequencies(i) / iQueryTotalMatches
                    fOtherProportion = (igVocabItemCount(i) - iWordFrequencies(i)) / (iSystemTotalDocuments - iQueryTotalMatches)
                    ' The second sample size is the number of non-matching documents, which
                    ' mirrors the denominator of fOtherProportion.
                    fZ = Stats.f_DifferencesInProportionsZ(fQueryProportion, iQueryTotalMatches, fOtherProportion, iSystemTotalDocuments - iQueryTotalMatches)

                Catch excep As Exception
                End Try

                ' One tab-separated row per word, in the same column order as the header.
                ' Proportions are written to six decimals and z to one decimal.
                oWriter.WriteLine(sgVocab(i) & vbTab & iWordFrequencies(i) & vbTab & Format$(fQueryProportion, "0.000000") & vbTab & igVocabItemCount(i) & vbTab & Format$(fOtherProportion, "0.000000") & vbTab & Format$(fZ, "0.0"))
            End If
        Next i

        ' The writer stays open through the whole loop and is closed only here, after the last
        ' row.
        oWriter.Close()

    End Sub

    ''' <summary>
    ''' Resets every limit to "no restriction" (0, or Integer.MaxValue for the retweet maximum),
    ''' then runs the parsers in a fixed order. Each parser removes its own markup from sQuery, so
    ''' the caller is left with plain search words. Country must run before emotion, because the
    ''' emotion parser looks for a single "{" and would otherwise take part of a "{{country}}"
    ''' block.
    ''' </summary>
    Public Sub GetDateRangeAndEmoRangeAndGenderAndTopicFromQuery(ByRef sQuery As String, ByRef iMinPosEmo As Integer, ByRef iMaxPosEmo As Integer, ByRef iMinNegEmo As Integer, ByRef iMaxNegEmo As Integer, ByRef iMinDay As Integer, ByRef iMaxDay As Integer, ByRef iGender As Integer, ByRef iMinRetweets As Integer, ByRef iMaxRetweets As Integer, ByRef sTopic As String, ByRef sCountry As String)
        iMinPosEmo = 0
        iMaxPosEmo = 0
        iMinNegEmo = 0
        iMaxNegEmo = 0
        iMinDay = 0
        iMaxDay = 0
        iMinRetweets = 0
        iMaxRetweets = Integer.MaxValue

        Call GetDateInfoFromQuery(sQuery, iMinDay, iMaxDay)

        Call GetGenderFromQuery(sQuery, iGender)

        Call GetCountryFromQuery(sQuery, sCountry)

        Call GetEmoFromQuery(sQuery, iMinPosEmo, iMaxPosEmo, iMinNegEmo, iMaxNegEmo)

        Call GetTopicFromQuery(sQuery, sTopic)

        Call GetRetweetLimitsFromQuery(sQuery, iMinRetweets, iMaxRetweets)

    End Sub

#Region "Get search parameters from query"
    'Gets the {1 2} between symbols to get positive and negative emotion limits
    'Expects that the emotions are already being calculated, so 0 values are not allowed, but they are allowed values, and values from -5 to +5
    Private Sub GetEmoFromQuery(ByRef sQuery As String, ByRef iMinPosEmo As Integer, ByRef iMaxPosEmo As Integer, ByRef iMinNegEmo As Integer, ByRef iMaxNegEmo As Integer)
        ' sEmoRange keeps the text inside the braces so that the error messages can quote it.
        Dim sEmoRange As String = ""
        Dim sEmoValues() As String
        Dim i_StartEmoChar, i_EndEmoChar As Integer
        Dim iEmoVal, i As Integer

        i_StartEmoChar = sQuery.IndexOf("{")
        i_EndEmoChar = sQuery.IndexOf("}")

        ' Only a "{" followed later by a "}" counts. The first of each character is used, so only
        ' one emotion block per query is read.
        If i_StartEmoChar >= 0 AndAlso i_EndEmoChar > i_StartEmoChar Then
            sEmoRange = sQuery.Substring(i_StartEmoChar + 1, (i_EndEmoChar - i_StartEmoChar - 1)).Trim

            ' Cuts the whole "{...}" block, braces included, out of the query and joins the text
            ' on either side.
            If i_EndEmoChar < sQuery.Length - 1 Then
                sQuery = sQuery.Substring(0, i_StartEmoChar) & sQuery.Substring(i_EndEmoChar + 1)
            Else
                sQuery = sQuery.Substring(0, i_StartEmoChar)
            End If

            '{1} will return match with most positive >=1
            sEmoValues = sEmoRange.Split(" ")
            ' Each space-separated token is one bound, and its sign picks the positive or negative
            ' scale. Example: "{2 -3 4}" gives positive 2 to 4 and negative minimum 3. Text that
            ' Val cannot read becomes 0 and is skipped. The method relies on the caller having set
            ' all four outputs to 0, since 0 marks a bound as not yet filled.
            For i = 0 To UBound(sEmoValues)
                iEmoVal = Val(sEmoValues(i))
                If iEmoVal > 0 Then
                    'positive values
                    If iMinPosEmo = 0 Then
                        iMinPosEmo = iEmoVal
                    ElseIf iMaxPosEmo = 0 Then
                        ' The second value is sorted against the first. Example: "{3 1}" sets min
                        ' 3, and then 1 < 3 moves 3 to max and 1 to min.
                        If iEmoVal < iMinPosEmo Then
                            iMaxPosEmo = iMinPosEmo
                            iMinPosEmo = iEmoVal
                        Else
                            iMaxPosEmo = iEmoVal
                        End If
                    Else
                        ' A third value of the same sign is reported and ignored, so the first two
                        ' bounds stand.
                        MsgBox("Error! three positive values in emo range " & sEmoRange & " for query " & sQuery)
                    End If
                ElseIf iEmoVal < 0 Then
                    ' Negative bounds are stored as positive sizes, so "-4" is kept as 4 on the
                    ' negative scale.
                    iEmoVal = 0 - iEmoVal 'invert sign so negative as positive
                    If iMinNegEmo = 0 Then
                        iMinNegEmo = iEmoVal
                    ElseIf iMaxNegEmo = 0 Then
                        If iEmoVal < iMinNegEmo Then
                            iMaxNegEmo = iMinNegEmo
                            iMinNegEmo = iEmoVal
                        Else
                            iMaxNegEmo = iEmoVal
                        End If
                    Else
                        MsgBox("Error! three negative values in emo range " & sEmoRange & " for query " & sQuery)
                    End If
                Else
                    'zero value - ignore
                End If
            Next i

        End If

    End Sub

    'Gets the {{country}} between double curly braces to get a country name
    Private Sub GetCountryFromQuery(ByRef sQuery As String, ByRef sCountry As String)
        Dim i_StartTopicChar, i_EndTopicChar As Integer

        ' Looks for a double-brace block. Example: "stay {{Chile}} home" sets sCountry to "Chile"
        ' and leaves "stay  home".
        i_StartTopicChar = sQuery.IndexOf("{{")
        i_EndTopicChar = sQuery.IndexOf("}}")

        If i_StartTopicChar >= 0 AndAlso i_EndTopicChar > i_StartTopicChar Then
            ' The +2 and -2 step over the two-character "{{" so that only the name is taken, then
            ' trimmed.
            sCountry = sQuery.Substring(i_StartTopicChar + 2, (i_EndTopicChar - i_StartTopicChar - 2)).Trim
            If i_EndTopicChar < sQuery.Length - 1 Then
                sQuery = sQuery.Substring(0, i_StartTopicChar) & sQuery.Substring(i_EndTopicChar + 2)
            Else
                sQuery = sQuery.Substring(0, i_StartTopicChar)
            End If

        Else
            ' Without a complete block, sCountry is cleared, so a value from an earlier call is
            ' not carried over.
            sCountry = ""
        End If

    End Sub
    'Gets the ((Stay Home)) between double round brackets to get a topic name if it is associated with a project
    Private Sub GetTopicFromQuery(ByRef sQuery As String, ByRef sTopic As String)
        Dim i_StartTopicChar, i_EndTopicChar As Integer

        ' Same scheme as the country parser but with double round brackets. Example: "((Stay
        ' Home))" gives sTopic "Stay Home".
        i_StartTopicChar = sQuery.IndexOf("((")
        i_EndTopicChar = sQuery.IndexOf("))")

        If i_StartTopicChar >= 0 AndAlso i_EndTopicChar > i_StartTopicChar Then
            sTopic = sQuery.Substring(i_StartTopicChar + 2, (i_EndTopicChar - i_StartTopicChar - 2)).Trim
            If i_EndTopicChar < sQuery.Length - 1 Then
                sQuery = sQuery.Substring(0, i_StartTopicChar) & sQuery.Substring(i_EndTopicChar + 2)
            Else
                sQuery = sQuery.Substring(0, i_StartTopicChar)
            End If

        Else
            ' An empty topic tells GetListOfComplexQueryMatches to skip topic filtering.
            sTopic = ""
        End If

    End Sub


    'Gets the $2 10$ between $ symbols to get # retweet limit range for the search
    Private Sub GetRetweetLimitsFromQuery(ByRef sQuery As String, ByRef iMinRetweets As Integer, ByRef iMaxRetweets As Integer)
        Dim sRetweets As String = ""
        Dim sRetweetVals() As String
        Dim i_StartRetweetsChar, i_EndRetweetsChar As Integer

        ' With no "$" at all, the limits keep the caller's defaults and the query is left
        ' untouched.
        i_StartRetweetsChar = sQuery.IndexOf("$")
        If i_StartRetweetsChar < 0 Then Exit Sub
        ' The last "$" closes the block, so anything between the first and last "$" is treated as
        ' the range. A single "$" takes no action.
        i_EndRetweetsChar = sQuery.LastIndexOf("$")

        If i_EndRetweetsChar > i_StartRetweetsChar Then
            ' Dashes become spaces, so "$2-10$" and "$2 10$" both give the text "2 10".
            sRetweets = sQuery.Substring(i_StartRetweetsChar + 1, (i_EndRetweetsChar - i_StartRetweetsChar - 1)).Replace("-", " ").Trim
            If i_EndRetweetsChar < sQuery.Length - 1 Then
                sQuery = sQuery.Substring(0, i_StartRetweetsChar) & sQuery.Substring(i_EndRetweetsChar + 1)
            Else
                sQuery = sQuery.Substring(0, i_StartRetweetsChar)
            End If

            Try
                ' Exactly two tokens give min and max, as in "2 10" giving 2 to 10. One token
                ' gives an exact count, as in "5" giving 5 to 5. Three or more tokens, which a
                ' double space also produces, set max equal to min.
                sRetweetVals = sRetweets.Split(" ")

                iMinRetweets = Val(sRetweetVals(0))
                If UBound(sRetweetVals) = 1 Then
                    iMaxRetweets = Val(sRetweetVals(1))
                Else
                    iMaxRetweets = iMinRetweets
                End If

            Catch excep As Exception
                ' Any failure in conversion, such as a number too large for an Integer, restores
                ' the unlimited range.
                iMinRetweets = 0
                iMaxRetweets = Integer.MaxValue
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Only the first tag found in the order M, F, N, MF, MFN is used and removed. Any other gender
    ''' tag stays in the query text. With no tag, gender is ignored.
    ''' </summary>
    Private Sub GetGenderFromQuery(ByRef sQuery As String, ByRef iGender As Integer)

        If sQuery.IndexOf("<M>") >= 0 Then
            iGender = MALE
            sQuery = sQuery.Replace("<M>", "")
        ElseIf sQuery.IndexOf("<F>") >= 0 Then
            iGender = FEMALE
            sQuery = sQuery.Replace("<F>", "")
        ElseIf sQuery.IndexOf("<N>") >= 0 Then
            iGender = NONBINARY
            sQuery = sQuery.Replace("<N>", "")
        ElseIf sQuery.IndexOf("<MF>") >= 0 Then
            iGender = MALEorFEMALE
            sQuery = sQuery.Replace("<MF>", "")
        ElseIf sQuery.IndexOf("<MFN>") >= 0 Then
            iGender = MALEorFEMALEorNONBINARY
            sQuery = sQuery.Replace("<MFN>", "")
        Else
            iGender = IGNOREGENDER
        End If

    End Sub


    Private Sub GetDateInfoFromQuery(ByRef sQuery As String, ByRef iMinDay As Integer, ByRef iMaxDay As Integer)
        Dim sDates As String
        Dim sDateVals() As String
        Dim i_StartDateChar, i_EndDateChar As Integer

        'get and remove dates - these will be between the symbol [ ]
        'Note - RemoveItemsWithWrongDates expects iMinDay=0 or the actual number not including 0
        i_StartDateChar = sQuery.IndexOf("[")
        ' Same bracket scheme as the emotion parser, but with square brackets. The values are day
        ' numbers.
        i_EndDateChar = sQuery.IndexOf("]")
        If i_StartDateChar >= 0 AndAlso i_EndDateChar > i_StartDateChar Then
            ' Example: "[3-7]" becomes "3 7", giving days 3 to 7. "[5]" gives day 5 only.
            sDates = sQuery.Substring(i_StartDateChar + 1, (i_EndDateChar - i_StartDateChar - 1)).Replace("-", " ").Trim
            If i_EndDateChar < sQuery.Length - 1 Then
                sQuery = sQuery.Substring(0, i_StartDateChar) & sQuery.Substring(i_EndDateChar + 1)
            Else
                sQuery = sQuery.Substring(0, i_StartDateChar)
            End If

            Try
                sDateVals = sDates.Split(" ")

                ' As with retweets, only exactly two tokens set a separate maximum.
                iMinDay = Val(sDateVals(0))
                If UBound(sDateVals) = 1 Then
                    iMaxDay = Val(sDateVals(1))
                Else
                    iMaxDay = iMinDay
                End If

            Catch excep As Exception
                ' A failed conversion turns date filtering off, since 0 means no limit to the
                ' trimming code in GetListOfComplexQueryMatches.
                iMinDay = 0
                iMaxDay = 0
            End Try
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Filters run in a fixed order, and each one shrinks iMatchingItemID and iMatchingItemIDCount
    ''' in place: search, one-per-feed-per-day, topic, country, URL, retweets, citation boxes,
    ''' sentiment, gender, first day, last day and duplicates. The day trimming works by position in
    ''' the list, so it runs after the other filters have removed items.
    ''' </summary>
    Private Sub GetListOfComplexQueryMatches(ByRef sQueryWithEmbeddedParameters As String, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer)
        Dim sQuery As String
        Dim iMatchingFeeds() As Integer
        Dim iMatchingFeedCount As Integer

        Dim i, iMinPosEmo, iMaxPosEmo, iMinNegEmo, iMaxNegEmo As Integer
        Dim iMinDay, iMaxDay, iGender, iMinRetweets, iMaxRetweets As Integer
        Dim sTopic, sCountry As String


        ' sQueryWithEmbeddedParameters is ByRef, so the caller's string also loses its markup
        ' here.
        Call GetDateRangeAndEmoRangeAndGenderAndTopicFromQuery(sQueryWithEmbeddedParameters, iMinPosEmo, iMaxPosEmo, iMinNegEmo, iMaxNegEmo, iMinDay, iMaxDay, iGender, iMinRetweets, iMaxRetweets, sTopic, sCountry)
        sQuery = sQueryWithEmbeddedParameters

        ' The query is lowercased before stemming and searching.
        sQuery = LCase(sQuery)

        'to speed things up, set word frequency analysis knowing that the start word ID hasn't been found
        bgRestartWordFrequencyList = True

        'get feed specific parameters
        Dim iFeedID As Integer
        ' A positive feed ID in the text box limits the search to that feed, and the index of
        ' feeds is loaded first. An empty or non-numeric box gives 0, meaning all feeds.
        iFeedID = Val(Me.txtFeedIDToMatch.Text)
        If iFeedID > 0 Then
            Call LoadIndexOfFeedsOfAllItemsFromFile()
        End If

        ' Plural removal and Porter stemming change the query words here, before the search.
        If bgBasicStemmingNoPlurals Then Call RemoveAllPlurals(sQuery)
        If bgPorterWordStemming Then Call PorterAlgorithmWordList(sQuery)
        ' Fills both the feed list and the item list. Only the item list is used from here on.
        Call GetArrayOfRSSItemsContainingBooleanString(sQuery, iMatchingFeeds, iMatchingFeedCount, iMatchingItemID, iMatchingItemIDCount, 0, iFeedID, Nothing)
        If Me.chkReportOneMatchPerFeedPerDay.Checked Then Call AllowOnlyOneItemPerFeedPerDay(iMatchingItemID, iMatchingItemIDCount)


        'remove items of wrong topic from search results
        If Me.cboFeedTypeName.Text <> "" Then
            ' Both the topic from the combo box and the topic from the query are applied, so an
            ' item must pass both.
            Call RemoveItemsWithWrongTopic(Me.cboFeedTypeName.Text, iMatchingItemID, iMatchingItemIDCount)
        End If
        If sTopic <> "" Then
            Call RemoveItemsWithWrongTopic(sTopic, iMatchingItemID, iMatchingItemIDCount)
        End If

        If sCountry <> "" Then
            ' The country filter runs only when "{{...}}" markup was given.
            Call RemoveItemsWithWrongCountry(sCountry, iMatchingItemID, iMatchingItemIDCount)
        End If


        'remove items with wrong URL if required
        If Me.txtURLPart.Text <> "" Then Call RemoveItemsWithWrongURLs(Me.txtURLPart.Text, iMatchingItemID, iMatchingItemIDCount, Me.chkExcludeMatchingTweeters.Checked)


        'remove items with wrong retweets if required
        If iMinRetweets > 0 OrElse iMaxRetweets < Val(Me.txtMaxCitations.Text) Then Call RemoveItemsWithWrongCitations(iMatchingItemID, iMatchingItemIDCount, iMinRetweets, iMaxRetweets)

        Try
            ' Val returns a Double, so the text is clamped to the Integer range before the
            ' assignment. For example, "1e12" becomes Integer.MaxValue instead of overflowing.
            Dim iMinText As Integer = Math.Max(Math.Min(Val(Me.txtMinCitations.Text), Integer.MaxValue), Integer.MinValue)
            Dim iMaxText As Integer = Math.Max(Math.Min(Val(Me.txtMaxCitations.Text), Integer.MaxValue), Integer.MinValue)

            ' A maximum of 0, which includes an empty box, means no upper limit, so the global
            ' maximum is used.
            If iMaxText = 0 Then iMaxText = igMaxCitations

            ' Filters only when the box range is narrower than 0 to igMaxCitations. A failure
            ' anywhere in this block skips the citation-box filter.
            If iMaxText < igMaxCitations OrElse iMinText > 0 Then
                Call RemoveItemsWithWrongCitations(iMatchingItemID, iMatchingItemIDCount, iMinText, iMaxText)
            End If

        Catch excep As Exception

        End Try

        ' Sentiment filtering needs emotion scores, so it runs only once they are loaded.
        If bgEmoLoaded Then
            'remove items with wrong emotion valence if required
            If iMinPosEmo = 0 Then iMinPosEmo = Val(Me.txtMinPos.Text)
            If iMinNegEmo = 0 Then iMinNegEmo = Val(Me.txtMinNeg.Text)
            If iMaxPosEmo = 0 Then iMaxPosEmo = Val(Me.txtMaxPos.Text)
            If iMaxNegEmo = 0 Then iMaxNegEmo = Val(Me.txtMaxNeg.Text)

            ' The filter is called only when some bound is tighter than the full scale of 1 to 5
            ' for either polarity.
            If iMinPosEmo > 1 Or iMinNegEmo > 1 Or iMaxPosEmo < 5 Or iMaxNegEmo < 5 Then
                Call RemoveItemsWithWrongSentiment(iMatchingItemID, iMatchingItemIDCount, iMinPosEmo, iMinNegEmo, iMaxPosEmo, iMaxNegEmo)
            End If

        End If

        'remove items with wrong gender
        If iGender <> IGNOREGENDER Then Call RemoveItemsWithWrongGender(iMatchingItemID, iMatchingItemIDCount, iGender)

        ' With no "[...]" start day, a first date chosen in the combo box is used. The index is
        ' 0-based and day numbers are 1-based, hence the +1.
        If iMinDay = 0 AndAlso Me.optUseFirstItemDate.Checked Then
            iMinDay = Me.cboFirstDate.SelectedIndex + 1
        End If
        ' Day 1 is the start of the series, so a minimum of 1 removes nothing and is skipped.
        If iMinDay > 1 Then
            Dim iNewFirstItem As Integer

            ' Returns the list position of the first match on or after iMinDay. A position of 1 or
            ' less means nothing needs dropping.
            iNewFirstItem = i_GetIDOfFirstItemOnOrAfterDay(iMatchingItemID, iMatchingItemIDCount, iMinDay)

            If iNewFirstItem > 1 Then
                Dim iNewCount As Integer
                iNewCount = iMatchingItemIDCount - iNewFirstItem + 1

                ' Shifts the kept matches to the front. Example: 10 matches with the first kept at
                ' position 4 copies positions 4 to 10 into 1 to 7, and the count becomes 10 - 4 +
                ' 1 = 7.
                For i = 1 To iNewCount
                    iMatchingItemID(i) = iMatchingItemID(i + iNewFirstItem - 1)
                Next i

                iMatchingItemIDCount = iMatchingItemIDCount - iNewFirstItem + 1

            End If

        End If

        ' A maximum day at or beyond the number of time-series files covers everything, so only a
        ' smaller one truncates.
        If iMaxDay > 0 AndAlso iMaxDay < igOrderedTimeSeriesFileCount Then
            ' The helper returns the new count directly. Entries after it stay in the array but
            ' are ignored.
            iMatchingItemIDCount = i_GetIDOfLastItemBeforeEndOfDay(iMatchingItemID, iMatchingItemIDCount, iMaxDay)
        End If


        ' Duplicate removal is the last step, after all other filters.
        If Me.chkFilterOutDuplicates.Checked Then Call RemoveDuplicateItems(iMatchingItemID, iMatchingItemIDCount)

    End Sub

    ''' <summary>
    ''' Runs the full filtered search, adds every match's word IDs to the shared matching-word list,
    ''' and then turns that list into per-vocabulary-word counts. The optional inverse counts are
    ''' the number of items outside the matches that contain each word.
    ''' </summary>
    Private Sub CalculateWordFrequenciesForQuery(ByVal sQuery As String, ByVal bIgnoreHashtags As Boolean, ByVal bIgnoreAts As Boolean, ByVal bAlsoInvertQuery As Boolean, ByRef iMatchingWordFrequencies() As Integer, ByRef iNonMatchingWordFrequencies() As Integer, ByRef iSeachMatches As Integer)
        'gets the frequency of each word in the item matching the query and stores it in iMatchingWordFrequencies
        Dim sOrigStatusBarText As String
        Dim iMatchingItemID() As Integer
        Dim iMatchingItemIDCount As Integer
        Dim i, iItemWordIDCount As Integer
        Dim iItemWordID(), y As Integer

        ' The form caption serves as a progress display, so it is saved here and restored at the
        ' end.
        sOrigStatusBarText = Me.Text
        ' sQuery is passed ByVal to this method, so the stripping of markup here does not reach
        ' this method's caller.
        Call GetListOfComplexQueryMatches(sQuery, iMatchingItemID, iMatchingItemIDCount)


        ' A shared buffer reused for every item. The count is capped at 100000 below to stay
        ' within it.
        Dim MAXITEMWORDS As Integer = 100000
        ReDim iItemWordID(MAXITEMWORDS)
        iSeachMatches = iMatchingItemIDCount

        'find all items really matching to wordID
        For i = 1 To iMatchingItemIDCount

            iItemWordIDCount = 0
            ' Reads one item's word IDs into the buffer. The count is reset first because the call
            ' fills from zero.
            Call GetRSSItemFromIDFastForwardSequential_Array(iMatchingItemID(i), iItemWordID, iItemWordIDCount, MAXITEMWORDS, False)
            If iItemWordIDCount > 100000 Then iItemWordIDCount = 100000
            If bIgnoreHashtags = True OrElse bIgnoreAts = True Then
                ' Hashtags and @-mentions are removed from the item's word list only when asked
                ' for.
                Call PruneWordsFromList(iItemWordID, iItemWordIDCount, bIgnoreHashtags, bIgnoreAts)
            End If
            'put all words into array with word frequencies
            'update status bar frequently, saying that it is processing word frequencies
            Call AddItemWordsToGlobalMatchingWordFrequencyList(iItemWordID, iItemWordIDCount)
            ' Every 100th item updates the caption and pumps messages. Example: item 200 of 1000
            ' shows "200/1000 (20.0%)", and the form stays responsive during long runs.
            If i Mod 100 = 0 Then
                Me.Text = i & "/" & iMatchingItemIDCount & " (" & Format$(i / iMatchingItemIDCount, "0.0%") & ")"

                Windows.Forms.Application.DoEvents()
            End If

        Next i

        'fill in matched and unmatched values
        For y = 1 To igVocabTotalWords
            ' The whole vocabulary range is zeroed first, because the loop below writes only the
            ' words that occurred.
            iMatchingWordFrequencies(y) = 0
        Next y


        For y = 1 To igMatchingWordIDListCount
            ' igMatchingWordIDList is a sparse list of word IDs with parallel counts, filled by
            ' AddItemWordsToGlobalMatchingWordFrequencyList. This loop spreads it into the array
            ' indexed by word ID.
            iMatchingWordFrequencies(igMatchingWordIDList(y)) = igMatchingWordIDListItemFreq(y)
        Next y

        If bAlsoInvertQuery Then

            'work out how many times in all items the word occurs - which is the same as the global frequency
            For y = 1 To igVocabTotalWords
                ' Example: a word in 50 items overall and in 30 matches gets 50 - 30 = 20
                ' non-matching items.
                iNonMatchingWordFrequencies(y) = igVocabItemCount(y) - iMatchingWordFrequencies(y)
            Next y

        End If

        Me.Text = sOrigStatusBarText

    End Sub


    Private Sub txtMaxFreqForWordCounts_TextChanged(sender As Object, e As EventArgs) Handles txtMaxFreqForWordCounts.TextChanged
        ' Kept in step with the box on every edit. Text that Val cannot read gives 0.
        igMatchingWordIDListMaxFreq = Val(txtMaxFreqForWordCounts.Text)
    End Sub

    Private Sub cmdSaveSpamList_Click(sender As Object, e As EventArgs) Handles cmdSaveSpamList.Click
        'save all deleted spam IDs in the series
        'created 2 Jan 2018 for Flicker

        Me.Cursor = Cursors.WaitCursor
        ' Pumping messages lets the wait cursor appear before the save starts.
        Windows.Forms.Application.DoEvents()
        Call SaveSpamList()

        ' Black marks the list as saved. The marking handlers turn it red to show unsaved changes.
        cmdSaveSpamList.ForeColor = Color.Black
        ' A saved list makes the spam-free subproject button available.
        cmdMakeSpamFreeSubproject.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub cmdLoadSpamList_Click(sender As Object, e As EventArgs) Handles cmdLoadSpamList.Click
        Dim iSpamCount As Integer

        'load all spam IDs from the series
        'created 31 Dec 2018 for Flickr

        If bgItemIsSpam Is Nothing OrElse MsgBox("Are you sure you want to load the last saved spam list? All unsaved spam list changes will be lost!!", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Windows.Forms.Application.DoEvents()

            iSpamCount = i_LoadSpamList()
            ' Example: 25 spam out of 200 items shows "12.50%" spam and "87.50%" non-spam.
            MsgBox(iSpamCount & " spam tweets loaded out of " & igLastFeedItemIDUsed & " which is " & Format$(iSpamCount / igLastFeedItemIDUsed, "00.00%") &
               vbCrLf & (igLastFeedItemIDUsed - iSpamCount) & " non-spam out of " & igLastFeedItemIDUsed & " which is " & Format$((igLastFeedItemIDUsed - iSpamCount) / igLastFeedItemIDUsed, "00.00%"))

            cmdMakeSpamFreeSubproject.Enabled = True

            Me.Cursor = Cursors.Default

        End If


    End Sub

    Private Sub cmdMarkProjectAsSpam_Click(sender As Object, e As EventArgs) Handles cmdMarkProjectAsSpam.Click
        'record all items as spam
        'created 31 December 2018 for Flickr - folk not to returned from searches
        Dim iResult As MsgBoxResult
        Dim i As Integer

        iResult = MsgBox("Are you sure you want to mark all tweets in project as *spam*?" & vbCrLf & vbCrLf &
                    "All unsaved spam list changes will be lost!!", MsgBoxStyle.YesNoCancel)
        If iResult <> MsgBoxResult.Yes Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Windows.Forms.Application.DoEvents()

        ' ReDim discards any old marks. Entries run from 0 to igLastFeedItemIDUsed, and item IDs
        ' start at 1, so entry 0 stays False.
        ReDim bgItemIsSpam(igLastFeedItemIDUsed)
        For i = 1 To igLastFeedItemIDUsed
            bgItemIsSpam(i) = True
        Next i

        Me.Cursor = Cursors.Default
        ' Red shows that the new marks are not saved yet.
        cmdSaveSpamList.ForeColor = Color.Red
    End Sub

    Private Sub cmdMarkAllTweetsInProjectAsNotSpam_Click(sender As Object, e As EventArgs) Handles cmdMarkAllTweetsInProjectAsNotSpam.Click
        'record all items as not spam
        'created 31 December 2018 for Flickr - folk not to returned from searches
        Dim iResult As MsgBoxResult

        iResult = MsgBox("Are you sure you want to mark all tweets in project as *not spam*?" & vbCrLf & vbCrLf &
                         "All unsaved spam list changes will be lost!!", MsgBoxStyle.YesNoCancel)
        If iResult <> MsgBoxResult.Yes Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Windows.Forms.Application.DoEvents()

        ' ReDim without Preserve resets every entry to False, which clears all marks with no loop.
        ReDim bgItemIsSpam(igLastFeedItemIDUsed)

        Me.Cursor = Cursors.Default
        cmdSaveSpamList.ForeColor = Color.Red

    End Sub

    Private Sub optRegisterClickedSearchResultsAsNotSpam_CheckedChanged(sender As Object, e As EventArgs) Handles optRegisterClickedSearchResultsAsNotSpam.CheckedChanged

        ' The list is loaded on first use, so clicks on results have an array to mark.
        If bgItemIsSpam Is Nothing Then i_LoadSpamList()

        If optRegisterClickedSearchResultsAsNotSpam.Checked Then
            lblSpamMessage.Text = "Click Results Above to" & vbCrLf & "Mark as Non-Spam"
            lblSpamMessage.ForeColor = Color.Green
        End If

        FlickrSpamWarning()

    End Sub

    Private Sub optRegisterClickedSearchResultsAsSpam_CheckedChanged(sender As Object, e As EventArgs) Handles optRegisterClickedSearchResultsAsSpam.CheckedChanged

        If bgItemIsSpam Is Nothing Then i_LoadSpamList()

        If optRegisterClickedSearchResultsAsSpam.Checked Then
            lblSpamMessage.Text = "Click Results Above to" & vbCrLf & "Mark as Spam"
            lblSpamMessage.ForeColor = Color.Red
        End If

        FlickrSpamWarning()
    End Sub

    Private Sub optNoSpamRegisterClickedSearchResults_CheckedChanged(sender As Object, e As EventArgs) Handles optNoSpamRegisterClickedSearchResults.CheckedChanged

        If optNoSpamRegisterClickedSearchResults.Checked Then lblSpamMessage.Text = ""

        FlickrSpamWarning()

    End Sub

    ''' <summary>
    ''' Hides the warning label and save button, lets the form repaint, waits 50 ms and shows them
    ''' again. The result is a brief blink that draws the eye.
    ''' </summary>
    Private Sub FlickrSpamWarning()
        lblSpamWarning.Visible = False
        cmdSaveSpamList.Visible = False
        ' Without this repaint, the hide and show would both happen before drawing, and no blink
        ' would be seen.
        Windows.Forms.Application.DoEvents()
        Thread.Sleep(50)
        lblSpamWarning.Visible = True
        cmdSaveSpamList.Visible = True
    End Sub

    Private Sub cmdMarkSearchResultsAsSpam_Click(sender As Object, e As EventArgs) Handles cmdMarkSearchResultsAsSpam.Click
        'mark items as spam
        'created 31 December 2018 for Flickr - folk not to returned from searches
        If bgItemIsSpam Is Nothing Then i_LoadSpamList()

        ' This re-runs the search with the third argument set to 2. The not-spam handler below
        ' uses -2, and the handlers for visible results use 1 and -1.
        BooleanWordSearch(2, True, 2, "")
        FlickrSpamWarning()

        cmdSaveSpamList.ForeColor = Color.Red

    End Sub

    Private Sub cmdMarkSearchResultsAsNotSpam_Click(sender As Object, e As EventArgs) Handles cmdMarkSearchResultsAsNotSpam.Click
        'mark items as not spam
        'created 31 December 2018 for Flickr - folk not to returned from searches
        If bgItemIsSpam Is Nothing Then i_LoadSpamList()

        ' Same call as the spam handler above, with the sign of the third argument reversed.
        BooleanWordSearch(2, True, -2, "")
        FlickrSpamWarning()

        cmdSaveSpamList.ForeColor = Color.Red

    End Sub

    Private Sub cmdMarkVisibleSearchResultsAsSpam_Click(sender As Object, e As EventArgs) Handles cmdMarkVisibleSearchResultsAsSpam.Click
        'mark items as spam
        'created 31 December 2018 for Flickr - folk not to returned from searches
        If bgItemIsSpam Is Nothing Then i_LoadSpamList()

        ' Same call as the handler for all results except for the third argument, 1 instead of 2.
        BooleanWordSearch(2, True, 1, "")
        FlickrSpamWarning()

        cmdSaveSpamList.ForeColor = Color.Red

    End Sub
    Private Sub cmdMarkVisibleSearchResultsAsNotSpam_Click(sender As Object, e As EventArgs) Handles cmdMarkVisibleSearchResultsAsNotSpam.Click
        'mark items as not spam
        'created 31 December 2018 for Flickr - folk not to returned from searches
        If bgItemIsSpam Is Nothing Then i_LoadSpamList()

        ' Mirror of the handler above, with -1.
        BooleanWordSearch(2, True, -1, "")
        FlickrSpamWarning()

        cmdSaveSpamList.ForeColor = Color.Red

    End Sub

    Private Sub optHideSpamFromSearchResults_CheckedChanged(sender As Object, e As EventArgs) Handles optHideSpamFromSearchResults.CheckedChanged
        ' The spam list is loaded before filtering, because hiding spam needs the marks.
        If optHideSpamFromSearchResults.Checked AndAlso bgItemIsSpam Is Nothing Then i_LoadSpamList()
        If optHideSpamFromSearchResults.Checked Then
            'let boolean search know to redo search result list
            bgParameterChange = True
            ' The third argument is 0 here, unlike the marking handlers.
            BooleanWordSearch(2, True, 0, "")
        End If
    End Sub

    Private Sub optHideNonspamFromSearchResults_CheckedChanged(sender As Object, e As EventArgs) Handles optHideNonspamFromSearchResults.CheckedChanged
        If optHideNonspamFromSearchResults.Checked AndAlso bgItemIsSpam Is Nothing Then i_LoadSpamList()
        If optHideNonspamFromSearchResults.Checked Then
            'let boolean search know to redo search result list
            bgParameterChange = True
            ' Same re-run as for hiding spam. Which items are shown comes from which option is
            ' checked.
            BooleanWordSearch(2, True, 0, "")
        End If

    End Sub

    Private Sub optShowAllTweetsInResultsBox_CheckedChanged(sender As Object, e As EventArgs) Handles optShowAllTweetsInResultsBox.CheckedChanged
        If optShowAllTweetsInResultsBox.Checked AndAlso bgItemIsSpam Is Nothing Then i_LoadSpamList()
        If optShowAllTweetsInResultsBox.Checked Then
            'let boolean search know to redo search result list
            bgParameterChange = True
            ' Selecting this option also re-runs the current search.
            BooleanWordSearch(2, True, 0, "")
        End If

    End Sub

    Private Sub cmdMakeSpamFreeSubproject_Click(sender As Object, e As EventArgs) Handles cmdMakeSpamFreeSubproject.Click
        'creates a spam-free subproject

        If i_CountSpam() = 0 Then
            MsgBox("Spam must be marked before creating a spam-free subproject")
            Exit Sub
        End If

        'reset search parameters
        Call ResetSearchParameters()

        'set 'hide spam' items
        optHideSpamFromSearchResults.Checked = True

        'set subproject creation choice
        chkMakeSubproject.Checked = True
        ' Lets the checkbox changes take effect before the search reads them.
        Windows.Forms.Application.DoEvents()

        'search for everything
        BooleanWordSearch(0, True, 0, "Spam-free tweets")

        'reset subproject making choice
        chkMakeSubproject.Checked = False

        ' The subproject choice is cleared before this message, so later searches do not create
        ' more subprojects.
        MsgBox("Next time you load this project, remember to select the Spam-free tweets subproject so that all spam is ignored in your analyses")
        ' Returns the results view to showing all items.
        optShowAllTweetsInResultsBox.Checked = True

    End Sub

    Private Sub cmdMakeSpamFreeNewProject_Click(sender As Object, e As EventArgs) Handles cmdMakeSpamFreeNewProject.Click
        'creates a new project from the texts not marked as spam

        If i_CountSpam() = 0 Then
            MsgBox("Spam must be marked before creating a spam-free project")
            Exit Sub
        End If

        ' Same steps as for the subproject, but it sets the new-project checkbox and a global flag
        ' instead.
        Call ResetSearchParameters()
        optHideSpamFromSearchResults.Checked = True

        'the new project is named after the current one with a .spam-free suffix
        chkMakeNewProjectFromItems.Checked = True
        ' The flag stays True only for the one search call below and is cleared right after it.
        bgSavingNewSpamProject = True
        Windows.Forms.Application.DoEvents()

        'search for everything
        BooleanWordSearch(0, True, 0, "")

        bgSavingNewSpamProject = False
        ' Only bgSavingNewSpamProject is cleared here. The new-project checkbox is left as it was
        ' set.
        optShowAllTweetsInResultsBox.Checked = True

    End Sub

    Private Sub cmdMarkDuplicateTweetsAsSpam_Click(sender As Object, e As EventArgs) Handles cmdMarkDuplicateTweetsAsSpam.Click
        'marks as spam every text whose words repeat an earlier text of the project
        Dim i, iUniqueCount, iMarked As Integer
        ' Both arrays are indexed by item ID from 1 to igLastFeedItemIDUsed, and entry 0 is
        ' unused.
        Dim iUniqueItemID(igLastFeedItemIDUsed) As Integer
        Dim bUnique(igLastFeedItemIDUsed) As Boolean

        If bgItemIsSpam Is Nothing Then i_LoadSpamList()

        Me.Cursor = Cursors.WaitCursor
        Windows.Forms.Application.DoEvents()

        ' Starts from the list of every item ID, so that RemoveDuplicateItems can work on the
        ' whole project rather than on search results.
        For i = 1 To igLastFeedItemIDUsed
            iUniqueItemID(i) = i
        Next i
        iUniqueCount = igLastFeedItemIDUsed
        ' After this call, only the items kept as unique remain in the first iUniqueCount entries.
        RemoveDuplicateItems(iUniqueItemID, iUniqueCount)
        ' Turns the shortened list into a lookup by item ID.
        For i = 1 To iUniqueCount
            bUnique(iUniqueItemID(i)) = True
        Next i
        For i = 1 To igLastFeedItemIDUsed
            ' Counts only items that were not already spam. Example: with 5 items where 2 and 4
            ' repeat item 1, items 2 and 4 are marked and iMarked is 2, or fewer if they were
            ' already marked.
            If Not bUnique(i) AndAlso Not bgItemIsSpam(i) Then
                bgItemIsSpam(i) = True
                iMarked += 1
            End If
        Next i

        Me.Cursor = Cursors.Default
        cmdSaveSpamList.ForeColor = Color.Red
        FlickrSpamWarning()
        MsgBox(iMarked & " duplicate texts newly marked as spam, out of " & igLastFeedItemIDUsed & " texts.")

        'show the current results with the new marks
        If igCurrentSearchMatchesCount > 0 Then
            bgParameterChange = True
            BooleanWordSearch(2, True, 0, "")
        End If
    End Sub

    Private Sub cmdHowManySpam_Click(sender As Object, e As EventArgs) Handles cmdHowManySpam.Click
        Dim iSpamCount As Integer

        ' i_CountSpam loads the list if needed, so this works before any marking.
        iSpamCount = i_CountSpam()

        'show a messagebox
        MsgBox(iSpamCount & " spam out of " & igLastFeedItemIDUsed & " which is " & Format$(iSpamCount / igLastFeedItemIDUsed, "00.00%") &
               vbCrLf & (igLastFeedItemIDUsed - iSpamCount) & " non-spam out of " & igLastFeedItemIDUsed & " which is " & Format$((igLastFeedItemIDUsed - iSpamCount) / igLastFeedItemIDUsed, "00.00%"))
    End Sub

    ''' <summary>
    ''' Counts True entries for item IDs 1 to igLastFeedItemIDUsed, so entry 0 is never counted.
    ''' </summary>
    Private Function i_CountSpam() As Integer
        Dim i, iSpamCount As Integer
        'counts number of spam messages in db

        If bgItemIsSpam Is Nothing Then Call i_LoadSpamList()

        ' Loading the list first ensures the array exists before it is read.
        For i = 1 To igLastFeedItemIDUsed
            If bgItemIsSpam(i) Then iSpamCount = iSpamCount + 1
        Next i

        Return iSpamCount

    End Function

End Class
