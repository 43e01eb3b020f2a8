Partial Friend Class frmTimeSeriesScanning
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkCalculatePerFeed As System.Windows.Forms.CheckBox
    Public WithEvents optReportProportionOfFeedsPerDayContainingEachWord As System.Windows.Forms.RadioButton
    Public WithEvents optReportFeedsPerDayContainingEachWord As System.Windows.Forms.RadioButton
    Public WithEvents cboLastDate As System.Windows.Forms.ComboBox
    Public WithEvents cboFirstDate As System.Windows.Forms.ComboBox
    Public WithEvents chkReportGapsBetweenWords As System.Windows.Forms.CheckBox
    Public WithEvents chkIncludeSnippets As System.Windows.Forms.CheckBox
    Public WithEvents txtMaxWordDistance As System.Windows.Forms.TextBox
    Public WithEvents txtClusterProportion As System.Windows.Forms.TextBox
    Public WithEvents txtNumberOfWordsForTopStoriesReport As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents fraTopStoriesReport As System.Windows.Forms.GroupBox
    Public WithEvents chkMakeTopStoriesReport As System.Windows.Forms.CheckBox
    Public WithEvents txtDaysToJoinTogether As System.Windows.Forms.TextBox
    Public WithEvents cmdEditTimeSeriesFile As System.Windows.Forms.Button
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents chkDoSpikeTest As System.Windows.Forms.CheckBox
    Public WithEvents txtMinPostsToCount As System.Windows.Forms.TextBox
    Public WithEvents txtMinChiSquare As System.Windows.Forms.TextBox
    Public WithEvents optChiTest As System.Windows.Forms.RadioButton
    Public WithEvents txtBurstDays As System.Windows.Forms.TextBox
    Public WithEvents optNoTest As System.Windows.Forms.RadioButton
    Public WithEvents optBurstTest As System.Windows.Forms.RadioButton
    Public WithEvents optSpikeTest As System.Windows.Forms.RadioButton
    Public WithEvents txtDays As System.Windows.Forms.TextBox
    Public WithEvents chkUseMovingAverage As System.Windows.Forms.CheckBox
    Public WithEvents txtSpikeSizeOverAverageSize As System.Windows.Forms.TextBox
    Public WithEvents txtMinSpikeSize As System.Windows.Forms.TextBox
    Public WithEvents lblMinPostsToCount As System.Windows.Forms.Label
    Public WithEvents lblMinChiSquare As System.Windows.Forms.Label
    Public WithEvents lblStepDays As System.Windows.Forms.Label
    Public WithEvents lblDays As System.Windows.Forms.Label
    Public WithEvents lblSpikeSizeOverAverageSize As System.Windows.Forms.Label
    Public WithEvents lblMinSpikeSize As System.Windows.Forms.Label
    Public WithEvents fraSpikeTest As System.Windows.Forms.GroupBox
    Public WithEvents txtLastWordIDToConsider As System.Windows.Forms.TextBox
    Public WithEvents txtEarliestWordIDToConsider As System.Windows.Forms.TextBox
    Public WithEvents txtMaxWordFrequency As System.Windows.Forms.TextBox
    Public WithEvents txtMinWordFrequency As System.Windows.Forms.TextBox
    Public WithEvents cmdTimeSeriesFileForAllWordsMatchingConditions As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents _Line4_1 As System.Windows.Forms.Label
    Public WithEvents _Line4_0 As System.Windows.Forms.Label
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtFirstDayToConsider As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents gpEmoOptions As System.Windows.Forms.GroupBox
    Friend WithEvents optPositiveSpikeTest As System.Windows.Forms.RadioButton
    Friend WithEvents optNegativeSpikeTest As System.Windows.Forms.RadioButton
    Friend WithEvents optSubjectivitySpikeTest As System.Windows.Forms.RadioButton
    Friend WithEvents optNoSentimentTests As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMinItemsToStartScanning As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTimeSeriesScanning))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkReportGapsBetweenWords = New System.Windows.Forms.CheckBox
        Me.chkIncludeSnippets = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.optChiTest = New System.Windows.Forms.RadioButton
        Me.txtSpikeSizeOverAverageSize = New System.Windows.Forms.TextBox
        Me.lblStepDays = New System.Windows.Forms.Label
        Me.lblSpikeSizeOverAverageSize = New System.Windows.Forms.Label
        Me.lblMinSpikeSize = New System.Windows.Forms.Label
        Me.chkCalculatePerFeed = New System.Windows.Forms.CheckBox
        Me.optReportProportionOfFeedsPerDayContainingEachWord = New System.Windows.Forms.RadioButton
        Me.optReportFeedsPerDayContainingEachWord = New System.Windows.Forms.RadioButton
        Me.cboLastDate = New System.Windows.Forms.ComboBox
        Me.cboFirstDate = New System.Windows.Forms.ComboBox
        Me.fraTopStoriesReport = New System.Windows.Forms.GroupBox
        Me.txtMaxWordDistance = New System.Windows.Forms.TextBox
        Me.txtClusterProportion = New System.Windows.Forms.TextBox
        Me.txtNumberOfWordsForTopStoriesReport = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkMakeTopStoriesReport = New System.Windows.Forms.CheckBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.txtDaysToJoinTogether = New System.Windows.Forms.TextBox
        Me.cmdEditTimeSeriesFile = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkDoSpikeTest = New System.Windows.Forms.CheckBox
        Me.fraSpikeTest = New System.Windows.Forms.GroupBox
        Me.txtMinPostsToCount = New System.Windows.Forms.TextBox
        Me.txtMinChiSquare = New System.Windows.Forms.TextBox
        Me.txtBurstDays = New System.Windows.Forms.TextBox
        Me.optNoTest = New System.Windows.Forms.RadioButton
        Me.optBurstTest = New System.Windows.Forms.RadioButton
        Me.optSpikeTest = New System.Windows.Forms.RadioButton
        Me.txtDays = New System.Windows.Forms.TextBox
        Me.chkUseMovingAverage = New System.Windows.Forms.CheckBox
        Me.txtMinSpikeSize = New System.Windows.Forms.TextBox
        Me.lblMinPostsToCount = New System.Windows.Forms.Label
        Me.lblMinChiSquare = New System.Windows.Forms.Label
        Me.lblDays = New System.Windows.Forms.Label
        Me.txtLastWordIDToConsider = New System.Windows.Forms.TextBox
        Me.txtEarliestWordIDToConsider = New System.Windows.Forms.TextBox
        Me.txtMaxWordFrequency = New System.Windows.Forms.TextBox
        Me.txtMinWordFrequency = New System.Windows.Forms.TextBox
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me._Line4_1 = New System.Windows.Forms.Label
        Me._Line4_0 = New System.Windows.Forms.Label
        Me.Line3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Line2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFirstDayToConsider = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.gpEmoOptions = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtMinItemsToStartScanning = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.optNoSentimentTests = New System.Windows.Forms.RadioButton
        Me.optSubjectivitySpikeTest = New System.Windows.Forms.RadioButton
        Me.optNegativeSpikeTest = New System.Windows.Forms.RadioButton
        Me.optPositiveSpikeTest = New System.Windows.Forms.RadioButton
        Me.fraTopStoriesReport.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.fraSpikeTest.SuspendLayout()
        Me.gpEmoOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkReportGapsBetweenWords
        '
        Me.chkReportGapsBetweenWords.BackColor = System.Drawing.SystemColors.Control
        Me.chkReportGapsBetweenWords.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReportGapsBetweenWords.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReportGapsBetweenWords.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReportGapsBetweenWords.Location = New System.Drawing.Point(231, 530)
        Me.chkReportGapsBetweenWords.Name = "chkReportGapsBetweenWords"
        Me.chkReportGapsBetweenWords.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReportGapsBetweenWords.Size = New System.Drawing.Size(113, 25)
        Me.chkReportGapsBetweenWords.TabIndex = 37
        Me.chkReportGapsBetweenWords.Text = "Also Report Gaps Between Words"
        Me.ToolTip1.SetToolTip(Me.chkReportGapsBetweenWords, "I.e., for all words matching the above conditions, generate a time series of the " & _
                "number of days interval between successive occurrences of the word.")
        Me.chkReportGapsBetweenWords.UseVisualStyleBackColor = False
        '
        'chkIncludeSnippets
        '
        Me.chkIncludeSnippets.BackColor = System.Drawing.SystemColors.Control
        Me.chkIncludeSnippets.Checked = True
        Me.chkIncludeSnippets.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeSnippets.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIncludeSnippets.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeSnippets.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIncludeSnippets.Location = New System.Drawing.Point(208, 56)
        Me.chkIncludeSnippets.Name = "chkIncludeSnippets"
        Me.chkIncludeSnippets.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIncludeSnippets.Size = New System.Drawing.Size(104, 17)
        Me.chkIncludeSnippets.TabIndex = 43
        Me.chkIncludeSnippets.Text = "Include Snippets"
        Me.ToolTip1.SetToolTip(Me.chkIncludeSnippets, "Snippets are extra sections of text extracted from postings that describe the cont" & _
                "ext in which a word appeared")
        Me.chkIncludeSnippets.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(48, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(144, 24)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Proportion of cowords needed to cluster two terms"
        Me.ToolTip1.SetToolTip(Me.Label10, "Does not distinguish between common and rare words.")
        '
        'optChiTest
        '
        Me.optChiTest.BackColor = System.Drawing.SystemColors.Control
        Me.optChiTest.Checked = True
        Me.optChiTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.optChiTest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optChiTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optChiTest.Location = New System.Drawing.Point(8, 16)
        Me.optChiTest.Name = "optChiTest"
        Me.optChiTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optChiTest.Size = New System.Drawing.Size(104, 17)
        Me.optChiTest.TabIndex = 35
        Me.optChiTest.TabStop = True
        Me.optChiTest.Text = "Chi Square test"
        Me.ToolTip1.SetToolTip(Me.optChiTest, "Only for 1 day spikes")
        Me.optChiTest.UseVisualStyleBackColor = False
        '
        'txtSpikeSizeOverAverageSize
        '
        Me.txtSpikeSizeOverAverageSize.AcceptsReturn = True
        Me.txtSpikeSizeOverAverageSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtSpikeSizeOverAverageSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSpikeSizeOverAverageSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSpikeSizeOverAverageSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSpikeSizeOverAverageSize.Location = New System.Drawing.Point(184, 56)
        Me.txtSpikeSizeOverAverageSize.MaxLength = 0
        Me.txtSpikeSizeOverAverageSize.Name = "txtSpikeSizeOverAverageSize"
        Me.txtSpikeSizeOverAverageSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSpikeSizeOverAverageSize.Size = New System.Drawing.Size(25, 20)
        Me.txtSpikeSizeOverAverageSize.TabIndex = 11
        Me.txtSpikeSizeOverAverageSize.Text = "5"
        Me.ToolTip1.SetToolTip(Me.txtSpikeSizeOverAverageSize, "Too small value here means that common words like ""time"" will be chosen. In big co" & _
                "rpora, too large means nothing chosen")
        '
        'lblStepDays
        '
        Me.lblStepDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblStepDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStepDays.Enabled = False
        Me.lblStepDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStepDays.Location = New System.Drawing.Point(96, 96)
        Me.lblStepDays.Name = "lblStepDays"
        Me.lblStepDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStepDays.Size = New System.Drawing.Size(65, 41)
        Me.lblStepDays.TabIndex = 21
        Me.lblStepDays.Text = "consecutive raised days for a burst"
        Me.ToolTip1.SetToolTip(Me.lblStepDays, "I.e. a raised level for n consecutive days is a step")
        '
        'lblSpikeSizeOverAverageSize
        '
        Me.lblSpikeSizeOverAverageSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblSpikeSizeOverAverageSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSpikeSizeOverAverageSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpikeSizeOverAverageSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSpikeSizeOverAverageSize.Location = New System.Drawing.Point(216, 56)
        Me.lblSpikeSizeOverAverageSize.Name = "lblSpikeSizeOverAverageSize"
        Me.lblSpikeSizeOverAverageSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSpikeSizeOverAverageSize.Size = New System.Drawing.Size(113, 25)
        Me.lblSpikeSizeOverAverageSize.TabIndex = 12
        Me.lblSpikeSizeOverAverageSize.Text = "Min spike or step size / average size"
        Me.ToolTip1.SetToolTip(Me.lblSpikeSizeOverAverageSize, "proportion of posts in one day")
        '
        'lblMinSpikeSize
        '
        Me.lblMinSpikeSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinSpikeSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinSpikeSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinSpikeSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinSpikeSize.Location = New System.Drawing.Point(216, 88)
        Me.lblMinSpikeSize.Name = "lblMinSpikeSize"
        Me.lblMinSpikeSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinSpikeSize.Size = New System.Drawing.Size(113, 17)
        Me.lblMinSpikeSize.TabIndex = 9
        Me.lblMinSpikeSize.Text = "Min spike or step size "
        Me.ToolTip1.SetToolTip(Me.lblMinSpikeSize, "proportion of posts in one day")
        '
        'chkCalculatePerFeed
        '
        Me.chkCalculatePerFeed.BackColor = System.Drawing.SystemColors.Control
        Me.chkCalculatePerFeed.Checked = True
        Me.chkCalculatePerFeed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCalculatePerFeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCalculatePerFeed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCalculatePerFeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCalculatePerFeed.Location = New System.Drawing.Point(16, 320)
        Me.chkCalculatePerFeed.Name = "chkCalculatePerFeed"
        Me.chkCalculatePerFeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCalculatePerFeed.Size = New System.Drawing.Size(409, 33)
        Me.chkCalculatePerFeed.TabIndex = 47
        Me.chkCalculatePerFeed.Text = "Perform daily calculations ""per whole feed"" rather than ""per item"" i.e. at most one i" & _
            "tem is allowed per feed on each day"
        Me.chkCalculatePerFeed.UseVisualStyleBackColor = False
        '
        'optReportProportionOfFeedsPerDayContainingEachWord
        '
        Me.optReportProportionOfFeedsPerDayContainingEachWord.BackColor = System.Drawing.SystemColors.Control
        Me.optReportProportionOfFeedsPerDayContainingEachWord.Checked = True
        Me.optReportProportionOfFeedsPerDayContainingEachWord.Cursor = System.Windows.Forms.Cursors.Default
        Me.optReportProportionOfFeedsPerDayContainingEachWord.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optReportProportionOfFeedsPerDayContainingEachWord.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optReportProportionOfFeedsPerDayContainingEachWord.Location = New System.Drawing.Point(16, 496)
        Me.optReportProportionOfFeedsPerDayContainingEachWord.Name = "optReportProportionOfFeedsPerDayContainingEachWord"
        Me.optReportProportionOfFeedsPerDayContainingEachWord.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optReportProportionOfFeedsPerDayContainingEachWord.Size = New System.Drawing.Size(368, 17)
        Me.optReportProportionOfFeedsPerDayContainingEachWord.TabIndex = 42
        Me.optReportProportionOfFeedsPerDayContainingEachWord.TabStop = True
        Me.optReportProportionOfFeedsPerDayContainingEachWord.Text = "Report Proportion of Feeds or Items Per Day Containing Each Word"
        Me.optReportProportionOfFeedsPerDayContainingEachWord.UseVisualStyleBackColor = False
        '
        'optReportFeedsPerDayContainingEachWord
        '
        Me.optReportFeedsPerDayContainingEachWord.BackColor = System.Drawing.SystemColors.Control
        Me.optReportFeedsPerDayContainingEachWord.Cursor = System.Windows.Forms.Cursors.Default
        Me.optReportFeedsPerDayContainingEachWord.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optReportFeedsPerDayContainingEachWord.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optReportFeedsPerDayContainingEachWord.Location = New System.Drawing.Point(16, 480)
        Me.optReportFeedsPerDayContainingEachWord.Name = "optReportFeedsPerDayContainingEachWord"
        Me.optReportFeedsPerDayContainingEachWord.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optReportFeedsPerDayContainingEachWord.Size = New System.Drawing.Size(337, 17)
        Me.optReportFeedsPerDayContainingEachWord.TabIndex = 41
        Me.optReportFeedsPerDayContainingEachWord.TabStop = True
        Me.optReportFeedsPerDayContainingEachWord.Text = "Report Total Feeds or Items Per Day Containing Each Word"
        Me.optReportFeedsPerDayContainingEachWord.UseVisualStyleBackColor = False
        '
        'cboLastDate
        '
        Me.cboLastDate.BackColor = System.Drawing.SystemColors.Window
        Me.cboLastDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLastDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLastDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLastDate.Location = New System.Drawing.Point(200, 72)
        Me.cboLastDate.Name = "cboLastDate"
        Me.cboLastDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLastDate.Size = New System.Drawing.Size(97, 22)
        Me.cboLastDate.TabIndex = 40
        Me.cboLastDate.Text = "cboLastDate"
        '
        'cboFirstDate
        '
        Me.cboFirstDate.BackColor = System.Drawing.SystemColors.Window
        Me.cboFirstDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFirstDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFirstDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFirstDate.Location = New System.Drawing.Point(80, 72)
        Me.cboFirstDate.Name = "cboFirstDate"
        Me.cboFirstDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFirstDate.Size = New System.Drawing.Size(97, 22)
        Me.cboFirstDate.TabIndex = 39
        Me.cboFirstDate.Text = "cboFirstDate"
        '
        'fraTopStoriesReport
        '
        Me.fraTopStoriesReport.BackColor = System.Drawing.SystemColors.Control
        Me.fraTopStoriesReport.Controls.Add(Me.chkIncludeSnippets)
        Me.fraTopStoriesReport.Controls.Add(Me.txtMaxWordDistance)
        Me.fraTopStoriesReport.Controls.Add(Me.txtClusterProportion)
        Me.fraTopStoriesReport.Controls.Add(Me.txtNumberOfWordsForTopStoriesReport)
        Me.fraTopStoriesReport.Controls.Add(Me.Label11)
        Me.fraTopStoriesReport.Controls.Add(Me.Label10)
        Me.fraTopStoriesReport.Controls.Add(Me.Label2)
        Me.fraTopStoriesReport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTopStoriesReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTopStoriesReport.Location = New System.Drawing.Point(16, 384)
        Me.fraTopStoriesReport.Name = "fraTopStoriesReport"
        Me.fraTopStoriesReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTopStoriesReport.Size = New System.Drawing.Size(329, 80)
        Me.fraTopStoriesReport.TabIndex = 28
        Me.fraTopStoriesReport.TabStop = False
        '
        'txtMaxWordDistance
        '
        Me.txtMaxWordDistance.AcceptsReturn = True
        Me.txtMaxWordDistance.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxWordDistance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxWordDistance.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxWordDistance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxWordDistance.Location = New System.Drawing.Point(152, 16)
        Me.txtMaxWordDistance.MaxLength = 0
        Me.txtMaxWordDistance.Name = "txtMaxWordDistance"
        Me.txtMaxWordDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxWordDistance.Size = New System.Drawing.Size(41, 20)
        Me.txtMaxWordDistance.TabIndex = 33
        Me.txtMaxWordDistance.Text = "160"
        '
        'txtClusterProportion
        '
        Me.txtClusterProportion.AcceptsReturn = True
        Me.txtClusterProportion.BackColor = System.Drawing.SystemColors.Window
        Me.txtClusterProportion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtClusterProportion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClusterProportion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtClusterProportion.Location = New System.Drawing.Point(8, 40)
        Me.txtClusterProportion.MaxLength = 0
        Me.txtClusterProportion.Name = "txtClusterProportion"
        Me.txtClusterProportion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtClusterProportion.Size = New System.Drawing.Size(33, 20)
        Me.txtClusterProportion.TabIndex = 31
        Me.txtClusterProportion.Text = "0.3"
        '
        'txtNumberOfWordsForTopStoriesReport
        '
        Me.txtNumberOfWordsForTopStoriesReport.AcceptsReturn = True
        Me.txtNumberOfWordsForTopStoriesReport.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumberOfWordsForTopStoriesReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNumberOfWordsForTopStoriesReport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumberOfWordsForTopStoriesReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNumberOfWordsForTopStoriesReport.Location = New System.Drawing.Point(8, 16)
        Me.txtNumberOfWordsForTopStoriesReport.MaxLength = 0
        Me.txtNumberOfWordsForTopStoriesReport.Name = "txtNumberOfWordsForTopStoriesReport"
        Me.txtNumberOfWordsForTopStoriesReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumberOfWordsForTopStoriesReport.Size = New System.Drawing.Size(33, 20)
        Me.txtNumberOfWordsForTopStoriesReport.TabIndex = 29
        Me.txtNumberOfWordsForTopStoriesReport.Text = "1000"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(200, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(121, 33)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "Maximum allowable word distance"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(48, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(97, 17)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Words To Check"
        '
        'chkMakeTopStoriesReport
        '
        Me.chkMakeTopStoriesReport.BackColor = System.Drawing.SystemColors.Control
        Me.chkMakeTopStoriesReport.Checked = True
        Me.chkMakeTopStoriesReport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMakeTopStoriesReport.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMakeTopStoriesReport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMakeTopStoriesReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMakeTopStoriesReport.Location = New System.Drawing.Point(16, 368)
        Me.chkMakeTopStoriesReport.Name = "chkMakeTopStoriesReport"
        Me.chkMakeTopStoriesReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMakeTopStoriesReport.Size = New System.Drawing.Size(440, 16)
        Me.chkMakeTopStoriesReport.TabIndex = 27
        Me.chkMakeTopStoriesReport.Text = "Make Top Stories Report (identify biggest spike words and extract feed for each o" & _
            "ne)"
        Me.chkMakeTopStoriesReport.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtDaysToJoinTogether)
        Me.Frame1.Controls.Add(Me.cmdEditTimeSeriesFile)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 584)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(329, 81)
        Me.Frame1.TabIndex = 22
        Me.Frame1.TabStop = False
        '
        'txtDaysToJoinTogether
        '
        Me.txtDaysToJoinTogether.AcceptsReturn = True
        Me.txtDaysToJoinTogether.BackColor = System.Drawing.SystemColors.Window
        Me.txtDaysToJoinTogether.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDaysToJoinTogether.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDaysToJoinTogether.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDaysToJoinTogether.Location = New System.Drawing.Point(8, 40)
        Me.txtDaysToJoinTogether.MaxLength = 0
        Me.txtDaysToJoinTogether.Name = "txtDaysToJoinTogether"
        Me.txtDaysToJoinTogether.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDaysToJoinTogether.Size = New System.Drawing.Size(33, 20)
        Me.txtDaysToJoinTogether.TabIndex = 25
        Me.txtDaysToJoinTogether.Text = "1"
        '
        'cmdEditTimeSeriesFile
        '
        Me.cmdEditTimeSeriesFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditTimeSeriesFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditTimeSeriesFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditTimeSeriesFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditTimeSeriesFile.Location = New System.Drawing.Point(184, 32)
        Me.cmdEditTimeSeriesFile.Name = "cmdEditTimeSeriesFile"
        Me.cmdEditTimeSeriesFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditTimeSeriesFile.Size = New System.Drawing.Size(129, 33)
        Me.cmdEditTimeSeriesFile.TabIndex = 23
        Me.cmdEditTimeSeriesFile.Text = "Edit Time Series File"
        Me.cmdEditTimeSeriesFile.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(48, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(105, 17)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "days to add together"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(24, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(241, 17)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Use above lead-in time"
        '
        'chkDoSpikeTest
        '
        Me.chkDoSpikeTest.BackColor = System.Drawing.SystemColors.Control
        Me.chkDoSpikeTest.Checked = True
        Me.chkDoSpikeTest.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDoSpikeTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDoSpikeTest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDoSpikeTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDoSpikeTest.Location = New System.Drawing.Point(24, 104)
        Me.chkDoSpikeTest.Name = "chkDoSpikeTest"
        Me.chkDoSpikeTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDoSpikeTest.Size = New System.Drawing.Size(216, 16)
        Me.chkDoSpikeTest.TabIndex = 13
        Me.chkDoSpikeTest.Text = "Do Spike or Burst (step) Test"
        Me.chkDoSpikeTest.UseVisualStyleBackColor = False
        '
        'fraSpikeTest
        '
        Me.fraSpikeTest.BackColor = System.Drawing.SystemColors.Control
        Me.fraSpikeTest.Controls.Add(Me.txtMinPostsToCount)
        Me.fraSpikeTest.Controls.Add(Me.txtMinChiSquare)
        Me.fraSpikeTest.Controls.Add(Me.optChiTest)
        Me.fraSpikeTest.Controls.Add(Me.txtBurstDays)
        Me.fraSpikeTest.Controls.Add(Me.optNoTest)
        Me.fraSpikeTest.Controls.Add(Me.optBurstTest)
        Me.fraSpikeTest.Controls.Add(Me.optSpikeTest)
        Me.fraSpikeTest.Controls.Add(Me.txtDays)
        Me.fraSpikeTest.Controls.Add(Me.chkUseMovingAverage)
        Me.fraSpikeTest.Controls.Add(Me.txtSpikeSizeOverAverageSize)
        Me.fraSpikeTest.Controls.Add(Me.txtMinSpikeSize)
        Me.fraSpikeTest.Controls.Add(Me.lblMinPostsToCount)
        Me.fraSpikeTest.Controls.Add(Me.lblMinChiSquare)
        Me.fraSpikeTest.Controls.Add(Me.lblStepDays)
        Me.fraSpikeTest.Controls.Add(Me.lblDays)
        Me.fraSpikeTest.Controls.Add(Me.lblSpikeSizeOverAverageSize)
        Me.fraSpikeTest.Controls.Add(Me.lblMinSpikeSize)
        Me.fraSpikeTest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSpikeTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSpikeTest.Location = New System.Drawing.Point(16, 128)
        Me.fraSpikeTest.Name = "fraSpikeTest"
        Me.fraSpikeTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSpikeTest.Size = New System.Drawing.Size(449, 177)
        Me.fraSpikeTest.TabIndex = 7
        Me.fraSpikeTest.TabStop = False
        '
        'txtMinPostsToCount
        '
        Me.txtMinPostsToCount.AcceptsReturn = True
        Me.txtMinPostsToCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinPostsToCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinPostsToCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinPostsToCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinPostsToCount.Location = New System.Drawing.Point(368, 24)
        Me.txtMinPostsToCount.MaxLength = 0
        Me.txtMinPostsToCount.Name = "txtMinPostsToCount"
        Me.txtMinPostsToCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinPostsToCount.Size = New System.Drawing.Size(33, 20)
        Me.txtMinPostsToCount.TabIndex = 48
        Me.txtMinPostsToCount.Text = "3"
        '
        'txtMinChiSquare
        '
        Me.txtMinChiSquare.AcceptsReturn = True
        Me.txtMinChiSquare.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinChiSquare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinChiSquare.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinChiSquare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinChiSquare.Location = New System.Drawing.Point(112, 16)
        Me.txtMinChiSquare.MaxLength = 0
        Me.txtMinChiSquare.Name = "txtMinChiSquare"
        Me.txtMinChiSquare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinChiSquare.Size = New System.Drawing.Size(33, 20)
        Me.txtMinChiSquare.TabIndex = 45
        Me.txtMinChiSquare.Text = "50"
        '
        'txtBurstDays
        '
        Me.txtBurstDays.AcceptsReturn = True
        Me.txtBurstDays.BackColor = System.Drawing.SystemColors.Window
        Me.txtBurstDays.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBurstDays.Enabled = False
        Me.txtBurstDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBurstDays.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBurstDays.Location = New System.Drawing.Point(112, 72)
        Me.txtBurstDays.MaxLength = 0
        Me.txtBurstDays.Name = "txtBurstDays"
        Me.txtBurstDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBurstDays.Size = New System.Drawing.Size(33, 20)
        Me.txtBurstDays.TabIndex = 20
        Me.txtBurstDays.Text = "3"
        '
        'optNoTest
        '
        Me.optNoTest.BackColor = System.Drawing.SystemColors.Control
        Me.optNoTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNoTest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNoTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNoTest.Location = New System.Drawing.Point(8, 144)
        Me.optNoTest.Name = "optNoTest"
        Me.optNoTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNoTest.Size = New System.Drawing.Size(73, 24)
        Me.optNoTest.TabIndex = 19
        Me.optNoTest.Text = "No Test"
        Me.optNoTest.UseVisualStyleBackColor = False
        '
        'optBurstTest
        '
        Me.optBurstTest.BackColor = System.Drawing.SystemColors.Control
        Me.optBurstTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.optBurstTest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBurstTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBurstTest.Location = New System.Drawing.Point(8, 72)
        Me.optBurstTest.Name = "optBurstTest"
        Me.optBurstTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optBurstTest.Size = New System.Drawing.Size(73, 17)
        Me.optBurstTest.TabIndex = 18
        Me.optBurstTest.Text = "Burst Test"
        Me.optBurstTest.UseVisualStyleBackColor = False
        '
        'optSpikeTest
        '
        Me.optSpikeTest.BackColor = System.Drawing.SystemColors.Control
        Me.optSpikeTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSpikeTest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSpikeTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSpikeTest.Location = New System.Drawing.Point(8, 48)
        Me.optSpikeTest.Name = "optSpikeTest"
        Me.optSpikeTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSpikeTest.Size = New System.Drawing.Size(80, 17)
        Me.optSpikeTest.TabIndex = 17
        Me.optSpikeTest.Text = "Spike Test"
        Me.optSpikeTest.UseVisualStyleBackColor = False
        '
        'txtDays
        '
        Me.txtDays.AcceptsReturn = True
        Me.txtDays.BackColor = System.Drawing.SystemColors.Window
        Me.txtDays.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDays.Enabled = False
        Me.txtDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDays.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDays.Location = New System.Drawing.Point(280, 152)
        Me.txtDays.MaxLength = 0
        Me.txtDays.Name = "txtDays"
        Me.txtDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDays.Size = New System.Drawing.Size(33, 20)
        Me.txtDays.TabIndex = 15
        Me.txtDays.Text = "4"
        Me.txtDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkUseMovingAverage
        '
        Me.chkUseMovingAverage.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseMovingAverage.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseMovingAverage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseMovingAverage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseMovingAverage.Location = New System.Drawing.Point(200, 112)
        Me.chkUseMovingAverage.Name = "chkUseMovingAverage"
        Me.chkUseMovingAverage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseMovingAverage.Size = New System.Drawing.Size(121, 41)
        Me.chkUseMovingAverage.TabIndex = 14
        Me.chkUseMovingAverage.Text = "Use Moving Average instead of full time series"
        Me.chkUseMovingAverage.UseVisualStyleBackColor = False
        '
        'txtMinSpikeSize
        '
        Me.txtMinSpikeSize.AcceptsReturn = True
        Me.txtMinSpikeSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinSpikeSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinSpikeSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinSpikeSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinSpikeSize.Location = New System.Drawing.Point(160, 80)
        Me.txtMinSpikeSize.MaxLength = 0
        Me.txtMinSpikeSize.Name = "txtMinSpikeSize"
        Me.txtMinSpikeSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinSpikeSize.Size = New System.Drawing.Size(49, 20)
        Me.txtMinSpikeSize.TabIndex = 8
        Me.txtMinSpikeSize.Text = "0.001"
        '
        'lblMinPostsToCount
        '
        Me.lblMinPostsToCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinPostsToCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinPostsToCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinPostsToCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinPostsToCount.Location = New System.Drawing.Point(360, 48)
        Me.lblMinPostsToCount.Name = "lblMinPostsToCount"
        Me.lblMinPostsToCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinPostsToCount.Size = New System.Drawing.Size(81, 120)
        Me.lblMinPostsToCount.TabIndex = 49
        Me.lblMinPostsToCount.Text = "Minimum number of posts to count as a spike (set this higher to avoid domination " & _
            "by low posting volume days)"
        '
        'lblMinChiSquare
        '
        Me.lblMinChiSquare.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinChiSquare.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinChiSquare.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinChiSquare.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinChiSquare.Location = New System.Drawing.Point(152, 16)
        Me.lblMinChiSquare.Name = "lblMinChiSquare"
        Me.lblMinChiSquare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinChiSquare.Size = New System.Drawing.Size(145, 17)
        Me.lblMinChiSquare.TabIndex = 46
        Me.lblMinChiSquare.Text = "Min chi-sq value to report"
        '
        'lblDays
        '
        Me.lblDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDays.Enabled = False
        Me.lblDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDays.Location = New System.Drawing.Point(320, 152)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDays.Size = New System.Drawing.Size(32, 17)
        Me.lblDays.TabIndex = 16
        Me.lblDays.Text = "days"
        '
        'txtLastWordIDToConsider
        '
        Me.txtLastWordIDToConsider.AcceptsReturn = True
        Me.txtLastWordIDToConsider.BackColor = System.Drawing.SystemColors.Window
        Me.txtLastWordIDToConsider.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLastWordIDToConsider.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLastWordIDToConsider.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLastWordIDToConsider.Location = New System.Drawing.Point(224, 8)
        Me.txtLastWordIDToConsider.MaxLength = 0
        Me.txtLastWordIDToConsider.Name = "txtLastWordIDToConsider"
        Me.txtLastWordIDToConsider.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLastWordIDToConsider.Size = New System.Drawing.Size(73, 20)
        Me.txtLastWordIDToConsider.TabIndex = 5
        Me.txtLastWordIDToConsider.Text = "Max"
        '
        'txtEarliestWordIDToConsider
        '
        Me.txtEarliestWordIDToConsider.AcceptsReturn = True
        Me.txtEarliestWordIDToConsider.BackColor = System.Drawing.SystemColors.Window
        Me.txtEarliestWordIDToConsider.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEarliestWordIDToConsider.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEarliestWordIDToConsider.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEarliestWordIDToConsider.Location = New System.Drawing.Point(160, 8)
        Me.txtEarliestWordIDToConsider.MaxLength = 0
        Me.txtEarliestWordIDToConsider.Name = "txtEarliestWordIDToConsider"
        Me.txtEarliestWordIDToConsider.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEarliestWordIDToConsider.Size = New System.Drawing.Size(41, 20)
        Me.txtEarliestWordIDToConsider.TabIndex = 4
        Me.txtEarliestWordIDToConsider.Text = "1"
        '
        'txtMaxWordFrequency
        '
        Me.txtMaxWordFrequency.AcceptsReturn = True
        Me.txtMaxWordFrequency.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxWordFrequency.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxWordFrequency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxWordFrequency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxWordFrequency.Location = New System.Drawing.Point(224, 40)
        Me.txtMaxWordFrequency.MaxLength = 0
        Me.txtMaxWordFrequency.Name = "txtMaxWordFrequency"
        Me.txtMaxWordFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxWordFrequency.Size = New System.Drawing.Size(73, 20)
        Me.txtMaxWordFrequency.TabIndex = 3
        Me.txtMaxWordFrequency.Text = "1000000"
        '
        'txtMinWordFrequency
        '
        Me.txtMinWordFrequency.AcceptsReturn = True
        Me.txtMinWordFrequency.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinWordFrequency.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinWordFrequency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinWordFrequency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinWordFrequency.Location = New System.Drawing.Point(160, 40)
        Me.txtMinWordFrequency.MaxLength = 0
        Me.txtMinWordFrequency.Name = "txtMinWordFrequency"
        Me.txtMinWordFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinWordFrequency.Size = New System.Drawing.Size(41, 20)
        Me.txtMinWordFrequency.TabIndex = 2
        Me.txtMinWordFrequency.Text = "2"
        '
        'cmdTimeSeriesFileForAllWordsMatchingConditions
        '
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.Location = New System.Drawing.Point(16, 520)
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.Name = "cmdTimeSeriesFileForAllWordsMatchingConditions"
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.Size = New System.Drawing.Size(176, 42)
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.TabIndex = 0
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.Text = "Make Time Series File For All Words Matching Conditions"
        Me.cmdTimeSeriesFileForAllWordsMatchingConditions.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(528, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(353, 448)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        '_Line4_1
        '
        Me._Line4_1.BackColor = System.Drawing.SystemColors.WindowText
        Me._Line4_1.Location = New System.Drawing.Point(208, 48)
        Me._Line4_1.Name = "_Line4_1"
        Me._Line4_1.Size = New System.Drawing.Size(8, 1)
        Me._Line4_1.TabIndex = 48
        '
        '_Line4_0
        '
        Me._Line4_0.BackColor = System.Drawing.SystemColors.WindowText
        Me._Line4_0.Location = New System.Drawing.Point(208, 16)
        Me._Line4_0.Name = "_Line4_0"
        Me._Line4_0.Size = New System.Drawing.Size(8, 1)
        Me._Line4_0.TabIndex = 49
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Location = New System.Drawing.Point(184, 80)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(8, 1)
        Me.Line3.TabIndex = 50
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(48, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(33, 17)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Dates"
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(8, 576)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(336, 1)
        Me.Line2.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(40, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(112, 17)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Word IDs to consider"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(32, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(121, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "#items containing word"
        '
        'txtFirstDayToConsider
        '
        Me.txtFirstDayToConsider.AcceptsReturn = True
        Me.txtFirstDayToConsider.BackColor = System.Drawing.SystemColors.Window
        Me.txtFirstDayToConsider.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFirstDayToConsider.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstDayToConsider.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirstDayToConsider.Location = New System.Drawing.Point(488, 24)
        Me.txtFirstDayToConsider.MaxLength = 0
        Me.txtFirstDayToConsider.Name = "txtFirstDayToConsider"
        Me.txtFirstDayToConsider.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFirstDayToConsider.Size = New System.Drawing.Size(25, 20)
        Me.txtFirstDayToConsider.TabIndex = 52
        Me.txtFirstDayToConsider.Text = "10"
        Me.txtFirstDayToConsider.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(528, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(224, 24)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "Default first day to consider"
        Me.Label5.Visible = False
        '
        'gpEmoOptions
        '
        Me.gpEmoOptions.Controls.Add(Me.Label12)
        Me.gpEmoOptions.Controls.Add(Me.txtMinItemsToStartScanning)
        Me.gpEmoOptions.Controls.Add(Me.Label7)
        Me.gpEmoOptions.Controls.Add(Me.optNoSentimentTests)
        Me.gpEmoOptions.Controls.Add(Me.optSubjectivitySpikeTest)
        Me.gpEmoOptions.Controls.Add(Me.optNegativeSpikeTest)
        Me.gpEmoOptions.Controls.Add(Me.optPositiveSpikeTest)
        Me.gpEmoOptions.Enabled = False
        Me.gpEmoOptions.Location = New System.Drawing.Point(528, 504)
        Me.gpEmoOptions.Name = "gpEmoOptions"
        Me.gpEmoOptions.Size = New System.Drawing.Size(312, 136)
        Me.gpEmoOptions.TabIndex = 54
        Me.gpEmoOptions.TabStop = False
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(136, 16)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Min items to start scanning"
        '
        'txtMinItemsToStartScanning
        '
        Me.txtMinItemsToStartScanning.Location = New System.Drawing.Point(200, 80)
        Me.txtMinItemsToStartScanning.Name = "txtMinItemsToStartScanning"
        Me.txtMinItemsToStartScanning.Size = New System.Drawing.Size(64, 20)
        Me.txtMinItemsToStartScanning.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Can't use with moving average"
        '
        'optNoSentimentTests
        '
        Me.optNoSentimentTests.Checked = True
        Me.optNoSentimentTests.Location = New System.Drawing.Point(152, 48)
        Me.optNoSentimentTests.Name = "optNoSentimentTests"
        Me.optNoSentimentTests.Size = New System.Drawing.Size(128, 24)
        Me.optNoSentimentTests.TabIndex = 3
        Me.optNoSentimentTests.TabStop = True
        Me.optNoSentimentTests.Text = "No sentiment tests"
        '
        'optSubjectivitySpikeTest
        '
        Me.optSubjectivitySpikeTest.Location = New System.Drawing.Point(152, 24)
        Me.optSubjectivitySpikeTest.Name = "optSubjectivitySpikeTest"
        Me.optSubjectivitySpikeTest.Size = New System.Drawing.Size(152, 16)
        Me.optSubjectivitySpikeTest.TabIndex = 2
        Me.optSubjectivitySpikeTest.Text = "Subjectivity Spike Test"
        '
        'optNegativeSpikeTest
        '
        Me.optNegativeSpikeTest.Location = New System.Drawing.Point(16, 48)
        Me.optNegativeSpikeTest.Name = "optNegativeSpikeTest"
        Me.optNegativeSpikeTest.Size = New System.Drawing.Size(120, 24)
        Me.optNegativeSpikeTest.TabIndex = 1
        Me.optNegativeSpikeTest.Text = "Negative Spike Test"
        '
        'optPositiveSpikeTest
        '
        Me.optPositiveSpikeTest.Location = New System.Drawing.Point(16, 24)
        Me.optPositiveSpikeTest.Name = "optPositiveSpikeTest"
        Me.optPositiveSpikeTest.Size = New System.Drawing.Size(120, 16)
        Me.optPositiveSpikeTest.TabIndex = 0
        Me.optPositiveSpikeTest.Text = "Positive Spike Test"
        '
        'frmTimeSeriesScanning
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(896, 686)
        Me.Controls.Add(Me.gpEmoOptions)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtFirstDayToConsider)
        Me.Controls.Add(Me.chkCalculatePerFeed)
        Me.Controls.Add(Me.optReportProportionOfFeedsPerDayContainingEachWord)
        Me.Controls.Add(Me.chkDoSpikeTest)
        Me.Controls.Add(Me.txtLastWordIDToConsider)
        Me.Controls.Add(Me.txtEarliestWordIDToConsider)
        Me.Controls.Add(Me.txtMaxWordFrequency)
        Me.Controls.Add(Me.txtMinWordFrequency)
        Me.Controls.Add(Me.optReportFeedsPerDayContainingEachWord)
        Me.Controls.Add(Me.cboLastDate)
        Me.Controls.Add(Me.cboFirstDate)
        Me.Controls.Add(Me.chkReportGapsBetweenWords)
        Me.Controls.Add(Me.fraTopStoriesReport)
        Me.Controls.Add(Me.chkMakeTopStoriesReport)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.fraSpikeTest)
        Me.Controls.Add(Me.cmdTimeSeriesFileForAllWordsMatchingConditions)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me._Line4_1)
        Me.Controls.Add(Me._Line4_0)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmTimeSeriesScanning"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Word Time Series Scanning"
        Me.fraTopStoriesReport.ResumeLayout(False)
        Me.fraTopStoriesReport.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.fraSpikeTest.ResumeLayout(False)
        Me.fraSpikeTest.PerformLayout()
        Me.gpEmoOptions.ResumeLayout(False)
        Me.gpEmoOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
