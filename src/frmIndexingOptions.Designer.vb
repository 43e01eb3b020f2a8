<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIndexingOptions
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents grpAdvancedOptions As System.Windows.Forms.GroupBox
	Friend WithEvents chkIndexUpToLastDay As System.Windows.Forms.CheckBox
	Friend WithEvents chkFilterNonASCIIFromTimeSeriesFile As System.Windows.Forms.CheckBox
	Friend WithEvents chkNoDateSort As System.Windows.Forms.CheckBox
	Friend WithEvents chkSetSpinn3rOptions As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtMinutes As System.Windows.Forms.TextBox
	Friend WithEvents lblDaysToIgnore As System.Windows.Forms.Label
	Friend WithEvents optGroupByDay As System.Windows.Forms.RadioButton
	Friend WithEvents optGroupByMinutes As System.Windows.Forms.RadioButton
	Friend WithEvents grpMainAdvancedOptions As System.Windows.Forms.GroupBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents optNone As System.Windows.Forms.RadioButton
	Public WithEvents optPorterWordStemming As System.Windows.Forms.RadioButton
	Public WithEvents optBasicStemmingNoPlurals As System.Windows.Forms.RadioButton
	Friend WithEvents chkIncludeHashAt As System.Windows.Forms.CheckBox
	Public WithEvents chkIncludeIndexExtendedAlphabet As System.Windows.Forms.CheckBox
	Public WithEvents chkOnlyIndexWordsContainingASCIICharacters As System.Windows.Forms.CheckBox
	Public WithEvents chkIgnoreWordsContainingURLs As System.Windows.Forms.CheckBox
	Public WithEvents chkRemovePunctuationFromWords As System.Windows.Forms.CheckBox
	Public WithEvents chkIgnoreWordsContainingNumbers As System.Windows.Forms.CheckBox
	Public WithEvents chkIgnoreEscapedWords As System.Windows.Forms.CheckBox
	Friend WithEvents chkFilterOutDuplicateItems As System.Windows.Forms.CheckBox
	Friend WithEvents cmdShowAdvancedOptions As System.Windows.Forms.Button
	Friend WithEvents optGroupByMonth As System.Windows.Forms.RadioButton
	Friend WithEvents optGroupByYear As System.Windows.Forms.RadioButton
	Friend WithEvents lblDaysOfData As System.Windows.Forms.Label
	Friend WithEvents lblKbData As System.Windows.Forms.Label
	Friend WithEvents mcdCalendarPick As System.Windows.Forms.MonthCalendar
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents txtLastDate As System.Windows.Forms.TextBox
	Friend WithEvents txtFirstDate As System.Windows.Forms.TextBox
	Friend WithEvents chkFilterOutDuplicateItemsWithTheSameAuthor As System.Windows.Forms.CheckBox
	Friend WithEvents chkSplitWordsAtApostrophes As System.Windows.Forms.CheckBox
	Friend WithEvents chkIncludeSentimentAnalysis As System.Windows.Forms.CheckBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents optGroupByHour As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMinutes = New System.Windows.Forms.TextBox()
        Me.chkFilterOutDuplicateItems = New System.Windows.Forms.CheckBox()
        Me.optGroupByHour = New System.Windows.Forms.RadioButton()
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpAdvancedOptions = New System.Windows.Forms.GroupBox()
        Me.lblDaysToIgnore = New System.Windows.Forms.Label()
        Me.chkSetSpinn3rOptions = New System.Windows.Forms.Button()
        Me.chkIndexUpToLastDay = New System.Windows.Forms.CheckBox()
        Me.chkFilterNonASCIIFromTimeSeriesFile = New System.Windows.Forms.CheckBox()
        Me.chkNoDateSort = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkIncludeSentimentAnalysis = New System.Windows.Forms.CheckBox()
        Me.optGroupByMonth = New System.Windows.Forms.RadioButton()
        Me.optGroupByYear = New System.Windows.Forms.RadioButton()
        Me.optGroupByDay = New System.Windows.Forms.RadioButton()
        Me.optGroupByMinutes = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpMainAdvancedOptions = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkSplitWordsAtApostrophes = New System.Windows.Forms.CheckBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.optNone = New System.Windows.Forms.RadioButton()
        Me.optPorterWordStemming = New System.Windows.Forms.RadioButton()
        Me.optBasicStemmingNoPlurals = New System.Windows.Forms.RadioButton()
        Me.chkIncludeHashAt = New System.Windows.Forms.CheckBox()
        Me.chkIncludeIndexExtendedAlphabet = New System.Windows.Forms.CheckBox()
        Me.chkOnlyIndexWordsContainingASCIICharacters = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreWordsContainingURLs = New System.Windows.Forms.CheckBox()
        Me.chkRemovePunctuationFromWords = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreWordsContainingNumbers = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreEscapedWords = New System.Windows.Forms.CheckBox()
        Me.cmdShowAdvancedOptions = New System.Windows.Forms.Button()
        Me.lblDaysOfData = New System.Windows.Forms.Label()
        Me.lblKbData = New System.Windows.Forms.Label()
        Me.mcdCalendarPick = New System.Windows.Forms.MonthCalendar()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLastDate = New System.Windows.Forms.TextBox()
        Me.txtFirstDate = New System.Windows.Forms.TextBox()
        Me.grpAdvancedOptions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpMainAdvancedOptions.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtMinutes
        '
        Me.txtMinutes.Location = New System.Drawing.Point(74, 179)
        Me.txtMinutes.Name = "txtMinutes"
        Me.txtMinutes.Size = New System.Drawing.Size(128, 32)
        Me.txtMinutes.TabIndex = 23
        Me.txtMinutes.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtMinutes, "Leave blank or zero if not to split minutes")
        Me.txtMinutes.Visible = False
        '
        'chkFilterOutDuplicateItems
        '
        Me.chkFilterOutDuplicateItems.AutoSize = True
        Me.chkFilterOutDuplicateItems.Location = New System.Drawing.Point(6, 697)
        Me.chkFilterOutDuplicateItems.Name = "chkFilterOutDuplicateItems"
        Me.chkFilterOutDuplicateItems.Size = New System.Drawing.Size(504, 29)
        Me.chkFilterOutDuplicateItems.TabIndex = 31
        Me.chkFilterOutDuplicateItems.Text = "Filter out duplicate items based on the text alone"
        Me.ToolTip1.SetToolTip(Me.chkFilterOutDuplicateItems, "This will remove all duplicate tweets including all retweets")
        Me.chkFilterOutDuplicateItems.UseVisualStyleBackColor = True
        '
        'optGroupByHour
        '
        Me.optGroupByHour.AutoSize = True
        Me.optGroupByHour.Checked = True
        Me.optGroupByHour.Location = New System.Drawing.Point(16, 87)
        Me.optGroupByHour.Name = "optGroupByHour"
        Me.optGroupByHour.Size = New System.Drawing.Size(231, 29)
        Me.optGroupByHour.TabIndex = 25
        Me.optGroupByHour.TabStop = True
        Me.optGroupByHour.Text = "Group texts by hour"
        Me.ToolTip1.SetToolTip(Me.optGroupByHour, "NOT FOR YOUTUBE")
        Me.optGroupByHour.UseVisualStyleBackColor = True
        '
        'chkFilterOutDuplicateItemsWithTheSameAuthor
        '
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.AutoSize = True
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.Location = New System.Drawing.Point(6, 743)
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.Name = "chkFilterOutDuplicateItemsWithTheSameAuthor"
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.Size = New System.Drawing.Size(479, 29)
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.TabIndex = 32
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.Text = "Filter out duplicate items with the same author"
        Me.ToolTip1.SetToolTip(Me.chkFilterOutDuplicateItemsWithTheSameAuthor, "This will remove all duplicate tweets including all retweets")
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.UseVisualStyleBackColor = True
        Me.chkFilterOutDuplicateItemsWithTheSameAuthor.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(1186, 766)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(162, 78)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(1350, 766)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(162, 78)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Salmon
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(692, 760)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(482, 84)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "After clicking OK, please wait until the next dialog appears before using Mozdeh " & _
    "- this may take several minutes."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'grpAdvancedOptions
        '
        Me.grpAdvancedOptions.Controls.Add(Me.lblDaysToIgnore)
        Me.grpAdvancedOptions.Controls.Add(Me.chkSetSpinn3rOptions)
        Me.grpAdvancedOptions.Controls.Add(Me.chkIndexUpToLastDay)
        Me.grpAdvancedOptions.Controls.Add(Me.chkFilterNonASCIIFromTimeSeriesFile)
        Me.grpAdvancedOptions.Controls.Add(Me.chkNoDateSort)
        Me.grpAdvancedOptions.Location = New System.Drawing.Point(706, 23)
        Me.grpAdvancedOptions.Name = "grpAdvancedOptions"
        Me.grpAdvancedOptions.Size = New System.Drawing.Size(820, 289)
        Me.grpAdvancedOptions.TabIndex = 24
        Me.grpAdvancedOptions.TabStop = False
        Me.grpAdvancedOptions.Text = "Advanced User Options"
        Me.grpAdvancedOptions.Visible = False
        '
        'lblDaysToIgnore
        '
        Me.lblDaysToIgnore.Location = New System.Drawing.Point(62, 235)
        Me.lblDaysToIgnore.Name = "lblDaysToIgnore"
        Me.lblDaysToIgnore.Size = New System.Drawing.Size(544, 30)
        Me.lblDaysToIgnore.TabIndex = 20
        Me.lblDaysToIgnore.Text = "DaysToIgnore"
        '
        'chkSetSpinn3rOptions
        '
        Me.chkSetSpinn3rOptions.Location = New System.Drawing.Point(630, 69)
        Me.chkSetSpinn3rOptions.Name = "chkSetSpinn3rOptions"
        Me.chkSetSpinn3rOptions.Size = New System.Drawing.Size(160, 108)
        Me.chkSetSpinn3rOptions.TabIndex = 19
        Me.chkSetSpinn3rOptions.Text = "Set Blog Processing Options"
        '
        'chkIndexUpToLastDay
        '
        Me.chkIndexUpToLastDay.BackColor = System.Drawing.SystemColors.Control
        Me.chkIndexUpToLastDay.Checked = True
        Me.chkIndexUpToLastDay.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIndexUpToLastDay.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIndexUpToLastDay.Location = New System.Drawing.Point(32, 167)
        Me.chkIndexUpToLastDay.Name = "chkIndexUpToLastDay"
        Me.chkIndexUpToLastDay.Size = New System.Drawing.Size(482, 62)
        Me.chkIndexUpToLastDay.TabIndex = 18
        Me.chkIndexUpToLastDay.Text = "Index Up To Last Day -only select this if new data will NEVER be added to this in" & _
    "dex"
        Me.chkIndexUpToLastDay.UseVisualStyleBackColor = False
        '
        'chkFilterNonASCIIFromTimeSeriesFile
        '
        Me.chkFilterNonASCIIFromTimeSeriesFile.Location = New System.Drawing.Point(32, 94)
        Me.chkFilterNonASCIIFromTimeSeriesFile.Name = "chkFilterNonASCIIFromTimeSeriesFile"
        Me.chkFilterNonASCIIFromTimeSeriesFile.Size = New System.Drawing.Size(544, 62)
        Me.chkFilterNonASCIIFromTimeSeriesFile.TabIndex = 17
        Me.chkFilterNonASCIIFromTimeSeriesFile.Text = "Filter original time series files for non-ASCII [uncheck this option if already fil" & _
    "tered]"
        '
        'chkNoDateSort
        '
        Me.chkNoDateSort.Location = New System.Drawing.Point(32, 37)
        Me.chkNoDateSort.Name = "chkNoDateSort"
        Me.chkNoDateSort.Size = New System.Drawing.Size(544, 46)
        Me.chkNoDateSort.TabIndex = 16
        Me.chkNoDateSort.Text = "No date sort - don't mix this with date sort indexing"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkIncludeSentimentAnalysis)
        Me.GroupBox1.Controls.Add(Me.optGroupByMonth)
        Me.GroupBox1.Controls.Add(Me.optGroupByYear)
        Me.GroupBox1.Controls.Add(Me.optGroupByDay)
        Me.GroupBox1.Controls.Add(Me.optGroupByMinutes)
        Me.GroupBox1.Controls.Add(Me.optGroupByHour)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtMinutes)
        Me.GroupBox1.Location = New System.Drawing.Point(1044, 323)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(482, 356)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Time period for x axis of graphs"
        '
        'chkIncludeSentimentAnalysis
        '
        Me.chkIncludeSentimentAnalysis.AutoSize = True
        Me.chkIncludeSentimentAnalysis.Checked = True
        Me.chkIncludeSentimentAnalysis.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeSentimentAnalysis.Location = New System.Drawing.Point(16, 298)
        Me.chkIncludeSentimentAnalysis.Name = "chkIncludeSentimentAnalysis"
        Me.chkIncludeSentimentAnalysis.Size = New System.Drawing.Size(264, 29)
        Me.chkIncludeSentimentAnalysis.TabIndex = 35
        Me.chkIncludeSentimentAnalysis.Text = "Use sentiment analysis"
        Me.chkIncludeSentimentAnalysis.UseVisualStyleBackColor = True
        '
        'optGroupByMonth
        '
        Me.optGroupByMonth.AutoSize = True
        Me.optGroupByMonth.Location = New System.Drawing.Point(304, 83)
        Me.optGroupByMonth.Name = "optGroupByMonth"
        Me.optGroupByMonth.Size = New System.Drawing.Size(134, 29)
        Me.optGroupByMonth.TabIndex = 29
        Me.optGroupByMonth.Text = "By month"
        Me.optGroupByMonth.UseVisualStyleBackColor = True
        '
        'optGroupByYear
        '
        Me.optGroupByYear.AutoSize = True
        Me.optGroupByYear.Location = New System.Drawing.Point(304, 37)
        Me.optGroupByYear.Name = "optGroupByYear"
        Me.optGroupByYear.Size = New System.Drawing.Size(117, 29)
        Me.optGroupByYear.TabIndex = 28
        Me.optGroupByYear.Text = "By year"
        Me.optGroupByYear.UseVisualStyleBackColor = True
        '
        'optGroupByDay
        '
        Me.optGroupByDay.AutoSize = True
        Me.optGroupByDay.Location = New System.Drawing.Point(16, 37)
        Me.optGroupByDay.Name = "optGroupByDay"
        Me.optGroupByDay.Size = New System.Drawing.Size(224, 29)
        Me.optGroupByDay.TabIndex = 27
        Me.optGroupByDay.Text = "Group texts by day"
        Me.optGroupByDay.UseVisualStyleBackColor = True
        '
        'optGroupByMinutes
        '
        Me.optGroupByMinutes.AutoSize = True
        Me.optGroupByMinutes.Location = New System.Drawing.Point(16, 133)
        Me.optGroupByMinutes.Name = "optGroupByMinutes"
        Me.optGroupByMinutes.Size = New System.Drawing.Size(380, 29)
        Me.optGroupByMinutes.TabIndex = 26
        Me.optGroupByMinutes.Text = "Group texts by minute(s) - not done"
        Me.optGroupByMinutes.UseVisualStyleBackColor = True
        Me.optGroupByMinutes.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(214, 185)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(240, 61)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Minutes to split data by (e.g., 1, 10, 30)"
        Me.Label3.Visible = False
        '
        'grpMainAdvancedOptions
        '
        Me.grpMainAdvancedOptions.Controls.Add(Me.Label2)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkSplitWordsAtApostrophes)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkFilterOutDuplicateItemsWithTheSameAuthor)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkFilterOutDuplicateItems)
        Me.grpMainAdvancedOptions.Controls.Add(Me.Frame1)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkIncludeHashAt)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkIncludeIndexExtendedAlphabet)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkOnlyIndexWordsContainingASCIICharacters)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkIgnoreWordsContainingURLs)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkRemovePunctuationFromWords)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkIgnoreWordsContainingNumbers)
        Me.grpMainAdvancedOptions.Controls.Add(Me.chkIgnoreEscapedWords)
        Me.grpMainAdvancedOptions.Location = New System.Drawing.Point(24, 23)
        Me.grpMainAdvancedOptions.Name = "grpMainAdvancedOptions"
        Me.grpMainAdvancedOptions.Size = New System.Drawing.Size(636, 832)
        Me.grpMainAdvancedOptions.TabIndex = 26
        Me.grpMainAdvancedOptions.TabStop = False
        Me.grpMainAdvancedOptions.Text = "Advanced indexing options"
        Me.grpMainAdvancedOptions.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 791)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(525, 25)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Duplicate filtering ignored for filenames _AllFiltered.txt"
        '
        'chkSplitWordsAtApostrophes
        '
        Me.chkSplitWordsAtApostrophes.AutoSize = True
        Me.chkSplitWordsAtApostrophes.Location = New System.Drawing.Point(12, 183)
        Me.chkSplitWordsAtApostrophes.Name = "chkSplitWordsAtApostrophes"
        Me.chkSplitWordsAtApostrophes.Size = New System.Drawing.Size(604, 29)
        Me.chkSplitWordsAtApostrophes.TabIndex = 33
        Me.chkSplitWordsAtApostrophes.Text = "Split words at apostrophes (eg Italian del'anno -> del anno)"
        Me.chkSplitWordsAtApostrophes.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.optNone)
        Me.Frame1.Controls.Add(Me.optPorterWordStemming)
        Me.Frame1.Controls.Add(Me.optBasicStemmingNoPlurals)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(28, 466)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(466, 202)
        Me.Frame1.TabIndex = 30
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Word Stemming"
        '
        'optNone
        '
        Me.optNone.BackColor = System.Drawing.SystemColors.Control
        Me.optNone.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNone.Location = New System.Drawing.Point(64, 138)
        Me.optNone.Name = "optNone"
        Me.optNone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNone.Size = New System.Drawing.Size(306, 33)
        Me.optNone.TabIndex = 8
        Me.optNone.TabStop = True
        Me.optNone.Text = "None"
        Me.optNone.UseVisualStyleBackColor = False
        '
        'optPorterWordStemming
        '
        Me.optPorterWordStemming.BackColor = System.Drawing.SystemColors.Control
        Me.optPorterWordStemming.Cursor = System.Windows.Forms.Cursors.Default
        Me.optPorterWordStemming.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPorterWordStemming.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPorterWordStemming.Location = New System.Drawing.Point(64, 92)
        Me.optPorterWordStemming.Name = "optPorterWordStemming"
        Me.optPorterWordStemming.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optPorterWordStemming.Size = New System.Drawing.Size(370, 35)
        Me.optPorterWordStemming.TabIndex = 7
        Me.optPorterWordStemming.TabStop = True
        Me.optPorterWordStemming.Text = "Porter Word Stemming (English)"
        Me.optPorterWordStemming.UseVisualStyleBackColor = False
        '
        'optBasicStemmingNoPlurals
        '
        Me.optBasicStemmingNoPlurals.BackColor = System.Drawing.SystemColors.Control
        Me.optBasicStemmingNoPlurals.Cursor = System.Windows.Forms.Cursors.Default
        Me.optBasicStemmingNoPlurals.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBasicStemmingNoPlurals.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBasicStemmingNoPlurals.Location = New System.Drawing.Point(64, 46)
        Me.optBasicStemmingNoPlurals.Name = "optBasicStemmingNoPlurals"
        Me.optBasicStemmingNoPlurals.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optBasicStemmingNoPlurals.Size = New System.Drawing.Size(370, 33)
        Me.optBasicStemmingNoPlurals.TabIndex = 6
        Me.optBasicStemmingNoPlurals.TabStop = True
        Me.optBasicStemmingNoPlurals.Text = "Basic Stemming - No Plurals or 's"
        Me.optBasicStemmingNoPlurals.UseVisualStyleBackColor = False
        '
        'chkIncludeHashAt
        '
        Me.chkIncludeHashAt.Checked = True
        Me.chkIncludeHashAt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeHashAt.Location = New System.Drawing.Point(6, 411)
        Me.chkIncludeHashAt.Name = "chkIncludeHashAt"
        Me.chkIncludeHashAt.Size = New System.Drawing.Size(448, 36)
        Me.chkIncludeHashAt.TabIndex = 29
        Me.chkIncludeHashAt.Text = "Allow # and @ at word start"
        '
        'chkIncludeIndexExtendedAlphabet
        '
        Me.chkIncludeIndexExtendedAlphabet.BackColor = System.Drawing.SystemColors.Control
        Me.chkIncludeIndexExtendedAlphabet.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIncludeIndexExtendedAlphabet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeIndexExtendedAlphabet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIncludeIndexExtendedAlphabet.Location = New System.Drawing.Point(6, 332)
        Me.chkIncludeIndexExtendedAlphabet.Name = "chkIncludeIndexExtendedAlphabet"
        Me.chkIncludeIndexExtendedAlphabet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIncludeIndexExtendedAlphabet.Size = New System.Drawing.Size(614, 67)
        Me.chkIncludeIndexExtendedAlphabet.TabIndex = 28
        Me.chkIncludeIndexExtendedAlphabet.Text = "Include index of extended alphabet, e.g. non-UK chars such as Swedish, French, Spa" & _
    "nish (but excludes Greek)"
        Me.chkIncludeIndexExtendedAlphabet.UseVisualStyleBackColor = False
        '
        'chkOnlyIndexWordsContainingASCIICharacters
        '
        Me.chkOnlyIndexWordsContainingASCIICharacters.BackColor = System.Drawing.SystemColors.Control
        Me.chkOnlyIndexWordsContainingASCIICharacters.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkOnlyIndexWordsContainingASCIICharacters.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnlyIndexWordsContainingASCIICharacters.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkOnlyIndexWordsContainingASCIICharacters.Location = New System.Drawing.Point(6, 270)
        Me.chkOnlyIndexWordsContainingASCIICharacters.Name = "chkOnlyIndexWordsContainingASCIICharacters"
        Me.chkOnlyIndexWordsContainingASCIICharacters.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkOnlyIndexWordsContainingASCIICharacters.Size = New System.Drawing.Size(624, 67)
        Me.chkOnlyIndexWordsContainingASCIICharacters.TabIndex = 27
        Me.chkOnlyIndexWordsContainingASCIICharacters.Text = "Only index words containing ASCII or escaped characters" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(e.g., no Chin" & _
    "ese, Arabic, Persian, Russian, Greek)"
        Me.chkOnlyIndexWordsContainingASCIICharacters.UseVisualStyleBackColor = False
        '
        'chkIgnoreWordsContainingURLs
        '
        Me.chkIgnoreWordsContainingURLs.BackColor = System.Drawing.SystemColors.Control
        Me.chkIgnoreWordsContainingURLs.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIgnoreWordsContainingURLs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIgnoreWordsContainingURLs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIgnoreWordsContainingURLs.Location = New System.Drawing.Point(6, 224)
        Me.chkIgnoreWordsContainingURLs.Name = "chkIgnoreWordsContainingURLs"
        Me.chkIgnoreWordsContainingURLs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIgnoreWordsContainingURLs.Size = New System.Drawing.Size(658, 48)
        Me.chkIgnoreWordsContainingURLs.TabIndex = 26
        Me.chkIgnoreWordsContainingURLs.Text = "Ignore words containing URLs"
        Me.chkIgnoreWordsContainingURLs.UseVisualStyleBackColor = False
        '
        'chkRemovePunctuationFromWords
        '
        Me.chkRemovePunctuationFromWords.BackColor = System.Drawing.SystemColors.Control
        Me.chkRemovePunctuationFromWords.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRemovePunctuationFromWords.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRemovePunctuationFromWords.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRemovePunctuationFromWords.Location = New System.Drawing.Point(12, 129)
        Me.chkRemovePunctuationFromWords.Name = "chkRemovePunctuationFromWords"
        Me.chkRemovePunctuationFromWords.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRemovePunctuationFromWords.Size = New System.Drawing.Size(392, 48)
        Me.chkRemovePunctuationFromWords.TabIndex = 25
        Me.chkRemovePunctuationFromWords.Text = "Remove punctuation from words"
        Me.chkRemovePunctuationFromWords.UseVisualStyleBackColor = False
        '
        'chkIgnoreWordsContainingNumbers
        '
        Me.chkIgnoreWordsContainingNumbers.BackColor = System.Drawing.SystemColors.Control
        Me.chkIgnoreWordsContainingNumbers.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIgnoreWordsContainingNumbers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIgnoreWordsContainingNumbers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIgnoreWordsContainingNumbers.Location = New System.Drawing.Point(12, 37)
        Me.chkIgnoreWordsContainingNumbers.Name = "chkIgnoreWordsContainingNumbers"
        Me.chkIgnoreWordsContainingNumbers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIgnoreWordsContainingNumbers.Size = New System.Drawing.Size(392, 48)
        Me.chkIgnoreWordsContainingNumbers.TabIndex = 24
        Me.chkIgnoreWordsContainingNumbers.Text = "Ignore words containing numbers"
        Me.chkIgnoreWordsContainingNumbers.UseVisualStyleBackColor = False
        '
        'chkIgnoreEscapedWords
        '
        Me.chkIgnoreEscapedWords.BackColor = System.Drawing.SystemColors.Control
        Me.chkIgnoreEscapedWords.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIgnoreEscapedWords.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIgnoreEscapedWords.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIgnoreEscapedWords.Location = New System.Drawing.Point(12, 83)
        Me.chkIgnoreEscapedWords.Name = "chkIgnoreEscapedWords"
        Me.chkIgnoreEscapedWords.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIgnoreEscapedWords.Size = New System.Drawing.Size(524, 48)
        Me.chkIgnoreEscapedWords.TabIndex = 23
        Me.chkIgnoreEscapedWords.Text = "Ignore words containing escaped characters"
        Me.chkIgnoreEscapedWords.UseVisualStyleBackColor = False
        '
        'cmdShowAdvancedOptions
        '
        Me.cmdShowAdvancedOptions.Location = New System.Drawing.Point(807, 569)
        Me.cmdShowAdvancedOptions.Name = "cmdShowAdvancedOptions"
        Me.cmdShowAdvancedOptions.Size = New System.Drawing.Size(198, 81)
        Me.cmdShowAdvancedOptions.TabIndex = 27
        Me.cmdShowAdvancedOptions.Text = "Show Advanced Options"
        Me.cmdShowAdvancedOptions.UseVisualStyleBackColor = True
        '
        'lblDaysOfData
        '
        Me.lblDaysOfData.AutoSize = True
        Me.lblDaysOfData.Location = New System.Drawing.Point(700, 350)
        Me.lblDaysOfData.Name = "lblDaysOfData"
        Me.lblDaysOfData.Size = New System.Drawing.Size(70, 25)
        Me.lblDaysOfData.TabIndex = 28
        Me.lblDaysOfData.Text = "[days]"
        '
        'lblKbData
        '
        Me.lblKbData.AutoSize = True
        Me.lblKbData.Location = New System.Drawing.Point(700, 394)
        Me.lblKbData.Name = "lblKbData"
        Me.lblKbData.Size = New System.Drawing.Size(82, 25)
        Me.lblKbData.TabIndex = 29
        Me.lblKbData.Text = "[k data]"
        '
        'mcdCalendarPick
        '
        Me.mcdCalendarPick.CalendarDimensions = New System.Drawing.Size(2, 2)
        Me.mcdCalendarPick.Location = New System.Drawing.Point(705, 867)
        Me.mcdCalendarPick.Name = "mcdCalendarPick"
        Me.mcdCalendarPick.TabIndex = 30
        Me.mcdCalendarPick.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(44, 936)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(346, 25)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Last day to import (blank to ignore)"
        Me.Label6.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(44, 867)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(347, 25)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "First day to import (blank to ignore)"
        Me.Label5.Visible = False
        '
        'txtLastDate
        '
        Me.txtLastDate.Location = New System.Drawing.Point(404, 930)
        Me.txtLastDate.Name = "txtLastDate"
        Me.txtLastDate.Size = New System.Drawing.Size(184, 32)
        Me.txtLastDate.TabIndex = 32
        Me.txtLastDate.Visible = False
        '
        'txtFirstDate
        '
        Me.txtFirstDate.Location = New System.Drawing.Point(404, 861)
        Me.txtFirstDate.Name = "txtFirstDate"
        Me.txtFirstDate.Size = New System.Drawing.Size(184, 32)
        Me.txtFirstDate.TabIndex = 31
        Me.txtFirstDate.Visible = False
        '
        'frmIndexingOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 25)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1548, 867)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtLastDate)
        Me.Controls.Add(Me.txtFirstDate)
        Me.Controls.Add(Me.mcdCalendarPick)
        Me.Controls.Add(Me.lblKbData)
        Me.Controls.Add(Me.lblDaysOfData)
        Me.Controls.Add(Me.cmdShowAdvancedOptions)
        Me.Controls.Add(Me.grpMainAdvancedOptions)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpAdvancedOptions)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmIndexingOptions"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Indexing Options"
        Me.grpAdvancedOptions.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpMainAdvancedOptions.ResumeLayout(False)
        Me.grpMainAdvancedOptions.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Private Shared m_vb6FormDefInstance As frmIndexingOptions
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmIndexingOptions
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmIndexingOptions()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmIndexingOptions)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
End Class
