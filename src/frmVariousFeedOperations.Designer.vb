Partial Class frmVariousFeedOperations
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents cmdFixBadItemIDsInTimeSeriesFile As System.Windows.Forms.Button
    Public WithEvents cmdMakeNewProjectWithoutBlankItems As System.Windows.Forms.Button
    Public WithEvents cmdMeasureWordsPerItem As System.Windows.Forms.Button
    Public WithEvents cmdConsolidateFeedIDs As System.Windows.Forms.Button
    Public WithEvents txtWordColumn As System.Windows.Forms.TextBox
    Public WithEvents cmdAnnotateWordsInWebPage As System.Windows.Forms.Button
    Public WithEvents chkIgnoreList As System.Windows.Forms.CheckBox
    Public WithEvents cmdProduceNewProjectFromFeedList As System.Windows.Forms.Button
    Public WithEvents cmdCountItemsByFeed As System.Windows.Forms.Button
    Public WithEvents chkSaveToFile As System.Windows.Forms.CheckBox
    Public WithEvents chkMakeTimeSeriesFilesFromItems As System.Windows.Forms.CheckBox
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents txtSearch As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Line7 As System.Windows.Forms.Label
    Public WithEvents Line6 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Line5 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Line4 As System.Windows.Forms.Label
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tttToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMinWordsNeeded = New System.Windows.Forms.TextBox
        Me.cmdFixBadItemIDsInTimeSeriesFile = New System.Windows.Forms.Button
        Me.cmdMakeNewProjectWithoutBlankItems = New System.Windows.Forms.Button
        Me.cmdMeasureWordsPerItem = New System.Windows.Forms.Button
        Me.cmdConsolidateFeedIDs = New System.Windows.Forms.Button
        Me.txtWordColumn = New System.Windows.Forms.TextBox
        Me.cmdAnnotateWordsInWebPage = New System.Windows.Forms.Button
        Me.chkIgnoreList = New System.Windows.Forms.CheckBox
        Me.cmdProduceNewProjectFromFeedList = New System.Windows.Forms.Button
        Me.cmdCountItemsByFeed = New System.Windows.Forms.Button
        Me.chkSaveToFile = New System.Windows.Forms.CheckBox
        Me.chkMakeTimeSeriesFilesFromItems = New System.Windows.Forms.CheckBox
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Line7 = New System.Windows.Forms.Label
        Me.Line6 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Line5 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Line4 = New System.Windows.Forms.Label
        Me.Line3 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Line2 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.sfdSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtMinWordsNeeded
        '
        Me.txtMinWordsNeeded.Location = New System.Drawing.Point(448, 264)
        Me.txtMinWordsNeeded.Name = "txtMinWordsNeeded"
        Me.txtMinWordsNeeded.Size = New System.Drawing.Size(24, 20)
        Me.txtMinWordsNeeded.TabIndex = 41
        Me.txtMinWordsNeeded.Text = "5"
        Me.tttToolTip.SetToolTip(Me.txtMinWordsNeeded, "Minimum number of words to keep item")
        '
        'cmdFixBadItemIDsInTimeSeriesFile
        '
        Me.cmdFixBadItemIDsInTimeSeriesFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFixBadItemIDsInTimeSeriesFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFixBadItemIDsInTimeSeriesFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFixBadItemIDsInTimeSeriesFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFixBadItemIDsInTimeSeriesFile.Location = New System.Drawing.Point(96, 256)
        Me.cmdFixBadItemIDsInTimeSeriesFile.Name = "cmdFixBadItemIDsInTimeSeriesFile"
        Me.cmdFixBadItemIDsInTimeSeriesFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFixBadItemIDsInTimeSeriesFile.Size = New System.Drawing.Size(105, 41)
        Me.cmdFixBadItemIDsInTimeSeriesFile.TabIndex = 29
        Me.cmdFixBadItemIDsInTimeSeriesFile.Text = "Fix Bad Item IDs In Time Series File"
        Me.cmdFixBadItemIDsInTimeSeriesFile.UseVisualStyleBackColor = False
        '
        'cmdMakeNewProjectWithoutBlankItems
        '
        Me.cmdMakeNewProjectWithoutBlankItems.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMakeNewProjectWithoutBlankItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMakeNewProjectWithoutBlankItems.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMakeNewProjectWithoutBlankItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMakeNewProjectWithoutBlankItems.Location = New System.Drawing.Point(480, 256)
        Me.cmdMakeNewProjectWithoutBlankItems.Name = "cmdMakeNewProjectWithoutBlankItems"
        Me.cmdMakeNewProjectWithoutBlankItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMakeNewProjectWithoutBlankItems.Size = New System.Drawing.Size(160, 41)
        Me.cmdMakeNewProjectWithoutBlankItems.TabIndex = 28
        Me.cmdMakeNewProjectWithoutBlankItems.Text = "2. Make New Project Without Blank/Small Items"
        Me.cmdMakeNewProjectWithoutBlankItems.UseVisualStyleBackColor = False
        '
        'cmdMeasureWordsPerItem
        '
        Me.cmdMeasureWordsPerItem.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMeasureWordsPerItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMeasureWordsPerItem.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMeasureWordsPerItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMeasureWordsPerItem.Location = New System.Drawing.Point(272, 256)
        Me.cmdMeasureWordsPerItem.Name = "cmdMeasureWordsPerItem"
        Me.cmdMeasureWordsPerItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMeasureWordsPerItem.Size = New System.Drawing.Size(145, 41)
        Me.cmdMeasureWordsPerItem.TabIndex = 27
        Me.cmdMeasureWordsPerItem.Text = "1. Count Words Per Item"
        Me.cmdMeasureWordsPerItem.UseVisualStyleBackColor = False
        '
        'cmdConsolidateFeedIDs
        '
        Me.cmdConsolidateFeedIDs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConsolidateFeedIDs.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConsolidateFeedIDs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConsolidateFeedIDs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConsolidateFeedIDs.Location = New System.Drawing.Point(496, 168)
        Me.cmdConsolidateFeedIDs.Name = "cmdConsolidateFeedIDs"
        Me.cmdConsolidateFeedIDs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConsolidateFeedIDs.Size = New System.Drawing.Size(145, 41)
        Me.cmdConsolidateFeedIDs.TabIndex = 26
        Me.cmdConsolidateFeedIDs.Text = "Remove unused feeds from project >> new project"
        Me.cmdConsolidateFeedIDs.UseVisualStyleBackColor = False
        '
        'txtWordColumn
        '
        Me.txtWordColumn.AcceptsReturn = True
        Me.txtWordColumn.BackColor = System.Drawing.SystemColors.Window
        Me.txtWordColumn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWordColumn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWordColumn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWordColumn.Location = New System.Drawing.Point(280, 480)
        Me.txtWordColumn.MaxLength = 0
        Me.txtWordColumn.Name = "txtWordColumn"
        Me.txtWordColumn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWordColumn.Size = New System.Drawing.Size(41, 20)
        Me.txtWordColumn.TabIndex = 15
        Me.txtWordColumn.Text = "12"
        '
        'cmdAnnotateWordsInWebPage
        '
        Me.cmdAnnotateWordsInWebPage.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnnotateWordsInWebPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAnnotateWordsInWebPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnnotateWordsInWebPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnnotateWordsInWebPage.Location = New System.Drawing.Point(464, 456)
        Me.cmdAnnotateWordsInWebPage.Name = "cmdAnnotateWordsInWebPage"
        Me.cmdAnnotateWordsInWebPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAnnotateWordsInWebPage.Size = New System.Drawing.Size(177, 49)
        Me.cmdAnnotateWordsInWebPage.TabIndex = 14
        Me.cmdAnnotateWordsInWebPage.Text = "Highlight all Words In Web Page that appear in word list"
        Me.cmdAnnotateWordsInWebPage.UseVisualStyleBackColor = False
        '
        'chkIgnoreList
        '
        Me.chkIgnoreList.BackColor = System.Drawing.SystemColors.Control
        Me.chkIgnoreList.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIgnoreList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIgnoreList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIgnoreList.Location = New System.Drawing.Point(328, 112)
        Me.chkIgnoreList.Name = "chkIgnoreList"
        Me.chkIgnoreList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIgnoreList.Size = New System.Drawing.Size(145, 25)
        Me.chkIgnoreList.TabIndex = 9
        Me.chkIgnoreList.Text = "Exclude all feeds instead of includng them"
        Me.chkIgnoreList.UseVisualStyleBackColor = False
        '
        'cmdProduceNewProjectFromFeedList
        '
        Me.cmdProduceNewProjectFromFeedList.BackColor = System.Drawing.SystemColors.Control
        Me.cmdProduceNewProjectFromFeedList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdProduceNewProjectFromFeedList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProduceNewProjectFromFeedList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProduceNewProjectFromFeedList.Location = New System.Drawing.Point(488, 88)
        Me.cmdProduceNewProjectFromFeedList.Name = "cmdProduceNewProjectFromFeedList"
        Me.cmdProduceNewProjectFromFeedList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdProduceNewProjectFromFeedList.Size = New System.Drawing.Size(145, 41)
        Me.cmdProduceNewProjectFromFeedList.TabIndex = 7
        Me.cmdProduceNewProjectFromFeedList.Text = "Produce New Project From Feed List"
        Me.cmdProduceNewProjectFromFeedList.UseVisualStyleBackColor = False
        '
        'cmdCountItemsByFeed
        '
        Me.cmdCountItemsByFeed.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCountItemsByFeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCountItemsByFeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCountItemsByFeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCountItemsByFeed.Location = New System.Drawing.Point(488, 8)
        Me.cmdCountItemsByFeed.Name = "cmdCountItemsByFeed"
        Me.cmdCountItemsByFeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCountItemsByFeed.Size = New System.Drawing.Size(145, 41)
        Me.cmdCountItemsByFeed.TabIndex = 5
        Me.cmdCountItemsByFeed.Text = "Count Items By Feed"
        Me.cmdCountItemsByFeed.UseVisualStyleBackColor = False
        '
        'chkSaveToFile
        '
        Me.chkSaveToFile.BackColor = System.Drawing.SystemColors.Control
        Me.chkSaveToFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSaveToFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveToFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSaveToFile.Location = New System.Drawing.Point(112, 600)
        Me.chkSaveToFile.Name = "chkSaveToFile"
        Me.chkSaveToFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSaveToFile.Size = New System.Drawing.Size(153, 17)
        Me.chkSaveToFile.TabIndex = 3
        Me.chkSaveToFile.Text = "Save All Results To 2 Files"
        Me.chkSaveToFile.UseVisualStyleBackColor = False
        '
        'chkMakeTimeSeriesFilesFromItems
        '
        Me.chkMakeTimeSeriesFilesFromItems.BackColor = System.Drawing.SystemColors.Control
        Me.chkMakeTimeSeriesFilesFromItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMakeTimeSeriesFilesFromItems.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMakeTimeSeriesFilesFromItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMakeTimeSeriesFilesFromItems.Location = New System.Drawing.Point(288, 600)
        Me.chkMakeTimeSeriesFilesFromItems.Name = "chkMakeTimeSeriesFilesFromItems"
        Me.chkMakeTimeSeriesFilesFromItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMakeTimeSeriesFilesFromItems.Size = New System.Drawing.Size(265, 17)
        Me.chkMakeTimeSeriesFilesFromItems.TabIndex = 2
        Me.chkMakeTimeSeriesFilesFromItems.Text = "Make Time Series Files From Items Containing Word"
        Me.chkMakeTimeSeriesFilesFromItems.UseVisualStyleBackColor = False
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(456, 560)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(209, 33)
        Me.cmdSearch.TabIndex = 1
        Me.cmdSearch.Text = "Find Blogs Relevant To This Query"
        Me.cmdSearch.UseVisualStyleBackColor = False
        '
        'txtSearch
        '
        Me.txtSearch.AcceptsReturn = True
        Me.txtSearch.BackColor = System.Drawing.SystemColors.Window
        Me.txtSearch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearch.Location = New System.Drawing.Point(104, 568)
        Me.txtSearch.MaxLength = 0
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearch.Size = New System.Drawing.Size(345, 20)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = "science"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(272, 304)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(377, 17)
        Me.Label14.TabIndex = 31
        Me.Label14.Text = "3. start up one of the new ""without blank"" projects and add the others to it."
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(272, 232)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(297, 17)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "For merging multiple RSS projects into one"
        '
        'Line7
        '
        Me.Line7.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line7.Location = New System.Drawing.Point(248, 224)
        Me.Line7.Name = "Line7"
        Me.Line7.Size = New System.Drawing.Size(1, 104)
        Me.Line7.TabIndex = 32
        '
        'Line6
        '
        Me.Line6.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line6.Location = New System.Drawing.Point(32, 224)
        Me.Line6.Name = "Line6"
        Me.Line6.Size = New System.Drawing.Size(624, 1)
        Me.Line6.TabIndex = 33
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(32, 184)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(457, 24)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "Check all feeds in current project, identify the IDs of all used feeds, renumber " & _
            "the whole project (not creating a new one) so that only used feeds are included." & _
            ""
        '
        'Line5
        '
        Me.Line5.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line5.Location = New System.Drawing.Point(32, 328)
        Me.Line5.Name = "Line5"
        Me.Line5.Size = New System.Drawing.Size(616, 1)
        Me.Line5.TabIndex = 34
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(24, 512)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(529, 17)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "For this you need (1) any web page and (2) a tab-separated list of words in a pla" & _
            "in text file (first line ignored)."
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(32, 120)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(289, 25)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Note: can create list of random feed IDs to create a smaller random subcorpus, e." & _
            "g. if this one is too big to index!!"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(192, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(440, 17)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "Also produces items per day and active feeds per day statistics and overall feed " & _
            "totals"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(32, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(432, 17)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Data does not need to be indexed but needs to be in \time series plain text\ folder" & _
            ""
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(176, 480)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(97, 17)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Column of word"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(24, 456)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(337, 17)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Annotate web page with words from list (e.g. spike words from corpus)"
        '
        'Line4
        '
        Me.Line4.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line4.Location = New System.Drawing.Point(40, 632)
        Me.Line4.Name = "Line4"
        Me.Line4.Size = New System.Drawing.Size(616, 1)
        Me.Line4.TabIndex = 35
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Location = New System.Drawing.Point(24, 152)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(624, 1)
        Me.Line3.TabIndex = 36
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(32, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(449, 25)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Produce a new project from just the items that match a set of feeds. The IDs of t" & _
            "he feeds must be saved into a text file, one number per line."
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(24, 80)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(824, 1)
        Me.Line2.TabIndex = 37
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(32, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(424, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Produce a file that counts the number of RSS items produced per feed, per day"
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(16, 544)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(433, 25)
        Me._Label1_0.TabIndex = 4
        Me._Label1_0.Text = "NOT DONE YET - DO NOT USE"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(16, 536)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(640, 1)
        Me.Line1.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(680, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 224)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "DONT USE ANY OF THESE OPTIONS UNLESS YOU HAVE FINISHED COLLECTING DATA FOR THIS S" & _
            "ET"
        '
        'Label16
        '
        Me.Label16.ForeColor = System.Drawing.Color.Brown
        Me.Label16.Location = New System.Drawing.Point(32, 56)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(152, 16)
        Me.Label16.TabIndex = 42
        Me.Label16.Text = "Helps to ID spam feeds"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(656, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(184, 64)
        Me.Label17.TabIndex = 43
        Me.Label17.Text = "Note - see Monitoring menu, Remove All Items From Feeds in Banned List (from Plai" & _
            "n Text folder) option to remove banned list feed items"
        '
        'frmVariousFeedOperations
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(851, 759)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtMinWordsNeeded)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdFixBadItemIDsInTimeSeriesFile)
        Me.Controls.Add(Me.cmdMakeNewProjectWithoutBlankItems)
        Me.Controls.Add(Me.cmdMeasureWordsPerItem)
        Me.Controls.Add(Me.cmdConsolidateFeedIDs)
        Me.Controls.Add(Me.txtWordColumn)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.cmdAnnotateWordsInWebPage)
        Me.Controls.Add(Me.chkIgnoreList)
        Me.Controls.Add(Me.cmdProduceNewProjectFromFeedList)
        Me.Controls.Add(Me.cmdCountItemsByFeed)
        Me.Controls.Add(Me.chkSaveToFile)
        Me.Controls.Add(Me.chkMakeTimeSeriesFilesFromItems)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Line7)
        Me.Controls.Add(Me.Line6)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Line5)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Line4)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me._Label1_0)
        Me.Controls.Add(Me.Line1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmVariousFeedOperations"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Various Feed Operations"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sfdSaveFile As System.Windows.Forms.SaveFileDialog
	Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents tttToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents txtMinWordsNeeded As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
#End Region
End Class
