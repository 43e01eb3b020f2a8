Imports System.Reflection

''' <summary>
''' The start: each job of the wizard (first start, new project, open, delete, every import choice,
''' tweeters project, test installation), the subproject window, the indexing and conversion
''' options windows and leaving the program, run through the forms' own handlers from a wizard on a
''' fresh program folder; then the rules they rest on (reading the ini file, which folders are
''' projects, subproject set operations on .dat and .txt lists).
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' Both public and non-public, instance and shared, so that one set of flags lets GetMethod and
    ''' GetField reach the forms' private handlers and the modules' private shared fields. Without
    ''' NonPublic those lookups would return Nothing.
    ''' </summary>
    Private Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static
    Private Shared server As WebStandIn.WebStandInServer
    Private Shared sStandInAddress As String
    ''' <summary>
    ''' The current test's program folder. It always ends in "/", because the paths below are built
    ''' by plain concatenation onto it, for example sRoot &amp; "moz_data/".
    ''' </summary>
    Private Shared sRoot As String
    ''' <summary>What a test does with a window of the program's own shown modally, by type; others are accepted.</summary>
    Private Shared ReadOnly dOnModal As New Dictionary(Of Type, Action(Of Form))
    ''' <summary>
    ''' Keeps only the first failure from a modal window's script, so a later error caused by
    ''' closing the window cannot hide the cause. Run rethrows it, and s_Start clears it.
    ''' </summary>
    Private Shared exModal As Exception
    ''' <summary>The wizards made by the last test, closed when the next one starts.</summary>
    Private Shared ReadOnly lstWizards As New List(Of frmWizard)

    ''' <summary>Calls a form's own member (a handler or a private step) by name.</summary>
    Private Shared Function CallOn(ByVal o As Object, ByVal sMember As String, ParamArray args() As Object) As Object
        ' Invoke wraps whatever the member throws in a TargetInvocationException, so the catch
        ' unwraps it and the test sees the handler's own exception. A misspelt name makes
        ' GetMethod return Nothing and fail before Invoke. A name with several overloads raises
        ' AmbiguousMatchException, which this catch does not handle.
        Try
            Return o.GetType.GetMethod(sMember, BF).Invoke(o, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' Passes Nothing as the sender and EventArgs.Empty, matching the (sender, e) shape of the
    ''' forms' event handlers. A handler that reads its sender will see Nothing.
    ''' </summary>
    Private Shared Sub Click(ByVal o As Object, ByVal sHandler As String)
        CallOn(o, sHandler, Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' A fresh start: a program folder (sRoot) whose ini names an empty data folder holding the
    ''' sentiment lexicons, no project loaded and no windows left from earlier tests but the main
    ''' window's own.
    ''' </summary>
    Private Shared Function s_Start(Optional ByVal bWriteIni As Boolean = True) As String
        ' Disposes the last test's wizards on the UI thread, where they were made, before the list
        ' is emptied.
        TestDialogs.Ui(Sub() lstWizards.ForEach(Sub(f) f.Dispose()))
        lstWizards.Clear()
        ' The handler is set after the reset, and dOnModal is emptied, so each test starts with
        ' AnswerOwnWindow accepting the program's windows and no scripts left over from an earlier
        ' test.
        TestDialogs.Reset()
        TestDialogs.ModalFormHandler = AddressOf AnswerOwnWindow
        dOnModal.Clear()
        exModal = Nothing
        ' The "N" format gives 32 hex digits with no dashes, and the first 8 make a name such as
        ' "starttest3f2a9c1b/". The folder is new for each test, so nothing from another test can
        ' appear in it as a project.
        sRoot = Path.Combine(Path.GetTempPath(), "starttest" & Guid.NewGuid.ToString("N").Substring(0, 8)) & "/"
        Directory.CreateDirectory(sRoot)
        ' With False the folder stays empty and has no ini. The first-start test uses this so the
        ' wizard has to ask for a data folder.
        If bWriteIni Then
            Directory.CreateDirectory(sRoot & "moz_data/SentiStrength_Data")
            For Each sFile As String In Directory.GetFiles(Path.Combine(sStandInSampleData, "sentistrength.example", "SentStrength_Data"))
                File.Copy(sFile, sRoot & "moz_data/SentiStrength_Data/" & Path.GetFileName(sFile))
            Next
            ' The ini has three lines: the heading, the data folder ending in a backslash, then an
            ' empty line. The ini rule test shows that the folder is read from the line after the
            ' heading.
            File.WriteAllText(sRoot & "RSSMonitor.ini", "[Data Files Location]" & vbCrLf & sRoot & "moz_data\" & vbCrLf & vbCrLf)
        End If
        ' Resets the module-level state that a previous test's project left behind: counts, item
        ' lists, month and year splitting, the spam flags and the subproject choice. Otherwise
        ' these would carry into the next project.
        igOrderedTimeSeriesFileCount = 0
        igLastFeedItemIDUsed = 0
        igFeedOfItem = Nothing
        igFeedIndexItemList = Nothing
        bgSplitByMonth = False
        bgSplitByYear = False
        bgItemIsSpam = Nothing
        bgSubProjectSelected = False
        sgSubProjectName = ""
        sgSubprojectFolder = ""
        ' This counter is private to its module, so it is reset by reflection with the shared
        ' flags.
        GetType(modDynamicVocabulary).GetField("igVocalMaxTotalWords", BF).SetValue(Nothing, 0)
        ' Clears the options window's default instance, so an instance built in an earlier test is
        ' not reused with that test's settings.
        frmIndexingOptions.DefInstance = Nothing
        CloseAllOpenFilesInThisModule()
        ' FileClose with no arguments closes every file opened through the Visual Basic file
        ' functions, so files left open by a failed earlier test cannot block the new folder.
        FileClose()
        ' Returns the data folder in the same form the ini names it, with a trailing separator, so
        ' callers can append project names directly.
        Return sRoot & "moz_data/"
    End Function

    ''' <summary>The wizard as the program starts it (its Load answered), then reading the test's own ini.</summary>
    Private Shared Function frm_Wizard() As frmWizard
        Dim f As New frmWizard
        lstWizards.Add(f)
        ' Showing the wizard runs its Load, which sets the program location to the executable's
        ' folder, as the first-start test asserts.
        f.Show()
        ' Set after Show, because Load would overwrite it. The ini is then read again from the
        ' test's own folder, so what Load read from beside the executable is replaced.
        sgProgramLocation = sRoot
        CallOn(f, "LoadIniFileAndProjectFrame", sRoot & "RSSMonitor.ini")
        Return f
    End Function

    ''' <summary>Runs test code on the UI thread; a failure inside a modal window's script is raised here.</summary>
    Private Shared Sub Run(ByVal action As Action)
        ' Failures inside a modal script cannot pass through the ShowDialog that is waiting. So
        ' Run checks exModal after the action and raises it wrapped, keeping the message and the
        ' inner exception.
        TestDialogs.Ui(action)
        If exModal IsNot Nothing Then Throw New Exception(exModal.Message, exModal)
    End Sub

    ''' <summary>Answers one of the program's own modal windows, once the helper's tick has returned.</summary>
    Private Shared Sub AnswerOwnWindow(ByVal frm As Form)
        Dim act As Action(Of Form) = Nothing
        ' Looks up the exact runtime type. A window with no script for its type falls back to
        ' Accept.
        If Not dOnModal.TryGetValue(frm.GetType, act) Then act = AddressOf Accept
        ' The script is posted with BeginInvoke, so it runs only after the current message has
        ' been handled. If the script throws, the window is closed so its ShowDialog returns and
        ' the test does not hang.
        frm.BeginInvoke(New MethodInvoker(Sub()
                                              Try
                                                  act(frm)
                                              Catch ex As Exception
                                                  If exModal Is Nothing Then exModal = ex
                                                  frm.Close()
                                              End Try
                                          End Sub))
    End Sub

    Private Shared Sub Accept(ByVal frm As Form)
        ' Each check matches one window type and presses the choice that goes on with what it
        ' shows. A window of any other type gets no click here.
        If TypeOf frm Is frmIndexingOptions Then CType(frm, frmIndexingOptions).cmdOK.PerformClick()
        If TypeOf frm Is frmMozdehConversionOptions Then CType(frm, frmMozdehConversionOptions).cmdOK.PerformClick()
        ' Pressing convert is what turns the pages into an importable file. The web import test
        ' relies on it, since its answers stop at the folder.
        If TypeOf frm Is frmDataImportWizard Then CType(frm, frmDataImportWizard).cmdConvertWebPagesToMozdeh.PerformClick()
        ' Cancelling the subproject choice leaves the opened project working on all of its posts.
        If TypeOf frm Is frmSubProjectSelection Then CType(frm, frmSubProjectSelection).cmdCancel.PerformClick()
    End Sub

    ''' <summary>Points the program at the web stand-in, started once on a free port with its sample data.</summary>
    Private Shared Sub UseWebStandIn()
        If server Is Nothing Then
            server = StartWebStandIn(sStandInSampleData)
            sStandInAddress = CStr(MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress"))
        End If
        ' Written every time, because a test may have pointed the setting somewhere else.
        MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress") = sStandInAddress
    End Sub

    ''' <summary>Writes files given as name, content, name, content… ("|" stands for a tab, "/n" for a line end).</summary>
    Private Shared Sub WriteFiles(ByVal sFolder As String, ParamArray sNameThenContent() As String)
        ' Pairs are read two at a time, so the array must hold an even count. For example,
        ' WriteFiles(d, "a/b.txt", "x|y/n") creates d/a and writes "x", a tab, "y" and a line end.
        For i As Integer = 0 To UBound(sNameThenContent) Step 2
            Dim sFile As String = Path.Combine(sFolder, sNameThenContent(i))
            ' Creates any subfolder in the name first, as in "time series/2013.5.30.xml".
            Directory.CreateDirectory(Path.GetDirectoryName(sFile))
            ' Contents cannot hold a literal "|" or "/n", since both are always replaced.
            File.WriteAllText(sFile, sNameThenContent(i + 1).Replace("|", vbTab).Replace("/n", vbCrLf))
        Next
    End Sub

    ''' <summary>
    ''' Starts the program and imports through the wizard's Import button: the input files are
    ''' written to a folder whose path stands for "IN" among the answers to the dialogs, which come
    ''' in order (the choice first); the program's own windows are accepted as offered.
    ''' </summary>
    Private Shared Sub Import(ByVal sProject As String, ByVal sFiles() As String, ByVal sAnswers() As String, Optional ByVal sSecondFolder As String = "")
        ' Every import starts on a fresh program folder, and its input files go to sRoot & "in".
        s_Start()
        Dim sIn As String = sRoot & "in"
        WriteFiles(sIn, sFiles)
        Run(Sub()
                Dim f As frmWizard = frm_Wizard()
                ' Only the PushShift raw import passes a second folder. Its second folder dialog
                ' opens straight after the first, and the hook below answers that second showing.
                If sSecondFolder <> "" Then
                    ' The folder dialog is shown again at once, before the helper sees it closed.
                    Dim frmDialog As Form = CType(GetType(CommonDialog).GetField("form", BF).GetValue(f.fbdFolderBrowser), Form)
                    Dim iShowings As Integer
                    ' Counts each time the form becomes visible. The first showing is left to the
                    ' queued answers. At the second, the hook sets the path, with "IN" replaced as
                    ' in the answers, and then posts OK so the dialog closes after it has finished
                    ' showing.
                    AddHandler frmDialog.VisibleChanged, Sub()
                                                             If frmDialog.Visible Then iShowings += 1
                                                             If frmDialog.Visible AndAlso iShowings = 2 Then
                                                                 f.fbdFolderBrowser.SelectedPath = sSecondFolder.Replace("IN", sIn)
                                                                 frmDialog.BeginInvoke(New MethodInvoker(Sub() frmDialog.DialogResult = DialogResult.OK))
                                                             End If
                                                         End Sub
                End If
                ' Replace is case-sensitive, so answers such as "No" or "N" are left alone, while
                ' "IN/src" becomes sRoot & "in/src". The answers are queued before the click so
                ' each dialog takes the next one.
                TestDialogs.Answer(sAnswers.Select(Function(a) a.Replace("IN", sIn)).ToArray)
                f.txtNewProjectName.Text = sProject
                ' The project name is typed first, because the Import handler reads it from the
                ' text box.
                Click(f, "cmdImportData_Click")
            End Sub)
    End Sub

    ''' <summary>
    ''' The project just imported is open and records its source, and a search finds each word in
    ''' one post of its own, together all the posts.
    ''' </summary>
    Private Shared Sub AssertImported(ByVal sSource As String, ParamArray sWords() As String)
        ' The import records the kind of source it read, as a global.
        Assert.Equal(sSource, twitter.sgDataSource)
        ' A vocabulary file in the project folder shows that the imported project was indexed.
        Assert.True(File.Exists(sgRSSDataFolder & sgActiveProject & "vocabulary.txt"))
        ' Each word searched alone must give one nonempty ID with no comma, and the IDs must all
        ' differ. For example, "pasta" gives "1" and "garlic" gives "2": two distinct single IDs
        ' for two words.
        Assert.Equal(sWords.Length, sWords.Select(Function(w) s_Search(w)).Where(Function(s) s.IndexOf(",") < 0 AndAlso s <> "").Distinct.Count)
        ' All the words searched together give every post, numbered from 1 in order. For two words
        ' that is "1,2".
        Assert.Equal(String.Join(",", Enumerable.Range(1, sWords.Length)), s_Search(String.Join(" ", sWords)))
    End Sub

    ''' <summary>Presses a button, then lets the helper see any dialog it showed closed, so that the same dialog shown next is answered too.</summary>
    Private Shared Sub Press(ByVal btn As Button)
        ' After the click, three rounds of message pumping with short sleeps, then a final pump,
        ' let the helper notice the dialog closing before the next press shows one of the same
        ' kind.
        btn.PerformClick()
        For i As Integer = 1 To 3
            Application.DoEvents()
            Threading.Thread.Sleep(110)
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>A two-day project of four posts by two authors, not yet indexed, with a subproject list.</summary>
    Private Shared Sub MakeGarden(ByVal sData As String)
        ' Four posts over two days. In each itemstart marker the first number is the item ID and
        ' the second is the feed, so items 1 and 3 belong to feed 1 (alice) and items 2 and 4 to
        ' feed 2 (bob). There is no vocabulary file, so opening the project indexes it first.
        ' tomato.txt lists items 1 and 3, the two posts that mention tomatoes.
        WriteFiles(sData & "garden",
                   "rssindex.txt", "1|alice|60|q|Alice/n2|bob|60|q|Bob/n",
                   "about.txt", "Data from Twitter/nA small garden project/n",
                   "time series/2013.5.30.xml", "<!--itemstart 1 1 30/05/2013 10:00:00-->/ntomatoes and beans growing well/n<!--itemstart 2 2 30/05/2013 11:00:00-->/nslugs ate my lettuce again/n",
                   "time series/2013.5.31.xml", "<!--itemstart 3 1 31/05/2013 09:00:00-->/nharvested the first tomatoes today/n<!--itemstart 4 2 31/05/2013 12:30:00-->/nrain at last for the beans/n",
                   "subprojects/tomato.txt", "1/n3/n")
    End Sub

    ''' <summary>Starts the program on a data folder holding the garden project and opens it from the list.</summary>
    Private Shared Function s_OpenGarden() As String
        Dim sData As String = s_Start()
        MakeGarden(sData)
        Run(Sub()
                Dim f As frmWizard = frm_Wizard()
                ' Selects the project by its folder name. Accept then cancels the subproject
                ' choice, so no subproject is in use afterwards.
                f.lstProjects.SelectedIndex = f.lstProjects.Items.IndexOf("garden")
                Click(f, "cmdOpenSelectedProject_Click")
            End Sub)
        Return sData
    End Function

    Private Shared Sub WriteIds(ByVal sFile As String, ParamArray iIDs() As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        Using bw As New BinaryWriter(File.Create(sFile))
            ' The format is a little-endian Int32 count followed by each ID, the same layout s_Ids
            ' reads. For example, WriteIds(f, 1, 3) writes 2, 1, 3 as three Int32 values (12
            ' bytes).
            bw.Write(iIDs.Length)
            For Each i As Integer In iIDs : bw.Write(i) : Next
        End Using
    End Sub

    ''' <summary>The IDs of a subproject list file (an Int32 count, then the IDs).</summary>
    Private Shared Function s_Ids(ByVal sFile As String) As String
        Dim lst As New List(Of Integer)
        Using br As New BinaryReader(File.OpenRead(sFile))
            ' Reads exactly the count given at the start. A count of zero gives an empty string.
            Dim iCount As Integer = br.ReadInt32()
            For i As Integer = 1 To iCount : lst.Add(br.ReadInt32()) : Next
        End Using
        Return String.Join(",", lst)
    End Function

    ' ---- Jobs ----

    <Fact>
    Public Sub FirstStartAsksForTheDataFolder_WritesTheIni_AndTheNextStartListsItsProjects()
        s_Start(False)
        Dim f As frmWizard = Nothing
        Dim sExeFolder As String = ""
        ' Does what frm_Wizard does, but captures the program location that Load chose before the
        ' test replaces it.
        Run(Sub()
                f = New frmWizard
                lstWizards.Add(f)
                f.Show()
                sExeFolder = sgProgramLocation
                sgProgramLocation = sRoot
                CallOn(f, "LoadIniFileAndProjectFrame", sRoot & "RSSMonitor.ini")
            End Sub)
        ' RSSMonitor.ini and the suggested folder belong in the folder of the program.
        Assert.Equal(Path.GetDirectoryName(Application.ExecutablePath) & "/", sExeFolder)
        ' With no ini the wizard opens at step 0, suggests a data folder inside the program
        ' folder, and shows the about text as its last message.
        Assert.Equal("Wizard Step 0", f.Text)
        Assert.Equal(sRoot & "moz_data", f.txtSaveDataFolder.Text)
        Assert.Equal(f.txtAbout.Text, TestDialogs.Seen.Last)
        ' This is the folder typed into the suggest-folder dialog. OK then writes it into the ini
        ' and moves on to step 1.
        TestDialogs.Answer(sRoot & "mydata")
        Run(Sub()
                Click(f, "cmdSuggestFolder_Click")
                Click(f, "cmdOK1_Click")
            End Sub)
        ' The ini is written as the heading, the folder ending in a backslash, and an empty line:
        ' the same shape s_Start writes.
        Assert.Equal({"[Data Files Location]", sRoot & "mydata\", ""}, File.ReadAllLines(sRoot & "RSSMonitor.ini"))
        Assert.True(Directory.Exists(sRoot & "mydata"))
        Assert.Equal("Wizard Step 1", f.Text)
        Assert.Empty(f.lstProjects.Items)
        ' A folder that holds an about.txt counts as a project, so a new wizard reading the same
        ' ini lists it.
        WriteFiles(sRoot & "mydata", "elections/about.txt", "Data from Twitter")
        Run(Sub() f = frm_Wizard())
        Assert.Equal({"elections"}, f.lstProjects.Items.Cast(Of String).ToArray)
    End Sub

    <Fact>
    Public Sub StartNewProjectMakesItsFolders_CollectsThroughDataCollection_ThenIndexesAndOpensIt()
        Dim sData As String = s_Start()
        UseWebStandIn()
        ' Both fields are private to their modules. A bearer token is set so no real credentials
        ' are needed, and the count is set back to zero.
        GetType(twitter).GetField("sgTwitterBearerToken", BF).SetValue(Nothing, "standin-bearer")
        GetType(twitterMonitor).GetField("igTwitterURLCount", BF).SetValue(Nothing, 0)
        dOnModal(GetType(frmDataCollection)) = Sub(frm)
                                                   Dim d As frmDataCollection = CType(frm, frmDataCollection)
                                                   d.txtTwitterQueries.Text = "cycling"
                                                   d.cboLanguage.Text = "en"
                                                   Press(d.cmdMonitorTwitter)
                                               End Sub
        Run(Sub()
                Dim f As frmWizard = frm_Wizard()
                ' Queued for the two dialogs that starting a new project asks, in the order they
                ' appear.
                TestDialogs.Answer("1", "Yes")
                f.txtNewProjectName.Text = "cycling"
                Click(f, "cmdStartNewProject_Click")
            End Sub)
        ' Every one of these folders must exist after the new project starts.
        For Each sFolder As String In {"raw data", "latest feed", "time series", "time series date sorted", "daily index", "complete binary items", "complete index", "reports"}
            Assert.True(Directory.Exists(sData & "cycling/" & sFolder), sFolder)
        Next
        ' The active project name ends in a backslash, so paths are built as the data folder, plus
        ' the project, plus a file name.
        Assert.Equal("cycling\", sgActiveProject)
        Assert.Equal("Twitter", twitter.sgDataSource)
        Assert.Equal(7, s_Search("cycling").Split(","c).Length)
        Assert.True(mdiMain.DefInstance.Visible)
    End Sub

    <Fact>
    Public Sub OpeningAProjectIndexesItFirst_ThenShowsTheSearchWindowFillingTheMainWindowAndTheSubprojectChoice()
        ' Set from inside the script, so the test can tell that opening the project offered the
        ' subproject choice.
        Dim bSubprojectChoiceShown As Boolean
        ' A fresh main window, as at the start of the program; the old one stays out of the way.
        mdiMain.DefInstance = Nothing
        ' The old search window is read from its backing field rather than through DefInstance,
        ' then disposed on the UI thread before the instance is cleared.
        Dim frmOld As frmSearch = CType(GetType(frmSearch).GetField("m_vb6FormDefInstance", BF).GetValue(Nothing), frmSearch)
        If frmOld IsNot Nothing Then TestDialogs.Ui(Sub() frmOld.Dispose())
        frmSearch.DefInstance = Nothing
        Dim sData As String = s_Start()
        MakeGarden(sData)
        dOnModal(GetType(frmSubProjectSelection)) = Sub(frm)
                                                        bSubprojectChoiceShown = True
                                                        Accept(frm)
                                                    End Sub
        Run(Sub()
                Dim f As frmWizard = frm_Wizard()
                f.lstProjects.SelectedIndex = f.lstProjects.Items.IndexOf("garden")
                ' Selecting a project fills its subproject list from the subprojects folder,
                ' showing tomato.txt without its extension.
                Assert.Equal("tomato", f.lstSubProjects.Items(0))
                Click(f, "cmdOpenSelectedProject_Click")
            End Sub)
        ' The garden has no vocabulary file, so opening it indexes it first and shows this
        ' message.
        Assert.Contains("Preparing the project for first use (it may take hours if you have lots of data).", TestDialogs.Seen)
        Assert.True(File.Exists(sData & "garden/vocabulary.txt"), "indexed")
        Assert.True(bSubprojectChoiceShown, "subproject choice")
        Assert.True(mdiMain.DefInstance.Visible, "main window")
        Assert.Same(mdiMain.DefInstance, frmSearch.DefInstance.MdiParent)
        Assert.Equal(DockStyle.Fill, frmSearch.DefInstance.Dock)
        ' The search window lists the project's subprojects when it loads.
        Assert.Contains("tomato.txt", frmSearch.DefInstance.cboSubProject.Items.Cast(Of String))
        Assert.Equal("Twitter", twitter.sgDataSource)
        ' Items 1 and 3 hold "tomatoes". The subproject choice was cancelled, so the search covers
        ' every post.
        Assert.Equal("1,3", s_Search("tomatoes"))
    End Sub

    ''' <summary>
    ''' Seen is reset after the wizard loads, so only the delete's own dialogs are counted: two
    ''' confirmations answered Yes and the final notice answered OK.
    ''' </summary>
    <Fact>
    Public Sub DeletingTheSelectedProjectRemovesAllItsFolders()
        Dim sData As String = s_Start()
        MakeGarden(sData)
        Dim f As frmWizard = Nothing
        Run(Sub()
                f = frm_Wizard()
                TestDialogs.Reset()
                TestDialogs.ModalFormHandler = AddressOf AnswerOwnWindow
                TestDialogs.Answer("Yes", "Yes", "OK")
                f.lstProjects.SelectedIndex = f.lstProjects.Items.IndexOf("garden")
                Click(f, "cmdDeleteSelectedProject_Click")
            End Sub)
        ' A project with an about.txt is confirmed twice, not three times.
        Assert.Equal(3, TestDialogs.Seen.Count)
        Assert.Equal("The project garden has now gone forever.", TestDialogs.Seen.Last)
        Assert.False(Directory.Exists(sData & "garden"))
        Assert.Empty(f.lstProjects.Items)
    End Sub

    ''' <summary>
    ''' The answers are the import choice, the input folder, then one more choice. After the import
    ''' the comments file's heading names the video description, taken from the TikTokVideos.text
    ''' list of video IDs and descriptions.
    ''' </summary>
    <Fact>
    Public Sub Import1_TikTokComments()
        Import("tt", {"cats comments.txt", "Label|Author|Date|Text|Likes|CommentID|VideoID/n@chef|c1|05/01/2023 10:00:00|Delicious pasta recipe|3|101|v1/n@chef|c2|06/01/2023 11:00:00|Too much garlic sadly|1|102|v1/n",
                      "TikTokVideos.text", "v1|Pasta night video/n"}, {"1", "IN", "1"})
        AssertImported("TikTok", "pasta", "garlic")
        Assert.Contains("Video_description", File.ReadAllLines(sRoot & "in/cats comments.txt")(0))
    End Sub

    <Fact>
    Public Sub Import2_TikTokVideos()
        ' Choice 2 reads a videos file, where each row's description is the post text.
        Import("ttv", {"chef Videos.txt", "VideoID|Description|Date|C4|C5|Likes|Region|Music|C9|Username/nv1|Pasta night with basil|05/01/2023 10:00:00|x|x|12|GB|song|x|chef/nv2|Lemon cake baking fun|07/01/2023 10:00:00|x|x|4|GB|song|x|chef/n"}, {"2", "IN", "1"})
        AssertImported("TikTok videos", "basil", "lemon")
    End Sub

    <Fact>
    Public Sub Import3_YouTube()
        ' After the folder, YouTube asks two more questions, answered "N" and "No", before the
        ' last choice.
        Import("yt", {"vid.comments.txt", "VideoID|CommentID|Date|ParentID|Text|Author|AuthorChannel|C8|C9|C10|C11|C12|Likes/nvid1|c1|05/01/2023 10:00:00|x|Great guitar lesson thanks|Ann|UCann|x|x|x|x|x|3/nvid1|c2|06/01/2023 10:00:00|x|Awful sound quality here|Bob|UCbob|x|x|x|x|x|0/n"}, {"3", "IN", "N", "No", "1"})
        AssertImported("YouTube", "guitar", "sound")
    End Sub

    <Fact>
    Public Sub Import4_Scopus()
        ' After the choice, an empty answer and the folder come the remaining answers, given in
        ' the order the Scopus import asks for them.
        Import("sc", {"scopus.txt", "Authors|Title|Query|C4|C5|C6|C7|C8|C9|C10|Year|Abstract|Keywords|Cites|LastName|FirstName|ScopusID/nSmith J|Protein folding kinetics|biology|x|x|x|x|x|x|x|2015|We measure folding rates.|proteins|5|Smith|John|111/nJones K|Galaxy rotation curves|physics|x|x|x|x|x|x|x|2016|Dark matter halos studied.|galaxies|2|Jones|Kate|222/n"},
               {"4", "", "IN", "3", "16", "11", "2,12,13", "12", "17", "14", "0", "12", "1"})
        AssertImported("citations", "folding", "galaxy")
    End Sub

    <Fact>
    Public Sub Import5_TripAdvisor()
        ' Twenty numbered headings. In each review row the 9th field is the label, the 14th the
        ' date, the 16th and 17th numbers, and the 20th the text: the columns that the TripAdvisor
        ' settings choose in the conversion options test.
        Dim sHead As String = String.Join("|", Enumerable.Range(1, 20).Select(Function(i) "C" & i))
        Import("ta", {"reviews.txt", sHead & "/nx|x|x|x|x|x|x|x|Hotels|x|Ann|UK|x|05/01/2023|x|4|50|x|x|Lovely quiet hotel breakfast/nx|x|x|x|x|x|x|x|Hotels|x|Bob|UK|x|06/01/2023|x|2|10|x|x|Noisy room terrible service/n"}, {"5", "IN", "", "1"})
        AssertImported("TripAdvisor", "breakfast", "noisy")
    End Sub

    <Fact>
    Public Sub Import6_Twitter()
        ' Twitter rows carry the query, ID, date, text, author and author ID, and the import asks
        ' one "N" question after the folder.
        Import("tw", {"tweets.txt", "Query|ID|Date|Text|C5|C6|C7|Author|AuthorID|C10|Retweets/ncycling|1|05/01/2023 10:00:00|Cycling to work in the rain today|x|x|x|ann|11|x|0/ncycling|2|06/01/2023 10:00:00|Bike lanes make commuting safer|x|x|x|bob|22|x|1/n"}, {"6", "IN", "N", "1"})
        AssertImported("Twitter", "rain", "bike")
    End Sub

    <Fact>
    Public Sub Import7_TabDelimitedColumnsGuessedFromTheHeadings()
        ' An "OK" is answered before the folder, then the columns are taken from the headings.
        Import("tab", {"survey.txt", "Group|Date|Author|AuthorID|Text/nstaff|05/01/2023|ann|1|The canteen food was cold/nstaff|06/01/2023|bob|2|Meetings run far too long/n"}, {"7", "OK", "IN", "1"})
        AssertImported("tab-delimited file(s)", "canteen", "meetings")
    End Sub

    <Fact>
    Public Sub Import8_NetVizzFacebook()
        ' NetVizz dates are in ISO form with an offset, such as 2023-01-05T10:00:00+0000.
        Import("fb", {"group.tab", "C1|C2|post_by|C4|C5|C6|C7|C8|comment_message|comment_published|comment_like_count/nx|x|page1|x|x|x|x|x|Community garden opens Saturday|2023-01-05T10:00:00+0000|3/nx|x|page1|x|x|x|x|x|Bring your own tools please|2023-01-06T10:00:00+0000|1/n"},
               {"8", "", "IN", "Yes", "3", "10", "9", "11", "1"})
        AssertImported("Facebook", "garden", "tools")
    End Sub

    <Fact>
    Public Sub Import9_PushShiftRawCommentsAreExtractedToTabFilesFirst()
        ' The raw file holds one JSON comment per line in a subfolder. The first folder answer
        ' points at that subfolder; the second folder, the input folder itself, receives the
        ' extracted .tab file.
        Import("ps", {"src/RC_2015-01", "{""id"":""a1"",""author"":""ann"",""created_utc"":1420106400,""subreddit"":""cooking"",""score"":3,""body"":""Sourdough starter finally bubbling""}/n{""id"":""a2"",""author"":""bob"",""created_utc"":1420192800,""subreddit"":""cooking"",""score"":1,""body"":""Burnt the rice again""}/n"},
               {"9", "IN/src", "No", "", "", "No", "1"}, "IN")
        AssertImported("Reddit via PushShift batch download files", "sourdough", "rice")
        Assert.True(File.Exists(sRoot & "in/RC_2015-01.tab"))
    End Sub

    <Fact>
    Public Sub Import10_PushShiftTabFiles()
        ' The tab version skips the extraction and reads the same columns straight from c.tab.
        Import("pst", {"c.tab", "Author|CommentDate|SubRedditName|CommentID|Score|Comment/nann|05/01/2023 10:00:00|cooking|a1|3|Sourdough starter finally bubbling/nbob|06/01/2023 10:00:00|cooking|a2|1|Burnt the rice again/n"}, {"10", "IN", "No", "", "", "No", "1"})
        AssertImported("Reddit via PushShift batch download files, tab version", "sourdough", "rice")
        ' No to one comment per user keeps both comments of the same user.
        Import("pst2", {"c.tab", "Author|CommentDate|SubRedditName|CommentID|Score|Comment/nann|05/01/2023 10:00:00|cooking|a1|3|Sourdough starter finally bubbling/nann|06/01/2023 10:00:00|cooking|a2|1|Burnt the rice again/n"}, {"10", "IN", "No", "", "", "No", "1"})
        ' Both of ann's comments are still found in separate posts, so both were kept.
        AssertImported("Reddit via PushShift batch download files, tab version", "sourdough", "rice")
    End Sub

    <Fact>
    Public Sub Import11_PmcCitationContexts()
        ' Each row gives a PMC ID, the cited author, a year and the citing sentence.
        Import("pmc", {"pmc.txt", "PMCID|CitedAuthor|Year|Context/nPMC1|Smith J|2015|This assay was shown to be robust/nPMC2|Jones K|2016|Earlier work reported conflicting yields/n"}, {"11", "IN", "1"})
        AssertImported("PMC citation context", "assay", "yields")
    End Sub

    <Fact>
    Public Sub Import12_PlainTextOnePostPerLine()
        ' A single "text" heading, with one post per line.
        Import("txt", {"posts.txt", "text/nThe quick brown fox jumps/nA happy day in the park/n"}, {"12", "IN", "N", "1"})
        AssertImported("tab-delimited file(s)", "fox", "park")
    End Sub

    <Fact>
    Public Sub Import13_WebPagesThroughTheDataImportWizard()
        ' Only the choice and the folder are answered. Accept presses convert in the data import
        ' wizard, which writes Web2Mozdeh.txt into the input folder.
        Import("web", {"a.html", "<html><head><title>Garden news</title></head><body><p>Tomatoes ripen early this summer</p></body></html>"}, {"13", "IN"})
        AssertImported("the Web", "tomatoes")
        Assert.True(File.Exists(sRoot & "in/Web2Mozdeh.txt"))
        ' An encoded ampersand in the title and the text becomes a plain "&".
        Import("web2", {"b.html", "<html><head><title>Fruit &amp; veg</title></head><body><p>Peas &amp; beans</p></body></html>"}, {"13", "IN"})
        ' The second line of the converted file ends with the title and the text, separated by
        ' tabs, with "&amp;" turned into "&".
        Assert.EndsWith(vbTab & "Fruit & veg" & vbTab & "Peas & beans", File.ReadAllLines(sRoot & "in/Web2Mozdeh.txt")(1))
    End Sub

    <Fact>
    Public Sub MakingATweetersProjectListsEachTweeterOfTheSelectedProjectOnce()
        Dim sData As String = s_Start()
        ' ann appears in two of the three tweets, but must be listed only once.
        WriteFiles(sData & "cyc/raw data", "tweets.txt", "Query|ID|Date|Text|C5|C6|C7|Name|Username/nq|1|d|t|x|x|x|Ann|ann/nq|2|d|t|x|x|x|Bob|bob/nq|3|d|t|x|x|x|Ann|ann/n")
        Dim f As frmWizard = Nothing
        Run(Sub()
                f = frm_Wizard()
                TestDialogs.Answer("Yes")
                ' Index 0 is cyc, the only project in the data folder.
                f.lstProjects.SelectedIndex = 0
                Click(f, "cmdMakeTweetersProject_Click")
            End Sub)
        ' Any U+FEFF marks are trimmed and the lines sorted, so neither the encoding mark nor the
        ' order of writing affects the comparison.
        Assert.Equal({"ann", "bob"}, File.ReadAllLines(sData & "cyc/raw data/Tweeters/Tweeters.txt").Select(Function(s) s.Trim(ChrW(&HFEFF))).OrderBy(Function(s) s).ToArray)
        Assert.Equal("cyc tweeters", f.txtNewProjectName.Text)
        Assert.True(f.cmdStartNewProject.Enabled)
    End Sub

    <Fact>
    Public Sub TestInstallationWritesATestFileAndReachesTheProgramsWebAddress_RemovingTheFileOnlyWhenBothWork()
        Dim sData As String = s_Start()
        Dim f As frmWizard = Nothing
        UseWebStandIn()
        Run(Sub()
                f = frm_Wizard()
                Click(f, "cmdTestInstallation_Click")
            End Sub)
        Assert.StartsWith("Test passed!", TestDialogs.Seen.Last)
        Assert.Empty(Directory.GetFiles(sData))
        ' A free port has nothing listening on it, so the web check fails and the "Delete test"
        ' file stays behind.
        MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress") = "http://127.0.0.1:" & WebStandIn.WebStandInServer.i_FreePort() & "/"
        Run(Sub() Click(f, "cmdTestInstallation_Click"))
        UseWebStandIn()
        Assert.StartsWith("Startup check failed.", TestDialogs.Seen.Last)
        Assert.Single(Directory.GetFiles(sData, "Delete test *"))
    End Sub

    ''' <summary>
    ''' The subproject list files are written directly as Int32 lists, then loaded and converted
    ''' through the selection window.
    ''' </summary>
    <Fact>
    Public Sub LoadingASubprojectSelectsItsPosts_AndInfoConversionsUrlListAndFolderFollowIt()
        Dim sData As String = s_OpenGarden()
        Dim sSub As String = sData & "garden/subprojects/"
        WriteIds(sSub & "alice.dat", 1, 3)
        Dim sInfo As String = ""
        ' Select Subproject: a click on a list loads it and closes the window.
        dOnModal(GetType(frmSubProjectSelection)) = Sub(frm) CType(frm, frmSubProjectSelection).lstSubProjects.Text = "alice.dat"
        ' Setting the list's text in the script loads alice.dat: items 1 and 3.
        Run(Sub() mdiMain.DefInstance.mnuRegisterSubsetOfItemsToUse_Click(Nothing, EventArgs.Empty))
        Assert.True(bgSubProjectSelected)
        Assert.Equal("alice", sgSubProjectName)
        Assert.Equal(2, igSubProjectItemsCount)
        ' The array is indexed by item ID, and -1 marks a selected post. Alice's items 1 and 3 are
        ' -1, items 2 and 4 are 0, and index 0 stays 0.
        Assert.Equal({0, -1, 0, -1, 0}, igSubProjectItemSelected)
        Assert.Equal("Subproject: alice", frmSearch.DefInstance.lblSubProject.Text)
        ' Manage: info, item list to feed list and back, the feed URLs, another folder.
        dOnModal(GetType(frmSubProjectSelection)) = Sub(frm)
                                                        Dim s As frmSubProjectSelection = CType(frm, frmSubProjectSelection)
                                                        s.lstSubProjects.Text = "alice.dat"
                                                        Press(s.cmdInfo)
                                                        sInfo = s.txtInfo.Text
                                                        Press(s.cmdConvertItemList)
                                                        s.lstFeedLists.Text = "alice.dat"
                                                        Press(s.cmdConvertFeedList)
                                                        Press(s.cmdListFeedURLs)
                                                        Press(s.cmdChangeSubprojectFolder)
                                                        Press(s.cmdCancel)
                                                    End Sub
        ' One answer for each dialog in the order the presses show them: the feed-list name, OK,
        ' the item-list name, the URL report path, a file inside the other folder, and OK.
        TestDialogs.Answer(sSub & "feedlists/alice", "OK", sSub & "alice items", sData & "garden/reports/alice urls.txt", sRoot & "other/dummy.txt", "OK")
        ' The other folder must exist before the change-folder dialog returns a file from it.
        Directory.CreateDirectory(sRoot & "other")
        Run(Sub() mdiMain.DefInstance.mnuSubprojectsManage_Click(Nothing, EventArgs.Empty))
        ' The info gives the name, the kind of list, the count, then a row per day with the number
        ' of feeds and items. Alice has one post on each day.
        Assert.Equal("alice" & vbCrLf & "Item list subproject" & vbCrLf & "2 items selected" & vbCrLf & "Feeds Items Day" & vbCrLf & " 1 1 2013.5.30" & vbCrLf & " 1 1 2013.5.31", sInfo)
        ' Items 1 and 3 are both from feed 1, so the feed list holds just 1. Converting back gives
        ' both items.
        Assert.Equal("1", s_Ids(sSub & "feedlists/alice.dat"))
        Assert.Equal("1,3", s_Ids(sSub & "alice items.dat"))
        Assert.Equal({"Feed ID" & vbTab & "Feed URL", "1" & vbTab & "alice"}, File.ReadAllLines(sData & "garden/reports/alice urls.txt"))
        Assert.Equal(sRoot & "other", sgSubprojectFolder)
        Assert.True(Directory.Exists(sRoot & "other/feedlists"))
        ' A feed list kept apart from the items, with no subproject selected and no per-day counts.
        WriteIds(sSub & "feedlists/bob.dat", 2)
        bgSubProjectSelected = False
        Run(Sub() LoadSelectedSubprojectFeedIDsFromFile(sSub & "feedlists/bob.dat", -1))
        Assert.Contains("Error - no subproject selected", TestDialogs.Seen)
        Assert.False(File.Exists(sSub & "feedlists/bob.dat.perday.da1"))
    End Sub

    ''' <summary>
    ''' Copy a to b, rename b to c, delete c (confirmed Yes), then keep only the posts of a from the
    ''' second date onwards.
    ''' </summary>
    <Fact>
    Public Sub SubprojectsAreCopiedRenamedDeletedAndLimitedToDates()
        Dim sData As String = s_OpenGarden()
        Dim sSub As String = sData & "garden/subprojects/"
        WriteIds(sSub & "a.dat", 1, 2, 3)
        dOnModal(GetType(frmSubProjectSelection)) = Sub(frm)
                                                        Dim s As frmSubProjectSelection = CType(frm, frmSubProjectSelection)
                                                        s.lstSubProjects.Text = "a.dat"
                                                        Press(s.cmdCopy)
                                                        s.lstSubProjects.Text = "b.dat"
                                                        Press(s.cmdRename)
                                                        s.lstSubProjects.Text = "c.dat"
                                                        Press(s.cmdDelete)
                                                        s.lstSubProjects.Text = "a.dat"
                                                        ' Index 1 is the second of the project's two days,
                                                        ' 31 May. Of a's posts 1, 2 and 3, only 3 falls on
                                                        ' that day; post 4 does too, but it is not in a.
                                                        s.cboFirstDate.SelectedIndex = 1
                                                        Press(s.cmdDateRestriction)
                                                        Press(s.cmdCancel)
                                                    End Sub
        ' The copy's name is typed with its extension, the new name without.
        TestDialogs.Answer(sSub & "b.dat", "OK", sSub & "c", "OK", "Yes", "OK", sSub & "late", "OK")
        Run(Sub() mdiMain.DefInstance.mnuSubprojectsManage_Click(Nothing, EventArgs.Empty))
        Assert.Equal("1,2,3", s_Ids(sSub & "a.dat"))
        Assert.False(File.Exists(sSub & "b.dat"))
        Assert.False(File.Exists(sSub & "c.dat"))
        ' The copy was named with ".dat" typed in, and the result holds no doubled extension.
        Assert.False(File.Exists(sSub & "b.dat.dat"))
        Assert.Equal("3", s_Ids(sSub & "late.dat"))
        Assert.Equal("late", sgSubProjectName)
    End Sub

    ''' <summary>
    ''' Presets, calendar dates and grouping rules of the indexing options window, each run on a
    ''' newly built window.
    ''' </summary>
    <Fact>
    Public Sub IndexingOptionsWindowTakesPresetsAndCalendarDates_AndOkWritesTheOptionsFile()
        Dim sData As String = s_OpenGarden()
        Dim bLocked As Boolean
        Dim sFirstDate As String = ""
        dOnModal(GetType(frmIndexingOptions)) = Sub(frm)
                                                    Dim o As frmIndexingOptions = CType(frm, frmIndexingOptions)
                                                    ' Read before any press, while the window shows the
                                                    ' state of a project that is already indexed.
                                                    bLocked = Not o.optPorterWordStemming.Enabled
                                                    Press(o.cmdShowAdvancedOptions)
                                                    Press(o.chkSetSpinn3rOptions)
                                                    CallOn(o, "txtFirstDate_Click", Nothing, EventArgs.Empty)
                                                    ' Clicking the date box opens the calendar, and
                                                    ' picking a date writes it back in day/month/year
                                                    ' form.
                                                    o.mcdCalendarPick.SetDate(New Date(2013, 5, 31))
                                                    sFirstDate = o.txtFirstDate.Text
                                                    Press(o.cmdOK)
                                                End Sub
        Run(Sub() mdiMain.DefInstance.mnuChangeIndexingOptions_Click(Nothing, EventArgs.Empty))
        ' The project is indexed, so its word options can no longer change.
        Assert.True(bLocked)
        Assert.StartsWith("31/05/2013", sFirstDate)
        Dim sOptions As String = File.ReadAllText(sData & "garden/indexing options.txt")
        ' The preset turns off including # and @ at the start of words. OK writes that into the
        ' project's options file and sets the global.
        Assert.Contains("IncludeHashAtAtWordStart" & vbTab & "false", sOptions)
        Assert.False(bgIncludeAtAndHashAtWordStart)
        Assert.True(bgFilterNonASCIIFromTimeSeriesFile)
        Assert.True(bgFilterOutDuplicateItems)
        ' Minutes saved before give way to another grouping chosen; a comments project is grouped
        ' by day even when hour grouping was saved.
        igSplitDataByMinutes = 15
        frmIndexingOptions.DefInstance = Nothing
        dOnModal(GetType(frmIndexingOptions)) = Sub(frm)
                                                    CType(frm, frmIndexingOptions).optGroupByMonth.Checked = True
                                                    Press(CType(frm, frmIndexingOptions).cmdOK)
                                                End Sub
        Run(Sub() mdiMain.DefInstance.mnuChangeIndexingOptions_Click(Nothing, EventArgs.Empty))
        Assert.Equal(0, igSplitDataByMinutes)
        Assert.True(bgSplitByMonth)
        ' A raw file whose name contains "comments" makes the project a comments project. Then OK
        ' clears the saved hour grouping.
        WriteFiles(sData & "garden/raw data", "a comments.txt", "x")
        bgSplitDataByHour = True
        bgSplitByMonth = False
        frmIndexingOptions.DefInstance = Nothing
        dOnModal(GetType(frmIndexingOptions)) = Sub(frm) Press(CType(frm, frmIndexingOptions).cmdOK)
        Run(Sub() mdiMain.DefInstance.mnuChangeIndexingOptions_Click(Nothing, EventArgs.Empty))
        Assert.False(bgSplitDataByHour)
    End Sub

    <Fact>
    Public Sub ConversionOptionsWindowTakesPresetsAndCalendarDates_AndOkSetsWhatTheImportReads()
        s_Start()
        Dim o As New frmMozdehConversionOptions
        ' JK files in the input folder: a tweet row whose third field is empty.
        WriteFiles(sRoot & "jk", "a.txt", "h/na|b||d|e|f|tweet/n")
        o.sgInputDataFolder = sRoot & "jk"
        Run(Sub()
                o.Show()
                ' The input folder must be set before this call, since the reformat reads the
                ' files in it.
                CallOn(o, "ReformatJkDataFilesIfNecessary")
                CallOn(o, "cmdTripAdvisorSettings_Click", Nothing, EventArgs.Empty)
                CallOn(o, "txtFirstDate_Click", Nothing, EventArgs.Empty)
                o.mcdCalendarPick.SetDate(New Date(2023, 1, 5))
                CallOn(o, "txtLastDate_Click", Nothing, EventArgs.Empty)
                o.mcdCalendarPick.SetDate(New Date(2023, 1, 7))
                o.optTextsPerUserWeekly.Checked = True
                o.txtTweetAuthorCol.Text = "12"
                o.txtAuthorIDorURLCol.Text = "-1"
                o.chkFilterByYear.Checked = False
                Click(o, "cmdOK_Click")
            End Sub)
        Assert.Equal({"h", "a" & vbTab & "b" & vbTab & vbTab & "d" & vbTab & "b-e" & vbTab & "f" & vbTab & "tweet"}, File.ReadAllLines(sRoot & "jk/a.txt"))
        ' The column numbers set by the TripAdvisor settings button.
        Assert.Equal({"9", "14", "20", "16", "13", "17"}, {o.txtTweetLabelCol.Text, o.txtTweetDateCol.Text, o.txtTweetTextCol.Text, o.txtExtraInfoCol1.Text, o.txtExtraInfoCol2.Text, o.txtTweetRetweetCol.Text})
        Assert.True(o.optFilterIdenticalTweetsFromSameTweeter.Checked)
        Assert.Equal(New Date(2023, 1, 5), o.dgStartDate)
        ' The last date picked was 7 January, and the end date held is the day after it, 8
        ' January.
        Assert.Equal(New Date(2023, 1, 8), o.dgEndDate)
        Assert.Equal(2, o.igPickOneTextAtRandomPerPeriod)
        ' With year filtering unticked, both year boxes read 0.
        Assert.Equal({"0", "0"}, {o.txtFirstYear.Text, o.txtLastYear.Text})
        ' An empty author ID column takes the author name column.
        Assert.Equal("12", o.txtAuthorIDorURLCol.Text)
        Run(Sub() o.Dispose())
    End Sub

    <Fact>
    Public Sub ExitAndClosingTheMainWindowAskFirst_AndNoKeepsTheProgramRunning()
        s_Start()
        ' A two-element spam flag array, so a spam list is present when the close is asked about.
        bgItemIsSpam = New Boolean(1) {}
        Dim e As New FormClosingEventArgs(CloseReason.UserClosing, False)
        Run(Sub()
                ' Both questions, from Exit and from the closing event, are answered No.
                TestDialogs.Answer("No", "No")
                mdiMain.DefInstance.mnuExit_Click(Nothing, EventArgs.Empty)
                CallOn(mdiMain.DefInstance, "mdiMain_FormClosing", Nothing, e)
            End Sub)
        Assert.Equal(2, TestDialogs.Seen.Count)
        Assert.All(TestDialogs.Seen, Sub(s) Assert.Equal("Are you sure you want to close?" & vbCrLf & "Don't close if you have unsaved spam list changes!!", s))
        ' No to the closing question cancels the close, so the main window stays undisposed.
        Assert.True(e.Cancel)
        Assert.False(mdiMain.DefInstance.IsDisposed)
    End Sub

    <Fact>
    Public Sub TestWindowParsesDownloadedFeedsIntoTheirItems_IgnoringItemsOutsideTheCollectionDays()
        s_Start()
        ' Three items: one dated now (in invariant English format), one dated 2006 and one with no
        ' date. The 2006 item falls outside the collection days.
        WriteFiles(sRoot & "feeds", "news.xml", "<rss><channel><title>News</title><item><title>Today</title><pubDate>" & Now.ToString("ddd, dd MMM yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " GMT</pubDate></item>" &
                   "<item><title>Old</title><pubDate>Mon, 02 Jan 2006 10:00:00 GMT</pubDate></item><item><title>Undated</title></item></channel></rss>")
        Dim t As New frmTest
        Run(Sub()
                TestDialogs.Answer(sRoot & "feeds")
                Click(t, "cmdParseDownloadedRSSFeeds_Click")
            End Sub)
        Dim sItems() As String = CType(GetType(frmTest).GetField("sgFeed2Item", BF).GetValue(t), String())
        ' Two items are kept, at indices 1 and 2 of the private array, with today's item first and
        ' the undated one kept as it was written.
        Assert.Equal(2, CInt(GetType(frmTest).GetField("igFeed2Count", BF).GetValue(t)))
        Assert.StartsWith("<item><title>Today</title>", sItems(1))
        Assert.Equal("<item><title>Undated</title></item>", sItems(2))
        Run(Sub() t.Dispose())
    End Sub

    ' ---- Rules ----

    <Fact>
    Public Sub IniGivesTheDataFolderAfterItsHeading_FallingBackToMozDataBesideTheProgram()
        Dim sData As String = s_Start()
        ' Text before the heading is skipped, and the folder after the heading does not exist. So
        ' the data folder falls back to moz_data in the program folder, which is sRoot here, with
        ' vocabularies inside it.
        File.WriteAllText(sRoot & "RSSMonitor.ini", "anything" & vbCrLf & "[Data Files Location]" & vbCrLf & sRoot & "gone\" & vbCrLf)
        Run(Sub() frm_Wizard())
        Assert.Equal(sRoot & "moz_data\", sgRSSDataFolder)
        Assert.Equal(sRoot & "moz_data\vocabularies", sgVocabularyFolder)
        Directory.CreateDirectory(sRoot & "here")
        ' An ini naming a folder that exists is used as written, including its trailing backslash.
        File.WriteAllText(sRoot & "RSSMonitor.ini", "[Data Files Location]" & vbCrLf & sRoot & "here\" & vbCrLf)
        Run(Sub() frm_Wizard())
        Assert.Equal(sRoot & "here\", sgRSSDataFolder)
    End Sub

    <Fact>
    Public Sub AFolderIsAProjectWhenItHoldsAnyProjectFileOrFolder_ButNotTheProgramsOwnOrUnderscoredOnes()
        Dim sData As String = s_Start()
        For Each sMark As String In {"_Temp", "raw data", "latest feed", "time series", "time series date sorted", "daily index", "complete binary items", "complete index"}
            ' Each marker folder makes its parent "p marker" a project, "_Temp" included, because
            ' it is the parent's name that is judged.
            Directory.CreateDirectory(sData & "p " & sMark & "/" & sMark)
        Next
        ' about.txt and rssindex.txt each mark a project. A folder whose name starts with "_", the
        ' vocabularies folder and a folder with only a readme are not listed.
        WriteFiles(sData, "p about/about.txt", "x", "p rssindex/rssindex.txt", "x", "_hidden/rssindex.txt", "x", "vocabularies/about.txt", "x", "notes/readme.txt", "x")
        Dim f As frmWizard = Nothing
        Run(Sub() f = frm_Wizard())
        ' Sorted ordinally, so "_" falls before letters whatever the culture.
        Assert.Equal({"p _Temp", "p about", "p complete binary items", "p complete index", "p daily index", "p latest feed", "p raw data", "p rssindex", "p time series", "p time series date sorted"},
                     f.lstProjects.Items.Cast(Of String).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray)
    End Sub

    <Fact>
    Public Sub MergeIntersectAndInvertCombineItemAndFeedListsFromDatAndTextFiles()
        Dim sData As String = s_OpenGarden()
        Dim sSub As String = sData & "garden/subprojects/"
        ' a = {1,2}, b = {2,3}, d = {4}, and the feed list f = {1} out of feeds 1 and 2.
        WriteIds(sSub & "a.dat", 1, 2)
        WriteIds(sSub & "b.dat", 2, 3)
        WriteIds(sSub & "d.dat", 4)
        WriteIds(sSub & "feedlists/f.dat", 1)
        Dim iInUseAfterNoCommonItems() As Integer = Nothing
        dOnModal(GetType(frmSubProjectSelection)) = Sub(frm)
                                                        Dim s As frmSubProjectSelection = CType(frm, frmSubProjectSelection)
                                                        ' Two merges: a with b, and a with tomato.txt chosen
                                                        ' through the browse entry. Both give {1,2,3},
                                                        ' because tomato.txt holds 1 and 3.
                                                        For Each sPair As String() In {New String() {"a.dat", "b.dat"}, New String() {"a.dat", "[Browse for a text-based or different subproject item list file]"}}
                                                            s.lstSubProjects.Text = sPair(0)
                                                            Press(s.cmdAdd)
                                                            s.lstSubProjects.Text = sPair(1)
                                                            Press(s.cmdAdd)
                                                        Next
                                                        ' Two intersections: a with b gives {2}, and a with
                                                        ' d gives nothing, which is reported and not saved.
                                                        For Each sPair As String() In {New String() {"a.dat", "b.dat"}, New String() {"a.dat", "d.dat"}}
                                                            s.lstSubProjects.Text = sPair(0)
                                                            Press(s.cmdIntersection)
                                                            s.lstSubProjects.Text = sPair(1)
                                                            Press(s.cmdIntersection)
                                                        Next
                                                        ' A copy taken right after the empty intersection.
                                                        ' It still shows a and b's result, item 2, in use.
                                                        iInUseAfterNoCommonItems = CType(igSubProjectItemSelected.Clone, Integer())
                                                        s.lstSubProjects.Text = "a.dat"
                                                        ' Inverting a over items 1 to 4 gives {3,4}.
                                                        ' Inverting f over feeds 1 and 2 gives {2}.
                                                        Press(s.cmdInvert)
                                                        s.lstFeedLists.Text = "f.dat"
                                                        Press(s.cmdInvert)
                                                        Press(s.cmdCancel)
                                                    End Sub
        ' One answer for each dialog, in the order the presses show them, with the save names
        ' given without ".dat".
        TestDialogs.Answer("OK", sSub & "a or b", "OK", "OK", sSub & "tomato.txt", sSub & "a or tomato", "OK",
                           "OK", sSub & "a and b", "OK", "OK", sSub & "a and d", "OK",
                           sSub & "not a", "OK", sSub & "feedlists/not f", "OK")
        Run(Sub() mdiMain.DefInstance.mnuSubprojectsManage_Click(Nothing, EventArgs.Empty))
        Assert.Equal("1,2,3", s_Ids(sSub & "a or b.dat"))
        Assert.Equal("1,2,3", s_Ids(sSub & "a or tomato.dat"))
        Assert.Equal("2", s_Ids(sSub & "a and b.dat"))
        Assert.False(File.Exists(sSub & "a and d.dat"))
        Assert.Contains("No common items! Result not saved.", TestDialogs.Seen)
        ' An intersection with nothing in common leaves the subproject in use as it was.
        Assert.Equal({0, 0, -1, 0, 0}, iInUseAfterNoCommonItems)
        Assert.Equal("3,4", s_Ids(sSub & "not a.dat"))
        Assert.Equal("2", s_Ids(sSub & "feedlists/not f.dat"))
        ' The last result loaded is in use: feed 2's posts.
        Assert.Equal({0, 0, -1, 0, -1}, igSubProjectItemSelected)
    End Sub
End Class
