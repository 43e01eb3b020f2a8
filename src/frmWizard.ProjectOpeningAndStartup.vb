' Runs the startup wizard: it finds where project data is kept, then opens, creates or deletes a
' project. On load, LoadIniFileAndProjectFrame reads the settings file to set sgRSSDataFolder, or
' shows the first-run frame that writes that file. Opening a project sets sgActiveProject (a
' folder name ending in a backslash) and the shared folder paths built from it, then loads data in
' a fixed order, indexing the project first if it has no vocabulary.txt. A new project gets its
' folder tree, a data collection dialog and a language choice, then takes the same opening path.
' Deleting removes the project's folders and rebuilds the list.
Partial Friend Class frmWizard
	Inherits System.Windows.Forms.Form
	
	'Variables used to count through files in directory
	
    'UPGRADE_WARNING: Event cmdDeleteSelectedProject.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdDeleteSelectedProject_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteSelectedProject.Click
		If MsgBox("Are you sure you want to delete the whole project <" & lstProjects.Items(lstProjects.SelectedIndex).ToString & ">?" & vbCrLf & vbCrLf & "All the data in this project will be permanently lost!", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
			Exit Sub
		End If
		
		If MsgBox("Are you REALLY sure you want to delete the whole project <" & lstProjects.Items(lstProjects.SelectedIndex).ToString & ">?" & vbCrLf & vbCrLf & "All the data in this project will be permanently lost!", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
			Exit Sub
		End If
		
		' The third confirmation is asked only when the project has no about.txt.
		If Not IO.File.Exists(sgRSSDataFolder & lstProjects.Items(lstProjects.SelectedIndex).ToString & "\about.txt") Then
			If MsgBox("Are you REALLY REALLY sure you want to delete the whole project <" & lstProjects.Items(lstProjects.SelectedIndex).ToString & ">?" & vbCrLf & vbCrLf & "All the data in this project will be permanently lost! FOREVER! WITH NO WAY BACK! NONE!", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
				Exit Sub
			End If
		End If
		
		
		Me.Cursor = Cursors.WaitCursor
		
		' Set before the calls below, because every folder path in the list is built from it; the
		' trailing backslash lets subfolder names be appended directly.
		sgActiveProject = lstProjects.Items(lstProjects.SelectedIndex).ToString & "\"
		DeleteVocabularyAndAllIndex()
		
		Dim sFolders(11) As String
		sFolders(0) = sgRSSDataFolder & sgActiveProject & "complete index"
		sFolders(1) = sgRSSDataFolder & sgActiveProject & "daily index"
		sFolders(2) = sgRSSDataFolder & sgActiveProject & "latest feed"
		sFolders(3) = sgRSSDataFolder & sgActiveProject & "raw data"
		sFolders(4) = sgRSSDataFolder & sgActiveProject & "reports"
		sFolders(5) = sgRSSDataFolder & sgActiveProject & "time series"
		sFolders(6) = sgRSSDataFolder & sgActiveProject & "time series date sorted"
		sFolders(7) = sgRSSDataFolder & sgActiveProject & "time series plain text"
		sFolders(8) = sgRSSDataFolder & sgActiveProject & "latest feed"
		sFolders(9) = sgRSSDataFolder & sgActiveProject & "subprojects\feedlists"
		sFolders(10) = sgRSSDataFolder & sgActiveProject & "subprojects"
		' Index 11 is the project folder itself, with the trailing backslash removed. It is tried
		' last, so each named subfolder is tried and any failure is reported by name first.
		sFolders(11) = sgRSSDataFolder & sgActiveProject.Substring(0, sgActiveProject.Length - 1)
		Dim iFolder As Integer
		For iFolder = 0 To 11
			' A failure on one folder is shown and the loop carries on with the next, so one
			' locked folder does not stop the rest.
			Try
				If IO.Directory.Exists(sFolders(iFolder)) Then
					
					My.Computer.FileSystem.DeleteDirectory(sFolders(iFolder), FileIO.DeleteDirectoryOption.DeleteAllContents)
				End If
			Catch exError As Exception
				MsgBox("Can't delete " & sFolders(iFolder) & vbCrLf & exError.Message)
			End Try
		Next iFolder
		
		' Re-reads the settings file and rebuilds the project frame, so the list no longer offers
		' the deleted project.
		LoadIniFileAndProjectFrame(sgProgramLocation & Ini_FileName)
		'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Me.Cursor = Cursors.Default
		' Success is judged by whether the project folder still exists, not by whether any delete
		' raised an error.
		If IO.Directory.Exists(sgRSSDataFolder & sgActiveProject.Substring(0, sgActiveProject.Length - 1)) Then
			MsgBox("Could not delete project " & sgActiveProject.Substring(0, sgActiveProject.Length - 1) & ". Please make sure that no file in the project folder is open and that no folder in it is open in Windows Explorer and try again.")
		Else
			MsgBox("The project " & sgActiveProject.Substring(0, sgActiveProject.Length - 1) & " has now gone forever.")
		End If
		
	End Sub
	
	''' <summary>
	''' End stops the whole application at once, whereas cmdExit only closes this form.
	''' </summary>
	Private Sub cmdEnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEnd.Click
		End
	End Sub
	
	Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
		Close()
	End Sub
	
	'UPGRADE_WARNING: Event cmdOK1.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdOK1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK1.Click
		' Any failure while creating the folder or writing the settings file jumps to ErrHandler.
		On Error GoTo ErrHandler
		
		SafeMakeFolder(txtSaveDataFolder.Text)
		
		' The settings file is a header line, then the data folder with a trailing backslash, then
		' a blank line. LoadIniFileAndProjectFrame reads back the line after the header.
		FileOpen(1, sgProgramLocation & Ini_FileName, OpenMode.Output)
		PrintLine(1, "[Data Files Location]")
		PrintLine(1, txtSaveDataFolder.Text & "\")
		PrintLine(1)
		
		' File number 1 must be closed here, because the reload on the next call opens the
		' settings file under the same number.
		FileClose(1)
		
		LoadIniFileAndProjectFrame(sgProgramLocation & Ini_FileName)
		
		Exit Sub
ErrHandler: 
		MsgBox("Error! Can't create " & sgProgramLocation & "RSSMonitor.ini or " & txtSaveDataFolder.Text & vbCrLf & "Probably this is caused by this program being stored in a place that files cannot be created. Please move it to a folder where files can be created.")
	End Sub
	
	'UPGRADE_WARNING: Event cmdOpenSelectedProject.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdOpenSelectedProject_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenSelectedProject.Click
		' Appends the backslash that every path built in OpenSelectedProject relies on.
		sgActiveProject = lstProjects.Items(lstProjects.SelectedIndex).ToString & "\"
		
		OpenSelectedProject()
	End Sub
	
	''' <summary>
	''' Expects sgActiveProject to end with a backslash. It swaps the project list for a waiting
	''' frame and sets the shared folder paths, then loads feed data, indexing options, time series
	''' and vocabulary. It indexes the project if needed, loads feed IDs and optional sentiment and
	''' citation files, and finally hands over to the search window.
	''' </summary>
	Private Sub OpenSelectedProject()
		'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Me.Cursor = Cursors.WaitCursor
		
		fraProjects.Visible = False
		
		' The waiting frame is moved to the form's corner and the form is shrunk around it, with
		' no border.
		fraWaiting.Top = 0
		fraWaiting.Left = 0
		fraWaiting.Visible = True
		
		Me.Visible = False
		WaitSplashScreen.Show()
		WaitSplashScreen.lblTechnical.Text = "Loading..."
		Me.Width = fraWaiting.Width + 14
		Me.Height = fraWaiting.Height + 60
		Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
		
		sgTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
		sgTimeSeriesDateSortedDirectory = sgRSSDataFolder & sgActiveProject & "time series date sorted\"
        ' The search window reads these folders when it loads, so they are set before it is made.
		sgReportsFolder = sgRSSDataFolder & sgActiveProject & "reports"
		sgDataFolder = sgRSSDataFolder & sgActiveProject & "raw data"
        sgSubprojectFolder = sgRSSDataFolder & sgActiveProject & "subprojects"
        sgItemAndFeedIDFolder = sgRSSDataFolder & sgActiveProject & "Item and Feed IDs"
		
        Me.Text = "Loading data, please wait..."
        'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        Me.Cursor = Cursors.WaitCursor
        lblStartingMessage.Text = "Loading data from file..."
        WaitSplashScreen.lblTechnical.Text = "Loading,...."
        Application.DoEvents()
        ' Runs only after the folder globals above are set.
        LoadFeedDataFromRssindex()
        ' The data source is read from the project's own files by s_DataSourceOfProject.
        twitter.sgDataSource = s_DataSourceOfProject(sgRSSDataFolder & sgActiveProject)
		
        lblStartingMessage.Text = "Loading indexing options file..."
        WaitSplashScreen.lblTechnical.Text = "Loading,......"
        LoadRSSIndexingOptionsFile(True, False)
        lblStartingMessage.Text = "Loading monitor screen..."
        WaitSplashScreen.lblTechnical.Text = "Loading,........"
        Application.DoEvents()
        Me.Show()
		
        lblStartingMessage.Text = "Loading Time Series Global Arrays / file lists..."
        WaitSplashScreen.lblTechnical.Text = "Extracting text..."
        Application.DoEvents()
        LoadTimeSeriesGlobalArrays(0)
        LoadTimeSeriesFileListIntoGlobalVariables(0)
		
		lblStartingMessage.Text = sgActiveProject.Trim("\"c) & " vocabulary..."
		Application.DoEvents()
        InitialiseVocabulary(sgRSSDataFolder & sgActiveProject & "vocabulary", 10000, False, True)
		
        lblStartingMessage.Text = sgActiveProject.Trim("\"c) & " indexing if necessary..."
        Application.DoEvents()
		'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Me.Cursor = Cursors.Default
		
        ' Set before IndexProjectIfNecessary, whose sentiment pass runs in
        ' ssthEmotionDetectionTagged.
        ssthEmotionDetectionTagged.sgSentiStrengthFolder = sgRSSDataFolder & "SentiStrength_Data\"

        ' Indexing runs only when vocabulary.txt is absent; otherwise opening carries straight on.
        IndexProjectIfNecessary()
		
		mdiMain.DefInstance.Text = "Loading FeedIDs Of All Items From File"
        WaitSplashScreen.lblTechnical.Text = "FeedIDs..."
        Application.DoEvents()
        LoadFeedIDsOfAllItemsFromFile()
		mdiMain.DefInstance.mnuIndex123.Text = "Index [if new data added]"
		' The date control is set up from the index, so this comes after any indexing above.
		frmSearch.DefInstance.InitialiseDateControlFromIndex()
		frmSearch.DefInstance.Show()
		frmSearch.DefInstance.BringToFront()
		
		' From here any failing statement is skipped and the next one runs. That covers MkDir on a
		' reports folder that already exists, and sentiment or citation files that fail to load.
		On Error Resume Next
        sgGenderFolder = sgRSSDataFolder & "_gender\"
        ' Trim removes the trailing backslash before the existence check and creation.
        If Not IO.Directory.Exists(sgGenderFolder.Trim("\"c)) Then
            IO.Directory.CreateDirectory(sgGenderFolder.Trim("\"c))
        End If
		

        If IO.File.Exists(sgItemAndFeedIDFolder & "\sentiment.txt") Then
            LoadSentimentStrengths(sgItemAndFeedIDFolder & "\sentiment.txt")
        End If
        If IO.File.Exists(sgItemAndFeedIDFolder & "\Citations.txt") Then
            LoadGlobalCitationFile()
        End If

        MkDir(sgReportsFolder)
		mdiMain.DefInstance.sfdSaveReports.InitialDirectory = sgReportsFolder
		
        WaitSplashScreen.Close()
		
        Me.Hide()
		' The subproject chooser appears only when subprojects exist; ShowSelectedSubproject runs
		' either way.
		If igSubProjectsCount > 0 Then
			Dim frmSubProjectSelection As New frmSubProjectSelection
			frmSubProjectSelection.ShowDialog()
		End If
		frmSearch.DefInstance.ShowSelectedSubproject()
		' The main window title goes back to the assembly name once loading is done.
		mdiMain.DefInstance.Text = Reflection.Assembly.GetExecutingAssembly.GetName.Name
		
	End Sub
	
    ''' <summary>
    ''' The source of a project's data as its own files record it: the first "Data from" line of
    ''' about.txt (each import and collection appends one), else a source named anywhere in
    ''' about.txt, else Twitter when the Twitter collection file is there, else "". The sources
    ''' that the program tests for are given in the form that it tests.
    ''' </summary>
    Private Function s_DataSourceOfProject(ByVal sProjectFolder As String) As String
        Dim sSources() As String = {"TikTok videos", "TikTok", "YouTube", "Twitter", "TripAdvisor"}
        Dim sAbout As String = ""
        If IO.File.Exists(sProjectFolder & "about.txt") Then sAbout = IO.File.ReadAllText(sProjectFolder & "about.txt")
        ' Splitting on both CRLF and LF handles either line ending; blank lines are dropped. An
        ' empty or missing about.txt gives no lines.
        For Each sLine As String In sAbout.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If sLine.StartsWith("Data from ") Then
                ' Example: "Data from TikTok videos, 2 files" becomes "TikTok videos, 2 files",
                ' which matches "TikTok videos" before the shorter "TikTok" is tried.
                sLine = sLine.Substring(10).Trim
                For Each sSource As String In sSources
                    If sLine.StartsWith(sSource) Then Return sSource
                Next
                ' A "Data from" line naming no listed source returns its text as is, so only the
                ' first such line is ever used.
                Return sLine
            End If
        Next
        For Each sSource As String In sSources
            ' This fallback searches the whole text in list order, so the first listed name that
            ' appears anywhere wins.
            If sAbout.IndexOf(sSource) >= 0 Then Return sSource
        Next
        ' The Twitter collection file counts whether it sits in the project folder or in its raw
        ' data folder.
        If IO.File.Exists(sProjectFolder & "TwitterSearches_Tweets.txt") Or IO.File.Exists(sProjectFolder & "raw data\TwitterSearches_Tweets.txt") Then Return "Twitter"
        Return ""
    End Function

	Private Sub IndexProjectIfNecessary()
		' A project with vocabulary.txt is treated as already indexed.
		If IO.File.Exists(sgRSSDataFolder & sgActiveProject & "vocabulary.txt") Then Exit Sub
		
		' Cancel ends the whole application rather than just leaving the project unopened.
		If MsgBox("Preparing the project for first use (it may take hours if you have lots of data).", MsgBoxStyle.OkCancel, sgActiveProject.Trim("\"c)) <> MsgBoxResult.Ok Then End
		DefInstance.Visible = False
		' The indexing options dialog is modal, so indexing starts only after it closes.
		frmIndexingOptions.DefInstance.ShowDialog()
		'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Me.Cursor = Cursors.WaitCursor
		Application.DoEvents()

        Dim dStartTime, dFinishTime As Date

        ' The timing covers both the whole-project indexing and the sentiment and citation pass.
        dStartTime = Now()

		WaitSplashScreen.Show()
        Me.Hide()
        IndexWholeProject(mdiMain.DefInstance, True)
        WaitSplashScreen.lblTechnical.Text = "Detecting sentiment."
        ' Sentiment and citation counting runs over all texts after indexing, with progress shown
        ' on the splash screen.
        ssthEmotionDetectionTagged.DetectSentimentAndCountCitationsInAllTexts(TextProcessing.bgUseRealSentimentAnalysis, True, False, "", Me, Nothing, WaitSplashScreen)
		
		WaitSplashScreen.lblTechnical.Text = "Sentiment done, please wait..."
		
		dFinishTime = Now()
		
		
		'form must be shown before unload otherwise recursive calling of Load loop problem for splash screen
		Me.Show()
		WaitSplashScreen.Close()
		'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Me.Cursor = Cursors.Default
		
        ' The index menu item is disabled once the project has just been fully indexed.
        mdiMain.DefInstance.mnuIndex123.Enabled = False
		mdiMain.DefInstance.Text = sgActiveProject & " ready"
		
        
        ' The time breakdown comes from s_TimeTakenBreakdown, using the two times taken around the
        ' indexing.
        MsgBox("Project " & sgActiveProject & " now prepared for first use!" & vbCrLf & vbCrLf & "In case you ever need it a plain text (tab delimited) file of the raw data that can be loaded into a spreadsheet is stored in " & vbCrLf & sgRSSDataFolder & sgActiveProject & "raw_data\" & vbCrLf & vbCrLf & "Main indexing:" & vbCrLf & s_TimeTakenBreakdown(dStartTime, dFinishTime))
	End Sub
	
	'UPGRADE_WARNING: Event cmdStartNewProject.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdStartNewProject_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStartNewProject.Click
		sgActiveProject = txtNewProjectName.Text
		StartAndIndexNewProject()
	End Sub
	
	Private Sub StartAndIndexNewProject()
		
		' Only one trailing backslash is removed, so "news\" becomes "news". A name of just "\"
		' becomes empty and is rejected below.
		If sgActiveProject.EndsWith("\") Then
			sgActiveProject = sgActiveProject.Substring(0, sgActiveProject.Length - 1)
		End If
		
		If sgActiveProject = "" Then
			MsgBox("Please enter a name for your new project in the box on the screen.")
			Exit Sub
		End If
		
		' An existing folder of that name is never reused or overwritten.
		If IO.Directory.Exists(sgRSSDataFolder & sgActiveProject) Then
			MsgBox("Sorry, this project already exists. To open it, select it from the project list and click Open Selected Project.")
			Exit Sub
		End If
		
		Try
			IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject)
			' The backslash is added only after the project folder itself exists, so the subfolder
			' paths below resolve inside it.
			sgActiveProject = sgActiveProject & "\"
			
			IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "raw data")
			IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "latest feed")
			IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "time series")
			IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "time series date sorted")
			IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "daily index")
            IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "complete binary items")
			IO.Directory.CreateDirectory(sgRSSDataFolder & sgActiveProject & "complete index")
			' The shared _gender folder sits beside the projects and is created only once.
			If Not IO.Directory.Exists(sgRSSDataFolder & "_gender") Then
				IO.Directory.CreateDirectory(sgRSSDataFolder & "_gender")
			End If
			sgReportsFolder = sgRSSDataFolder & sgActiveProject & "reports"
			IO.Directory.CreateDirectory(sgReportsFolder)
			sgDataFolder = sgRSSDataFolder & sgActiveProject & "raw data"
            sgGenderFolder = sgRSSDataFolder & "_gender\"
        Catch exError As Exception
			' A folder creation failure ends the application after the message.
			MsgBox("Please make sure there are no funny characters in your project name and try again." & vbCrLf & exError.Message)
			End
		End Try
		
		Me.Visible = False
		' The form is hidden while the modal data collection dialog runs. Its language box is then
		' read to pick the default language group.
		frmDataCollection.ShowDialog() 'Do this to allow downloading previously pasted tweet ids
		Me.Visible = True
		AskForLanguageGroupAndLoadRSSIndexingOptionsFile(frmDataCollection.cboLanguage.Text)
		' The new project is opened the same way as an existing one. It has no vocabulary.txt yet,
		' so it gets indexed on opening.
		OpenSelectedProject()
	End Sub
	
	Public Sub AskForLanguageGroupAndLoadRSSIndexingOptionsFile(Optional ByRef sLanguageCode As String = "")
		Dim bNormalHandling As Boolean = True
		Dim bExtendedEuropean As Boolean = False
		Dim iLanguageGroup As Integer
		Dim sLanguageDefault As String
		
		' The suggested group is 3 unless the code is "es" or "fr"; for example, "fr" suggests 2.
		sLanguageDefault = "3"
		If sLanguageCode = "es" Or sLanguageCode = "fr" Then sLanguageDefault = "2"
		If sLanguageCode = "ja" Or sLanguageCode = "zh" Or sLanguageCode = "ru" Or sLanguageCode = "ar" Then sLanguageDefault = "3"
		Do
			Try
				' Val turns the reply into a number: "2" gives 2, while text or an empty reply
				' from Cancel gives 0, which asks again.
				iLanguageGroup = Val(InputBox("Which language do you want to analyse?" & vbCrLf & "1 = English or other languages using 26 letters of the alphabet" & vbCrLf & "2 = Spanish, French or other languages using an extended European alphabet (ASCII only)" & vbCrLf & "3 = Persian, Arabic, Hindi, 日本人 or other languages using a different alphabet or characters" & vbCrLf & "3 = Also choose 3 to keep emoticons" & vbCrLf & "Languages without spaces between words can't be analysed without a word segmenter, sorry", sgActiveProject.Trim("\"c), sLanguageDefault))
				' Group 2 turns on the extended European alphabet handling.
				If iLanguageGroup = 2 Then
					bNormalHandling = False
					bExtendedEuropean = True
				End If
				' Any nonzero answer other than 2 or 3, such as 1 or 7, keeps the default normal
				' handling.
				If iLanguageGroup = 3 Then
					bNormalHandling = False
				End If
			Catch ex As Exception
			End Try
			' Only 0 repeats the question; cancelling this message box ends the application.
			If iLanguageGroup = 0 Then
				If MsgBox("You must pick a language group! Click Cancel to give up now and not index/process the saved files." & vbCrLf & vbCrLf & "Click OK to have another go at picking a language group.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
					End
				End If
			End If
		Loop Until iLanguageGroup <> 0
        ' The options are loaded only after a nonzero group has been chosen.
        LoadRSSIndexingOptionsFile(bNormalHandling, bExtendedEuropean)
    End Sub
	
	'UPGRADE_WARNING: Event frmWizard.Load may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub frmWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' Example: "C:\apps\mozdeh.exe" gives i = 7, and sgProgramLocation becomes "C:\apps\".
        ' Under Mono the path separator is "/", so the last of either separator is taken.
        sgProgramLocation = Application.ExecutablePath()
        i = sgProgramLocation.LastIndexOfAny({"\"c, "/"c})

        ' Sets TLS 1.2 for this process's web requests before any project is opened.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        ' If no separator is found, i is -1 and the full path is kept unchanged.
        If i > 0 Then sgProgramLocation = sgProgramLocation.Substring(0, i + 1)

        igLogFileFileHandle = 100

        ' This must follow the path trimming above, because the settings file is looked for beside
        ' the program.
        LoadIniFileAndProjectFrame(sgProgramLocation & Ini_FileName)
        ' Utilities and debug mode are switched on only when running under a debugger.
        If System.Diagnostics.Debugger.IsAttached Then
            cmdUtilities.Visible = True
            twitter.bgDebugMode = True
        End If
        If twitter.bgAcademicResearchVersion Then
            txtNewProjectName.BackColor = Color.LightPink
            Me.Text = Me.Text & " [Academic Research Mozdeh]"
        Else
            txtNewProjectName.BackColor = Color.LightYellow
        End If
        If twitter.bgLogResults Then
            Me.BackColor = Color.LightBlue
            Me.fraProjects.BackColor = Color.LightBlue
        End If
        ' Checked last, so this variant's colour replaces the one chosen above.
        If twitter.bgCompulsoryAnonymityVersion Then
            txtNewProjectName.BackColor = Color.LightCyan
            Me.Text = Me.Text & " [Mozdeh - compulsory anonymisation variant]"
        End If

    End Sub

    Private Sub LoadIniFileAndProjectFrame(ByRef sFileName As String)

        ' With no settings file, the first-run frame is shown with a moz_data folder beside the
        ' program as the suggestion. cmdOK1 later writes the file, and Cancel on the about text
        ' ends the application.
        If Not IO.File.Exists(sFileName) Then
            fraStartup.Top = 0
            fraStartup.Left = 0
            fraStartup.Visible = True
            Me.Width = fraStartup.Width + 14
            Me.Height = fraStartup.Height + 60
            txtSaveDataFolder.Text = sgProgramLocation & "moz_data"
            If MsgBox(txtAbout.Text, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                End
            End If
            Me.Text = "Wizard Step 0"
            Exit Sub
        End If
        ' From here the settings file exists, so the first-run frame is hidden.
        fraStartup.Visible = False

        Dim sLine As String
        Try
            FileOpen(1, sFileName, OpenMode.Input)
        Catch exError As Exception
            MsgBox("Error! Can't read the file " & sFileName & vbCrLf & Err.Description)
            End
        End Try

        ' Only the header line matters; the line right after it is taken as the data folder, and
        ' other lines are skipped.
        Do While Not EOF(1)
            sLine = LineInput(1)

            Select Case sLine
                Case "[Data Files Location]"
                    If EOF(1) Then
                        MsgBox("Fatal error in file " & sFileName)
                        End
                    Else
                        sLine = LineInput(1)
                        sgRSSDataFolder = sLine
                        ' Short paths lose doubled backslashes; for example, "C:\\" (4 characters)
                        ' becomes "C:\".
                        If sgRSSDataFolder.Length < 5 Then
                            sgRSSDataFolder = sgRSSDataFolder.Replace("\\", "\")
                        End If
                        ' If the saved folder is missing, it falls back to moz_data beside the
                        ' program. If that is also missing, the application ends.
                        If Not IO.Directory.Exists(sgRSSDataFolder) Then
                            sgRSSDataFolder = sgProgramLocation & "moz_data\"
                            If Not IO.Directory.Exists(sgRSSDataFolder) Then
                                MsgBox("Fatal error in file " & sFileName & ", can't find projects folder: " & sLine & " or " & sgRSSDataFolder)
                                End
                            End If
                        End If
                    End If
                Case Else
            End Select
        Loop

        FileClose(1)

        ' The vocabularies folder is derived from the data folder, so it is set only after the
        ' file has been read.
        sgVocabularyFolder = sgRSSDataFolder & "vocabularies"

        LoadProjectsFrame()
    End Sub

End Class
