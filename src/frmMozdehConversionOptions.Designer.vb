<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMozdehConversionOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMozdehConversionOptions))
        Me.lblFileColumnsInfo = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblTweetRetweetCol = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblTweetNameCol = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtTweetLabelCol = New System.Windows.Forms.TextBox()
        Me.txtTweetTextCol = New System.Windows.Forms.TextBox()
        Me.txtTweetDateCol = New System.Windows.Forms.TextBox()
        Me.txtTweetAuthorCol = New System.Windows.Forms.TextBox()
        Me.txtAuthorIDorURLCol = New System.Windows.Forms.TextBox()
        Me.txtTweetRetweetCol = New System.Windows.Forms.TextBox()
        Me.gpbxFiltering = New System.Windows.Forms.GroupBox()
        Me.chkRemovePostsWhenLongerVersionOfSamePost = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkRemoveLinks = New System.Windows.Forms.CheckBox()
        Me.chkRemoveHashtags = New System.Windows.Forms.CheckBox()
        Me.optDontFilterTweets = New System.Windows.Forms.RadioButton()
        Me.chkRemoveAtNames = New System.Windows.Forms.CheckBox()
        Me.optFilterIdenticalTweetsFromSameTweeter = New System.Windows.Forms.RadioButton()
        Me.optFilterIdenticalTweets = New System.Windows.Forms.RadioButton()
        Me.chkTruncateQueriesAtFirstAmpersand = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtLastYear = New System.Windows.Forms.TextBox()
        Me.txtFirstYear = New System.Windows.Forms.TextBox()
        Me.chkFilterByYear = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreTweetsWithDifferentLabel = New System.Windows.Forms.CheckBox()
        Me.txtLabelsToExtract = New System.Windows.Forms.TextBox()
        Me.lblLabelCaption = New System.Windows.Forms.Label()
        Me.txtTweetersToExtract = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboDataType = New System.Windows.Forms.ComboBox()
        Me.cmdPatents = New System.Windows.Forms.Button()
        Me.cmdTwitterSettings = New System.Windows.Forms.Button()
        Me.txtExtraInfoCol1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtExtraInfoCol2 = New System.Windows.Forms.TextBox()
        Me.cmdTripAdvisorSettings = New System.Windows.Forms.Button()
        Me.lblLabelExamples = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtLastDate = New System.Windows.Forms.TextBox()
        Me.txtFirstDate = New System.Windows.Forms.TextBox()
        Me.mcdCalendarPick = New System.Windows.Forms.MonthCalendar()
        Me.txtGenderColumn = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdRalrodorSettings = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmdJKSettings = New System.Windows.Forms.Button()
        Me.chkIgnoreSentiment = New System.Windows.Forms.CheckBox()
        Me.chkConversionOptionsAddLabelToUsername = New System.Windows.Forms.CheckBox()
        Me.chkConversionOptionsAddLabelToAuthorURL = New System.Windows.Forms.CheckBox()
        Me.chkUseFilenamesAsLabels = New System.Windows.Forms.CheckBox()
        Me.lblAboutLabels = New System.Windows.Forms.Label()
        Me.cmdF1000ResearchSettings = New System.Windows.Forms.Button()
        Me.gpbTextsPerUser = New System.Windows.Forms.GroupBox()
        Me.optTextsPerUserMergeAll = New System.Windows.Forms.RadioButton()
        Me.optTextsPerUserPerFile = New System.Windows.Forms.RadioButton()
        Me.optTextsPerUserDaily = New System.Windows.Forms.RadioButton()
        Me.optTextsPerUserMonthly = New System.Windows.Forms.RadioButton()
        Me.optTextsPerUserOneEver = New System.Windows.Forms.RadioButton()
        Me.optTextsPerUserYearly = New System.Windows.Forms.RadioButton()
        Me.optTextsPerUserWeekly = New System.Windows.Forms.RadioButton()
        Me.optTextsPerUserUnlimited = New System.Windows.Forms.RadioButton()
        Me.cmdUsers = New System.Windows.Forms.Button()
        Me.ttpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkJapanese = New System.Windows.Forms.CheckBox()
        Me.chkChinese = New System.Windows.Forms.CheckBox()
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtMaxHashes = New System.Windows.Forms.TextBox()
        Me.txtMaxAts = New System.Windows.Forms.TextBox()
        Me.gpbxFiltering.SuspendLayout()
        Me.gpbTextsPerUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFileColumnsInfo
        '
        Me.lblFileColumnsInfo.AutoSize = True
        Me.lblFileColumnsInfo.Location = New System.Drawing.Point(26, 17)
        Me.lblFileColumnsInfo.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblFileColumnsInfo.Name = "lblFileColumnsInfo"
        Me.lblFileColumnsInfo.Size = New System.Drawing.Size(97, 25)
        Me.lblFileColumnsInfo.TabIndex = 0
        Me.lblFileColumnsInfo.Text = "[Col info]"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.Location = New System.Drawing.Point(96, 506)
        Me.lblLabel.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(562, 25)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "Label (i.e., the number of the column containing the label)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(92, 586)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(186, 25)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Date (-1 to ignore)"
        '
        'lblTweetRetweetCol
        '
        Me.lblTweetRetweetCol.AutoSize = True
        Me.lblTweetRetweetCol.Location = New System.Drawing.Point(92, 699)
        Me.lblTweetRetweetCol.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblTweetRetweetCol.Name = "lblTweetRetweetCol"
        Me.lblTweetRetweetCol.Size = New System.Drawing.Size(559, 25)
        Me.lblTweetRetweetCol.TabIndex = 3
        Me.lblTweetRetweetCol.Text = "卌Number of retweets/citations/other number; -1 to ignore"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(92, 627)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(201, 25)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Text (title/comment)"
        '
        'lblTweetNameCol
        '
        Me.lblTweetNameCol.AutoSize = True
        Me.lblTweetNameCol.Location = New System.Drawing.Point(92, 656)
        Me.lblTweetNameCol.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblTweetNameCol.Name = "lblTweetNameCol"
        Me.lblTweetNameCol.Size = New System.Drawing.Size(423, 25)
        Me.lblTweetNameCol.TabIndex = 5
        Me.lblTweetNameCol.Text = "👤Author ID/URL - must match author name"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(92, 546)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(548, 25)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "👤Author name [author assumed to keep the same label]"
        '
        'txtTweetLabelCol
        '
        Me.txtTweetLabelCol.BackColor = System.Drawing.SystemColors.Info
        Me.txtTweetLabelCol.Location = New System.Drawing.Point(24, 500)
        Me.txtTweetLabelCol.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTweetLabelCol.Name = "txtTweetLabelCol"
        Me.txtTweetLabelCol.Size = New System.Drawing.Size(56, 31)
        Me.txtTweetLabelCol.TabIndex = 10
        Me.txtTweetLabelCol.Text = "1"
        '
        'txtTweetTextCol
        '
        Me.txtTweetTextCol.BackColor = System.Drawing.SystemColors.Info
        Me.txtTweetTextCol.Location = New System.Drawing.Point(24, 621)
        Me.txtTweetTextCol.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTweetTextCol.Name = "txtTweetTextCol"
        Me.txtTweetTextCol.Size = New System.Drawing.Size(56, 31)
        Me.txtTweetTextCol.TabIndex = 11
        Me.txtTweetTextCol.Text = "4"
        '
        'txtTweetDateCol
        '
        Me.txtTweetDateCol.BackColor = System.Drawing.SystemColors.Window
        Me.txtTweetDateCol.Location = New System.Drawing.Point(24, 578)
        Me.txtTweetDateCol.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTweetDateCol.Name = "txtTweetDateCol"
        Me.txtTweetDateCol.Size = New System.Drawing.Size(56, 31)
        Me.txtTweetDateCol.TabIndex = 12
        Me.txtTweetDateCol.Text = "3"
        '
        'txtTweetAuthorCol
        '
        Me.txtTweetAuthorCol.BackColor = System.Drawing.SystemColors.Info
        Me.txtTweetAuthorCol.Location = New System.Drawing.Point(24, 537)
        Me.txtTweetAuthorCol.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTweetAuthorCol.Name = "txtTweetAuthorCol"
        Me.txtTweetAuthorCol.Size = New System.Drawing.Size(56, 31)
        Me.txtTweetAuthorCol.TabIndex = 13
        Me.txtTweetAuthorCol.Text = "8"
        '
        'txtAuthorIDorURLCol
        '
        Me.txtAuthorIDorURLCol.BackColor = System.Drawing.SystemColors.Info
        Me.txtAuthorIDorURLCol.Location = New System.Drawing.Point(24, 656)
        Me.txtAuthorIDorURLCol.Margin = New System.Windows.Forms.Padding(6)
        Me.txtAuthorIDorURLCol.Name = "txtAuthorIDorURLCol"
        Me.txtAuthorIDorURLCol.Size = New System.Drawing.Size(56, 31)
        Me.txtAuthorIDorURLCol.TabIndex = 15
        Me.txtAuthorIDorURLCol.Text = "9"
        '
        'txtTweetRetweetCol
        '
        Me.txtTweetRetweetCol.Location = New System.Drawing.Point(24, 696)
        Me.txtTweetRetweetCol.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTweetRetweetCol.Name = "txtTweetRetweetCol"
        Me.txtTweetRetweetCol.Size = New System.Drawing.Size(56, 31)
        Me.txtTweetRetweetCol.TabIndex = 19
        Me.txtTweetRetweetCol.Text = "11"
        '
        'gpbxFiltering
        '
        Me.gpbxFiltering.Controls.Add(Me.chkRemovePostsWhenLongerVersionOfSamePost)
        Me.gpbxFiltering.Controls.Add(Me.Label8)
        Me.gpbxFiltering.Controls.Add(Me.chkRemoveLinks)
        Me.gpbxFiltering.Controls.Add(Me.chkRemoveHashtags)
        Me.gpbxFiltering.Controls.Add(Me.optDontFilterTweets)
        Me.gpbxFiltering.Controls.Add(Me.chkRemoveAtNames)
        Me.gpbxFiltering.Controls.Add(Me.optFilterIdenticalTweetsFromSameTweeter)
        Me.gpbxFiltering.Controls.Add(Me.optFilterIdenticalTweets)
        Me.gpbxFiltering.Location = New System.Drawing.Point(6, 825)
        Me.gpbxFiltering.Margin = New System.Windows.Forms.Padding(6)
        Me.gpbxFiltering.Name = "gpbxFiltering"
        Me.gpbxFiltering.Padding = New System.Windows.Forms.Padding(6)
        Me.gpbxFiltering.Size = New System.Drawing.Size(772, 377)
        Me.gpbxFiltering.TabIndex = 20
        Me.gpbxFiltering.TabStop = False
        '
        'chkRemovePostsWhenLongerVersionOfSamePost
        '
        Me.chkRemovePostsWhenLongerVersionOfSamePost.AutoSize = True
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Checked = True
        Me.chkRemovePostsWhenLongerVersionOfSamePost.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Enabled = False
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Location = New System.Drawing.Point(60, 127)
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Margin = New System.Windows.Forms.Padding(6)
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Name = "chkRemovePostsWhenLongerVersionOfSamePost"
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Size = New System.Drawing.Size(600, 29)
        Me.chkRemovePostsWhenLongerVersionOfSamePost.TabIndex = 7
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Text = "Remove posts if there is a longer version of the same post"
        Me.chkRemovePostsWhenLongerVersionOfSamePost.UseVisualStyleBackColor = True
        Me.chkRemovePostsWhenLongerVersionOfSamePost.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Location = New System.Drawing.Point(632, 235)
        Me.Label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 77)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Anti-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Spam" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "options"
        '
        'chkRemoveLinks
        '
        Me.chkRemoveLinks.AutoSize = True
        Me.chkRemoveLinks.Checked = True
        Me.chkRemoveLinks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveLinks.Enabled = False
        Me.chkRemoveLinks.Location = New System.Drawing.Point(54, 329)
        Me.chkRemoveLinks.Margin = New System.Windows.Forms.Padding(6)
        Me.chkRemoveLinks.Name = "chkRemoveLinks"
        Me.chkRemoveLinks.Size = New System.Drawing.Size(501, 29)
        Me.chkRemoveLinks.TabIndex = 5
        Me.chkRemoveLinks.Text = "Remove all http:// links before duplicate checks."
        Me.chkRemoveLinks.UseVisualStyleBackColor = True
        '
        'chkRemoveHashtags
        '
        Me.chkRemoveHashtags.AutoSize = True
        Me.chkRemoveHashtags.Checked = True
        Me.chkRemoveHashtags.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveHashtags.Enabled = False
        Me.chkRemoveHashtags.Location = New System.Drawing.Point(54, 285)
        Me.chkRemoveHashtags.Margin = New System.Windows.Forms.Padding(6)
        Me.chkRemoveHashtags.Name = "chkRemoveHashtags"
        Me.chkRemoveHashtags.Size = New System.Drawing.Size(497, 29)
        Me.chkRemoveHashtags.TabIndex = 4
        Me.chkRemoveHashtags.Text = "Remove all #hashtags before duplicate checks."
        Me.chkRemoveHashtags.UseVisualStyleBackColor = True
        '
        'optDontFilterTweets
        '
        Me.optDontFilterTweets.AutoSize = True
        Me.optDontFilterTweets.Location = New System.Drawing.Point(12, 29)
        Me.optDontFilterTweets.Margin = New System.Windows.Forms.Padding(6)
        Me.optDontFilterTweets.Name = "optDontFilterTweets"
        Me.optDontFilterTweets.Size = New System.Drawing.Size(198, 29)
        Me.optDontFilterTweets.TabIndex = 3
        Me.optDontFilterTweets.Text = "Don't filter Texts"
        Me.optDontFilterTweets.UseVisualStyleBackColor = True
        '
        'chkRemoveAtNames
        '
        Me.chkRemoveAtNames.AutoSize = True
        Me.chkRemoveAtNames.Checked = True
        Me.chkRemoveAtNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveAtNames.Enabled = False
        Me.chkRemoveAtNames.Location = New System.Drawing.Point(54, 240)
        Me.chkRemoveAtNames.Margin = New System.Windows.Forms.Padding(6)
        Me.chkRemoveAtNames.Name = "chkRemoveAtNames"
        Me.chkRemoveAtNames.Size = New System.Drawing.Size(543, 29)
        Me.chkRemoveAtNames.TabIndex = 2
        Me.chkRemoveAtNames.Text = "Remove all @name targets before duplicate checks."
        Me.chkRemoveAtNames.UseVisualStyleBackColor = True
        '
        'optFilterIdenticalTweetsFromSameTweeter
        '
        Me.optFilterIdenticalTweetsFromSameTweeter.AutoSize = True
        Me.optFilterIdenticalTweetsFromSameTweeter.Location = New System.Drawing.Point(12, 73)
        Me.optFilterIdenticalTweetsFromSameTweeter.Margin = New System.Windows.Forms.Padding(6)
        Me.optFilterIdenticalTweetsFromSameTweeter.Name = "optFilterIdenticalTweetsFromSameTweeter"
        Me.optFilterIdenticalTweetsFromSameTweeter.Size = New System.Drawing.Size(671, 54)
        Me.optFilterIdenticalTweetsFromSameTweeter.TabIndex = 1
        Me.optFilterIdenticalTweetsFromSameTweeter.Text = "Filter out duplicate posts with identical text AND from same user." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This would include reposts. May c" &
    "rash the program for files > 1Gb"
        Me.optFilterIdenticalTweetsFromSameTweeter.UseVisualStyleBackColor = True
        '
        'optFilterIdenticalTweets
        '
        Me.optFilterIdenticalTweets.AutoSize = True
        Me.optFilterIdenticalTweets.Checked = True
        Me.optFilterIdenticalTweets.Location = New System.Drawing.Point(12, 171)
        Me.optFilterIdenticalTweets.Margin = New System.Windows.Forms.Padding(6)
        Me.optFilterIdenticalTweets.Name = "optFilterIdenticalTweets"
        Me.optFilterIdenticalTweets.Size = New System.Drawing.Size(671, 54)
        Me.optFilterIdenticalTweets.TabIndex = 0
        Me.optFilterIdenticalTweets.TabStop = True
        Me.optFilterIdenticalTweets.Text = "Filter out duplicate posts with identical text." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This would include reposts. May crash" &
    " the program for files > 1Gb"
        Me.optFilterIdenticalTweets.UseVisualStyleBackColor = True
        '
        'chkTruncateQueriesAtFirstAmpersand
        '
        Me.chkTruncateQueriesAtFirstAmpersand.AutoSize = True
        Me.chkTruncateQueriesAtFirstAmpersand.Checked = True
        Me.chkTruncateQueriesAtFirstAmpersand.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTruncateQueriesAtFirstAmpersand.Location = New System.Drawing.Point(922, 413)
        Me.chkTruncateQueriesAtFirstAmpersand.Margin = New System.Windows.Forms.Padding(6)
        Me.chkTruncateQueriesAtFirstAmpersand.Name = "chkTruncateQueriesAtFirstAmpersand"
        Me.chkTruncateQueriesAtFirstAmpersand.Size = New System.Drawing.Size(580, 79)
        Me.chkTruncateQueriesAtFirstAmpersand.TabIndex = 21
        Me.chkTruncateQueriesAtFirstAmpersand.Text = "Truncate queries (labels) at the first Ampersand?" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This removes location i" &
    "nformation. Uncheck this if you" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "have multiple geographic locations with the same query."
        Me.chkTruncateQueriesAtFirstAmpersand.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(1736, 1103)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(144, 87)
        Me.cmdOK.TabIndex = 22
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(1280, 715)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(19, 25)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "-"
        '
        'txtLastYear
        '
        Me.txtLastYear.Enabled = False
        Me.txtLastYear.Location = New System.Drawing.Point(1300, 709)
        Me.txtLastYear.Margin = New System.Windows.Forms.Padding(6)
        Me.txtLastYear.Name = "txtLastYear"
        Me.txtLastYear.Size = New System.Drawing.Size(82, 31)
        Me.txtLastYear.TabIndex = 24
        Me.txtLastYear.Text = "2013"
        '
        'txtFirstYear
        '
        Me.txtFirstYear.Enabled = False
        Me.txtFirstYear.Location = New System.Drawing.Point(1203, 709)
        Me.txtFirstYear.Margin = New System.Windows.Forms.Padding(6)
        Me.txtFirstYear.Name = "txtFirstYear"
        Me.txtFirstYear.Size = New System.Drawing.Size(74, 31)
        Me.txtFirstYear.TabIndex = 25
        Me.txtFirstYear.Text = "2008"
        '
        'chkFilterByYear
        '
        Me.chkFilterByYear.AutoSize = True
        Me.chkFilterByYear.Location = New System.Drawing.Point(796, 711)
        Me.chkFilterByYear.Margin = New System.Windows.Forms.Padding(6)
        Me.chkFilterByYear.Name = "chkFilterByYear"
        Me.chkFilterByYear.Size = New System.Drawing.Size(392, 29)
        Me.chkFilterByYear.TabIndex = 26
        Me.chkFilterByYear.Text = "Only include items in this year range"
        Me.chkFilterByYear.UseVisualStyleBackColor = True
        '
        'chkIgnoreTweetsWithDifferentLabel
        '
        Me.chkIgnoreTweetsWithDifferentLabel.AutoSize = True
        Me.chkIgnoreTweetsWithDifferentLabel.Location = New System.Drawing.Point(795, 759)
        Me.chkIgnoreTweetsWithDifferentLabel.Margin = New System.Windows.Forms.Padding(6)
        Me.chkIgnoreTweetsWithDifferentLabel.Name = "chkIgnoreTweetsWithDifferentLabel"
        Me.chkIgnoreTweetsWithDifferentLabel.Size = New System.Drawing.Size(508, 29)
        Me.chkIgnoreTweetsWithDifferentLabel.TabIndex = 33
        Me.chkIgnoreTweetsWithDifferentLabel.Text = "Ignore Retweets [For downloaded timelines only]"
        Me.chkIgnoreTweetsWithDifferentLabel.UseVisualStyleBackColor = True
        '
        'txtLabelsToExtract
        '
        Me.txtLabelsToExtract.Location = New System.Drawing.Point(796, 881)
        Me.txtLabelsToExtract.Margin = New System.Windows.Forms.Padding(6)
        Me.txtLabelsToExtract.Name = "txtLabelsToExtract"
        Me.txtLabelsToExtract.Size = New System.Drawing.Size(574, 31)
        Me.txtLabelsToExtract.TabIndex = 34
        '
        'lblLabelCaption
        '
        Me.lblLabelCaption.AutoSize = True
        Me.lblLabelCaption.Location = New System.Drawing.Point(790, 794)
        Me.lblLabelCaption.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLabelCaption.Name = "lblLabelCaption"
        Me.lblLabelCaption.Size = New System.Drawing.Size(505, 75)
        Me.lblLabelCaption.TabIndex = 35
        Me.lblLabelCaption.Text = "Label(s) of posts to extract (e.g., exact queries)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Separate multiple labels by | bu" &
    "t avoid extra spaces" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Leave blank to extract everything."
        '
        'txtTweetersToExtract
        '
        Me.txtTweetersToExtract.Location = New System.Drawing.Point(796, 1131)
        Me.txtTweetersToExtract.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTweetersToExtract.Name = "txtTweetersToExtract"
        Me.txtTweetersToExtract.Size = New System.Drawing.Size(574, 31)
        Me.txtTweetersToExtract.TabIndex = 36
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(790, 1050)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(487, 75)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Author name(s) of items to extract; @ are optional" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Separate multiple names by | but a" &
    "void all spaces" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Leave blank to extract items from all authors"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(790, 1175)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(524, 50)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "Warning!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The above two options may slow the conversion a lot."
        '
        'cboDataType
        '
        Me.cboDataType.FormattingEnabled = True
        Me.cboDataType.Location = New System.Drawing.Point(795, 1238)
        Me.cboDataType.Margin = New System.Windows.Forms.Padding(6)
        Me.cboDataType.Name = "cboDataType"
        Me.cboDataType.Size = New System.Drawing.Size(416, 33)
        Me.cboDataType.TabIndex = 39
        '
        'cmdPatents
        '
        Me.cmdPatents.Location = New System.Drawing.Point(396, 413)
        Me.cmdPatents.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdPatents.Name = "cmdPatents"
        Me.cmdPatents.Size = New System.Drawing.Size(108, 75)
        Me.cmdPatents.TabIndex = 40
        Me.cmdPatents.Text = "Patent settings"
        Me.ttpToolTip.SetToolTip(Me.cmdPatents, "Don't use this")
        Me.cmdPatents.UseVisualStyleBackColor = True
        '
        'cmdTwitterSettings
        '
        Me.cmdTwitterSettings.Location = New System.Drawing.Point(264, 413)
        Me.cmdTwitterSettings.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdTwitterSettings.Name = "cmdTwitterSettings"
        Me.cmdTwitterSettings.Size = New System.Drawing.Size(120, 75)
        Me.cmdTwitterSettings.TabIndex = 41
        Me.cmdTwitterSettings.Text = "Twitter settings"
        Me.ttpToolTip.SetToolTip(Me.cmdTwitterSettings, "The default for tweets collected by Mozdeh")
        Me.cmdTwitterSettings.UseVisualStyleBackColor = True
        '
        'txtExtraInfoCol1
        '
        Me.txtExtraInfoCol1.Location = New System.Drawing.Point(24, 782)
        Me.txtExtraInfoCol1.Margin = New System.Windows.Forms.Padding(6)
        Me.txtExtraInfoCol1.Name = "txtExtraInfoCol1"
        Me.txtExtraInfoCol1.Size = New System.Drawing.Size(56, 31)
        Me.txtExtraInfoCol1.TabIndex = 43
        Me.txtExtraInfoCol1.Text = "-1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(160, 782)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(356, 25)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "Columns with extra info; -1 to ignore"
        '
        'txtExtraInfoCol2
        '
        Me.txtExtraInfoCol2.Location = New System.Drawing.Point(92, 782)
        Me.txtExtraInfoCol2.Margin = New System.Windows.Forms.Padding(6)
        Me.txtExtraInfoCol2.Name = "txtExtraInfoCol2"
        Me.txtExtraInfoCol2.Size = New System.Drawing.Size(56, 31)
        Me.txtExtraInfoCol2.TabIndex = 45
        Me.txtExtraInfoCol2.Text = "-1"
        '
        'cmdTripAdvisorSettings
        '
        Me.cmdTripAdvisorSettings.Location = New System.Drawing.Point(516, 413)
        Me.cmdTripAdvisorSettings.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdTripAdvisorSettings.Name = "cmdTripAdvisorSettings"
        Me.cmdTripAdvisorSettings.Size = New System.Drawing.Size(99, 75)
        Me.cmdTripAdvisorSettings.TabIndex = 46
        Me.cmdTripAdvisorSettings.Text = "Trip Advisor"
        Me.ttpToolTip.SetToolTip(Me.cmdTripAdvisorSettings, "For TripAdvisor data collected by Webometric Analyst")
        Me.cmdTripAdvisorSettings.UseVisualStyleBackColor = True
        '
        'lblLabelExamples
        '
        Me.lblLabelExamples.AutoSize = True
        Me.lblLabelExamples.Location = New System.Drawing.Point(810, 933)
        Me.lblLabelExamples.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLabelExamples.Name = "lblLabelExamples"
        Me.lblLabelExamples.Size = New System.Drawing.Size(30, 25)
        Me.lblLabelExamples.TabIndex = 47
        Me.lblLabelExamples.Text = "..."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1570, 546)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(345, 25)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Last day to import (blank to ignore)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(1570, 413)
        Me.Label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(346, 25)
        Me.Label10.TabIndex = 51
        Me.Label10.Text = "First day to import (blank to ignore)"
        '
        'txtLastDate
        '
        Me.txtLastDate.BackColor = System.Drawing.Color.Wheat
        Me.txtLastDate.Location = New System.Drawing.Point(1736, 592)
        Me.txtLastDate.Margin = New System.Windows.Forms.Padding(6)
        Me.txtLastDate.Name = "txtLastDate"
        Me.txtLastDate.Size = New System.Drawing.Size(180, 31)
        Me.txtLastDate.TabIndex = 50
        '
        'txtFirstDate
        '
        Me.txtFirstDate.BackColor = System.Drawing.Color.Wheat
        Me.txtFirstDate.Location = New System.Drawing.Point(1736, 456)
        Me.txtFirstDate.Margin = New System.Windows.Forms.Padding(6)
        Me.txtFirstDate.Name = "txtFirstDate"
        Me.txtFirstDate.Size = New System.Drawing.Size(180, 31)
        Me.txtFirstDate.TabIndex = 49
        '
        'mcdCalendarPick
        '
        Me.mcdCalendarPick.Location = New System.Drawing.Point(1496, 684)
        Me.mcdCalendarPick.Margin = New System.Windows.Forms.Padding(18, 17, 18, 17)
        Me.mcdCalendarPick.Name = "mcdCalendarPick"
        Me.mcdCalendarPick.TabIndex = 48
        Me.mcdCalendarPick.Visible = False
        '
        'txtGenderColumn
        '
        Me.txtGenderColumn.Location = New System.Drawing.Point(24, 739)
        Me.txtGenderColumn.Margin = New System.Windows.Forms.Padding(6)
        Me.txtGenderColumn.Name = "txtGenderColumn"
        Me.txtGenderColumn.Size = New System.Drawing.Size(56, 31)
        Me.txtGenderColumn.TabIndex = 54
        Me.txtGenderColumn.Text = "-1"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(92, 743)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(274, 25)
        Me.Label11.TabIndex = 55
        Me.Label11.Text = "♀User gender (-1 to ignore)"
        '
        'cmdRalrodorSettings
        '
        Me.cmdRalrodorSettings.Location = New System.Drawing.Point(120, 413)
        Me.cmdRalrodorSettings.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdRalrodorSettings.Name = "cmdRalrodorSettings"
        Me.cmdRalrodorSettings.Size = New System.Drawing.Size(132, 75)
        Me.cmdRalrodorSettings.TabIndex = 56
        Me.cmdRalrodorSettings.Text = "Ralrodor settings"
        Me.ttpToolTip.SetToolTip(Me.cmdRalrodorSettings, "Don't use this unless you are Robin")
        Me.cmdRalrodorSettings.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 438)
        Me.Label12.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 50)
        Me.Label12.TabIndex = 57
        Me.Label12.Text = "Column" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "number"
        '
        'cmdJKSettings
        '
        Me.cmdJKSettings.Location = New System.Drawing.Point(625, 413)
        Me.cmdJKSettings.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdJKSettings.Name = "cmdJKSettings"
        Me.cmdJKSettings.Size = New System.Drawing.Size(65, 75)
        Me.cmdJKSettings.TabIndex = 58
        Me.cmdJKSettings.Text = "JK"
        Me.cmdJKSettings.UseVisualStyleBackColor = True
        '
        'chkIgnoreSentiment
        '
        Me.chkIgnoreSentiment.AutoSize = True
        Me.chkIgnoreSentiment.Enabled = False
        Me.chkIgnoreSentiment.Location = New System.Drawing.Point(1552, 1386)
        Me.chkIgnoreSentiment.Margin = New System.Windows.Forms.Padding(6)
        Me.chkIgnoreSentiment.Name = "chkIgnoreSentiment"
        Me.chkIgnoreSentiment.Size = New System.Drawing.Size(339, 29)
        Me.chkIgnoreSentiment.TabIndex = 59
        Me.chkIgnoreSentiment.Text = "Ignore sentiment [not used yet]"
        Me.chkIgnoreSentiment.UseVisualStyleBackColor = True
        Me.chkIgnoreSentiment.Visible = False
        '
        'chkConversionOptionsAddLabelToUsername
        '
        Me.chkConversionOptionsAddLabelToUsername.AutoSize = True
        Me.chkConversionOptionsAddLabelToUsername.Location = New System.Drawing.Point(668, 560)
        Me.chkConversionOptionsAddLabelToUsername.Margin = New System.Windows.Forms.Padding(6)
        Me.chkConversionOptionsAddLabelToUsername.Name = "chkConversionOptionsAddLabelToUsername"
        Me.chkConversionOptionsAddLabelToUsername.Size = New System.Drawing.Size(309, 29)
        Me.chkConversionOptionsAddLabelToUsername.TabIndex = 60
        Me.chkConversionOptionsAddLabelToUsername.Text = "👤Add label to author name "
        Me.chkConversionOptionsAddLabelToUsername.UseVisualStyleBackColor = True
        '
        'chkConversionOptionsAddLabelToAuthorURL
        '
        Me.chkConversionOptionsAddLabelToAuthorURL.AutoSize = True
        Me.chkConversionOptionsAddLabelToAuthorURL.Location = New System.Drawing.Point(668, 513)
        Me.chkConversionOptionsAddLabelToAuthorURL.Margin = New System.Windows.Forms.Padding(6)
        Me.chkConversionOptionsAddLabelToAuthorURL.Name = "chkConversionOptionsAddLabelToAuthorURL"
        Me.chkConversionOptionsAddLabelToAuthorURL.Size = New System.Drawing.Size(713, 29)
        Me.chkConversionOptionsAddLabelToAuthorURL.TabIndex = 61
        Me.chkConversionOptionsAddLabelToAuthorURL.Text = "👤Add label to author ID (allows one Author[ID] to have multiple labels)"
        Me.chkConversionOptionsAddLabelToAuthorURL.UseVisualStyleBackColor = True
        '
        'chkUseFilenamesAsLabels
        '
        Me.chkUseFilenamesAsLabels.AutoSize = True
        Me.chkUseFilenamesAsLabels.Location = New System.Drawing.Point(668, 600)
        Me.chkUseFilenamesAsLabels.Margin = New System.Windows.Forms.Padding(6)
        Me.chkUseFilenamesAsLabels.Name = "chkUseFilenamesAsLabels"
        Me.chkUseFilenamesAsLabels.Size = New System.Drawing.Size(272, 29)
        Me.chkUseFilenamesAsLabels.TabIndex = 62
        Me.chkUseFilenamesAsLabels.Text = "Use filenames as labels"
        Me.chkUseFilenamesAsLabels.UseVisualStyleBackColor = True
        '
        'lblAboutLabels
        '
        Me.lblAboutLabels.AutoSize = True
        Me.lblAboutLabels.Location = New System.Drawing.Point(974, 552)
        Me.lblAboutLabels.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblAboutLabels.Name = "lblAboutLabels"
        Me.lblAboutLabels.Size = New System.Drawing.Size(548, 75)
        Me.lblAboutLabels.TabIndex = 63
        Me.lblAboutLabels.Text = "About Labels: Each author ID is only allowed ONE label." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If your data has authors with mu" &
    "ltiple labels, check" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """Add Label to Author ID"" to avoid errors."
        '
        'cmdF1000ResearchSettings
        '
        Me.cmdF1000ResearchSettings.Location = New System.Drawing.Point(702, 413)
        Me.cmdF1000ResearchSettings.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdF1000ResearchSettings.Name = "cmdF1000ResearchSettings"
        Me.cmdF1000ResearchSettings.Size = New System.Drawing.Size(92, 75)
        Me.cmdF1000ResearchSettings.TabIndex = 64
        Me.cmdF1000ResearchSettings.Text = "F1000"
        Me.ttpToolTip.SetToolTip(Me.cmdF1000ResearchSettings, "F1000Research reviews extracted by WA from XML downloaded")
        Me.cmdF1000ResearchSettings.UseVisualStyleBackColor = True
        '
        'gpbTextsPerUser
        '
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserMergeAll)
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserPerFile)
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserDaily)
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserMonthly)
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserOneEver)
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserYearly)
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserWeekly)
        Me.gpbTextsPerUser.Controls.Add(Me.optTextsPerUserUnlimited)
        Me.gpbTextsPerUser.Location = New System.Drawing.Point(12, 1211)
        Me.gpbTextsPerUser.Name = "gpbTextsPerUser"
        Me.gpbTextsPerUser.Size = New System.Drawing.Size(721, 238)
        Me.gpbTextsPerUser.TabIndex = 65
        Me.gpbTextsPerUser.TabStop = False
        Me.gpbTextsPerUser.Text = "Texts per user"
        '
        'optTextsPerUserMergeAll
        '
        Me.optTextsPerUserMergeAll.AutoSize = True
        Me.optTextsPerUserMergeAll.Location = New System.Drawing.Point(384, 190)
        Me.optTextsPerUserMergeAll.Name = "optTextsPerUserMergeAll"
        Me.optTextsPerUserMergeAll.Size = New System.Drawing.Size(338, 29)
        Me.optTextsPerUserMergeAll.TabIndex = 8
        Me.optTextsPerUserMergeAll.Text = "Merge all texts from same user"
        Me.ttpToolTip.SetToolTip(Me.optTextsPerUserMergeAll, resources.GetString("optTextsPerUserMergeAll.ToolTip"))
        Me.optTextsPerUserMergeAll.UseVisualStyleBackColor = True
        '
        'optTextsPerUserPerFile
        '
        Me.optTextsPerUserPerFile.AutoSize = True
        Me.optTextsPerUserPerFile.Location = New System.Drawing.Point(19, 190)
        Me.optTextsPerUserPerFile.Name = "optTextsPerUserPerFile"
        Me.optTextsPerUserPerFile.Size = New System.Drawing.Size(333, 29)
        Me.optTextsPerUserPerFile.TabIndex = 7
        Me.optTextsPerUserPerFile.Text = "One text per user per input file"
        Me.optTextsPerUserPerFile.UseVisualStyleBackColor = True
        '
        'optTextsPerUserDaily
        '
        Me.optTextsPerUserDaily.AutoSize = True
        Me.optTextsPerUserDaily.Location = New System.Drawing.Point(19, 89)
        Me.optTextsPerUserDaily.Name = "optTextsPerUserDaily"
        Me.optTextsPerUserDaily.Size = New System.Drawing.Size(287, 29)
        Me.optTextsPerUserDaily.TabIndex = 6
        Me.optTextsPerUserDaily.Text = "One text per day per user"
        Me.optTextsPerUserDaily.UseVisualStyleBackColor = True
        '
        'optTextsPerUserMonthly
        '
        Me.optTextsPerUserMonthly.AutoSize = True
        Me.optTextsPerUserMonthly.Location = New System.Drawing.Point(384, 45)
        Me.optTextsPerUserMonthly.Name = "optTextsPerUserMonthly"
        Me.optTextsPerUserMonthly.Size = New System.Drawing.Size(311, 29)
        Me.optTextsPerUserMonthly.TabIndex = 5
        Me.optTextsPerUserMonthly.Text = "One text per month per user"
        Me.optTextsPerUserMonthly.UseVisualStyleBackColor = True
        '
        'optTextsPerUserOneEver
        '
        Me.optTextsPerUserOneEver.AutoSize = True
        Me.optTextsPerUserOneEver.Location = New System.Drawing.Point(384, 140)
        Me.optTextsPerUserOneEver.Name = "optTextsPerUserOneEver"
        Me.optTextsPerUserOneEver.Size = New System.Drawing.Size(257, 29)
        Me.optTextsPerUserOneEver.TabIndex = 4
        Me.optTextsPerUserOneEver.Text = "One text ever per user"
        Me.optTextsPerUserOneEver.UseVisualStyleBackColor = True
        '
        'optTextsPerUserYearly
        '
        Me.optTextsPerUserYearly.AutoSize = True
        Me.optTextsPerUserYearly.Location = New System.Drawing.Point(384, 89)
        Me.optTextsPerUserYearly.Name = "optTextsPerUserYearly"
        Me.optTextsPerUserYearly.Size = New System.Drawing.Size(294, 29)
        Me.optTextsPerUserYearly.TabIndex = 2
        Me.optTextsPerUserYearly.Text = "One text per year per user"
        Me.optTextsPerUserYearly.UseVisualStyleBackColor = True
        '
        'optTextsPerUserWeekly
        '
        Me.optTextsPerUserWeekly.AutoSize = True
        Me.optTextsPerUserWeekly.Location = New System.Drawing.Point(19, 140)
        Me.optTextsPerUserWeekly.Name = "optTextsPerUserWeekly"
        Me.optTextsPerUserWeekly.Size = New System.Drawing.Size(302, 29)
        Me.optTextsPerUserWeekly.TabIndex = 1
        Me.optTextsPerUserWeekly.Text = "One text per week per user"
        Me.optTextsPerUserWeekly.UseVisualStyleBackColor = True
        '
        'optTextsPerUserUnlimited
        '
        Me.optTextsPerUserUnlimited.AutoSize = True
        Me.optTextsPerUserUnlimited.Checked = True
        Me.optTextsPerUserUnlimited.Location = New System.Drawing.Point(19, 45)
        Me.optTextsPerUserUnlimited.Name = "optTextsPerUserUnlimited"
        Me.optTextsPerUserUnlimited.Size = New System.Drawing.Size(269, 29)
        Me.optTextsPerUserUnlimited.TabIndex = 0
        Me.optTextsPerUserUnlimited.TabStop = True
        Me.optTextsPerUserUnlimited.Text = "Unlimited texts per user"
        Me.optTextsPerUserUnlimited.UseVisualStyleBackColor = True
        '
        'cmdUsers
        '
        Me.cmdUsers.Location = New System.Drawing.Point(806, 413)
        Me.cmdUsers.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdUsers.Name = "cmdUsers"
        Me.cmdUsers.Size = New System.Drawing.Size(92, 75)
        Me.cmdUsers.TabIndex = 66
        Me.cmdUsers.Text = "Users"
        Me.ttpToolTip.SetToolTip(Me.cmdUsers, "Click this if reading a file of Twitter profile descriptions.")
        Me.cmdUsers.UseVisualStyleBackColor = True
        '
        'chkJapanese
        '
        Me.chkJapanese.AutoSize = True
        Me.chkJapanese.Location = New System.Drawing.Point(668, 638)
        Me.chkJapanese.Name = "chkJapanese"
        Me.chkJapanese.Size = New System.Drawing.Size(248, 29)
        Me.chkJapanese.TabIndex = 68
        Me.chkJapanese.Text = "日本語 Japanese text"
        Me.ttpToolTip.SetToolTip(Me.chkJapanese, "Checking this causes a Java segmenter to run on the data to split the text into w" &
        "ords.")
        Me.chkJapanese.UseVisualStyleBackColor = True
        '
        'chkChinese
        '
        Me.chkChinese.AutoSize = True
        Me.chkChinese.Location = New System.Drawing.Point(668, 673)
        Me.chkChinese.Name = "chkChinese"
        Me.chkChinese.Size = New System.Drawing.Size(212, 29)
        Me.chkChinese.TabIndex = 73
        Me.chkChinese.Text = "中文 Chinese text"
        Me.ttpToolTip.SetToolTip(Me.chkChinese, "Checking this causes a Java segmenter to run on the data to split the text into w" &
        "ords.")
        Me.chkChinese.UseVisualStyleBackColor = True
        '
        'cmdQuit
        '
        Me.cmdQuit.Location = New System.Drawing.Point(1575, 1103)
        Me.cmdQuit.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(144, 87)
        Me.cmdQuit.TabIndex = 67
        Me.cmdQuit.Text = "Quit"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(902, 1323)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(419, 25)
        Me.Label13.TabIndex = 69
        Me.Label13.Text = "If >-1, exclude tweets with more #hashtags"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(902, 1365)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(446, 25)
        Me.Label14.TabIndex = 70
        Me.Label14.Text = "If >-1, exclude tweets with more @usernames"
        '
        'txtMaxHashes
        '
        Me.txtMaxHashes.Location = New System.Drawing.Point(826, 1320)
        Me.txtMaxHashes.Name = "txtMaxHashes"
        Me.txtMaxHashes.Size = New System.Drawing.Size(54, 31)
        Me.txtMaxHashes.TabIndex = 71
        Me.txtMaxHashes.Text = "-1"
        '
        'txtMaxAts
        '
        Me.txtMaxAts.Location = New System.Drawing.Point(826, 1362)
        Me.txtMaxAts.Name = "txtMaxAts"
        Me.txtMaxAts.Size = New System.Drawing.Size(54, 31)
        Me.txtMaxAts.TabIndex = 72
        Me.txtMaxAts.Text = "-1"
        '
        'frmMozdehConversionOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1957, 1468)
        Me.Controls.Add(Me.chkChinese)
        Me.Controls.Add(Me.txtMaxAts)
        Me.Controls.Add(Me.txtMaxHashes)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.chkJapanese)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdUsers)
        Me.Controls.Add(Me.gpbTextsPerUser)
        Me.Controls.Add(Me.cmdF1000ResearchSettings)
        Me.Controls.Add(Me.lblAboutLabels)
        Me.Controls.Add(Me.chkUseFilenamesAsLabels)
        Me.Controls.Add(Me.chkConversionOptionsAddLabelToAuthorURL)
        Me.Controls.Add(Me.chkConversionOptionsAddLabelToUsername)
        Me.Controls.Add(Me.chkIgnoreSentiment)
        Me.Controls.Add(Me.cmdJKSettings)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cmdRalrodorSettings)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtGenderColumn)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtLastDate)
        Me.Controls.Add(Me.txtFirstDate)
        Me.Controls.Add(Me.mcdCalendarPick)
        Me.Controls.Add(Me.lblLabelExamples)
        Me.Controls.Add(Me.cmdTripAdvisorSettings)
        Me.Controls.Add(Me.txtExtraInfoCol2)
        Me.Controls.Add(Me.txtExtraInfoCol1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdTwitterSettings)
        Me.Controls.Add(Me.cmdPatents)
        Me.Controls.Add(Me.cboDataType)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtTweetersToExtract)
        Me.Controls.Add(Me.lblLabelCaption)
        Me.Controls.Add(Me.txtLabelsToExtract)
        Me.Controls.Add(Me.chkIgnoreTweetsWithDifferentLabel)
        Me.Controls.Add(Me.chkFilterByYear)
        Me.Controls.Add(Me.txtFirstYear)
        Me.Controls.Add(Me.txtLastYear)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkTruncateQueriesAtFirstAmpersand)
        Me.Controls.Add(Me.gpbxFiltering)
        Me.Controls.Add(Me.txtTweetRetweetCol)
        Me.Controls.Add(Me.txtAuthorIDorURLCol)
        Me.Controls.Add(Me.txtTweetAuthorCol)
        Me.Controls.Add(Me.txtTweetDateCol)
        Me.Controls.Add(Me.txtTweetTextCol)
        Me.Controls.Add(Me.txtTweetLabelCol)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblTweetNameCol)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblTweetRetweetCol)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.lblFileColumnsInfo)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "frmMozdehConversionOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Mozdeh Conversion Options"
        Me.gpbxFiltering.ResumeLayout(False)
        Me.gpbxFiltering.PerformLayout()
        Me.gpbTextsPerUser.ResumeLayout(False)
        Me.gpbTextsPerUser.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFileColumnsInfo As System.Windows.Forms.Label
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTweetRetweetCol As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblTweetNameCol As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtTweetLabelCol As System.Windows.Forms.TextBox
    Friend WithEvents txtTweetTextCol As System.Windows.Forms.TextBox
    Friend WithEvents txtTweetDateCol As System.Windows.Forms.TextBox
    Friend WithEvents txtTweetAuthorCol As System.Windows.Forms.TextBox
    Friend WithEvents txtAuthorIDorURLCol As System.Windows.Forms.TextBox
    Friend WithEvents txtTweetRetweetCol As System.Windows.Forms.TextBox
    Friend WithEvents gpbxFiltering As System.Windows.Forms.GroupBox
    Friend WithEvents optFilterIdenticalTweetsFromSameTweeter As System.Windows.Forms.RadioButton
    Friend WithEvents optFilterIdenticalTweets As System.Windows.Forms.RadioButton
    Friend WithEvents chkTruncateQueriesAtFirstAmpersand As System.Windows.Forms.CheckBox
    Friend WithEvents optDontFilterTweets As System.Windows.Forms.RadioButton
    Friend WithEvents chkRemoveAtNames As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveLinks As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveHashtags As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLastYear As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstYear As System.Windows.Forms.TextBox
    Friend WithEvents chkFilterByYear As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreTweetsWithDifferentLabel As System.Windows.Forms.CheckBox
    Friend WithEvents txtLabelsToExtract As System.Windows.Forms.TextBox
    Friend WithEvents lblLabelCaption As System.Windows.Forms.Label
    Friend WithEvents txtTweetersToExtract As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboDataType As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPatents As System.Windows.Forms.Button
    Friend WithEvents cmdTwitterSettings As System.Windows.Forms.Button
    Friend WithEvents txtExtraInfoCol1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtExtraInfoCol2 As System.Windows.Forms.TextBox
    Friend WithEvents cmdTripAdvisorSettings As System.Windows.Forms.Button
    Friend WithEvents lblLabelExamples As System.Windows.Forms.Label
    Friend WithEvents chkRemovePostsWhenLongerVersionOfSamePost As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtLastDate As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstDate As System.Windows.Forms.TextBox
    Friend WithEvents mcdCalendarPick As System.Windows.Forms.MonthCalendar
    Friend WithEvents txtGenderColumn As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmdRalrodorSettings As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmdJKSettings As System.Windows.Forms.Button
    Friend WithEvents chkIgnoreSentiment As System.Windows.Forms.CheckBox
    Friend WithEvents chkConversionOptionsAddLabelToUsername As System.Windows.Forms.CheckBox
    Friend WithEvents chkConversionOptionsAddLabelToAuthorURL As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseFilenamesAsLabels As System.Windows.Forms.CheckBox
    Friend WithEvents lblAboutLabels As System.Windows.Forms.Label
    Friend WithEvents cmdF1000ResearchSettings As System.Windows.Forms.Button
    Friend WithEvents gpbTextsPerUser As System.Windows.Forms.GroupBox
    Friend WithEvents optTextsPerUserDaily As System.Windows.Forms.RadioButton
    Friend WithEvents optTextsPerUserMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents optTextsPerUserOneEver As System.Windows.Forms.RadioButton
    Friend WithEvents optTextsPerUserYearly As System.Windows.Forms.RadioButton
    Friend WithEvents optTextsPerUserWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents optTextsPerUserUnlimited As System.Windows.Forms.RadioButton
    Friend WithEvents optTextsPerUserPerFile As System.Windows.Forms.RadioButton
    Friend WithEvents cmdUsers As System.Windows.Forms.Button
    Friend WithEvents ttpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents chkJapanese As System.Windows.Forms.CheckBox
    Friend WithEvents optTextsPerUserMergeAll As RadioButton
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents txtMaxHashes As TextBox
    Friend WithEvents txtMaxAts As TextBox
    Friend WithEvents chkChinese As CheckBox
End Class
