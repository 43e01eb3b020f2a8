' Tests drive frmSearch the way a user would, but through reflection on its private handlers,
' against one small project that is built and indexed once per class run in a temporary folder.
' Each test calls frm_OpenSearch, which reopens that project with its globals reset and gives a
' new window, so state set by one test does not carry into the next. Window work runs inside
' TestDialogs.Ui, and replies for the prompts a step raises are given to TestDialogs.Answer
' beforehand. s_Search types a query, presses Enter and returns the sorted matching IDs. s_Report
' reads what a job wrote to the project's reports folder.
Imports System.Reflection

''' <summary>
''' Tests of the search window and the word analyses: each job run through frmSearch's own
''' handlers on a small indexed project, then the rules they rest on (query parsing, filters,
''' chi-square ranking, spam marking, co-word counting).
''' </summary>
Public Class SearchTests

    ''' <summary>
    ''' Root data folder of the shared project. It stays Nothing until MakeAndIndexProject first
    ''' runs, and the guard there uses that. Tests that write reports, spam lists or new projects
    ''' all write under this same folder.
    ''' </summary>
    Private Shared sData As String

    ''' <summary>
    ''' Fifteen posts by three authors (two female, one male; two labels; two countries) over three
    ''' days, indexed once for the class; posts 7, 8 and 15 are the same text, so 8 and 15 are
    ''' left blank by the index.
    ''' </summary>
    Private Shared Sub MakeAndIndexProject()
        ' Indexing happens once per class run. Later calls return here, and the caller reopens the
        ' project itself.
        If sData IsNot Nothing Then Return
        ' The Guid's "N" form has no hyphens, so each run gets a fresh folder that cannot clash
        ' with another run's.
        sData = Path.Combine(Path.GetTempPath(), "searchtest" & Guid.NewGuid.ToString("N"))
        Dim sProject As String = Path.Combine(sData, "p")
        ' The time series folder must exist before the day files are written into it. Save jobs
        ' write straight into the reports folder, so it is made now too.
        Directory.CreateDirectory(Path.Combine(sProject, "time series"))
        Directory.CreateDirectory(Path.Combine(sProject, "reports"))
        ' Tab-separated feed rows, one per author, numbered 1 to 3. The fourth field (fruit/veg)
        ' is what cboFeedTypeName filters on, the sixth (UK/US) what cboUserCountry filters on,
        ' and the short names match the gender lists written below.
        File.WriteAllText(Path.Combine(sProject, "rssindex.txt"),
            "1" & vbTab & "alice" & vbTab & "60" & vbTab & "fruit" & vbTab & "Alice Smith" & vbTab & "UK" & vbCrLf &
            "2" & vbTab & "bob" & vbTab & "60" & vbTab & "veg" & vbTab & "Bob Jones" & vbTab & "US" & vbCrLf &
            "3" & vbTab & "carol" & vbTab & "60" & vbTab & "fruit" & vbTab & "Carol White" & vbTab & "UK" & vbCrLf)
        ' One time series file per day, named from these strings with ".xml" added.
        Dim sDays() As String = {"2013.5.30", "2013.5.31", "2013.6.1"}
        ' Pairs of header and text. A header gives the item ID, the feed number, the date and
        ' time, and sometimes a "--><--Cites n" tail. Items 1, 3, 7 and 12 carry 3, 10, 1 and 5
        ' citations, which the filter test copies into igFeedItemCitations.
        Dim sPosts()() As String = {
            New String() {"1 1 30/05/2013 10:00:00--><--Cites 3", "red apple pie is lovely", "2 2 30/05/2013 11:00:00", "green apple tart is awful",
                          "3 3 30/05/2013 12:00:00--><--Cites 10", "red cherry pie for tea", "4 1 30/05/2013 13:00:00", "blue sky today",
                          "5 2 30/05/2013 14:00:00", "carrots and peas for tea"},
            New String() {"6 3 31/05/2013 09:00:00", "apple juice with breakfast", "7 2 31/05/2013 10:00:00--><--Cites 1", "buy cheap pills now",
                          "8 2 31/05/2013 10:30:00", "buy cheap pills now", "9 1 31/05/2013 12:30:00", "apple crumble and custard for tea",
                          "10 3 31/05/2013 15:00:00", "rain again today"},
            New String() {"11 1 01/06/2013 09:00:00", "sunny day for apple picking", "12 2 01/06/2013 10:00:00--><--Cites 5", "peas and beans in the garden",
                          "13 3 01/06/2013 11:00:00", "cherry blossom in the park", "14 1 01/06/2013 16:00:00", "apple pie again for tea",
                          "15 2 01/06/2013 17:00:00", "buy cheap pills now"}}
        For iDay = 0 To 2
            Dim sb As New Text.StringBuilder
            ' Step 2 walks the header/text pairs, so i is a header and i + 1 its text.
            For i = 0 To sPosts(iDay).Length - 1 Step 2
                ' Each post becomes an itemstart comment line holding its header, with the post's
                ' text on the next line. The Cites tail therefore sits inside that comment.
                sb.Append("<!--itemstart " & sPosts(iDay)(i) & "-->" & vbCrLf & sPosts(iDay)(i + 1) & vbCrLf)
            Next
            File.WriteAllText(Path.Combine(sProject, "time series", sDays(iDay) & ".xml"), sb.ToString)
        Next
        ' alice and carol (feeds 1 and 3) count as female and bob (feed 2) as male. The gender
        ' filter and the male-versus-female test depend on this split.
        File.WriteAllText(Path.Combine(sData, "Female Names.txt"), "alice" & vbCrLf & "carol" & vbCrLf)
        File.WriteAllText(Path.Combine(sData, "Male Names.txt"), "bob" & vbCrLf)
        ' The project globals must point at this project before IndexWholeProject runs.
        OpenProject()
        ' The tests expect matches from the last day (items 11 to 15), and those rest on this flag
        ' being set before indexing.
        bgIndexUpToLastDay = True
        IndexWholeProject(mdiMain.DefInstance, True)
    End Sub

    ''' <summary>Opens the project as frmWizard's OpenSelectedProject does, from a clean state.</summary>
    Private Shared Sub OpenProject()
        ' Folder globals keep the program's backslash form: the data and time series folders end
        ' in "\", and the project name carries its own "\". The reports, subprojects and ID
        ' folders have no trailing separator, so code that uses them adds one.
        sgRSSDataFolder = sData & "\"
        sgActiveProject = "p\"
        sgTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
        sgTimeSeriesDateSortedDirectory = sgRSSDataFolder & sgActiveProject & "time series date sorted\"
        sgReportsFolder = sgRSSDataFolder & sgActiveProject & "reports"
        sgSubprojectFolder = sgRSSDataFolder & sgActiveProject & "subprojects"
        sgItemAndFeedIDFolder = sgRSSDataFolder & sgActiveProject & "Item and Feed IDs"
        sgGenderFolder = sgRSSDataFolder & "_gender\"
        ' The video test switches the source to "TikTok videos", so every open sets it back.
        twitter.sgDataSource = "Twitter"
        ' Counts, arrays and loaded flags are cleared so everything below is read afresh from
        ' disk. Spam marks, emotion scores and citations set by an earlier test therefore cannot
        ' leak into this one.
        igOrderedTimeSeriesFileCount = 0
        igLastFeedItemIDUsed = 0
        igFeedOfItem = Nothing
        igFeedIndexItemList = Nothing
        igVocabItemCount = Nothing
        igVocabInComparisonCorpusCount = Nothing
        bgItemIsSpam = Nothing
        bgSubProjectSelected = False
        sgSubProjectName = ""
        bgFeedGenderLoaded = False
        bgEmoLoaded = False
        bgItemLengthsLoaded = False
        igFeedItemCitations = Nothing
        igMaxCitations = 0
        ' Loads run in this order: feeds, indexing options, time series arrays and file list,
        ' vocabulary, item-to-feed IDs, then citations.
        LoadFeedDataFromRssindex()
        LoadRSSIndexingOptionsFile(True, False)
        LoadTimeSeriesGlobalArrays(0)
        LoadTimeSeriesFileListIntoGlobalVariables(0)
        InitialiseVocabulary(sgRSSDataFolder & sgActiveProject & "vocabulary", 10000, False, False)
        ' On the very first open, before indexing, this ID file does not exist yet, so the load is
        ' skipped.
        If File.Exists(sgItemAndFeedIDFolder & "\ListOfFeedIDsOfAllItems.dat") Then LoadFeedIDsOfAllItemsFromFile()
        LoadGlobalCitationFile()
    End Sub

    ''' <summary>Indexes the project if need be, opens it and gives a fresh search window on it.</summary>
    Private Shared Function frm_OpenSearch() As frmSearch
        ' Clears dialog replies and the Seen record left by an earlier test.
        TestDialogs.Reset()
        Dim frm As frmSearch = Nothing
        TestDialogs.Ui(Sub()
                           ' On the first call this builds and indexes the project. OpenProject
                           ' then runs again in every case, so the globals reflect the finished
                           ' index.
                           MakeAndIndexProject()
                           OpenProject()
                           ' Disposing the old default instance makes DefInstance build a new
                           ' window. Filters, ticks and paging from an earlier test are therefore
                           ' gone.
                           frmSearch.DefInstance.Dispose()
                           frm = frmSearch.DefInstance
                           frm.InitialiseDateControlFromIndex()
                           ' Three results per page. The paging test and the "visible results"
                           ' spam count (2 + 3 = 5) both depend on this.
                           frm.txtNumberOfResultsToShow.Text = "3"
                       End Sub)
        Return frm
    End Function

    ''' <summary>Calls one of the window's own (private) event handlers.</summary>
    Private Shared Sub Handle(ByVal frm As frmSearch, ByVal sHandler As String, Optional ByVal e As EventArgs = Nothing, Optional ByVal oSender As Object = Nothing)
        ' The handler is found by name whether it is private or public. A misspelt name leaves m
        ' as Nothing, and the Invoke below then fails.
        Dim m As MethodInfo = GetType(frmSearch).GetMethod(sHandler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Try
            ' Handlers take (sender, e). A missing e becomes EventArgs.Empty and a missing sender
            ' stays Nothing.
            m.Invoke(frm, {oSender, If(e, EventArgs.Empty)})
        Catch ex As TargetInvocationException
            ' Rethrows the handler's own exception, so a failing test reports it rather than the
            ' reflection wrapper.
            Throw ex.InnerException
        End Try
    End Sub

    ''' <summary>Types a query and presses Enter in the query box; returns the matching item IDs, sorted.</summary>
    Private Shared Function s_Search(ByVal frm As frmSearch, ByVal sQuery As String) As String
        frm.txtSearch.Text = sQuery
        ' ChrW(13) is the Enter key, which makes the query box run the search.
        Handle(frm, "txtSearch_KeyPress", New KeyPressEventArgs(ChrW(13)))
        Dim lst As New List(Of Integer)
        ' igMatchingItemID is 1-based and runs up to igMatchingItemIDCount. Sorting afterwards
        ' keeps the returned string independent of the window's sort order.
        For i = 1 To frm.igMatchingItemIDCount : lst.Add(frm.igMatchingItemID(i)) : Next
        lst.Sort()
        Return String.Join(",", lst)
    End Function

    Private Shared Function s_Report(ByVal sName As String) As String
        Return File.ReadAllText(Path.Combine(sData, "p", "reports", sName))
    End Function

    ''' <summary>A new file in a temporary folder, in the program's own path form.</summary>
    Private Shared Function s_TempFile(ByVal sName As String, Optional ByVal sText As String = Nothing) As String
        ' Every call makes its own folder, so the same file name (for example words.txt in the
        ' WATA test) can be used twice without clashing.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "searchtestfiles" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sFolder)
        ' Without text only the path is returned, for files that the program itself creates, such
        ' as the .net output.
        If sText IsNot Nothing Then File.WriteAllText(Path.Combine(sFolder, sName), sText)
        Return Path.Combine(sFolder, sName)
    End Function

    ''' <summary>Opening the reports folder warns once a run where no file browser is at hand: this takes that warning first.</summary>
    Private Shared Sub TakeReportsFolderWarning()
        ' ViewReports raises the folder warning here. The Reset afterwards clears that warning
        ' from Seen, along with any replies, before the test sets its own.
        TestDialogs.Ui(Sub() ViewReports())
        TestDialogs.Reset()
    End Sub

    ''' <summary>
    ''' apple matches items 1, 2, 6, 9, 11 and 14, two on each day. With 3 per page that gives pages
    ''' 1,2,6 and 9,11,14, and sorting by date descending puts 14,11,9 first.
    ''' </summary>
    <Fact>
    Public Sub SearchListsMatchesPageByPageWithChartsAndSummary()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim sRows As New List(Of String)
        Dim sIds As String = ""
        Dim bPaging As New List(Of Boolean)
        TestDialogs.Ui(Sub()
                           sIds = s_Search(frm, "apple")
                           ' Skip(1) passes over the list's first row. The first 6 characters of
                           ' each later row are the zero-padded item ID.
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                           ' Moving to page 2 (the last) turns Next off and Previous on. Going
                           ' back to page 1 reverses both, giving False, True, True, False.
                           Handle(frm, "cmdNext_Click")
                           bPaging.AddRange({frm.cmdNext.Enabled, frm.cmdPrevious.Enabled})
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                           Handle(frm, "cmdPrevious_Click")
                           bPaging.AddRange({frm.cmdNext.Enabled, frm.cmdPrevious.Enabled})
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                           ' Changing the sort choice alone redraws the list, with no handler
                           ' called from the test.
                           frm.cboSortBy.SelectedItem = "Date (descending)"
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                       End Sub)
        Assert.Equal("1,2,6,9,11,14", sIds)
        Assert.StartsWith("6 matches out of 15", frm.Text)
        Assert.Equal({"000001|000002|000006", "000009|000011|000014", "000001|000002|000006", "000014|000011|000009"}, sRows.ToArray)
        ' Next is off on the last page and Previous on the first.
        Assert.Equal({False, True, True, False}, bPaging.ToArray)
        ' The time series chart has one point per day with matches: 2, 2 and 2.
        Assert.Equal({2.0, 2.0, 2.0}, frm.chtRetweets.Series(0).Points.Select(Function(p) p.YValues(0)).ToArray)
    End Sub

    ''' <summary>
    ''' custard is only in item 9, written by feed 1 (alice, Alice Smith, UK), so the snippet shows
    ''' that feed's full name and country with the post's text.
    ''' </summary>
    <Fact>
    Public Sub ClickingAResultShowsThePostAndItsAuthor()
        Dim frm As frmSearch = frm_OpenSearch()
        TestDialogs.Ui(Sub()
                           s_Search(frm, "custard")
                           ' Row 0 is the first list row, so index 1 selects the single result.
                           frm.lstFeedItems.SelectedIndex = 1
                       End Sub)
        Assert.Contains("Tweeter 1 Info", frm.txtSnippet.Text)
        Assert.Contains("Alice Smith From: UK", frm.txtSnippet.Text)
        Assert.Contains("Tweet #9", frm.txtSnippet.Text)
        Assert.Contains("apple crumble and custard for tea", frm.txtSnippet.Text)
        ' In video mode a short-video link names the user (feed topic) of the video's own post (5, feed 2).
        TestDialogs.Ui(Sub()
                           twitter.sgDataSource = "TikTok videos"
                           YouTubeV3.sgYouTubeV3IdList = {"", "v1"}
                           YouTubeV3.sgYouTubeV3IdTitle = {"", "t"}
                           ' One slot per item, 0 to 15, with slot 0 unused because item IDs start
                           ' at 1.
                           YouTubeV3.igYouTubeCommentVideoID = New Integer(15) {}
                           YouTubeV3.igYouTubeCommentVideoID(5) = 1
                           frm.chkSearchByVideo.Checked = True
                           ' Points displayed row 1 at item 1 before the selection is redrawn.
                           frm.igDisplayedListRSSItemID(1) = 1
                           ' A ListBox raises its selection event only on a change, so the index
                           ' moves to 0 and back to 1 to redraw row 1 in video mode.
                           frm.lstFeedItems.SelectedIndex = 0
                           frm.lstFeedItems.SelectedIndex = 1
                       End Sub)
        Assert.StartsWith("https://www.tiktok.com/@veg/video/v1?lang=en", frm.txtSnippet.Text)
    End Sub

    ''' <summary>
    ''' Traced on the texts: apple -pie drops 1 and 14, leaving 2,6,9,11. red and pie is 1,3. The
    ''' phrase "apple pie" occurs in 1 and 14 only. apple or cherry, and red, gives 1,3. tea is
    ''' 3,5,9,14, and dropping pie (3,14) and custard (9) leaves 5. [2-3] keeps the apple items of
    ''' days 2 and 3, with or without a space before it. cher* stands only for cherry, in 3 and 13.
    ''' </summary>
    <Fact>
    Public Sub QueriesTakeWordsPhrasesBracketsExclusionsWildcardsAndDays()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim sQueries() As String = {"apple -pie", "red and pie", """apple pie""", "(apple or cherry) and red", "tea -pie -custard", "apple [2-3]", "apple[2-3]", "apple", "cher*"}
        Dim sHits As New List(Of String)
        TestDialogs.Ui(Sub()
                           For Each q In sQueries
                               sHits.Add(s_Search(frm, q))
                           Next
                       End Sub)
        Assert.Equal({"2,6,9,11", "1,3", "1,14", "1,3", "5", "6,9,11,14", "6,9,11,14", "1,2,6,9,11,14", "3,13"}, sHits.ToArray)
        ' The wildcard is offered for expansion, and the query box shows the words it stands for.
        Assert.Contains(TestDialogs.Seen, Function(s) s.Contains("Replace cher* with 1 words"))
        Assert.Equal("cherry", frm.txtSearch.Text.Trim)
    End Sub

    <Fact>
    Public Sub EachFilterNarrowsTheMatchesAndRunsTheSearchAgain()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim sHits As New List(Of String)
        Dim bCancel As Boolean
        TestDialogs.Ui(Sub()
                           ' Every item gets strength 1 except item 1 (positive 3) and item 2
                           ' (negative 4). Only those two pass a minimum of 3 negative or 2
                           ' positive.
                           ReDim igItemPosEmo(15) : ReDim igItemNegEmo(15)
                           For i = 1 To 15 : igItemPosEmo(i) = 1 : igItemNegEmo(i) = 1 : Next
                           igItemPosEmo(1) = 3 : igItemNegEmo(2) = 4
                           ' The flag marks these arrays as loaded for the window.
                           bgEmoLoaded = True
                           ' Indexed by item ID: items 1, 3 and 12 have at least 3 citations,
                           ' while item 7 has only 1.
                           igFeedItemCitations = {0, 3, 0, 10, 0, 0, 0, 1, 0, 0, 0, 0, 5, 0, 0, 0}
                           igMaxCitations = 10
                           ' An empty query with no filters matches all 15 items.
                           sHits.Add(s_Search(frm, ""))
                           Dim aFilters() As Action = {
                               Sub() frm.cboFeedTypeName.Text = "veg",
                               Sub() frm.cboGender.Text = "Female",
                               Sub() frm.cboUserCountry.Text = "US",
                               Sub() frm.txtMinCitations.Text = "3",
                               Sub() frm.txtURLPart.Text = "carol",
                               Sub() frm.txtMinNeg.Text = "3",
                               Sub() frm.txtMinPos.Text = "2",
                               Sub() frm.chkFilterOutDuplicates.Checked = True}
                           For Each a In aFilters
                               ' Each filter is judged alone: ResetSearchParameters and an empty
                               ' search clear the previous filter first. veg and US both give
                               ' bob's items; Female gives feeds 1 and 3; carol gives feed 3's
                               ' items 3,6,10,13; dropping duplicates leaves out only 15.
                               frm.ResetSearchParameters()
                               s_Search(frm, "")
                               a()
                               sHits.Add(s_Search(frm, ""))
                           Next
                           ' Sentiment strengths run from 1 to 5.
                           frm.txtMaxPos.Text = "7"
                           Dim e As New ComponentModel.CancelEventArgs
                           Handle(frm, "txtSentiment_Validating", e, frm.txtMaxPos)
                           bCancel = e.Cancel
                       End Sub)
        Assert.Equal({"1,2,3,4,5,6,7,8,9,10,11,12,13,14,15", "2,5,7,8,12,15", "1,3,4,6,9,10,11,13,14", "2,5,7,8,12,15", "1,3,12", "3,6,10,13", "2", "1", "1,2,3,4,5,6,7,8,9,10,11,12,13,14"}, sHits.ToArray)
        Assert.True(bCancel)
    End Sub

    ''' <summary>
    ''' tea matches items 3, 5, 9 and 14, and apple matches six. Each random-sample file has one
    ''' more non-empty line than the sample size: 3, 4 and 5 lines for 2, 3 and 4 texts.
    ''' </summary>
    <Fact>
    Public Sub SaveTabWritesTextsFrequenciesAndANewProjectFromTheMatches()
        Dim frm As frmSearch = frm_OpenSearch()
        TakeReportsFolderWarning()
        ' Gives the file name asked for when the first search saves all its texts.
        TestDialogs.Answer("all.txt")
        Dim bRunsAgain As Boolean
        TestDialogs.Ui(Sub()
                           frm.txtSearch.Text = "apple"
                           frm.chkSaveToFile.Checked = True
                           Handle(frm, "cmdSearch_Click")
                           ' Replies to the prompts of the next Search call, which writes the word
                           ' and match frequency files.
                           TestDialogs.Answer("OK", "No")
                           frm.chkSaveWordFreqs.Checked = True
                           frm.chkMakeListOfMatchFrequencies.Checked = True
                           frm.Search(False)
                           frm.chkSaveWordFreqs.Checked = False
                           frm.chkMakeListOfMatchFrequencies.Checked = False
                           frm.txtSearch.Text = "tea"
                           frm.txtRandomTweetsToSave.Text = "2"
                           frm.chkSaveToFileRandom.Checked = True
                           frm.chkSaveToFile.Checked = True
                           frm.chkMakeNewProjectFromItems.Checked = True
                           frm.Search(False)
                           ' The same search with a new count runs again and saves a new sample.
                           frm.chkSaveToFile.Checked = False
                           frm.chkMakeNewProjectFromItems.Checked = False
                           frm.txtRandomTweetsToSave.Text = "3"
                           ' Read right after the count changes from 2 to 3. It must be True so
                           ' that the same query counts as changed and Search runs again.
                           bRunsAgain = frm.bgParameterChange
                           frm.Search(False)
                           ' Saving a sample again under the same name replaces the file, also when
                           ' the sample is all the matches.
                           frm.Search(False)
                           frm.txtRandomTweetsToSave.Text = "4"
                           frm.Search(False)
                           frm.Search(False)
                       End Sub)
        Dim sAllTexts As String = s_Report("all.txt")
        For Each sText In {"red apple pie is lovely", "green apple tart is awful", "apple pie again for tea"}
            Assert.Contains(sText, sAllTexts)
        Next
        ' cherry is only in items 3 and 13, neither of which mentions apple.
        Assert.DoesNotContain("cherry", sAllTexts)
        ' Word frequencies: "pie" is in 3 texts, 2 of them matches.
        Assert.Contains(vbLf & "pie" & vbTab & "3" & vbTab & "2" & vbTab & "2", s_Report("apple__freqs.txt"))
        Assert.Contains("Frequency" & vbTab & "First seen" & vbTab & "Text", s_Report("apple__ItemFreqs.txt"))
        Assert.Equal(3, s_Report("tea__Rand 2 Texts.txt").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
        Assert.True(bRunsAgain)
        Assert.Equal(4, s_Report("tea__Rand 3 Texts.txt").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
        Assert.Equal(5, s_Report("tea__Rand 4 Texts.txt").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
        ' With both boxes ticked, the full results file holds all 4 tea texts.
        Dim sTeaTexts As String = s_Report("tea__AllTexts.txt")
        For Each sText In {"red cherry pie for tea", "carrots and peas for tea", "apple crumble and custard for tea", "apple pie again for tea"}
            Assert.Contains(sText, sTeaTexts)
        Next
        ' The new project holds the 4 tea texts and their 3 authors only.
        Assert.Contains("with 4 matching tweets", File.ReadAllText(Path.Combine(sData, "p.tea", "about.txt")))
        ' The tea items were written by all three feeds (3 by carol, 5 by bob, 9 and 14 by alice),
        ' hence 3 feed rows.
        Assert.Equal(3, File.ReadAllLines(Path.Combine(sData, "p.tea", "rssindex.txt")).Length)
    End Sub

    ''' <summary>
    ''' tea is in items 3, 5, 9 and 14 only, so it has 100% of matches and 0% of the rest. for is
    ''' also in item 11. The reference file's first row gives its text total, and the next two rows
    ''' give tea and for, so 2 words are loaded.
    ''' </summary>
    <Fact>
    Public Sub MiningAssociationsRanksWordsByChiSquareAgainstTheRestOrAReferenceSet()
        Dim frm As frmSearch = frm_OpenSearch()
        TakeReportsFolderWarning()
        Dim sProject As String = "", sReference As String = ""
        Dim sReferenceSet As String = s_TempFile("reference.txt", "Texts" & vbTab & "1000" & vbLf & "tea" & vbTab & "10" & vbLf & "for" & vbTab & "500" & vbLf)
        ' Answers the file prompt of cmdLoadWordFrequencyReferenceSet_Click.
        TestDialogs.Answer(sReferenceSet)
        TestDialogs.Ui(Sub()
                           frm.txtSearch.Text = "tea"
                           Handle(frm, "cmdWordFrequenciesForAllMatches_Click")
                           ' The first run, before any reference set is loaded, compares the
                           ' matches with the project's other texts.
                           sProject = frm.txtWordFrequencyOfMatches.Text
                           Handle(frm, "cmdLoadWordFrequencyReferenceSet_Click")
                           Handle(frm, "cmdWordFrequenciesForAllMatches_Click")
                           sReference = frm.txtWordFrequencyOfMatches.Text
                           ' Drops the loaded reference counts before the daily run.
                           igVocabInComparisonCorpusCount = Nothing
                           frm.WordFrequenciesForDailyMatches()
                       End Sub)
        Dim sRows() As String = sProject.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.StartsWith("Word", sRows(0))
        ' "tea" is in all 4 matches and no other text; "for" is in the 4 and in 1 other text.
        Assert.StartsWith("tea", sRows(1))
        Assert.StartsWith("for", sRows(2))
        Assert.Equal({"100.0%", "0.0%", "4", "4"}, sRows(1).Split(vbTab).Skip(1).Take(4).ToArray)
        Assert.Contains("GenPc", sReference)
        Assert.Contains(TestDialogs.Seen, Function(s) s.StartsWith("Reference set loaded: 2 words"))
        Dim sTeaRow As String = sReference.Split({vbCrLf}, StringSplitOptions.None).First(Function(r) r.StartsWith("tea "))
        Assert.Equal("10", sTeaRow.Split(vbTab)(5))
        ' Each of the three days has a tea match (items 3 and 5, item 9, item 14).
        Assert.Equal(3, Directory.GetFiles(Path.Combine(sData, "p", "reports"), "Mine Assoc*d*_*.txt").Length)
    End Sub

    <Fact>
    Public Sub CowordComparisonCountsTheWordsOfEachQuerysMatches()
        Dim frm As frmSearch = frm_OpenSearch()
        TakeReportsFolderWarning()
        Dim bEnabled As Boolean
        TestDialogs.Answer("Assoc.txt")
        TestDialogs.Ui(Sub()
                           ' A minimum of 1 and a maximum of 10000 let every word of these short
                           ' texts be counted.
                           frm.txtMinFreqForWordCounts.Text = "1"
                           frm.txtMaxFreqForWordCounts.Text = "10000"
                           ' Spaces and the trailing comma are in the list on purpose. The reports
                           ' name only apple and tea, so the entries are trimmed and the empty one
                           ' is ignored.
                           frm.txtCowordList.Text = " apple , tea ,"
                           bEnabled = frm.cmdCalculateCowordFrequencies.Enabled
                           Handle(frm, "cmdCalculateCowordFrequencies_Click")
                       End Sub)
        Assert.True(bEnabled)
        ' "pie" is in 2 of the 6 apple texts and 2 of the 4 tea texts, and in 3 texts in all.
        Dim sDiff() As String = s_Report("Assoc apple-tea_diffp.txt").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Contains("apple [6 total matches]", sDiff(0))
        Assert.Contains("tea [4 total matches]", sDiff(0))
        Dim sPie() As String = sDiff.First(Function(r) r.StartsWith("pie" & vbTab)).Split(vbTab)
        ' Trace for pie: 3 texts in all, 2 of the 6 apple texts (2 / 6 = 0.333333), 2 of the 4 tea
        ' texts (0.500000). Commas are removed so a number written with group separators still
        ' compares equal.
        Assert.Equal({"3", "2", "0.333333", "2", "0.500000"}, sPie.Skip(1).Take(5).Select(Function(v) v.Replace(",", "")).ToArray)
        Assert.True(File.Exists(Path.Combine(sData, "p", "reports", "Assoc - apple01vAll.log")))
        ' Comparing each query against the texts it does not match gives one file per query.
        TestDialogs.Answer("Inv.txt")
        TestDialogs.Ui(Sub()
                           ' When ticked, each query is compared with the texts it does not match,
                           ' which writes one diffp file per query.
                           frm.chkAssociationMiningCompareAgainstNonMatchingTexts.Checked = True
                           Handle(frm, "cmdCalculateCowordFrequencies_Click")
                       End Sub)
        Assert.Contains("apple [6 total matches]", s_Report("Inv apple--(apple)_diffp.txt"))
        Assert.Contains("tea [4 total matches]", s_Report("Inv tea--(tea)_diffp.txt"))
    End Sub

    ''' <summary>
    ''' apple items by author: 2 is bob's (male); 1, 6, 9, 11 and 14 are alice's or carol's
    ''' (female).
    ''' </summary>
    <Fact>
    Public Sub MaleVersusFemaleComparesEachQueryBetweenTheAuthorsGenders()
        Dim frm As frmSearch = frm_OpenSearch()
        TakeReportsFolderWarning()
        TestDialogs.Answer("Gender.txt")
        Dim colTicked As Drawing.Color
        TestDialogs.Ui(Sub()
                           frm.txtMinFreqForWordCounts.Text = "1"
                           frm.txtMaxFreqForWordCounts.Text = "10000"
                           frm.chkAssociationMiningMaleVsFemale.Checked = True
                           colTicked = frm.chkAssociationMiningMaleVsFemale.ForeColor
                           frm.txtCowordList.Text = "apple"
                           Handle(frm, "cmdCalculateCowordFrequencies_Click")
                       End Sub)
        ' The male author wrote 1 apple text, the female authors 5.
        Dim sHeader As String = File.ReadAllLines(Directory.GetFiles(Path.Combine(sData, "p", "reports"), "Gender apple apple*_diffp.txt").Single)(0)
        Assert.Contains("apple <M> [1 total matches]", sHeader)
        Assert.Contains("apple <F> [5 total matches]", sHeader)
        ' Ticking the box turns its text red.
        Assert.Equal(Drawing.Color.Red, colTicked)
    End Sub

    <Fact>
    Public Sub SpamIsMarkedHiddenSavedLoadedAndLeftOutOfANewProject()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim iCounts As New List(Of Integer)
        Dim sShown As String = ""
        TestDialogs.Ui(Sub()
                           ' i_CountSpam is private, so it is reached by reflection each time a
                           ' count is taken.
                           Dim fCount As Func(Of Integer) = Function() CInt(GetType(frmSearch).GetMethod("i_CountSpam", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing))
                           frm.txtSearch.Text = "pills"
                           ' Marks pills' matches, items 7 and 15, giving 2. Marking duplicates
                           ' next keeps 2, since no further item is marked.
                           Handle(frm, "cmdMarkSearchResultsAsSpam_Click")
                           iCounts.Add(fCount())
                           Handle(frm, "cmdMarkDuplicateTweetsAsSpam_Click")
                           iCounts.Add(fCount())
                           frm.optHideSpamFromSearchResults.Checked = True
                           ' With spam hidden, an empty query shows every item but 7 and 15.
                           sShown = s_Search(frm, "")
                           Handle(frm, "cmdSaveSpamList_Click")
                           ' Confirms the prompt of the next handler: clearing all marks gives 0,
                           ' and reloading the saved Spam.dat brings back 2.
                           TestDialogs.Answer("Yes")
                           Handle(frm, "cmdMarkAllTweetsInProjectAsNotSpam_Click")
                           iCounts.Add(fCount())
                           TestDialogs.Answer("Yes")
                           Handle(frm, "cmdLoadSpamList_Click")
                           iCounts.Add(fCount())
                           frm.txtSearch.Text = "apple"
                           ' Marks only the page on screen: apple's first 3 results (1, 2, 6) plus
                           ' the 2 already marked make 5.
                           Handle(frm, "cmdMarkVisibleSearchResultsAsSpam_Click")
                           iCounts.Add(fCount())
                           Handle(frm, "cmdMarkVisibleSearchResultsAsNotSpam_Click")
                           Handle(frm, "cmdHowManySpam_Click")
                           ' The new project leaves out the 2 spam items, so 13 of 15 remain.
                           Handle(frm, "cmdMakeSpamFreeNewProject_Click")
                       End Sub)
        ' Posts 7 and 15 match "pills" (post 8, the same text, is left blank by the index); a page
        ' shows 3 texts.
        Assert.Equal({2, 2, 0, 2, 5}, iCounts.ToArray)
        Assert.Equal("1,2,3,4,5,6,8,9,10,11,12,13,14", sShown)
        Assert.Contains(TestDialogs.Seen, Function(s) s.StartsWith("2 spam out of 15"))
        Assert.True(File.Exists(Path.Combine(sData, "p", "subprojects", "Spam.dat")))
        Assert.Contains("with 13 matching tweets", File.ReadAllText(Path.Combine(sData, "p.spam-free", "about.txt")))
    End Sub

    <Fact>
    Public Sub WataSavesRandomTextsForEachWordOfAList()
        Dim frm As frmSearch = frm_OpenSearch()
        TakeReportsFolderWarning()
        Dim sList As String = s_TempFile("words.txt", "apple" & vbLf & "tea" & vbLf)
        ' Replies in order: the word list file, four numbers, then No.
        TestDialogs.Answer(sList, "1", "1", "2", "2", "No")
        TestDialogs.Ui(Sub()
                           frm.txtSearch.Text = ""
                           Handle(frm, "cmdWATA_Click")
                       End Sub)
        ' The output is written beside the word list: its path without the extension, followed by
        ' "Wata.txt".
        Dim sRows() As String = File.ReadAllLines(s_ChopFileNameExtension(sList) & "Wata.txt")
        Assert.StartsWith("Word/Query" & vbTab, sRows(0))
        Assert.Equal({"apple", "apple", "tea", "tea"}, sRows.Skip(1).Select(Function(r) r.Split(vbTab)(0)).ToArray)
        ' Rows 3 onward are the tea rows. After the 4 characters of "tea" and its tab, each row's
        ' text must contain tea.
        Assert.All(sRows.Skip(3), Sub(r) Assert.Contains("tea", r.Substring(4)))
        ' A first word with no matching texts still leaves the header at the top.
        Dim sList2 As String = s_TempFile("words.txt", "zebra" & vbLf & "apple" & vbLf)
        TestDialogs.Answer(sList2, "1", "1", "2", "2", "No")
        TestDialogs.Ui(Sub() Handle(frm, "cmdWATA_Click"))
        sRows = File.ReadAllLines(s_ChopFileNameExtension(sList2) & "Wata.txt")
        Assert.StartsWith("Word/Query" & vbTab, sRows(0))
        Assert.Equal({"apple", "apple"}, sRows.Skip(1).Select(Function(r) r.Split(vbTab)(0)).ToArray)
    End Sub

    <Fact>
    Public Sub WordFrequencyMatrixSavesCoOccurrencesAndOpensTheNetwork()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim sNet As String = s_TempFile("Matrix.net")
        ' Replies: the word list, then the path where the network is saved. Related files are
        ' named from that path without its extension.
        TestDialogs.Answer("apple|pie|tea", sNet)
        TestDialogs.Ui(Sub()
                           frm.txtSearch.Text = ""
                           frmSearch.DefInstance.MakeWordFreqMatrix()
                       End Sub)
        ' apple and pie share 2 texts, apple and tea 2, pie and tea 2.
        Dim sMatrix() As String = File.ReadAllLines(s_ChopFileNameExtension(sNet) & " matrix.txt")
        ' Each pair shares 2 texts: apple with pie in 1 and 14, apple with tea in 9 and 14, pie
        ' with tea in 3 and 14. apple's own cell is 0.
        Assert.Contains(sMatrix, Function(r) r.StartsWith("apple" & vbTab & "0" & vbTab & "2" & vbTab & "2"))
        Assert.True(File.Exists(s_ChopFileNameExtension(sNet) & "TFNormalised.net"))
        ' The job also opens a Network window.
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is Network)
    End Sub

End Class
