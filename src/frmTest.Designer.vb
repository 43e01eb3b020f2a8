Partial Class frmTest
#Region "Windows Form Designer generated code "
	Public Sub New()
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
        Me.MdiParent = mdiMain.DefInstance
        mdiMain.DefInstance.Show()
        Me.Show()
		'This form is an MDI child.
		'This code simulates the VB6 
		' functionality of automatically
		' loading and showing an MDI
		' child's parent.
	End Sub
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents txtCount As System.Windows.Forms.TextBox
    Public WithEvents chkShowAllResults As System.Windows.Forms.CheckBox
    Public WithEvents txtMin As System.Windows.Forms.TextBox
    Public WithEvents txtMax As System.Windows.Forms.TextBox
    Public WithEvents cmdTestIndex As System.Windows.Forms.Button
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Command1 = New System.Windows.Forms.Button()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.chkShowAllResults = New System.Windows.Forms.CheckBox()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.cmdTestIndex = New System.Windows.Forms.Button()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdShowBinaryFileContents = New System.Windows.Forms.Button()
        Me.txtBinFileName = New System.Windows.Forms.TextBox()
        Me.cmdParseDownloadedRSSFeeds = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(792, 8)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(104, 33)
        Me.Command1.TabIndex = 11
        Me.Command1.Text = "array merge test"
        '
        'txtCount
        '
        Me.txtCount.AcceptsReturn = True
        Me.txtCount.AutoSize = False
        Me.txtCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCount.Location = New System.Drawing.Point(840, 72)
        Me.txtCount.MaxLength = 0
        Me.txtCount.Name = "txtCount"
        Me.txtCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCount.Size = New System.Drawing.Size(41, 25)
        Me.txtCount.TabIndex = 9
        Me.txtCount.Text = "800"
        '
        'chkShowAllResults
        '
        Me.chkShowAllResults.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowAllResults.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowAllResults.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowAllResults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowAllResults.Location = New System.Drawing.Point(32, 616)
        Me.chkShowAllResults.Name = "chkShowAllResults"
        Me.chkShowAllResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowAllResults.Size = New System.Drawing.Size(97, 25)
        Me.chkShowAllResults.TabIndex = 8
        Me.chkShowAllResults.Text = "Show Results"
        '
        'txtMin
        '
        Me.txtMin.AcceptsReturn = True
        Me.txtMin.AutoSize = False
        Me.txtMin.BackColor = System.Drawing.SystemColors.Window
        Me.txtMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMin.Location = New System.Drawing.Point(144, 624)
        Me.txtMin.MaxLength = 0
        Me.txtMin.Name = "txtMin"
        Me.txtMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMin.Size = New System.Drawing.Size(97, 25)
        Me.txtMin.TabIndex = 7
        Me.txtMin.Text = "1108"
        '
        'txtMax
        '
        Me.txtMax.AcceptsReturn = True
        Me.txtMax.AutoSize = False
        Me.txtMax.BackColor = System.Drawing.SystemColors.Window
        Me.txtMax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMax.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMax.Location = New System.Drawing.Point(304, 624)
        Me.txtMax.MaxLength = 0
        Me.txtMax.Name = "txtMax"
        Me.txtMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMax.Size = New System.Drawing.Size(81, 19)
        Me.txtMax.TabIndex = 6
        Me.txtMax.Text = "1111"
        '
        'cmdTestIndex
        '
        Me.cmdTestIndex.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTestIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTestIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTestIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTestIndex.Location = New System.Drawing.Point(400, 616)
        Me.cmdTestIndex.Name = "cmdTestIndex"
        Me.cmdTestIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTestIndex.Size = New System.Drawing.Size(225, 33)
        Me.cmdTestIndex.TabIndex = 5
        Me.cmdTestIndex.Text = "Test ""complete reverse index\index.rev..."" between these numbers"
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.AutoSize = False
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(16, 424)
        Me.Text1.MaxLength = 0
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(705, 176)
        Me.Text1.TabIndex = 3
        Me.Text1.Text = ""
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(808, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(80, 17)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Max to show"
        '
        'cmdShowBinaryFileContents
        '
        Me.cmdShowBinaryFileContents.Location = New System.Drawing.Point(8, 24)
        Me.cmdShowBinaryFileContents.Name = "cmdShowBinaryFileContents"
        Me.cmdShowBinaryFileContents.Size = New System.Drawing.Size(272, 56)
        Me.cmdShowBinaryFileContents.TabIndex = 12
        Me.cmdShowBinaryFileContents.Text = "Show Binary File Contents"
        '
        'txtBinFileName
        '
        Me.txtBinFileName.Location = New System.Drawing.Point(8, 8)
        Me.txtBinFileName.Name = "txtBinFileName"
        Me.txtBinFileName.Size = New System.Drawing.Size(248, 20)
        Me.txtBinFileName.TabIndex = 13
        Me.txtBinFileName.Text = "c:\test.bin"
        '
        'cmdParseDownloadedRSSFeeds
        '
        Me.cmdParseDownloadedRSSFeeds.Location = New System.Drawing.Point(504, 192)
        Me.cmdParseDownloadedRSSFeeds.Name = "cmdParseDownloadedRSSFeeds"
        Me.cmdParseDownloadedRSSFeeds.Size = New System.Drawing.Size(128, 48)
        Me.cmdParseDownloadedRSSFeeds.TabIndex = 14
        Me.cmdParseDownloadedRSSFeeds.Text = "test parsing downloaded rss feeds"
        '
        'frmTest
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(912, 655)
        Me.Controls.Add(Me.cmdParseDownloadedRSSFeeds)
        Me.Controls.Add(Me.txtBinFileName)
        Me.Controls.Add(Me.cmdShowBinaryFileContents)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.chkShowAllResults)
        Me.Controls.Add(Me.cmdTestIndex)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmTest"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "View the contents of binary files"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdShowBinaryFileContents As System.Windows.Forms.Button
    Friend WithEvents txtBinFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdParseDownloadedRSSFeeds As System.Windows.Forms.Button
#End Region
End Class
