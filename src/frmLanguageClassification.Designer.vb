Partial Class frmLanguageClassification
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLanguageClassification))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._Label9_1 = New System.Windows.Forms.Label
        Me._Label9_0 = New System.Windows.Forms.Label
        Me.txtAboutClassification = New System.Windows.Forms.TextBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.txtMinProportionToReport = New System.Windows.Forms.TextBox
        Me.optSimilarityMeasures = New System.Windows.Forms.RadioButton
        Me.optBigramCounts = New System.Windows.Forms.RadioButton
        Me.chkReportResultsAsARFF = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmdConvertClassificationFileToFeedLists = New System.Windows.Forms.Button
        Me.cmdClassifyAllIDsInTheAboveRange = New System.Windows.Forms.Button
        Me.cmdClassifyText = New System.Windows.Forms.Button
        Me.cmdLoadLanguageClasses = New System.Windows.Forms.Button
        Me.txtLanguageText = New System.Windows.Forms.TextBox
        Me.cboLanguageClasses = New System.Windows.Forms.ComboBox
        Me.txtMinimumProportionOfAgreement = New System.Windows.Forms.TextBox
        Me.txtMinimumBigramSize = New System.Windows.Forms.TextBox
        Me.txtFromID = New System.Windows.Forms.TextBox
        Me.txtToID = New System.Windows.Forms.TextBox
        Me.txtTextRating = New System.Windows.Forms.TextBox
        Me.txtMaxWordsToParse = New System.Windows.Forms.TextBox
        Me.cmdClassifyFeeds = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._Label10_3 = New System.Windows.Forms.Label
        Me.Line7 = New System.Windows.Forms.Label
        Me.Line6 = New System.Windows.Forms.Label
        Me.Line4 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label10_2 = New System.Windows.Forms.Label
        Me.Line2 = New System.Windows.Forms.Label
        Me._Label10_1 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me._Label10_0 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._Label2_0 = New System.Windows.Forms.Label
        Me._Label2_1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblClass2 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblClass1 = New System.Windows.Forms.Label
        Me.lblClass3 = New System.Windows.Forms.Label
        Me.Line3 = New System.Windows.Forms.Label
        Me.Line5 = New System.Windows.Forms.Label
        Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.sfdSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Label9_1
        '
        Me._Label9_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label9_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label9_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label9_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label9_1.Location = New System.Drawing.Point(752, 1031)
        Me._Label9_1.Name = "_Label9_1"
        Me._Label9_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label9_1.Size = New System.Drawing.Size(498, 32)
        Me._Label9_1.TabIndex = 29
        Me._Label9_1.Text = "The classification runs at about 1,000 feeds per hour"
        Me.ToolTip1.SetToolTip(Me._Label9_1, "This is the approximate rate at which the classification will go ahead unless the" & _
                "re are many more than 10 languages")
        '
        '_Label9_0
        '
        Me._Label9_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label9_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label9_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label9_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label9_0.Location = New System.Drawing.Point(768, 908)
        Me._Label9_0.Name = "_Label9_0"
        Me._Label9_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label9_0.Size = New System.Drawing.Size(418, 48)
        Me._Label9_0.TabIndex = 14
        Me._Label9_0.Text = "The classification runs at about 10,000 items per hour"
        Me.ToolTip1.SetToolTip(Me._Label9_0, "This is the approximate rate at which the classification will go ahead unless the" & _
                "re are many more than 10 languages")
        '
        'txtAboutClassification
        '
        Me.txtAboutClassification.AcceptsReturn = True
        Me.txtAboutClassification.BackColor = System.Drawing.SystemColors.Window
        Me.txtAboutClassification.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAboutClassification.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAboutClassification.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAboutClassification.Location = New System.Drawing.Point(1648, 92)
        Me.txtAboutClassification.MaxLength = 0
        Me.txtAboutClassification.Multiline = True
        Me.txtAboutClassification.Name = "txtAboutClassification"
        Me.txtAboutClassification.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAboutClassification.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtAboutClassification.Size = New System.Drawing.Size(626, 725)
        Me.txtAboutClassification.TabIndex = 43
        Me.txtAboutClassification.WordWrap = False
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(16, 1446)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(610, 32)
        Me.Text1.TabIndex = 36
        Me.Text1.Text = "http://languages.example/TextCat/Demo/textcat.html"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtMinProportionToReport)
        Me.Frame1.Controls.Add(Me.optSimilarityMeasures)
        Me.Frame1.Controls.Add(Me.optBigramCounts)
        Me.Frame1.Controls.Add(Me.chkReportResultsAsARFF)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(880, 1092)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(578, 248)
        Me.Frame1.TabIndex = 30
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Reporting Options For B and C only"
        '
        'txtMinProportionToReport
        '
        Me.txtMinProportionToReport.AcceptsReturn = True
        Me.txtMinProportionToReport.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinProportionToReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinProportionToReport.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinProportionToReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinProportionToReport.Location = New System.Drawing.Point(128, 123)
        Me.txtMinProportionToReport.MaxLength = 0
        Me.txtMinProportionToReport.Name = "txtMinProportionToReport"
        Me.txtMinProportionToReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinProportionToReport.Size = New System.Drawing.Size(114, 32)
        Me.txtMinProportionToReport.TabIndex = 34
        Me.txtMinProportionToReport.Text = "0.001"
        '
        'optSimilarityMeasures
        '
        Me.optSimilarityMeasures.BackColor = System.Drawing.SystemColors.Control
        Me.optSimilarityMeasures.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSimilarityMeasures.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSimilarityMeasures.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSimilarityMeasures.Location = New System.Drawing.Point(80, 200)
        Me.optSimilarityMeasures.Name = "optSimilarityMeasures"
        Me.optSimilarityMeasures.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSimilarityMeasures.Size = New System.Drawing.Size(466, 33)
        Me.optSimilarityMeasures.TabIndex = 33
        Me.optSimilarityMeasures.TabStop = True
        Me.optSimilarityMeasures.Text = "Report Similarity To Loaded Languages"
        Me.optSimilarityMeasures.UseVisualStyleBackColor = False
        '
        'optBigramCounts
        '
        Me.optBigramCounts.BackColor = System.Drawing.SystemColors.Control
        Me.optBigramCounts.Checked = True
        Me.optBigramCounts.Cursor = System.Windows.Forms.Cursors.Default
        Me.optBigramCounts.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBigramCounts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBigramCounts.Location = New System.Drawing.Point(80, 92)
        Me.optBigramCounts.Name = "optBigramCounts"
        Me.optBigramCounts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optBigramCounts.Size = New System.Drawing.Size(258, 33)
        Me.optBigramCounts.TabIndex = 32
        Me.optBigramCounts.TabStop = True
        Me.optBigramCounts.Text = "Report Bigram Counts"
        Me.optBigramCounts.UseVisualStyleBackColor = False
        '
        'chkReportResultsAsARFF
        '
        Me.chkReportResultsAsARFF.BackColor = System.Drawing.SystemColors.Control
        Me.chkReportResultsAsARFF.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReportResultsAsARFF.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReportResultsAsARFF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReportResultsAsARFF.Location = New System.Drawing.Point(32, 31)
        Me.chkReportResultsAsARFF.Name = "chkReportResultsAsARFF"
        Me.chkReportResultsAsARFF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReportResultsAsARFF.Size = New System.Drawing.Size(354, 48)
        Me.chkReportResultsAsARFF.TabIndex = 31
        Me.chkReportResultsAsARFF.Text = "Report Results In ARFF Format"
        Me.chkReportResultsAsARFF.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(256, 123)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(290, 64)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Min Proportion To Report for each Bigram"
        '
        'cmdConvertClassificationFileToFeedLists
        '
        Me.cmdConvertClassificationFileToFeedLists.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConvertClassificationFileToFeedLists.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConvertClassificationFileToFeedLists.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConvertClassificationFileToFeedLists.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConvertClassificationFileToFeedLists.Location = New System.Drawing.Point(864, 1369)
        Me.cmdConvertClassificationFileToFeedLists.Name = "cmdConvertClassificationFileToFeedLists"
        Me.cmdConvertClassificationFileToFeedLists.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConvertClassificationFileToFeedLists.Size = New System.Drawing.Size(610, 94)
        Me.cmdConvertClassificationFileToFeedLists.TabIndex = 22
        Me.cmdConvertClassificationFileToFeedLists.Tag = ""
        Me.cmdConvertClassificationFileToFeedLists.Text = "Convert Combined Language Classification Results in File to Separate File for Eac" & _
            "h Language"
        Me.cmdConvertClassificationFileToFeedLists.UseVisualStyleBackColor = False
        '
        'cmdClassifyAllIDsInTheAboveRange
        '
        Me.cmdClassifyAllIDsInTheAboveRange.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClassifyAllIDsInTheAboveRange.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClassifyAllIDsInTheAboveRange.Enabled = False
        Me.cmdClassifyAllIDsInTheAboveRange.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClassifyAllIDsInTheAboveRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClassifyAllIDsInTheAboveRange.Location = New System.Drawing.Point(1264, 846)
        Me.cmdClassifyAllIDsInTheAboveRange.Name = "cmdClassifyAllIDsInTheAboveRange"
        Me.cmdClassifyAllIDsInTheAboveRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClassifyAllIDsInTheAboveRange.Size = New System.Drawing.Size(338, 79)
        Me.cmdClassifyAllIDsInTheAboveRange.TabIndex = 11
        Me.cmdClassifyAllIDsInTheAboveRange.Text = "Classify Language of All *Items* With IDs In This Range"
        Me.cmdClassifyAllIDsInTheAboveRange.UseVisualStyleBackColor = False
        '
        'cmdClassifyText
        '
        Me.cmdClassifyText.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClassifyText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClassifyText.Enabled = False
        Me.cmdClassifyText.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClassifyText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClassifyText.Location = New System.Drawing.Point(896, 723)
        Me.cmdClassifyText.Name = "cmdClassifyText"
        Me.cmdClassifyText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClassifyText.Size = New System.Drawing.Size(210, 94)
        Me.cmdClassifyText.TabIndex = 10
        Me.cmdClassifyText.Text = "Classify Language of Text in Box"
        Me.cmdClassifyText.UseVisualStyleBackColor = False
        '
        'cmdLoadLanguageClasses
        '
        Me.cmdLoadLanguageClasses.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoadLanguageClasses.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoadLanguageClasses.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadLanguageClasses.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoadLanguageClasses.Location = New System.Drawing.Point(16, 123)
        Me.cmdLoadLanguageClasses.Name = "cmdLoadLanguageClasses"
        Me.cmdLoadLanguageClasses.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoadLanguageClasses.Size = New System.Drawing.Size(626, 64)
        Me.cmdLoadLanguageClasses.TabIndex = 9
        Me.cmdLoadLanguageClasses.Text = "Load List of Item IDs Classified by Language"
        Me.cmdLoadLanguageClasses.UseVisualStyleBackColor = False
        '
        'txtLanguageText
        '
        Me.txtLanguageText.AcceptsReturn = True
        Me.txtLanguageText.BackColor = System.Drawing.SystemColors.Window
        Me.txtLanguageText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLanguageText.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLanguageText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLanguageText.Location = New System.Drawing.Point(736, 277)
        Me.txtLanguageText.MaxLength = 0
        Me.txtLanguageText.Multiline = True
        Me.txtLanguageText.Name = "txtLanguageText"
        Me.txtLanguageText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLanguageText.Size = New System.Drawing.Size(514, 433)
        Me.txtLanguageText.TabIndex = 8
        Me.txtLanguageText.Text = "classification text here"
        '
        'cboLanguageClasses
        '
        Me.cboLanguageClasses.BackColor = System.Drawing.SystemColors.Window
        Me.cboLanguageClasses.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLanguageClasses.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLanguageClasses.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLanguageClasses.Location = New System.Drawing.Point(32, 785)
        Me.cboLanguageClasses.Name = "cboLanguageClasses"
        Me.cboLanguageClasses.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLanguageClasses.Size = New System.Drawing.Size(530, 32)
        Me.cboLanguageClasses.TabIndex = 7
        Me.cboLanguageClasses.Text = "No languages currently recognised"
        '
        'txtMinimumProportionOfAgreement
        '
        Me.txtMinimumProportionOfAgreement.AcceptsReturn = True
        Me.txtMinimumProportionOfAgreement.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinimumProportionOfAgreement.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinimumProportionOfAgreement.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinimumProportionOfAgreement.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinimumProportionOfAgreement.Location = New System.Drawing.Point(736, 138)
        Me.txtMinimumProportionOfAgreement.MaxLength = 0
        Me.txtMinimumProportionOfAgreement.Name = "txtMinimumProportionOfAgreement"
        Me.txtMinimumProportionOfAgreement.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinimumProportionOfAgreement.Size = New System.Drawing.Size(82, 32)
        Me.txtMinimumProportionOfAgreement.TabIndex = 6
        Me.txtMinimumProportionOfAgreement.Text = "0.4"
        '
        'txtMinimumBigramSize
        '
        Me.txtMinimumBigramSize.AcceptsReturn = True
        Me.txtMinimumBigramSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinimumBigramSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinimumBigramSize.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinimumBigramSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinimumBigramSize.Location = New System.Drawing.Point(736, 185)
        Me.txtMinimumBigramSize.MaxLength = 0
        Me.txtMinimumBigramSize.Name = "txtMinimumBigramSize"
        Me.txtMinimumBigramSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinimumBigramSize.Size = New System.Drawing.Size(82, 32)
        Me.txtMinimumBigramSize.TabIndex = 5
        Me.txtMinimumBigramSize.Text = "10"
        '
        'txtFromID
        '
        Me.txtFromID.AcceptsReturn = True
        Me.txtFromID.BackColor = System.Drawing.SystemColors.Window
        Me.txtFromID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFromID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFromID.Location = New System.Drawing.Point(816, 862)
        Me.txtFromID.MaxLength = 0
        Me.txtFromID.Name = "txtFromID"
        Me.txtFromID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFromID.Size = New System.Drawing.Size(146, 32)
        Me.txtFromID.TabIndex = 4
        Me.txtFromID.Text = "1"
        '
        'txtToID
        '
        Me.txtToID.AcceptsReturn = True
        Me.txtToID.BackColor = System.Drawing.SystemColors.Window
        Me.txtToID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtToID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtToID.Location = New System.Drawing.Point(1024, 862)
        Me.txtToID.MaxLength = 0
        Me.txtToID.Name = "txtToID"
        Me.txtToID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtToID.Size = New System.Drawing.Size(146, 32)
        Me.txtToID.TabIndex = 3
        Me.txtToID.Text = "100"
        '
        'txtTextRating
        '
        Me.txtTextRating.AcceptsReturn = True
        Me.txtTextRating.BackColor = System.Drawing.SystemColors.Window
        Me.txtTextRating.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTextRating.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTextRating.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTextRating.Location = New System.Drawing.Point(1280, 92)
        Me.txtTextRating.MaxLength = 0
        Me.txtTextRating.Multiline = True
        Me.txtTextRating.Name = "txtTextRating"
        Me.txtTextRating.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTextRating.Size = New System.Drawing.Size(322, 725)
        Me.txtTextRating.TabIndex = 2
        Me.txtTextRating.Text = "[text language rating will go here]"
        '
        'txtMaxWordsToParse
        '
        Me.txtMaxWordsToParse.AcceptsReturn = True
        Me.txtMaxWordsToParse.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxWordsToParse.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxWordsToParse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxWordsToParse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxWordsToParse.Location = New System.Drawing.Point(736, 231)
        Me.txtMaxWordsToParse.MaxLength = 0
        Me.txtMaxWordsToParse.Name = "txtMaxWordsToParse"
        Me.txtMaxWordsToParse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxWordsToParse.Size = New System.Drawing.Size(82, 32)
        Me.txtMaxWordsToParse.TabIndex = 1
        Me.txtMaxWordsToParse.Text = "1000"
        '
        'cmdClassifyFeeds
        '
        Me.cmdClassifyFeeds.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClassifyFeeds.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClassifyFeeds.Enabled = False
        Me.cmdClassifyFeeds.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClassifyFeeds.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClassifyFeeds.Location = New System.Drawing.Point(1264, 1015)
        Me.cmdClassifyFeeds.Name = "cmdClassifyFeeds"
        Me.cmdClassifyFeeds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClassifyFeeds.Size = New System.Drawing.Size(338, 64)
        Me.cmdClassifyFeeds.TabIndex = 0
        Me.cmdClassifyFeeds.Text = "Classify Main Language of Each *Feed*"
        Me.cmdClassifyFeeds.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(1648, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(498, 64)
        Me.Label14.TabIndex = 42
        Me.Label14.Text = "How the Classification Works"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(240, 400)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(178, 140)
        Me.Label13.TabIndex = 41
        Me.Label13.Text = "1     1     English     2     2     French    3     1                   4     3 " & _
            "    German   5     1"
        '
        '_Label1_2
        '
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_2.Location = New System.Drawing.Point(16, 846)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(626, 569)
        Me._Label1_2.TabIndex = 40
        Me._Label1_2.Text = resources.GetString("_Label1_2.Text")
        '
        '_Label10_3
        '
        Me._Label10_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label10_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_3.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label10_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label10_3.Location = New System.Drawing.Point(704, 1369)
        Me._Label10_3.Name = "_Label10_3"
        Me._Label10_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label10_3.Size = New System.Drawing.Size(66, 79)
        Me._Label10_3.TabIndex = 39
        Me._Label10_3.Text = "Cii"
        '
        'Line7
        '
        Me.Line7.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line7.Location = New System.Drawing.Point(1632, 0)
        Me.Line7.Name = "Line7"
        Me.Line7.Size = New System.Drawing.Size(2, 1492)
        Me.Line7.TabIndex = 45
        '
        'Line6
        '
        Me.Line6.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line6.Location = New System.Drawing.Point(656, 1492)
        Me.Line6.Name = "Line6"
        Me.Line6.Size = New System.Drawing.Size(976, 2)
        Me.Line6.TabIndex = 46
        '
        'Line4
        '
        Me.Line4.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line4.Location = New System.Drawing.Point(704, 831)
        Me.Line4.Name = "Line4"
        Me.Line4.Size = New System.Drawing.Size(880, 2)
        Me.Line4.TabIndex = 47
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(16, 1415)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(594, 33)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "See also the page below"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(16, 0)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(626, 110)
        Me._Label1_1.TabIndex = 37
        Me._Label1_1.Text = "1. Language Classification Training"
        '
        '_Label10_2
        '
        Me._Label10_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label10_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_2.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label10_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label10_2.Location = New System.Drawing.Point(688, 1000)
        Me._Label10_2.Name = "_Label10_2"
        Me._Label10_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label10_2.Size = New System.Drawing.Size(50, 79)
        Me._Label10_2.TabIndex = 28
        Me._Label10_2.Text = "Ci"
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(1168, 877)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(96, 2)
        Me.Line2.TabIndex = 48
        '
        '_Label10_1
        '
        Me._Label10_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label10_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label10_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label10_1.Location = New System.Drawing.Point(688, 846)
        Me._Label10_1.Name = "_Label10_1"
        Me._Label10_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label10_1.Size = New System.Drawing.Size(34, 79)
        Me._Label10_1.TabIndex = 27
        Me._Label10_1.Text = "B"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(992, 708)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(2, 15)
        Me.Line1.TabIndex = 49
        '
        '_Label10_0
        '
        Me._Label10_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label10_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_0.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label10_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label10_0.Location = New System.Drawing.Point(688, 277)
        Me._Label10_0.Name = "_Label10_0"
        Me._Label10_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label10_0.Size = New System.Drawing.Size(34, 79)
        Me._Label10_0.TabIndex = 26
        Me._Label10_0.Text = "A"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(720, 92)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(546, 33)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Language Classification Settings for A B and C"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(32, 754)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(514, 33)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Languages Currently Recognised"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(704, 15)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(914, 64)
        Me._Label1_0.TabIndex = 23
        Me._Label1_0.Text = "2. Language Classification Applications"
        '
        '_Label2_0
        '
        Me._Label2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_0.Location = New System.Drawing.Point(832, 138)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_0.Size = New System.Drawing.Size(400, 33)
        Me._Label2_0.TabIndex = 21
        Me._Label2_0.Text = "Minimum proportion of agreement"
        '
        '_Label2_1
        '
        Me._Label2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_1.Location = New System.Drawing.Point(832, 185)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(448, 32)
        Me._Label2_1.TabIndex = 20
        Me._Label2_1.Text = "Minimum Bigram Size (bigram vector length)"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(752, 862)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(66, 32)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "From"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(976, 862)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(34, 32)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "to"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(832, 231)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(368, 32)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Max words to parse per item:"
        '
        'lblClass2
        '
        Me.lblClass2.BackColor = System.Drawing.SystemColors.Control
        Me.lblClass2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClass2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClass2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClass2.Location = New System.Drawing.Point(32, 262)
        Me.lblClass2.Name = "lblClass2"
        Me.lblClass2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClass2.Size = New System.Drawing.Size(562, 109)
        Me.lblClass2.TabIndex = 16
        Me.lblClass2.Text = "<Item ID>   <Classification #>    [<Language name>]  For example, give all Fr" & _
            "ench feeds the Classification # 2. Classification numbers should be consecutive" & _
            " integers starting with 1."
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(1648, 1369)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(162, 110)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Renvevik to do: Convert feed classification to item list??"
        '
        'lblClass1
        '
        Me.lblClass1.BackColor = System.Drawing.SystemColors.Control
        Me.lblClass1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClass1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClass1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClass1.Location = New System.Drawing.Point(16, 215)
        Me.lblClass1.Name = "lblClass1"
        Me.lblClass1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClass1.Size = New System.Drawing.Size(624, 47)
        Me.lblClass1.TabIndex = 13
        Me.lblClass1.Text = "File to be loaded must be a list of tab-separated lines of the form:"
        '
        'lblClass3
        '
        Me.lblClass3.BackColor = System.Drawing.SystemColors.Control
        Me.lblClass3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClass3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClass3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClass3.Location = New System.Drawing.Point(32, 585)
        Me.lblClass3.Name = "lblClass3"
        Me.lblClass3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClass3.Size = New System.Drawing.Size(610, 109)
        Me.lblClass3.TabIndex = 12
        Me.lblClass3.Text = resources.GetString("lblClass3.Text")
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Location = New System.Drawing.Point(656, 0)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(2, 1492)
        Me.Line3.TabIndex = 50
        '
        'Line5
        '
        Me.Line5.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line5.Location = New System.Drawing.Point(16, 723)
        Me.Line5.Name = "Line5"
        Me.Line5.Size = New System.Drawing.Size(640, 2)
        Me.Line5.TabIndex = 51
        '
        'frmLanguageClassification
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 25)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(2721, 1491)
        Me.Controls.Add(Me.txtAboutClassification)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.txtLanguageText)
        Me.Controls.Add(Me.txtMinimumProportionOfAgreement)
        Me.Controls.Add(Me.txtMinimumBigramSize)
        Me.Controls.Add(Me.txtFromID)
        Me.Controls.Add(Me.txtToID)
        Me.Controls.Add(Me.txtTextRating)
        Me.Controls.Add(Me.txtMaxWordsToParse)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdConvertClassificationFileToFeedLists)
        Me.Controls.Add(Me.cmdClassifyAllIDsInTheAboveRange)
        Me.Controls.Add(Me.cmdClassifyText)
        Me.Controls.Add(Me.cmdLoadLanguageClasses)
        Me.Controls.Add(Me.cboLanguageClasses)
        Me.Controls.Add(Me.cmdClassifyFeeds)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me._Label1_2)
        Me.Controls.Add(Me._Label10_3)
        Me.Controls.Add(Me.Line7)
        Me.Controls.Add(Me.Line6)
        Me.Controls.Add(Me.Line4)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me._Label9_1)
        Me.Controls.Add(Me._Label10_2)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me._Label10_1)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me._Label10_0)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me._Label1_0)
        Me.Controls.Add(Me._Label2_0)
        Me.Controls.Add(Me._Label2_1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblClass2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me._Label9_0)
        Me.Controls.Add(Me.lblClass1)
        Me.Controls.Add(Me.lblClass3)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Line5)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmLanguageClassification"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Language Classification"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtAboutClassification As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents txtMinProportionToReport As System.Windows.Forms.TextBox
    Public WithEvents optSimilarityMeasures As System.Windows.Forms.RadioButton
    Public WithEvents optBigramCounts As System.Windows.Forms.RadioButton
    Public WithEvents chkReportResultsAsARFF As System.Windows.Forms.CheckBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdConvertClassificationFileToFeedLists As System.Windows.Forms.Button
    Public WithEvents cmdClassifyAllIDsInTheAboveRange As System.Windows.Forms.Button
    Public WithEvents cmdClassifyText As System.Windows.Forms.Button
    Public WithEvents cmdLoadLanguageClasses As System.Windows.Forms.Button
    Public WithEvents txtLanguageText As System.Windows.Forms.TextBox
    Public WithEvents cboLanguageClasses As System.Windows.Forms.ComboBox
    Public WithEvents txtMinimumProportionOfAgreement As System.Windows.Forms.TextBox
    Public WithEvents txtMinimumBigramSize As System.Windows.Forms.TextBox
    Public WithEvents txtFromID As System.Windows.Forms.TextBox
    Public WithEvents txtToID As System.Windows.Forms.TextBox
    Public WithEvents txtTextRating As System.Windows.Forms.TextBox
    Public WithEvents txtMaxWordsToParse As System.Windows.Forms.TextBox
    Public WithEvents cmdClassifyFeeds As System.Windows.Forms.Button
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label10_3 As System.Windows.Forms.Label
    Public WithEvents Line7 As System.Windows.Forms.Label
    Public WithEvents Line6 As System.Windows.Forms.Label
    Public WithEvents Line4 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label9_1 As System.Windows.Forms.Label
    Public WithEvents _Label10_2 As System.Windows.Forms.Label
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents _Label10_1 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents _Label10_0 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lblClass2 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents _Label9_0 As System.Windows.Forms.Label
    Public WithEvents lblClass1 As System.Windows.Forms.Label
    Public WithEvents lblClass3 As System.Windows.Forms.Label
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Line5 As System.Windows.Forms.Label
    Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdSaveFile As System.Windows.Forms.SaveFileDialog
#End Region 
End Class
