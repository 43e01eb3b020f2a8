<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataImportWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataImportWizard))
        Me.cmdConvertTripAdvisorReviewsToMozdeh = New System.Windows.Forms.Button()
        Me.cmdConvertWebPagesToMozdeh = New System.Windows.Forms.Button()
        Me.sfdSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.fbdFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl = New System.Windows.Forms.Button()
        Me.lblWorking = New System.Windows.Forms.Label()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.pbProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'cmdConvertTripAdvisorReviewsToMozdeh
        '
        Me.cmdConvertTripAdvisorReviewsToMozdeh.Location = New System.Drawing.Point(22, 27)
        Me.cmdConvertTripAdvisorReviewsToMozdeh.Name = "cmdConvertTripAdvisorReviewsToMozdeh"
        Me.cmdConvertTripAdvisorReviewsToMozdeh.Size = New System.Drawing.Size(145, 63)
        Me.cmdConvertTripAdvisorReviewsToMozdeh.TabIndex = 2
        Me.cmdConvertTripAdvisorReviewsToMozdeh.Text = "Import TripAdvisor Reviews from plain text files copied from website"
        Me.cmdConvertTripAdvisorReviewsToMozdeh.UseVisualStyleBackColor = True
        '
        'cmdConvertWebPagesToMozdeh
        '
        Me.cmdConvertWebPagesToMozdeh.Location = New System.Drawing.Point(22, 200)
        Me.cmdConvertWebPagesToMozdeh.Name = "cmdConvertWebPagesToMozdeh"
        Me.cmdConvertWebPagesToMozdeh.Size = New System.Drawing.Size(145, 52)
        Me.cmdConvertWebPagesToMozdeh.TabIndex = 3
        Me.cmdConvertWebPagesToMozdeh.Text = "Import Web Pages - some formats"
        Me.cmdConvertWebPagesToMozdeh.UseVisualStyleBackColor = True
        '
        'cmdImportTripAdvisorReviewsFromSocSciBotCrawl
        '
        Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl.Location = New System.Drawing.Point(22, 113)
        Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl.Name = "cmdImportTripAdvisorReviewsFromSocSciBotCrawl"
        Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl.Size = New System.Drawing.Size(145, 63)
        Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl.TabIndex = 4
        Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl.Text = "Import TripAdvisor Reviews from SocSciBot crawl"
        Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl.UseVisualStyleBackColor = True
        '
        'lblWorking
        '
        Me.lblWorking.AutoSize = True
        Me.lblWorking.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWorking.Location = New System.Drawing.Point(15, 402)
        Me.lblWorking.Name = "lblWorking"
        Me.lblWorking.Size = New System.Drawing.Size(651, 42)
        Me.lblWorking.TabIndex = 5
        Me.lblWorking.Text = "Please wait - this may take a long time"
        Me.lblWorking.Visible = False
        '
        'cmdEnd
        '
        Me.cmdEnd.Location = New System.Drawing.Point(833, 182)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.Size = New System.Drawing.Size(95, 57)
        Me.cmdEnd.TabIndex = 6
        Me.cmdEnd.Text = "Exit"
        Me.cmdEnd.UseVisualStyleBackColor = True
        '
        'pbProgressBar
        '
        Me.pbProgressBar.Location = New System.Drawing.Point(12, 466)
        Me.pbProgressBar.Name = "pbProgressBar"
        Me.pbProgressBar.Size = New System.Drawing.Size(973, 28)
        Me.pbProgressBar.TabIndex = 7
        Me.pbProgressBar.Visible = False
        '
        'frmDataImportWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(997, 506)
        Me.Controls.Add(Me.pbProgressBar)
        Me.Controls.Add(Me.cmdEnd)
        Me.Controls.Add(Me.lblWorking)
        Me.Controls.Add(Me.cmdImportTripAdvisorReviewsFromSocSciBotCrawl)
        Me.Controls.Add(Me.cmdConvertWebPagesToMozdeh)
        Me.Controls.Add(Me.cmdConvertTripAdvisorReviewsToMozdeh)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDataImportWizard"
        Me.Text = "Data Import Options (not tab delimited)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdConvertTripAdvisorReviewsToMozdeh As System.Windows.Forms.Button
    Friend WithEvents cmdConvertWebPagesToMozdeh As System.Windows.Forms.Button
    Friend WithEvents sfdSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents fbdFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cmdImportTripAdvisorReviewsFromSocSciBotCrawl As System.Windows.Forms.Button
    Friend WithEvents lblWorking As System.Windows.Forms.Label
    Friend WithEvents cmdEnd As System.Windows.Forms.Button
    Friend WithEvents pbProgressBar As System.Windows.Forms.ProgressBar
End Class
