<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClassification
#Region "Windows Form Designer generated code "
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
	Public WithEvents txtFileNameExtension As System.Windows.Forms.TextBox
	Public WithEvents chkFileNameExtension As System.Windows.Forms.CheckBox
	Public WithEvents txtKeywordList As System.Windows.Forms.TextBox
	Public WithEvents chkWordListFrequency As System.Windows.Forms.CheckBox
	Public WithEvents chkRSSFeedURLLength As System.Windows.Forms.CheckBox
	Public WithEvents chkLoadedFeedClassifications As System.Windows.Forms.CheckBox
	Public WithEvents txtDomainNameList As System.Windows.Forms.TextBox
	Public WithEvents chkRSSFeedTitle As System.Windows.Forms.CheckBox
	Public WithEvents chkRSSFeedURL As System.Windows.Forms.CheckBox
	Public WithEvents chkRSSID As System.Windows.Forms.CheckBox
	Public WithEvents chkDomainNameInList As System.Windows.Forms.CheckBox
	Public WithEvents chkPostLengthStdDeviation As System.Windows.Forms.CheckBox
	Public WithEvents chkPostLength As System.Windows.Forms.CheckBox
	Public WithEvents chkDomain As System.Windows.Forms.CheckBox
	Public WithEvents chkPostsPerDay As System.Windows.Forms.CheckBox
	Public WithEvents txtToFeedID As System.Windows.Forms.TextBox
	Public WithEvents txtFromFeedID As System.Windows.Forms.TextBox
	Public WithEvents cmdSaveBlogStatistics As System.Windows.Forms.Button
	Public WithEvents txtNews As System.Windows.Forms.TextBox
	Public WithEvents cmdListFeedURLsMatchingKnownBlogs As System.Windows.Forms.Button
	Public WithEvents txtKnownBlogs As System.Windows.Forms.TextBox
	Public WithEvents optItemClassification As System.Windows.Forms.RadioButton
	Public WithEvents optFeedClassification As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdLoadClassificationFeatureVectors As System.Windows.Forms.Button
	Public WithEvents cmdSelectFeatures As System.Windows.Forms.Button
	Public WithEvents cmdClassifyRemainingFeeds As System.Windows.Forms.Button
	Public WithEvents cmdLoadFeedClassification As System.Windows.Forms.Button
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents Line2 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
	Friend WithEvents sfdSaveFile As System.Windows.Forms.SaveFileDialog
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtFileNameExtension = New System.Windows.Forms.TextBox
		Me.chkFileNameExtension = New System.Windows.Forms.CheckBox
		Me.txtKeywordList = New System.Windows.Forms.TextBox
		Me.chkWordListFrequency = New System.Windows.Forms.CheckBox
		Me.chkRSSFeedURLLength = New System.Windows.Forms.CheckBox
		Me.chkLoadedFeedClassifications = New System.Windows.Forms.CheckBox
		Me.txtDomainNameList = New System.Windows.Forms.TextBox
		Me.chkRSSFeedTitle = New System.Windows.Forms.CheckBox
		Me.chkRSSFeedURL = New System.Windows.Forms.CheckBox
		Me.chkRSSID = New System.Windows.Forms.CheckBox
		Me.chkDomainNameInList = New System.Windows.Forms.CheckBox
		Me.chkPostLengthStdDeviation = New System.Windows.Forms.CheckBox
		Me.chkPostLength = New System.Windows.Forms.CheckBox
		Me.chkDomain = New System.Windows.Forms.CheckBox
		Me.chkPostsPerDay = New System.Windows.Forms.CheckBox
		Me.txtToFeedID = New System.Windows.Forms.TextBox
		Me.txtFromFeedID = New System.Windows.Forms.TextBox
		Me.cmdSaveBlogStatistics = New System.Windows.Forms.Button
		Me.txtNews = New System.Windows.Forms.TextBox
		Me.cmdListFeedURLsMatchingKnownBlogs = New System.Windows.Forms.Button
		Me.txtKnownBlogs = New System.Windows.Forms.TextBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.optItemClassification = New System.Windows.Forms.RadioButton
		Me.optFeedClassification = New System.Windows.Forms.RadioButton
		Me.cmdLoadClassificationFeatureVectors = New System.Windows.Forms.Button
		Me.cmdSelectFeatures = New System.Windows.Forms.Button
		Me.cmdClassifyRemainingFeeds = New System.Windows.Forms.Button
		Me.cmdLoadFeedClassification = New System.Windows.Forms.Button
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Line1 = New System.Windows.Forms.Label
		Me.Line2 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog
		Me.sfdSaveFile = New System.Windows.Forms.SaveFileDialog
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.txtFileNameExtension.AcceptsReturn = True
		Me.txtFileNameExtension.AutoSize = False
		Me.txtFileNameExtension.BackColor = System.Drawing.SystemColors.Window
		Me.txtFileNameExtension.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFileNameExtension.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFileNameExtension.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFileNameExtension.Location = New System.Drawing.Point(424, 288)
		Me.txtFileNameExtension.MaxLength = 0
		Me.txtFileNameExtension.Multiline = True
		Me.txtFileNameExtension.Name = "txtFileNameExtension"
		Me.txtFileNameExtension.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFileNameExtension.Size = New System.Drawing.Size(57, 137)
		Me.txtFileNameExtension.TabIndex = 35
		Me.txtFileNameExtension.Text = "rss" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "rdf" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "php" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "xml" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "aspx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cgi" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "other" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.chkFileNameExtension.BackColor = System.Drawing.SystemColors.Control
		Me.chkFileNameExtension.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFileNameExtension.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFileNameExtension.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFileNameExtension.Location = New System.Drawing.Point(376, 256)
		Me.chkFileNameExtension.Name = "chkFileNameExtension"
		Me.chkFileNameExtension.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFileNameExtension.Size = New System.Drawing.Size(137, 25)
		Me.chkFileNameExtension.TabIndex = 34
		Me.chkFileNameExtension.Text = "File Name Extension"
		Me.txtKeywordList.AcceptsReturn = True
		Me.txtKeywordList.AutoSize = False
		Me.txtKeywordList.BackColor = System.Drawing.SystemColors.Window
		Me.txtKeywordList.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtKeywordList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtKeywordList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtKeywordList.Location = New System.Drawing.Point(528, 424)
		Me.txtKeywordList.MaxLength = 0
		Me.txtKeywordList.Multiline = True
		Me.txtKeywordList.Name = "txtKeywordList"
		Me.txtKeywordList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtKeywordList.Size = New System.Drawing.Size(217, 73)
		Me.txtKeywordList.TabIndex = 33
		Me.txtKeywordList.Text = "news, story, said, claimed, today" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "this week, yesterda" & _
		"y, friend, happy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "latest, new, found, developme" & _
		"nt, technology" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.chkWordListFrequency.BackColor = System.Drawing.SystemColors.Control
		Me.chkWordListFrequency.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkWordListFrequency.Enabled = False
		Me.chkWordListFrequency.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWordListFrequency.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWordListFrequency.Location = New System.Drawing.Point(512, 376)
		Me.chkWordListFrequency.Name = "chkWordListFrequency"
		Me.chkWordListFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkWordListFrequency.Size = New System.Drawing.Size(248, 41)
		Me.chkWordListFrequency.TabIndex = 32
		Me.chkWordListFrequency.Text = "Frequency of words in list below (#days with feed containing word/#days with non-" & _
		"empty feed)"
		Me.chkRSSFeedURLLength.BackColor = System.Drawing.SystemColors.Control
		Me.chkRSSFeedURLLength.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRSSFeedURLLength.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRSSFeedURLLength.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRSSFeedURLLength.Location = New System.Drawing.Point(376, 240)
		Me.chkRSSFeedURLLength.Name = "chkRSSFeedURLLength"
		Me.chkRSSFeedURLLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRSSFeedURLLength.Size = New System.Drawing.Size(137, 17)
		Me.chkRSSFeedURLLength.TabIndex = 30
		Me.chkRSSFeedURLLength.Text = "RSS Feed URL Length"
		Me.chkLoadedFeedClassifications.BackColor = System.Drawing.SystemColors.Control
		Me.chkLoadedFeedClassifications.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkLoadedFeedClassifications.Enabled = False
		Me.chkLoadedFeedClassifications.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkLoadedFeedClassifications.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkLoadedFeedClassifications.Location = New System.Drawing.Point(520, 520)
		Me.chkLoadedFeedClassifications.Name = "chkLoadedFeedClassifications"
		Me.chkLoadedFeedClassifications.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkLoadedFeedClassifications.Size = New System.Drawing.Size(217, 17)
		Me.chkLoadedFeedClassifications.TabIndex = 29
		Me.chkLoadedFeedClassifications.Text = "Loaded Feed Classifications"
		Me.txtDomainNameList.AcceptsReturn = True
		Me.txtDomainNameList.AutoSize = False
		Me.txtDomainNameList.BackColor = System.Drawing.SystemColors.Window
		Me.txtDomainNameList.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDomainNameList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDomainNameList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDomainNameList.Location = New System.Drawing.Point(528, 232)
		Me.txtDomainNameList.MaxLength = 0
		Me.txtDomainNameList.Multiline = True
		Me.txtDomainNameList.Name = "txtDomainNameList"
		Me.txtDomainNameList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDomainNameList.Size = New System.Drawing.Size(177, 129)
		Me.txtDomainNameList.TabIndex = 28
		Me.txtDomainNameList.Text = "xanga" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "blogger.google.com" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "livejournal.com" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "20six.co.uk" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "blog-city.com" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "other" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.chkRSSFeedTitle.BackColor = System.Drawing.SystemColors.Control
		Me.chkRSSFeedTitle.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRSSFeedTitle.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRSSFeedTitle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRSSFeedTitle.Location = New System.Drawing.Point(376, 216)
		Me.chkRSSFeedTitle.Name = "chkRSSFeedTitle"
		Me.chkRSSFeedTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRSSFeedTitle.Size = New System.Drawing.Size(97, 25)
		Me.chkRSSFeedTitle.TabIndex = 27
		Me.chkRSSFeedTitle.Text = "RSS Feed Title"
		Me.chkRSSFeedURL.BackColor = System.Drawing.SystemColors.Control
		Me.chkRSSFeedURL.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRSSFeedURL.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRSSFeedURL.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRSSFeedURL.Location = New System.Drawing.Point(376, 200)
		Me.chkRSSFeedURL.Name = "chkRSSFeedURL"
		Me.chkRSSFeedURL.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRSSFeedURL.Size = New System.Drawing.Size(97, 17)
		Me.chkRSSFeedURL.TabIndex = 26
		Me.chkRSSFeedURL.Text = "RSS Feed URL"
		Me.chkRSSID.BackColor = System.Drawing.SystemColors.Control
		Me.chkRSSID.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRSSID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRSSID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRSSID.Location = New System.Drawing.Point(376, 176)
		Me.chkRSSID.Name = "chkRSSID"
		Me.chkRSSID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRSSID.Size = New System.Drawing.Size(97, 17)
		Me.chkRSSID.TabIndex = 25
		Me.chkRSSID.Text = "RSS Feed ID"
		Me.chkDomainNameInList.BackColor = System.Drawing.SystemColors.Control
		Me.chkDomainNameInList.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDomainNameInList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDomainNameInList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDomainNameInList.Location = New System.Drawing.Point(504, 208)
		Me.chkDomainNameInList.Name = "chkDomainNameInList"
		Me.chkDomainNameInList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDomainNameInList.Size = New System.Drawing.Size(232, 25)
		Me.chkDomainNameInList.TabIndex = 24
		Me.chkDomainNameInList.Text = "Feed Domain Name Matches List Below"
		Me.chkPostLengthStdDeviation.BackColor = System.Drawing.SystemColors.Control
		Me.chkPostLengthStdDeviation.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPostLengthStdDeviation.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkPostLengthStdDeviation.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPostLengthStdDeviation.Location = New System.Drawing.Point(504, 192)
		Me.chkPostLengthStdDeviation.Name = "chkPostLengthStdDeviation"
		Me.chkPostLengthStdDeviation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPostLengthStdDeviation.Size = New System.Drawing.Size(240, 17)
		Me.chkPostLengthStdDeviation.TabIndex = 23
		Me.chkPostLengthStdDeviation.Text = "Post Length Standard Deviation (words)"
		Me.chkPostLength.BackColor = System.Drawing.SystemColors.Control
		Me.chkPostLength.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPostLength.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkPostLength.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPostLength.Location = New System.Drawing.Point(504, 168)
		Me.chkPostLength.Name = "chkPostLength"
		Me.chkPostLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPostLength.Size = New System.Drawing.Size(169, 17)
		Me.chkPostLength.TabIndex = 22
		Me.chkPostLength.Text = "Average Post Length (words)"
		Me.chkDomain.BackColor = System.Drawing.SystemColors.Control
		Me.chkDomain.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDomain.Enabled = False
		Me.chkDomain.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDomain.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDomain.Location = New System.Drawing.Point(504, 144)
		Me.chkDomain.Name = "chkDomain"
		Me.chkDomain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDomain.Size = New System.Drawing.Size(177, 17)
		Me.chkDomain.TabIndex = 21
		Me.chkDomain.Text = "Domain (if own domain name)"
		Me.chkPostsPerDay.BackColor = System.Drawing.SystemColors.Control
		Me.chkPostsPerDay.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPostsPerDay.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkPostsPerDay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPostsPerDay.Location = New System.Drawing.Point(504, 120)
		Me.chkPostsPerDay.Name = "chkPostsPerDay"
		Me.chkPostsPerDay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPostsPerDay.Size = New System.Drawing.Size(105, 17)
		Me.chkPostsPerDay.TabIndex = 20
		Me.chkPostsPerDay.Text = "Posts Per Day"
		Me.txtToFeedID.AcceptsReturn = True
		Me.txtToFeedID.AutoSize = False
		Me.txtToFeedID.BackColor = System.Drawing.SystemColors.Window
		Me.txtToFeedID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtToFeedID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToFeedID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtToFeedID.Location = New System.Drawing.Point(440, 144)
		Me.txtToFeedID.MaxLength = 0
		Me.txtToFeedID.Name = "txtToFeedID"
		Me.txtToFeedID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtToFeedID.Size = New System.Drawing.Size(49, 19)
		Me.txtToFeedID.TabIndex = 16
		Me.txtToFeedID.Text = "200"
		Me.txtFromFeedID.AcceptsReturn = True
		Me.txtFromFeedID.AutoSize = False
		Me.txtFromFeedID.BackColor = System.Drawing.SystemColors.Window
		Me.txtFromFeedID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFromFeedID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromFeedID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFromFeedID.Location = New System.Drawing.Point(440, 120)
		Me.txtFromFeedID.MaxLength = 0
		Me.txtFromFeedID.Name = "txtFromFeedID"
		Me.txtFromFeedID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFromFeedID.Size = New System.Drawing.Size(49, 19)
		Me.txtFromFeedID.TabIndex = 14
		Me.txtFromFeedID.Text = "1"
		Me.cmdSaveBlogStatistics.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSaveBlogStatistics.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSaveBlogStatistics.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSaveBlogStatistics.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSaveBlogStatistics.Location = New System.Drawing.Point(512, 552)
		Me.cmdSaveBlogStatistics.Name = "cmdSaveBlogStatistics"
		Me.cmdSaveBlogStatistics.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSaveBlogStatistics.Size = New System.Drawing.Size(153, 57)
		Me.cmdSaveBlogStatistics.TabIndex = 12
		Me.cmdSaveBlogStatistics.Text = "Create ARFF File With All Above Statistics"
		Me.txtNews.AcceptsReturn = True
		Me.txtNews.AutoSize = False
		Me.txtNews.BackColor = System.Drawing.SystemColors.Window
		Me.txtNews.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNews.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtNews.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNews.Location = New System.Drawing.Point(248, 32)
		Me.txtNews.MaxLength = 0
		Me.txtNews.Multiline = True
		Me.txtNews.Name = "txtNews"
		Me.txtNews.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNews.Size = New System.Drawing.Size(97, 169)
		Me.txtNews.TabIndex = 11
		Me.txtNews.Text = "[temp store]" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "news.bbc" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "washingtonpost" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "reuters" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "telegraph" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nytimes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ".news." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "headlinenews" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "abcnews" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "moreove" & _
		"r.com" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cnn.com" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.cmdListFeedURLsMatchingKnownBlogs.BackColor = System.Drawing.SystemColors.Control
		Me.cmdListFeedURLsMatchingKnownBlogs.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdListFeedURLsMatchingKnownBlogs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdListFeedURLsMatchingKnownBlogs.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdListFeedURLsMatchingKnownBlogs.Location = New System.Drawing.Point(144, 32)
		Me.cmdListFeedURLsMatchingKnownBlogs.Name = "cmdListFeedURLsMatchingKnownBlogs"
		Me.cmdListFeedURLsMatchingKnownBlogs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdListFeedURLsMatchingKnownBlogs.Size = New System.Drawing.Size(73, 65)
		Me.cmdListFeedURLsMatchingKnownBlogs.TabIndex = 10
		Me.cmdListFeedURLsMatchingKnownBlogs.Text = "List Feed URLs Matching Known Blogs"
		Me.txtKnownBlogs.AcceptsReturn = True
		Me.txtKnownBlogs.AutoSize = False
		Me.txtKnownBlogs.BackColor = System.Drawing.SystemColors.Window
		Me.txtKnownBlogs.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtKnownBlogs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtKnownBlogs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtKnownBlogs.Location = New System.Drawing.Point(16, 32)
		Me.txtKnownBlogs.MaxLength = 0
		Me.txtKnownBlogs.Multiline = True
		Me.txtKnownBlogs.Name = "txtKnownBlogs"
		Me.txtKnownBlogs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtKnownBlogs.Size = New System.Drawing.Size(121, 169)
		Me.txtKnownBlogs.TabIndex = 9
		Me.txtKnownBlogs.Text = "blog" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "20six" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "livejournal" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "typepad" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "journals.aol" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.optItemClassification)
		Me.Frame1.Controls.Add(Me.optFeedClassification)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(64, 448)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(281, 41)
		Me.Frame1.TabIndex = 4
		Me.Frame1.TabStop = False
		Me.optItemClassification.BackColor = System.Drawing.SystemColors.Control
		Me.optItemClassification.Checked = True
		Me.optItemClassification.Cursor = System.Windows.Forms.Cursors.Default
		Me.optItemClassification.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optItemClassification.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optItemClassification.Location = New System.Drawing.Point(152, 16)
		Me.optItemClassification.Name = "optItemClassification"
		Me.optItemClassification.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optItemClassification.Size = New System.Drawing.Size(113, 17)
		Me.optItemClassification.TabIndex = 6
		Me.optItemClassification.TabStop = True
		Me.optItemClassification.Text = "Item Classification"
		Me.optFeedClassification.BackColor = System.Drawing.SystemColors.Control
		Me.optFeedClassification.Cursor = System.Windows.Forms.Cursors.Default
		Me.optFeedClassification.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optFeedClassification.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optFeedClassification.Location = New System.Drawing.Point(8, 16)
		Me.optFeedClassification.Name = "optFeedClassification"
		Me.optFeedClassification.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optFeedClassification.Size = New System.Drawing.Size(129, 17)
		Me.optFeedClassification.TabIndex = 5
		Me.optFeedClassification.TabStop = True
		Me.optFeedClassification.Text = "Feed Classification"
		Me.cmdLoadClassificationFeatureVectors.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLoadClassificationFeatureVectors.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLoadClassificationFeatureVectors.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdLoadClassificationFeatureVectors.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLoadClassificationFeatureVectors.Location = New System.Drawing.Point(144, 336)
		Me.cmdLoadClassificationFeatureVectors.Name = "cmdLoadClassificationFeatureVectors"
		Me.cmdLoadClassificationFeatureVectors.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLoadClassificationFeatureVectors.Size = New System.Drawing.Size(185, 49)
		Me.cmdLoadClassificationFeatureVectors.TabIndex = 3
		Me.cmdLoadClassificationFeatureVectors.Text = "Load Classification Feature Vectors  [not done]"
		Me.cmdSelectFeatures.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelectFeatures.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSelectFeatures.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSelectFeatures.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelectFeatures.Location = New System.Drawing.Point(144, 280)
		Me.cmdSelectFeatures.Name = "cmdSelectFeatures"
		Me.cmdSelectFeatures.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSelectFeatures.Size = New System.Drawing.Size(185, 49)
		Me.cmdSelectFeatures.TabIndex = 2
		Me.cmdSelectFeatures.Text = "Select Features [not done]"
		Me.cmdClassifyRemainingFeeds.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClassifyRemainingFeeds.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClassifyRemainingFeeds.Enabled = False
		Me.cmdClassifyRemainingFeeds.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClassifyRemainingFeeds.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClassifyRemainingFeeds.Location = New System.Drawing.Point(144, 392)
		Me.cmdClassifyRemainingFeeds.Name = "cmdClassifyRemainingFeeds"
		Me.cmdClassifyRemainingFeeds.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClassifyRemainingFeeds.Size = New System.Drawing.Size(185, 49)
		Me.cmdClassifyRemainingFeeds.TabIndex = 1
		Me.cmdClassifyRemainingFeeds.Text = "Classify Remaining Feeds  [not done]"
		Me.cmdLoadFeedClassification.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLoadFeedClassification.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLoadFeedClassification.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdLoadFeedClassification.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLoadFeedClassification.Location = New System.Drawing.Point(144, 224)
		Me.cmdLoadFeedClassification.Name = "cmdLoadFeedClassification"
		Me.cmdLoadFeedClassification.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLoadFeedClassification.Size = New System.Drawing.Size(185, 49)
		Me.cmdLoadFeedClassification.TabIndex = 0
		Me.cmdLoadFeedClassification.Text = "Load Feed Classifications From File"
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(376, 432)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(113, 177)
		Me.Label9.TabIndex = 36
		Me.Label9.Text = "BOTH SECTIONS OF THIS FORM ARE ONLY PARTLY CODED"
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(384, 96)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(361, 17)
		Me.Label8.TabIndex = 31
		Me.Label8.Text = "Statistics to save"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(432, 8)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(257, 65)
		Me.Label7.TabIndex = 19
		Me.Label7.Text = "ARFF File Generation For Data Mining"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(256, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(89, 17)
		Me.Label5.TabIndex = 18
		Me.Label5.Text = "Not used"
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(152, 112)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(81, 81)
		Me.Label4.TabIndex = 17
		Me.Label4.Text = "Click above button to create two lists: one of blog feeds and one of non-blog fee" & _
		"ds"
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(384, 144)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(57, 17)
		Me.Label3.TabIndex = 15
		Me.Label3.Text = "To feed ID"
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(368, 120)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(72, 17)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "From feed ID"
		Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line1.Location = New System.Drawing.Point(360, 8)
		Me.Line1.Name = "Line1"
		Me.Line1.Size = New System.Drawing.Size(1, 592)
		Me.Line1.TabIndex = 37
		Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line2.Location = New System.Drawing.Point(16, 208)
		Me.Line2.Name = "Line2"
		Me.Line2.Size = New System.Drawing.Size(344, 1)
		Me.Line2.TabIndex = 38
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(40, 496)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(312, 81)
		Me.Label6.TabIndex = 8
		Me.Label6.Text = "1) Have non-indexed punctuation chars with spaces (e.g. 1-50)  2) Have non-indexed stop words (e.g. 50-200)                           3) store case sensitive parallel index, not used for IR???            5) Check non-std alphabet chars            6) remove small items which are effectively empty                     7) Load languages from separate files from web."
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 224)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(113, 81)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "Classification file must be plain text with optional header line then object tab " & _
		"class [optionally: then tab class name]"
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(768, 677)
		Me.Controls.Add(Me.txtFileNameExtension)
		Me.Controls.Add(Me.txtKeywordList)
		Me.Controls.Add(Me.txtDomainNameList)
		Me.Controls.Add(Me.txtToFeedID)
		Me.Controls.Add(Me.txtFromFeedID)
		Me.Controls.Add(Me.txtNews)
		Me.Controls.Add(Me.txtKnownBlogs)
		Me.Controls.Add(Me.chkFileNameExtension)
		Me.Controls.Add(Me.chkWordListFrequency)
		Me.Controls.Add(Me.chkRSSFeedURLLength)
		Me.Controls.Add(Me.chkLoadedFeedClassifications)
		Me.Controls.Add(Me.chkRSSFeedTitle)
		Me.Controls.Add(Me.chkRSSFeedURL)
		Me.Controls.Add(Me.chkRSSID)
		Me.Controls.Add(Me.chkDomainNameInList)
		Me.Controls.Add(Me.chkPostLengthStdDeviation)
		Me.Controls.Add(Me.chkPostLength)
		Me.Controls.Add(Me.chkDomain)
		Me.Controls.Add(Me.chkPostsPerDay)
		Me.Controls.Add(Me.cmdSaveBlogStatistics)
		Me.Controls.Add(Me.cmdListFeedURLsMatchingKnownBlogs)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.cmdLoadClassificationFeatureVectors)
		Me.Controls.Add(Me.cmdSelectFeatures)
		Me.Controls.Add(Me.cmdClassifyRemainingFeeds)
		Me.Controls.Add(Me.cmdLoadFeedClassification)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Line1)
		Me.Controls.Add(Me.Line2)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "frmClassification"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
		Me.Text = "Classification"
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
