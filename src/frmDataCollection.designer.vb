Partial Class frmDataCollection
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataCollection))
        Me.gpbAutoUpdate = New System.Windows.Forms.GroupBox()
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.tctlTwitterSearch = New System.Windows.Forms.TabControl()
        Me.tabQueries = New System.Windows.Forms.TabPage()
        Me.txtMinutesGapBetweenQueries = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboAccessMethod = New System.Windows.Forms.ComboBox()
        Me.lklStandardTwitterV2Access = New System.Windows.Forms.LinkLabel()
        Me.lklAcademicTwitterV2Access = New System.Windows.Forms.LinkLabel()
        Me.txtTwitter2Type = New System.Windows.Forms.TextBox()
        Me.chkGetTweetsFromStatusIDs = New System.Windows.Forms.CheckBox()
        Me.lblQueryInfo = New System.Windows.Forms.Label()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtTwitterQueries = New System.Windows.Forms.TextBox()
        Me.cmdMonitorTwitter = New System.Windows.Forms.Button()
        Me.tabTwitterSearchAdvanced = New System.Windows.Forms.TabPage()
        Me.cmdCollectTweetsByStatusID = New System.Windows.Forms.Button()
        Me.chkQueriesMustMatchTweets = New System.Windows.Forms.CheckBox()
        Me.lklNoGeoResults = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grpGeographic = New System.Windows.Forms.GroupBox()
        Me.llblCountryCodes = New System.Windows.Forms.LinkLabel()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.txtRadius = New System.Windows.Forms.TextBox()
        Me.txtLatitude = New System.Windows.Forms.TextBox()
        Me.txtLongitude = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.cboTwitterCountry = New System.Windows.Forms.ComboBox()
        Me.tabTimelines = New System.Windows.Forms.TabPage()
        Me.cmdDownloadTimelinesFromFile = New System.Windows.Forms.Button()
        Me.chkRemoveRetweetsFromOtherUsers = New System.Windows.Forms.CheckBox()
        Me.cmdDownloadTimelines = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtUserNames = New System.Windows.Forms.TextBox()
        Me.tabYouTube = New System.Windows.Forms.TabPage()
        Me.chkSaveOringinalComments = New System.Windows.Forms.CheckBox()
        Me.chkSaveAnonymisationIndexes = New System.Windows.Forms.CheckBox()
        Me.chkAnonymiseUsers = New System.Windows.Forms.CheckBox()
        Me.chkChannelVideosButNoComments = New System.Windows.Forms.CheckBox()
        Me.cmdAbortResponsiveSleep = New System.Windows.Forms.Button()
        Me.chkYouTubeSaveJson = New System.Windows.Forms.CheckBox()
        Me.cmdSetYouTubeVideosEarliestDate = New System.Windows.Forms.Button()
        Me.chkYouTubeVideosOnly = New System.Windows.Forms.CheckBox()
        Me.optVideoIDs = New System.Windows.Forms.RadioButton()
        Me.optYouTubeChannelIDQueries = New System.Windows.Forms.RadioButton()
        Me.chkMaxOneYouTubeCommentPerUser = New System.Windows.Forms.CheckBox()
        Me.llblYouTubeV3 = New System.Windows.Forms.LinkLabel()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtYouTubeV3ApiKey = New System.Windows.Forms.TextBox()
        Me.optYouTubeUseTitleDescriptionMatchVideos = New System.Windows.Forms.RadioButton()
        Me.optYouTubeUseTitleMatchVideos = New System.Windows.Forms.RadioButton()
        Me.optYouTubeUseAllYouTubeVideos = New System.Windows.Forms.RadioButton()
        Me.cmdYouTubeV3SearchesFromBox = New System.Windows.Forms.Button()
        Me.lblYouTubeInstructions = New System.Windows.Forms.Label()
        Me.txtYouTubeQueries = New System.Windows.Forms.TextBox()
        Me.tabReddit = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkAllowOnlyOneCommentPerRedditUser = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkGetTopLinkPosts = New System.Windows.Forms.CheckBox()
        Me.chkRedditGetNewPosts = New System.Windows.Forms.CheckBox()
        Me.chkRedditRecentComments = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtSubreddits = New System.Windows.Forms.TextBox()
        Me.cmdStartReddit = New System.Windows.Forms.Button()
        Me.tabTikTok = New System.Windows.Forms.TabPage()
        Me.optTikTokGetQueryResultVideos = New System.Windows.Forms.RadioButton()
        Me.chkTikTokJustVideoList = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtTikTokFromDate = New System.Windows.Forms.TextBox()
        Me.txtTikTokToDate = New System.Windows.Forms.TextBox()
        Me.optQueriesAreTikTokUsers = New System.Windows.Forms.RadioButton()
        Me.optTikTokGetVideoComments = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtTikTokClientSecretKey = New System.Windows.Forms.TextBox()
        Me.lklSignForTikTokResearch = New System.Windows.Forms.LinkLabel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTikTokClientKey = New System.Windows.Forms.TextBox()
        Me.cmdStartTikTok = New System.Windows.Forms.Button()
        Me.txtTikTokQueries = New System.Windows.Forms.TextBox()
        Me.lblOr = New System.Windows.Forms.Label()
        Me.optKeepSearching = New System.Windows.Forms.RadioButton()
        Me.optSearchOnce = New System.Windows.Forms.RadioButton()
        Me.cmdMonitorTwitterSearchList = New System.Windows.Forms.Button()
        Me.ofdOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.sfdSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fbdFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.sstStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsslToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gpbAutoUpdate.SuspendLayout()
        Me.tctlTwitterSearch.SuspendLayout()
        Me.tabQueries.SuspendLayout()
        Me.tabTwitterSearchAdvanced.SuspendLayout()
        Me.grpGeographic.SuspendLayout()
        Me.tabTimelines.SuspendLayout()
        Me.tabYouTube.SuspendLayout()
        Me.tabReddit.SuspendLayout()
        Me.tabTikTok.SuspendLayout()
        Me.sstStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbAutoUpdate
        '
        Me.gpbAutoUpdate.Controls.Add(Me.cmdQuit)
        Me.gpbAutoUpdate.Controls.Add(Me.tctlTwitterSearch)
        Me.gpbAutoUpdate.Controls.Add(Me.lblOr)
        Me.gpbAutoUpdate.Controls.Add(Me.optKeepSearching)
        Me.gpbAutoUpdate.Controls.Add(Me.optSearchOnce)
        Me.gpbAutoUpdate.Controls.Add(Me.cmdMonitorTwitterSearchList)
        Me.gpbAutoUpdate.Location = New System.Drawing.Point(54, 23)
        Me.gpbAutoUpdate.Margin = New System.Windows.Forms.Padding(6)
        Me.gpbAutoUpdate.Name = "gpbAutoUpdate"
        Me.gpbAutoUpdate.Padding = New System.Windows.Forms.Padding(6)
        Me.gpbAutoUpdate.Size = New System.Drawing.Size(592, 1130)
        Me.gpbAutoUpdate.TabIndex = 16
        Me.gpbAutoUpdate.TabStop = False
        '
        'cmdQuit
        '
        Me.cmdQuit.Location = New System.Drawing.Point(425, 980)
        Me.cmdQuit.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(147, 92)
        Me.cmdQuit.TabIndex = 37
        Me.cmdQuit.Text = "Quit"
        '
        'tctlTwitterSearch
        '
        Me.tctlTwitterSearch.Controls.Add(Me.tabQueries)
        Me.tctlTwitterSearch.Controls.Add(Me.tabTwitterSearchAdvanced)
        Me.tctlTwitterSearch.Controls.Add(Me.tabTimelines)
        Me.tctlTwitterSearch.Controls.Add(Me.tabYouTube)
        Me.tctlTwitterSearch.Controls.Add(Me.tabReddit)
        Me.tctlTwitterSearch.Controls.Add(Me.tabTikTok)
        Me.tctlTwitterSearch.Location = New System.Drawing.Point(32, 36)
        Me.tctlTwitterSearch.Margin = New System.Windows.Forms.Padding(6)
        Me.tctlTwitterSearch.Name = "tctlTwitterSearch"
        Me.tctlTwitterSearch.SelectedIndex = 0
        Me.tctlTwitterSearch.Size = New System.Drawing.Size(560, 852)
        Me.tctlTwitterSearch.TabIndex = 36
        '
        'tabQueries
        '
        Me.tabQueries.Controls.Add(Me.txtMinutesGapBetweenQueries)
        Me.tabQueries.Controls.Add(Me.Label1)
        Me.tabQueries.Controls.Add(Me.cboAccessMethod)
        Me.tabQueries.Controls.Add(Me.lklStandardTwitterV2Access)
        Me.tabQueries.Controls.Add(Me.lklAcademicTwitterV2Access)
        Me.tabQueries.Controls.Add(Me.txtTwitter2Type)
        Me.tabQueries.Controls.Add(Me.chkGetTweetsFromStatusIDs)
        Me.tabQueries.Controls.Add(Me.lblQueryInfo)
        Me.tabQueries.Controls.Add(Me.cboLanguage)
        Me.tabQueries.Controls.Add(Me.lblLanguage)
        Me.tabQueries.Controls.Add(Me.Label3)
        Me.tabQueries.Controls.Add(Me.txtTwitterQueries)
        Me.tabQueries.Controls.Add(Me.cmdMonitorTwitter)
        Me.tabQueries.Location = New System.Drawing.Point(8, 39)
        Me.tabQueries.Margin = New System.Windows.Forms.Padding(6)
        Me.tabQueries.Name = "tabQueries"
        Me.tabQueries.Padding = New System.Windows.Forms.Padding(6)
        Me.tabQueries.Size = New System.Drawing.Size(544, 805)
        Me.tabQueries.TabIndex = 0
        Me.tabQueries.Text = "Tweets"
        Me.tabQueries.UseVisualStyleBackColor = True
        '
        'txtMinutesGapBetweenQueries
        '
        Me.txtMinutesGapBetweenQueries.Location = New System.Drawing.Point(17, 647)
        Me.txtMinutesGapBetweenQueries.Name = "txtMinutesGapBetweenQueries"
        Me.txtMinutesGapBetweenQueries.Size = New System.Drawing.Size(106, 31)
        Me.txtMinutesGapBetweenQueries.TabIndex = 47
        Me.txtMinutesGapBetweenQueries.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtMinutesGapBetweenQueries, resources.GetString("txtMinutesGapBetweenQueries.ToolTip"))
        Me.txtMinutesGapBetweenQueries.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 417)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(170, 30)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Access method"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboAccessMethod
        '
        Me.cboAccessMethod.Location = New System.Drawing.Point(189, 417)
        Me.cboAccessMethod.Margin = New System.Windows.Forms.Padding(6)
        Me.cboAccessMethod.Name = "cboAccessMethod"
        Me.cboAccessMethod.Size = New System.Drawing.Size(335, 33)
        Me.cboAccessMethod.TabIndex = 45
        Me.cboAccessMethod.Text = "Developer bearer token"
        '
        'lklStandardTwitterV2Access
        '
        Me.lklStandardTwitterV2Access.AutoSize = True
        Me.lklStandardTwitterV2Access.Location = New System.Drawing.Point(110, 508)
        Me.lklStandardTwitterV2Access.Name = "lklStandardTwitterV2Access"
        Me.lklStandardTwitterV2Access.Size = New System.Drawing.Size(344, 25)
        Me.lklStandardTwitterV2Access.TabIndex = 44
        Me.lklStandardTwitterV2Access.TabStop = True
        Me.lklStandardTwitterV2Access.Text = "Get Twitter developer bearer token"
        '
        'lklAcademicTwitterV2Access
        '
        Me.lklAcademicTwitterV2Access.AutoSize = True
        Me.lklAcademicTwitterV2Access.Location = New System.Drawing.Point(130, 474)
        Me.lklAcademicTwitterV2Access.Name = "lklAcademicTwitterV2Access"
        Me.lklAcademicTwitterV2Access.Size = New System.Drawing.Size(312, 25)
        Me.lklAcademicTwitterV2Access.TabIndex = 43
        Me.lklAcademicTwitterV2Access.TabStop = True
        Me.lklAcademicTwitterV2Access.Text = "Get Academic API bearer token"
        '
        'txtTwitter2Type
        '
        Me.txtTwitter2Type.Location = New System.Drawing.Point(487, 647)
        Me.txtTwitter2Type.Name = "txtTwitter2Type"
        Me.txtTwitter2Type.Size = New System.Drawing.Size(36, 31)
        Me.txtTwitter2Type.TabIndex = 42
        Me.txtTwitter2Type.Text = "1"
        Me.ToolTip1.SetToolTip(Me.txtTwitter2Type, resources.GetString("txtTwitter2Type.ToolTip"))
        Me.txtTwitter2Type.Visible = False
        '
        'chkGetTweetsFromStatusIDs
        '
        Me.chkGetTweetsFromStatusIDs.AutoSize = True
        Me.chkGetTweetsFromStatusIDs.Location = New System.Drawing.Point(183, 647)
        Me.chkGetTweetsFromStatusIDs.Name = "chkGetTweetsFromStatusIDs"
        Me.chkGetTweetsFromStatusIDs.Size = New System.Drawing.Size(259, 29)
        Me.chkGetTweetsFromStatusIDs.TabIndex = 41
        Me.chkGetTweetsFromStatusIDs.Text = "Use file(s) of tweet IDs"
        Me.ToolTip1.SetToolTip(Me.chkGetTweetsFromStatusIDs, "Download all tweets with IDs in file instead")
        Me.chkGetTweetsFromStatusIDs.UseVisualStyleBackColor = True
        '
        'lblQueryInfo
        '
        Me.lblQueryInfo.AutoSize = True
        Me.lblQueryInfo.Location = New System.Drawing.Point(41, 316)
        Me.lblQueryInfo.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblQueryInfo.Name = "lblQueryInfo"
        Me.lblQueryInfo.Size = New System.Drawing.Size(0, 25)
        Me.lblQueryInfo.TabIndex = 39
        '
        'cboLanguage
        '
        Me.cboLanguage.Location = New System.Drawing.Point(189, 372)
        Me.cboLanguage.Margin = New System.Windows.Forms.Padding(6)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(302, 33)
        Me.cboLanguage.TabIndex = 38
        Me.cboLanguage.Text = "Any"
        Me.ToolTip1.SetToolTip(Me.cboLanguage, "zh for Chinese (all versions)")
        '
        'lblLanguage
        '
        Me.lblLanguage.Location = New System.Drawing.Point(49, 372)
        Me.lblLanguage.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(128, 31)
        Me.lblLanguage.TabIndex = 37
        Me.lblLanguage.Text = "Language"
        Me.lblLanguage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 31)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(511, 25)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Enter a list of queries, one per line, and click Search"
        '
        'txtTwitterQueries
        '
        Me.txtTwitterQueries.Location = New System.Drawing.Point(12, 62)
        Me.txtTwitterQueries.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTwitterQueries.Multiline = True
        Me.txtTwitterQueries.Name = "txtTwitterQueries"
        Me.txtTwitterQueries.Size = New System.Drawing.Size(522, 298)
        Me.txtTwitterQueries.TabIndex = 1
        Me.txtTwitterQueries.Text = resources.GetString("txtTwitterQueries.Text")
        '
        'cmdMonitorTwitter
        '
        Me.cmdMonitorTwitter.Location = New System.Drawing.Point(106, 552)
        Me.cmdMonitorTwitter.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdMonitorTwitter.Name = "cmdMonitorTwitter"
        Me.cmdMonitorTwitter.Size = New System.Drawing.Size(336, 75)
        Me.cmdMonitorTwitter.TabIndex = 0
        Me.cmdMonitorTwitter.Text = "Search Twitter Once"
        Me.cmdMonitorTwitter.UseVisualStyleBackColor = True
        '
        'tabTwitterSearchAdvanced
        '
        Me.tabTwitterSearchAdvanced.Controls.Add(Me.cmdCollectTweetsByStatusID)
        Me.tabTwitterSearchAdvanced.Controls.Add(Me.chkQueriesMustMatchTweets)
        Me.tabTwitterSearchAdvanced.Controls.Add(Me.lklNoGeoResults)
        Me.tabTwitterSearchAdvanced.Controls.Add(Me.Label5)
        Me.tabTwitterSearchAdvanced.Controls.Add(Me.Label2)
        Me.tabTwitterSearchAdvanced.Controls.Add(Me.grpGeographic)
        Me.tabTwitterSearchAdvanced.Location = New System.Drawing.Point(8, 39)
        Me.tabTwitterSearchAdvanced.Margin = New System.Windows.Forms.Padding(6)
        Me.tabTwitterSearchAdvanced.Name = "tabTwitterSearchAdvanced"
        Me.tabTwitterSearchAdvanced.Padding = New System.Windows.Forms.Padding(6)
        Me.tabTwitterSearchAdvanced.Size = New System.Drawing.Size(544, 805)
        Me.tabTwitterSearchAdvanced.TabIndex = 1
        Me.tabTwitterSearchAdvanced.Text = "Geo"
        Me.tabTwitterSearchAdvanced.UseVisualStyleBackColor = True
        '
        'cmdCollectTweetsByStatusID
        '
        Me.cmdCollectTweetsByStatusID.Location = New System.Drawing.Point(24, 617)
        Me.cmdCollectTweetsByStatusID.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdCollectTweetsByStatusID.Name = "cmdCollectTweetsByStatusID"
        Me.cmdCollectTweetsByStatusID.Size = New System.Drawing.Size(472, 54)
        Me.cmdCollectTweetsByStatusID.TabIndex = 42
        Me.cmdCollectTweetsByStatusID.Text = "Collect Tweets By Status ID"
        Me.cmdCollectTweetsByStatusID.UseVisualStyleBackColor = True
        '
        'chkQueriesMustMatchTweets
        '
        Me.chkQueriesMustMatchTweets.AutoSize = True
        Me.chkQueriesMustMatchTweets.Location = New System.Drawing.Point(24, 562)
        Me.chkQueriesMustMatchTweets.Margin = New System.Windows.Forms.Padding(6)
        Me.chkQueriesMustMatchTweets.Name = "chkQueriesMustMatchTweets"
        Me.chkQueriesMustMatchTweets.Size = New System.Drawing.Size(436, 54)
        Me.chkQueriesMustMatchTweets.TabIndex = 41
        Me.chkQueriesMustMatchTweets.Text = "Queries must match tweets" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[uncheck if OK to also matc" &
    "h usernames]"
        Me.chkQueriesMustMatchTweets.UseVisualStyleBackColor = True
        '
        'lklNoGeoResults
        '
        Me.lklNoGeoResults.AutoSize = True
        Me.lklNoGeoResults.Location = New System.Drawing.Point(60, 506)
        Me.lklNoGeoResults.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lklNoGeoResults.Name = "lklNoGeoResults"
        Me.lklNoGeoResults.Size = New System.Drawing.Size(284, 50)
        Me.lklNoGeoResults.TabIndex = 40
        Me.lklNoGeoResults.TabStop = True
        Me.lklNoGeoResults.Text = "Geographic results broken - " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "click for update"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(48, 387)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(433, 100)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "WARNING: ONLY ABOUT 1% OF TWEETS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "HAVE GEO INFORMATION SO IF YOU US" &
    "E" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "THIS OPTION THEN YOU ARE LIKELY TO" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "GET NO RESULTS AT ALL"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 317)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(449, 50)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Leave these blank unless you want to search" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in a specific language or loc" &
    "ation in the world."
        '
        'grpGeographic
        '
        Me.grpGeographic.Controls.Add(Me.llblCountryCodes)
        Me.grpGeographic.Controls.Add(Me.Label73)
        Me.grpGeographic.Controls.Add(Me.Label72)
        Me.grpGeographic.Controls.Add(Me.txtRadius)
        Me.grpGeographic.Controls.Add(Me.txtLatitude)
        Me.grpGeographic.Controls.Add(Me.txtLongitude)
        Me.grpGeographic.Controls.Add(Me.Label71)
        Me.grpGeographic.Controls.Add(Me.Label70)
        Me.grpGeographic.Controls.Add(Me.cboTwitterCountry)
        Me.grpGeographic.Location = New System.Drawing.Point(58, 12)
        Me.grpGeographic.Margin = New System.Windows.Forms.Padding(6)
        Me.grpGeographic.Name = "grpGeographic"
        Me.grpGeographic.Padding = New System.Windows.Forms.Padding(6)
        Me.grpGeographic.Size = New System.Drawing.Size(432, 300)
        Me.grpGeographic.TabIndex = 37
        Me.grpGeographic.TabStop = False
        Me.grpGeographic.Text = "Geographic"
        '
        'llblCountryCodes
        '
        Me.llblCountryCodes.AutoSize = True
        Me.llblCountryCodes.Location = New System.Drawing.Point(32, 244)
        Me.llblCountryCodes.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.llblCountryCodes.Name = "llblCountryCodes"
        Me.llblCountryCodes.Size = New System.Drawing.Size(336, 25)
        Me.llblCountryCodes.TabIndex = 40
        Me.llblCountryCodes.TabStop = True
        Me.llblCountryCodes.Text = "Online list of country geolocations"
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(300, 208)
        Me.Label73.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(80, 31)
        Me.Label73.TabIndex = 7
        Me.Label73.Text = "km"
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(32, 200)
        Me.Label72.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(96, 31)
        Me.Label72.TabIndex = 6
        Me.Label72.Text = "Radius"
        '
        'txtRadius
        '
        Me.txtRadius.Location = New System.Drawing.Point(144, 200)
        Me.txtRadius.Margin = New System.Windows.Forms.Padding(6)
        Me.txtRadius.Name = "txtRadius"
        Me.txtRadius.Size = New System.Drawing.Size(140, 31)
        Me.txtRadius.TabIndex = 5
        '
        'txtLatitude
        '
        Me.txtLatitude.Location = New System.Drawing.Point(144, 154)
        Me.txtLatitude.Margin = New System.Windows.Forms.Padding(6)
        Me.txtLatitude.Name = "txtLatitude"
        Me.txtLatitude.Size = New System.Drawing.Size(252, 31)
        Me.txtLatitude.TabIndex = 4
        '
        'txtLongitude
        '
        Me.txtLongitude.Location = New System.Drawing.Point(144, 108)
        Me.txtLongitude.Margin = New System.Windows.Forms.Padding(6)
        Me.txtLongitude.Name = "txtLongitude"
        Me.txtLongitude.Size = New System.Drawing.Size(252, 31)
        Me.txtLongitude.TabIndex = 3
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(32, 154)
        Me.Label71.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(112, 31)
        Me.Label71.TabIndex = 2
        Me.Label71.Text = "Latitude"
        '
        'Label70
        '
        Me.Label70.Location = New System.Drawing.Point(32, 108)
        Me.Label70.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(128, 31)
        Me.Label70.TabIndex = 1
        Me.Label70.Text = "Longitude"
        '
        'cboTwitterCountry
        '
        Me.cboTwitterCountry.Location = New System.Drawing.Point(32, 46)
        Me.cboTwitterCountry.Margin = New System.Windows.Forms.Padding(6)
        Me.cboTwitterCountry.Name = "cboTwitterCountry"
        Me.cboTwitterCountry.Size = New System.Drawing.Size(364, 33)
        Me.cboTwitterCountry.TabIndex = 0
        Me.cboTwitterCountry.Text = "Country"
        '
        'tabTimelines
        '
        Me.tabTimelines.Controls.Add(Me.cmdDownloadTimelinesFromFile)
        Me.tabTimelines.Controls.Add(Me.chkRemoveRetweetsFromOtherUsers)
        Me.tabTimelines.Controls.Add(Me.cmdDownloadTimelines)
        Me.tabTimelines.Controls.Add(Me.Label7)
        Me.tabTimelines.Controls.Add(Me.txtUserNames)
        Me.tabTimelines.Location = New System.Drawing.Point(8, 39)
        Me.tabTimelines.Margin = New System.Windows.Forms.Padding(6)
        Me.tabTimelines.Name = "tabTimelines"
        Me.tabTimelines.Padding = New System.Windows.Forms.Padding(6)
        Me.tabTimelines.Size = New System.Drawing.Size(544, 805)
        Me.tabTimelines.TabIndex = 2
        Me.tabTimelines.Text = "Tweeters"
        Me.tabTimelines.UseVisualStyleBackColor = True
        '
        'cmdDownloadTimelinesFromFile
        '
        Me.cmdDownloadTimelinesFromFile.Enabled = False
        Me.cmdDownloadTimelinesFromFile.Location = New System.Drawing.Point(46, 613)
        Me.cmdDownloadTimelinesFromFile.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdDownloadTimelinesFromFile.Name = "cmdDownloadTimelinesFromFile"
        Me.cmdDownloadTimelinesFromFile.Size = New System.Drawing.Size(430, 51)
        Me.cmdDownloadTimelinesFromFile.TabIndex = 7
        Me.cmdDownloadTimelinesFromFile.Text = "Download Users' Tweets from File"
        Me.ToolTip1.SetToolTip(Me.cmdDownloadTimelinesFromFile, "One user per line, no tabs or spaces allowed in any line, no headings")
        Me.cmdDownloadTimelinesFromFile.UseVisualStyleBackColor = True
        '
        'chkRemoveRetweetsFromOtherUsers
        '
        Me.chkRemoveRetweetsFromOtherUsers.AutoSize = True
        Me.chkRemoveRetweetsFromOtherUsers.Location = New System.Drawing.Point(90, 506)
        Me.chkRemoveRetweetsFromOtherUsers.Margin = New System.Windows.Forms.Padding(6)
        Me.chkRemoveRetweetsFromOtherUsers.Name = "chkRemoveRetweetsFromOtherUsers"
        Me.chkRemoveRetweetsFromOtherUsers.Size = New System.Drawing.Size(346, 29)
        Me.chkRemoveRetweetsFromOtherUsers.TabIndex = 6
        Me.chkRemoveRetweetsFromOtherUsers.Text = "Exclude retweets of other users"
        Me.chkRemoveRetweetsFromOtherUsers.UseVisualStyleBackColor = True
        '
        'cmdDownloadTimelines
        '
        Me.cmdDownloadTimelines.Location = New System.Drawing.Point(50, 550)
        Me.cmdDownloadTimelines.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdDownloadTimelines.Name = "cmdDownloadTimelines"
        Me.cmdDownloadTimelines.Size = New System.Drawing.Size(430, 51)
        Me.cmdDownloadTimelines.TabIndex = 5
        Me.cmdDownloadTimelines.Text = "Download Users' Tweets"
        Me.cmdDownloadTimelines.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(22, 6)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(493, 75)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Enter a list of Twitter usernames, one per line, and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "click Download Users" &
    "' Tweets" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(approx 3200 tweets per user max.)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUserNames
        '
        Me.txtUserNames.Location = New System.Drawing.Point(50, 87)
        Me.txtUserNames.Margin = New System.Windows.Forms.Padding(6)
        Me.txtUserNames.Multiline = True
        Me.txtUserNames.Name = "txtUserNames"
        Me.txtUserNames.Size = New System.Drawing.Size(426, 404)
        Me.txtUserNames.TabIndex = 3
        Me.txtUserNames.Text = "NO LONGER WORKING IN TWITTER/X"
        '
        'tabYouTube
        '
        Me.tabYouTube.Controls.Add(Me.chkSaveOringinalComments)
        Me.tabYouTube.Controls.Add(Me.chkSaveAnonymisationIndexes)
        Me.tabYouTube.Controls.Add(Me.chkAnonymiseUsers)
        Me.tabYouTube.Controls.Add(Me.chkChannelVideosButNoComments)
        Me.tabYouTube.Controls.Add(Me.cmdAbortResponsiveSleep)
        Me.tabYouTube.Controls.Add(Me.chkYouTubeSaveJson)
        Me.tabYouTube.Controls.Add(Me.cmdSetYouTubeVideosEarliestDate)
        Me.tabYouTube.Controls.Add(Me.chkYouTubeVideosOnly)
        Me.tabYouTube.Controls.Add(Me.optVideoIDs)
        Me.tabYouTube.Controls.Add(Me.optYouTubeChannelIDQueries)
        Me.tabYouTube.Controls.Add(Me.chkMaxOneYouTubeCommentPerUser)
        Me.tabYouTube.Controls.Add(Me.llblYouTubeV3)
        Me.tabYouTube.Controls.Add(Me.Label46)
        Me.tabYouTube.Controls.Add(Me.txtYouTubeV3ApiKey)
        Me.tabYouTube.Controls.Add(Me.optYouTubeUseTitleDescriptionMatchVideos)
        Me.tabYouTube.Controls.Add(Me.optYouTubeUseTitleMatchVideos)
        Me.tabYouTube.Controls.Add(Me.optYouTubeUseAllYouTubeVideos)
        Me.tabYouTube.Controls.Add(Me.cmdYouTubeV3SearchesFromBox)
        Me.tabYouTube.Controls.Add(Me.lblYouTubeInstructions)
        Me.tabYouTube.Controls.Add(Me.txtYouTubeQueries)
        Me.tabYouTube.Location = New System.Drawing.Point(8, 39)
        Me.tabYouTube.Margin = New System.Windows.Forms.Padding(6)
        Me.tabYouTube.Name = "tabYouTube"
        Me.tabYouTube.Padding = New System.Windows.Forms.Padding(6)
        Me.tabYouTube.Size = New System.Drawing.Size(544, 805)
        Me.tabYouTube.TabIndex = 3
        Me.tabYouTube.Text = "YouTube"
        Me.tabYouTube.UseVisualStyleBackColor = True
        '
        'chkSaveOringinalComments
        '
        Me.chkSaveOringinalComments.AutoSize = True
        Me.chkSaveOringinalComments.Location = New System.Drawing.Point(38, 732)
        Me.chkSaveOringinalComments.Name = "chkSaveOringinalComments"
        Me.chkSaveOringinalComments.Size = New System.Drawing.Size(514, 29)
        Me.chkSaveOringinalComments.TabIndex = 50
        Me.chkSaveOringinalComments.Text = "Save non-anonymised copy of original comments"
        Me.ToolTip1.SetToolTip(Me.chkSaveOringinalComments, "If this is checked, a record will be kept in a separate file of the usernames an" &
        "d IDs anonymised and their anonymous replacements.")
        Me.chkSaveOringinalComments.UseVisualStyleBackColor = True
        '
        'chkSaveAnonymisationIndexes
        '
        Me.chkSaveAnonymisationIndexes.AutoSize = True
        Me.chkSaveAnonymisationIndexes.Location = New System.Drawing.Point(39, 767)
        Me.chkSaveAnonymisationIndexes.Name = "chkSaveAnonymisationIndexes"
        Me.chkSaveAnonymisationIndexes.Size = New System.Drawing.Size(319, 29)
        Me.chkSaveAnonymisationIndexes.TabIndex = 49
        Me.chkSaveAnonymisationIndexes.Text = "Save anonymisation indexes"
        Me.ToolTip1.SetToolTip(Me.chkSaveAnonymisationIndexes, "If this is checked, a record will be kept in a separate file of the usernames an" &
        "d IDs anonymised and their anonymous replacements.")
        Me.chkSaveAnonymisationIndexes.UseVisualStyleBackColor = True
        '
        'chkAnonymiseUsers
        '
        Me.chkAnonymiseUsers.AutoSize = True
        Me.chkAnonymiseUsers.Location = New System.Drawing.Point(22, 697)
        Me.chkAnonymiseUsers.Name = "chkAnonymiseUsers"
        Me.chkAnonymiseUsers.Size = New System.Drawing.Size(374, 29)
        Me.chkAnonymiseUsers.TabIndex = 48
        Me.chkAnonymiseUsers.Text = "Anonymise commenter usernames"
        Me.ToolTip1.SetToolTip(Me.chkAnonymiseUsers, resources.GetString("chkAnonymiseUsers.ToolTip"))
        Me.chkAnonymiseUsers.UseVisualStyleBackColor = True
        '
        'chkChannelVideosButNoComments
        '
        Me.chkChannelVideosButNoComments.AutoSize = True
        Me.chkChannelVideosButNoComments.Location = New System.Drawing.Point(435, 441)
        Me.chkChannelVideosButNoComments.Name = "chkChannelVideosButNoComments"
        Me.chkChannelVideosButNoComments.Size = New System.Drawing.Size(92, 29)
        Me.chkChannelVideosButNoComments.TabIndex = 47
        Me.chkChannelVideosButNoComments.Text = "No C"
        Me.ToolTip1.SetToolTip(Me.chkChannelVideosButNoComments, "Download channel video list in Json but no comments")
        Me.chkChannelVideosButNoComments.UseVisualStyleBackColor = True
        '
        'cmdAbortResponsiveSleep
        '
        Me.cmdAbortResponsiveSleep.Location = New System.Drawing.Point(498, 656)
        Me.cmdAbortResponsiveSleep.Name = "cmdAbortResponsiveSleep"
        Me.cmdAbortResponsiveSleep.Size = New System.Drawing.Size(34, 31)
        Me.cmdAbortResponsiveSleep.TabIndex = 46
        Me.cmdAbortResponsiveSleep.Text = "w"
        Me.ToolTip1.SetToolTip(Me.cmdAbortResponsiveSleep, "Wake up now from sleep")
        Me.cmdAbortResponsiveSleep.UseVisualStyleBackColor = True
        Me.cmdAbortResponsiveSleep.Visible = False
        '
        'chkYouTubeSaveJson
        '
        Me.chkYouTubeSaveJson.AutoSize = True
        Me.chkYouTubeSaveJson.Location = New System.Drawing.Point(396, 397)
        Me.chkYouTubeSaveJson.Name = "chkYouTubeSaveJson"
        Me.chkYouTubeSaveJson.Size = New System.Drawing.Size(145, 29)
        Me.chkYouTubeSaveJson.TabIndex = 45
        Me.chkYouTubeSaveJson.Text = "Save Json"
        Me.chkYouTubeSaveJson.UseVisualStyleBackColor = True
        '
        'cmdSetYouTubeVideosEarliestDate
        '
        Me.cmdSetYouTubeVideosEarliestDate.Location = New System.Drawing.Point(439, 523)
        Me.cmdSetYouTubeVideosEarliestDate.Name = "cmdSetYouTubeVideosEarliestDate"
        Me.cmdSetYouTubeVideosEarliestDate.Size = New System.Drawing.Size(93, 89)
        Me.cmdSetYouTubeVideosEarliestDate.TabIndex = 44
        Me.cmdSetYouTubeVideosEarliestDate.Text = "Earliest Date"
        Me.cmdSetYouTubeVideosEarliestDate.UseVisualStyleBackColor = True
        '
        'chkYouTubeVideosOnly
        '
        Me.chkYouTubeVideosOnly.AutoSize = True
        Me.chkYouTubeVideosOnly.Location = New System.Drawing.Point(56, 658)
        Me.chkYouTubeVideosOnly.Margin = New System.Windows.Forms.Padding(6)
        Me.chkYouTubeVideosOnly.Name = "chkYouTubeVideosOnly"
        Me.chkYouTubeVideosOnly.Size = New System.Drawing.Size(339, 29)
        Me.chkYouTubeVideosOnly.TabIndex = 43
        Me.chkYouTubeVideosOnly.Text = "Get video list but no comments"
        Me.chkYouTubeVideosOnly.UseVisualStyleBackColor = True
        '
        'optVideoIDs
        '
        Me.optVideoIDs.AutoSize = True
        Me.optVideoIDs.Checked = True
        Me.optVideoIDs.Location = New System.Drawing.Point(36, 567)
        Me.optVideoIDs.Margin = New System.Windows.Forms.Padding(6)
        Me.optVideoIDs.Name = "optVideoIDs"
        Me.optVideoIDs.Size = New System.Drawing.Size(300, 29)
        Me.optVideoIDs.TabIndex = 42
        Me.optVideoIDs.TabStop = True
        Me.optVideoIDs.Text = "Video IDs (queries are IDs)"
        Me.ToolTip1.SetToolTip(Me.optVideoIDs, "All queries are the IDs of YouTube videos" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[optional]If each line contai" &
        "ns" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ID - tab- text" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then the text will be used as the label fo" &
        "r the video." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This can be used as a filter in Monzdeh searches")
        Me.optVideoIDs.UseVisualStyleBackColor = True
        '
        'optYouTubeChannelIDQueries
        '
        Me.optYouTubeChannelIDQueries.AutoSize = True
        Me.optYouTubeChannelIDQueries.Location = New System.Drawing.Point(36, 523)
        Me.optYouTubeChannelIDQueries.Margin = New System.Windows.Forms.Padding(6)
        Me.optYouTubeChannelIDQueries.Name = "optYouTubeChannelIDQueries"
        Me.optYouTubeChannelIDQueries.Size = New System.Drawing.Size(370, 29)
        Me.optYouTubeChannelIDQueries.TabIndex = 41
        Me.optYouTubeChannelIDQueries.Text = "Videos from YouTube channel IDs"
        Me.ToolTip1.SetToolTip(Me.optYouTubeChannelIDQueries, resources.GetString("optYouTubeChannelIDQueries.ToolTip"))
        Me.optYouTubeChannelIDQueries.UseVisualStyleBackColor = True
        '
        'chkMaxOneYouTubeCommentPerUser
        '
        Me.chkMaxOneYouTubeCommentPerUser.AutoSize = True
        Me.chkMaxOneYouTubeCommentPerUser.Checked = True
        Me.chkMaxOneYouTubeCommentPerUser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMaxOneYouTubeCommentPerUser.Location = New System.Drawing.Point(56, 613)
        Me.chkMaxOneYouTubeCommentPerUser.Margin = New System.Windows.Forms.Padding(6)
        Me.chkMaxOneYouTubeCommentPerUser.Name = "chkMaxOneYouTubeCommentPerUser"
        Me.chkMaxOneYouTubeCommentPerUser.Size = New System.Drawing.Size(361, 29)
        Me.chkMaxOneYouTubeCommentPerUser.TabIndex = 40
        Me.chkMaxOneYouTubeCommentPerUser.Text = "Allow only one comment per user"
        Me.chkMaxOneYouTubeCommentPerUser.UseVisualStyleBackColor = True
        '
        'llblYouTubeV3
        '
        Me.llblYouTubeV3.AutoSize = True
        Me.llblYouTubeV3.Location = New System.Drawing.Point(210, 360)
        Me.llblYouTubeV3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.llblYouTubeV3.Name = "llblYouTubeV3"
        Me.llblYouTubeV3.Size = New System.Drawing.Size(299, 25)
        Me.llblYouTubeV3.TabIndex = 39
        Me.llblYouTubeV3.TabStop = True
        Me.llblYouTubeV3.Text = "Get YouTube Data API v3 key"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(300, 321)
        Me.Label46.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(211, 25)
        Me.Label46.TabIndex = 38
        Me.Label46.Text = "YouTube API v3 Key"
        '
        'txdIywLhovW7FdjGqg
        '
        Me.txtYouTubeV3ApiKey.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtYouTubeV3ApiKey.Location = New System.Drawing.Point(36, 315)
        Me.txtYouTubeV3ApiKey.Margin = New System.Windows.Forms.Padding(6)
        Me.txtYouTubeV3ApiKey.Name = "txdIywLhovW7FdjGqg"
        Me.txtYouTubeV3ApiKey.Size = New System.Drawing.Size(248, 31)
        Me.txtYouTubeV3ApiKey.TabIndex = 37
        '
        'optYouTubeUseTitleDescriptionMatchVideos
        '
        Me.optYouTubeUseTitleDescriptionMatchVideos.AutoSize = True
        Me.optYouTubeUseTitleDescriptionMatchVideos.Location = New System.Drawing.Point(36, 479)
        Me.optYouTubeUseTitleDescriptionMatchVideos.Margin = New System.Windows.Forms.Padding(6)
        Me.optYouTubeUseTitleDescriptionMatchVideos.Name = "optYouTubeUseTitleDescriptionMatchVideos"
        Me.optYouTubeUseTitleDescriptionMatchVideos.Size = New System.Drawing.Size(496, 29)
        Me.optYouTubeUseTitleDescriptionMatchVideos.TabIndex = 9
        Me.optYouTubeUseTitleDescriptionMatchVideos.Text = "Videos with titles/descriptions matching queries"
        Me.optYouTubeUseTitleDescriptionMatchVideos.UseVisualStyleBackColor = True
        '
        'optYouTubeUseTitleMatchVideos
        '
        Me.optYouTubeUseTitleMatchVideos.AutoSize = True
        Me.optYouTubeUseTitleMatchVideos.Location = New System.Drawing.Point(36, 435)
        Me.optYouTubeUseTitleMatchVideos.Margin = New System.Windows.Forms.Padding(6)
        Me.optYouTubeUseTitleMatchVideos.Name = "optYouTubeUseTitleMatchVideos"
        Me.optYouTubeUseTitleMatchVideos.Size = New System.Drawing.Size(374, 29)
        Me.optYouTubeUseTitleMatchVideos.TabIndex = 8
        Me.optYouTubeUseTitleMatchVideos.Text = "Videos with titles matching queries"
        Me.optYouTubeUseTitleMatchVideos.UseVisualStyleBackColor = True
        '
        'optYouTubeUseAllYouTubeVideos
        '
        Me.optYouTubeUseAllYouTubeVideos.AutoSize = True
        Me.optYouTubeUseAllYouTubeVideos.Location = New System.Drawing.Point(36, 390)
        Me.optYouTubeUseAllYouTubeVideos.Margin = New System.Windows.Forms.Padding(6)
        Me.optYouTubeUseAllYouTubeVideos.Name = "optYouTubeUseAllYouTubeVideos"
        Me.optYouTubeUseAllYouTubeVideos.Size = New System.Drawing.Size(306, 29)
        Me.optYouTubeUseAllYouTubeVideos.TabIndex = 7
        Me.optYouTubeUseAllYouTubeVideos.Text = "All videos matching queries"
        Me.optYouTubeUseAllYouTubeVideos.UseVisualStyleBackColor = True
        '
        'cmdYouTubeV3SearchesFromBox
        '
        Me.cmdYouTubeV3SearchesFromBox.Location = New System.Drawing.Point(56, 233)
        Me.cmdYouTubeV3SearchesFromBox.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdYouTubeV3SearchesFromBox.Name = "cmdYouTubeV3SearchesFromBox"
        Me.cmdYouTubeV3SearchesFromBox.Size = New System.Drawing.Size(430, 71)
        Me.cmdYouTubeV3SearchesFromBox.TabIndex = 6
        Me.cmdYouTubeV3SearchesFromBox.Text = "Get Comments on YouTube Videos"
        Me.cmdYouTubeV3SearchesFromBox.UseVisualStyleBackColor = True
        '
        'lblYouTubeInstructions
        '
        Me.lblYouTubeInstructions.AutoSize = True
        Me.lblYouTubeInstructions.Location = New System.Drawing.Point(12, 6)
        Me.lblYouTubeInstructions.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblYouTubeInstructions.Name = "lblYouTubeInstructions"
        Me.lblYouTubeInstructions.Size = New System.Drawing.Size(510, 25)
        Me.lblYouTubeInstructions.TabIndex = 5
        Me.lblYouTubeInstructions.Text = "List of YouTube queries or channel IDs, one per line"
        Me.lblYouTubeInstructions.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtYouTubeQueries
        '
        Me.txtYouTubeQueries.Location = New System.Drawing.Point(22, 37)
        Me.txtYouTubeQueries.Margin = New System.Windows.Forms.Padding(6)
        Me.txtYouTubeQueries.Multiline = True
        Me.txtYouTubeQueries.Name = "txtYouTubeQueries"
        Me.txtYouTubeQueries.Size = New System.Drawing.Size(494, 184)
        Me.txtYouTubeQueries.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtYouTubeQueries, "Enter the word 'File' only to open file of queries/IDs instead")
        '
        'tabReddit
        '
        Me.tabReddit.Controls.Add(Me.Label11)
        Me.tabReddit.Controls.Add(Me.chkAllowOnlyOneCommentPerRedditUser)
        Me.tabReddit.Controls.Add(Me.Label10)
        Me.tabReddit.Controls.Add(Me.chkGetTopLinkPosts)
        Me.tabReddit.Controls.Add(Me.chkRedditGetNewPosts)
        Me.tabReddit.Controls.Add(Me.chkRedditRecentComments)
        Me.tabReddit.Controls.Add(Me.Label9)
        Me.tabReddit.Controls.Add(Me.txtSubreddits)
        Me.tabReddit.Controls.Add(Me.cmdStartReddit)
        Me.tabReddit.Location = New System.Drawing.Point(8, 39)
        Me.tabReddit.Margin = New System.Windows.Forms.Padding(6)
        Me.tabReddit.Name = "tabReddit"
        Me.tabReddit.Padding = New System.Windows.Forms.Padding(6)
        Me.tabReddit.Size = New System.Drawing.Size(544, 805)
        Me.tabReddit.TabIndex = 4
        Me.tabReddit.Text = "Reddit"
        Me.tabReddit.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(60, 404)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(84, 25)
        Me.Label11.TabIndex = 42
        Me.Label11.Text = "Collect:"
        '
        'chkAllowOnlyOneCommentPerRedditUser
        '
        Me.chkAllowOnlyOneCommentPerRedditUser.AutoSize = True
        Me.chkAllowOnlyOneCommentPerRedditUser.Checked = True
        Me.chkAllowOnlyOneCommentPerRedditUser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowOnlyOneCommentPerRedditUser.Location = New System.Drawing.Point(52, 504)
        Me.chkAllowOnlyOneCommentPerRedditUser.Margin = New System.Windows.Forms.Padding(6)
        Me.chkAllowOnlyOneCommentPerRedditUser.Name = "chkAllowOnlyOneCommentPerRedditUser"
        Me.chkAllowOnlyOneCommentPerRedditUser.Size = New System.Drawing.Size(361, 29)
        Me.chkAllowOnlyOneCommentPerRedditUser.TabIndex = 41
        Me.chkAllowOnlyOneCommentPerRedditUser.Text = "Allow only one comment per user"
        Me.chkAllowOnlyOneCommentPerRedditUser.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(48, 610)
        Me.Label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(442, 50)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "For more than 1000 comments per subreddit," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "use the Import option"
        '
        'chkGetTopLinkPosts
        '
        Me.chkGetTopLinkPosts.AutoSize = True
        Me.chkGetTopLinkPosts.Checked = True
        Me.chkGetTopLinkPosts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGetTopLinkPosts.Location = New System.Drawing.Point(190, 448)
        Me.chkGetTopLinkPosts.Margin = New System.Windows.Forms.Padding(6)
        Me.chkGetTopLinkPosts.Name = "chkGetTopLinkPosts"
        Me.chkGetTopLinkPosts.Size = New System.Drawing.Size(178, 29)
        Me.chkGetTopLinkPosts.TabIndex = 6
        Me.chkGetTopLinkPosts.Text = "Top link posts"
        Me.chkGetTopLinkPosts.UseVisualStyleBackColor = True
        '
        'chkRedditGetNewPosts
        '
        Me.chkRedditGetNewPosts.AutoSize = True
        Me.chkRedditGetNewPosts.Checked = True
        Me.chkRedditGetNewPosts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRedditGetNewPosts.Location = New System.Drawing.Point(190, 404)
        Me.chkRedditGetNewPosts.Margin = New System.Windows.Forms.Padding(6)
        Me.chkRedditGetNewPosts.Name = "chkRedditGetNewPosts"
        Me.chkRedditGetNewPosts.Size = New System.Drawing.Size(183, 29)
        Me.chkRedditGetNewPosts.TabIndex = 5
        Me.chkRedditGetNewPosts.Text = "New link posts"
        Me.chkRedditGetNewPosts.UseVisualStyleBackColor = True
        '
        'chkRedditRecentComments
        '
        Me.chkRedditRecentComments.AutoSize = True
        Me.chkRedditRecentComments.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkRedditRecentComments.Checked = True
        Me.chkRedditRecentComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRedditRecentComments.Location = New System.Drawing.Point(190, 360)
        Me.chkRedditRecentComments.Margin = New System.Windows.Forms.Padding(6)
        Me.chkRedditRecentComments.Name = "chkRedditRecentComments"
        Me.chkRedditRecentComments.Size = New System.Drawing.Size(216, 29)
        Me.chkRedditRecentComments.TabIndex = 4
        Me.chkRedditRecentComments.Text = "Recent comments"
        Me.chkRedditRecentComments.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 25)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(369, 25)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Enter a list of subreddits, one per line"
        '
        'txtSubreddits
        '
        Me.txtSubreddits.Location = New System.Drawing.Point(6, 56)
        Me.txtSubreddits.Margin = New System.Windows.Forms.Padding(6)
        Me.txtSubreddits.Multiline = True
        Me.txtSubreddits.Name = "txtSubreddits"
        Me.txtSubreddits.Size = New System.Drawing.Size(522, 296)
        Me.txtSubreddits.TabIndex = 2
        Me.txtSubreddits.Text = "wolverhampton"
        '
        'cmdStartReddit
        '
        Me.cmdStartReddit.Location = New System.Drawing.Point(136, 548)
        Me.cmdStartReddit.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdStartReddit.Name = "cmdStartReddit"
        Me.cmdStartReddit.Size = New System.Drawing.Size(300, 56)
        Me.cmdStartReddit.TabIndex = 0
        Me.cmdStartReddit.Text = "Collect Reddit posts"
        Me.cmdStartReddit.UseVisualStyleBackColor = True
        '
        'tabTikTok
        '
        Me.tabTikTok.Controls.Add(Me.optTikTokGetQueryResultVideos)
        Me.tabTikTok.Controls.Add(Me.chkTikTokJustVideoList)
        Me.tabTikTok.Controls.Add(Me.Label14)
        Me.tabTikTok.Controls.Add(Me.Label13)
        Me.tabTikTok.Controls.Add(Me.Label12)
        Me.tabTikTok.Controls.Add(Me.txtTikTokFromDate)
        Me.tabTikTok.Controls.Add(Me.txtTikTokToDate)
        Me.tabTikTok.Controls.Add(Me.optQueriesAreTikTokUsers)
        Me.tabTikTok.Controls.Add(Me.optTikTokGetVideoComments)
        Me.tabTikTok.Controls.Add(Me.Label8)
        Me.tabTikTok.Controls.Add(Me.txtTikTokClientSecretKey)
        Me.tabTikTok.Controls.Add(Me.lklSignForTikTokResearch)
        Me.tabTikTok.Controls.Add(Me.Label6)
        Me.tabTikTok.Controls.Add(Me.Label4)
        Me.tabTikTok.Controls.Add(Me.txtTikTokClientKey)
        Me.tabTikTok.Controls.Add(Me.cmdStartTikTok)
        Me.tabTikTok.Controls.Add(Me.txtTikTokQueries)
        Me.tabTikTok.Location = New System.Drawing.Point(8, 39)
        Me.tabTikTok.Name = "tabTikTok"
        Me.tabTikTok.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTikTok.Size = New System.Drawing.Size(544, 805)
        Me.tabTikTok.TabIndex = 5
        Me.tabTikTok.Text = "TikTok"
        Me.tabTikTok.UseVisualStyleBackColor = True
        '
        'optTikTokGetQueryResultVideos
        '
        Me.optTikTokGetQueryResultVideos.AutoSize = True
        Me.optTikTokGetQueryResultVideos.Location = New System.Drawing.Point(33, 368)
        Me.optTikTokGetQueryResultVideos.Name = "optTikTokGetQueryResultVideos"
        Me.optTikTokGetQueryResultVideos.Size = New System.Drawing.Size(303, 29)
        Me.optTikTokGetQueryResultVideos.TabIndex = 16
        Me.optTikTokGetQueryResultVideos.Text = "Each line is a TikTok query"
        Me.ToolTip1.SetToolTip(Me.optTikTokGetQueryResultVideos, resources.GetString("optTikTokGetQueryResultVideos.ToolTip"))
        Me.optTikTokGetQueryResultVideos.UseVisualStyleBackColor = True
        '
        'chkTikTokJustVideoList
        '
        Me.chkTikTokJustVideoList.AutoSize = True
        Me.chkTikTokJustVideoList.Location = New System.Drawing.Point(384, 412)
        Me.chkTikTokJustVideoList.Name = "chkTikTokJustVideoList"
        Me.chkTikTokJustVideoList.Size = New System.Drawing.Size(153, 29)
        Me.chkTikTokJustVideoList.TabIndex = 15
        Me.chkTikTokJustVideoList.Text = "Just videos"
        Me.ToolTip1.SetToolTip(Me.chkTikTokJustVideoList, "Check this to download a list of matching videos, but no comments")
        Me.chkTikTokJustVideoList.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(77, 760)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(388, 25)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "1000 requests per day, then 24h pause"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(243, 484)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(30, 25)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "to"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 453)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(519, 25)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Date range for usernames (<= 30 days) YYYYMMDD"
        '
        'txtTikTokFromDate
        '
        Me.txtTikTokFromDate.Location = New System.Drawing.Point(55, 481)
        Me.txtTikTokFromDate.Name = "txtTikTokFromDate"
        Me.txtTikTokFromDate.Size = New System.Drawing.Size(164, 31)
        Me.txtTikTokFromDate.TabIndex = 11
        Me.txtTikTokFromDate.Text = "20210102"
        Me.ToolTip1.SetToolTip(Me.txtTikTokFromDate, "More than 30 day gap will slow data collection because the results will be gained " &
        "in 30 day chunks")
        '
        'txtTikTokToDate
        '
        Me.txtTikTokToDate.Location = New System.Drawing.Point(301, 481)
        Me.txtTikTokToDate.Name = "txtTikTokToDate"
        Me.txtTikTokToDate.Size = New System.Drawing.Size(164, 31)
        Me.txtTikTokToDate.TabIndex = 10
        Me.txtTikTokToDate.Text = "20210123"
        '
        'optQueriesAreTikTokUsers
        '
        Me.optQueriesAreTikTokUsers.AutoSize = True
        Me.optQueriesAreTikTokUsers.Checked = True
        Me.optQueriesAreTikTokUsers.Location = New System.Drawing.Point(33, 411)
        Me.optQueriesAreTikTokUsers.Name = "optQueriesAreTikTokUsers"
        Me.optQueriesAreTikTokUsers.Size = New System.Drawing.Size(338, 29)
        Me.optQueriesAreTikTokUsers.TabIndex = 9
        Me.optQueriesAreTikTokUsers.TabStop = True
        Me.optQueriesAreTikTokUsers.Text = "Queries are TikTok usernames"
        Me.optQueriesAreTikTokUsers.UseVisualStyleBackColor = True
        '
        'optTikTokGetVideoComments
        '
        Me.optTikTokGetVideoComments.AutoSize = True
        Me.optTikTokGetVideoComments.Location = New System.Drawing.Point(33, 319)
        Me.optTikTokGetVideoComments.Name = "optTikTokGetVideoComments"
        Me.optTikTokGetVideoComments.Size = New System.Drawing.Size(253, 29)
        Me.optTikTokGetVideoComments.TabIndex = 8
        Me.optTikTokGetVideoComments.Text = "Queries are Video IDs"
        Me.optTikTokGetVideoComments.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(212, 632)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(310, 25)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "TikTok Developer Client Secret"
        '
        'txtTikTokClientSecretKey
        '
        Me.txtTikTokClientSecretKey.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtTikTokClientSecretKey.Location = New System.Drawing.Point(17, 632)
        Me.txtTikTokClientSecretKey.Name = "txtTikTokClientSecretKey"
        Me.txtTikTokClientSecretKey.Size = New System.Drawing.Size(189, 31)
        Me.txtTikTokClientSecretKey.TabIndex = 6
        '
        'lklSignForTikTokResearch
        '
        Me.lklSignForTikTokResearch.AutoSize = True
        Me.lklSignForTikTokResearch.Location = New System.Drawing.Point(90, 545)
        Me.lklSignForTikTokResearch.Name = "lklSignForTikTokResearch"
        Me.lklSignForTikTokResearch.Size = New System.Drawing.Size(348, 25)
        Me.lklSignForTikTokResearch.TabIndex = 5
        Me.lklSignForTikTokResearch.TabStop = True
        Me.lklSignForTikTokResearch.Text = "Get TikTok Research account keys"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(50, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(173, 25)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "♪ TikTok Queries"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(211, 589)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(285, 25)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "TikTok Developer Client Key"
        '
        'txtTikTokClientKey
        '
        Me.txtTikTokClientKey.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtTikTokClientKey.Location = New System.Drawing.Point(16, 583)
        Me.txtTikTokClientKey.Name = "txtTikTokClientKey"
        Me.txtTikTokClientKey.Size = New System.Drawing.Size(189, 31)
        Me.txtTikTokClientKey.TabIndex = 2
        '
        'cmdStartTikTok
        '
        Me.cmdStartTikTok.Enabled = False
        Me.cmdStartTikTok.Location = New System.Drawing.Point(76, 684)
        Me.cmdStartTikTok.Name = "cmdStartTikTok"
        Me.cmdStartTikTok.Size = New System.Drawing.Size(410, 73)
        Me.cmdStartTikTok.TabIndex = 1
        Me.cmdStartTikTok.Text = "Start TikTok Searches"
        Me.cmdStartTikTok.UseVisualStyleBackColor = True
        '
        'txtTikTokQueries
        '
        Me.txtTikTokQueries.Location = New System.Drawing.Point(32, 59)
        Me.txtTikTokQueries.Multiline = True
        Me.txtTikTokQueries.Name = "txtTikTokQueries"
        Me.txtTikTokQueries.Size = New System.Drawing.Size(484, 241)
        Me.txtTikTokQueries.TabIndex = 0
        Me.txtTikTokQueries.Text = "@examplereader" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "@samplecreator"
        Me.ToolTip1.SetToolTip(Me.txtTikTokQueries, "Enter the word 'File' only to open file of queries/IDs instead")
        '
        'lblOr
        '
        Me.lblOr.AutoSize = True
        Me.lblOr.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOr.Location = New System.Drawing.Point(49, 998)
        Me.lblOr.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblOr.Name = "lblOr"
        Me.lblOr.Size = New System.Drawing.Size(78, 44)
        Me.lblOr.TabIndex = 35
        Me.lblOr.Text = "OR"
        Me.lblOr.Visible = False
        '
        'optKeepSearching
        '
        Me.optKeepSearching.AutoSize = True
        Me.optKeepSearching.Location = New System.Drawing.Point(87, 941)
        Me.optKeepSearching.Margin = New System.Windows.Forms.Padding(6)
        Me.optKeepSearching.Name = "optKeepSearching"
        Me.optKeepSearching.Size = New System.Drawing.Size(449, 29)
        Me.optKeepSearching.TabIndex = 31
        Me.optKeepSearching.Text = "Keep searching until above button clicked "
        Me.optKeepSearching.UseVisualStyleBackColor = True
        '
        'optSearchOnce
        '
        Me.optSearchOnce.AutoSize = True
        Me.optSearchOnce.Checked = True
        Me.optSearchOnce.Location = New System.Drawing.Point(87, 900)
        Me.optSearchOnce.Margin = New System.Windows.Forms.Padding(6)
        Me.optSearchOnce.Name = "optSearchOnce"
        Me.optSearchOnce.Size = New System.Drawing.Size(418, 29)
        Me.optSearchOnce.TabIndex = 30
        Me.optSearchOnce.TabStop = True
        Me.optSearchOnce.Text = "Pilot Test (max. 1000 tweets per query)"
        Me.optSearchOnce.UseVisualStyleBackColor = True
        '
        'cmdMonitorTwitterSearchList
        '
        Me.cmdMonitorTwitterSearchList.Location = New System.Drawing.Point(146, 980)
        Me.cmdMonitorTwitterSearchList.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdMonitorTwitterSearchList.Name = "cmdMonitorTwitterSearchList"
        Me.cmdMonitorTwitterSearchList.Size = New System.Drawing.Size(252, 92)
        Me.cmdMonitorTwitterSearchList.TabIndex = 21
        Me.cmdMonitorTwitterSearchList.Text = "Run Twitter/X Searches in File Once"
        Me.ToolTip1.SetToolTip(Me.cmdMonitorTwitterSearchList, "Create a list of twitter Query URLs to monitor in a plain text file then click t" &
        "his button.")
        Me.cmdMonitorTwitterSearchList.Visible = False
        '
        'sstStatusStrip
        '
        Me.sstStatusStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.sstStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslToolStripStatusLabel})
        Me.sstStatusStrip.Location = New System.Drawing.Point(0, 1189)
        Me.sstStatusStrip.Name = "sstStatusStrip"
        Me.sstStatusStrip.Size = New System.Drawing.Size(732, 42)
        Me.sstStatusStrip.TabIndex = 17
        Me.sstStatusStrip.Text = "StatusStrip1"
        '
        'tsslToolStripStatusLabel
        '
        Me.tsslToolStripStatusLabel.Name = "tsslToolStripStatusLabel"
        Me.tsslToolStripStatusLabel.Size = New System.Drawing.Size(111, 32)
        Me.tsslToolStripStatusLabel.Text = "Info here"
        '
        'frmDataCollection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(732, 1231)
        Me.Controls.Add(Me.sstStatusStrip)
        Me.Controls.Add(Me.gpbAutoUpdate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "frmDataCollection"
        Me.Text = "Data Collection"
        Me.gpbAutoUpdate.ResumeLayout(False)
        Me.gpbAutoUpdate.PerformLayout()
        Me.tctlTwitterSearch.ResumeLayout(False)
        Me.tabQueries.ResumeLayout(False)
        Me.tabQueries.PerformLayout()
        Me.tabTwitterSearchAdvanced.ResumeLayout(False)
        Me.tabTwitterSearchAdvanced.PerformLayout()
        Me.grpGeographic.ResumeLayout(False)
        Me.grpGeographic.PerformLayout()
        Me.tabTimelines.ResumeLayout(False)
        Me.tabTimelines.PerformLayout()
        Me.tabYouTube.ResumeLayout(False)
        Me.tabYouTube.PerformLayout()
        Me.tabReddit.ResumeLayout(False)
        Me.tabReddit.PerformLayout()
        Me.tabTikTok.ResumeLayout(False)
        Me.tabTikTok.PerformLayout()
        Me.sstStatusStrip.ResumeLayout(False)
        Me.sstStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
