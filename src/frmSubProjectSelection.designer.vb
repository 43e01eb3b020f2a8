Partial Class frmSubProjectSelection
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cboFirstDate As System.Windows.Forms.ComboBox
	Public WithEvents cboLastDate As System.Windows.Forms.ComboBox
	Public WithEvents cmdDateRestriction As System.Windows.Forms.Button
	Public WithEvents txtInfo As System.Windows.Forms.TextBox
	Public WithEvents cmdListFeedURLs As System.Windows.Forms.Button
	Public WithEvents cmdConvertItemList As System.Windows.Forms.Button
	Public WithEvents cmdChangeSubprojectFolder As System.Windows.Forms.Button
	Public WithEvents cmdInfo As System.Windows.Forms.Button
	Public WithEvents cmdConvertFeedList As System.Windows.Forms.Button
	Public WithEvents cmdCopy As System.Windows.Forms.Button
	Public WithEvents optProcessItemLists As System.Windows.Forms.RadioButton
	Public WithEvents optProcessFeedLists As System.Windows.Forms.RadioButton
	Public WithEvents cmdIntersection As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdRename As System.Windows.Forms.Button
	Public WithEvents cmdInvert As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdLoad As System.Windows.Forms.Button
	Public WithEvents Line4 As System.Windows.Forms.Label
	Public WithEvents _Line3_0 As System.Windows.Forms.Label
	Public WithEvents Line2 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents fraAdvancedOptions As System.Windows.Forms.GroupBox
	Public WithEvents chkShowAdvancedOptions As System.Windows.Forms.CheckBox
	Public WithEvents lstFeedLists As System.Windows.Forms.ListBox
	Public WithEvents lstSubProjects As System.Windows.Forms.ListBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblSubProjects As System.Windows.Forms.Label
    Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdSaveFile As System.Windows.Forms.SaveFileDialog
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.cmdConvertItemList = New System.Windows.Forms.Button
Me.lstFeedLists = New System.Windows.Forms.ListBox
Me.cmdCancel = New System.Windows.Forms.Button
Me.fraAdvancedOptions = New System.Windows.Forms.GroupBox
Me.cboFirstDate = New System.Windows.Forms.ComboBox
Me.cboLastDate = New System.Windows.Forms.ComboBox
Me.cmdDateRestriction = New System.Windows.Forms.Button
Me.txtInfo = New System.Windows.Forms.TextBox
Me.cmdListFeedURLs = New System.Windows.Forms.Button
Me.cmdChangeSubprojectFolder = New System.Windows.Forms.Button
Me.cmdInfo = New System.Windows.Forms.Button
Me.cmdConvertFeedList = New System.Windows.Forms.Button
Me.cmdCopy = New System.Windows.Forms.Button
Me.optProcessItemLists = New System.Windows.Forms.RadioButton
Me.optProcessFeedLists = New System.Windows.Forms.RadioButton
Me.cmdIntersection = New System.Windows.Forms.Button
Me.cmdAdd = New System.Windows.Forms.Button
Me.cmdRename = New System.Windows.Forms.Button
Me.cmdInvert = New System.Windows.Forms.Button
Me.cmdDelete = New System.Windows.Forms.Button
Me.cmdLoad = New System.Windows.Forms.Button
Me.Line4 = New System.Windows.Forms.Label
Me._Line3_0 = New System.Windows.Forms.Label
Me.Line2 = New System.Windows.Forms.Label
Me.Line1 = New System.Windows.Forms.Label
Me.chkShowAdvancedOptions = New System.Windows.Forms.CheckBox
Me.lstSubProjects = New System.Windows.Forms.ListBox
Me.Label2 = New System.Windows.Forms.Label
Me.Label1 = New System.Windows.Forms.Label
Me.lblSubProjects = New System.Windows.Forms.Label
Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog
Me.sfdSaveFile = New System.Windows.Forms.SaveFileDialog
Me.fraAdvancedOptions.SuspendLayout()
Me.SuspendLayout()
Me.cmdConvertItemList.BackColor = System.Drawing.SystemColors.Control
Me.cmdConvertItemList.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdConvertItemList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdConvertItemList.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdConvertItemList.Location = New System.Drawing.Point(11, 482)
Me.cmdConvertItemList.Name = "cmdConvertItemList"
Me.cmdConvertItemList.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdConvertItemList.Size = New System.Drawing.Size(118, 50)
Me.cmdConvertItemList.TabIndex = 20
Me.cmdConvertItemList.Text = "Convert Tweet List to Tweeter List"
Me.ToolTip1.SetToolTip(Me.cmdConvertItemList, "Feed List will contain all Feeds with one or more items in the selected item list")
Me.cmdConvertItemList.UseVisualStyleBackColor = False
Me.lstFeedLists.BackColor = System.Drawing.SystemColors.Window
Me.lstFeedLists.Cursor = System.Windows.Forms.Cursors.Default
Me.lstFeedLists.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstFeedLists.ForeColor = System.Drawing.SystemColors.WindowText
Me.lstFeedLists.ItemHeight = 14
Me.lstFeedLists.Location = New System.Drawing.Point(8, 296)
Me.lstFeedLists.Name = "lstFeedLists"
Me.lstFeedLists.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lstFeedLists.Size = New System.Drawing.Size(561, 228)
Me.lstFeedLists.TabIndex = 4
Me.ToolTip1.SetToolTip(Me.lstFeedLists, "Subproject files ending in txt are lists of feed IDs, one per line, at the start " & _
"of each line [with or without a header line]")
Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCancel.Location = New System.Drawing.Point(464, 528)
Me.cmdCancel.Name = "cmdCancel"
Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCancel.Size = New System.Drawing.Size(105, 41)
Me.cmdCancel.TabIndex = 16
Me.cmdCancel.Text = "Cancel"
Me.cmdCancel.UseVisualStyleBackColor = False
Me.fraAdvancedOptions.BackColor = System.Drawing.SystemColors.Control
Me.fraAdvancedOptions.Controls.Add(Me.cboFirstDate)
Me.fraAdvancedOptions.Controls.Add(Me.cboLastDate)
Me.fraAdvancedOptions.Controls.Add(Me.cmdDateRestriction)
Me.fraAdvancedOptions.Controls.Add(Me.txtInfo)
Me.fraAdvancedOptions.Controls.Add(Me.cmdListFeedURLs)
Me.fraAdvancedOptions.Controls.Add(Me.cmdConvertItemList)
Me.fraAdvancedOptions.Controls.Add(Me.cmdChangeSubprojectFolder)
Me.fraAdvancedOptions.Controls.Add(Me.cmdInfo)
Me.fraAdvancedOptions.Controls.Add(Me.cmdConvertFeedList)
Me.fraAdvancedOptions.Controls.Add(Me.cmdCopy)
Me.fraAdvancedOptions.Controls.Add(Me.optProcessItemLists)
Me.fraAdvancedOptions.Controls.Add(Me.optProcessFeedLists)
Me.fraAdvancedOptions.Controls.Add(Me.cmdIntersection)
Me.fraAdvancedOptions.Controls.Add(Me.cmdAdd)
Me.fraAdvancedOptions.Controls.Add(Me.cmdRename)
Me.fraAdvancedOptions.Controls.Add(Me.cmdInvert)
Me.fraAdvancedOptions.Controls.Add(Me.cmdDelete)
Me.fraAdvancedOptions.Controls.Add(Me.cmdLoad)
Me.fraAdvancedOptions.Controls.Add(Me.Line4)
Me.fraAdvancedOptions.Controls.Add(Me._Line3_0)
Me.fraAdvancedOptions.Controls.Add(Me.Line2)
Me.fraAdvancedOptions.Controls.Add(Me.Line1)
Me.fraAdvancedOptions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fraAdvancedOptions.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraAdvancedOptions.Location = New System.Drawing.Point(575, 5)
Me.fraAdvancedOptions.Name = "fraAdvancedOptions"
Me.fraAdvancedOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraAdvancedOptions.Size = New System.Drawing.Size(353, 585)
Me.fraAdvancedOptions.TabIndex = 6
Me.fraAdvancedOptions.TabStop = False
Me.fraAdvancedOptions.Visible = False
Me.cboFirstDate.BackColor = System.Drawing.SystemColors.Window
Me.cboFirstDate.Cursor = System.Windows.Forms.Cursors.Default
Me.cboFirstDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cboFirstDate.ForeColor = System.Drawing.SystemColors.WindowText
Me.cboFirstDate.Location = New System.Drawing.Point(144, 16)
Me.cboFirstDate.Name = "cboFirstDate"
Me.cboFirstDate.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cboFirstDate.Size = New System.Drawing.Size(97, 22)
Me.cboFirstDate.TabIndex = 25
Me.cboFirstDate.Text = "cboFirstDate"
Me.cboLastDate.BackColor = System.Drawing.SystemColors.Window
Me.cboLastDate.Cursor = System.Windows.Forms.Cursors.Default
Me.cboLastDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cboLastDate.ForeColor = System.Drawing.SystemColors.WindowText
Me.cboLastDate.Location = New System.Drawing.Point(248, 16)
Me.cboLastDate.Name = "cboLastDate"
Me.cboLastDate.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cboLastDate.Size = New System.Drawing.Size(97, 22)
Me.cboLastDate.TabIndex = 24
Me.cboLastDate.Text = "cboLastDate"
Me.cmdDateRestriction.BackColor = System.Drawing.SystemColors.Control
Me.cmdDateRestriction.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdDateRestriction.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdDateRestriction.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdDateRestriction.Location = New System.Drawing.Point(160, 48)
Me.cmdDateRestriction.Name = "cmdDateRestriction"
Me.cmdDateRestriction.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdDateRestriction.Size = New System.Drawing.Size(177, 40)
Me.cmdDateRestriction.TabIndex = 23
Me.cmdDateRestriction.Text = "Make New Subproject From Tweets Matching Dates"
Me.cmdDateRestriction.UseVisualStyleBackColor = False
Me.txtInfo.AcceptsReturn = True
Me.txtInfo.BackColor = System.Drawing.SystemColors.Window
Me.txtInfo.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtInfo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtInfo.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtInfo.Location = New System.Drawing.Point(145, 94)
Me.txtInfo.MaxLength = 0
Me.txtInfo.Multiline = True
Me.txtInfo.Name = "txtInfo"
Me.txtInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtInfo.Size = New System.Drawing.Size(201, 425)
Me.txtInfo.TabIndex = 22
Me.txtInfo.Text = "[info here]"
Me.txtInfo.Visible = False
Me.cmdListFeedURLs.BackColor = System.Drawing.SystemColors.Control
Me.cmdListFeedURLs.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdListFeedURLs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdListFeedURLs.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdListFeedURLs.Location = New System.Drawing.Point(10, 380)
Me.cmdListFeedURLs.Name = "cmdListFeedURLs"
Me.cmdListFeedURLs.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdListFeedURLs.Size = New System.Drawing.Size(118, 44)
Me.cmdListFeedURLs.TabIndex = 21
Me.cmdListFeedURLs.Text = "Save all Tweeter URLs To File"
Me.cmdListFeedURLs.UseVisualStyleBackColor = False
Me.cmdChangeSubprojectFolder.BackColor = System.Drawing.SystemColors.Control
Me.cmdChangeSubprojectFolder.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdChangeSubprojectFolder.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdChangeSubprojectFolder.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdChangeSubprojectFolder.Location = New System.Drawing.Point(11, 64)
Me.cmdChangeSubprojectFolder.Name = "cmdChangeSubprojectFolder"
Me.cmdChangeSubprojectFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdChangeSubprojectFolder.Size = New System.Drawing.Size(118, 41)
Me.cmdChangeSubprojectFolder.TabIndex = 19
Me.cmdChangeSubprojectFolder.Text = "Change Subproject Folder"
Me.cmdChangeSubprojectFolder.UseVisualStyleBackColor = False
Me.cmdInfo.BackColor = System.Drawing.SystemColors.Control
Me.cmdInfo.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdInfo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdInfo.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdInfo.Location = New System.Drawing.Point(184, 529)
Me.cmdInfo.Name = "cmdInfo"
Me.cmdInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdInfo.Size = New System.Drawing.Size(118, 25)
Me.cmdInfo.TabIndex = 18
Me.cmdInfo.Text = "Subproject Info"
Me.cmdInfo.UseVisualStyleBackColor = False
Me.cmdConvertFeedList.BackColor = System.Drawing.SystemColors.Control
Me.cmdConvertFeedList.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdConvertFeedList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdConvertFeedList.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdConvertFeedList.Location = New System.Drawing.Point(11, 430)
Me.cmdConvertFeedList.Name = "cmdConvertFeedList"
Me.cmdConvertFeedList.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdConvertFeedList.Size = New System.Drawing.Size(118, 46)
Me.cmdConvertFeedList.TabIndex = 17
Me.cmdConvertFeedList.Text = "Convert Tweeter List to Tweet List"
Me.cmdConvertFeedList.UseVisualStyleBackColor = False
Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCopy.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCopy.Location = New System.Drawing.Point(11, 187)
Me.cmdCopy.Name = "cmdCopy"
Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCopy.Size = New System.Drawing.Size(118, 25)
Me.cmdCopy.TabIndex = 15
Me.cmdCopy.Text = "Copy Subproject"
Me.cmdCopy.UseVisualStyleBackColor = False
Me.optProcessItemLists.BackColor = System.Drawing.SystemColors.Control
Me.optProcessItemLists.Checked = True
Me.optProcessItemLists.Cursor = System.Windows.Forms.Cursors.Default
Me.optProcessItemLists.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.optProcessItemLists.ForeColor = System.Drawing.SystemColors.ControlText
Me.optProcessItemLists.Location = New System.Drawing.Point(15, 538)
Me.optProcessItemLists.Name = "optProcessItemLists"
Me.optProcessItemLists.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.optProcessItemLists.Size = New System.Drawing.Size(138, 16)
Me.optProcessItemLists.TabIndex = 14
Me.optProcessItemLists.TabStop = True
Me.optProcessItemLists.Text = "Process Tweet Lists"
Me.optProcessItemLists.UseVisualStyleBackColor = False
Me.optProcessFeedLists.BackColor = System.Drawing.SystemColors.Control
Me.optProcessFeedLists.Cursor = System.Windows.Forms.Cursors.Default
Me.optProcessFeedLists.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.optProcessFeedLists.ForeColor = System.Drawing.SystemColors.ControlText
Me.optProcessFeedLists.Location = New System.Drawing.Point(15, 558)
Me.optProcessFeedLists.Name = "optProcessFeedLists"
Me.optProcessFeedLists.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.optProcessFeedLists.Size = New System.Drawing.Size(121, 17)
Me.optProcessFeedLists.TabIndex = 13
Me.optProcessFeedLists.TabStop = True
Me.optProcessFeedLists.Text = "Process Tweeter Lists"
Me.optProcessFeedLists.UseVisualStyleBackColor = False
Me.cmdIntersection.BackColor = System.Drawing.SystemColors.Control
Me.cmdIntersection.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdIntersection.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdIntersection.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdIntersection.Location = New System.Drawing.Point(11, 333)
Me.cmdIntersection.Name = "cmdIntersection"
Me.cmdIntersection.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdIntersection.Size = New System.Drawing.Size(119, 40)
Me.cmdIntersection.TabIndex = 12
Me.cmdIntersection.Text = "Intersect 2 Subprojects"
Me.cmdIntersection.UseVisualStyleBackColor = False
Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.Location = New System.Drawing.Point(11, 296)
Me.cmdAdd.Name = "cmdAdd"
Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdAdd.Size = New System.Drawing.Size(118, 31)
Me.cmdAdd.TabIndex = 11
Me.cmdAdd.Text = "Merge 2 Subprojects"
Me.cmdAdd.UseVisualStyleBackColor = False
Me.cmdRename.BackColor = System.Drawing.SystemColors.Control
Me.cmdRename.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdRename.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdRename.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRename.Location = New System.Drawing.Point(11, 152)
Me.cmdRename.Name = "cmdRename"
Me.cmdRename.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdRename.Size = New System.Drawing.Size(118, 29)
Me.cmdRename.TabIndex = 10
Me.cmdRename.Text = "Rename Subproject"
Me.cmdRename.UseVisualStyleBackColor = False
Me.cmdInvert.BackColor = System.Drawing.SystemColors.Control
Me.cmdInvert.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdInvert.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdInvert.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdInvert.Location = New System.Drawing.Point(11, 218)
Me.cmdInvert.Name = "cmdInvert"
Me.cmdInvert.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdInvert.Size = New System.Drawing.Size(118, 72)
Me.cmdInvert.TabIndex = 9
Me.cmdInvert.Text = "Invert: Create new subproject with everything not in selected subproject"
Me.cmdInvert.UseVisualStyleBackColor = False
Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdDelete.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdDelete.Location = New System.Drawing.Point(11, 120)
Me.cmdDelete.Name = "cmdDelete"
Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdDelete.Size = New System.Drawing.Size(118, 25)
Me.cmdDelete.TabIndex = 8
Me.cmdDelete.Text = "Delete Subproject"
Me.cmdDelete.UseVisualStyleBackColor = False
Me.cmdLoad.BackColor = System.Drawing.SystemColors.Control
Me.cmdLoad.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdLoad.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdLoad.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdLoad.Location = New System.Drawing.Point(11, 16)
Me.cmdLoad.Name = "cmdLoad"
Me.cmdLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdLoad.Size = New System.Drawing.Size(119, 33)
Me.cmdLoad.TabIndex = 7
Me.cmdLoad.Text = "Load Subproject"
Me.cmdLoad.UseVisualStyleBackColor = False
Me.Line4.BackColor = System.Drawing.SystemColors.WindowText
Me.Line4.Location = New System.Drawing.Point(240, 24)
Me.Line4.Name = "Line4"
Me.Line4.Size = New System.Drawing.Size(8, 1)
Me.Line4.TabIndex = 26
Me._Line3_0.BackColor = System.Drawing.SystemColors.WindowText
Me._Line3_0.Location = New System.Drawing.Point(8, 376)
Me._Line3_0.Name = "_Line3_0"
Me._Line3_0.Size = New System.Drawing.Size(128, 1)
Me._Line3_0.TabIndex = 27
Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
Me.Line2.Location = New System.Drawing.Point(24, 56)
Me.Line2.Name = "Line2"
Me.Line2.Size = New System.Drawing.Size(104, 1)
Me.Line2.TabIndex = 28
Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
Me.Line1.Location = New System.Drawing.Point(24, 112)
Me.Line1.Name = "Line1"
Me.Line1.Size = New System.Drawing.Size(104, 1)
Me.Line1.TabIndex = 29
Me.chkShowAdvancedOptions.BackColor = System.Drawing.SystemColors.Control
Me.chkShowAdvancedOptions.Cursor = System.Windows.Forms.Cursors.Default
Me.chkShowAdvancedOptions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.chkShowAdvancedOptions.ForeColor = System.Drawing.SystemColors.ControlText
Me.chkShowAdvancedOptions.Location = New System.Drawing.Point(407, 5)
Me.chkShowAdvancedOptions.Name = "chkShowAdvancedOptions"
Me.chkShowAdvancedOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkShowAdvancedOptions.Size = New System.Drawing.Size(162, 21)
Me.chkShowAdvancedOptions.TabIndex = 5
Me.chkShowAdvancedOptions.Text = "Show Advanced Options"
Me.chkShowAdvancedOptions.UseVisualStyleBackColor = False
Me.lstSubProjects.BackColor = System.Drawing.SystemColors.Window
Me.lstSubProjects.Cursor = System.Windows.Forms.Cursors.Default
Me.lstSubProjects.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstSubProjects.ForeColor = System.Drawing.SystemColors.WindowText
Me.lstSubProjects.ItemHeight = 14
Me.lstSubProjects.Location = New System.Drawing.Point(8, 32)
Me.lstSubProjects.Name = "lstSubProjects"
Me.lstSubProjects.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lstSubProjects.Size = New System.Drawing.Size(561, 228)
Me.lstSubProjects.TabIndex = 0
Me.Label2.BackColor = System.Drawing.SystemColors.Control
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label2.Location = New System.Drawing.Point(8, 272)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(307, 21)
Me.Label2.TabIndex = 3
Me.Label2.Text = "Subprojects defined by lists of selected Tweeters"
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label1.Location = New System.Drawing.Point(8, 536)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(441, 33)
Me.Label1.TabIndex = 2
Me.Label1.Text = "Selecting a subproject means that only the tweets (items) in the subproject will " & _
"be used by Mozdeh in its main analyses. Subprojects are created by some of the M" & _
"ozdeh options."
Me.lblSubProjects.BackColor = System.Drawing.SystemColors.Control
Me.lblSubProjects.Cursor = System.Windows.Forms.Cursors.Default
Me.lblSubProjects.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblSubProjects.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblSubProjects.Location = New System.Drawing.Point(8, 8)
Me.lblSubProjects.Name = "lblSubProjects"
Me.lblSubProjects.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblSubProjects.Size = New System.Drawing.Size(288, 21)
Me.lblSubProjects.TabIndex = 1
Me.lblSubProjects.Text = "Subprojects defined by lists of selected tweets/items"
Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
Me.AutoScroll = True
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(934, 592)
Me.Controls.Add(Me.cmdCancel)
Me.Controls.Add(Me.fraAdvancedOptions)
Me.Controls.Add(Me.chkShowAdvancedOptions)
Me.Controls.Add(Me.lstFeedLists)
Me.Controls.Add(Me.lstSubProjects)
Me.Controls.Add(Me.Label2)
Me.Controls.Add(Me.Label1)
Me.Controls.Add(Me.lblSubProjects)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Location = New System.Drawing.Point(4, 23)
Me.Name = "frmSubProjectSelection"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Text = "Click on a name to use the subproject / Use advanced option"
Me.fraAdvancedOptions.ResumeLayout(False)
Me.fraAdvancedOptions.PerformLayout()
Me.ResumeLayout(False)
End Sub
#End Region 
End Class
