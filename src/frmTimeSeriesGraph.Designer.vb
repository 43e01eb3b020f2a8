Partial Class frmTimeSeriesGraph
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents opt3DLine As System.Windows.Forms.RadioButton
    Public WithEvents opt2DLine As System.Windows.Forms.RadioButton
    Public WithEvents opt2DBar As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents txtSearch As System.Windows.Forms.TextBox
    Public WithEvents txtDailyCounts As System.Windows.Forms.TextBox
    Public WithEvents ttToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents chkSearchSelectedProject As System.Windows.Forms.CheckBox
    Friend WithEvents txtMinItemsToDrawOnGraph As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtSentimentCounts As System.Windows.Forms.TextBox
    Friend WithEvents gpGraphFormattingOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSmoothLine As System.Windows.Forms.Button
    Friend WithEvents chkShowGraphFormattingOptions As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSetMinimumEmotionTo1 As System.Windows.Forms.Button
    Friend WithEvents txtEmotionBucketSize As System.Windows.Forms.TextBox
    Friend WithEvents cmdBucketEmotion As System.Windows.Forms.Button
    Friend WithEvents cmdBucketTimeSeries As System.Windows.Forms.Button
    Friend WithEvents txtTimeSeriesBucketSize As System.Windows.Forms.TextBox
    Friend WithEvents cmdPrintGraphs As System.Windows.Forms.Button
    Friend WithEvents prdPrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents pnlEmoInfo As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNegSubj As System.Windows.Forms.TextBox
    Friend WithEvents txtPosSubj As System.Windows.Forms.TextBox
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents txtNeg As System.Windows.Forms.TextBox
    Friend WithEvents chkSaveTimeSeriesToFile As System.Windows.Forms.CheckBox
    Friend WithEvents txtFeedTypeName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdSaveEmoDataToFiles As System.Windows.Forms.Button
    Friend WithEvents txtMaxSentiment As System.Windows.Forms.TextBox
    Friend WithEvents pdgPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents chkDontShowZeroSentiment As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowSubjectiveOnlySeniment As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowSubjectiveObjectiveLine As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMinSentiment As System.Windows.Forms.TextBox
    Public WithEvents txtFeedIDToMatch As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkShowPercentages As System.Windows.Forms.CheckBox
    Friend WithEvents txtURLPart As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents chkShowZeroCollection As System.Windows.Forms.CheckBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents chkUseSearchOptions As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ttToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkSearchSelectedProject = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdBucketEmotion = New System.Windows.Forms.Button()
        Me.cmdBucketTimeSeries = New System.Windows.Forms.Button()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.chkUseSearchOptions = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.opt3DLine = New System.Windows.Forms.RadioButton()
        Me.opt2DLine = New System.Windows.Forms.RadioButton()
        Me.opt2DBar = New System.Windows.Forms.RadioButton()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.txtDailyCounts = New System.Windows.Forms.TextBox()
        Me.txtMinItemsToDrawOnGraph = New System.Windows.Forms.TextBox()
        Me.txtSentimentCounts = New System.Windows.Forms.TextBox()
        Me.gpGraphFormattingOptions = New System.Windows.Forms.GroupBox()
        Me.chkShowZeroCollection = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMinSentiment = New System.Windows.Forms.TextBox()
        Me.chkShowSubjectiveObjectiveLine = New System.Windows.Forms.CheckBox()
        Me.chkShowSubjectiveOnlySeniment = New System.Windows.Forms.CheckBox()
        Me.chkDontShowZeroSentiment = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtMaxSentiment = New System.Windows.Forms.TextBox()
        Me.cmdSaveEmoDataToFiles = New System.Windows.Forms.Button()
        Me.cmdPrintGraphs = New System.Windows.Forms.Button()
        Me.txtTimeSeriesBucketSize = New System.Windows.Forms.TextBox()
        Me.txtEmotionBucketSize = New System.Windows.Forms.TextBox()
        Me.cmdSetMinimumEmotionTo1 = New System.Windows.Forms.Button()
        Me.cmdSmoothLine = New System.Windows.Forms.Button()
        Me.chkShowGraphFormattingOptions = New System.Windows.Forms.CheckBox()
        Me.prdPrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.pnlEmoInfo = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNegSubj = New System.Windows.Forms.TextBox()
        Me.txtPosSubj = New System.Windows.Forms.TextBox()
        Me.txtPos = New System.Windows.Forms.TextBox()
        Me.txtNeg = New System.Windows.Forms.TextBox()
        Me.chkSaveTimeSeriesToFile = New System.Windows.Forms.CheckBox()
        Me.txtFeedTypeName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pdgPrint = New System.Windows.Forms.PrintDialog()
        Me.txtFeedIDToMatch = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkShowPercentages = New System.Windows.Forms.CheckBox()
        Me.txtURLPart = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.gpGraphFormattingOptions.SuspendLayout()
        Me.pnlEmoInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ttToolTip
        '
        Me.ttToolTip.AutomaticDelay = 100
        '
        'chkSearchSelectedProject
        '
        Me.chkSearchSelectedProject.Checked = True
        Me.chkSearchSelectedProject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearchSelectedProject.Location = New System.Drawing.Point(2513, 158)
        Me.chkSearchSelectedProject.Name = "chkSearchSelectedProject"
        Me.chkSearchSelectedProject.Size = New System.Drawing.Size(195, 37)
        Me.chkSearchSelectedProject.TabIndex = 6
        Me.chkSearchSelectedProject.Text = "Use subproj."
        Me.ttToolTip.SetToolTip(Me.chkSearchSelectedProject, "If this is unchecked can only do single word search")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(80, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(368, 30)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Min # of total items to draw on graph"
        Me.ttToolTip.SetToolTip(Me.Label1, "If less items in time period than this, draw as 0 on graph")
        '
        'cmdBucketEmotion
        '
        Me.cmdBucketEmotion.Enabled = False
        Me.cmdBucketEmotion.Location = New System.Drawing.Point(96, 277)
        Me.cmdBucketEmotion.Name = "cmdBucketEmotion"
        Me.cmdBucketEmotion.Size = New System.Drawing.Size(256, 61)
        Me.cmdBucketEmotion.TabIndex = 13
        Me.cmdBucketEmotion.Text = "Bucket Sentiment"
        Me.ttToolTip.SetToolTip(Me.cmdBucketEmotion, "Splits time into sections with at least n data points and gives average to all da" &
        "ta points")
        '
        'cmdBucketTimeSeries
        '
        Me.cmdBucketTimeSeries.Location = New System.Drawing.Point(96, 108)
        Me.cmdBucketTimeSeries.Name = "cmdBucketTimeSeries"
        Me.cmdBucketTimeSeries.Size = New System.Drawing.Size(256, 61)
        Me.cmdBucketTimeSeries.TabIndex = 15
        Me.cmdBucketTimeSeries.Text = "Bucket Time Series"
        Me.ttToolTip.SetToolTip(Me.cmdBucketTimeSeries, "Splits time into sections with at least n data points and gives average to all da" &
        "ta points")
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(496, 15)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(288, 87)
        Me.cmdSearch.TabIndex = 3
        Me.cmdSearch.Text = "Create Graph with Boolean Search (or)"
        Me.ttToolTip.SetToolTip(Me.cmdSearch, "Use AND between words to match all words; use -before word to negate (slow), enc" &
        "lose in quotes for phrase search. Brackets are ignored")
        Me.cmdSearch.UseVisualStyleBackColor = False
        '
        'chkUseSearchOptions
        '
        Me.chkUseSearchOptions.AutoSize = True
        Me.chkUseSearchOptions.Checked = True
        Me.chkUseSearchOptions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseSearchOptions.Location = New System.Drawing.Point(16, 59)
        Me.chkUseSearchOptions.Name = "chkUseSearchOptions"
        Me.chkUseSearchOptions.Size = New System.Drawing.Size(281, 29)
        Me.chkUseSearchOptions.TabIndex = 66
        Me.chkUseSearchOptions.Text = "Use search screen filters"
        Me.ttToolTip.SetToolTip(Me.chkUseSearchOptions, "Use all the gender, sentiment or other filters set in the main search screen")
        Me.chkUseSearchOptions.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.opt3DLine)
        Me.Frame2.Controls.Add(Me.opt2DLine)
        Me.Frame2.Controls.Add(Me.opt2DBar)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(2244, 15)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(314, 123)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Chart type"
        Me.Frame2.Visible = False
        '
        'opt3DLine
        '
        Me.opt3DLine.BackColor = System.Drawing.SystemColors.Control
        Me.opt3DLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.opt3DLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt3DLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt3DLine.Location = New System.Drawing.Point(16, 31)
        Me.opt3DLine.Name = "opt3DLine"
        Me.opt3DLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opt3DLine.Size = New System.Drawing.Size(156, 42)
        Me.opt3DLine.TabIndex = 7
        Me.opt3DLine.TabStop = True
        Me.opt3DLine.Text = "3D Line"
        Me.opt3DLine.UseVisualStyleBackColor = False
        '
        'opt2DLine
        '
        Me.opt2DLine.BackColor = System.Drawing.SystemColors.Control
        Me.opt2DLine.Checked = True
        Me.opt2DLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.opt2DLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt2DLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt2DLine.Location = New System.Drawing.Point(16, 62)
        Me.opt2DLine.Name = "opt2DLine"
        Me.opt2DLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opt2DLine.Size = New System.Drawing.Size(154, 50)
        Me.opt2DLine.TabIndex = 6
        Me.opt2DLine.TabStop = True
        Me.opt2DLine.Text = "2D Line"
        Me.opt2DLine.UseVisualStyleBackColor = False
        '
        'opt2DBar
        '
        Me.opt2DBar.BackColor = System.Drawing.SystemColors.Control
        Me.opt2DBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.opt2DBar.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt2DBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt2DBar.Location = New System.Drawing.Point(182, 31)
        Me.opt2DBar.Name = "opt2DBar"
        Me.opt2DBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opt2DBar.Size = New System.Drawing.Size(132, 61)
        Me.opt2DBar.TabIndex = 5
        Me.opt2DBar.TabStop = True
        Me.opt2DBar.Text = "2D Bar"
        Me.opt2DBar.UseVisualStyleBackColor = False
        '
        'txtSearch
        '
        Me.txtSearch.AcceptsReturn = True
        Me.txtSearch.BackColor = System.Drawing.SystemColors.Window
        Me.txtSearch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearch.Location = New System.Drawing.Point(16, 15)
        Me.txtSearch.MaxLength = 0
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearch.Size = New System.Drawing.Size(464, 32)
        Me.txtSearch.TabIndex = 2
        Me.txtSearch.Text = "[enter query or leave blank to show all data]"
        Me.ttToolTip.SetToolTip(Me.txtSearch, "Uses subproject, if selected. Check box underneath to use Search screen filters.")
        '
        'txtDailyCounts
        '
        Me.txtDailyCounts.AcceptsReturn = True
        Me.txtDailyCounts.BackColor = System.Drawing.SystemColors.Window
        Me.txtDailyCounts.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDailyCounts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDailyCounts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDailyCounts.Location = New System.Drawing.Point(800, 15)
        Me.txtDailyCounts.MaxLength = 0
        Me.txtDailyCounts.Multiline = True
        Me.txtDailyCounts.Name = "txtDailyCounts"
        Me.txtDailyCounts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDailyCounts.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDailyCounts.Size = New System.Drawing.Size(736, 123)
        Me.txtDailyCounts.TabIndex = 1
        '
        'txtMinItemsToDrawOnGraph
        '
        Me.txtMinItemsToDrawOnGraph.Location = New System.Drawing.Point(16, 108)
        Me.txtMinItemsToDrawOnGraph.Name = "txtMinItemsToDrawOnGraph"
        Me.txtMinItemsToDrawOnGraph.Size = New System.Drawing.Size(48, 32)
        Me.txtMinItemsToDrawOnGraph.TabIndex = 7
        Me.txtMinItemsToDrawOnGraph.Text = "0"
        '
        'txtSentimentCounts
        '
        Me.txtSentimentCounts.AcceptsReturn = True
        Me.txtSentimentCounts.BackColor = System.Drawing.SystemColors.Window
        Me.txtSentimentCounts.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSentimentCounts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSentimentCounts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSentimentCounts.Location = New System.Drawing.Point(1552, 15)
        Me.txtSentimentCounts.MaxLength = 0
        Me.txtSentimentCounts.Multiline = True
        Me.txtSentimentCounts.Name = "txtSentimentCounts"
        Me.txtSentimentCounts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSentimentCounts.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSentimentCounts.Size = New System.Drawing.Size(680, 123)
        Me.txtSentimentCounts.TabIndex = 10
        Me.txtSentimentCounts.Visible = False
        '
        'gpGraphFormattingOptions
        '
        Me.gpGraphFormattingOptions.Controls.Add(Me.chkShowZeroCollection)
        Me.gpGraphFormattingOptions.Controls.Add(Me.Label6)
        Me.gpGraphFormattingOptions.Controls.Add(Me.txtMinSentiment)
        Me.gpGraphFormattingOptions.Controls.Add(Me.chkShowSubjectiveObjectiveLine)
        Me.gpGraphFormattingOptions.Controls.Add(Me.chkShowSubjectiveOnlySeniment)
        Me.gpGraphFormattingOptions.Controls.Add(Me.chkDontShowZeroSentiment)
        Me.gpGraphFormattingOptions.Controls.Add(Me.Label5)
        Me.gpGraphFormattingOptions.Controls.Add(Me.txtMaxSentiment)
        Me.gpGraphFormattingOptions.Controls.Add(Me.cmdSaveEmoDataToFiles)
        Me.gpGraphFormattingOptions.Controls.Add(Me.cmdPrintGraphs)
        Me.gpGraphFormattingOptions.Controls.Add(Me.cmdBucketTimeSeries)
        Me.gpGraphFormattingOptions.Controls.Add(Me.txtTimeSeriesBucketSize)
        Me.gpGraphFormattingOptions.Controls.Add(Me.cmdBucketEmotion)
        Me.gpGraphFormattingOptions.Controls.Add(Me.txtEmotionBucketSize)
        Me.gpGraphFormattingOptions.Controls.Add(Me.cmdSetMinimumEmotionTo1)
        Me.gpGraphFormattingOptions.Controls.Add(Me.cmdSmoothLine)
        Me.gpGraphFormattingOptions.Location = New System.Drawing.Point(496, 154)
        Me.gpGraphFormattingOptions.Name = "gpGraphFormattingOptions"
        Me.gpGraphFormattingOptions.Size = New System.Drawing.Size(364, 856)
        Me.gpGraphFormattingOptions.TabIndex = 11
        Me.gpGraphFormattingOptions.TabStop = False
        Me.gpGraphFormattingOptions.Text = "Graph Formatting options"
        Me.gpGraphFormattingOptions.Visible = False
        '
        'chkShowZeroCollection
        '
        Me.chkShowZeroCollection.AutoSize = True
        Me.chkShowZeroCollection.Location = New System.Drawing.Point(16, 792)
        Me.chkShowZeroCollection.Name = "chkShowZeroCollection"
        Me.chkShowZeroCollection.Size = New System.Drawing.Size(330, 29)
        Me.chkShowZeroCollection.TabIndex = 25
        Me.chkShowZeroCollection.Text = "Include dates with no matches"
        Me.chkShowZeroCollection.UseVisualStyleBackColor = True
        Me.chkShowZeroCollection.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(92, 740)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(240, 47)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Min sentiment (y axis)"
        Me.Label6.Visible = False
        '
        'txtMinSentiment
        '
        Me.txtMinSentiment.Location = New System.Drawing.Point(12, 740)
        Me.txtMinSentiment.Name = "txtMinSentiment"
        Me.txtMinSentiment.Size = New System.Drawing.Size(64, 32)
        Me.txtMinSentiment.TabIndex = 23
        Me.txtMinSentiment.Text = "0"
        Me.txtMinSentiment.Visible = False
        '
        'chkShowSubjectiveObjectiveLine
        '
        Me.chkShowSubjectiveObjectiveLine.AutoSize = True
        Me.chkShowSubjectiveObjectiveLine.Checked = True
        Me.chkShowSubjectiveObjectiveLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowSubjectiveObjectiveLine.Location = New System.Drawing.Point(12, 694)
        Me.chkShowSubjectiveObjectiveLine.Name = "chkShowSubjectiveObjectiveLine"
        Me.chkShowSubjectiveObjectiveLine.Size = New System.Drawing.Size(330, 29)
        Me.chkShowSubjectiveObjectiveLine.TabIndex = 22
        Me.chkShowSubjectiveObjectiveLine.Text = "Show subjective-objective line"
        Me.chkShowSubjectiveObjectiveLine.UseVisualStyleBackColor = True
        '
        'chkShowSubjectiveOnlySeniment
        '
        Me.chkShowSubjectiveOnlySeniment.AutoSize = True
        Me.chkShowSubjectiveOnlySeniment.Checked = True
        Me.chkShowSubjectiveOnlySeniment.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowSubjectiveOnlySeniment.Location = New System.Drawing.Point(16, 621)
        Me.chkShowSubjectiveOnlySeniment.Name = "chkShowSubjectiveOnlySeniment"
        Me.chkShowSubjectiveOnlySeniment.Size = New System.Drawing.Size(245, 54)
        Me.chkShowSubjectiveOnlySeniment.TabIndex = 21
        Me.chkShowSubjectiveOnlySeniment.Text = "Show subjective-only" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "sentiment lines"
        Me.chkShowSubjectiveOnlySeniment.UseVisualStyleBackColor = True
        '
        'chkDontShowZeroSentiment
        '
        Me.chkDontShowZeroSentiment.AutoSize = True
        Me.chkDontShowZeroSentiment.Checked = True
        Me.chkDontShowZeroSentiment.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDontShowZeroSentiment.Location = New System.Drawing.Point(16, 575)
        Me.chkDontShowZeroSentiment.Name = "chkDontShowZeroSentiment"
        Me.chkDontShowZeroSentiment.Size = New System.Drawing.Size(297, 29)
        Me.chkDontShowZeroSentiment.TabIndex = 20
        Me.chkDontShowZeroSentiment.Text = "Don't show zero sentiment"
        Me.chkDontShowZeroSentiment.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(92, 523)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(240, 46)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Max sentiment (y axis)"
        '
        'txtMaxSentiment
        '
        Me.txtMaxSentiment.Location = New System.Drawing.Point(16, 523)
        Me.txtMaxSentiment.Name = "txtMaxSentiment"
        Me.txtMaxSentiment.Size = New System.Drawing.Size(64, 32)
        Me.txtMaxSentiment.TabIndex = 18
        Me.txtMaxSentiment.Text = "5"
        '
        'cmdSaveEmoDataToFiles
        '
        Me.cmdSaveEmoDataToFiles.Location = New System.Drawing.Point(16, 446)
        Me.cmdSaveEmoDataToFiles.Name = "cmdSaveEmoDataToFiles"
        Me.cmdSaveEmoDataToFiles.Size = New System.Drawing.Size(336, 62)
        Me.cmdSaveEmoDataToFiles.TabIndex = 17
        Me.cmdSaveEmoDataToFiles.Text = "Save Emo data to file"
        '
        'cmdPrintGraphs
        '
        Me.cmdPrintGraphs.Location = New System.Drawing.Point(16, 369)
        Me.cmdPrintGraphs.Name = "cmdPrintGraphs"
        Me.cmdPrintGraphs.Size = New System.Drawing.Size(336, 62)
        Me.cmdPrintGraphs.TabIndex = 16
        Me.cmdPrintGraphs.Text = "Print Graphs"
        '
        'txtTimeSeriesBucketSize
        '
        Me.txtTimeSeriesBucketSize.Location = New System.Drawing.Point(16, 108)
        Me.txtTimeSeriesBucketSize.Name = "txtTimeSeriesBucketSize"
        Me.txtTimeSeriesBucketSize.Size = New System.Drawing.Size(64, 32)
        Me.txtTimeSeriesBucketSize.TabIndex = 14
        Me.txtTimeSeriesBucketSize.Text = "20"
        '
        'txtEmotionBucketSize
        '
        Me.txtEmotionBucketSize.Location = New System.Drawing.Point(16, 277)
        Me.txtEmotionBucketSize.Name = "txtEmotionBucketSize"
        Me.txtEmotionBucketSize.Size = New System.Drawing.Size(64, 32)
        Me.txtEmotionBucketSize.TabIndex = 12
        Me.txtEmotionBucketSize.Text = "20"
        '
        'cmdSetMinimumEmotionTo1
        '
        Me.cmdSetMinimumEmotionTo1.Location = New System.Drawing.Point(16, 200)
        Me.cmdSetMinimumEmotionTo1.Name = "cmdSetMinimumEmotionTo1"
        Me.cmdSetMinimumEmotionTo1.Size = New System.Drawing.Size(336, 62)
        Me.cmdSetMinimumEmotionTo1.TabIndex = 11
        Me.cmdSetMinimumEmotionTo1.Text = "Set Minimum Sentiment to 1"
        '
        'cmdSmoothLine
        '
        Me.cmdSmoothLine.Location = New System.Drawing.Point(16, 31)
        Me.cmdSmoothLine.Name = "cmdSmoothLine"
        Me.cmdSmoothLine.Size = New System.Drawing.Size(336, 61)
        Me.cmdSmoothLine.TabIndex = 10
        Me.cmdSmoothLine.Text = "Smooth Line"
        Me.cmdSmoothLine.Visible = False
        '
        'chkShowGraphFormattingOptions
        '
        Me.chkShowGraphFormattingOptions.Location = New System.Drawing.Point(460, 92)
        Me.chkShowGraphFormattingOptions.Name = "chkShowGraphFormattingOptions"
        Me.chkShowGraphFormattingOptions.Size = New System.Drawing.Size(362, 62)
        Me.chkShowGraphFormattingOptions.TabIndex = 12
        Me.chkShowGraphFormattingOptions.Text = "Show graph formatting options"
        '
        'pnlEmoInfo
        '
        Me.pnlEmoInfo.Controls.Add(Me.Label3)
        Me.pnlEmoInfo.Controls.Add(Me.Label2)
        Me.pnlEmoInfo.Controls.Add(Me.txtNegSubj)
        Me.pnlEmoInfo.Controls.Add(Me.txtPosSubj)
        Me.pnlEmoInfo.Controls.Add(Me.txtPos)
        Me.pnlEmoInfo.Controls.Add(Me.txtNeg)
        Me.pnlEmoInfo.Location = New System.Drawing.Point(1682, 150)
        Me.pnlEmoInfo.Name = "pnlEmoInfo"
        Me.pnlEmoInfo.Size = New System.Drawing.Size(806, 71)
        Me.pnlEmoInfo.TabIndex = 19
        Me.pnlEmoInfo.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(396, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 61)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Av. +ve and -ve sent. (subjective only)"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(226, 39)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Av. +ve and -ve sent."
        '
        'txtNegSubj
        '
        Me.txtNegSubj.Location = New System.Drawing.Point(716, 15)
        Me.txtNegSubj.Name = "txtNegSubj"
        Me.txtNegSubj.Size = New System.Drawing.Size(64, 32)
        Me.txtNegSubj.TabIndex = 22
        Me.txtNegSubj.Text = "-"
        '
        'txtPosSubj
        '
        Me.txtPosSubj.Location = New System.Drawing.Point(640, 15)
        Me.txtPosSubj.Name = "txtPosSubj"
        Me.txtPosSubj.Size = New System.Drawing.Size(64, 32)
        Me.txtPosSubj.TabIndex = 21
        Me.txtPosSubj.Text = "+"
        '
        'txtPos
        '
        Me.txtPos.Location = New System.Drawing.Point(244, 15)
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(64, 32)
        Me.txtPos.TabIndex = 20
        Me.txtPos.Text = "+"
        '
        'txtNeg
        '
        Me.txtNeg.Location = New System.Drawing.Point(320, 15)
        Me.txtNeg.Name = "txtNeg"
        Me.txtNeg.Size = New System.Drawing.Size(64, 32)
        Me.txtNeg.TabIndex = 19
        Me.txtNeg.Text = "-"
        '
        'chkSaveTimeSeriesToFile
        '
        Me.chkSaveTimeSeriesToFile.Location = New System.Drawing.Point(16, 154)
        Me.chkSaveTimeSeriesToFile.Name = "chkSaveTimeSeriesToFile"
        Me.chkSaveTimeSeriesToFile.Size = New System.Drawing.Size(384, 31)
        Me.chkSaveTimeSeriesToFile.TabIndex = 20
        Me.chkSaveTimeSeriesToFile.Text = "Always save time series to file"
        '
        'txtFeedTypeName
        '
        Me.txtFeedTypeName.Location = New System.Drawing.Point(16, 185)
        Me.txtFeedTypeName.Name = "txtFeedTypeName"
        Me.txtFeedTypeName.Size = New System.Drawing.Size(176, 32)
        Me.txtFeedTypeName.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(204, 185)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(258, 36)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Only from this topic/feed "
        Me.ttToolTip.SetToolTip(Me.Label4, "Case sensitive")
        '
        'pdgPrint
        '
        Me.pdgPrint.UseEXDialog = True
        '
        'txtFeedIDToMatch
        '
        Me.txtFeedIDToMatch.AcceptsReturn = True
        Me.txtFeedIDToMatch.BackColor = System.Drawing.SystemColors.Window
        Me.txtFeedIDToMatch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFeedIDToMatch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFeedIDToMatch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFeedIDToMatch.Location = New System.Drawing.Point(870, 158)
        Me.txtFeedIDToMatch.MaxLength = 0
        Me.txtFeedIDToMatch.Name = "txtFeedIDToMatch"
        Me.txtFeedIDToMatch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFeedIDToMatch.Size = New System.Drawing.Size(124, 32)
        Me.txtFeedIDToMatch.TabIndex = 31
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(1006, 158)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(280, 38)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Results with this Twitter ID"
        '
        'chkShowPercentages
        '
        Me.chkShowPercentages.AutoSize = True
        Me.chkShowPercentages.Checked = True
        Me.chkShowPercentages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowPercentages.Location = New System.Drawing.Point(351, 59)
        Me.chkShowPercentages.Name = "chkShowPercentages"
        Me.chkShowPercentages.Size = New System.Drawing.Size(129, 29)
        Me.chkShowPercentages.TabIndex = 33
        Me.chkShowPercentages.Text = "Graph %"
        Me.chkShowPercentages.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkShowPercentages.UseVisualStyleBackColor = True
        '
        'txtURLPart
        '
        Me.txtURLPart.Location = New System.Drawing.Point(1298, 163)
        Me.txtURLPart.Name = "txtURLPart"
        Me.txtURLPart.Size = New System.Drawing.Size(140, 32)
        Me.txtURLPart.TabIndex = 63
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(1450, 169)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(215, 25)
        Me.Label25.TabIndex = 62
        Me.Label25.Text = "Results with this URL"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(2436, 1162)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(122, 73)
        Me.cmdClose.TabIndex = 64
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.Visible = False
        '
        'lblWarning
        '
        Me.lblWarning.AutoSize = True
        Me.lblWarning.Location = New System.Drawing.Point(1768, 1208)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(620, 25)
        Me.lblWarning.TabIndex = 65
        Me.lblWarning.Text = "Warning- the graph skips x axis values for which there is no data"
        Me.lblWarning.Visible = False
        '
        'frmTimeSeriesGraph
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 25)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(2866, 1219)
        Me.Controls.Add(Me.chkUseSearchOptions)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtURLPart)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.chkShowPercentages)
        Me.Controls.Add(Me.txtFeedIDToMatch)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtFeedTypeName)
        Me.Controls.Add(Me.chkSaveTimeSeriesToFile)
        Me.Controls.Add(Me.pnlEmoInfo)
        Me.Controls.Add(Me.gpGraphFormattingOptions)
        Me.Controls.Add(Me.txtSentimentCounts)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtMinItemsToDrawOnGraph)
        Me.Controls.Add(Me.chkSearchSelectedProject)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.txtDailyCounts)
        Me.Controls.Add(Me.chkShowGraphFormattingOptions)
        Me.Controls.Add(Me.Label4)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmTimeSeriesGraph"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Time Series Graph"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Frame2.ResumeLayout(False)
        Me.gpGraphFormattingOptions.ResumeLayout(False)
        Me.gpGraphFormattingOptions.PerformLayout()
        Me.pnlEmoInfo.ResumeLayout(False)
        Me.pnlEmoInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
