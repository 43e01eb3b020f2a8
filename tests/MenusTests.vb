Imports System.Reflection

''' <summary>
''' Tests of the main window's menus: each job through mdiMain's own menu items (clicked on the
''' tests' UI thread, their dialogs answered by TestDialogs) on a project made here from
''' data/menus/tweets.txt (six tweets by five users, in the program's raw data columns), then the
''' rules the jobs rest on: raw-data filters, top-N lists, gender from names and endings, country
''' lookup and date limits.
''' </summary>
Public Class MenusTests
    ''' <summary>
    ''' The tweets file ships beside the test assembly under data/menus; s_NewProject copies it into
    ''' each new project, so no test changes the shipped copy.
    ''' </summary>
    Private Shared ReadOnly sTweets As String = Path.Combine(Path.GetDirectoryName(GetType(TestDialogs).Assembly.Location), "data", "menus", "tweets.txt")
    ''' <summary>
    ''' Only one such server runs at a time: StartWebStandIn stops the previous one before starting
    ''' another.
    ''' </summary>
    Private Shared server As WebStandIn.WebStandInServer
    ''' <summary>
    ''' Root of the current test's data folder, always ending in "/", so the paths below are built
    ''' by plain concatenation; each s_NewProject call replaces it.
    ''' </summary>
    Private Shared sData As String
    ''' <summary>
    ''' The WebStandInAddress setting as it was before StartWebStandIn ran; tests put it back in
    ''' their Finally blocks.
    ''' </summary>
    Private Shared sOldStandIn As String

    ''' <summary>
    ''' A fresh data folder holding project p (raw data\tweets.txt, reports, rssindex.txt of the
    ''' five tweeters, name lists), opened; returns the raw tweets file.
    ''' </summary>
    Private Shared Function s_NewProject() As String
        ' The first eight hex digits of a new GUID give each test its own folder under the temp
        ' path, so files from earlier tests never mix in.
        sData = Path.Combine(Path.GetTempPath(), "menus" & Guid.NewGuid.ToString("N").Substring(0, 8)) & "/"
        For Each sSub As String In {"p/raw data", "p/reports", "_gender"}
            Directory.CreateDirectory(sData & sSub)
        Next
        File.Copy(sTweets, sData & "p/raw data/tweets.txt")
        ' The name lists sit at the data folder root, one lower-case name per line; later tests
        ' rely on john and bob being male and mary and carol female.
        File.WriteAllText(sData & "Male Names.txt", "john" & vbLf & "bob" & vbLf)
        File.WriteAllText(sData & "Female Names.txt", "mary" & vbLf & "carol" & vbLf)
        ' Rows are tab-separated with the username in column 1; their order fixes each user's
        ' index (john 1, mary 2, carol 3, bob 4, acme 5), which the asserts on sgFeedCountry,
        ' igFeedAge and igFeedGender follow.
        File.WriteAllText(sData & "p/rssindex.txt", String.Join(vbCrLf, {"1	john	60	flu	John Smith", "2	mary	60	flu	Mary Jones", "3	carol	60	flu	Carol White", "4	bob	60	flu	Bob Brown", "5	acme	60	flu	Acme Ltd"}) & vbCrLf)
        ' These program-wide settings point every job at the new folder; they must be set before
        ' LoadFeedDataFromRssindex, which reads the project's rssindex.txt.
        sgRSSDataFolder = sData
        sgActiveProject = "p\"
        sgDataFolder = sData & "p\raw data"
        sgReportsFolder = sData & "p\reports"
        sgGenderFolder = sData & "_gender\"
        twitter.sgDataSource = "Twitter"
        ' These globals outlive each test, so clearing them stops one test's genders, descriptions
        ' or ages leaking into the next.
        bgFeedGenderLoaded = False
        sgFeedDescription = Nothing
        igFeedAge = Nothing
        LoadFeedDataFromRssindex()
        ' Runs after loading, so TestDialogs starts the test without state from earlier tests.
        TestDialogs.Reset()
        Return sData & "p/raw data/tweets.txt"
    End Function

    ''' <summary>
    ''' Set once the main window's two file dialogs are hooked, so later clicks add no second
    ''' handler to the same forms.
    ''' </summary>
    Private Shared bHooked As Boolean

    ''' <summary>
    ''' TestDialogs answers each dialog window once; the main window shows its file dialogs, and a
    ''' job its date form, again and again, so each is let to be answered again once hidden.
    ''' </summary>
    Private Shared Sub AnswerAgainWhenHidden(ByVal f As Form)
        ' hAnswered is TestDialogs' non-public set of forms already answered, read by reflection
        ' so a form can be taken out of it.
        Dim hAnswered As HashSet(Of Form) = CType(GetType(TestDialogs).GetField("hAnswered", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), HashSet(Of Form))
        ' Removing the form when hidden, not when shown, makes its next showing count as new, so
        ' it takes the next queued answer.
        AddHandler f.VisibleChanged, Sub() If Not f.Visible Then hAnswered.Remove(f)
    End Sub

    ''' <summary>Clicks a menu item of the main window, as the user does.</summary>
    Private Shared Sub Click(ByVal fMenu As Func(Of mdiMain, MenuItem))
        ' Menu items are clicked on the UI thread through TestDialogs.Ui; the dialogs are hooked
        ' here, on the first click, because they belong to mdiMain.DefInstance on that thread.
        TestDialogs.Ui(Sub()
                           If Not bHooked Then
                               For Each dlg As CommonDialog In {mdiMain.DefInstance.sfdSaveFile, mdiMain.DefInstance.ofdOpenFile}
                                   ' The window behind each file dialog is read from its
                                   ' non-public "form" field, since that window is what
                                   ' TestDialogs answers.
                                   AnswerAgainWhenHidden(CType(GetType(CommonDialog).GetField("form", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Form))
                               Next
                               bHooked = True
                           End If
                           ' PerformClick runs the item's Click handler as a user click would, so
                           ' dialogs the job opens take the answers queued beforehand by
                           ' TestDialogs.Answer.
                           fMenu(mdiMain.DefInstance).PerformClick()
                       End Sub)
    End Sub

    Private Shared Function Lines(ByVal sFile As String) As String()
        ' Blank lines are dropped, so indexes in asserts count only lines with content;
        ' backslashes become slashes so paths built with either separator open the same file.
        Return File.ReadAllLines(sFile.Replace("\", "/")).Where(Function(s) s <> "").ToArray
    End Function

    ''' <summary>A column (0-based) of each line of a tab-separated file, header included.</summary>
    Private Shared Function Col(ByVal sFile As String, ByVal iCol As Integer) As String()
        ' Every line must have at least iCol + 1 tab-separated fields or the index throws; row 0
        ' is the header when the file has one.
        Return Lines(sFile).Select(Function(s) s.Split(ControlChars.Tab)(iCol)).ToArray
    End Function

    ''' <summary>The links of a Pajek file as "from>to" (arcs) or "a-b" (edges), by node name.</summary>
    Private Shared Function Links(ByVal sNetFile As String) As String()
        Dim sNames As New Dictionary(Of String, String)
        Dim sOut As New List(Of String)
        Dim sSep As String = ""
        ' Until "*Arcs" or "*Edges" is met, quoted lines map a vertex number to its name; the
        ' "*Vertices" header has no quote and is skipped.
        For Each s As String In Lines(sNetFile)
            If s.StartsWith("*Arcs") Then sSep = ">" : Continue For
            If s.StartsWith("*Edges") Then sSep = "-" : Continue For
            ' After a section header each line is "from to weight"; for example vertices 1 "mary"
            ' and 2 "bob" with the arc line "1 2 1" give "mary>bob 1".
            Dim sa() As String = s.Trim.Split(" "c)
            If sSep = "" AndAlso s.Contains("""") Then sNames(sa(0)) = s.Split(""""c)(1)
            ' A link to a vertex number not listed before the section throws KeyNotFoundException,
            ' so vertices must come first.
            If sSep <> "" Then sOut.Add(sNames(sa(0)) & sSep & sNames(sa(1)) & " " & sa(2))
        Next
        Return sOut.ToArray
    End Function

    ''' <summary>Closes the Network windows that a job opened.</summary>
    Private Shared Sub CloseNetworkWindows()
        TestDialogs.Ui(Sub()
                           ' The windows are copied to a list first, because closing one changes
                           ' Application.OpenForms while it is enumerated.
                           For Each f As Form In Application.OpenForms.OfType(Of Network)().ToList
                               f.Close()
                           Next
                       End Sub)
    End Sub

    ''' <summary>
    ''' Each line of sUsersTsv gives id, username, name, location and description; the four
    ''' remaining user columns get fixed values here.
    ''' </summary>
    Private Shared Sub StartWebStandIn(ByVal sUsersTsv As String)
        Dim sWeb As String = sData & "web/"
        Directory.CreateDirectory(sWeb & "twitter")
        ' The redirect table comes from the shared sample data; the URL expansion test relies on
        ' it to map the raw tweets' short links.
        File.Copy(Path.Combine(sStandInSampleData, "redirects.tsv"), sWeb & "redirects.tsv")
        File.WriteAllText(sWeb & "twitter/users.tsv", "id	username	name	location	description	followers	following	tweets	created_at" & vbLf &
            String.Join(vbLf, sUsersTsv.Split(ControlChars.Lf).Select(Function(u) u & "	1	1	1	2015-01-01T00:00:00.000Z")))
        ' The tweet and place tables hold only headers, so only users have data.
        File.WriteAllText(sWeb & "twitter/tweets.tsv", "id	author_id	created_at	lang	place_id	in_reply_to_user_id	retweets	likes	replies	text" & vbLf)
        File.WriteAllText(sWeb & "twitter/places.tsv", "id	full_name	country_code	country	lat	lon" & vbLf)
        If server IsNot Nothing Then server.Stop()
        ' Saved before TestWebStandIn.StartWebStandIn runs, so callers can restore it afterwards.
        sOldStandIn = CStr(MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress"))
        server = TestWebStandIn.StartWebStandIn(sWeb)
        ' twitter keeps its bearer token in a non-public shared field; it is set by reflection so
        ' the job's requests carry a token.
        GetType(twitter).GetField("sgTwitterBearerToken", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, "standin-bearer")
    End Sub

    ' ---- Jobs: Networks ----

    <Fact>
    Public Sub NetworkOfTopUsers_ArrowsFromTweetersToTheirAtUsers_LinesBetweenUsersMentionedTogether()
        s_NewProject()
        ' The results file's name without ".txt" prefixes each network file the job writes, as the
        ' paths below show.
        Dim sRes As String = sData & "p/reports/res.txt"
        ' Type 2 (most posts sent + received), 50 nodes, results file, original numbers, co-network too.
        TestDialogs.Answer("2", "50", sRes, "No", "No")
        Click(Function(m) m.mnuTwitterCreateNetworkFromAtUserTweets)
        ' The job opens Network windows; they are closed before the files are read so none stays
        ' open into later tests.
        CloseNetworkWindows()

        ' "Top50" follows from the node count answered above.
        Dim sNet As String = sData & "p/reports/res Top50TotalFromTo tweets.net"
        ' Both sides are sorted, so the asserts do not depend on the order the file lists its
        ' links.
        Assert.Equal({"mary>bob 1", "mary>john 1", "bob>mary 1", "bob>john 1", "bob>news 1", "john>bob 1", "john>carol 1", "carol>mary 1", "carol>bob 1"}.OrderBy(Function(s) s), Links(sNet).OrderBy(Function(s) s))
        ' Edges join users @mentioned in the same tweet; news appears as a target and a
        ' co-mentioned user, never as a tweeter.
        Assert.Equal({"bob-mary 1", "bob-carol 1", "mary-john 1", "mary-news 1", "john-news 1"}.OrderBy(Function(s) s), Links(sData & "p/reports/res Top50TweetedUsers co-tweeted.net").OrderBy(Function(s) s))
        ' Users ranked by posts sent + received; news is only mentioned.
        Assert.Equal("mary	2	2	True	True", Lines(sRes)(1))
        ' Row 5 is the fifth user ranked; news's total is 0 sent plus 1 received.
        Assert.Equal("news	0	1	True	True", Lines(sRes)(5))
        ' The Network window's info files: the posts behind each arrow and each node's posts.
        Assert.Contains("carol	mary	RT @mary: @bob thanks for the flu advice #health", Lines(sData & "p/reports/res Top50TotalFromTo tweets.ArrowInfo.txt"))
        Assert.Contains("news	@john @mary cold and flu season again via @news", Lines(sData & "p/reports/res Top50TweetedUsers co-tweeted.NodeInfo.txt"))
    End Sub

    <Fact>
    Public Sub NetworkOfListedUsers_KeepsOnlyThoseUsers()
        s_NewProject()
        ' The list mixes "@Mary" with bare lower-case names; mary's arrows still appear, so
        ' neither the @ nor the capital stops a match.
        File.WriteAllText(sData & "users.txt", "@Mary" & vbLf & "bob" & vbLf & "john" & vbLf)
        TestDialogs.Answer(sData & "users.txt", sData & "p/reports/sel.txt", "No", "Yes")
        Click(Function(m) m.mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers)
        CloseNetworkWindows()
        ' Only arrows between listed users remain: links to carol and news are left out even from
        ' listed tweeters.
        Assert.Equal({"mary>bob 1", "mary>john 1", "bob>mary 1", "bob>john 1", "john>bob 1"}.OrderBy(Function(s) s), Links(sData & "p/reports/sel SelectedUsers tweets.net").OrderBy(Function(s) s))
        Assert.Equal({"bob-mary 1", "mary-john 1"}.OrderBy(Function(s) s), Links(sData & "p/reports/sel SelectedUsers co-tweeted.net").OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub NetworkOfAllUsers_ForFemaleAuthors_SplitsTheRawDataByGenderFirst()
        Dim sRaw As String = s_NewProject()
        ' The search window's gender box decides which authors the job keeps; it is reset in
        ' Finally so a failure cannot leave later tests filtered.
        TestDialogs.Ui(Sub() frmSearch.DefInstance.cboGender.Text = "Female")
        Try
            ' All users: 100000 nodes allowed, so the window is only offered, and declined.
            TestDialogs.Answer(sData & "p/reports/all.txt", "Yes", "Yes", "No")
            Click(Function(m) m.mnuTwitterCreateNetworkFromAtUserTweetsAllUsers)
        Finally
            TestDialogs.Ui(Sub() frmSearch.DefInstance.cboGender.Text = "Any")
        End Try
        ' Column 7 holds the author name; the split follows the first names in the name lists, and
        ' Mary Jones has two tweets.
        Assert.Equal({"AuthorName", "Mary Jones", "Carol White", "Mary Jones"}, Col(sData & "p/raw data/tweets_Female.txt", 7))
        Assert.Equal({"AuthorName", "John Smith", "Bob Brown"}, Col(sData & "p/raw data/tweets_Male.txt", 7))
        ' Scaled widths: mary->bob, mary->john, carol->mary and carol->bob, one post each.
        Assert.Equal(4, Links(sData & "p/reports/all AllUsers tweets.net").Length)
        ' Every arrow starts at a female tweeter, though some point to male users.
        Assert.All(Links(sData & "p/reports/all AllUsers tweets.net"), Sub(s) Assert.Matches("^(mary|carol)>", s))
    End Sub

    ' ---- Jobs: Analyse ----

    <Fact>
    Public Sub TopHashtagsWordsAndAtUsers_AreListedFromTheVocabularyMostFrequentFirst()
        s_NewProject()
        ' Index 0 is empty because the vocabulary arrays are 1-based; "h#", "a@" and "s$" mark
        ' hashtags, @users and $cashtags, and other entries are words.
        Dim sWords() As String = {"", "a@bob", "flu", "h#health", "the", "a@mary", "h#flu", "cold", "s$cash"}
        Dim iCounts() As Integer = {0, 3, 7, 3, 3, 2, 1, 2, 5}
        sgVocab = sWords
        igVocabCount = iCounts
        ' Eight, the number of entries after the empty index 0.
        igVocabTotalWords = 8
        ' One answer per click below, giving how many to list: 1 hashtag, 2 @users, 5 words.
        TestDialogs.Answer("1", "2", "5")
        Click(Function(m) m.mnuListTopHashtags)
        Click(Function(m) m.mnuListTopUsers)
        Click(Function(m) m.mnuListTopWords)
        ' h#health (3) beats h#flu (1), only one was asked for, and the term is shown without its
        ' "h" marker.
        Assert.Equal({"Hashtag	Frequency", "#health	3"}, Lines(sgReportsFolder & "\Top hashtags.txt"))
        Assert.Equal({"@user	Frequency", "@bob	3", "@mary	2"}, Lines(sgReportsFolder & "\Top @users.txt"))
        ' Words are neither hashtags, @users nor $cashtags; only three exist.
        Assert.Equal({"Word	Frequency", "flu	7", "the	3", "cold	2"}, Lines(sgReportsFolder & "\Top words.txt"))
    End Sub

    <Fact>
    Public Sub ReportTopRetweeted_ListsEachTextOnceWithItsRetweets_AndFiltersByText()
        s_NewProject()
        TestDialogs.Answer("500", "")
        Click(Function(m) m.mnuReportTopRetweeted)
        ' The retweet "RT @mary: ..." counts as mary's tweet, listed once.
        Assert.Equal({"Retweets	Tweeter	Tweet", "900	bob	@john @mary cold and flu season again via @news", "700	mary	@bob thanks for the flu advice #health"}, Lines(sgReportsFolder & "\RetweetsTopRT.txt"))
        ' "Advice" finds "advice", so the filter ignores case; its "|" becomes "-" in the report's
        ' file name.
        TestDialogs.Answer("10", "JAB|Advice")
        Click(Function(m) m.mnuReportTopRetweeted)
        Assert.Equal({"Retweets	Tweeter	Tweet", "700	mary	@bob thanks for the flu advice #health"}, Lines(sgReportsFolder & "\RetweetsJAB-AdviceTopRT.txt"))
    End Sub

    <Fact>
    Public Sub ListTimesDatesAndAboutProject_ReportTheLoadedProject()
        s_NewProject()
        ' File names are 1-based like the other arrays; the count excludes the empty index 0.
        sgOrderedTimeSeriesFileName = {"", "2023.3.1", "2023.3.2"}
        igOrderedTimeSeriesFileCount = 2
        Click(Function(m) m.mnuListTimesDatesUsed)
        Click(Function(m) m.mnuAboutProject)
        ' Seen(0) is the first message shown, from the times-and-dates item; Seen(1) is the About
        ' text.
        Assert.Equal("1:2023.3.1; 2:2023.3.2", TestDialogs.Seen(0))
        ' Five authors, counted from the users in rssindex.txt.
        Assert.Contains("Number of different post authors: 5", TestDialogs.Seen(1))
        Assert.Contains("Data from: Twitter", TestDialogs.Seen(1))
    End Sub

    ' ---- Jobs: Data ----

    <Fact>
    Public Sub DataFilters_EachWriteTheFilteredFileAndWhatTheyRemoved()
        Dim sRaw As String = s_NewProject()
        Dim sOut As String = sData & "out"
        ' Each filter takes four answers: the raw file, the 1-based text column (4, read by Col as
        ' 3), the filtered output and the list of what was cut.
        TestDialogs.Answer(sRaw, "4", sOut & "1.txt", sOut & "1list.txt", sRaw, "4", sOut & "2.txt", sOut & "2list.txt", sRaw, "4", sOut & "3.txt", sOut & "3list.txt",
                           sRaw, "4", sOut & "4.txt", sOut & "4list.txt", sRaw, "4", sOut & "5.txt", sOut & "5list.txt")
        Click(Function(m) m.mnuRemoveShortURLs)
        Click(Function(m) m.mnuRemoveUsernames)
        Click(Function(m) m.mnuRemoveHashtags)
        Click(Function(m) m.mnuRemoveRetweets)
        Click(Function(m) m.mnuRemoveTweetsSentViaAtUsers)
        ' Cutting the link leaves the space before it at the end of the text.
        Assert.Equal("@bob @carol flu jab today #health ", Col(sOut & "1.txt", 3)(1))
        Assert.Equal({"http://bit.ly/rain1", "http://t.co/abc123"}, Lines(sOut & "1list.txt"))
        ' Row 3 is the retweet; both usernames are cut, leaving "RT :" and a double space.
        Assert.Equal("RT :  thanks for the flu advice #health", Col(sOut & "2.txt", 3)(3))
        ' One line per cut occurrence, so repeated usernames count each time.
        Assert.Equal(9, Lines(sOut & "2list.txt").Length)
        Assert.Equal("@john flu flu flu ", Col(sOut & "3.txt", 3)(6))
        ' The list keeps duplicates in the order they were found.
        Assert.Equal({"#health", "#health", "#health", "#flu"}, Lines(sOut & "3list.txt"))
        ' Dropping the one retweet leaves the header and five of the six tweets.
        Assert.Equal(6, Lines(sOut & "4.txt").Length)
        Assert.Equal("RT @mary: @bob thanks for the flu advice #health", Col(sOut & "4list.txt", 3)(1))
        Assert.DoesNotContain("@john @mary cold and flu season again via @news", Col(sOut & "5.txt", 3))
        ' Only the tweet sent "via @news" is removed.
        Assert.Single(Lines(sOut & "5list.txt"))

        ' The stopwords are capitalised here but cut from lower-case text ("the", "for"), so
        ' matching ignores case.
        File.WriteAllText(sData & "stop.txt", "The" & vbLf & "for" & vbLf & "a" & vbLf)
        TestDialogs.Answer(sRaw, "4", "Yes", sData & "stop.txt", sOut & "6.txt")
        Click(Function(m) m.mnuRemoveStopwords)
        Assert.Equal({"title", "@bob @carol flu jab today #health http://bit.ly/rain1", "@bob thanks flu advice #health"}, Col(sOut & "6.txt", 3).Take(3))
    End Sub

    <Fact>
    Public Sub ExpandShortURLs_ReplacesThemWithWhereTheyRedirect()
        Dim sRaw As String = s_NewProject()
        ' A single minimal user row fills the users table.
        StartWebStandIn("1	x	X		")
        Try
            TestDialogs.Answer(sRaw, "4", sData & "long.txt")
            Click(Function(m) m.mnuExpandShortURLs)
        Finally
            ' Restored even if the job fails, so later tests see the earlier address.
            MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress") = sOldStandIn
        End Try
        Dim sLong() As String = Lines(sData & "long.txt")
        ' The header is copied as it is, so its columns still name the data's.
        Assert.Equal(Lines(sRaw)(0), sLong(0))
        Assert.Contains("@bob @carol flu jab today #health http://example.org/news/rain.html", sLong(1))
        Assert.Contains("a cold day at the end http://example.org/news/cycling.html", sLong(5))
        ' Two of the short links are in the redirect table and replaced; the other four stay.
        Assert.Contains("2 URLs converted and 4 not converted", TestDialogs.Seen.Last)
    End Sub

    <Fact>
    Public Sub DateLimitedRawDataFile_KeepsTheTweetsFromTheStartDayToTheEndDay()
        Dim sRaw As String = s_NewProject()
        Dim dDays() As Date = {#3/2/2023#, #3/4/2023#}
        Dim iShown As Integer = 0
        ' The date form is shown twice, start day then end day; it is hooked on its first showing
        ' so the second counts as new, and OK is clicked through BeginInvoke so it runs after this
        ' handler returns, inside the form's message loop.
        TestDialogs.ModalFormHandler = Sub(f)
                                           Dim frm As frmDateAndTime = CType(f, frmDateAndTime)
                                           If iShown = 0 Then AnswerAgainWhenHidden(frm)
                                           frm.dtpDate.Value = dDays(iShown)
                                           iShown += 1
                                           frm.BeginInvoke(New MethodInvoker(AddressOf frm.cmdOK.PerformClick))
                                       End Sub
        ' A tweet in the last minute of the end day.
        File.AppendAllText(sRaw, "flu	7	2023-03-04T23:59:50.000Z	late flu" & vbLf)
        ' "3" is the 1-based date column, which holds the ISO times.
        TestDialogs.Answer("3", sData & "time.txt")
        Click(Function(m) m.mnuMakeDateLimitedRawDataFile)
        ' Tweets 2, 3 and 4 fall on the chosen days and 7 ten seconds before the end day's close,
        ' so the end limit covers that whole day.
        Assert.Equal({"TweetID", "2", "3", "4", "7"}, Col(sData & "time.txt", 1))
    End Sub

    <Fact>
    Public Sub NewProjectFromTweetsFile_MakesTheProjectsUsersAndDays()
        Dim sRaw As String = s_NewProject()
        ' The last answer names the new project, which becomes the folder p2 under the data
        ' folder.
        TestDialogs.Answer("OK", sRaw, "No", "No", "p2")
        Click(Function(m) m.mnuMakeNewProject)
        ' The new project lists the same five users, in the same order as the test project's
        ' rssindex.txt.
        Assert.Equal({"john", "mary", "carol", "bob", "acme"}, Col(sData & "p2/rssindex.txt", 1))
        Assert.Equal(6, Directory.GetFiles(sData & "p2/time series", "*.xml").Length)
    End Sub

    <Fact>
    Public Sub TweetsFromOneTweeter_AreCopiedWithTheHeader()
        Dim sRaw As String = s_NewProject()
        ' "9" is the 1-based column searched; "Mary" picks both of her tweets.
        TestDialogs.Answer(sRaw, "9", "Mary", sData & "mary.txt")
        Click(Function(m) m.mnuListTweetsFromOneTweeter)
        Assert.Equal({"TweetID", "2", "6"}, Col(sData & "mary.txt", 1))
    End Sub

    ' ---- Jobs: File, Advanced and About ----

    <Fact>
    Public Sub AddCountryCode_GivesTheCountryOfEachTimeZone()
        s_NewProject()
        Dim sFile As String = sData & "tz.txt"
        ' Eleven fields precede the time zone, so each row's zone lands at index 11.
        Dim sRow As String = "q	1	d	text	x	x	x	a	a	1	1	"
        File.WriteAllText(sFile, "header" & vbLf & sRow & "London" & vbLf & sRow & "Europe/Paris" & vbLf & sRow & "Atlantis" & vbLf & sRow & "America/New_York" & vbLf & "too	short" & vbLf)
        TestDialogs.Answer(sFile, sData & "tzc.txt")
        Click(Function(m) m.mnuAddCountryCodeToRawDataTweetFile)
        ' Region/City zones are matched whole or by their city; unknown zones are kept; short rows dropped.
        Assert.Equal({"TimeZoneCountry", "United Kingdom", "France", "Atlantis", "United States"}, Lines(sData & "tzc.txt").Select(Function(s) s.Split(ControlChars.Tab).Last))
    End Sub

    <Fact>
    Public Sub CountriesOfUsers_AreLookedUpThroughTheTwitterStandIn()
        s_NewProject()
        ' Users 11, 12 and 14 are john, mary and bob; carol and acme are absent, so they get
        ' "None".
        StartWebStandIn("11	john	John Smith	London, UK	Nurse. he/him" & vbLf & "12	mary	Mary Jones	Paris, France	Doctor" & vbLf & "14	bob	Bob Brown	Tokyo	x")
        Try
            TestDialogs.Answer("Yes")
            Click(Function(m) m.mnuGetCountriesOfUsers)
        Finally
            MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress") = sOldStandIn
        End Try
        ' Countries are 1-based in rssindex order; "Tokyo" alone gives Japan.
        Assert.Equal({"UK", "France", "None", "Japan", "None"}, sgFeedCountry.Skip(1).Take(5))
        Assert.Equal({"UK", "France", "None", "Japan", "None"}, Col(sData & "p/rssindex.txt", 5))
        Assert.Equal("Done! The country selection box can now be used.", TestDialogs.Seen.Last)
        ' Every entry of the sorted name lists is found, accented ones too.
        Assert.Equal({"Germany", "Germany", "Germany", "Russia"},
                     {"Munich", "Köln", "Bavaria", "Moscow, Russia"}.Select(Function(s) s_FindCountryInTwitterLocationField(s)))
    End Sub

    ''' <summary>Countries as getting them gives, and the country box filled, which enables the country items.</summary>
    Private Shared Sub SetCountries()
        ' Index i of the literal goes to user i in rssindex order; its empty index 0 is skipped.
        For i As Integer = 1 To 5
            sgFeedCountry(i) = {"", "UK", "France", "USA", "Japan", "None"}(i)
        Next
        TestDialogs.Ui(Sub() frmSearch.DefInstance.PopulateCountryBoxIfNecessary())
    End Sub

    ''' <summary>The user file that getting countries leaves in the project (V1 columns).</summary>
    Private Shared Sub WriteProjectUserFile()
        ' Only four users are listed; acme has no row, which shows when labels are found again.
        File.WriteAllText(sData & "p/TwitterUserInfoFile.txt", "UserName	Country	DisplayName	Location	Description" & vbLf &
            "john	UK	John Smith	London, UK	Nurse. he/him. Runner" & vbLf & "mary	France	Mary Jones	Paris, France	I'm a 29 year old doctor. They/them" & vbLf &
            "carol	USA	Carol White	Denver, CO	Weather watcher" & vbLf & "bob	Japan	Bob Brown	Tokyo	she/her" & vbLf)
    End Sub

    <Fact>
    Public Sub CountryLabels_ReplacedFromAFile_Saved_FoundAgain_AndSorted()
        s_NewProject()
        WriteProjectUserFile()
        SetCountries()
        Assert.True(mdiMain.DefInstance.mnuReplaceCountryWithLabelFromFileOfUsernames.Enabled)
        ' Only john and mary are relabelled; carol keeps USA.
        File.WriteAllText(sData & "labels.txt", "UserName	Label" & vbLf & "john	nurses" & vbLf & "mary	doctors" & vbLf)
        TestDialogs.Answer(sData & "labels.txt")
        Click(Function(m) m.mnuReplaceCountryWithLabelFromFileOfUsernames)
        Assert.Equal({"nurses", "doctors", "USA"}, sgFeedCountry.Skip(1).Take(3))
        Assert.True(mdiMain.DefInstance.mnuSavedReplacedLabels.Enabled)
        Click(Function(m) m.mnuSavedReplacedLabels)
        ' Saving writes the current labels into column 5 of rssindex.txt; the other users keep
        ' theirs.
        Assert.Equal({"nurses", "doctors", "USA", "Japan", "None"}, Col(sData & "p/rssindex.txt", 5))

        ' Another profile column (4, the location) as the label, until found again; a user listed
        ' twice (found by two queries) counts once.
        File.AppendAllText(sData & "p/TwitterUserInfoFile.txt", "mary	France	Mary Jones	Paris, France	Doctor" & vbLf)
        ' "4" picks the fourth column, Location.
        TestDialogs.Answer("4")
        Click(Function(m) m.mnuReplaceCountryWithOtherUserLabelTemporary)
        Assert.Equal("Paris, France", sgFeedCountry(2))
        Assert.StartsWith("4 users' countries replaced", TestDialogs.Seen.Last)
        Click(Function(m) m.mnuFindCountryLabelsAgain)
        ' Labels come back from the user file; acme, not in it, gets an empty label rather than
        ' "None".
        Assert.Equal({"UK", "France", "USA", "Japan", ""}, sgFeedCountry.Skip(1).Take(5))

        Click(Function(m) m.mnuSortCountriesAlphabetically)
        Try
            TestDialogs.Ui(Sub() Assert.Equal({"France", "Japan", "UK", "USA"}, frmSearch.DefInstance.cboUserCountry.Items.Cast(Of String)))
        Finally
            ' Clicking the item again restores the order later tests expect, even if the assert
            ' fails.
            Click(Function(m) m.mnuSortCountriesAlphabetically)
        End Try
    End Sub

    <Fact>
    Public Sub UserDescriptions_AgesAndPronounGenders_ComeFromTheProfiles()
        s_NewProject()
        WriteProjectUserFile()
        SetCountries()
        ' Loads the name lists so the pronoun step below has name-based genders to override.
        LoadGenderInformation(True)
        ' Ticking this item loads each user's description from the user file.
        Click(Function(m) m.mnuReportUserDescriptionsWhenClickingOnResults)
        Assert.Equal("I'm a 29 year old doctor. They/them", sgFeedDescription(2))
        Assert.True(mdiMain.DefInstance.mnuDetectAgeFromUserDescriptions.Enabled)
        Click(Function(m) m.mnuDetectAgeFromUserDescriptions)
        ' -1 marks no age found; only mary's "29 year old" gives one.
        Assert.Equal({-1, 29, -1, -1, -1}, igFeedAge.Skip(1).Take(5))
        ' Mixed capitals still match, so age detection ignores case.
        Assert.Equal(29, mdiMain.DefInstance.i_DetectAgeFromDescription("I'm a 29 Year Old doctor"))
        Click(Function(m) m.mnuIdentifyGendersFromPronouns)
        ' By name John, Mary and Bob are male, female and male; their pronouns override that.
        Assert.Equal({MALE, NONBINARY, FEMALE, FEMALE, NOGENDER}, igFeedGender.Skip(1).Take(5))
        ' Pronouns are found for john, mary and bob; carol keeps her name's gender and acme has
        ' none.
        Assert.Equal("3 users' genders identified from pronouns in their profiles.", TestDialogs.Seen.Last)
        ' Unticking stops reporting the descriptions.
        Click(Function(m) m.mnuReportUserDescriptionsWhenClickingOnResults)
        Assert.Null(sgFeedDescription)
    End Sub

    <Fact>
    Public Sub ReportTogglesForNewSearches_SetTheSearchWindowsFlags()
        s_NewProject()
        ' Reads the three flags together on the UI thread, joined as "True"/"False" text, so one
        ' assert checks all.
        Dim fFlags As Func(Of String) = Function()
                                            Dim s As String = ""
                                            TestDialogs.Ui(Sub()
                                                               With frmSearch.DefInstance
                                                                   s = .bgReportSearchMatchGenders & .bgReportSearchMatchCountries & .bgReportSearchMatchUsers
                                                               End With
                                                           End Sub)
                                            Return s
                                        End Function
        Click(Function(m) m.mnuReportGendersForSearches)
        Click(Function(m) m.mnuReportCountriesForSearches)
        Click(Function(m) m.mnuReportMatchingUsers)
        Assert.Equal("TrueTrueTrue", fFlags())
        Assert.True(mdiMain.DefInstance.mnuReportMatchingUsers.Checked)
        ' A second click on each item turns its flag off.
        Click(Function(m) m.mnuReportGendersForSearches)
        Click(Function(m) m.mnuReportCountriesForSearches)
        Click(Function(m) m.mnuReportMatchingUsers)
        Assert.Equal("FalseFalseFalse", fFlags())
    End Sub

    <Fact>
    Public Sub EstimateGenderOfNamesInFile_MarksEachLineMFOrU()
        s_NewProject()
        ' "JohnSmith" has no space yet is marked M; "Acme Ltd" matches no name and gets U.
        File.WriteAllText(sData & "names.txt", "Mary Jones	1" & vbLf & "JohnSmith	2" & vbLf & "Acme Ltd	3" & vbLf)
        TestDialogs.Answer(sData & "names.txt", "1", sData & "gendered.txt", "No", "No")
        Click(Function(m) m.mnuEstimateGenderOfUsernamesInFile)
        Assert.Equal({"F", "M", "U"}, Col(sData & "gendered.txt", 0))
    End Sub

    <Fact>
    Public Sub ExtractAndMergeChisquaredFiles_TakesTheTopAndBottomOfEach()
        s_NewProject()
        ' Seven filler columns, then the Diff sign and the ChiSq value; each row below is given as
        ' name, sign, value.
        Dim sRows As New Text.StringBuilder("h0	h1	h2	h3	h4	h5	h6	Diff	ChiSq" & vbLf)
        For Each s As String In {"a	+	5", "b	-	9", "c	+	1", "d	+	7", "e	-	2"}
            sRows.Append(s.Split(ControlChars.Tab)(0) & "	x	x	x	x	x	x	" & s.Split(ControlChars.Tab)(1) & "	" & s.Split(ControlChars.Tab)(2) & vbLf)
        Next
        File.WriteAllText(sData & "p/reports/one_diffp.txt", sRows.ToString)
        ' "1" keeps one row from each end.
        TestDialogs.Answer("1")
        Click(Function(m) m.mnuExtractAndMergeChisquaredFiles)
        ' The lowest signed value, then the highest.
        Assert.Equal({"h0", "b", "d"}, Col(sgReportsFolder & "\merged0.txt", 1))
        ' The signed value is ChiSq with Diff's sign, to three decimals; the merge adds a leading
        ' column, so source columns shift one to the right.
        Assert.Equal({"ChiSqSigned", "-9.000", "7.000"}, Col(sgReportsFolder & "\merged0.txt", 10))
    End Sub

    <Fact>
    Public Sub YouTubeTitlesFromASeparateFile_AreAddedToTheVideosPosts()
        s_NewProject()
        Directory.CreateDirectory(sData & "p/time series plain text")
        ' The header's Info field holds an eleven-character video ID ended by "|", and a title is
        ' written after that "|".
        Dim sPost As String = "<!--itemstart 1 1 01/03/2023 10:00:00--><--Cites 0--><!--Info abcdefghijk|-->"
        File.WriteAllText(sData & "p/time series plain text/2023.3.1.xml", sPost & vbLf & "great video" & vbLf & sPost.Replace("abcdefghijk", "zzzzzzzzzzz") & vbLf & "other" & vbLf)
        File.WriteAllText(sData & "titles.txt", "ID	URL	a	b	c	Title" & vbLf & "1	https://www.youtube.com/watch?v=abcdefghijk	a	b	c	Cats &amp; dogs" & vbLf)
        ' "2" and "6" are the 1-based URL and title columns; "&amp;" in the title is written as
        ' "&".
        TestDialogs.Answer(sData & "titles.txt", "2", "6")
        Click(Function(m) m.mnuYouTubeVideoTitlesAddFromSeparateFile)
        ' Only the post whose ID appears in a URL gets a title; the other post and the text lines
        ' are unchanged.
        Assert.Equal({sPost.Replace("|-->", "|Cats & dogs-->"), "great video", sPost.Replace("abcdefghijk", "zzzzzzzzzzz"), "other"}, Lines(sData & "p/time series plain text/2023.3.1.xml"))
        Assert.StartsWith("1 titleschanged and 1 not changed", TestDialogs.Seen.Last)
    End Sub

    ' ---- Rules ----

    <Fact>
    Public Sub TextFilters_CutLinksHashtagsAndAtUsersWhereverTheyAre()
        Dim s As String = "see http://bit.ly/x1 now #Tag_1, @ann_b; end http://t.co/zz"
        Dim m As mdiMain = Nothing
        TestDialogs.Ui(Sub() m = mdiMain.DefInstance)
        ' Each filter edits s in place and removes only its own kind of token, leaving the spaces
        ' around it.
        m.RemoveShortURLsFromText(s, Nothing)
        Assert.Equal("see  now #Tag_1, @ann_b; end ", s)
        m.RemoveHashtagsFromText(s, Nothing)
        ' "#Tag_1" is cut up to the comma, so digits and underscores belong to the tag and
        ' punctuation ends it.
        Assert.Equal("see  now , @ann_b; end ", s)
        m.RemoveShortAtsFromText(s, Nothing)
        ' "@ann_b" is cut up to the semicolon by the same rule.
        Assert.Equal("see  now , ; end ", s)
        ' A lone # or @ at the end is dropped; one at the very end of a word is cut too.
        s = "a #" : m.RemoveHashtagsFromText(s, Nothing) : Assert.Equal("a ", s)
        s = "b @" : m.RemoveShortAtsFromText(s, Nothing) : Assert.Equal("b ", s)
        ' Secure links are cut too.
        s = "see https://t.co/ab now" : m.RemoveShortURLsFromText(s, Nothing) : Assert.Equal("see  now", s)
    End Sub

    <Fact>
    Public Sub DateLimits_AreInclusive_AndKeepTheHeader()
        s_NewProject()
        Dim m As mdiMain = Nothing
        TestDialogs.Ui(Sub() m = mdiMain.DefInstance)
        File.WriteAllText(sData & "d.txt", "Date" & vbLf & "2023-03-01" & vbLf & "2023-03-02T10:00:00Z" & vbLf & "2023-03-03" & vbLf & vbLf)
        ' Arguments: file, date column, start day and whether to use it, end day and whether to
        ' use it, output; the result is the rows kept, here 2 March at 10:00 and 3 March, so both
        ' limits include their day and the blank line is skipped.
        Assert.Equal(2, m.i_MakeDateLimitedRawDataFile(sData & "d.txt", 0, #3/2/2023#, True, #3/3/2023#, True, sData & "o.txt"))
        Assert.Equal({"Date", "2023-03-02T10:00:00Z", "2023-03-03"}, Lines(sData & "o.txt"))
        ' With the start limit off, Now is ignored and all three rows up to 3 March are kept.
        Assert.Equal(3, m.i_MakeDateLimitedRawDataFile(sData & "d.txt", 0, Now, False, #3/3/2023#, True, sData & "o.txt"))
    End Sub

    <Fact>
    Public Sub GenderFromNameEndings_LongestEndingFirst_AndTheUnmatchedChoice()
        Dim sEnding() As String = Nothing, iGender() As Integer = Nothing, iCount As Integer
        ' The lists give male, female and no-gender endings, comma-separated, merged into sEnding,
        ' iGender and iCount.
        OrganiseGenderNameEndings("n,ravi", "a,i", "deep", sEnding, iGender, iCount)
        ' "Ravi" ends in both "ravi" (male) and "i" (female); the longer ending wins, and the
        ' capital R still matches.
        Assert.Equal(MALE, i_InferGenderFromNameEndings("Ravi", sEnding, iGender, iCount, NOGENDER))
        Assert.Equal(FEMALE, i_InferGenderFromNameEndings("Priya", sEnding, iGender, iCount, NOGENDER))
        ' The "deep" ending gives no gender, overriding the male unmatched choice.
        Assert.Equal(NOGENDER, i_InferGenderFromNameEndings("Sandeep", sEnding, iGender, iCount, MALE))
        Assert.Equal(MALE, i_InferGenderFromNameEndings("Jon", sEnding, iGender, iCount, FEMALE))
        ' No ending matches, or an initial such as "J.", gives the unmatched choice.
        Assert.Equal(FEMALE, i_InferGenderFromNameEndings("Rob", sEnding, iGender, iCount, FEMALE))
        Assert.Equal(NOGENDER, i_InferGenderFromNameEndings("J.Smith", sEnding, iGender, iCount, NOGENDER))
    End Sub

    <Fact>
    Public Sub TopVocabulary_CountsOnlyTheChosenKindOfTerm()
        ' Index 0 is empty; there are three hashtags, one word and one @user.
        Dim sWords() As String = {"", "h#a", "b", "a@c", "h#d", "h#e"}
        Dim iCounts() As Integer = {0, 1, 9, 9, 4, 4}
        sgVocab = sWords
        igVocabCount = iCounts
        igVocabTotalWords = 5
        Dim m As mdiMain = Nothing
        TestDialogs.Ui(Sub() m = mdiMain.DefInstance)
        Dim sFile As String = Path.GetTempFileName
        ' The result counts all three hashtags, though only one line is checked below.
        Assert.Equal(3, m.i_SaveTopVocabulary("h#", 10, sFile))
        ' After the header and the two 4-count tags, the 1-count tag comes last, so the list runs
        ' most frequent first.
        Assert.Equal({"#a	1"}, Lines(sFile).Skip(3))
        ' No entry has the "s$" marker, so none count.
        Assert.Equal(0, m.i_SaveTopVocabulary("s$", 10, sFile))
        ' An empty prefix takes plain words only: "b" counts, though "a@c" has the same count of
        ' 9.
        Assert.Equal(1, m.i_SaveTopVocabulary("", 10, sFile))
        Assert.Equal("b	9", Lines(sFile)(1))
    End Sub
End Class
