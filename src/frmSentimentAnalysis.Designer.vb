<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSentimentAnalysis
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMinWordFreq = New System.Windows.Forms.TextBox()
        Me.txtMaxWordFreq = New System.Windows.Forms.TextBox()
        Me.cmdListAverageEmotionStrengthsOfWords = New System.Windows.Forms.Button()
        Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.sfdSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNumberOfSpikes = New System.Windows.Forms.TextBox()
        Me.cmdFindSentimentSpikes = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdCheckEmoChanges = New System.Windows.Forms.Button()
        Me.txtFileNamePart = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdListAverageSentimentOfAllFeeds = New System.Windows.Forms.Button()
        Me.cmdDetectSentiment = New System.Windows.Forms.Button()
        Me.cmdReloadSentimentDictionaries = New System.Windows.Forms.Button()
        Me.fbdFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.pbProgressBar = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtMinWordFreq)
        Me.GroupBox1.Controls.Add(Me.txtMaxWordFreq)
        Me.GroupBox1.Controls.Add(Me.cmdListAverageEmotionStrengthsOfWords)
        Me.GroupBox1.Location = New System.Drawing.Point(144, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(392, 64)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(168, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(8, 24)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "-"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 24)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Word frequency range:"
        '
        'txtMinWordFreq
        '
        Me.txtMinWordFreq.Location = New System.Drawing.Point(128, 24)
        Me.txtMinWordFreq.Name = "txtMinWordFreq"
        Me.txtMinWordFreq.Size = New System.Drawing.Size(40, 20)
        Me.txtMinWordFreq.TabIndex = 3
        Me.txtMinWordFreq.Text = "100"
        '
        'txtMaxWordFreq
        '
        Me.txtMaxWordFreq.Location = New System.Drawing.Point(176, 24)
        Me.txtMaxWordFreq.Name = "txtMaxWordFreq"
        Me.txtMaxWordFreq.Size = New System.Drawing.Size(64, 20)
        Me.txtMaxWordFreq.TabIndex = 2
        Me.txtMaxWordFreq.Text = "1000000"
        '
        'cmdListAverageEmotionStrengthsOfWords
        '
        Me.cmdListAverageEmotionStrengthsOfWords.Location = New System.Drawing.Point(248, 16)
        Me.cmdListAverageEmotionStrengthsOfWords.Name = "cmdListAverageEmotionStrengthsOfWords"
        Me.cmdListAverageEmotionStrengthsOfWords.Size = New System.Drawing.Size(136, 40)
        Me.cmdListAverageEmotionStrengthsOfWords.TabIndex = 1
        Me.cmdListAverageEmotionStrengthsOfWords.Text = "List Average Sentiment Strengths of Words"
        '
        'sfdSaveFile
        '
        Me.sfdSaveFile.Filter = "Text (*.txt)|*.txt"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtNumberOfSpikes)
        Me.GroupBox2.Controls.Add(Me.cmdFindSentimentSpikes)
        Me.GroupBox2.Location = New System.Drawing.Point(144, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(392, 64)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 32)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Also uses above word frequency range"
        '
        'txtNumberOfSpikes
        '
        Me.txtNumberOfSpikes.Location = New System.Drawing.Point(192, 24)
        Me.txtNumberOfSpikes.Name = "txtNumberOfSpikes"
        Me.txtNumberOfSpikes.Size = New System.Drawing.Size(48, 20)
        Me.txtNumberOfSpikes.TabIndex = 1
        Me.txtNumberOfSpikes.Text = "1000"
        '
        'cmdFindSentimentSpikes
        '
        Me.cmdFindSentimentSpikes.Location = New System.Drawing.Point(248, 16)
        Me.cmdFindSentimentSpikes.Name = "cmdFindSentimentSpikes"
        Me.cmdFindSentimentSpikes.Size = New System.Drawing.Size(136, 40)
        Me.cmdFindSentimentSpikes.TabIndex = 0
        Me.cmdFindSentimentSpikes.Text = "Find n words with biggest sentiment spike"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.cmdCheckEmoChanges)
        Me.GroupBox3.Controls.Add(Me.txtFileNamePart)
        Me.GroupBox3.Location = New System.Drawing.Point(144, 184)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(392, 152)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(312, 32)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Filenames must end in  pos.txt or neg.txt OR file must contain both pos then neg with a line separating."
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(376, 29)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Input: Time Series Graph form right-hand text box data copied to plain text files"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 40)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "File name part (common to all file names in folder)"
        '
        'cmdCheckEmoChanges
        '
        Me.cmdCheckEmoChanges.Location = New System.Drawing.Point(240, 48)
        Me.cmdCheckEmoChanges.Name = "cmdCheckEmoChanges"
        Me.cmdCheckEmoChanges.Size = New System.Drawing.Size(144, 56)
        Me.cmdCheckEmoChanges.TabIndex = 3
        Me.cmdCheckEmoChanges.Text = "Analyse matching files in folder for trends around peak values"
        '
        'txtFileNamePart
        '
        Me.txtFileNamePart.Location = New System.Drawing.Point(160, 64)
        Me.txtFileNamePart.Name = "txtFileNamePart"
        Me.txtFileNamePart.Size = New System.Drawing.Size(72, 20)
        Me.txtFileNamePart.TabIndex = 2
        Me.txtFileNamePart.Text = " emo split"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdListAverageSentimentOfAllFeeds)
        Me.GroupBox4.Location = New System.Drawing.Point(144, 366)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(392, 88)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        '
        'cmdListAverageSentimentOfAllFeeds
        '
        Me.cmdListAverageSentimentOfAllFeeds.Location = New System.Drawing.Point(86, 9)
        Me.cmdListAverageSentimentOfAllFeeds.Name = "cmdListAverageSentimentOfAllFeeds"
        Me.cmdListAverageSentimentOfAllFeeds.Size = New System.Drawing.Size(210, 52)
        Me.cmdListAverageSentimentOfAllFeeds.TabIndex = 0
        Me.cmdListAverageSentimentOfAllFeeds.Text = "List average sentiment of all feeds/bloggers/tweeters"
        Me.cmdListAverageSentimentOfAllFeeds.UseVisualStyleBackColor = True
        '
        'cmdDetectSentiment
        '
        Me.cmdDetectSentiment.Location = New System.Drawing.Point(347, 470)
        Me.cmdDetectSentiment.Name = "cmdDetectSentiment"
        Me.cmdDetectSentiment.Size = New System.Drawing.Size(191, 105)
        Me.cmdDetectSentiment.TabIndex = 6
        Me.cmdDetectSentiment.Text = "Classify sentiment of all texts in project (slow)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This is only needed if you have updated the sentiment dictionaries since the project was indexed."
        Me.cmdDetectSentiment.UseVisualStyleBackColor = True
        '
        'cmdReloadSentimentDictionaries
        '
        Me.cmdReloadSentimentDictionaries.Location = New System.Drawing.Point(134, 470)
        Me.cmdReloadSentimentDictionaries.Name = "cmdReloadSentimentDictionaries"
        Me.cmdReloadSentimentDictionaries.Size = New System.Drawing.Size(207, 105)
        Me.cmdReloadSentimentDictionaries.TabIndex = 7
        Me.cmdReloadSentimentDictionaries.Text = "Change sentiment dictionaries (slow)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only do this if you have a new SentiStrength_Data folder"
        Me.cmdReloadSentimentDictionaries.UseVisualStyleBackColor = True
        '
        'pbProgressBar
        '
        Me.pbProgressBar.Location = New System.Drawing.Point(705, 366)
        Me.pbProgressBar.Name = "pbProgressBar"
        Me.pbProgressBar.Size = New System.Drawing.Size(116, 25)
        Me.pbProgressBar.TabIndex = 67
        Me.pbProgressBar.Visible = False
        '
        'frmSentimentAnalysis
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(912, 646)
        Me.Controls.Add(Me.pbProgressBar)
        Me.Controls.Add(Me.cmdReloadSentimentDictionaries)
        Me.Controls.Add(Me.cmdDetectSentiment)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmSentimentAnalysis"
        Me.Text = "Sentiment Analysis"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdListAverageEmotionStrengthsOfWords As System.Windows.Forms.Button
    Friend WithEvents txtMaxWordFreq As System.Windows.Forms.TextBox
    Friend WithEvents txtMinWordFreq As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtNumberOfSpikes As System.Windows.Forms.TextBox
    Friend WithEvents cmdFindSentimentSpikes As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCheckEmoChanges As System.Windows.Forms.Button
    Friend WithEvents txtFileNamePart As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdListAverageSentimentOfAllFeeds As System.Windows.Forms.Button
    Friend WithEvents cmdDetectSentiment As System.Windows.Forms.Button
    Friend WithEvents cmdReloadSentimentDictionaries As System.Windows.Forms.Button
    Friend WithEvents fbdFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pbProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
