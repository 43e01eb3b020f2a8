Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Shared default instance of the form. Reading it never returns a disposed form: after the
    ''' form is closed and disposed, the next read builds a new one with every control back at its
    ''' designer state.
    ''' </summary>
    Public Shared Property DefInstance As frmWizard
        Get
            ' OrElse short-circuits, so IsDisposed is read only when a form already exists and is
            ' never called on Nothing.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' This flag is True only while the constructor runs from this getter.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmWizard
                ' If the constructor throws, this line is skipped and the flag keeps its True
                ' value.
                m_InitializingDefInstance = False
            End If
            ' In VB, assigning to the property's own name inside its getter sets the return value;
            ' it does not call the setter or the getter again.
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmWizard)
            ' Assigning Nothing makes the next read create a fresh form.
            m_vb6FormDefInstance = Value
        End Set
    End Property

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWizard))
        Me.tttToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraWaiting = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblStartingMessage = New System.Windows.Forms.Label
        Me.fraStartup = New System.Windows.Forms.Panel
        Me.cmdSuggestFolder = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdOK1 = New System.Windows.Forms.Button
        Me.txtSaveDataFolder = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.fraProjects = New System.Windows.Forms.GroupBox
        Me.cmdTestInstallation = New System.Windows.Forms.Button
        Me.cmdMakeTweetersProject = New System.Windows.Forms.Button
        Me.cmdImportData = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.lklblNewProjectHelp = New System.Windows.Forms.LinkLabel
        Me.cmdUtilities = New System.Windows.Forms.Button
        Me.cmdEnd = New System.Windows.Forms.Button
        Me.lstSubProjects = New System.Windows.Forms.ListBox
        Me.lstFeedLists = New System.Windows.Forms.ListBox
        Me.txtAbout = New System.Windows.Forms.TextBox
        Me.cmdDeleteSelectedProject = New System.Windows.Forms.Button
        Me.cmdOpenSelectedProject = New System.Windows.Forms.Button
        Me.txtNewProjectName = New System.Windows.Forms.TextBox
        Me.cmdStartNewProject = New System.Windows.Forms.Button
        Me.lstProjects = New System.Windows.Forms.ListBox
        Me.lblSubProjects = New System.Windows.Forms.Label
        Me.lblFeeds = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.lblToStart = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.fbdFolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.ofdOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.fraWaiting.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraStartup.SuspendLayout()
        Me.fraProjects.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraWaiting
        '
        Me.fraWaiting.BackColor = System.Drawing.SystemColors.Control
        Me.fraWaiting.Controls.Add(Me.PictureBox1)
        Me.fraWaiting.Controls.Add(Me.lblStartingMessage)
        Me.fraWaiting.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWaiting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWaiting.Location = New System.Drawing.Point(1566, 23)
        Me.fraWaiting.Name = "fraWaiting"
        Me.fraWaiting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraWaiting.Size = New System.Drawing.Size(1088, 246)
        Me.fraWaiting.TabIndex = 15
        Me.fraWaiting.TabStop = False
        Me.fraWaiting.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(48, 92)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(96, 77)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'lblStartingMessage
        '
        Me.lblStartingMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartingMessage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartingMessage.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartingMessage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartingMessage.Location = New System.Drawing.Point(160, 92)
        Me.lblStartingMessage.Name = "lblStartingMessage"
        Me.lblStartingMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartingMessage.Size = New System.Drawing.Size(880, 77)
        Me.lblStartingMessage.TabIndex = 16
        Me.lblStartingMessage.Text = "Starting"
        Me.lblStartingMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraStartup
        '
        Me.fraStartup.BackColor = System.Drawing.SystemColors.Control
        Me.fraStartup.Controls.Add(Me.cmdSuggestFolder)
        Me.fraStartup.Controls.Add(Me.cmdExit)
        Me.fraStartup.Controls.Add(Me.cmdOK1)
        Me.fraStartup.Controls.Add(Me.txtSaveDataFolder)
        Me.fraStartup.Controls.Add(Me.Label2)
        Me.fraStartup.Controls.Add(Me.Label3)
        Me.fraStartup.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStartup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraStartup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStartup.Location = New System.Drawing.Point(1566, 281)
        Me.fraStartup.Name = "fraStartup"
        Me.fraStartup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStartup.Size = New System.Drawing.Size(1154, 479)
        Me.fraStartup.TabIndex = 3
        Me.fraStartup.Visible = False
        '
        'cmdSuggestFolder
        '
        Me.cmdSuggestFolder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSuggestFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSuggestFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSuggestFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSuggestFolder.Location = New System.Drawing.Point(684, 235)
        Me.cmdSuggestFolder.Name = "cmdSuggestFolder"
        Me.cmdSuggestFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSuggestFolder.Size = New System.Drawing.Size(406, 50)
        Me.cmdSuggestFolder.TabIndex = 9
        Me.cmdSuggestFolder.Text = "Suggest different folder"
        Me.cmdSuggestFolder.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(48, 369)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(178, 64)
        Me.cmdExit.TabIndex = 8
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = False
        Me.cmdExit.Visible = False
        '
        'cmdOK1
        '
        Me.cmdOK1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK1.Location = New System.Drawing.Point(912, 354)
        Me.cmdOK1.Name = "cmdOK1"
        Me.cmdOK1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK1.Size = New System.Drawing.Size(178, 63)
        Me.cmdOK1.TabIndex = 7
        Me.cmdOK1.Text = "OK"
        Me.cmdOK1.UseVisualStyleBackColor = False
        '
        'txtSaveDataFolder
        '
        Me.txtSaveDataFolder.AcceptsReturn = True
        Me.txtSaveDataFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtSaveDataFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSaveDataFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaveDataFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSaveDataFolder.Location = New System.Drawing.Point(266, 185)
        Me.txtSaveDataFolder.MaxLength = 0
        Me.txtSaveDataFolder.Name = "txtSaveDataFolder"
        Me.txtSaveDataFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSaveDataFolder.Size = New System.Drawing.Size(822, 32)
        Me.txtSaveDataFolder.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(84, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(1006, 63)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "This seems to be your first use of this program. Please select a folder on your computer for saving your data. If the folder below is not OK, please enter a different one."
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(32, 185)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(222, 38)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Suggested folder:"
        '
        'fraProjects
        '
        Me.fraProjects.BackColor = System.Drawing.SystemColors.Control
        Me.fraProjects.Controls.Add(Me.cmdTestInstallation)
        Me.fraProjects.Controls.Add(Me.cmdMakeTweetersProject)
        Me.fraProjects.Controls.Add(Me.cmdImportData)
        Me.fraProjects.Controls.Add(Me.Button2)
        Me.fraProjects.Controls.Add(Me.lklblNewProjectHelp)
        Me.fraProjects.Controls.Add(Me.cmdUtilities)
        Me.fraProjects.Controls.Add(Me.cmdEnd)
        Me.fraProjects.Controls.Add(Me.lstSubProjects)
        Me.fraProjects.Controls.Add(Me.lstFeedLists)
        Me.fraProjects.Controls.Add(Me.txtAbout)
        Me.fraProjects.Controls.Add(Me.cmdDeleteSelectedProject)
        Me.fraProjects.Controls.Add(Me.cmdOpenSelectedProject)
        Me.fraProjects.Controls.Add(Me.txtNewProjectName)
        Me.fraProjects.Controls.Add(Me.cmdStartNewProject)
        Me.fraProjects.Controls.Add(Me.lstProjects)
        Me.fraProjects.Controls.Add(Me.lblSubProjects)
        Me.fraProjects.Controls.Add(Me.lblFeeds)
        Me.fraProjects.Controls.Add(Me.Line1)
        Me.fraProjects.Controls.Add(Me.lblToStart)
        Me.fraProjects.Controls.Add(Me.Label1)
        Me.fraProjects.Controls.Add(Me.Button1)
        Me.fraProjects.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraProjects.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraProjects.Location = New System.Drawing.Point(16, 15)
        Me.fraProjects.Name = "fraProjects"
        Me.fraProjects.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraProjects.Size = New System.Drawing.Size(1538, 1145)
        Me.fraProjects.TabIndex = 0
        Me.fraProjects.TabStop = False
        Me.fraProjects.Text = "Projects"
        Me.fraProjects.Visible = False
        '
        'cmdTestInstallation
        '
        Me.cmdTestInstallation.Location = New System.Drawing.Point(1290, 1018)
        Me.cmdTestInstallation.Name = "cmdTestInstallation"
        Me.cmdTestInstallation.Size = New System.Drawing.Size(210, 37)
        Me.cmdTestInstallation.TabIndex = 33
        Me.cmdTestInstallation.Text = "Test"
        Me.cmdTestInstallation.UseVisualStyleBackColor = True
        '
        'cmdMakeTweetersProject
        '
        Me.cmdMakeTweetersProject.Enabled = False
        Me.cmdMakeTweetersProject.Location = New System.Drawing.Point(1084, 956)
        Me.cmdMakeTweetersProject.Name = "cmdMakeTweetersProject"
        Me.cmdMakeTweetersProject.Size = New System.Drawing.Size(416, 47)
        Me.cmdMakeTweetersProject.TabIndex = 32
        Me.cmdMakeTweetersProject.Text = "Make new project of Tweeters' tweets"
        Me.cmdMakeTweetersProject.UseVisualStyleBackColor = True
        '
        'cmdImportData
        '
        Me.cmdImportData.Enabled = False
        Me.cmdImportData.Location = New System.Drawing.Point(1268, 37)
        Me.cmdImportData.Name = "cmdImportData"
        Me.cmdImportData.Size = New System.Drawing.Size(238, 78)
        Me.cmdImportData.TabIndex = 31
        Me.cmdImportData.Text = "Import Data"
        Me.cmdImportData.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1078, 83)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(116, 32)
        Me.Button2.TabIndex = 30
        Me.Button2.Text = "OAuth"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'lklblNewProjectHelp
        '
        Me.lklblNewProjectHelp.AutoSize = True
        Me.lklblNewProjectHelp.Location = New System.Drawing.Point(514, 44)
        Me.lklblNewProjectHelp.Name = "lklblNewProjectHelp"
        Me.lklblNewProjectHelp.Size = New System.Drawing.Size(171, 25)
        Me.lklblNewProjectHelp.TabIndex = 29
        Me.lklblNewProjectHelp.TabStop = True
        Me.lklblNewProjectHelp.Text = "New project help"
        '
        'cmdUtilities
        '
        Me.cmdUtilities.Location = New System.Drawing.Point(1078, 37)
        Me.cmdUtilities.Name = "cmdUtilities"
        Me.cmdUtilities.Size = New System.Drawing.Size(116, 34)
        Me.cmdUtilities.TabIndex = 23
        Me.cmdUtilities.Text = "Utilities"
        Me.cmdUtilities.Visible = False
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(1290, 1061)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(210, 64)
        Me.cmdEnd.TabIndex = 21
        Me.cmdEnd.Text = "Quit"
        Me.cmdEnd.UseVisualStyleBackColor = False
        '
        'lstSubProjects
        '
        Me.lstSubProjects.BackColor = System.Drawing.SystemColors.Window
        Me.lstSubProjects.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSubProjects.Enabled = False
        Me.lstSubProjects.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSubProjects.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSubProjects.ItemHeight = 24
        Me.lstSubProjects.Location = New System.Drawing.Point(896, 202)
        Me.lstSubProjects.Name = "lstSubProjects"
        Me.lstSubProjects.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSubProjects.Size = New System.Drawing.Size(610, 364)
        Me.lstSubProjects.TabIndex = 18
        '
        'lstFeedLists
        '
        Me.lstFeedLists.BackColor = System.Drawing.SystemColors.Window
        Me.lstFeedLists.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFeedLists.Enabled = False
        Me.lstFeedLists.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFeedLists.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFeedLists.ItemHeight = 24
        Me.lstFeedLists.Location = New System.Drawing.Point(896, 633)
        Me.lstFeedLists.Name = "lstFeedLists"
        Me.lstFeedLists.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFeedLists.Size = New System.Drawing.Size(610, 268)
        Me.lstFeedLists.TabIndex = 17
        '
        'txtAbout
        '
        Me.txtAbout.AcceptsReturn = True
        Me.txtAbout.BackColor = System.Drawing.SystemColors.Info
        Me.txtAbout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAbout.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAbout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAbout.Location = New System.Drawing.Point(32, 1015)
        Me.txtAbout.MaxLength = 0
        Me.txtAbout.Multiline = True
        Me.txtAbout.Name = "txtAbout"
        Me.txtAbout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAbout.Size = New System.Drawing.Size(1252, 110)
        Me.txtAbout.TabIndex = 14
        Me.txtAbout.Text = resources.GetString("txtAbout.Text")
        '
        'cmdDeleteSelectedProject
        '
        Me.cmdDeleteSelectedProject.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteSelectedProject.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteSelectedProject.Enabled = False
        Me.cmdDeleteSelectedProject.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteSelectedProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteSelectedProject.Location = New System.Drawing.Point(32, 956)
        Me.cmdDeleteSelectedProject.Name = "cmdDeleteSelectedProject"
        Me.cmdDeleteSelectedProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteSelectedProject.Size = New System.Drawing.Size(290, 48)
        Me.cmdDeleteSelectedProject.TabIndex = 13
        Me.cmdDeleteSelectedProject.Text = "Delete Selected Project"
        Me.cmdDeleteSelectedProject.UseVisualStyleBackColor = False
        '
        'cmdOpenSelectedProject
        '
        Me.cmdOpenSelectedProject.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenSelectedProject.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpenSelectedProject.Enabled = False
        Me.cmdOpenSelectedProject.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpenSelectedProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpenSelectedProject.Location = New System.Drawing.Point(336, 925)
        Me.cmdOpenSelectedProject.Name = "cmdOpenSelectedProject"
        Me.cmdOpenSelectedProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpenSelectedProject.Size = New System.Drawing.Size(714, 79)
        Me.cmdOpenSelectedProject.TabIndex = 12
        Me.cmdOpenSelectedProject.Text = "Open Selected Project"
        Me.cmdOpenSelectedProject.UseVisualStyleBackColor = False
        '
        'txtNewProjectName
        '
        Me.txtNewProjectName.AcceptsReturn = True
        Me.txtNewProjectName.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewProjectName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewProjectName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewProjectName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewProjectName.Location = New System.Drawing.Point(32, 90)
        Me.txtNewProjectName.MaxLength = 0
        Me.txtNewProjectName.Name = "txtNewProjectName"
        Me.txtNewProjectName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNewProjectName.Size = New System.Drawing.Size(660, 44)
        Me.txtNewProjectName.TabIndex = 11
        '
        'cmdStartNewProject
        '
        Me.cmdStartNewProject.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStartNewProject.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStartNewProject.Enabled = False
        Me.cmdStartNewProject.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStartNewProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStartNewProject.Location = New System.Drawing.Point(778, 37)
        Me.cmdStartNewProject.Name = "cmdStartNewProject"
        Me.cmdStartNewProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStartNewProject.Size = New System.Drawing.Size(238, 78)
        Me.cmdStartNewProject.TabIndex = 10
        Me.cmdStartNewProject.Text = "Start New Project"
        Me.cmdStartNewProject.UseVisualStyleBackColor = False
        '
        'lstProjects
        '
        Me.lstProjects.BackColor = System.Drawing.SystemColors.Window
        Me.lstProjects.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstProjects.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstProjects.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstProjects.ItemHeight = 24
        Me.lstProjects.Location = New System.Drawing.Point(32, 226)
        Me.lstProjects.Name = "lstProjects"
        Me.lstProjects.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstProjects.Size = New System.Drawing.Size(850, 676)
        Me.lstProjects.TabIndex = 1
        '
        'lblSubProjects
        '
        Me.lblSubProjects.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubProjects.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubProjects.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubProjects.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubProjects.Location = New System.Drawing.Point(896, 171)
        Me.lblSubProjects.Name = "lblSubProjects"
        Me.lblSubProjects.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubProjects.Size = New System.Drawing.Size(626, 33)
        Me.lblSubProjects.TabIndex = 20
        Me.lblSubProjects.Text = "Subprojects defined by lists of selected texts"
        '
        'lblFeeds
        '
        Me.lblFeeds.BackColor = System.Drawing.SystemColors.Control
        Me.lblFeeds.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFeeds.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeeds.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFeeds.Location = New System.Drawing.Point(896, 602)
        Me.lblFeeds.Name = "lblFeeds"
        Me.lblFeeds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFeeds.Size = New System.Drawing.Size(498, 33)
        Me.lblFeeds.TabIndex = 19
        Me.lblFeeds.Text = "Subprojects defined by lists of selected users"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(26, 156)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(1488, 2)
        Me.Line1.TabIndex = 22
        '
        'lblToStart
        '
        Me.lblToStart.BackColor = System.Drawing.SystemColors.Control
        Me.lblToStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblToStart.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblToStart.Location = New System.Drawing.Point(26, 38)
        Me.lblToStart.Name = "lblToStart"
        Me.lblToStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblToStart.Size = New System.Drawing.Size(722, 47)
        Me.lblToStart.TabIndex = 9
        Me.lblToStart.Text = "Enter new project name here:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(34, 171)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(848, 52)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Or select a previous project below and click Open"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(64, 910)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 46)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Button1"
        Me.Button1.Visible = False
        '
        'ofdOpenFileDialog
        '
        Me.ofdOpenFileDialog.FileName = "OpenFileDialog1"
        '
        'frmWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 25)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(2797, 1384)
        Me.Controls.Add(Me.fraStartup)
        Me.Controls.Add(Me.fraProjects)
        Me.Controls.Add(Me.fraWaiting)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWizard"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Project Selection Wizard"
        Me.fraWaiting.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraStartup.ResumeLayout(False)
        Me.fraStartup.PerformLayout()
        Me.fraProjects.ResumeLayout(False)
        Me.fraProjects.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
