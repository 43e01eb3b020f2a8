' Builds tab-separated text reports over the loaded project's feeds and items: feeds whose posts
' repeat the same text, post counts per feed with gender and geometric mean citations, user and
' post totals per topic, and label frequencies that can be split by gender with 95% bounds. It
' reads shared global arrays such as igFeedOfItem, sgFeedTopic, igFeedGender, igFeedItemCitations
' and the feed index, which must already hold the active project, and its loops index them from 1.
' Strings are aggregated by inserting them into Trie structures, whose returned positions key
' parallel count arrays. Ordering and grouping are done by sorting index arrays and reading the
' data through them. Menu handlers collect file names, call the builders and open the results, and
' the label reports are reused from the reports folder when they already exist there.
Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form

    ' List feeds that have at least a minimum number of identical posts
    Public Sub ListFeedsWithIdenticalPosts(ByVal iMinConsecutive As Integer, ByVal bRemoveHashTags As Boolean, ByVal bRemoveAts As Boolean, ByRef sSaveFileName As String)
        ' For each feed, collects up to 10000 of its post texts, sorts them and reports the feed
        ' once if some text occurs at least iMinConsecutive times. Sorting puts identical texts
        ' next to each other, so "consecutive" means repeated anywhere in the feed, not in time
        ' order. Example with a minimum of 3 and texts a, b, a, a: sorted a, a, a, b gives run
        ' lengths 2 and then 3 at the third entry, so the feed is written and its scan stops.
        Dim iFeed, iEnd, iUserFeedStartEnd As Integer
        Dim iStartFeed, iPos, iItem As Integer
        Dim iRunLength As Integer
        Dim iUserFeedItemCount As Integer
        ' Slots 1 to 10000 are used and slot 0 stays empty. The scan reads the texts through this
        ' index array, so the index is what carries the sorted order.
        Dim iUserFeedItemIndxLabel(10000) As Integer
        Dim sUserFeedItemTitleDesc(10000) As String

        ' The first file gets one feed number per matching feed. The companion _names file gets
        ' the matching rows in the same order.
        Dim sw As New System.IO.StreamWriter(sSaveFileName)
        Dim sw2 As New System.IO.StreamWriter(s_ChopFileNameExtension(sSaveFileName) + "_names.txt")

        ' Called before the loop, which reads each feed's item IDs from the feed index arrays.
        LoadIndexOfFeedsOfAllItemsFromFile()
        For iFeed = 1 To igFeedCount
            ' Progress goes into the window title every 100 feeds. DoEvents lets the title repaint
            ' during the long loop.
            If iFeed Mod 100 = 0 Then
                Me.Text = (iFeed / igFeedCount * 100).ToString("0.0") + "% " + iFeed.ToString + " of " + igFeedCount.ToString
                System.Windows.Forms.Application.DoEvents()
            End If

            ' Feed item IDs are stored contiguously. Feed iFeed runs from the previous feed's end
            ' position plus one to its own end position, so end positions 40 and 55 give positions
            ' 41 to 55, which is 15 items.
            iStartFeed = igFeedIndexEndPosOfFeedItemIDs(iFeed - 1) + 1
            iEnd = igFeedIndexEndPosOfFeedItemIDs(iFeed)

            ' initialise count of items per user
            iUserFeedItemCount = 0

            ' if there are too few items in the time series to contain a string of consecutive identical items then get out of here
            iUserFeedStartEnd = iEnd - iStartFeed + 1
            ' A feed with fewer posts than the minimum cannot hold a run that long. With a minimum
            ' of 1 or less, nothing is skipped here.
            If iUserFeedStartEnd < iMinConsecutive Then Continue For

            ' if there are too many items per user to hold in memory then just stop listing items
            If iUserFeedStartEnd >= 10000 Then
                ' Only the first 10000 positions are read, which matches the array bounds, so
                ' repeats among later posts are not seen.
                iEnd = iStartFeed + 10000 - 1
            End If

            ' traverse feed index structure to sort index array of all item IDs by user
            For iPos = iStartFeed To iEnd
                ' get the item ID
                iItem = igFeedIndexItemList(iPos)

                ' The count is raised before the fetch, so texts fill slots from 1 upward and the
                ' count ends equal to the last slot used.
                iUserFeedItemCount += 1
                GetRSSItemFromIDFastForwardSequential(iItem, sUserFeedItemTitleDesc(iUserFeedItemCount), 100, 0, 0)

                ' exclude hashtags and ats from search
                RemoveHashtagsAndAtsAndDollars(sUserFeedItemTitleDesc(iUserFeedItemCount), bRemoveHashTags, bRemoveAts, True)

                ' save index of label array
                iUserFeedItemIndxLabel(iUserFeedItemCount) = iUserFeedItemCount
            Next iPos

            ' sort list of feed items by titles
            Sort.QuickSortStringsViaIndex(sUserFeedItemTitleDesc, iUserFeedItemIndxLabel, 1, iUserFeedItemCount)

            ' traverse list of feed items by title for consecutive identical items
            iRunLength = 1
            ' The scan starts at 2, so a feed with only one collected post is never written, even
            ' when the minimum is 1.
            For iPos = 2 To iUserFeedItemCount
                ' Neighbours are compared through the index, so adjacent entries here are in
                ' sorted order.
                If sUserFeedItemTitleDesc(iUserFeedItemIndxLabel(iPos)) = sUserFeedItemTitleDesc(iUserFeedItemIndxLabel(iPos - 1)) Then
                    iRunLength += 1
                Else
                    iRunLength = 1
                End If

                ' The check runs after every step, so the feed is written as soon as a run reaches
                ' the minimum, at most once per feed. The text written is the one whose run got
                ' there first.
                If iRunLength >= iMinConsecutive Then
                    sw.WriteLine(iFeed)
                    ' The name and the repeated text are written after the hashtag, at and dollar
                    ' removal, separated by a tab.
                    sw2.WriteLine(sgFeedName(iFeed) + vbTab + sUserFeedItemTitleDesc(iUserFeedItemIndxLabel(iPos)))
                    Exit For
                End If
            Next iPos
        Next iFeed

        sw.Close()
        sw2.Close()
    End Sub

    Private Sub mnuListFeedsWithIdenticalPosts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ListFeedsWithConsecutiveIdenticalPosts(False)
    End Sub
    Private Sub mnuSummariseTopicFeedsAndItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSummariseTopicFeedsAndItems.Click
        Dim sSaveFilename As String

        ' Both names are asked for with the same dialog, so the topic file name is copied out
        ' before the second prompt overwrites FileName. Cancelling either prompt returns before
        ' any work starts.
        sfdSaveFile.Filter = "Text (*.txt)|*.txt"
        sfdSaveFile.InitialDirectory = sgReportsFolder
        sfdSaveFile.Title = "Enter file name for saved topic info"
        sfdSaveFile.FileName = "Topic Stats.txt"
        If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        sSaveFilename = sfdSaveFile.FileName

        sfdSaveFile.Title = "Enter file name for saved feed info"
        sfdSaveFile.FileName = "User Stats.txt"
        If sfdSaveFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

        ' DoEvents lets the wait cursor appear before the long summary runs. The default cursor
        ' comes back after the report viewer is opened.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        ' The topic file is passed first and the feed file second, matching the parameter order.
        SummariseTopicFeedsAndItems(sSaveFilename, sfdSaveFile.FileName)
        ViewReports()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes a feed report sorted by post count and a topic report totalling users and posts per
    ''' topic. Post counts come from one pass over every item ID, charging each item to its feed
    ''' through igFeedOfItem.
    ''' </summary>
    Public Sub SummariseTopicFeedsAndItems(ByVal sSaveTopicsFilename As String, ByVal sSaveFeedsFilename As String)
        ' save file of items per feed
        Dim iItem, iFeed, iTopic, iPtr As Integer
        Dim iFeedItemsCount(), iTriePtrs(), iTriePtrsBackup() As Integer
        Dim iTopicFeedCount(), iTopicItemCount(), iFeedSort() As Integer
        Dim sTopics(), sGender, sAverageRetweets As String
        Dim iTopics As Integer
        Dim sw As IO.StreamWriter

        ' The arrays are sized igFeedCount+1 so that feed numbers index them directly. The topic
        ' arrays use the same size because there cannot be more distinct topics than feeds.
        ReDim iFeedItemsCount(igFeedCount + 1)
        ReDim sTopics(igFeedCount + 1)
        ReDim iTriePtrs(igFeedCount + 1)
        ReDim iTriePtrsBackup(igFeedCount + 1)
        ReDim iTopicFeedCount(igFeedCount + 1)
        ReDim iTopicItemCount(igFeedCount + 1)
        ' These defaults are set once, outside the loop. The gender column stays "u" when gender
        ' data is not loaded, and the retweet column stays empty when no item has citations.
        sGender = "u"
        sAverageRetweets = ""

        For iItem = 1 To igLastFeedItemIDUsed
            iFeedItemsCount(igFeedOfItem(iItem)) += 1
        Next iItem

        ' try to load gender data
        LoadGenderInformation(False, "", "", False)

        ' calculate average citations if they have not already been calculated
        CalculateGeomeanCitationsForUsersIfNecessary()

        ' Starts as the identity order, and the descending sort makes iFeedSort(1) the feed with
        ' most posts. Counts are later read both through iFeedSort and by plain feed number, so
        ' this relies on the sort reordering only the index.
        ReDim iFeedSort(igFeedCount + 1)
        For iFeed = 1 To igFeedCount
            iFeedSort(iFeed) = iFeed
        Next iFeed

        ' sort the feeds by the number of posts
        Sort.QuickSortNumbersDescendingViaIndex(iFeedItemsCount, iFeedSort, 1, igFeedCount)

        ' write out data for each feed
        sw = New IO.StreamWriter(sSaveFeedsFilename)
        sw.WriteLine("User" + vbTab + "UserName/URL" + vbTab + "Topic/Query/Channel" + vbTab + "Posts" + vbTab + "Gender" + vbTab + "AverageRetweetsOrVotes_GeometricMean")

        For iFeed = 1 To igFeedCount
            ' Gender and geometric mean are looked up for the feed at this sorted rank. The mean
            ' is filled only when igMaxCitations is above 0.
            If bgFeedGenderLoaded Then
                sGender = s_GenderCodeShort(igFeedGender(iFeedSort(iFeed)))
            End If
            If igMaxCitations > 0 Then
                sAverageRetweets = s_CalculateAverageRetweetsOfUser(iFeedSort(iFeed))
            End If

            sw.WriteLine(sgFeedName(iFeedSort(iFeed)) + vbTab + sgFeedURL(iFeedSort(iFeed)) + vbTab + s_GetTopicFromQuery(sgFeedTopic(iFeedSort(iFeed))) + vbTab + iFeedItemsCount(iFeedSort(iFeed)).ToString + vbTab + sGender + vbTab + sAverageRetweets)
        Next iFeed
        sw.Close()

        Application.DoEvents()

        ' if there are more than 1000 feeds then just store the first 1000
        If igFeedCount > 1000 Then
            ' The header plus the first 1000 feed rows, which are the feeds with most posts, are
            ' copied to a sibling file with a _top1000 suffix.
            ExtractFirstLinesOfFile(sSaveFeedsFilename, 1, 1001, s_ChopFileNameExtension(sSaveFeedsFilename) + "_top1000.txt", False, False)
        End If

        ' get a trie of topics
        For iFeed = 1 To igFeedCount
            ' Each raw topic string maps to one trie position, which keys the two count arrays,
            ' and each feed adds one user and its post count there. Grouping uses the raw string,
            ' so two queries that differ only after an '&' give separate rows that print the same
            ' topic text.
            iPtr = Trie.i_GetTriePositionForString(sgFeedTopic(iFeed), sTopics, iTriePtrs, iTriePtrsBackup, iTopics, False)
            iTopicFeedCount(iPtr) += 1
            iTopicItemCount(iPtr) += iFeedItemsCount(iFeed)
        Next iFeed

        sw = New IO.StreamWriter(sSaveTopicsFilename)
        sw.WriteLine("Topic/Query/Channel" + vbTab + "Users in Topic/Query/Channel" + vbTab + "Posts in Topic/Query/Channel")
        ' Rows are written in trie position order, from 1 to the number of topics the trie
        ' reported.
        For iTopic = 1 To iTopics
            sw.WriteLine(s_GetTopicFromQuery(sTopics(iTopic)) + vbTab + iTopicFeedCount(iTopic).ToString + vbTab + iTopicItemCount(iTopic).ToString)
        Next iTopic
        sw.Close()
    End Sub

    ''' <summary>
    ''' Formats the feed's precomputed geometric mean with one decimal. The caller runs
    ''' CalculateGeomeanCitationsForUsersIfNecessary before the loop that uses this.
    ''' </summary>
    Private Function s_CalculateAverageRetweetsOfUser(ByVal iFeed As Integer) As String
        Return fgFeedGeomeanCitations(iFeed).ToString("0.0")
    End Function
    ''' <summary>
    ''' Scans every item to average log(1+citations) for the feed, then maps the result back.
    ''' Example: citations 0 and 3 give (ln 1 + ln 4)/2 = 0.693, exp gives 2, and minus 1 gives
    ''' "1.0". Adding 1 keeps zero citations valid inside the log. A feed with no items returns 0,
    ''' which converts to the string "0".
    ''' </summary>
    Private Function s_CalculateAverageRetweetsOfUser_old(ByVal iFeed As Integer) As String
        Dim iItem, iCount As Integer
        Dim fAv As Double

        For iItem = 1 To igLastFeedItemIDUsed
            If igFeedOfItem(iItem) = iFeed Then
                fAv += Math.Log(1 + igFeedItemCitations(iItem))
                iCount += 1
            End If
        Next iItem

        If iCount = 0 Then
            Return 0
        Else
            Return (Math.Exp(fAv / iCount) - 1).ToString("0.0")
        End If
    End Function


    ''' <summary>
    ''' Keeps the text before the first '&amp;' and turns %20 into a space and %22 into an
    ''' apostrophe, so "climate%20change&amp;lang=en" becomes "climate change". An '&amp;' at
    ''' position 0 is not cut, because only a position above 0 triggers the Substring.
    ''' </summary>
    Private Function s_GetTopicFromQuery(ByVal sQuery As String) As String
        Dim iPos As Integer

        iPos = sQuery.IndexOf("&")
        If iPos > 0 Then sQuery = sQuery.Substring(0, iPos)
        If sQuery.IndexOf("%20") >= 0 Then sQuery = sQuery.Replace("%20", " ")
        If sQuery.IndexOf("%22") >= 0 Then sQuery = sQuery.Replace("%22", "'")

        Return sQuery
    End Function

    ''' <summary>
    ''' Only explains how printing works and prints nothing itself.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        MsgBox("Only the time series graphs can be printed." + vbCrLf + vbCrLf + _
               "To print the time series graphs, check the Show options box then click the print button that appears" + vbCrLf + vbCrLf + _
               "HINT: To produce a high quality version of the graph for a publication, print to PDF or an image format using a special printer driver on your computer")
    End Sub

    ''' <summary>
    ''' An existing labels+gender.txt is opened straight away, without asking. Otherwise the user
    ''' chooses between a gender report built from every item and a plain label count read from the
    ''' project index. The plain report is built only when labels.txt is missing. Both files are
    ''' reused as found, so removing a file is what makes it be built again.
    ''' </summary>
    Private Sub mnuListLabelsTopics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListLabelsTopics.Click
        Dim sLabels() As String
        Dim iLabelsLessPtr(), iLabelsMorePtr(), iLabelsFreq(), iLabelsCount, iPos, iMaleFreq(), iFemaleFreq() As Integer
        Dim fF, fPropwithGender As Double
        Dim fMaleGeomeanCitations(), fMaleGeomeanCitationsL95(), fMaleGeomeanCitationsU95() As Double
        Dim fFemaleGeomeanCitations(), fFemaleGeomeanCitationsL95(), fFemaleGeomeanCitationsU95() As Double
        Dim fAllGeomeanCitations(), fAllGeomeanCitationsL95(), fAllGeomeanCitationsU95() As Double
        Dim sw As IO.StreamWriter

        If IO.File.Exists(sgReportsFolder + "\labels+gender.txt") Then
            Shell("Notepad.exe """ + sgReportsFolder + "\labels+gender.txt""", AppWinStyle.NormalFocus)
        Else
            If MsgBox("Include gender information (slower)?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                If Not IO.File.Exists(sgReportsFolder + "\labels+gender.txt") Then
                    GetTrieOfLabelsInProjectAndFrequenciesAndGender(sLabels, iLabelsLessPtr, iLabelsMorePtr, iLabelsFreq, iLabelsCount, iMaleFreq, iFemaleFreq, fMaleGeomeanCitations, fMaleGeomeanCitationsL95, fMaleGeomeanCitationsU95, fFemaleGeomeanCitations, fFemaleGeomeanCitationsL95, fFemaleGeomeanCitationsU95, fAllGeomeanCitations, fAllGeomeanCitationsL95, fAllGeomeanCitationsU95)

                    ' save labels, tweet counts and proportions of users/tweeters with gender
                    sw = New IO.StreamWriter(sgReportsFolder + "\labels+gender.txt")
                    sw.WriteLine("Topic/Labels" + vbTab + "Tweets/blogs/articles/comments" + vbTab + "F" + vbTab + "M" + vbTab + "f proportion of gender" + vbTab + "Proportion with gender" _
                        + vbTab + "FemaleGeomeanCite" + vbTab + "FemaleGeomeanCiteL95" + vbTab + "FemaleGeomeanCiteU95" + vbTab + "MaleGeomeanCite" + vbTab + "MaleGeomeanCiteL95" + vbTab + "MaleGeomeanCiteU95" _
                        + vbTab + "AllGeomeanCite" + vbTab + "AllGeomeanCiteL95" + vbTab + "AllGeomeanCiteU95")
                    For iPos = 1 To iLabelsCount
                        If iLabelsFreq(iPos) > 0 Then
                            ' This is the share of the label's posts whose feed is male or female.
                            ' For example, 10 posts with 3 female and 1 male give 0.4000, and a
                            ' female share of 0.7500 in the column before it. A value of -1 marks
                            ' a ratio whose denominator is zero.
                            fPropwithGender = (iMaleFreq(iPos) + iFemaleFreq(iPos)) / iLabelsFreq(iPos)
                        Else
                            fPropwithGender = -1
                        End If
                        If (iMaleFreq(iPos) + iFemaleFreq(iPos)) > 0 Then
                            fF = iFemaleFreq(iPos) / (iFemaleFreq(iPos) + iMaleFreq(iPos))
                        Else
                            fF = -1
                        End If
                        ' Each row holds the counts and then the female, male and overall
                        ' geometric means, each followed by its lower and upper 95% bounds, all to
                        ' four decimals.
                        sw.WriteLine(sLabels(iPos) + vbTab + iLabelsFreq(iPos).ToString + vbTab + iFemaleFreq(iPos).ToString + vbTab + iMaleFreq(iPos).ToString _
                                     + vbTab + fF.ToString("0.0000") + vbTab + fPropwithGender.ToString("0.0000") _
                                     + vbTab + fFemaleGeomeanCitations(iPos).ToString("0.0000") + vbTab + fFemaleGeomeanCitationsL95(iPos).ToString("0.0000") + vbTab + fFemaleGeomeanCitationsU95(iPos).ToString("0.0000") _
                                     + vbTab + fMaleGeomeanCitations(iPos).ToString("0.0000") + vbTab + fMaleGeomeanCitationsL95(iPos).ToString("0.0000") + vbTab + fMaleGeomeanCitationsU95(iPos).ToString("0.0000") _
                                     + vbTab + fAllGeomeanCitations(iPos).ToString("0.0000") + vbTab + fAllGeomeanCitationsL95(iPos).ToString("0.0000") + vbTab + fAllGeomeanCitationsU95(iPos).ToString("0.0000"))
                    Next iPos
                    sw.Close()
                End If
                Shell("Notepad.exe """ + sgReportsFolder + "\labels+gender.txt""", AppWinStyle.NormalFocus)
            Else
                If Not IO.File.Exists(sgReportsFolder + "\labels.txt") Then
                    Dim iTriePtrs() As Integer = Nothing
                    Dim iTriePtrsBackup() As Integer = Nothing
                    Dim iLabelsFreq2() As Integer = Nothing
                    Dim iLabelsCount2 As Integer
                    Dim sLabels2() As String = Nothing

                    ' Counts here come from field 3 of each project index line, while the gender
                    ' report counts each item under its feed's topic, so the two reports can
                    ' differ.
                    GetTrieOfLabelsInProjectAndFrequencies(sLabels2, iTriePtrs, iTriePtrsBackup, iLabelsFreq2, iLabelsCount2)
                    sw = New IO.StreamWriter(sgReportsFolder + "\labels.txt")
                    sw.WriteLine("Topic/Labels" + vbTab + "Tweets/blogs/articles/comments")
                    For iPos = 1 To iLabelsCount2
                        sw.WriteLine(sLabels2(iPos) + vbTab + iLabelsFreq2(iPos).ToString)
                    Next iPos
                    sw.Close()
                End If
                Shell("Notepad.exe """ + sgReportsFolder + "\labels.txt""", AppWinStyle.NormalFocus)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the label trie from every item ID, with each item adding 1 to the count of its feed's
    ''' topic. For each item it records the label position and citation count, overall and
    ''' separately for male and female feeds. It then groups each list by label and computes a
    ''' geometric mean with 95% bounds per label through Stats.ConfidenceIntervalGeometric1, storing
    ''' the results at the label's trie position. Items from feeds with any other gender code count
    ''' only toward the overall arrays.
    ''' </summary>
    Public Sub GetTrieOfLabelsInProjectAndFrequenciesAndGender(ByRef sLabels() As String, ByRef iLabelsLessPtr() As Integer, ByRef iLabelsMorePtr() As Integer, ByRef iLabelsFreq() As Integer, ByRef iLabelsCount As Integer, _
                                                               ByRef iMaleFreq() As Integer, ByRef iFemaleFreq() As Integer, _
                                                               ByRef fMaleGeomeanCitations() As Double, ByRef fMaleGeomeanCitationsL95() As Double, ByRef fMaleGeomeanCitationsU95() As Double, _
                                                               ByRef fFemaleGeomeanCitations() As Double, ByRef fFemaleGeomeanCitationsL95() As Double, ByRef fFemaleGeomeanCitationsU95() As Double, _
                                                               ByRef fAllGeomeanCitations() As Double, ByRef fAllGeomeanCitationsL95() As Double, ByRef fAllGeomeanCitationsU95() As Double)
        ' gets a Trie of the labels in the project and their frequency of occurrence in one pass
        ' only used for labels as a post processor
        ' does not resort the Trie

        ' labels Trie variables
        Dim iItem, iPos, iFeed, iPtr As Integer
        Dim iLabelsMale(), iLabelsFemale(), iLabelsMalePtrsApply(), iLabelsFemalePtrsApply(), iLabelsAllCitesPtrs() As Integer
        Dim iMaleCount, iFemaleCount, iLabelsAllCites(), iAllCount As Integer
        Dim iClassCount As Integer
        Dim iGender As Integer
        Dim sGenderProjectName As String = ""
        Dim sGenderProjectPath As String = ""

        ' initialise the number of labels already in the list
        ' assume some maximum number for initial allocation of memory
        Dim iAllocSize As Integer = 1000
        ' All fifteen label arrays are indexed by trie position, so they must always grow
        ' together.
        ReDim sLabels(iAllocSize)
        ReDim iLabelsLessPtr(iAllocSize)
        ReDim iLabelsMorePtr(iAllocSize)
        ReDim iLabelsFreq(iAllocSize)
        ReDim iMaleFreq(iAllocSize)
        ReDim iFemaleFreq(iAllocSize)
        ReDim fMaleGeomeanCitations(iAllocSize)
        ReDim fMaleGeomeanCitationsL95(iAllocSize)
        ReDim fMaleGeomeanCitationsU95(iAllocSize)
        ReDim fFemaleGeomeanCitations(iAllocSize)
        ReDim fFemaleGeomeanCitationsL95(iAllocSize)
        ReDim fFemaleGeomeanCitationsU95(iAllocSize)
        ReDim fAllGeomeanCitations(iAllocSize)
        ReDim fAllGeomeanCitationsL95(iAllocSize)
        ReDim fAllGeomeanCitationsU95(iAllocSize)
        iLabelsCount = 0

        ' These per-item lists are filled from 1, with at most one entry per item, so
        ' igLastFeedItemIDUsed slots are enough.
        ReDim iLabelsMale(igLastFeedItemIDUsed)
        ReDim iLabelsFemale(igLastFeedItemIDUsed)
        ReDim iLabelsAllCites(igLastFeedItemIDUsed)
        ReDim iLabelsMalePtrsApply(igLastFeedItemIDUsed)
        ReDim iLabelsFemalePtrsApply(igLastFeedItemIDUsed)
        ReDim iLabelsAllCitesPtrs(igLastFeedItemIDUsed)
        iMaleCount = 0
        iFemaleCount = 0
        iAllCount = 0

        ' try to load gender data
        LoadGenderInformation(False, sGenderProjectName, sGenderProjectPath, False)

        ' for each item in the current project...
        For iItem = 1 To igLastFeedItemIDUsed
            ' Checked before every insert. Once the label count reaches the allocated size, every
            ' parallel array doubles and keeps its contents.
            If iLabelsCount = iAllocSize Then
                ' if list is full then enlarge the allocation
                iAllocSize *= 2
                ReDim Preserve sLabels(iAllocSize)
                ReDim Preserve iLabelsLessPtr(iAllocSize)
                ReDim Preserve iLabelsMorePtr(iAllocSize)
                ReDim Preserve iLabelsFreq(iAllocSize)
                ReDim Preserve iMaleFreq(iAllocSize)
                ReDim Preserve iFemaleFreq(iAllocSize)
                ReDim Preserve fMaleGeomeanCitations(iAllocSize)
                ReDim Preserve fMaleGeomeanCitationsL95(iAllocSize)
                ReDim Preserve fMaleGeomeanCitationsU95(iAllocSize)
                ReDim Preserve fFemaleGeomeanCitations(iAllocSize)
                ReDim Preserve fFemaleGeomeanCitationsL95(iAllocSize)
                ReDim Preserve fFemaleGeomeanCitationsU95(iAllocSize)
                ReDim Preserve fAllGeomeanCitations(iAllocSize)
                ReDim Preserve fAllGeomeanCitationsL95(iAllocSize)
                ReDim Preserve fAllGeomeanCitationsU95(iAllocSize)
            End If

            iFeed = igFeedOfItem(iItem)

            ' Add this label to the Trie and get its position in alphabetic order
            iPtr = Trie.i_GetTriePositionForStringAndRecordCount(sgFeedTopic(iFeed), 1, sLabels, iLabelsFreq, iLabelsLessPtr, iLabelsMorePtr, iLabelsCount)
            iAllCount += 1
            iLabelsAllCites(iAllCount) = igFeedItemCitations(iItem)
            iLabelsAllCitesPtrs(iAllCount) = iPtr

            ' record frequencies and citations by gender
            iGender = igFeedGender(iFeed)
            ' Only MALE and FEMALE feeds go into the gender lists, and iMaleFreq and iFemaleFreq
            ' count posts per label.
            If iGender = MALE Then
                iMaleFreq(iPtr) += 1
                iMaleCount += 1
                iLabelsMale(iMaleCount) = igFeedItemCitations(iItem)
                iLabelsMalePtrsApply(iMaleCount) = iPtr
            ElseIf iGender = FEMALE Then
                iFemaleFreq(iPtr) += 1
                iFemaleCount += 1
                iLabelsFemale(iFemaleCount) = igFeedItemCitations(iItem)
                iLabelsFemalePtrsApply(iFemaleCount) = iPtr
            End If
        Next iItem

        ' When there are no posts, the method returns here, and every geometric mean
        ' array stays at zero. A gender with no posts keeps its own arrays at zero.
        If iAllCount = 0 Then Exit Sub

        ' create arrays of index numbers for citations bu gender
        Dim iLabelsMaleIndex(iMaleCount) As Integer
        ' The index arrays start as the identity order. Sorting them by label position groups each
        ' label's citations together without moving the citation arrays.
        Dim iLabelsFemaleIndex(iFemaleCount) As Integer
        Dim iLabelsAllCitesIndx(iAllCount) As Integer
        ' A scratch buffer shared by all three passes for one label's citations. iAllCount slots
        ' hold any group, since no label has more posts than all the posts together.
        Dim iClassCites(iAllCount) As Integer

        For iPos = 1 To iMaleCount
            iLabelsMaleIndex(iPos) = iPos
        Next iPos

        For iPos = 1 To iFemaleCount
            iLabelsFemaleIndex(iPos) = iPos
        Next iPos

        For iPos = 1 To iAllCount
            iLabelsAllCitesIndx(iPos) = iPos
        Next iPos

        ' sort male, female and all citation indexes by label
        Sort.QuickSortNumbersViaIndex(iLabelsMalePtrsApply, iLabelsMaleIndex, 1, iMaleCount)
        Sort.QuickSortNumbersViaIndex(iLabelsFemalePtrsApply, iLabelsFemaleIndex, 1, iFemaleCount)
        Sort.QuickSortNumbersViaIndex(iLabelsAllCitesPtrs, iLabelsAllCitesIndx, 1, iAllCount)

        ' for each label, diddle the citation counts into a new array
        For iPos = 1 To iMaleCount
            ' When the label changes between neighbours, the previous group is closed: its
            ' citations go to ConfidenceIntervalGeometric1, and the results are stored at the
            ' previous label's position. The new group then starts with this post. Example: sorted
            ' positions 2, 2, 5 close a two-post group for label 2 at the third step, and label 5
            ' is handled after the loop. iClassCount starts at 0, so the first post takes the Else
            ' branch into slot 1.
            If iPos > 1 AndAlso iLabelsMalePtrsApply(iLabelsMaleIndex(iPos)) <> iLabelsMalePtrsApply(iLabelsMaleIndex(iPos - 1)) Then
                ' the label has changed so process the data for the previous label
                Stats.ConfidenceIntervalGeometric1(iClassCites, iClassCount, fMaleGeomeanCitations(iLabelsMalePtrsApply(iLabelsMaleIndex(iPos - 1))), fMaleGeomeanCitationsL95(iLabelsMalePtrsApply(iLabelsMaleIndex(iPos - 1))), fMaleGeomeanCitationsU95(iLabelsMalePtrsApply(iLabelsMaleIndex(iPos - 1))))

                ' set up the new class
                iClassCount = 1
                iClassCites(iClassCount) = iLabelsMale(iLabelsMaleIndex(iPos))
            Else
                ' the label is the same as before
                iClassCount += 1
                iClassCites(iClassCount) = iLabelsMale(iLabelsMaleIndex(iPos))
            End If
        Next iPos

        ' process the last label
        If iMaleCount > 0 Then Stats.ConfidenceIntervalGeometric1(iClassCites, iClassCount, fMaleGeomeanCitations(iLabelsMalePtrsApply(iLabelsMaleIndex(iMaleCount))), fMaleGeomeanCitationsL95(iLabelsMalePtrsApply(iLabelsMaleIndex(iMaleCount))), fMaleGeomeanCitationsU95(iLabelsMalePtrsApply(iLabelsMaleIndex(iMaleCount))))

        ' repeat the above for the female-tweeted label citations
        iClassCount = 0
        ' iClassCount is reset before this loop because the male pass leaves its last group size
        ' in it.
        For iPos = 1 To iFemaleCount
            If iPos > 1 AndAlso iLabelsFemalePtrsApply(iLabelsFemaleIndex(iPos)) <> iLabelsFemalePtrsApply(iLabelsFemaleIndex(iPos - 1)) Then
                Stats.ConfidenceIntervalGeometric1(iClassCites, iClassCount, fFemaleGeomeanCitations(iLabelsFemalePtrsApply(iLabelsFemaleIndex(iPos - 1))), fFemaleGeomeanCitationsL95(iLabelsFemalePtrsApply(iLabelsFemaleIndex(iPos - 1))), fFemaleGeomeanCitationsU95(iLabelsFemalePtrsApply(iLabelsFemaleIndex(iPos - 1))))
                iClassCount = 1
                iClassCites(iClassCount) = iLabelsFemale(iLabelsFemaleIndex(iPos))
            Else
                ' the label is the same as before
                iClassCount += 1
                iClassCites(iClassCount) = iLabelsFemale(iLabelsFemaleIndex(iPos))
            End If
        Next iPos

        ' process the last label
        If iFemaleCount > 0 Then Stats.ConfidenceIntervalGeometric1(iClassCites, iClassCount, fFemaleGeomeanCitations(iLabelsFemalePtrsApply(iLabelsFemaleIndex(iFemaleCount))), fFemaleGeomeanCitationsL95(iLabelsFemalePtrsApply(iLabelsFemaleIndex(iFemaleCount))), fFemaleGeomeanCitationsU95(iLabelsFemalePtrsApply(iLabelsFemaleIndex(iFemaleCount))))

        ' repeat the above for the all tweeted label citations
        iClassCount = 0
        ' The overall pass needs no count guard for its last group, because the early exit makes
        ' sure iAllCount is at least 1.
        For iPos = 1 To iAllCount
            If iPos > 1 AndAlso iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iPos)) <> iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iPos - 1)) Then
                Stats.ConfidenceIntervalGeometric1(iClassCites, iClassCount, fAllGeomeanCitations(iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iPos - 1))), fAllGeomeanCitationsL95(iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iPos - 1))), fAllGeomeanCitationsU95(iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iPos - 1))))
                iClassCount = 1
                iClassCites(iClassCount) = iLabelsAllCites(iLabelsAllCitesIndx(iPos))
            Else
                ' the label is the same as before
                iClassCount += 1
                iClassCites(iClassCount) = iLabelsAllCites(iLabelsAllCitesIndx(iPos))
            End If
        Next iPos

        ' process the last label
        Stats.ConfidenceIntervalGeometric1(iClassCites, iClassCount, fAllGeomeanCitations(iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iAllCount))), fAllGeomeanCitationsL95(iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iAllCount))), fAllGeomeanCitationsU95(iLabelsAllCitesPtrs(iLabelsAllCitesIndx(iAllCount))))
    End Sub

    ''' <summary>
    ''' Builds the label trie from the project's Rssindex.txt rather than from the in-memory items.
    ''' Each non-blank line is split on tabs, and field 3 is inserted with a count of 1.
    ''' </summary>
    Public Sub GetTrieOfLabelsInProjectAndFrequencies(ByRef sLabels() As String, ByRef iLabelsLessPtr() As Integer, ByRef iLabelsMorePtr() As Integer, ByRef iLabelsFreq() As Integer, ByRef iLabelsCount As Integer)
        ' gets a Trie of the labels in the project and their frequency of occurrence in one pass
        ' only used for labels as a post processor
        ' does not resort the Trie

        Dim slines() As String
        Dim sFeedLine As String
        Dim srIndex As IO.StreamReader = Nothing


        ' initialise the number of labels already in the list
        ' assume some maximum number for initial allocation of memory
        Dim iAllocSize As Integer = 1000
        ReDim sLabels(iAllocSize)
        ReDim iLabelsLessPtr(iAllocSize)
        ReDim iLabelsMorePtr(iAllocSize)
        ReDim iLabelsFreq(iAllocSize)
        iLabelsCount = 0

        Try
            ' If the index file cannot be opened, the expected path is shown and End then stops
            ' the whole application, not just this method.
            srIndex = New System.IO.StreamReader(sgRSSDataFolder + "\" + sgActiveProject + "\Rssindex.txt")
        Catch ex As Exception
            MsgBox("Trying to load project but the project has not been indexed. The following file is missing" + vbCrLf + sgRSSDataFolder + "\" + sgActiveProject + "\Rssindex.txt")
            End
        End Try

        sFeedLine = srIndex.ReadLine
        Do Until sFeedLine Is Nothing
            If sFeedLine <> "" Then
                slines = sFeedLine.Split(vbTab)

                ' initialise Trie structures if necessary
                If iLabelsCount = iAllocSize Then
                    ' if list is full then enlarge the allocation
                    iAllocSize *= 2
                    ReDim Preserve sLabels(iAllocSize)
                    ReDim Preserve iLabelsLessPtr(iAllocSize)
                    ReDim Preserve iLabelsMorePtr(iAllocSize)
                    ReDim Preserve iLabelsFreq(iAllocSize)
                End If

                ' A UBound above 2 means fields 0 to 3 exist. Shorter lines are skipped and not
                ' counted.
                If UBound(slines) > 2 Then
                    Trie.i_GetTriePositionForStringAndRecordCount(slines(3), 1, sLabels, iLabelsFreq, iLabelsLessPtr, iLabelsMorePtr, iLabelsCount)
                End If
            End If
            sFeedLine = srIndex.ReadLine
        Loop
        srIndex.Close()
    End Sub

    ''' <summary>
    ''' Counts feeds, not items, per country: each feed with a non-empty country adds 1 to that
    ''' country's trie entry. Feeds whose country is Nothing or an empty string are skipped. The
    ''' arrays start at 300 slots and double when full, as in the label builders.
    ''' </summary>
    Public Sub GetTrieOfCountriesInProjectAndFrequencies(ByRef sCountries() As String, ByRef iCountriesLessPtr() As Integer, ByRef iCountriesMorePtr() As Integer, ByRef iCountriesFreq() As Integer, ByRef iCountriesCount As Integer)
        ' gets a Trie of the countries in the project and their frequency of occurrence in one pass

        ' countries Trie variables
        Dim iFeed, iAllocSize As Integer

        ' initialise the number of countries already in the list
        ' assume some maximum number for initial allocation of memory
        iAllocSize = 300
        ReDim sCountries(iAllocSize)
        ReDim iCountriesLessPtr(iAllocSize)
        ReDim iCountriesMorePtr(iAllocSize)
        ReDim iCountriesFreq(iAllocSize)
        iCountriesCount = 0

        ' for each feed in the current project...
        For iFeed = 1 To igFeedCount
            If iCountriesCount = iAllocSize Then
                ' if list is full then enlarge the allocation
                iAllocSize *= 2
                ReDim Preserve sCountries(iAllocSize)
                ReDim Preserve iCountriesLessPtr(iAllocSize)
                ReDim Preserve iCountriesMorePtr(iAllocSize)
                ReDim Preserve iCountriesFreq(iAllocSize)
            End If

            ' Add each feed's country (if it has one) to the Trie and get its position in alphabetic order
            If Not sgFeedCountry(iFeed) Is Nothing AndAlso sgFeedCountry(iFeed) <> "" Then
                Trie.i_GetTriePositionForStringAndRecordCount(sgFeedCountry(iFeed), 1, sCountries, iCountriesFreq, iCountriesLessPtr, iCountriesMorePtr, iCountriesCount)
            End If
        Next iFeed
    End Sub
End Class
