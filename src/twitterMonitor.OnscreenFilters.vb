' Applies and describes the search form's on-screen filters over a 1-based array of matching item
' IDs and its count, both passed by reference. FilterOutUnwantedMatchesUsingOnscreenFilters reads
' each control on frmSearch and calls a narrowing routine for each active setting, in a fixed
' order. Most of these routines mark rejected entries with 0 and then pass the array and count to
' PruneZeroElementsOutOfArray. s_FiltersDescribe and s_SummariseFiltersOnScreen read the same
' controls with matching activation tests, so the reports list the same filters that run. The
' per-tweeter routines depend on shared module state such as igFeedOfItem, igFeedCount and
' igLastFeedItemIDUsed.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Net.Http

Partial Module twitterMonitor


    ''' <summary>
    ''' Flags a tweet in three cases: it contains "porn" together with "porn usa", "fancam" or
    ''' "blackpink"; it contains "blackpink" together with "nsfw", "fancam", "smut" or "trick"; or
    ''' it contains "#followtrick". String.IndexOf(String) is case-sensitive, so these lowercase
    ''' terms only match lowercase text. For example, "blackpink fancam" returns True through the
    ''' second block, but "BlackPink fancam" returns False.
    ''' </summary>
    Function b_IsTwitterSpam(ByRef sTweet As String) As Boolean
        'Try to filter out tweets that are from fake accounts

        If sTweet.IndexOf("porn") >= 0 Then
            If sTweet.IndexOf("porn usa") >= 0 Then Return True
            If sTweet.IndexOf("fancam") >= 0 Then Return True
            If sTweet.IndexOf("blackpink") >= 0 Then Return True
        End If
        If sTweet.IndexOf("blackpink") >= 0 Then
            If sTweet.IndexOf("nsfw") >= 0 Then Return True
            If sTweet.IndexOf("fancam") >= 0 Then Return True
            If sTweet.IndexOf("smut") >= 0 Then Return True
            ' This is a plain substring test, so "tricks" or "tricky" next to "blackpink" also
            ' counts.
            If sTweet.IndexOf("trick") >= 0 Then Return True
        End If
        If sTweet.IndexOf("#followtrick") >= 0 Then Return True 'fake Twitter method acquires followers

        Return False
    End Function

    ''' <summary>
    ''' Builds a report with one line for each active on-screen filter. It uses the same thresholds
    ''' that FilterOutUnwantedMatchesUsingOnscreenFilters uses to decide whether a filter runs. Each
    ''' added line is prefixed with vbCrLf, so the first line written can start with a line break,
    ''' which the final Trim removes.
    ''' </summary>
    Function s_FiltersDescribe(ByRef frmSch As frmSearch) As String

        Dim sReport As String = ""
        With frmSch

            ' This line assigns rather than appends, which works because nothing has been written
            ' to sReport before it.
            If .optHideSpamFromSearchResults.Checked = True Then sReport = "RemoveSpamItems"
            If .optHideNonspamFromSearchResults.Checked = True Then sReport = sReport & vbCrLf & "RemoveNonSpamItems"
            If .chkReportOneMatchPerFeedPerDay.Checked = True Then sReport = sReport & vbCrLf & "AllowOnlyOneItemPerFeedPerDay"
            If .cboFeedTypeName.Text <> "" Then sReport = sReport & vbCrLf & "Topic: " & .cboFeedTypeName.Text
            ' The Boolean from chkExcludeMatchingTweeters is concatenated in its string form, True
            ' or False.
            If .txtURLPart.Text <> "" Then sReport = sReport & vbCrLf & "URL: " & .txtURLPart.Text & " Exclude matching?: " & .chkExcludeMatchingTweeters.Checked

            If bgEmoLoaded Then
                Dim iMinPosEmotion As Integer = Val(.txtMinPos.Text) 'Use Val because the boxes can be null
                Dim iMinNegEmotion As Integer = Val(.txtMinNeg.Text)
                Dim iMaxPosEmotion As Integer = Val(.txtMaxPos.Text)
                Dim iMaxNegEmotion As Integer = Val(.txtMaxNeg.Text)

                ' A range counts as active when either minimum is above 1 or either maximum is
                ' below 5. An empty box gives Val 0, so a blank maximum alone makes the range
                ' appear. For example, Pos 1 to 5 with Neg 1 to 5 adds nothing, while Pos 2 to 5
                ' adds a line.
                If iMinPosEmotion > 1 Or iMinNegEmotion > 1 Or iMaxPosEmotion < 5 Or iMaxNegEmotion < 5 Then
                    sReport = sReport & vbCrLf & ssthEmotionDetectionTagged.sgEmotionTypeLoaded & ": Pos:" & iMinPosEmotion & " to " & iMaxPosEmotion & "; Neg: " & iMinNegEmotion & " to " & iMaxNegEmotion
                End If
            End If

            ' A very large number such as "99999999999" is capped at Integer.MaxValue.
            Try
                ' Val returns a Double, and the lower clamp handles large negative input such as
                ' "-99999999999" the same way the upper clamp handles large positive input. Empty
                ' text gives 0.
                Dim iMinCitations As Integer = Math.Max(Math.Min(Val(.txtMinCitations.Text), Integer.MaxValue), Integer.MinValue)
                Dim iMaxCitations As Integer = Math.Max(Math.Min(Val(.txtMaxCitations.Text), Integer.MaxValue), Integer.MinValue)
                ' A zero or blank maximum means no upper limit, so it is widened to the global
                ' igMaxCitations before the test.
                If iMaxCitations = 0 Then iMaxCitations = igMaxCitations
                ' A line is added only when the range is narrower than 0 to igMaxCitations. For
                ' example, min 0 with a blank max becomes 0 to igMaxCitations and adds nothing,
                ' while min 3 adds a line.
                If iMaxCitations < igMaxCitations Or iMinCitations > 0 Then
                    sReport = sReport & vbCrLf & "MinCitations/retweets/likes:" & iMinCitations & " MaxCitations:" & iMaxCitations
                End If

            Catch exc As Exception

            End Try

            ' Both "Any" and an empty box count as no gender filter here.
            If .cboGender.Text <> "Any" And .cboGender.Text <> "" Then sReport = sReport & vbCrLf & "Gender: " & .cboGender.Text
            If .chkFilterOutDuplicates.Checked = True Then sReport = sReport & vbCrLf & "RemovedDuplicateItems"
            If .chkTweetedByLabelTweeter.Checked = True Then sReport = sReport & vbCrLf & "FilteredByTweeterLabel"

            ' One threshold box serves two modes, chosen by the text in cboTweeterTweets.
            ' "Include" is tested first, so text containing both words takes the first branch.
            If .txtMinTweetsToExcludeTweeter.Text <> "" Then
                If .cboTweeterTweets.Text.IndexOf("Include") >= 0 Then
                    Try 'We are looking for Tweeters with too few tweets - and will then exclude their tweets
                        Dim iMinTweetsToIncludeTweeter As Integer = Val(.txtMinTweetsToExcludeTweeter.Text)
                        ' Only thresholds above 1 are reported, which matches the test that
                        ' decides whether the filter runs.
                        If iMinTweetsToIncludeTweeter > 1 Then
                            sReport = sReport & vbCrLf & "ExcludedTweetersWithTooFewTweets: " & iMinTweetsToIncludeTweeter
                        End If
                    Catch exc As Exception
                    End Try
                ElseIf .cboTweeterTweets.Text.IndexOf("Exclude") >= 0 Then
                    Try
                        Dim iMinTweetsToExcludeTweeter As Integer = Val(.txtMinTweetsToExcludeTweeter.Text)
                        If iMinTweetsToExcludeTweeter > 1 Then
                            sReport = sReport & vbCrLf & "ExcludedTweetersWithTooManyTweets:" & iMinTweetsToExcludeTweeter
                        End If
                    Catch exc As Exception
                    End Try
                End If
            End If

            If .cboUserCountry.Text <> "" Then sReport = sReport & vbCrLf & "Country: " & .cboUserCountry.Text
        End With

        ' Trim removes leading and trailing spaces and line breaks, and then one vbCrLf is added.
        ' With no active filters, the result is just vbCrLf.
        Return sReport.Trim & vbCrLf

    End Function

    ''' <summary>
    ''' Builds a one-line, readable summary of the active filters as phrases that each end in ", ".
    ''' The trailing separator is left in place, and the result is an empty string when no filter is
    ''' active.
    ''' </summary>
    Function s_SummariseFiltersOnScreen(ByRef frmSch As frmSearch) As String
        Dim sReport As String = ""
        With frmSch

            If .optHideSpamFromSearchResults.Checked = True Then sReport = sReport & "Hide spam, "
            If .optHideNonspamFromSearchResults.Checked = True Then sReport = sReport & "Hide non-spam, "
            If .chkReportOneMatchPerFeedPerDay.Checked = True Then sReport = sReport & "One match per user per period, "
            If .cboFeedTypeName.Text <> "" Then sReport = sReport & "Only texts matching label " & .cboFeedTypeName.Text & ", "
            If .txtURLPart.Text <> "" Then sReport = sReport & "Only texts matching name " & .txtURLPart.Text & ", "

            If bgEmoLoaded Then
                Dim iMinPosEmotion As Integer = Val(.txtMinPos.Text) 'Use Val because the boxes can be null
                Dim iMinNegEmotion As Integer = Val(.txtMinNeg.Text)
                Dim iMaxPosEmotion As Integer = Val(.txtMaxPos.Text)
                Dim iMaxNegEmotion As Integer = Val(.txtMaxNeg.Text)

                If iMinPosEmotion > 1 Or iMinNegEmotion > 1 Or iMaxPosEmotion < 5 Or iMaxNegEmotion < 5 Then
                    ' Negative sentiment is listed before positive here, which is the reverse of
                    ' the order in s_FiltersDescribe.
                    sReport = sReport & "Negative sentiment " & iMinNegEmotion & " to " & iMaxNegEmotion & ", "
                    sReport = sReport & "Positive sentiment " & iMinPosEmotion & " to " & iMaxPosEmotion & ", "
                End If
            End If

            ' This tests the raw text rather than its value, so only "0" and empty text mean no
            ' minimum, and the text is shown exactly as typed.
            If .txtMinCitations.Text <> "0" And .txtMinCitations.Text <> "" Then
                sReport = sReport & "Min retweets: " & .txtMinCitations.Text & ", "
            End If
            Try
                ' The maximum is shown only when it is a positive number below igMaxCitations. A
                ' blank or zero box means no upper limit, as in the filtering code.
                If Val(.txtMaxCitations.Text) > 0 And Val(.txtMaxCitations.Text) < igMaxCitations Then sReport = sReport & "Max retweets: " & .txtMaxCitations.Text & ", "
            Catch
            End Try
            If .cboGender.Text <> "Any" And .cboGender.Text <> "" Then sReport = sReport & "Gender " & .cboGender.Text & ", "
            If .chkFilterOutDuplicates.Checked = True Then sReport = sReport & "Filter out duplicates, "
            If .chkTweetedByLabelTweeter.Checked = True Then sReport = sReport & "Users have same name and label, "

            If .txtMinTweetsToExcludeTweeter.Text <> "" Then
                If .cboTweeterTweets.Text.IndexOf("Include") >= 0 Then
                    Try 'We are looking for Tweeters with too few tweets - and will then exclude their tweets
                        Dim iMinTweetsToIncludeTweeter As Integer = Val(.txtMinTweetsToExcludeTweeter.Text)
                        If iMinTweetsToIncludeTweeter > 1 Then
                            sReport = sReport & "Exclude users with fewer texts than " & iMinTweetsToIncludeTweeter & ", "
                        End If
                    Catch exc As Exception
                    End Try
                ElseIf .cboTweeterTweets.Text.IndexOf("Exclude") >= 0 Then
                    Try
                        Dim iMinTweetsToExcludeTweeter As Integer = Val(.txtMinTweetsToExcludeTweeter.Text)
                        If iMinTweetsToExcludeTweeter > 1 Then
                            sReport = sReport & "Exclude users with more texts than " & iMinTweetsToExcludeTweeter & ", "
                        End If
                    Catch exc As Exception
                    End Try
                End If

            End If

            ' The country is shown as typed; the filter compares it exactly with each feed's
            ' country.
            If .cboUserCountry.Text <> "" Then sReport = sReport & "Tweeters from " & .cboUserCountry.Text & ", "
        End With
        Return sReport
    End Function


    ''' <summary>
    ''' Keeps only items whose stored text contains a time such as "12:34". Each item's text is read
    ''' from the XML file for its day, found by passing i_DayOfItem's result into
    ''' sgOrderedTimeSeriesFileName under the project's time series plain text folder. Items without
    ''' the pattern are set to 0 and then pruned.
    ''' </summary>
    Sub RemoveItemWithoutTimestamps(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)

        'Items with no timestamps are older than 2008 and not useful for most analysis

        Dim sItemText(iItemIDCount + 2) As String
        Dim iDayCount(iItemIDCount + 2) As Integer
        Dim iFirstTimeSeries(iItemIDCount + 2) As Integer
        Dim iItem As Integer
        Dim iTimeSeriesFileNumber As Integer
        Dim sXMLPath As String
        Dim bTimestampPresent As Boolean = False
        Dim iItemsWithNoTimestamp As Integer
        Dim iIndexOfTimestampSeparator As Integer

        For iItem = 1 To iItemIDCount
            iTimeSeriesFileNumber = i_DayOfItem(iItemID(iItem))
            sXMLPath = sgRSSDataFolder & sgActiveProject & "time series plain text\" & sgOrderedTimeSeriesFileName(iTimeSeriesFileNumber) & ".xml"
            sItemText(iItem) = s_GetFeedItem(sXMLPath, iItemID(iItem))

            iIndexOfTimestampSeparator = sItemText(iItem).LastIndexOf("-->") 'Skip past the end of the XML
            ' If the text has no "-->", the search starts from the beginning of the text.
            If iIndexOfTimestampSeparator < 0 Then iIndexOfTimestampSeparator = 0
            iIndexOfTimestampSeparator = sItemText(iItem).IndexOf(":", iIndexOfTimestampSeparator)

            ' The upper bound keeps Substring(pos + 1, 2) inside the string. A colon counts as a
            ' time separator when the character before it and the two characters after it are
            ' digits. For example, in "at 9:05 pm" the colon at index 4 has "9" before it and "05"
            ' after it, so the item is kept.
            Do While iIndexOfTimestampSeparator >= 0 And iIndexOfTimestampSeparator < sItemText(iItem).Length - 2
                ' Only colons at index 2 or later are tested, which also keeps pos - 1 within the
                ' string.
                If iIndexOfTimestampSeparator > 1 Then
                    If b_DigitString(sItemText(iItem).Substring(iIndexOfTimestampSeparator - 1, 1)) = True Then
                        If b_DigitString(sItemText(iItem).Substring(iIndexOfTimestampSeparator + 1, 2)) = True Then
                            bTimestampPresent = True
                            Exit Do
                        End If
                    End If
                End If
                iIndexOfTimestampSeparator = sItemText(iItem).IndexOf(":", iIndexOfTimestampSeparator + 1)
            Loop

            If bTimestampPresent = False Then
                iItemID(iItem) = 0
                iItemsWithNoTimestamp += 1
            Else
                ' The flag is reset only on the success path, because a failed item already leaves
                ' it False for the next item.
                bTimestampPresent = False
            End If

        Next iItem

        ' Pruning runs only when at least one item was zeroed.
        If iItemsWithNoTimestamp > 0 Then PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)

    End Sub

    ''' <summary>
    ''' Returns True only for a non-empty string in which every character lies between "0" and "9"
    ''' by string comparison. Nothing, empty text or any other character gives False. For example,
    ''' "05" is True, while "5a" and "" are False.
    ''' </summary>
    Function b_DigitString(ByRef sText As String) As Boolean

        If sText Is Nothing Then Return False
        If sText.Length = 0 Then Return False

        Dim iCharPtr As Integer
        Dim sChar As String

        For iCharPtr = 0 To sText.Length - 1
            sChar = sText.Substring(iCharPtr, 1)
            If sChar >= "0" AndAlso sChar <= "9" Then

            Else
                Return False
            End If
        Next iCharPtr
        Return True
    End Function

    ''' <summary>
    ''' Applies each active on-screen filter in turn, with each step working on what the earlier
    ''' steps left, and then trims the list to the iFirstDay..iLastDay window. The count is passed
    ''' by reference to every step, so it tracks the current length of the narrowed array.
    ''' </summary>
    Sub FilterOutUnwantedMatchesUsingOnscreenFilters(iFirstDay As Integer, iLastDay As Integer, ByRef iMatchingItemID() As Integer,
                                                       ByRef iMatchingItemIDCount As Integer, ByRef frmSch As frmSearch)
        With frmSch

            If .optHideSpamFromSearchResults.Checked = True Then RemoveSpamItems(iMatchingItemID, iMatchingItemIDCount)
            If .optHideNonspamFromSearchResults.Checked = True Then RemoveNonSpamItems(iMatchingItemID, iMatchingItemIDCount)
            If .chkReportOneMatchPerFeedPerDay.Checked = True Then AllowOnlyOneItemPerFeedPerDay(iMatchingItemID, iMatchingItemIDCount)
            If .cboFeedTypeName.Text <> "" Then RemoveItemsWithWrongTopic(.cboFeedTypeName.Text, iMatchingItemID, iMatchingItemIDCount)
            If .txtURLPart.Text <> "" Then RemoveItemsWithWrongURLs(.txtURLPart.Text, iMatchingItemID, iMatchingItemIDCount, .chkExcludeMatchingTweeters.Checked)

            If bgEmoLoaded Then
                Dim iMinPosEmotion As Integer = Val(.txtMinPos.Text) 'Use Val because the boxes can be null
                Dim iMinNegEmotion As Integer = Val(.txtMinNeg.Text)
                Dim iMaxPosEmotion As Integer = Val(.txtMaxPos.Text)
                Dim iMaxNegEmotion As Integer = Val(.txtMaxNeg.Text)

                ' This uses the same activation test as the two description functions, so the
                ' reports and the applied filters agree.
                If iMinPosEmotion > 1 Or iMinNegEmotion > 1 Or iMaxPosEmotion < 5 Or iMaxNegEmotion < 5 Then
                    RemoveItemsWithWrongSentiment(iMatchingItemID, iMatchingItemIDCount, iMinPosEmotion, iMinNegEmotion, iMaxPosEmotion, iMaxNegEmotion)
                End If
            End If

            ' A failure in the citation step is swallowed, and the remaining filters still run.
            Try
                Dim iMinCitations As Integer = Math.Max(Math.Min(Val(.txtMinCitations.Text), Integer.MaxValue), Integer.MinValue)
                Dim iMaxCitations As Integer = Math.Max(Math.Min(Val(.txtMaxCitations.Text), Integer.MaxValue), Integer.MinValue)
                If iMaxCitations = 0 Then iMaxCitations = igMaxCitations
                ' A blank max is widened as in s_FiltersDescribe.
                If iMaxCitations < igMaxCitations Or iMinCitations > 0 Then ExcludeTweetsWithWrongNumberOfRetweets(iMinCitations, iMaxCitations, iMatchingItemID, iMatchingItemIDCount)
            Catch exc As Exception
            End Try

            ' The timestamp option appears in neither description function.
            If .chkOnlyIncludeTimestampComments.Checked = True Then RemoveItemWithoutTimestamps(iMatchingItemID, iMatchingItemIDCount)
            ' Unlike the description functions, an empty gender box also reaches FilterByGender,
            ' which then leaves the list unchanged through its Case Else.
            If .cboGender.Text <> "Any" Then FilterByGender(iMatchingItemID, .cboGender.Text, iMatchingItemIDCount)
            If .chkFilterOutDuplicates.Checked = True Then RemoveDuplicateItems(iMatchingItemID, iMatchingItemIDCount)

            ' The helper's return value replaces the count, so entries beyond it drop out of the
            ' list. This step runs only when iLastDay lies inside the ordered time series range.
            If iLastDay > 0 And iLastDay < igOrderedTimeSeriesFileCount Then iMatchingItemIDCount = i_GetIDOfLastItemBeforeEndOfDay(iMatchingItemID, iMatchingItemIDCount, iLastDay)

            If iFirstDay > 1 Then
                If iFirstDay <= igOrderedTimeSeriesFileCount Then
                    Dim iItemPtr As Integer
                    Dim iOffset As Integer = i_GetIDOfFirstItemOnOrAfterDay(iMatchingItemID, iMatchingItemIDCount, iFirstDay)

                    ' Entries before position iOffset are discarded by shifting the rest to the
                    ' left.
                    If iOffset > 1 Then
                        ' For example, with 10 matches and iOffset 4, entries 4 to 10 move to
                        ' positions 1 to 7 and the count becomes 7. An offset of 1 or less leaves
                        ' the list as it is.
                        For iItemPtr = 1 To iMatchingItemIDCount - iOffset + 1
                            iMatchingItemID(iItemPtr) = iMatchingItemID(iItemPtr + iOffset - 1)
                        Next iItemPtr
                        iMatchingItemIDCount = iMatchingItemIDCount - iOffset + 1
                    End If
                End If
            End If

            If .chkTweetedByLabelTweeter.Checked = True Then FilterByTweeterLabel(iMatchingItemID, iMatchingItemIDCount)

            If .txtMinTweetsToExcludeTweeter.Text <> "" Then
                If .cboTweeterTweets.Text.IndexOf("Include") >= 0 Then
                    Try 'We are looking for Tweeters with too few tweets - and will then exclude their tweets
                        Dim iMinTweetsToIncludeTweeter As Integer = Val(.txtMinTweetsToExcludeTweeter.Text)
                        If iMinTweetsToIncludeTweeter > 1 Then
                            ExcludeTweetersWithTooFewTweets(iMinTweetsToIncludeTweeter, iMatchingItemID, iMatchingItemIDCount)
                        End If
                    Catch exc As Exception
                    End Try
                ElseIf .cboTweeterTweets.Text.IndexOf("Exclude") >= 0 Then
                    Try
                        Dim iMinTweetsToExcludeTweeter As Integer = Val(.txtMinTweetsToExcludeTweeter.Text)
                        If iMinTweetsToExcludeTweeter > 1 Then
                            ExcludeTweetersWithTooManyTweets(iMinTweetsToExcludeTweeter, iMatchingItemID, iMatchingItemIDCount)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

            If .cboUserCountry.Text <> "" Then ExcludeTweetersFromWrongCountry(.cboUserCountry.Text, iMatchingItemID, iMatchingItemIDCount)

            ' IDs of 9 characters or fewer (measured before trimming) are ignored. A longer ID is
            ' looked up in the YouTube ID trie, and if it is not found the sub returns without
            ' applying the video filter.
            If .txtVideoId.Text.Length > 9 Then
                Dim iVideoIDNumber As Integer
                iVideoIDNumber = Trie.i_GetTriePositionForString(.txtVideoId.Text.Trim, YouTubeV3.sgYouTubeV3IdList, YouTubeV3.igYouTubeV3IdListLessPtr, YouTubeV3.igYouTubeV3IdListMorePtr, YouTubeV3.igYouTubeV3IdListCount, True)
                If iVideoIDNumber < 1 Then Exit Sub
                ExcludeCommentsNotFromThisVideo(iVideoIDNumber, iMatchingItemID, iMatchingItemIDCount)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Keeps only the comments whose video number in igYouTubeCommentVideoID, indexed by item ID,
    ''' equals iMatchingVideo.
    ''' </summary>
    Private Sub ExcludeCommentsNotFromThisVideo(iMatchingVideo As Integer, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer)
        Dim iItemPtr As Integer
        Dim iItemsInFeeds(igFeedCount + 1) As Integer
        Dim bChangeFlag As Boolean = False

        For iItemPtr = 1 To iMatchingItemIDCount
            If YouTubeV3.igYouTubeCommentVideoID(iMatchingItemID(iItemPtr)) <> iMatchingVideo Then
                iMatchingItemID(iItemPtr) = 0
                bChangeFlag = True
            End If
        Next iItemPtr

        If bChangeFlag = True Then PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount, False)

    End Sub

    ''' <summary>
    ''' Keeps items whose feed URL and feed topic are equal when case is ignored. Unlike most of the
    ''' other filters here, it prunes even when nothing was zeroed.
    ''' </summary>
    Private Sub FilterByTweeterLabel(ByRef iItemID() As Integer, ByRef iItemIDCount As Integer)
        Dim iItemPtr As Integer
        Dim iFeedPtr As Integer

        For iItemPtr = 1 To iItemIDCount
            iFeedPtr = igFeedOfItem(iItemID(iItemPtr))
            If sgFeedURL(iFeedPtr).ToLower <> sgFeedTopic(iFeedPtr).ToLower Then iItemID(iItemPtr) = 0
        Next
        PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)

    End Sub

    ''' <summary>
    ''' Loads gender data first, and leaves the list untouched if the data is still not loaded or if
    ''' the gender text is not one of the six listed choices. Items whose feed gender code matches
    ''' none of the four cases are kept whatever the choice.
    ''' </summary>
    Private Sub FilterByGender(ByRef iItemID() As Integer, ByRef sGenderType As String, ByRef iItemIDCount As Integer)
        LoadGenderInformation(False, "", "", False)
        If bgFeedGenderLoaded = False Then Exit Sub

        Dim iItemPtr As Integer
        Dim bMale As Boolean = False
        Dim bFemale As Boolean = False
        Dim bNoGender As Boolean = False
        Dim bNonbinary As Boolean = False

        ' Each choice sets which feed gender codes survive; the combined choices allow several
        ' codes at once.
        Select Case sGenderType
            Case "Male"
                bMale = True
            Case "Nonbinary"
                bNonbinary = True
            Case "Female"
                bFemale = True
            Case "Male or Female"
                bMale = True
                bFemale = True
            Case "Male or Female or Nonbinary"
                bMale = True
                bFemale = True
                bNonbinary = True
            Case "None"
                bNoGender = True
            Case Else
                Exit Sub
        End Select

        For iItemPtr = 1 To iItemIDCount
            Select Case igFeedGender(igFeedOfItem(iItemID(iItemPtr)))
                Case MALE
                    If bMale = False Then iItemID(iItemPtr) = 0
                Case FEMALE
                    If bFemale = False Then iItemID(iItemPtr) = 0
                Case NONBINARY
                    If bNonbinary = False Then iItemID(iItemPtr) = 0
                Case NOGENDER
                    If bNoGender = False Then iItemID(iItemPtr) = 0
            End Select
        Next

        PruneZeroElementsOutOfArray(iItemID, iItemIDCount, False)

    End Sub

    ''' <summary>
    ''' Keeps items whose feed country text equals sCountry exactly, using a case-sensitive
    ''' comparison.
    ''' </summary>
    Private Sub ExcludeTweetersFromWrongCountry(ByRef sCountry As String, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer)
        Dim iItemPtr As Integer
        Dim iTweeterItems(igFeedCount + 1) As Integer
        Dim bChangeFlag As Boolean = False

        For iItemPtr = 1 To igLastFeedItemIDUsed
            iTweeterItems(igFeedOfItem(iItemPtr)) += 1 'Count the items for each Tweeter
        Next iItemPtr

        For iItemPtr = 1 To iMatchingItemIDCount
            If sgFeedCountry(igFeedOfItem(iMatchingItemID(iItemPtr))) <> sCountry Then
                iMatchingItemID(iItemPtr) = 0
                bChangeFlag = True
            End If
        Next iItemPtr
        If bChangeFlag = True Then PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount, False)
    End Sub
    ''' <summary>
    ''' Counts every stored item per feed, from 1 to igLastFeedItemIDUsed, so the threshold applies
    ''' to a tweeter's total items and not only to the matched ones.
    ''' </summary>
    Private Sub ExcludeTweetersWithTooFewTweets(iMinTweetsToInclude As Integer, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer)
        Dim iItemPtr As Integer
        Dim iTweeterItems(igFeedCount + 1) As Integer
        Dim bChangeFlag As Boolean = False

        For iItemPtr = 1 To igLastFeedItemIDUsed
            iTweeterItems(igFeedOfItem(iItemPtr)) += 1 'Count the items for each Tweeter
        Next iItemPtr

        'Now flag any item whose feed has fewer items than the minimum to include as a qualifying tweeter
        For iItemPtr = 1 To iMatchingItemIDCount
            ' The test is <, so with a minimum of 5, a feed with exactly 5 items is kept.
            If iTweeterItems(igFeedOfItem(iMatchingItemID(iItemPtr))) < iMinTweetsToInclude Then
                iMatchingItemID(iItemPtr) = 0
                bChangeFlag = True
            End If
        Next iItemPtr
        If bChangeFlag = True Then PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount, False)

    End Sub
    ''' <summary>
    ''' Passes the same values to RemoveItemsWithWrongCitations, with the arguments in a different
    ''' order.
    ''' </summary>
    Private Sub ExcludeTweetsWithWrongNumberOfRetweets(iMinCitations As Integer, iMaxCitations As Integer, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer)
        RemoveItemsWithWrongCitations(iMatchingItemID, iMatchingItemIDCount, iMinCitations, iMaxCitations)

    End Sub

    ''' <summary>
    ''' Counts items per feed over all stored items, as ExcludeTweetersWithTooFewTweets does, and
    ''' removes matches from feeds that have at least iMinTweetsToExclude items.
    ''' </summary>
    Private Sub ExcludeTweetersWithTooManyTweets(iMinTweetsToExclude As Integer, ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer)
        Dim iItemPtr As Integer
        Dim iTweeterItems(igFeedCount + 1) As Integer
        Dim bChangeFlag As Boolean = False

        For iItemPtr = 1 To igLastFeedItemIDUsed
            iTweeterItems(igFeedOfItem(iItemPtr)) += 1 'Count the items for each Tweeter
        Next iItemPtr

        'Now flag any item whose feed has more items than the minimum to exclude as a qualifying tweeter
        For iItemPtr = 1 To iMatchingItemIDCount
            ' The test is >=, so with a threshold of 5 a feed with exactly 5 items is removed.
            If iTweeterItems(igFeedOfItem(iMatchingItemID(iItemPtr))) >= iMinTweetsToExclude Then
                iMatchingItemID(iItemPtr) = 0
                bChangeFlag = True
            End If
        Next iItemPtr
        If bChangeFlag = True Then PruneZeroElementsOutOfArray(iMatchingItemID, iMatchingItemIDCount, False)
    End Sub

End Module
