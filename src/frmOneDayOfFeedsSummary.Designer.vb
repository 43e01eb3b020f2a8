Partial Class frmOneDayOfFeedsSummary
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
		'This form is an MDI child: load and show its parent.
		Me.MdiParent = mdiMain.DefInstance
		mdiMain.DefInstance.Show()
		MyBase.Show()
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
	Public WithEvents txtSavedFeedSummary As System.Windows.Forms.TextBox
	Public WithEvents txtSavedFeed As System.Windows.Forms.TextBox
	Public WithEvents cboDateList As System.Windows.Forms.ComboBox
	Public WithEvents lstFeedItems As System.Windows.Forms.ListBox
	Public WithEvents txtFeedItem As System.Windows.Forms.TextBox
	Public WithEvents txtItemHTML As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOneDayOfFeedsSummary))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ToolTip1.Active = True
        Me.txtSavedFeedSummary = New System.Windows.Forms.TextBox()
        Me.txtSavedFeed = New System.Windows.Forms.TextBox()
        Me.cboDateList = New System.Windows.Forms.ComboBox()
        Me.lstFeedItems = New System.Windows.Forms.ListBox()
        Me.txtFeedItem = New System.Windows.Forms.TextBox()
        Me.txtItemHTML = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text = "One Day of Feeds Summary"
        Me.ClientSize = New System.Drawing.Size(783, 633)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.Name = "frmOneDayOfFeedsSummary"
        Me.txtSavedFeedSummary.AutoSize = False
        Me.txtSavedFeedSummary.Size = New System.Drawing.Size(737, 41)
        Me.txtSavedFeedSummary.Location = New System.Drawing.Point(8, 536)
        Me.txtSavedFeedSummary.Multiline = True
        Me.txtSavedFeedSummary.TabIndex = 6
        Me.txtSavedFeedSummary.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSavedFeedSummary.AcceptsReturn = True
        Me.txtSavedFeedSummary.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSavedFeedSummary.BackColor = System.Drawing.SystemColors.Window
        Me.txtSavedFeedSummary.CausesValidation = True
        Me.txtSavedFeedSummary.Enabled = True
        Me.txtSavedFeedSummary.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSavedFeedSummary.HideSelection = True
        Me.txtSavedFeedSummary.ReadOnly = False
        Me.txtSavedFeedSummary.MaxLength = 0
        Me.txtSavedFeedSummary.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSavedFeedSummary.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSavedFeedSummary.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSavedFeedSummary.TabStop = True
        Me.txtSavedFeedSummary.Visible = True
        Me.txtSavedFeedSummary.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSavedFeedSummary.Name = "txtSavedFeedSummary"
        Me.txtSavedFeed.AutoSize = False
        Me.txtSavedFeed.Size = New System.Drawing.Size(737, 49)
        Me.txtSavedFeed.Location = New System.Drawing.Point(8, 480)
        Me.txtSavedFeed.Multiline = True
        Me.txtSavedFeed.TabIndex = 5
        Me.txtSavedFeed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSavedFeed.AcceptsReturn = True
        Me.txtSavedFeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSavedFeed.BackColor = System.Drawing.SystemColors.Window
        Me.txtSavedFeed.CausesValidation = True
        Me.txtSavedFeed.Enabled = True
        Me.txtSavedFeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSavedFeed.HideSelection = True
        Me.txtSavedFeed.ReadOnly = False
        Me.txtSavedFeed.MaxLength = 0
        Me.txtSavedFeed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSavedFeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSavedFeed.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSavedFeed.TabStop = True
        Me.txtSavedFeed.Visible = True
        Me.txtSavedFeed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSavedFeed.Name = "txtSavedFeed"
        Me.cboDateList.Size = New System.Drawing.Size(313, 21)
        Me.cboDateList.Location = New System.Drawing.Point(344, 0)
        Me.cboDateList.TabIndex = 3
        Me.cboDateList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDateList.BackColor = System.Drawing.SystemColors.Window
        Me.cboDateList.CausesValidation = True
        Me.cboDateList.Enabled = True
        Me.cboDateList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDateList.IntegralHeight = True
        Me.cboDateList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboDateList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboDateList.Sorted = False
        Me.cboDateList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboDateList.TabStop = True
        Me.cboDateList.Visible = True
        Me.cboDateList.Name = "cboDateList"
        Me.lstFeedItems.Size = New System.Drawing.Size(737, 215)
        Me.lstFeedItems.Location = New System.Drawing.Point(8, 32)
        Me.lstFeedItems.TabIndex = 2
        Me.lstFeedItems.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFeedItems.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstFeedItems.BackColor = System.Drawing.SystemColors.Window
        Me.lstFeedItems.CausesValidation = True
        Me.lstFeedItems.Enabled = True
        Me.lstFeedItems.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFeedItems.IntegralHeight = True
        Me.lstFeedItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFeedItems.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.lstFeedItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFeedItems.Sorted = False
        Me.lstFeedItems.TabStop = True
        Me.lstFeedItems.Visible = True
        Me.lstFeedItems.MultiColumn = False
        Me.lstFeedItems.Name = "lstFeedItems"
        Me.txtFeedItem.AutoSize = False
        Me.txtFeedItem.Size = New System.Drawing.Size(737, 145)
        Me.txtFeedItem.Location = New System.Drawing.Point(8, 248)
        Me.txtFeedItem.Multiline = True
        Me.txtFeedItem.TabIndex = 1
        Me.txtFeedItem.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFeedItem.AcceptsReturn = True
        Me.txtFeedItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtFeedItem.BackColor = System.Drawing.SystemColors.Window
        Me.txtFeedItem.CausesValidation = True
        Me.txtFeedItem.Enabled = True
        Me.txtFeedItem.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFeedItem.HideSelection = True
        Me.txtFeedItem.ReadOnly = False
        Me.txtFeedItem.MaxLength = 0
        Me.txtFeedItem.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFeedItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFeedItem.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtFeedItem.TabStop = True
        Me.txtFeedItem.Visible = True
        Me.txtFeedItem.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtFeedItem.Name = "txtFeedItem"
        Me.txtItemHTML.AutoSize = False
        Me.txtItemHTML.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtItemHTML.Size = New System.Drawing.Size(737, 73)
        Me.txtItemHTML.Location = New System.Drawing.Point(8, 400)
        Me.txtItemHTML.Multiline = True
        Me.txtItemHTML.TabIndex = 0
        Me.txtItemHTML.AcceptsReturn = True
        Me.txtItemHTML.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtItemHTML.BackColor = System.Drawing.SystemColors.Window
        Me.txtItemHTML.CausesValidation = True
        Me.txtItemHTML.Enabled = True
        Me.txtItemHTML.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtItemHTML.HideSelection = True
        Me.txtItemHTML.ReadOnly = False
        Me.txtItemHTML.MaxLength = 0
        Me.txtItemHTML.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtItemHTML.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtItemHTML.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtItemHTML.TabStop = True
        Me.txtItemHTML.Visible = True
        Me.txtItemHTML.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtItemHTML.Name = "txtItemHTML"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label1.Text = "Select date of feeds to analyse"
        Me.Label1.Size = New System.Drawing.Size(177, 17)
        Me.Label1.Location = New System.Drawing.Point(160, 8)
        Me.Label1.TabIndex = 4
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        Me.Controls.Add(txtSavedFeedSummary)
        Me.Controls.Add(txtSavedFeed)
        Me.Controls.Add(cboDateList)
        Me.Controls.Add(lstFeedItems)
        Me.Controls.Add(txtFeedItem)
        Me.Controls.Add(txtItemHTML)
        Me.Controls.Add(Label1)
    End Sub
#End Region 
End Class
