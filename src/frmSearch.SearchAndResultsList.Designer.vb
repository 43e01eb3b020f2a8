Partial Class frmSearch
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearch))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend3 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.txtWordFrequencyOfMatches = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtMaxFreqForWordCounts = New System.Windows.Forms.TextBox()
        Me.txtMinFreqForWordCounts = New System.Windows.Forms.TextBox()
        Me.cmdWordFrequenciesForAllMatches = New System.Windows.Forms.Button()
        Me.cmdLoadWordFrequencyReferenceSet = New System.Windows.Forms.Button()
        Me.cmdCalculateCowordFrequenciesFromFile = New System.Windows.Forms.Button()
        Me.cmdMarkVisibleSearchResultsAsSpam = New System.Windows.Forms.Button()
        Me.cmdMarkVisibleSearchResultsAsNotSpam = New System.Windows.Forms.Button()
        Me.txtFeedIDToMatch = New System.Windows.Forms.TextBox()
        Me.gpbSentiment = New System.Windows.Forms.GroupBox()
        Me.lblMinPos = New System.Windows.Forms.Label()
        Me.lblMinNeg = New System.Windows.Forms.Label()
        Me.lblMaxNeg = New System.Windows.Forms.Label()
        Me.lblMaxPos = New System.Windows.Forms.Label()
        Me.cmdAnySentiment = New System.Windows.Forms.Button()
        Me.cmdObjective = New System.Windows.Forms.Button()
        Me.cmdNegativeSentiment = New System.Windows.Forms.Button()
        Me.txtMinNeg = New System.Windows.Forms.TextBox()
        Me.txtMaxPos = New System.Windows.Forms.TextBox()
        Me.txtMaxNeg = New System.Windows.Forms.TextBox()
        Me.cmdPositiveSentiment = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.lblNegativeSentiment = New System.Windows.Forms.Label()
        Me.lblPositiveSentiment = New System.Windows.Forms.Label()
        Me.txtMinPos = New System.Windows.Forms.TextBox()
        Me.cboGender = New System.Windows.Forms.ComboBox()
        Me.txtURLPart = New System.Windows.Forms.TextBox()
        Me.lblReposts = New System.Windows.Forms.Label()
        Me.txtMinTweetsToExcludeTweeter = New System.Windows.Forms.TextBox()
        Me.cboFeedTypeName = New System.Windows.Forms.ComboBox()
        Me.chkSaveToFileRandom = New System.Windows.Forms.CheckBox()
        Me.chkLengthBalanceReferenceSet = New System.Windows.Forms.CheckBox()
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts = New System.Windows.Forms.CheckBox()
        Me.cmdWATA = New System.Windows.Forms.Button()
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets = New System.Windows.Forms.CheckBox()
        Me.chkUseYatesCorrectionForChisquared = New System.Windows.Forms.CheckBox()
        Me.lblRestrictToLabelAuthors = New System.Windows.Forms.Label()
        Me.chkOnlyIncludeTimestampComments = New System.Windows.Forms.CheckBox()
        Me.chkSearchByVideo = New System.Windows.Forms.CheckBox()
        Me.txtMinCommentsToListVideo = New System.Windows.Forms.TextBox()
        Me.chkShowRawFeed = New System.Windows.Forms.CheckBox()
        Me.cmdPrevious = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.txtSnippet = New System.Windows.Forms.TextBox()
        Me.lstFeedItems = New System.Windows.Forms.ListBox()
        Me.sfdSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.gpbxWordFrequencies = New System.Windows.Forms.GroupBox()
        Me.chkIgnoreHashtags = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreAts = New System.Windows.Forms.CheckBox()
        Me.optWordFreqListByChisquare = New System.Windows.Forms.RadioButton()
        Me.optWordFreqListByProjectDiffPZ = New System.Windows.Forms.RadioButton()
        Me.optWordFreqListByFreq = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtWordsToShow = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pbProgressBar = New System.Windows.Forms.ProgressBar()
        Me.lklblMozdehHelp = New System.Windows.Forms.LinkLabel()
        Me.cboSortBy = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.lnkResourceLink = New System.Windows.Forms.LinkLabel()
        Me.lblSubProject = New System.Windows.Forms.Label()
        Me.chtSentiment = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chtRetweets = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chtPosNeg = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.tabCowordComparisons = New System.Windows.Forms.TabPage()
        Me.chkAssociationMiningMaleVsFemale = New System.Windows.Forms.CheckBox()
        Me.chkOnlyTestConsecutiveWordPairs = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cmdCalculateCowordFrequencies = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtCowordList = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.tabSpam = New System.Windows.Forms.TabPage()
        Me.cmdMakeSpamFreeNewProject = New System.Windows.Forms.Button()
        Me.cmdMarkDuplicateTweetsAsSpam = New System.Windows.Forms.Button()
        Me.cmdHowManySpam = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmdMakeSpamFreeSubproject = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.optShowAllTweetsInResultsBox = New System.Windows.Forms.RadioButton()
        Me.optHideNonspamFromSearchResults = New System.Windows.Forms.RadioButton()
        Me.optHideSpamFromSearchResults = New System.Windows.Forms.RadioButton()
        Me.cmdMarkSearchResultsAsNotSpam = New System.Windows.Forms.Button()
        Me.cmdMarkSearchResultsAsSpam = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblSpamWarning = New System.Windows.Forms.Label()
        Me.lblSpamMessage = New System.Windows.Forms.Label()
        Me.optNoSpamRegisterClickedSearchResults = New System.Windows.Forms.RadioButton()
        Me.optRegisterClickedSearchResultsAsNotSpam = New System.Windows.Forms.RadioButton()
        Me.optRegisterClickedSearchResultsAsSpam = New System.Windows.Forms.RadioButton()
        Me.cmdMarkAllTweetsInProjectAsNotSpam = New System.Windows.Forms.Button()
        Me.cmdMarkProjectAsSpam = New System.Windows.Forms.Button()
        Me.cmdLoadSpamList = New System.Windows.Forms.Button()
        Me.cmdSaveSpamList = New System.Windows.Forms.Button()
        Me.tabSave = New System.Windows.Forms.TabPage()
        Me.txtRandomTweetsToSave = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtMinFreqForFreqList = New System.Windows.Forms.TextBox()
        Me.chkShowOriginalText = New System.Windows.Forms.CheckBox()
        Me.chkMakeListOfMatchFrequencies = New System.Windows.Forms.CheckBox()
        Me.chkSaveWordFreqs = New System.Windows.Forms.CheckBox()
        Me.chkMakeSubproject = New System.Windows.Forms.CheckBox()
        Me.chkMakeNewProjectFromItems = New System.Windows.Forms.CheckBox()
        Me.chkSaveToFile = New System.Windows.Forms.CheckBox()
        Me.tabAdvancedSearch = New System.Windows.Forms.TabPage()
        Me.lblVideoId = New System.Windows.Forms.Label()
        Me.txtVideoId = New System.Windows.Forms.TextBox()
        Me.lblMinComments = New System.Windows.Forms.Label()
        Me.lblUserCountry = New System.Windows.Forms.Label()
        Me.cboUserCountry = New System.Windows.Forms.ComboBox()
        Me.lblAdvancedHelp = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboTweeterTweets = New System.Windows.Forms.ComboBox()
        Me.chkExcludeMatchingTweeters = New System.Windows.Forms.CheckBox()
        Me.txtNumberOfResultsToShow = New System.Windows.Forms.TextBox()
        Me.txtFirstFeedToShow = New System.Windows.Forms.TextBox()
        Me.chkTweetedByLabelTweeter = New System.Windows.Forms.CheckBox()
        Me.gpbCitations = New System.Windows.Forms.GroupBox()
        Me.txtMaxCitations = New System.Windows.Forms.TextBox()
        Me.txtMinCitations = New System.Windows.Forms.TextBox()
        Me.lblUsernameURL = New System.Windows.Forms.Label()
        Me.lblGender = New System.Windows.Forms.Label()
        Me.chkFilterOutDuplicates = New System.Windows.Forms.CheckBox()
        Me.chkHideHashtagsAndAts = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboSubProject = New System.Windows.Forms.ComboBox()
        Me.optUseFirstItemDate = New System.Windows.Forms.RadioButton()
        Me.chkHideBlankResults = New System.Windows.Forms.CheckBox()
        Me.chkReportOneMatchPerFeedPerDay = New System.Windows.Forms.CheckBox()
        Me.optUseFirstItemID = New System.Windows.Forms.RadioButton()
        Me.cboFirstDate = New System.Windows.Forms.ComboBox()
        Me.lblRestrictToThisUserId = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tctlSearchOptions = New System.Windows.Forms.TabControl()
        Me.chkAutomaticallyUpdateListWithNewQueries = New System.Windows.Forms.CheckBox()
        Me.lblGraphsOutOfPosition = New System.Windows.Forms.Label()
        Me.gpbSentiment.SuspendLayout()
        Me.gpbxWordFrequencies.SuspendLayout()
        CType(Me.chtSentiment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chtRetweets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chtPosNeg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCowordComparisons.SuspendLayout()
        Me.tabSpam.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabSave.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabAdvancedSearch.SuspendLayout()
        Me.gpbCitations.SuspendLayout()
        Me.tctlSearchOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(1153, 24)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(204, 98)
        Me.cmdSearch.TabIndex = 1
        Me.cmdSearch.Text = "Search"
        Me.ToolTip1.SetToolTip(Me.cmdSearch, "Searches for items matching the search text")
        Me.cmdSearch.UseVisualStyleBackColor = False
        '
        'txtSearch
        '
        Me.txtSearch.AcceptsReturn = True
        Me.txtSearch.BackColor = System.Drawing.SystemColors.Window
        Me.txtSearch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearch.Location = New System.Drawing.Point(11, 14)
        Me.txtSearch.MaxLength = 0
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearch.Size = New System.Drawing.Size(1130, 32)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = "[click to enter query]"
        Me.ToolTip1.SetToolTip(Me.txtSearch, "Can also search for a single complete phrase")
        '
        'txtWordFrequencyOfMatches
        '
        Me.txtWordFrequencyOfMatches.Location = New System.Drawing.Point(2047, 1089)
        Me.txtWordFrequencyOfMatches.Multiline = True
        Me.txtWordFrequencyOfMatches.Name = "txtWordFrequencyOfMatches"
        Me.txtWordFrequencyOfMatches.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWordFrequencyOfMatches.Size = New System.Drawing.Size(1218, 510)
        Me.txtWordFrequencyOfMatches.TabIndex = 36
        Me.txtWordFrequencyOfMatches.Text = "[Relatively high frequency words in search matches]"
        Me.ToolTip1.SetToolTip(Me.txtWordFrequencyOfMatches, resources.GetString("txtWordFrequencyOfMatches.ToolTip"))
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(2047, 1056)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(563, 25)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "Words most associating with the current search and filters"
        Me.ToolTip1.SetToolTip(Me.Label12, "Subprojects are ignored for this")
        '
        'txtMaxFreqForWordCounts
        '
        Me.txtMaxFreqForWordCounts.Location = New System.Drawing.Point(12, 81)
        Me.txtMaxFreqForWordCounts.Name = "txtMaxFreqForWordCounts"
        Me.txtMaxFreqForWordCounts.Size = New System.Drawing.Size(90, 32)
        Me.txtMaxFreqForWordCounts.TabIndex = 50
        Me.txtMaxFreqForWordCounts.Text = "10000"
        Me.ToolTip1.SetToolTip(Me.txtMaxFreqForWordCounts, "Lower limits increase the speed of word frequency match checking")
        '
        'txtMinFreqForWordCounts
        '
        Me.txtMinFreqForWordCounts.Location = New System.Drawing.Point(10, 31)
        Me.txtMinFreqForWordCounts.Name = "txtMinFreqForWordCounts"
        Me.txtMinFreqForWordCounts.Size = New System.Drawing.Size(92, 32)
        Me.txtMinFreqForWordCounts.TabIndex = 45
        Me.txtMinFreqForWordCounts.Text = "10"
        Me.ToolTip1.SetToolTip(Me.txtMinFreqForWordCounts, resources.GetString("txtMinFreqForWordCounts.ToolTip"))
        '
        'cmdWordFrequenciesForAllMatches
        '
        Me.cmdWordFrequenciesForAllMatches.Location = New System.Drawing.Point(12, 310)
        Me.cmdWordFrequenciesForAllMatches.Name = "cmdWordFrequenciesForAllMatches"
        Me.cmdWordFrequenciesForAllMatches.Size = New System.Drawing.Size(298, 88)
        Me.cmdWordFrequenciesForAllMatches.TabIndex = 62
        Me.cmdWordFrequenciesForAllMatches.Text = "Mine associations for search and filters (slow)"
        Me.ToolTip1.SetToolTip(Me.cmdWordFrequenciesForAllMatches, "VERY slow on large projects if a subproject is selected")
        Me.cmdWordFrequenciesForAllMatches.UseVisualStyleBackColor = True
        '
        'cmdLoadWordFrequencyReferenceSet
        '
        Me.cmdLoadWordFrequencyReferenceSet.Location = New System.Drawing.Point(326, 310)
        Me.cmdLoadWordFrequencyReferenceSet.Name = "cmdLoadWordFrequencyReferenceSet"
        Me.cmdLoadWordFrequencyReferenceSet.Size = New System.Drawing.Size(240, 90)
        Me.cmdLoadWordFrequencyReferenceSet.TabIndex = 59
        Me.cmdLoadWordFrequencyReferenceSet.Text = "Load Word Freq. List Reference Set"
        Me.ToolTip1.SetToolTip(Me.cmdLoadWordFrequencyReferenceSet, "If a reference set is loaded then this is used instead of the word frequencies fo" &
        "r the project. A default UK/Ireland set can also be loaded")
        Me.cmdLoadWordFrequencyReferenceSet.UseVisualStyleBackColor = True
        '
        'cmdCalculateCowordFrequenciesFromFile
        '
        Me.cmdCalculateCowordFrequenciesFromFile.Location = New System.Drawing.Point(1000, 192)
        Me.cmdCalculateCowordFrequenciesFromFile.Name = "cmdCalculateCowordFrequenciesFromFile"
        Me.cmdCalculateCowordFrequenciesFromFile.Size = New System.Drawing.Size(500, 46)
        Me.cmdCalculateCowordFrequenciesFromFile.TabIndex = 8
        Me.cmdCalculateCowordFrequenciesFromFile.Text = "Compare words matching queries in file"
        Me.ToolTip1.SetToolTip(Me.cmdCalculateCowordFrequenciesFromFile, "This works as the button on its right except that it repeats the action for each " &
        "line in a file. Also, specifying %x% at the START of any line of the file loads " &
        "x into the label box.")
        Me.cmdCalculateCowordFrequenciesFromFile.UseVisualStyleBackColor = True
        '
        'cmdMarkVisibleSearchResultsAsSpam
        '
        Me.cmdMarkVisibleSearchResultsAsSpam.Location = New System.Drawing.Point(1678, 21)
        Me.cmdMarkVisibleSearchResultsAsSpam.Name = "cmdMarkVisibleSearchResultsAsSpam"
        Me.cmdMarkVisibleSearchResultsAsSpam.Size = New System.Drawing.Size(284, 71)
        Me.cmdMarkVisibleSearchResultsAsSpam.TabIndex = 8
        Me.cmdMarkVisibleSearchResultsAsSpam.Text = "Mark visible search results as Spam"
        Me.ToolTip1.SetToolTip(Me.cmdMarkVisibleSearchResultsAsSpam, "This applies only to the search matches in the box above and not to matches not s" &
        "hown.")
        Me.cmdMarkVisibleSearchResultsAsSpam.UseVisualStyleBackColor = True
        '
        'cmdMarkVisibleSearchResultsAsNotSpam
        '
        Me.cmdMarkVisibleSearchResultsAsNotSpam.Location = New System.Drawing.Point(1382, 21)
        Me.cmdMarkVisibleSearchResultsAsNotSpam.Name = "cmdMarkVisibleSearchResultsAsNotSpam"
        Me.cmdMarkVisibleSearchResultsAsNotSpam.Size = New System.Drawing.Size(284, 71)
        Me.cmdMarkVisibleSearchResultsAsNotSpam.TabIndex = 9
        Me.cmdMarkVisibleSearchResultsAsNotSpam.Text = "Mark visible search results as Not Spam"
        Me.ToolTip1.SetToolTip(Me.cmdMarkVisibleSearchResultsAsNotSpam, "This applies only to the search matches in the box above and not to matches not s" &
        "hown.")
        Me.cmdMarkVisibleSearchResultsAsNotSpam.UseVisualStyleBackColor = True
        '
        'txtFeedIDToMatch
        '
        Me.txtFeedIDToMatch.AcceptsReturn = True
        Me.txtFeedIDToMatch.BackColor = System.Drawing.SystemColors.Window
        Me.txtFeedIDToMatch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFeedIDToMatch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFeedIDToMatch.ForeColor = System.Drawing.Color.Red
        Me.txtFeedIDToMatch.Location = New System.Drawing.Point(12, 240)
        Me.txtFeedIDToMatch.MaxLength = 0
        Me.txtFeedIDToMatch.Name = "txtFeedIDToMatch"
        Me.txtFeedIDToMatch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFeedIDToMatch.Size = New System.Drawing.Size(108, 32)
        Me.txtFeedIDToMatch.TabIndex = 45
        Me.ToolTip1.SetToolTip(Me.txtFeedIDToMatch, "Ignored if blank or zero")
        '
        'gpbSentiment
        '
        Me.gpbSentiment.Controls.Add(Me.lblMinPos)
        Me.gpbSentiment.Controls.Add(Me.lblMinNeg)
        Me.gpbSentiment.Controls.Add(Me.lblMaxNeg)
        Me.gpbSentiment.Controls.Add(Me.lblMaxPos)
        Me.gpbSentiment.Controls.Add(Me.cmdAnySentiment)
        Me.gpbSentiment.Controls.Add(Me.cmdObjective)
        Me.gpbSentiment.Controls.Add(Me.cmdNegativeSentiment)
        Me.gpbSentiment.Controls.Add(Me.txtMinNeg)
        Me.gpbSentiment.Controls.Add(Me.txtMaxPos)
        Me.gpbSentiment.Controls.Add(Me.txtMaxNeg)
        Me.gpbSentiment.Controls.Add(Me.cmdPositiveSentiment)
        Me.gpbSentiment.Controls.Add(Me.Label28)
        Me.gpbSentiment.Controls.Add(Me.lblNegativeSentiment)
        Me.gpbSentiment.Controls.Add(Me.lblPositiveSentiment)
        Me.gpbSentiment.Controls.Add(Me.txtMinPos)
        Me.gpbSentiment.Location = New System.Drawing.Point(1102, 240)
        Me.gpbSentiment.Name = "gpbSentiment"
        Me.gpbSentiment.Size = New System.Drawing.Size(858, 108)
        Me.gpbSentiment.TabIndex = 48
        Me.gpbSentiment.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gpbSentiment, "Sentiment scores provided by SentiStrength http://sentiment-scores.example")
        '
        'lblMinPos
        '
        Me.lblMinPos.AutoSize = True
        Me.lblMinPos.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMinPos.Location = New System.Drawing.Point(56, 52)
        Me.lblMinPos.Name = "lblMinPos"
        Me.lblMinPos.Size = New System.Drawing.Size(50, 42)
        Me.lblMinPos.TabIndex = 13
        Me.lblMinPos.Text = "K"
        '
        'lblMinNeg
        '
        Me.lblMinNeg.AutoSize = True
        Me.lblMinNeg.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMinNeg.Location = New System.Drawing.Point(408, 52)
        Me.lblMinNeg.Name = "lblMinNeg"
        Me.lblMinNeg.Size = New System.Drawing.Size(50, 42)
        Me.lblMinNeg.TabIndex = 13
        Me.lblMinNeg.Text = "K"
        '
        'lblMaxNeg
        '
        Me.lblMaxNeg.AutoSize = True
        Me.lblMaxNeg.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMaxNeg.Location = New System.Drawing.Point(558, 52)
        Me.lblMaxNeg.Name = "lblMaxNeg"
        Me.lblMaxNeg.Size = New System.Drawing.Size(50, 42)
        Me.lblMaxNeg.TabIndex = 12
        Me.lblMaxNeg.Text = "L"
        '
        'lblMaxPos
        '
        Me.lblMaxPos.AutoSize = True
        Me.lblMaxPos.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMaxPos.Location = New System.Drawing.Point(208, 52)
        Me.lblMaxPos.Name = "lblMaxPos"
        Me.lblMaxPos.Size = New System.Drawing.Size(50, 42)
        Me.lblMaxPos.TabIndex = 12
        Me.lblMaxPos.Text = "J"
        '
        'cmdAnySentiment
        '
        Me.cmdAnySentiment.Location = New System.Drawing.Point(806, 23)
        Me.cmdAnySentiment.Name = "cmdAnySentiment"
        Me.cmdAnySentiment.Size = New System.Drawing.Size(44, 39)
        Me.cmdAnySentiment.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.cmdAnySentiment, "Any sentiment - no restrictions")
        Me.cmdAnySentiment.UseVisualStyleBackColor = True
        '
        'cmdObjective
        '
        Me.cmdObjective.Location = New System.Drawing.Point(756, 21)
        Me.cmdObjective.Name = "cmdObjective"
        Me.cmdObjective.Size = New System.Drawing.Size(44, 39)
        Me.cmdObjective.TabIndex = 9
        Me.cmdObjective.Text = "0"
        Me.ToolTip1.SetToolTip(Me.cmdObjective, "Objective: No positive or negative sentiment")
        Me.cmdObjective.UseVisualStyleBackColor = True
        '
        'cmdNegativeSentiment
        '
        Me.cmdNegativeSentiment.Location = New System.Drawing.Point(712, 21)
        Me.cmdNegativeSentiment.Name = "cmdNegativeSentiment"
        Me.cmdNegativeSentiment.Size = New System.Drawing.Size(44, 39)
        Me.cmdNegativeSentiment.TabIndex = 8
        Me.cmdNegativeSentiment.Text = "-"
        Me.ToolTip1.SetToolTip(Me.cmdNegativeSentiment, "Moderate or strong negative sentiment; weak or no positive sentiment")
        Me.cmdNegativeSentiment.UseVisualStyleBackColor = True
        '
        'txtMinNeg
        '
        Me.txtMinNeg.Location = New System.Drawing.Point(386, 23)
        Me.txtMinNeg.Name = "txtMinNeg"
        Me.txtMinNeg.Size = New System.Drawing.Size(32, 32)
        Me.txtMinNeg.TabIndex = 3
        Me.txtMinNeg.Text = "1"
        Me.ToolTip1.SetToolTip(Me.txtMinNeg, "Negative sentiment is measured on a scale of 1 (no negative sentiment) to 5 (very" &
        " strong negative sentiment)")
        '
        'txtMaxPos
        '
        Me.txtMaxPos.Location = New System.Drawing.Point(252, 23)
        Me.txtMaxPos.Name = "txtMaxPos"
        Me.txtMaxPos.Size = New System.Drawing.Size(32, 32)
        Me.txtMaxPos.TabIndex = 1
        Me.txtMaxPos.Text = "5"
        '
        'txtMaxNeg
        '
        Me.txtMaxNeg.Location = New System.Drawing.Point(622, 21)
        Me.txtMaxNeg.Name = "txtMaxNeg"
        Me.txtMaxNeg.Size = New System.Drawing.Size(32, 32)
        Me.txtMaxNeg.TabIndex = 4
        Me.txtMaxNeg.Text = "5"
        '
        'cmdPositiveSentiment
        '
        Me.cmdPositiveSentiment.Location = New System.Drawing.Point(666, 21)
        Me.cmdPositiveSentiment.Name = "cmdPositiveSentiment"
        Me.cmdPositiveSentiment.Size = New System.Drawing.Size(44, 39)
        Me.cmdPositiveSentiment.TabIndex = 7
        Me.cmdPositiveSentiment.Text = "+"
        Me.ToolTip1.SetToolTip(Me.cmdPositiveSentiment, "Moderate or strong positive sentiment; weak or no negative sentiment")
        Me.cmdPositiveSentiment.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(296, 25)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(80, 37)
        Me.Label28.TabIndex = 6
        Me.Label28.Text = "AND"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNegativeSentiment
        '
        Me.lblNegativeSentiment.Location = New System.Drawing.Point(430, 21)
        Me.lblNegativeSentiment.Name = "lblNegativeSentiment"
        Me.lblNegativeSentiment.Size = New System.Drawing.Size(188, 33)
        Me.lblNegativeSentiment.TabIndex = 5
        Me.lblNegativeSentiment.Text = "≤ -ve sentiment ≤"
        '
        'lblPositiveSentiment
        '
        Me.lblPositiveSentiment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPositiveSentiment.Location = New System.Drawing.Point(56, 25)
        Me.lblPositiveSentiment.Name = "lblPositiveSentiment"
        Me.lblPositiveSentiment.Size = New System.Drawing.Size(204, 38)
        Me.lblPositiveSentiment.TabIndex = 2
        Me.lblPositiveSentiment.Text = "≤ +ve sentiment ≤"
        '
        'txtMinPos
        '
        Me.txtMinPos.Location = New System.Drawing.Point(12, 25)
        Me.txtMinPos.Name = "txtMinPos"
        Me.txtMinPos.Size = New System.Drawing.Size(32, 32)
        Me.txtMinPos.TabIndex = 0
        Me.txtMinPos.Text = "1"
        Me.ToolTip1.SetToolTip(Me.txtMinPos, "Positive sentiment is measured on a scale of 1 (no positive sentiment) to 5 (very" &
        " strong positive sentiment)")
        '
        'cboGender
        '
        Me.cboGender.FormattingEnabled = True
        Me.cboGender.Items.AddRange(New Object() {"Any", "Male", "Female", "Nonbinary", "Male or Female", "Male or Female or Nonbinary", "None"})
        Me.cboGender.Location = New System.Drawing.Point(20, 365)
        Me.cboGender.Name = "cboGender"
        Me.cboGender.Size = New System.Drawing.Size(200, 32)
        Me.cboGender.TabIndex = 59
        Me.cboGender.Text = "Any"
        Me.ToolTip1.SetToolTip(Me.cboGender, "Gender is inferred from the first name of the tweeter. ""Any"" includes all tweets," &
        " ""None"" includes tweets for which no gender was found.")
        '
        'txtURLPart
        '
        Me.txtURLPart.ForeColor = System.Drawing.Color.Red
        Me.txtURLPart.Location = New System.Drawing.Point(326, 362)
        Me.txtURLPart.Name = "txtURLPart"
        Me.txtURLPart.Size = New System.Drawing.Size(220, 32)
        Me.txtURLPart.TabIndex = 61
        Me.ToolTip1.SetToolTip(Me.txtURLPart, "Not case sensitive. Separate multiple strings with | symbols.")
        '
        'lblReposts
        '
        Me.lblReposts.Location = New System.Drawing.Point(82, 19)
        Me.lblReposts.Name = "lblReposts"
        Me.lblReposts.Size = New System.Drawing.Size(192, 35)
        Me.lblReposts.TabIndex = 8
        Me.lblReposts.Text = "≤ reposts ≤"
        Me.lblReposts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblReposts, "If the data is academic papers then this is citations")
        '
        'txtMinTweetsToExcludeTweeter
        '
        Me.txtMinTweetsToExcludeTweeter.ForeColor = System.Drawing.Color.Red
        Me.txtMinTweetsToExcludeTweeter.Location = New System.Drawing.Point(1075, 362)
        Me.txtMinTweetsToExcludeTweeter.Name = "txtMinTweetsToExcludeTweeter"
        Me.txtMinTweetsToExcludeTweeter.Size = New System.Drawing.Size(62, 32)
        Me.txtMinTweetsToExcludeTweeter.TabIndex = 64
        Me.ToolTip1.SetToolTip(Me.txtMinTweetsToExcludeTweeter, "Minimum number of posts to exclude author. Set to zero or blank to ignore.")
        '
        'cboFeedTypeName
        '
        Me.cboFeedTypeName.ForeColor = System.Drawing.Color.Red
        Me.cboFeedTypeName.FormattingEnabled = True
        Me.cboFeedTypeName.Location = New System.Drawing.Point(12, 183)
        Me.cboFeedTypeName.Name = "cboFeedTypeName"
        Me.cboFeedTypeName.Size = New System.Drawing.Size(624, 32)
        Me.cboFeedTypeName.TabIndex = 68
        Me.ToolTip1.SetToolTip(Me.cboFeedTypeName, "Delete all text in box to use all topics/labels." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wild cards allowed at the en" &
        "d of a label *" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Separate multiple labels with pipes |")
        '
        'chkSaveToFileRandom
        '
        Me.chkSaveToFileRandom.AutoSize = True
        Me.chkSaveToFileRandom.Location = New System.Drawing.Point(1412, 100)
        Me.chkSaveToFileRandom.Name = "chkSaveToFileRandom"
        Me.chkSaveToFileRandom.Size = New System.Drawing.Size(443, 29)
        Me.chkSaveToFileRandom.TabIndex = 42
        Me.chkSaveToFileRandom.Text = "Save Random Matching Texts to Text File"
        Me.ToolTip1.SetToolTip(Me.chkSaveToFileRandom, "ItemID, Creator" & Global.Microsoft.VisualBasic.ChrW(9) & "URL, Date, Item, Gender")
        Me.chkSaveToFileRandom.UseVisualStyleBackColor = True
        '
        'chkLengthBalanceReferenceSet
        '
        Me.chkLengthBalanceReferenceSet.AutoSize = True
        Me.chkLengthBalanceReferenceSet.Location = New System.Drawing.Point(346, 265)
        Me.chkLengthBalanceReferenceSet.Name = "chkLengthBalanceReferenceSet"
        Me.chkLengthBalanceReferenceSet.Size = New System.Drawing.Size(121, 29)
        Me.chkLengthBalanceReferenceSet.TabIndex = 63
        Me.chkLengthBalanceReferenceSet.Text = "Balance"
        Me.ToolTip1.SetToolTip(Me.chkLengthBalanceReferenceSet, "Length balance reference set so that more common words do not dominate." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "VERY VE" &
        "RY SLOW" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only use this if the lengths of the selected and non-selected" &
        " subsets are very unbalanced.")
        Me.chkLengthBalanceReferenceSet.UseVisualStyleBackColor = True
        '
        'chkAssociationMiningCompareAgainstNonMatchingTexts
        '
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts.AutoSize = True
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts.Location = New System.Drawing.Point(500, 387)
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts.Name = "chkAssociationMiningCompareAgainstNonMatchingTexts"
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts.Size = New System.Drawing.Size(670, 29)
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts.TabIndex = 9
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts.Text = "Compare against non-matching texts for each query (not 4 subpr.)"
        Me.ToolTip1.SetToolTip(Me.chkAssociationMiningCompareAgainstNonMatchingTexts, "One per line in file; Does not work with subprojects")
        Me.chkAssociationMiningCompareAgainstNonMatchingTexts.UseVisualStyleBackColor = True
        '
        'cmdWATA
        '
        Me.cmdWATA.Location = New System.Drawing.Point(1095, 269)
        Me.cmdWATA.Name = "cmdWATA"
        Me.cmdWATA.Size = New System.Drawing.Size(259, 126)
        Me.cmdWATA.TabIndex = 45
        Me.cmdWATA.Text = "WATA: Save Word Association Thematic Analysis text file"
        Me.ToolTip1.SetToolTip(Me.cmdWATA, "The input must be a word association mining results file or a list of words. Outpu" &
        "t will be a file with N texts per word." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The results per word are rand" &
        "omly selected and in a random order.")
        Me.cmdWATA.UseVisualStyleBackColor = True
        '
        'chkAssociationMiningMinFreqIsAcrossTwoSets
        '
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.AutoSize = True
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.Checked = True
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.Location = New System.Drawing.Point(1207, 387)
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.Name = "chkAssociationMiningMinFreqIsAcrossTwoSets"
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.Size = New System.Drawing.Size(388, 29)
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.TabIndex = 10
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.Text = "Check min freq for 2 sets compared"
        Me.ToolTip1.SetToolTip(Me.chkAssociationMiningMinFreqIsAcrossTwoSets, "Check this to ensure that all words compared meet the minimum frequency for the t" &
        "wo sets compared (uncheck for min frequency to be compared overall)")
        Me.chkAssociationMiningMinFreqIsAcrossTwoSets.UseVisualStyleBackColor = True
        '
        'chkUseYatesCorrectionForChisquared
        '
        Me.chkUseYatesCorrectionForChisquared.AutoSize = True
        Me.chkUseYatesCorrectionForChisquared.Checked = True
        Me.chkUseYatesCorrectionForChisquared.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseYatesCorrectionForChisquared.Location = New System.Drawing.Point(346, 223)
        Me.chkUseYatesCorrectionForChisquared.Name = "chkUseYatesCorrectionForChisquared"
        Me.chkUseYatesCorrectionForChisquared.Size = New System.Drawing.Size(142, 29)
        Me.chkUseYatesCorrectionForChisquared.TabIndex = 64
        Me.chkUseYatesCorrectionForChisquared.Text = "Use Yates"
        Me.ToolTip1.SetToolTip(Me.chkUseYatesCorrectionForChisquared, "Use a Yates continuity correction for *all* chisquare calculations." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This includes where n" &
        "o expected value is less than 5, so that the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "results are comparable.")
        Me.chkUseYatesCorrectionForChisquared.UseVisualStyleBackColor = True
        '
        'lblRestrictToLabelAuthors
        '
        Me.lblRestrictToLabelAuthors.Location = New System.Drawing.Point(642, 183)
        Me.lblRestrictToLabelAuthors.Name = "lblRestrictToLabelAuthors"
        Me.lblRestrictToLabelAuthors.Size = New System.Drawing.Size(146, 64)
        Me.lblRestrictToLabelAuthors.TabIndex = 49
        Me.lblRestrictToLabelAuthors.Text = "Restrict to label authors"
        Me.ToolTip1.SetToolTip(Me.lblRestrictToLabelAuthors, "Case sensitive, unreliable." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Each user is assigned the label of the first matc" &
        "hing post, so all their posts have the same label (for speed). This makes the La" &
        "bel filter unreliable.")
        '
        'chkOnlyIncludeTimestampComments
        '
        Me.chkOnlyIncludeTimestampComments.AutoSize = True
        Me.chkOnlyIncludeTimestampComments.Location = New System.Drawing.Point(865, 309)
        Me.chkOnlyIncludeTimestampComments.Name = "chkOnlyIncludeTimestampComments"
        Me.chkOnlyIncludeTimestampComments.Size = New System.Drawing.Size(207, 29)
        Me.chkOnlyIncludeTimestampComments.TabIndex = 73
        Me.chkOnlyIncludeTimestampComments.Text = "Timestamps only"
        Me.ToolTip1.SetToolTip(Me.chkOnlyIncludeTimestampComments, "SLOW! Excludes all texts without something that looks like a timestamp (not shown" &
        " in main box)")
        Me.chkOnlyIncludeTimestampComments.UseVisualStyleBackColor = True
        '
        'chkSearchByVideo
        '
        Me.chkSearchByVideo.AutoSize = True
        Me.chkSearchByVideo.Location = New System.Drawing.Point(827, 201)
        Me.chkSearchByVideo.Name = "chkSearchByVideo"
        Me.chkSearchByVideo.Size = New System.Drawing.Size(200, 29)
        Me.chkSearchByVideo.TabIndex = 74
        Me.chkSearchByVideo.Text = "Search by video"
        Me.ToolTip1.SetToolTip(Me.chkSearchByVideo, resources.GetString("chkSearchByVideo.ToolTip"))
        Me.chkSearchByVideo.UseVisualStyleBackColor = True
        Me.chkSearchByVideo.Visible = False
        '
        'txtMinCommentsToListVideo
        '
        Me.txtMinCommentsToListVideo.Location = New System.Drawing.Point(1033, 199)
        Me.txtMinCommentsToListVideo.Name = "txtMinCommentsToListVideo"
        Me.txtMinCommentsToListVideo.Size = New System.Drawing.Size(63, 32)
        Me.txtMinCommentsToListVideo.TabIndex = 75
        Me.txtMinCommentsToListVideo.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtMinCommentsToListVideo, "Only list videos with at least this many comments")
        Me.txtMinCommentsToListVideo.Visible = False
        '
        'chkShowRawFeed
        '
        Me.chkShowRawFeed.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowRawFeed.Checked = True
        Me.chkShowRawFeed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowRawFeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowRawFeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowRawFeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowRawFeed.Location = New System.Drawing.Point(1527, 16)
        Me.chkShowRawFeed.Name = "chkShowRawFeed"
        Me.chkShowRawFeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowRawFeed.Size = New System.Drawing.Size(346, 40)
        Me.chkShowRawFeed.TabIndex = 24
        Me.chkShowRawFeed.Text = "Show original text (slow)"
        Me.chkShowRawFeed.UseVisualStyleBackColor = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrevious.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrevious.Enabled = False
        Me.cmdPrevious.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrevious.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrevious.Location = New System.Drawing.Point(1369, 79)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrevious.Size = New System.Drawing.Size(146, 48)
        Me.cmdPrevious.TabIndex = 19
        Me.cmdPrevious.Text = "Previous"
        Me.cmdPrevious.UseVisualStyleBackColor = False
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.Enabled = False
        Me.cmdNext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(1369, 20)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(146, 48)
        Me.cmdNext.TabIndex = 18
        Me.cmdNext.Text = "Next Page"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'txtSnippet
        '
        Me.txtSnippet.AcceptsReturn = True
        Me.txtSnippet.BackColor = System.Drawing.SystemColors.Window
        Me.txtSnippet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSnippet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSnippet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSnippet.Location = New System.Drawing.Point(1553, 587)
        Me.txtSnippet.MaxLength = 0
        Me.txtSnippet.Multiline = True
        Me.txtSnippet.Name = "txtSnippet"
        Me.txtSnippet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSnippet.Size = New System.Drawing.Size(482, 969)
        Me.txtSnippet.TabIndex = 16
        Me.txtSnippet.Text = "[fuller text to go here]"
        '
        'lstFeedItems
        '
        Me.lstFeedItems.BackColor = System.Drawing.SystemColors.Window
        Me.lstFeedItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFeedItems.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFeedItems.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFeedItems.ItemHeight = 24
        Me.lstFeedItems.Location = New System.Drawing.Point(15, 587)
        Me.lstFeedItems.Name = "lstFeedItems"
        Me.lstFeedItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFeedItems.Size = New System.Drawing.Size(1538, 1012)
        Me.lstFeedItems.TabIndex = 2
        '
        'lblNote
        '
        Me.lblNote.BackColor = System.Drawing.SystemColors.Control
        Me.lblNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNote.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNote.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNote.Location = New System.Drawing.Point(9, 58)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNote.Size = New System.Drawing.Size(1122, 33)
        Me.lblNote.TabIndex = 57
        Me.lblNote.Text = "OR is default: Use AND between words to match all words; AND/OR priority IGNORED:" &
    " processing is left to right"
        '
        'ofdOpenFile
        '
        Me.ofdOpenFile.FileName = "file.txt"
        '
        'gpbxWordFrequencies
        '
        Me.gpbxWordFrequencies.Controls.Add(Me.chkUseYatesCorrectionForChisquared)
        Me.gpbxWordFrequencies.Controls.Add(Me.chkLengthBalanceReferenceSet)
        Me.gpbxWordFrequencies.Controls.Add(Me.cmdWordFrequenciesForAllMatches)
        Me.gpbxWordFrequencies.Controls.Add(Me.chkIgnoreHashtags)
        Me.gpbxWordFrequencies.Controls.Add(Me.chkIgnoreAts)
        Me.gpbxWordFrequencies.Controls.Add(Me.cmdLoadWordFrequencyReferenceSet)
        Me.gpbxWordFrequencies.Controls.Add(Me.optWordFreqListByChisquare)
        Me.gpbxWordFrequencies.Controls.Add(Me.optWordFreqListByProjectDiffPZ)
        Me.gpbxWordFrequencies.Controls.Add(Me.optWordFreqListByFreq)
        Me.gpbxWordFrequencies.Controls.Add(Me.txtMaxFreqForWordCounts)
        Me.gpbxWordFrequencies.Controls.Add(Me.Label13)
        Me.gpbxWordFrequencies.Controls.Add(Me.Label11)
        Me.gpbxWordFrequencies.Controls.Add(Me.txtWordsToShow)
        Me.gpbxWordFrequencies.Controls.Add(Me.Label10)
        Me.gpbxWordFrequencies.Controls.Add(Me.txtMinFreqForWordCounts)
        Me.gpbxWordFrequencies.Location = New System.Drawing.Point(2053, 633)
        Me.gpbxWordFrequencies.Name = "gpbxWordFrequencies"
        Me.gpbxWordFrequencies.Size = New System.Drawing.Size(584, 418)
        Me.gpbxWordFrequencies.TabIndex = 59
        Me.gpbxWordFrequencies.TabStop = False
        Me.gpbxWordFrequencies.Text = "Association mining options"
        '
        'chkIgnoreHashtags
        '
        Me.chkIgnoreHashtags.AutoSize = True
        Me.chkIgnoreHashtags.Location = New System.Drawing.Point(346, 171)
        Me.chkIgnoreHashtags.Name = "chkIgnoreHashtags"
        Me.chkIgnoreHashtags.Size = New System.Drawing.Size(209, 29)
        Me.chkIgnoreHashtags.TabIndex = 61
        Me.chkIgnoreHashtags.Text = "Ignore #hashtags"
        Me.chkIgnoreHashtags.UseVisualStyleBackColor = True
        '
        'chkIgnoreAts
        '
        Me.chkIgnoreAts.AutoSize = True
        Me.chkIgnoreAts.Location = New System.Drawing.Point(346, 125)
        Me.chkIgnoreAts.Name = "chkIgnoreAts"
        Me.chkIgnoreAts.Size = New System.Drawing.Size(185, 29)
        Me.chkIgnoreAts.TabIndex = 60
        Me.chkIgnoreAts.Text = "Ignore @users"
        Me.chkIgnoreAts.UseVisualStyleBackColor = True
        '
        'optWordFreqListByChisquare
        '
        Me.optWordFreqListByChisquare.AutoSize = True
        Me.optWordFreqListByChisquare.Checked = True
        Me.optWordFreqListByChisquare.Location = New System.Drawing.Point(10, 265)
        Me.optWordFreqListByChisquare.Name = "optWordFreqListByChisquare"
        Me.optWordFreqListByChisquare.Size = New System.Drawing.Size(287, 29)
        Me.optWordFreqListByChisquare.TabIndex = 53
        Me.optWordFreqListByChisquare.TabStop = True
        Me.optWordFreqListByChisquare.Text = "List by chisquare (signed)"
        Me.optWordFreqListByChisquare.UseVisualStyleBackColor = True
        '
        'optWordFreqListByProjectDiffPZ
        '
        Me.optWordFreqListByProjectDiffPZ.AutoSize = True
        Me.optWordFreqListByProjectDiffPZ.Location = New System.Drawing.Point(10, 223)
        Me.optWordFreqListByProjectDiffPZ.Name = "optWordFreqListByProjectDiffPZ"
        Me.optWordFreqListByProjectDiffPZ.Size = New System.Drawing.Size(306, 29)
        Me.optWordFreqListByProjectDiffPZ.TabIndex = 52
        Me.optWordFreqListByProjectDiffPZ.Text = "List by diff. in proportions Z"
        Me.optWordFreqListByProjectDiffPZ.UseVisualStyleBackColor = True
        '
        'optWordFreqListByFreq
        '
        Me.optWordFreqListByFreq.AutoSize = True
        Me.optWordFreqListByFreq.Location = New System.Drawing.Point(12, 177)
        Me.optWordFreqListByFreq.Name = "optWordFreqListByFreq"
        Me.optWordFreqListByFreq.Size = New System.Drawing.Size(281, 29)
        Me.optWordFreqListByFreq.TabIndex = 51
        Me.optWordFreqListByFreq.Text = "List by relative frequency"
        Me.optWordFreqListByFreq.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(114, 81)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(401, 25)
        Me.Label13.TabIndex = 49
        Me.Label13.Text = "Report words occuring at most this often"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(114, 127)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(157, 25)
        Me.Label11.TabIndex = 48
        Me.Label11.Text = "Words to show"
        '
        'txtWordsToShow
        '
        Me.txtWordsToShow.Location = New System.Drawing.Point(12, 127)
        Me.txtWordsToShow.Name = "txtWordsToShow"
        Me.txtWordsToShow.Size = New System.Drawing.Size(90, 32)
        Me.txtWordsToShow.TabIndex = 47
        Me.txtWordsToShow.Text = "1000"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(114, 31)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(398, 25)
        Me.Label10.TabIndex = 46
        Me.Label10.Text = "Report words occuring at least this often"
        '
        'pbProgressBar
        '
        Me.pbProgressBar.Location = New System.Drawing.Point(2027, 583)
        Me.pbProgressBar.Name = "pbProgressBar"
        Me.pbProgressBar.Size = New System.Drawing.Size(232, 48)
        Me.pbProgressBar.TabIndex = 66
        Me.pbProgressBar.Visible = False
        '
        'lklblMozdehHelp
        '
        Me.lklblMozdehHelp.AutoSize = True
        Me.lklblMozdehHelp.Location = New System.Drawing.Point(1867, 20)
        Me.lklblMozdehHelp.Name = "lklblMozdehHelp"
        Me.lklblMozdehHelp.Size = New System.Drawing.Size(108, 25)
        Me.lklblMozdehHelp.TabIndex = 60
        Me.lklblMozdehHelp.TabStop = True
        Me.lklblMozdehHelp.Text = "More help"
        '
        'cboSortBy
        '
        Me.cboSortBy.FormattingEnabled = True
        Me.cboSortBy.Location = New System.Drawing.Point(1621, 62)
        Me.cboSortBy.Name = "cboSortBy"
        Me.cboSortBy.Size = New System.Drawing.Size(376, 32)
        Me.cboSortBy.TabIndex = 61
        Me.cboSortBy.Text = "Date (ascending)"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(1527, 68)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(88, 25)
        Me.Label27.TabIndex = 62
        Me.Label27.Text = "Sort by:"
        '
        'lnkResourceLink
        '
        Me.lnkResourceLink.AutoSize = True
        Me.lnkResourceLink.Location = New System.Drawing.Point(1559, 1574)
        Me.lnkResourceLink.Name = "lnkResourceLink"
        Me.lnkResourceLink.Size = New System.Drawing.Size(382, 25)
        Me.lnkResourceLink.TabIndex = 64
        Me.lnkResourceLink.TabStop = True
        Me.lnkResourceLink.Text = "[Any post source links will appear here]"
        '
        'lblSubProject
        '
        Me.lblSubProject.AutoSize = True
        Me.lblSubProject.ForeColor = System.Drawing.Color.Red
        Me.lblSubProject.Location = New System.Drawing.Point(705, 79)
        Me.lblSubProject.Name = "lblSubProject"
        Me.lblSubProject.Size = New System.Drawing.Size(239, 25)
        Me.lblSubProject.TabIndex = 65
        Me.lblSubProject.Text = "[no subproject selected]"
        '
        'chtSentiment
        '
        ChartArea1.Name = "ChartArea1"
        Me.chtSentiment.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.chtSentiment.Legends.Add(Legend1)
        Me.chtSentiment.Location = New System.Drawing.Point(2053, 16)
        Me.chtSentiment.Name = "chtSentiment"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Positive sentiment"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Negative sentiment"
        Me.chtSentiment.Series.Add(Series1)
        Me.chtSentiment.Series.Add(Series2)
        Me.chtSentiment.Size = New System.Drawing.Size(600, 577)
        Me.chtSentiment.TabIndex = 68
        Me.chtSentiment.Text = "Chart1"
        Me.chtSentiment.Visible = False
        '
        'chtRetweets
        '
        ChartArea2.Name = "ChartArea1"
        Me.chtRetweets.ChartAreas.Add(ChartArea2)
        Legend2.Name = "Legend1"
        Me.chtRetweets.Legends.Add(Legend2)
        Me.chtRetweets.Location = New System.Drawing.Point(2665, 606)
        Me.chtRetweets.Name = "chtRetweets"
        Series3.ChartArea = "ChartArea1"
        Series3.Legend = "Legend1"
        Series3.Name = "Retweets"
        Me.chtRetweets.Series.Add(Series3)
        Me.chtRetweets.Size = New System.Drawing.Size(600, 445)
        Me.chtRetweets.TabIndex = 69
        Me.chtRetweets.Text = "Chart1"
        Me.chtRetweets.Visible = False
        '
        'chtPosNeg
        '
        ChartArea3.Name = "ChartArea1"
        Me.chtPosNeg.ChartAreas.Add(ChartArea3)
        Legend3.Name = "Legend1"
        Me.chtPosNeg.Legends.Add(Legend3)
        Me.chtPosNeg.Location = New System.Drawing.Point(2665, 16)
        Me.chtPosNeg.Name = "chtPosNeg"
        Series4.ChartArea = "ChartArea1"
        Series4.Legend = "Legend1"
        Series4.Name = "PosNegBubbles"
        Me.chtPosNeg.Series.Add(Series4)
        Me.chtPosNeg.Size = New System.Drawing.Size(600, 577)
        Me.chtPosNeg.TabIndex = 70
        Me.chtPosNeg.Text = "Chart1"
        Me.chtPosNeg.Visible = False
        '
        'tabCowordComparisons
        '
        Me.tabCowordComparisons.Controls.Add(Me.chkAssociationMiningMinFreqIsAcrossTwoSets)
        Me.tabCowordComparisons.Controls.Add(Me.chkAssociationMiningCompareAgainstNonMatchingTexts)
        Me.tabCowordComparisons.Controls.Add(Me.cmdCalculateCowordFrequenciesFromFile)
        Me.tabCowordComparisons.Controls.Add(Me.chkAssociationMiningMaleVsFemale)
        Me.tabCowordComparisons.Controls.Add(Me.chkOnlyTestConsecutiveWordPairs)
        Me.tabCowordComparisons.Controls.Add(Me.Label22)
        Me.tabCowordComparisons.Controls.Add(Me.cmdCalculateCowordFrequencies)
        Me.tabCowordComparisons.Controls.Add(Me.Label21)
        Me.tabCowordComparisons.Controls.Add(Me.txtCowordList)
        Me.tabCowordComparisons.Controls.Add(Me.Label20)
        Me.tabCowordComparisons.Controls.Add(Me.Label23)
        Me.tabCowordComparisons.Location = New System.Drawing.Point(8, 39)
        Me.tabCowordComparisons.Name = "tabCowordComparisons"
        Me.tabCowordComparisons.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCowordComparisons.Size = New System.Drawing.Size(2012, 431)
        Me.tabCowordComparisons.TabIndex = 3
        Me.tabCowordComparisons.Text = "Association mining comparisons - word associations"
        Me.tabCowordComparisons.UseVisualStyleBackColor = True
        '
        'chkAssociationMiningMaleVsFemale
        '
        Me.chkAssociationMiningMaleVsFemale.AutoSize = True
        Me.chkAssociationMiningMaleVsFemale.Location = New System.Drawing.Point(38, 381)
        Me.chkAssociationMiningMaleVsFemale.Name = "chkAssociationMiningMaleVsFemale"
        Me.chkAssociationMiningMaleVsFemale.Size = New System.Drawing.Size(422, 29)
        Me.chkAssociationMiningMaleVsFemale.TabIndex = 7
        Me.chkAssociationMiningMaleVsFemale.Text = "Compare male v. female for each query"
        Me.chkAssociationMiningMaleVsFemale.UseVisualStyleBackColor = True
        '
        'chkOnlyTestConsecutiveWordPairs
        '
        Me.chkOnlyTestConsecutiveWordPairs.AutoSize = True
        Me.chkOnlyTestConsecutiveWordPairs.Checked = True
        Me.chkOnlyTestConsecutiveWordPairs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyTestConsecutiveWordPairs.Location = New System.Drawing.Point(1572, 304)
        Me.chkOnlyTestConsecutiveWordPairs.Name = "chkOnlyTestConsecutiveWordPairs"
        Me.chkOnlyTestConsecutiveWordPairs.Size = New System.Drawing.Size(388, 29)
        Me.chkOnlyTestConsecutiveWordPairs.TabIndex = 6
        Me.chkOnlyTestConsecutiveWordPairs.Text = "Only test consecutive words/queries"
        Me.chkOnlyTestConsecutiveWordPairs.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.Red
        Me.Label22.Location = New System.Drawing.Point(1601, 336)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(377, 50)
        Me.Label22.TabIndex = 4
        Me.Label22.Text = "Uses the ""Association mining options""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "panel below upper and lower limits."
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdCalculateCowordFrequencies
        '
        Me.cmdCalculateCowordFrequencies.Enabled = False
        Me.cmdCalculateCowordFrequencies.Location = New System.Drawing.Point(1508, 192)
        Me.cmdCalculateCowordFrequencies.Name = "cmdCalculateCowordFrequencies"
        Me.cmdCalculateCowordFrequencies.Size = New System.Drawing.Size(474, 86)
        Me.cmdCalculateCowordFrequencies.TabIndex = 3
        Me.cmdCalculateCowordFrequencies.Text = "Compare words matching the above queries (Slow)"
        Me.cmdCalculateCowordFrequencies.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(32, 121)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(1503, 25)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Comma-separated list of words (or queries) to compare against each other in terms" &
    " of co-word frequencies. (e.g., big,small). No advanced Boolean queries."
        '
        'txtCowordList
        '
        Me.txtCowordList.Location = New System.Drawing.Point(38, 154)
        Me.txtCowordList.Name = "txtCowordList"
        Me.txtCowordList.Size = New System.Drawing.Size(1944, 32)
        Me.txtCowordList.TabIndex = 1
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(32, 23)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(1868, 75)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = resources.GetString("Label20.Text")
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(32, 267)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(1469, 100)
        Me.Label23.TabIndex = 5
        Me.Label23.Text = resources.GetString("Label23.Text")
        '
        'tabSpam
        '
        Me.tabSpam.Controls.Add(Me.cmdMakeSpamFreeNewProject)
        Me.tabSpam.Controls.Add(Me.cmdMarkDuplicateTweetsAsSpam)
        Me.tabSpam.Controls.Add(Me.cmdHowManySpam)
        Me.tabSpam.Controls.Add(Me.Label18)
        Me.tabSpam.Controls.Add(Me.cmdMakeSpamFreeSubproject)
        Me.tabSpam.Controls.Add(Me.GroupBox3)
        Me.tabSpam.Controls.Add(Me.cmdMarkVisibleSearchResultsAsNotSpam)
        Me.tabSpam.Controls.Add(Me.cmdMarkVisibleSearchResultsAsSpam)
        Me.tabSpam.Controls.Add(Me.cmdMarkSearchResultsAsNotSpam)
        Me.tabSpam.Controls.Add(Me.cmdMarkSearchResultsAsSpam)
        Me.tabSpam.Controls.Add(Me.GroupBox2)
        Me.tabSpam.Controls.Add(Me.cmdMarkAllTweetsInProjectAsNotSpam)
        Me.tabSpam.Controls.Add(Me.cmdMarkProjectAsSpam)
        Me.tabSpam.Controls.Add(Me.cmdLoadSpamList)
        Me.tabSpam.Controls.Add(Me.cmdSaveSpamList)
        Me.tabSpam.Location = New System.Drawing.Point(8, 39)
        Me.tabSpam.Name = "tabSpam"
        Me.tabSpam.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSpam.Size = New System.Drawing.Size(2012, 431)
        Me.tabSpam.TabIndex = 2
        Me.tabSpam.Text = "Spam Filtering"
        Me.tabSpam.UseVisualStyleBackColor = True
        '
        'cmdMakeSpamFreeNewProject
        '
        Me.cmdMakeSpamFreeNewProject.Location = New System.Drawing.Point(1058, 335)
        Me.cmdMakeSpamFreeNewProject.Name = "cmdMakeSpamFreeNewProject"
        Me.cmdMakeSpamFreeNewProject.Size = New System.Drawing.Size(254, 71)
        Me.cmdMakeSpamFreeNewProject.TabIndex = 16
        Me.cmdMakeSpamFreeNewProject.Text = "Make new Spam-free project"
        Me.cmdMakeSpamFreeNewProject.UseVisualStyleBackColor = True
        '
        'cmdMarkDuplicateTweetsAsSpam
        '
        Me.cmdMarkDuplicateTweetsAsSpam.Location = New System.Drawing.Point(1678, 337)
        Me.cmdMarkDuplicateTweetsAsSpam.Name = "cmdMarkDuplicateTweetsAsSpam"
        Me.cmdMarkDuplicateTweetsAsSpam.Size = New System.Drawing.Size(284, 73)
        Me.cmdMarkDuplicateTweetsAsSpam.TabIndex = 15
        Me.cmdMarkDuplicateTweetsAsSpam.Text = "Mark duplicate texts as Spam (slow)"
        Me.cmdMarkDuplicateTweetsAsSpam.UseVisualStyleBackColor = True
        '
        'cmdHowManySpam
        '
        Me.cmdHowManySpam.Location = New System.Drawing.Point(1382, 337)
        Me.cmdHowManySpam.Name = "cmdHowManySpam"
        Me.cmdHowManySpam.Size = New System.Drawing.Size(284, 69)
        Me.cmdHowManySpam.TabIndex = 14
        Me.cmdHowManySpam.Text = "Count Spam"
        Me.cmdHowManySpam.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(784, 185)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(548, 125)
        Me.Label18.TabIndex = 13
        Me.Label18.Text = "Information" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Before data analysis, remove spam if there is too much." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "First use the buttons here t" &
    "o mark tweets as spam." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then click Save Spam List." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then click Make spam-free sub-p" &
    "roject."
        '
        'cmdMakeSpamFreeSubproject
        '
        Me.cmdMakeSpamFreeSubproject.Location = New System.Drawing.Point(790, 335)
        Me.cmdMakeSpamFreeSubproject.Name = "cmdMakeSpamFreeSubproject"
        Me.cmdMakeSpamFreeSubproject.Size = New System.Drawing.Size(256, 71)
        Me.cmdMakeSpamFreeSubproject.TabIndex = 12
        Me.cmdMakeSpamFreeSubproject.Text = "Make Spam-free subproject"
        Me.cmdMakeSpamFreeSubproject.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optShowAllTweetsInResultsBox)
        Me.GroupBox3.Controls.Add(Me.optHideNonspamFromSearchResults)
        Me.GroupBox3.Controls.Add(Me.optHideSpamFromSearchResults)
        Me.GroupBox3.Location = New System.Drawing.Point(790, 21)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(522, 158)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Search Results Displayed"
        '
        'optShowAllTweetsInResultsBox
        '
        Me.optShowAllTweetsInResultsBox.AutoSize = True
        Me.optShowAllTweetsInResultsBox.Location = New System.Drawing.Point(18, 110)
        Me.optShowAllTweetsInResultsBox.Name = "optShowAllTweetsInResultsBox"
        Me.optShowAllTweetsInResultsBox.Size = New System.Drawing.Size(180, 29)
        Me.optShowAllTweetsInResultsBox.TabIndex = 2
        Me.optShowAllTweetsInResultsBox.Text = "Show all Texts"
        Me.optShowAllTweetsInResultsBox.UseVisualStyleBackColor = True
        '
        'optHideNonspamFromSearchResults
        '
        Me.optHideNonspamFromSearchResults.AutoSize = True
        Me.optHideNonspamFromSearchResults.Location = New System.Drawing.Point(18, 69)
        Me.optHideNonspamFromSearchResults.Name = "optHideNonspamFromSearchResults"
        Me.optHideNonspamFromSearchResults.Size = New System.Drawing.Size(463, 29)
        Me.optHideNonspamFromSearchResults.TabIndex = 1
        Me.optHideNonspamFromSearchResults.Text = "Hide Non-Spam Texts From Search Results"
        Me.optHideNonspamFromSearchResults.UseVisualStyleBackColor = True
        '
        'optHideSpamFromSearchResults
        '
        Me.optHideSpamFromSearchResults.AutoSize = True
        Me.optHideSpamFromSearchResults.Location = New System.Drawing.Point(18, 33)
        Me.optHideSpamFromSearchResults.Name = "optHideSpamFromSearchResults"
        Me.optHideSpamFromSearchResults.Size = New System.Drawing.Size(416, 29)
        Me.optHideSpamFromSearchResults.TabIndex = 0
        Me.optHideSpamFromSearchResults.Text = "Hide Spam Texts From Search Results"
        Me.optHideSpamFromSearchResults.UseVisualStyleBackColor = True
        '
        'cmdMarkSearchResultsAsNotSpam
        '
        Me.cmdMarkSearchResultsAsNotSpam.Location = New System.Drawing.Point(1382, 104)
        Me.cmdMarkSearchResultsAsNotSpam.Name = "cmdMarkSearchResultsAsNotSpam"
        Me.cmdMarkSearchResultsAsNotSpam.Size = New System.Drawing.Size(284, 71)
        Me.cmdMarkSearchResultsAsNotSpam.TabIndex = 7
        Me.cmdMarkSearchResultsAsNotSpam.Text = "Mark all current  search results as Not Spam"
        Me.cmdMarkSearchResultsAsNotSpam.UseVisualStyleBackColor = True
        '
        'cmdMarkSearchResultsAsSpam
        '
        Me.cmdMarkSearchResultsAsSpam.Location = New System.Drawing.Point(1678, 104)
        Me.cmdMarkSearchResultsAsSpam.Name = "cmdMarkSearchResultsAsSpam"
        Me.cmdMarkSearchResultsAsSpam.Size = New System.Drawing.Size(284, 71)
        Me.cmdMarkSearchResultsAsSpam.TabIndex = 6
        Me.cmdMarkSearchResultsAsSpam.Text = "Mark all current  search results as Spam"
        Me.cmdMarkSearchResultsAsSpam.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblSpamWarning)
        Me.GroupBox2.Controls.Add(Me.lblSpamMessage)
        Me.GroupBox2.Controls.Add(Me.optNoSpamRegisterClickedSearchResults)
        Me.GroupBox2.Controls.Add(Me.optRegisterClickedSearchResultsAsNotSpam)
        Me.GroupBox2.Controls.Add(Me.optRegisterClickedSearchResultsAsSpam)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(766, 385)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Spam Marking"
        '
        'lblSpamWarning
        '
        Me.lblSpamWarning.AutoSize = True
        Me.lblSpamWarning.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpamWarning.Location = New System.Drawing.Point(24, 281)
        Me.lblSpamWarning.Name = "lblSpamWarning"
        Me.lblSpamWarning.Size = New System.Drawing.Size(588, 110)
        Me.lblSpamWarning.TabIndex = 4
        Me.lblSpamWarning.Text = "Click Save Spam List After" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Changes or Lose Them!"
        Me.lblSpamWarning.Visible = False
        '
        'lblSpamMessage
        '
        Me.lblSpamMessage.AutoSize = True
        Me.lblSpamMessage.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpamMessage.Location = New System.Drawing.Point(24, 171)
        Me.lblSpamMessage.Name = "lblSpamMessage"
        Me.lblSpamMessage.Size = New System.Drawing.Size(501, 110)
        Me.lblSpamMessage.TabIndex = 3
        Me.lblSpamMessage.Text = "Click Results Above to" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " Mark as Non-Spam"
        '
        'optNoSpamRegisterClickedSearchResults
        '
        Me.optNoSpamRegisterClickedSearchResults.AutoSize = True
        Me.optNoSpamRegisterClickedSearchResults.Location = New System.Drawing.Point(30, 129)
        Me.optNoSpamRegisterClickedSearchResults.Name = "optNoSpamRegisterClickedSearchResults"
        Me.optNoSpamRegisterClickedSearchResults.Size = New System.Drawing.Size(490, 29)
        Me.optNoSpamRegisterClickedSearchResults.TabIndex = 2
        Me.optNoSpamRegisterClickedSearchResults.Text = "Do Not Spam Register Clicked Search Results"
        Me.optNoSpamRegisterClickedSearchResults.UseVisualStyleBackColor = True
        '
        'optRegisterClickedSearchResultsAsNotSpam
        '
        Me.optRegisterClickedSearchResultsAsNotSpam.AutoSize = True
        Me.optRegisterClickedSearchResultsAsNotSpam.Location = New System.Drawing.Point(30, 83)
        Me.optRegisterClickedSearchResultsAsNotSpam.Name = "optRegisterClickedSearchResultsAsNotSpam"
        Me.optRegisterClickedSearchResultsAsNotSpam.Size = New System.Drawing.Size(649, 29)
        Me.optRegisterClickedSearchResultsAsNotSpam.TabIndex = 1
        Me.optRegisterClickedSearchResultsAsNotSpam.Text = "Register All Clicked Search Results In Box Above As Not Spam"
        Me.optRegisterClickedSearchResultsAsNotSpam.UseVisualStyleBackColor = True
        '
        'optRegisterClickedSearchResultsAsSpam
        '
        Me.optRegisterClickedSearchResultsAsSpam.AutoSize = True
        Me.optRegisterClickedSearchResultsAsSpam.Location = New System.Drawing.Point(30, 37)
        Me.optRegisterClickedSearchResultsAsSpam.Name = "optRegisterClickedSearchResultsAsSpam"
        Me.optRegisterClickedSearchResultsAsSpam.Size = New System.Drawing.Size(608, 29)
        Me.optRegisterClickedSearchResultsAsSpam.TabIndex = 0
        Me.optRegisterClickedSearchResultsAsSpam.Text = "Register All Clicked Search Results In Box Above As Spam"
        Me.optRegisterClickedSearchResultsAsSpam.UseVisualStyleBackColor = True
        '
        'cmdMarkAllTweetsInProjectAsNotSpam
        '
        Me.cmdMarkAllTweetsInProjectAsNotSpam.Location = New System.Drawing.Point(1382, 190)
        Me.cmdMarkAllTweetsInProjectAsNotSpam.Name = "cmdMarkAllTweetsInProjectAsNotSpam"
        Me.cmdMarkAllTweetsInProjectAsNotSpam.Size = New System.Drawing.Size(284, 72)
        Me.cmdMarkAllTweetsInProjectAsNotSpam.TabIndex = 3
        Me.cmdMarkAllTweetsInProjectAsNotSpam.Text = "Mark all texts in project as not Spam"
        Me.cmdMarkAllTweetsInProjectAsNotSpam.UseVisualStyleBackColor = True
        '
        'cmdMarkProjectAsSpam
        '
        Me.cmdMarkProjectAsSpam.Location = New System.Drawing.Point(1678, 190)
        Me.cmdMarkProjectAsSpam.Name = "cmdMarkProjectAsSpam"
        Me.cmdMarkProjectAsSpam.Size = New System.Drawing.Size(284, 72)
        Me.cmdMarkProjectAsSpam.TabIndex = 2
        Me.cmdMarkProjectAsSpam.Text = "Mark all texts in project as Spam"
        Me.cmdMarkProjectAsSpam.UseVisualStyleBackColor = True
        '
        'cmdLoadSpamList
        '
        Me.cmdLoadSpamList.Location = New System.Drawing.Point(1678, 273)
        Me.cmdLoadSpamList.Name = "cmdLoadSpamList"
        Me.cmdLoadSpamList.Size = New System.Drawing.Size(284, 52)
        Me.cmdLoadSpamList.TabIndex = 1
        Me.cmdLoadSpamList.Text = "Load Spam List"
        Me.cmdLoadSpamList.UseVisualStyleBackColor = True
        '
        'cmdSaveSpamList
        '
        Me.cmdSaveSpamList.Location = New System.Drawing.Point(1382, 273)
        Me.cmdSaveSpamList.Name = "cmdSaveSpamList"
        Me.cmdSaveSpamList.Size = New System.Drawing.Size(284, 52)
        Me.cmdSaveSpamList.TabIndex = 0
        Me.cmdSaveSpamList.Text = "Save Spam List"
        Me.cmdSaveSpamList.UseVisualStyleBackColor = True
        '
        'tabSave
        '
        Me.tabSave.Controls.Add(Me.cmdWATA)
        Me.tabSave.Controls.Add(Me.txtRandomTweetsToSave)
        Me.tabSave.Controls.Add(Me.Label19)
        Me.tabSave.Controls.Add(Me.chkSaveToFileRandom)
        Me.tabSave.Controls.Add(Me.Label17)
        Me.tabSave.Controls.Add(Me.Label16)
        Me.tabSave.Controls.Add(Me.Label15)
        Me.tabSave.Controls.Add(Me.GroupBox1)
        Me.tabSave.Controls.Add(Me.chkSaveWordFreqs)
        Me.tabSave.Controls.Add(Me.chkMakeSubproject)
        Me.tabSave.Controls.Add(Me.chkMakeNewProjectFromItems)
        Me.tabSave.Controls.Add(Me.chkSaveToFile)
        Me.tabSave.Location = New System.Drawing.Point(8, 39)
        Me.tabSave.Name = "tabSave"
        Me.tabSave.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSave.Size = New System.Drawing.Size(2012, 431)
        Me.tabSave.TabIndex = 1
        Me.tabSave.Text = "Save"
        Me.tabSave.UseVisualStyleBackColor = True
        '
        'txtRandomTweetsToSave
        '
        Me.txtRandomTweetsToSave.Location = New System.Drawing.Point(1454, 140)
        Me.txtRandomTweetsToSave.Name = "txtRandomTweetsToSave"
        Me.txtRandomTweetsToSave.Size = New System.Drawing.Size(132, 32)
        Me.txtRandomTweetsToSave.TabIndex = 44
        Me.txtRandomTweetsToSave.Text = "200"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(1598, 140)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(140, 25)
        Me.Label19.TabIndex = 43
        Me.Label19.Text = "Texts to save"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(1406, 21)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(163, 26)
        Me.Label17.TabIndex = 41
        Me.Label17.Text = "Export Results"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(66, 277)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(836, 75)
        Me.Label16.TabIndex = 40
        Me.Label16.Text = resources.GetString("Label16.Text")
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(66, 88)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(997, 100)
        Me.Label15.TabIndex = 39
        Me.Label15.Text = resources.GetString("Label15.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtMinFreqForFreqList)
        Me.GroupBox1.Controls.Add(Me.chkShowOriginalText)
        Me.GroupBox1.Controls.Add(Me.chkMakeListOfMatchFrequencies)
        Me.GroupBox1.Location = New System.Drawing.Point(1412, 237)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(470, 175)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(134, 127)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(256, 25)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Minimum frequency to list"
        '
        'txtMinFreqForFreqList
        '
        Me.txtMinFreqForFreqList.Location = New System.Drawing.Point(12, 127)
        Me.txtMinFreqForFreqList.Name = "txtMinFreqForFreqList"
        Me.txtMinFreqForFreqList.Size = New System.Drawing.Size(110, 32)
        Me.txtMinFreqForFreqList.TabIndex = 35
        Me.txtMinFreqForFreqList.Text = "1"
        '
        'chkShowOriginalText
        '
        Me.chkShowOriginalText.AutoSize = True
        Me.chkShowOriginalText.Location = New System.Drawing.Point(56, 81)
        Me.chkShowOriginalText.Name = "chkShowOriginalText"
        Me.chkShowOriginalText.Size = New System.Drawing.Size(303, 29)
        Me.chkShowOriginalText.TabIndex = 34
        Me.chkShowOriginalText.Text = "Show Original Text (v slow)"
        Me.chkShowOriginalText.UseVisualStyleBackColor = True
        '
        'chkMakeListOfMatchFrequencies
        '
        Me.chkMakeListOfMatchFrequencies.AutoSize = True
        Me.chkMakeListOfMatchFrequencies.Location = New System.Drawing.Point(12, 37)
        Me.chkMakeListOfMatchFrequencies.Name = "chkMakeListOfMatchFrequencies"
        Me.chkMakeListOfMatchFrequencies.Size = New System.Drawing.Size(423, 29)
        Me.chkMakeListOfMatchFrequencies.TabIndex = 33
        Me.chkMakeListOfMatchFrequencies.Text = "Save frequency list of matches (v. slow)"
        Me.chkMakeListOfMatchFrequencies.UseVisualStyleBackColor = True
        '
        'chkSaveWordFreqs
        '
        Me.chkSaveWordFreqs.AutoSize = True
        Me.chkSaveWordFreqs.Location = New System.Drawing.Point(1412, 190)
        Me.chkSaveWordFreqs.Name = "chkSaveWordFreqs"
        Me.chkSaveWordFreqs.Size = New System.Drawing.Size(483, 29)
        Me.chkSaveWordFreqs.TabIndex = 37
        Me.chkSaveWordFreqs.Text = "Save Word Frequency List for Matches (slow)"
        Me.chkSaveWordFreqs.UseVisualStyleBackColor = True
        '
        'chkMakeSubproject
        '
        Me.chkMakeSubproject.BackColor = System.Drawing.SystemColors.Control
        Me.chkMakeSubproject.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMakeSubproject.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMakeSubproject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMakeSubproject.Location = New System.Drawing.Point(30, 21)
        Me.chkMakeSubproject.Name = "chkMakeSubproject"
        Me.chkMakeSubproject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMakeSubproject.Size = New System.Drawing.Size(496, 62)
        Me.chkMakeSubproject.TabIndex = 36
        Me.chkMakeSubproject.Text = "Make Subproject From Search Matches"
        Me.chkMakeSubproject.UseVisualStyleBackColor = False
        '
        'chkMakeNewProjectFromItems
        '
        Me.chkMakeNewProjectFromItems.BackColor = System.Drawing.SystemColors.Control
        Me.chkMakeNewProjectFromItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMakeNewProjectFromItems.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMakeNewProjectFromItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMakeNewProjectFromItems.Location = New System.Drawing.Point(30, 212)
        Me.chkMakeNewProjectFromItems.Name = "chkMakeNewProjectFromItems"
        Me.chkMakeNewProjectFromItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMakeNewProjectFromItems.Size = New System.Drawing.Size(496, 61)
        Me.chkMakeNewProjectFromItems.TabIndex = 35
        Me.chkMakeNewProjectFromItems.Text = "Make New Project From Search Matches"
        Me.chkMakeNewProjectFromItems.UseVisualStyleBackColor = False
        '
        'chkSaveToFile
        '
        Me.chkSaveToFile.BackColor = System.Drawing.SystemColors.Control
        Me.chkSaveToFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSaveToFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveToFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSaveToFile.Location = New System.Drawing.Point(1412, 56)
        Me.chkSaveToFile.Name = "chkSaveToFile"
        Me.chkSaveToFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSaveToFile.Size = New System.Drawing.Size(404, 32)
        Me.chkSaveToFile.TabIndex = 34
        Me.chkSaveToFile.Text = "Save Matching Texts to Text File"
        Me.chkSaveToFile.UseVisualStyleBackColor = False
        '
        'tabAdvancedSearch
        '
        Me.tabAdvancedSearch.Controls.Add(Me.lblVideoId)
        Me.tabAdvancedSearch.Controls.Add(Me.txtVideoId)
        Me.tabAdvancedSearch.Controls.Add(Me.lblMinComments)
        Me.tabAdvancedSearch.Controls.Add(Me.txtMinCommentsToListVideo)
        Me.tabAdvancedSearch.Controls.Add(Me.chkSearchByVideo)
        Me.tabAdvancedSearch.Controls.Add(Me.chkOnlyIncludeTimestampComments)
        Me.tabAdvancedSearch.Controls.Add(Me.lblUserCountry)
        Me.tabAdvancedSearch.Controls.Add(Me.cboUserCountry)
        Me.tabAdvancedSearch.Controls.Add(Me.lblAdvancedHelp)
        Me.tabAdvancedSearch.Controls.Add(Me.Label14)
        Me.tabAdvancedSearch.Controls.Add(Me.cboFeedTypeName)
        Me.tabAdvancedSearch.Controls.Add(Me.cboTweeterTweets)
        Me.tabAdvancedSearch.Controls.Add(Me.chkExcludeMatchingTweeters)
        Me.tabAdvancedSearch.Controls.Add(Me.txtMinTweetsToExcludeTweeter)
        Me.tabAdvancedSearch.Controls.Add(Me.txtURLPart)
        Me.tabAdvancedSearch.Controls.Add(Me.txtNumberOfResultsToShow)
        Me.tabAdvancedSearch.Controls.Add(Me.txtFirstFeedToShow)
        Me.tabAdvancedSearch.Controls.Add(Me.txtFeedIDToMatch)
        Me.tabAdvancedSearch.Controls.Add(Me.chkTweetedByLabelTweeter)
        Me.tabAdvancedSearch.Controls.Add(Me.gpbCitations)
        Me.tabAdvancedSearch.Controls.Add(Me.lblUsernameURL)
        Me.tabAdvancedSearch.Controls.Add(Me.cboGender)
        Me.tabAdvancedSearch.Controls.Add(Me.lblGender)
        Me.tabAdvancedSearch.Controls.Add(Me.chkFilterOutDuplicates)
        Me.tabAdvancedSearch.Controls.Add(Me.chkHideHashtagsAndAts)
        Me.tabAdvancedSearch.Controls.Add(Me.Label2)
        Me.tabAdvancedSearch.Controls.Add(Me.cboSubProject)
        Me.tabAdvancedSearch.Controls.Add(Me.lblRestrictToLabelAuthors)
        Me.tabAdvancedSearch.Controls.Add(Me.gpbSentiment)
        Me.tabAdvancedSearch.Controls.Add(Me.optUseFirstItemDate)
        Me.tabAdvancedSearch.Controls.Add(Me.chkHideBlankResults)
        Me.tabAdvancedSearch.Controls.Add(Me.chkReportOneMatchPerFeedPerDay)
        Me.tabAdvancedSearch.Controls.Add(Me.optUseFirstItemID)
        Me.tabAdvancedSearch.Controls.Add(Me.cboFirstDate)
        Me.tabAdvancedSearch.Controls.Add(Me.lblRestrictToThisUserId)
        Me.tabAdvancedSearch.Controls.Add(Me.Label4)
        Me.tabAdvancedSearch.Controls.Add(Me.Label5)
        Me.tabAdvancedSearch.Controls.Add(Me.Label3)
        Me.tabAdvancedSearch.Location = New System.Drawing.Point(8, 38)
        Me.tabAdvancedSearch.Name = "tabAdvancedSearch"
        Me.tabAdvancedSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdvancedSearch.Size = New System.Drawing.Size(2012, 432)
        Me.tabAdvancedSearch.TabIndex = 0
        Me.tabAdvancedSearch.Text = "Advanced Search"
        Me.tabAdvancedSearch.UseVisualStyleBackColor = True
        '
        'lblVideoId
        '
        Me.lblVideoId.AutoSize = True
        Me.lblVideoId.Location = New System.Drawing.Point(1005, 160)
        Me.lblVideoId.Name = "lblVideoId"
        Me.lblVideoId.Size = New System.Drawing.Size(185, 25)
        Me.lblVideoId.TabIndex = 78
        Me.lblVideoId.Text = "This video ID only"
        Me.lblVideoId.Visible = False
        '
        'txtVideoId
        '
        Me.txtVideoId.Location = New System.Drawing.Point(809, 160)
        Me.txtVideoId.Name = "txtVideoId"
        Me.txtVideoId.Size = New System.Drawing.Size(190, 32)
        Me.txtVideoId.TabIndex = 77
        Me.txtVideoId.Visible = False
        '
        'lblMinComments
        '
        Me.lblMinComments.AutoSize = True
        Me.lblMinComments.Location = New System.Drawing.Point(1102, 206)
        Me.lblMinComments.Name = "lblMinComments"
        Me.lblMinComments.Size = New System.Drawing.Size(100, 25)
        Me.lblMinComments.TabIndex = 76
        Me.lblMinComments.Text = "min com."
        Me.lblMinComments.Visible = False
        '
        'lblUserCountry
        '
        Me.lblUserCountry.Location = New System.Drawing.Point(707, 123)
        Me.lblUserCountry.Name = "lblUserCountry"
        Me.lblUserCountry.Size = New System.Drawing.Size(172, 32)
        Me.lblUserCountry.TabIndex = 72
        Me.lblUserCountry.Text = "User country"
        '
        'cboUserCountry
        '
        Me.cboUserCountry.ForeColor = System.Drawing.Color.Red
        Me.cboUserCountry.FormattingEnabled = True
        Me.cboUserCountry.Location = New System.Drawing.Point(12, 123)
        Me.cboUserCountry.Name = "cboUserCountry"
        Me.cboUserCountry.Size = New System.Drawing.Size(667, 32)
        Me.cboUserCountry.TabIndex = 71
        '
        'lblAdvancedHelp
        '
        Me.lblAdvancedHelp.Location = New System.Drawing.Point(1242, 35)
        Me.lblAdvancedHelp.Name = "lblAdvancedHelp"
        Me.lblAdvancedHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAdvancedHelp.Size = New System.Drawing.Size(750, 194)
        Me.lblAdvancedHelp.TabIndex = 70
        Me.lblAdvancedHelp.Text = resources.GetString("lblAdvancedHelp.Text")
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(1242, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(244, 26)
        Me.Label14.TabIndex = 69
        Me.Label14.Text = "Advanced Search Tips"
        '
        'cboTweeterTweets
        '
        Me.cboTweeterTweets.FormattingEnabled = True
        Me.cboTweeterTweets.Items.AddRange(New Object() {"Exclude authors with this many posts", "Include authors with this many posts"})
        Me.cboTweeterTweets.Location = New System.Drawing.Point(1152, 362)
        Me.cboTweeterTweets.Name = "cboTweeterTweets"
        Me.cboTweeterTweets.Size = New System.Drawing.Size(420, 32)
        Me.cboTweeterTweets.TabIndex = 67
        Me.cboTweeterTweets.Text = "Exclude authors with this many posts"
        '
        'chkExcludeMatchingTweeters
        '
        Me.chkExcludeMatchingTweeters.AutoSize = True
        Me.chkExcludeMatchingTweeters.Location = New System.Drawing.Point(770, 358)
        Me.chkExcludeMatchingTweeters.Name = "chkExcludeMatchingTweeters"
        Me.chkExcludeMatchingTweeters.Size = New System.Drawing.Size(234, 54)
        Me.chkExcludeMatchingTweeters.TabIndex = 66
        Me.chkExcludeMatchingTweeters.Text = "Exclude matching" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "URL/source instead"
        Me.chkExcludeMatchingTweeters.UseVisualStyleBackColor = True
        '
        'txtNumberOfResultsToShow
        '
        Me.txtNumberOfResultsToShow.AcceptsReturn = True
        Me.txtNumberOfResultsToShow.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumberOfResultsToShow.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNumberOfResultsToShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumberOfResultsToShow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNumberOfResultsToShow.Location = New System.Drawing.Point(931, 7)
        Me.txtNumberOfResultsToShow.MaxLength = 0
        Me.txtNumberOfResultsToShow.Name = "txtNumberOfResultsToShow"
        Me.txtNumberOfResultsToShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumberOfResultsToShow.Size = New System.Drawing.Size(66, 32)
        Me.txtNumberOfResultsToShow.TabIndex = 42
        Me.txtNumberOfResultsToShow.Text = "38"
        '
        'txtFirstFeedToShow
        '
        Me.txtFirstFeedToShow.AcceptsReturn = True
        Me.txtFirstFeedToShow.BackColor = System.Drawing.SystemColors.Window
        Me.txtFirstFeedToShow.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFirstFeedToShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstFeedToShow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirstFeedToShow.Location = New System.Drawing.Point(478, 18)
        Me.txtFirstFeedToShow.MaxLength = 0
        Me.txtFirstFeedToShow.Name = "txtFirstFeedToShow"
        Me.txtFirstFeedToShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFirstFeedToShow.Size = New System.Drawing.Size(66, 32)
        Me.txtFirstFeedToShow.TabIndex = 36
        Me.txtFirstFeedToShow.Text = "1"
        '
        'chkTweetedByLabelTweeter
        '
        Me.chkTweetedByLabelTweeter.AutoSize = True
        Me.chkTweetedByLabelTweeter.Location = New System.Drawing.Point(618, 250)
        Me.chkTweetedByLabelTweeter.Name = "chkTweetedByLabelTweeter"
        Me.chkTweetedByLabelTweeter.Size = New System.Drawing.Size(285, 29)
        Me.chkTweetedByLabelTweeter.TabIndex = 63
        Me.chkTweetedByLabelTweeter.Text = "Only posted by label user"
        Me.chkTweetedByLabelTweeter.UseVisualStyleBackColor = True
        '
        'gpbCitations
        '
        Me.gpbCitations.Controls.Add(Me.txtMaxCitations)
        Me.gpbCitations.Controls.Add(Me.txtMinCitations)
        Me.gpbCitations.Controls.Add(Me.lblReposts)
        Me.gpbCitations.Location = New System.Drawing.Point(1584, 333)
        Me.gpbCitations.Name = "gpbCitations"
        Me.gpbCitations.Size = New System.Drawing.Size(376, 71)
        Me.gpbCitations.TabIndex = 62
        Me.gpbCitations.TabStop = False
        Me.gpbCitations.Visible = False
        '
        'txtMaxCitations
        '
        Me.txtMaxCitations.Location = New System.Drawing.Point(262, 21)
        Me.txtMaxCitations.Name = "txtMaxCitations"
        Me.txtMaxCitations.Size = New System.Drawing.Size(106, 32)
        Me.txtMaxCitations.TabIndex = 7
        '
        'txtMinCitations
        '
        Me.txtMinCitations.Location = New System.Drawing.Point(45, 21)
        Me.txtMinCitations.Name = "txtMinCitations"
        Me.txtMinCitations.Size = New System.Drawing.Size(58, 32)
        Me.txtMinCitations.TabIndex = 6
        Me.txtMinCitations.Text = "0"
        '
        'lblUsernameURL
        '
        Me.lblUsernameURL.AutoSize = True
        Me.lblUsernameURL.Location = New System.Drawing.Point(558, 360)
        Me.lblUsernameURL.Name = "lblUsernameURL"
        Me.lblUsernameURL.Size = New System.Drawing.Size(168, 50)
        Me.lblUsernameURL.TabIndex = 60
        Me.lblUsernameURL.Text = "Text must be in" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "username / URL"
        '
        'lblGender
        '
        Me.lblGender.AutoSize = True
        Me.lblGender.Location = New System.Drawing.Point(232, 365)
        Me.lblGender.Name = "lblGender"
        Me.lblGender.Size = New System.Drawing.Size(78, 50)
        Me.lblGender.TabIndex = 58
        Me.lblGender.Text = "User" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "gender"
        '
        'chkFilterOutDuplicates
        '
        Me.chkFilterOutDuplicates.AutoSize = True
        Me.chkFilterOutDuplicates.Location = New System.Drawing.Point(937, 86)
        Me.chkFilterOutDuplicates.Name = "chkFilterOutDuplicates"
        Me.chkFilterOutDuplicates.Size = New System.Drawing.Size(275, 29)
        Me.chkFilterOutDuplicates.TabIndex = 54
        Me.chkFilterOutDuplicates.Text = "Hide duplicates (v. slow)"
        Me.chkFilterOutDuplicates.UseVisualStyleBackColor = True
        '
        'chkHideHashtagsAndAts
        '
        Me.chkHideHashtagsAndAts.AutoSize = True
        Me.chkHideHashtagsAndAts.Location = New System.Drawing.Point(937, 51)
        Me.chkHideHashtagsAndAts.Name = "chkHideHashtagsAndAts"
        Me.chkHideHashtagsAndAts.Size = New System.Drawing.Size(228, 29)
        Me.chkHideHashtagsAndAts.TabIndex = 53
        Me.chkHideHashtagsAndAts.Text = "Hide #tags and @s"
        Me.chkHideHashtagsAndAts.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(598, 306)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(218, 25)
        Me.Label2.TabIndex = 52
        Me.Label2.Text = "Alternative subproject"
        '
        'cboSubProject
        '
        Me.cboSubProject.FormattingEnabled = True
        Me.cboSubProject.Location = New System.Drawing.Point(12, 306)
        Me.cboSubProject.Name = "cboSubProject"
        Me.cboSubProject.Size = New System.Drawing.Size(580, 32)
        Me.cboSubProject.TabIndex = 51
        '
        'optUseFirstItemDate
        '
        Me.optUseFirstItemDate.BackColor = System.Drawing.SystemColors.Control
        Me.optUseFirstItemDate.Checked = True
        Me.optUseFirstItemDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.optUseFirstItemDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseFirstItemDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optUseFirstItemDate.Location = New System.Drawing.Point(429, 77)
        Me.optUseFirstItemDate.Name = "optUseFirstItemDate"
        Me.optUseFirstItemDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optUseFirstItemDate.Size = New System.Drawing.Size(34, 32)
        Me.optUseFirstItemDate.TabIndex = 41
        Me.optUseFirstItemDate.TabStop = True
        Me.optUseFirstItemDate.UseVisualStyleBackColor = False
        '
        'chkHideBlankResults
        '
        Me.chkHideBlankResults.BackColor = System.Drawing.SystemColors.Control
        Me.chkHideBlankResults.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHideBlankResults.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHideBlankResults.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.chkHideBlankResults.Location = New System.Drawing.Point(937, 121)
        Me.chkHideBlankResults.Name = "chkHideBlankResults"
        Me.chkHideBlankResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHideBlankResults.Size = New System.Drawing.Size(270, 26)
        Me.chkHideBlankResults.TabIndex = 47
        Me.chkHideBlankResults.Text = "Hide blank results"
        Me.chkHideBlankResults.UseVisualStyleBackColor = False
        Me.chkHideBlankResults.Visible = False
        '
        'chkReportOneMatchPerFeedPerDay
        '
        Me.chkReportOneMatchPerFeedPerDay.BackColor = System.Drawing.SystemColors.Control
        Me.chkReportOneMatchPerFeedPerDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReportOneMatchPerFeedPerDay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReportOneMatchPerFeedPerDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReportOneMatchPerFeedPerDay.Location = New System.Drawing.Point(12, 17)
        Me.chkReportOneMatchPerFeedPerDay.Name = "chkReportOneMatchPerFeedPerDay"
        Me.chkReportOneMatchPerFeedPerDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReportOneMatchPerFeedPerDay.Size = New System.Drawing.Size(355, 62)
        Me.chkReportOneMatchPerFeedPerDay.TabIndex = 44
        Me.chkReportOneMatchPerFeedPerDay.Text = "Report a maximum of one match per user per interval"
        Me.chkReportOneMatchPerFeedPerDay.UseVisualStyleBackColor = False
        '
        'optUseFirstItemID
        '
        Me.optUseFirstItemID.BackColor = System.Drawing.SystemColors.Control
        Me.optUseFirstItemID.Cursor = System.Windows.Forms.Cursors.Default
        Me.optUseFirstItemID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseFirstItemID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optUseFirstItemID.Location = New System.Drawing.Point(429, 17)
        Me.optUseFirstItemID.Name = "optUseFirstItemID"
        Me.optUseFirstItemID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optUseFirstItemID.Size = New System.Drawing.Size(34, 32)
        Me.optUseFirstItemID.TabIndex = 40
        Me.optUseFirstItemID.TabStop = True
        Me.optUseFirstItemID.UseVisualStyleBackColor = False
        '
        'cboFirstDate
        '
        Me.cboFirstDate.BackColor = System.Drawing.SystemColors.Window
        Me.cboFirstDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFirstDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFirstDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFirstDate.Location = New System.Drawing.Point(469, 78)
        Me.cboFirstDate.Name = "cboFirstDate"
        Me.cboFirstDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFirstDate.Size = New System.Drawing.Size(210, 32)
        Me.cboFirstDate.TabIndex = 38
        Me.cboFirstDate.Text = "cboFirstDate"
        '
        'lblRestrictToThisUserId
        '
        Me.lblRestrictToThisUserId.BackColor = System.Drawing.SystemColors.Control
        Me.lblRestrictToThisUserId.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRestrictToThisUserId.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRestrictToThisUserId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRestrictToThisUserId.Location = New System.Drawing.Point(132, 244)
        Me.lblRestrictToThisUserId.Name = "lblRestrictToThisUserId"
        Me.lblRestrictToThisUserId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRestrictToThisUserId.Size = New System.Drawing.Size(253, 39)
        Me.lblRestrictToThisUserId.TabIndex = 46
        Me.lblRestrictToThisUserId.Text = "Restrict to this user ID"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(1012, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(178, 33)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "Results per page"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(685, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(194, 32)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "First date to show"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(558, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(278, 32)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "ID of first item to show"
        '
        'tctlSearchOptions
        '
        Me.tctlSearchOptions.Controls.Add(Me.tabAdvancedSearch)
        Me.tctlSearchOptions.Controls.Add(Me.tabSave)
        Me.tctlSearchOptions.Controls.Add(Me.tabSpam)
        Me.tctlSearchOptions.Controls.Add(Me.tabCowordComparisons)
        Me.tctlSearchOptions.Location = New System.Drawing.Point(7, 101)
        Me.tctlSearchOptions.Name = "tctlSearchOptions"
        Me.tctlSearchOptions.SelectedIndex = 0
        Me.tctlSearchOptions.Size = New System.Drawing.Size(2028, 478)
        Me.tctlSearchOptions.TabIndex = 45
        '
        'chkAutomaticallyUpdateListWithNewQueries
        '
        Me.chkAutomaticallyUpdateListWithNewQueries.AutoSize = True
        Me.chkAutomaticallyUpdateListWithNewQueries.Checked = True
        Me.chkAutomaticallyUpdateListWithNewQueries.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutomaticallyUpdateListWithNewQueries.Location = New System.Drawing.Point(2701, 1064)
        Me.chkAutomaticallyUpdateListWithNewQueries.Name = "chkAutomaticallyUpdateListWithNewQueries"
        Me.chkAutomaticallyUpdateListWithNewQueries.Size = New System.Drawing.Size(428, 29)
        Me.chkAutomaticallyUpdateListWithNewQueries.TabIndex = 71
        Me.chkAutomaticallyUpdateListWithNewQueries.Text = "Automatically update list for new queries"
        Me.chkAutomaticallyUpdateListWithNewQueries.UseVisualStyleBackColor = True
        '
        'lblGraphsOutOfPosition
        '
        Me.lblGraphsOutOfPosition.AutoSize = True
        Me.lblGraphsOutOfPosition.Location = New System.Drawing.Point(2259, 29)
        Me.lblGraphsOutOfPosition.Name = "lblGraphsOutOfPosition"
        Me.lblGraphsOutOfPosition.Size = New System.Drawing.Size(283, 75)
        Me.lblGraphsOutOfPosition.TabIndex = 72
        Me.lblGraphsOutOfPosition.Text = "If graphs are out of position," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "scroll to the top and select " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Jitter from the File menu"
        '
        'frmSearch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 25)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(3666, 1728)
        Me.Controls.Add(Me.cmdPrevious)
        Me.Controls.Add(Me.chkAutomaticallyUpdateListWithNewQueries)
        Me.Controls.Add(Me.pbProgressBar)
        Me.Controls.Add(Me.lblSubProject)
        Me.Controls.Add(Me.lnkResourceLink)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.cboSortBy)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.lklblMozdehHelp)
        Me.Controls.Add(Me.gpbxWordFrequencies)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.tctlSearchOptions)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtWordFrequencyOfMatches)
        Me.Controls.Add(Me.chkShowRawFeed)
        Me.Controls.Add(Me.txtSnippet)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lstFeedItems)
        Me.Controls.Add(Me.chtSentiment)
        Me.Controls.Add(Me.chtPosNeg)
        Me.Controls.Add(Me.chtRetweets)
        Me.Controls.Add(Me.lblGraphsOutOfPosition)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmSearch"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search"
        Me.gpbSentiment.ResumeLayout(False)
        Me.gpbSentiment.PerformLayout()
        Me.gpbxWordFrequencies.ResumeLayout(False)
        Me.gpbxWordFrequencies.PerformLayout()
        CType(Me.chtSentiment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chtRetweets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chtPosNeg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCowordComparisons.ResumeLayout(False)
        Me.tabCowordComparisons.PerformLayout()
        Me.tabSpam.ResumeLayout(False)
        Me.tabSpam.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tabSave.ResumeLayout(False)
        Me.tabSave.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabAdvancedSearch.ResumeLayout(False)
        Me.tabAdvancedSearch.PerformLayout()
        Me.gpbCitations.ResumeLayout(False)
        Me.gpbCitations.PerformLayout()
        Me.tctlSearchOptions.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
