Imports System.IO

Partial Public Class frmDataCollection
    Inherits System.Windows.Forms.Form

    ''' <summary>Label of the Twitter search button while a keep-searching run can be stopped with it.</summary>
    Private Const sgStopSearchingText As String = "Stop Searching Twitter"

    ''' <summary>
    ''' Fills the combo boxes with what their readers expect: language codes (the converters and the
    ''' language question test "ja", "zh", "es"...), two-letter place_country codes, and the two
    ''' access methods that cboAccessMethod_SelectedIndexChanged knows.
    ''' </summary>
    Private Sub frmDataCollection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cboLanguage.Items.Clear()
        cboLanguage.Items.AddRange(New Object() {"Any", "en", "es", "fr", "de", "it", "pt", "nl", "sv", "pl", "tr", "ru", "ar", "fa", "hi", "ur", "id", "ja", "zh", "ko", "th"})
        cboTwitterCountry.Items.Clear()
        cboTwitterCountry.Items.AddRange(New Object() {"Any", "GB", "US", "CA", "AU", "NZ", "IE", "IN", "ZA", "NG", "FR", "DE", "ES", "IT", "NL", "BR", "MX", "JP"})
        cboAccessMethod.Items.Clear()
        cboAccessMethod.Items.AddRange(New Object() {"Developer bearer token", "Academic bearer token"})
        cboAccessMethod_SelectedIndexChanged(sender, e)
        ' The boxes' default texts, set as the form was made, left only the last one's button on.
        EnableMainSearchButtons()
        twitter.bgTwitter2TimelineRemoveRetweets = chkRemoveRetweetsFromOtherUsers.Checked
        If sgYouTubeV3BrowserKey <> "" Then txtYouTubeV3ApiKey.Text = sgYouTubeV3BrowserKey
    End Sub

    ''' <summary>Shows a title ending "..." and the wait cursor while a long job runs.</summary>
    Public Sub LookBusy(Optional ByVal sTitleBarMessage As String = "Working")
        Me.Text = sTitleBarMessage & "..."
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
    End Sub

    ''' <summary>Restores frmForm's cursor and sets its title (the product name when ""), then shows sMsgBoxMessage if any.</summary>
    Public Sub LookReady(ByRef frmForm As Form, Optional ByVal sMsgBoxMessage As String = "", Optional ByVal sTitleBarText As String = "")
        frmForm.Text = If(sTitleBarText = "", Application.ProductName, sTitleBarText)
        frmForm.Cursor = Cursors.Default
        Application.DoEvents()
        If sMsgBoxMessage <> "" Then MsgBox(sMsgBoxMessage)
    End Sub

    Private Sub EnableMainSearchButtons()
        SetMainSearchButtons(True)
    End Sub

    Private Sub DisableMainSearchButtons()
        SetMainSearchButtons(False)
    End Sub

    Private Sub SetMainSearchButtons(ByVal bEnabled As Boolean)
        cmdMonitorTwitter.Enabled = bEnabled
        cmdDownloadTimelines.Enabled = bEnabled
        cmdYouTubeV3SearchesFromBox.Enabled = bEnabled
        cmdStartReddit.Enabled = bEnabled
    End Sub

    ''' <summary>Twitter API v2 recent search (type 1): the last week, once or again and again.</summary>
    Private Sub ConfigureInterfaceForRecentSearch()
        txtTwitter2Type.Text = "1"
        optKeepSearching.Enabled = True
        txtMinutesGapBetweenQueries.Visible = False
        lblQueryInfo.Text = "Recent search: tweets from the last 7 days."
    End Sub

    ''' <summary>Twitter API v2 full-archive search (type 2): asks for dates, runs once, optionally in steps of minutes.</summary>
    Private Sub ConfigureInterfaceForAcademicResearch()
        txtTwitter2Type.Text = "2"
        optSearchOnce.Checked = True
        optKeepSearching.Enabled = False
        txtMinutesGapBetweenQueries.Visible = True
        lblQueryInfo.Text = "Full-archive search: you will be asked for start and end dates. Minutes box: split the dates into steps of this many minutes (0 = no split)."
    End Sub

    ''' <summary>Twitter API v2 user timelines (type 3): the latest tweets of each user.</summary>
    Private Sub ConfigureInterfaceForTimelines()
        txtTwitter2Type.Text = "3"
        txtMinutesGapBetweenQueries.Visible = False
        lblQueryInfo.Text = "Timelines: up to 3,200 recent tweets from each user."
    End Sub

    ''' <summary>
    ''' Collects the timelines of the users in sUsernameFile into the project's
    ''' TwitterSearches_Tweets.txt (converted when the project opens), then closes the form.
    ''' </summary>
    Private Sub DownloadTimelines(ByRef sUsernameFile As String, ByRef sUserNames() As String, ByVal iNumberOfUsers As Integer, ByVal iQueryType As Integer)
        If iNumberOfUsers < 1 OrElse String.Join("", sUserNames).Trim = "" Then
            MsgBox("Please enter at least one Twitter username.")
            Exit Sub
        End If
        ' User timelines are an API v2 call whatever search type is set.
        If iQueryType = twitter.igTwitterV2ApiQueryTypeNone Then iQueryType = twitter.igTwitterV2ApiQueryTypeTimeline
        twitter.bgTwitter2TimelineRemoveRetweets = chkRemoveRetweetsFromOtherUsers.Checked
        LookBusy("Downloading tweets of " & iNumberOfUsers & " users")
        twitterMonitor.DownloadTimelinesUTF8(sUsernameFile, sgRSSDataFolder & sgActiveProject & "TwitterSearches_Tweets.txt", twitter.bgTwitter2TimelineRemoveRetweets, False, False, iQueryType, Me)
        LookReady(Me, "", Application.ProductName & s_CurrentProjectAndSubproject())
        Me.Close()
    End Sub

    Private Sub cmdDownloadTimelines_Click(sender As Object, e As EventArgs) Handles cmdDownloadTimelines.Click
        Dim sUsernameFile As String = sgRSSDataFolder & sgActiveProject & "UserNames.txt"
        Dim sUserNames() As String = txtUserNames.Text.Replace(vbCr, "").Split(New Char() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
        File.WriteAllLines(sUsernameFile, sUserNames)
        DownloadTimelines(sUsernameFile, sUserNames, sUserNames.Length, twitter.igTwitterV2ApiQueryTypeTimeline)
    End Sub

    ''' <summary>
    ''' Searches Twitter for the queries in the box (one a line), each with the language, country and
    ''' place chosen, or gets tweets by status ID when that box is ticked. While a keep-searching run
    ''' goes on, the button stops it.
    ''' </summary>
    Private Sub cmdMonitorTwitter_Click(sender As Object, e As EventArgs) Handles cmdMonitorTwitter.Click
        If cmdMonitorTwitter.Text = sgStopSearchingText Then
            twitterMonitor.bgTwitterKeepMonitoring = False
            cmdMonitorTwitter.Text = "Stopping..."
            Exit Sub
        End If
        If chkGetTweetsFromStatusIDs.Checked Then
            cmdCollectTweetsByStatusID_Click(sender, e)
            Exit Sub
        End If

        Dim sQueries As New List(Of String)
        For Each sQuery As String In txtTwitterQueries.Text.Replace(vbCr, "").Split(vbLf)
            If sQuery.Trim = "" OrElse sQuery.IndexOf("Queries go here") = 0 Then Continue For
            sQueries.Add(sQuery.Trim & s_TwitterQueryOptions())
        Next
        If sQueries.Count = 0 Then
            MsgBox("Please enter at least one query, one per line.")
            Exit Sub
        End If
        Dim sQueryFile As String = sgRSSDataFolder & sgActiveProject & "TwitterSearches.txt"
        File.WriteAllLines(sQueryFile, sQueries)
        RunTwitterSearches(sQueryFile, optSearchOnce.Checked)
    End Sub

    ''' <summary>The operators added to each query for the language, country and place chosen (" lang:en place_country:GB" etc.).</summary>
    Private Function s_TwitterQueryOptions() As String
        Dim sOptions As String = ""
        If cboLanguage.Text.Length = 2 Then sOptions &= " lang:" & cboLanguage.Text.ToLower
        If cboTwitterCountry.Text.Length = 2 Then sOptions &= " place_country:" & cboTwitterCountry.Text.ToUpper
        If txtLatitude.Text.Trim <> "" AndAlso txtLongitude.Text.Trim <> "" AndAlso Val(txtRadius.Text) > 0 Then sOptions &= " point_radius:[" & Val(txtLongitude.Text) & " " & Val(txtLatitude.Text) & " " & Val(txtRadius.Text) & "km]"
        Return sOptions
    End Function

    ''' <summary>Runs the searches of a chosen query file once.</summary>
    Private Sub cmdMonitorTwitterSearchList_Click(sender As Object, e As EventArgs) Handles cmdMonitorTwitterSearchList.Click
        ofdOpenFileDialog.Title = "Select text file with one Twitter query per line"
        If ofdOpenFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim sQueryFile As String = sgRSSDataFolder & sgActiveProject & "TwitterSearches.txt"
        File.Copy(ofdOpenFileDialog.FileName, sQueryFile, True)
        RunTwitterSearches(sQueryFile, True)
    End Sub

    ''' <summary>
    ''' Runs the searches in sQueryFile with the chosen access method into the project's
    ''' TwitterSearches_Tweets.txt (converted when the project opens), then closes the form. Full
    ''' archive searches first ask for the dates.
    ''' </summary>
    Private Sub RunTwitterSearches(ByVal sQueryFile As String, ByVal bSearchOnce As Boolean)
        Dim iQueryType As Integer
        Dim sSinceToQueryExtra As String = ""
        Dim bCancelled As Boolean
        Dim iStartDay, iEndDay, iStartMonth, iEndMonth, iStartYear, iEndYear As Integer
        Dim iStepMinutes As Integer = 0

        ' The Tweeters tab sets the type to timelines: a search takes the access method chosen.
        cboAccessMethod_SelectedIndexChanged(Me, EventArgs.Empty)
        Select Case txtTwitter2Type.Text
            Case "2" : iQueryType = twitter.igTwitterV2ApiQueryTypeAcademic
            Case "3" : iQueryType = twitter.igTwitterV2ApiQueryTypeTimeline
            Case Else : iQueryType = twitter.igTwitterV2ApiQueryTypeRecent
        End Select
        If iQueryType = twitter.igTwitterV2ApiQueryTypeAcademic Then
            RequestStartAndEndDates(iStartDay, iEndDay, iStartMonth, iEndMonth, iStartYear, iEndYear)
            iStepMinutes = CInt(Math.Max(0, Val(txtMinutesGapBetweenQueries.Text)))
            If iStepMinutes = 0 Then sSinceToQueryExtra = twitter.s_Twitter2StartAndEndDatesQueryParametersWithMinutes(0, 59, 0, 23, iStartDay, iEndDay, iStartMonth, iEndMonth, iStartYear, iEndYear)
        End If

        If Not bSearchOnce Then cmdMonitorTwitter.Text = sgStopSearchingText
        LookBusy("Searching Twitter")
        twitterMonitor.MonitorURLsUTF8(sQueryFile, sgRSSDataFolder & sgActiveProject & "TwitterSearches_Tweets.txt", bSearchOnce, False, False, iQueryType, sSinceToQueryExtra, bCancelled, iStartDay, iEndDay, iStartMonth, iEndMonth, iStartYear, iEndYear, iStepMinutes, Me)
        twitter.bgTwitterSilentMode = False
        cmdMonitorTwitter.Text = If(optSearchOnce.Checked, "Search Twitter Once", "Start Searching Twitter")
        LookReady(Me, "", Application.ProductName & s_CurrentProjectAndSubproject())
        If bCancelled Then Exit Sub
        Me.Close()
    End Sub

    Private Sub optSearchOnce_CheckedChanged(sender As Object, e As EventArgs) Handles optSearchOnce.CheckedChanged
        If optSearchOnce.Checked Then cmdMonitorTwitter.Text = "Search Twitter Once"
    End Sub

    Private Sub optKeepSearching_CheckedChanged(sender As Object, e As EventArgs) Handles optKeepSearching.CheckedChanged
        If optKeepSearching.Checked Then cmdMonitorTwitter.Text = "Start Searching Twitter"
    End Sub

    Private Sub txtTwitterQueries_TextChanged(sender As Object, e As EventArgs) Handles txtTwitterQueries.TextChanged
        If txtTwitterQueries.Text <> "" Then
            DisableMainSearchButtons()
            cmdMonitorTwitter.Enabled = True
        Else
            EnableMainSearchButtons()
        End If
    End Sub

    Private Sub txtUserNames_TextChanged(sender As Object, e As EventArgs) Handles txtUserNames.TextChanged
        If txtUserNames.Text <> "" Then
            DisableMainSearchButtons()
            cmdDownloadTimelines.Enabled = True
        Else
            EnableMainSearchButtons()
        End If
    End Sub

    Private Sub txtYouTubeQueries_TextChanged(sender As Object, e As EventArgs) Handles txtYouTubeQueries.TextChanged
        If txtYouTubeQueries.Text <> "" Then
            DisableMainSearchButtons()
            cmdYouTubeV3SearchesFromBox.Enabled = True
        Else
            EnableMainSearchButtons()
        End If
    End Sub

    ''' <summary>The language and country boxes take only their two-letter codes; anything else means any.</summary>
    Private Sub cboLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLanguage.SelectedIndexChanged
        tsslToolStripStatusLabel.Text = "Queries:" & s_TwitterQueryOptions()
    End Sub

    Private Sub cboTwitterCountry_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTwitterCountry.SelectedIndexChanged
        tsslToolStripStatusLabel.Text = "Queries:" & s_TwitterQueryOptions()
    End Sub

    Private Sub chkRemoveRetweetsFromOtherUsers_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveRetweetsFromOtherUsers.CheckedChanged
        twitter.bgTwitter2TimelineRemoveRetweets = chkRemoveRetweetsFromOtherUsers.Checked
    End Sub

    Private Sub tabQueries_Click(sender As Object, e As EventArgs) Handles tabQueries.Click
        cboAccessMethod_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub tabTimelines_Click(sender As Object, e As EventArgs) Handles tabTimelines.Click, tabTimelines.GotFocus
        ConfigureInterfaceForTimelines()
    End Sub

    Private Sub tabTwitterSearchAdvanced_Click(sender As Object, e As EventArgs) Handles tabTwitterSearchAdvanced.Click
        tsslToolStripStatusLabel.Text = "Queries:" & s_TwitterQueryOptions()
    End Sub

    Private Sub lklNoGeoResults_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklNoGeoResults.LinkClicked
        ActivateLinkLabelLink(lklNoGeoResults, "https://developer.twitter.com/en/docs/twitter-api/tweets/search/integrate/build-a-query")
    End Sub

    Private Sub llblCountryCodes_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblCountryCodes.LinkClicked
        ActivateLinkLabelLink(llblCountryCodes, "https://developers.google.com/public-data/docs/canonical/countries_csv")
    End Sub

    Private Sub llblYouTubeV3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblYouTubeV3.LinkClicked
        ActivateLinkLabelLink(llblYouTubeV3, "https://developers.google.com/youtube/v3/getting-started")
    End Sub

    Private Sub txtYouTubeV3ApiKey_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtYouTubeV3ApiKey.Validating
        sgYouTubeV3BrowserKey = txtYouTubeV3ApiKey.Text.Trim
    End Sub

    ''' <summary>
    ''' Collects YouTube comments for the box's lines (video IDs, channel IDs or search queries) into
    ''' the project's _Temp folder as YouTube.comments.txt, converted when the project opens. Searches
    ''' keep only videos from the earliest date set and, when chosen, those whose titles (and
    ''' descriptions) match. With "video list but no comments" the videos themselves become the
    ''' project's posts.
    ''' </summary>
    Private Sub cmdYouTubeV3SearchesFromBox_Click(sender As Object, e As EventArgs) Handles cmdYouTubeV3SearchesFromBox.Click
        Dim sTempFolder As String = sgRSSDataFolder & sgActiveProject & "_Temp"
        Dim sQueryFile As String = sTempFolder & "\YouTubeQueries.txt"
        Dim sVideoFile As String = sTempFolder & "\YouTubeVideos.txt"
        Dim sCommentFile As String = sTempFolder & "\YouTube.comments.txt"
        Dim iVideoIDCol As Integer = 2
        Dim iVideos As Integer

        If txtYouTubeV3ApiKey.Text.Trim = "" Then
            MsgBox("Please enter a YouTube Data API v3 key (see the link above the key box).")
            Exit Sub
        End If
        If txtYouTubeQueries.Text.Trim = "" Then
            MsgBox("Please enter at least one query, channel ID or video ID, one per line.")
            Exit Sub
        End If
        sgYouTubeV3BrowserKey = txtYouTubeV3ApiKey.Text.Trim
        Directory.CreateDirectory(sTempFolder)
        File.WriteAllLines(sQueryFile, txtYouTubeQueries.Text.Replace(vbCr, "").Split(New Char() {vbLf}, StringSplitOptions.RemoveEmptyEntries))
        cmdAbortResponsiveSleep.Visible = True
        LookBusy("Collecting from YouTube")

        If optVideoIDs.Checked Then
            ' GetCommentThreads takes a file with a heading row, as a video search saves.
            File.WriteAllText(sQueryFile, "VideoID" & vbCrLf & File.ReadAllText(sQueryFile))
            sVideoFile = sQueryFile
            iVideoIDCol = 0
        Else
            YouTubeV3.SearchForYouTubeVideosFile(sQueryFile, dgEarliestVideoDate, "date", chkYouTubeSaveJson.Checked, 500, False, optYouTubeChannelIDQueries.Checked, False, False, sVideoFile, iVideos, Me)
            If optYouTubeUseTitleMatchVideos.Checked OrElse optYouTubeUseTitleDescriptionMatchVideos.Checked Then
                Dim sTitleFile As String = sTempFolder & "\YouTubeVideosTitleMatch.txt"
                Dim sTitleAndDescriptionFile As String = sTempFolder & "\YouTubeVideosTitleDescriptionMatch.txt"
                YouTubeV3.SplitYouTubeVideoSearchResultsFileByMatchType(sVideoFile, 1, 6, 7, sTitleFile, sTitleAndDescriptionFile)
                sVideoFile = If(optYouTubeUseTitleMatchVideos.Checked, sTitleFile, sTitleAndDescriptionFile)
                iVideos = i_CountLinesInFile(sVideoFile, False) - 1
            End If
            If iVideos < 1 Then
                cmdAbortResponsiveSleep.Visible = False
                LookReady(Me, "No YouTube videos found for these queries.", "Data Collection")
                Exit Sub
            End If
        End If

        If chkYouTubeVideosOnly.Checked OrElse (optYouTubeChannelIDQueries.Checked AndAlso chkChannelVideosButNoComments.Checked) Then
            If optVideoIDs.Checked Then
                cmdAbortResponsiveSleep.Visible = False
                LookReady(Me, "A list of video IDs has no video details to save: please use queries or channel IDs.", "Data Collection")
                Exit Sub
            End If
            ' Search, VideoID, PublishedAt, ChannelId, ChannelTitle, Title, Description
            twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sTempFolder, s_GetFileNameOfFile(sVideoFile), "", "", "", 3, 0, 4, 5, 2, -1, 1, 6, -1, sgRSSDataFolder & sgActiveProject, False, False, False, False, 0, False, False, False, False, False, 0, 0, Date.MinValue, Date.MinValue, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(False, False), -1, -1, Me)
            File.AppendAllText(sgRSSDataFolder & sgActiveProject & "about.txt", "YouTube videos" & vbCrLf)
        Else
            YouTubeV3.GetCommentThreads(sVideoFile, iVideoIDCol, False, chkYouTubeSaveJson.Checked, 0, sCommentFile, Me)
            If chkMaxOneYouTubeCommentPerUser.Checked Then YouTubeV3.AllowOnlyOnePostFromEachUser(sTempFolder, "*.comments.txt", 8)
            If chkAnonymiseUsers.Checked Then
                Dim anAnonymiser As New Anonymiser
                anAnonymiser.AnonymiseUsernamesInFileCol_Folder(sTempFolder, "*.comments.txt", True, 7, 8, chkSaveOringinalComments.Checked, Me)
                If chkSaveAnonymisationIndexes.Checked Then anAnonymiser.SaveUsernameIndex(sTempFolder & "\AnonymisationIndex.txt")
            End If
        End If
        cmdAbortResponsiveSleep.Visible = False
        LookReady(Me, "", Application.ProductName & s_CurrentProjectAndSubproject())
        Me.Close()
    End Sub
End Class
