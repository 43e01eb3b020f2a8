Imports System.Reflection

''' <summary>
''' Data collection from the web: each job through the Data Collection form's handlers against the
''' web stand-in (stubs/WebStandIn, started here on a free port with its sample data), then the
''' rules the jobs rest on: query URLs and dates, paging, JSON replies and anonymisation.
''' </summary>
Public Class DataCollTests
    ''' <summary>
    ''' Shared by every test in the class: the first s_NewProject call starts the server and each
    ''' later call reuses it, so its sample data must serve all tests.
    ''' </summary>
    Private Shared server As WebStandIn.WebStandInServer

    ''' <summary>Starts the stand-in once, points the program at it and makes a fresh empty project.</summary>
    Private Function s_NewProject() As String
        If server Is Nothing Then server = StartWebStandIn(sStandInSampleData)
        ' A GUID cut to eight hex characters gives each test its own temporary root, so files
        ' written by one test are never seen by another. Paths are joined by plain concatenation
        ' and mix "/" and "\", which Windows accepts alike.
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), "datacoll" & Guid.NewGuid.ToString("N").Substring(0, 8)) & "/"
        ' These are the folders the jobs write into. "_gender" is filled next with the two name
        ' lists under the file names the program reads.
        For Each sSub As String In {"raw data", "time series", "latest feed", "reports", "_gender"}
            Directory.CreateDirectory(sRoot & "proj/" & sSub)
        Next
        File.Copy(Path.Combine(sStandInSampleData, "mozdeh.example", "MaleNames.txt"), sRoot & "proj/_gender/Male Names.txt")
        File.Copy(Path.Combine(sStandInSampleData, "mozdeh.example", "FemaleNames.txt"), sRoot & "proj/_gender/Female Names.txt")
        ' Program-wide globals, so every test must call s_NewProject before its job runs.
        ' sgRSSDataFolder & sgActiveProject gives the same folder as the returned path, and the
        ' conversion call below builds its file path from it.
        sgRSSDataFolder = sRoot
        sgActiveProject = "proj\"
        sgDataFolder = sRoot & "proj\raw data"
        sgGenderFolder = sRoot & "proj\_gender\"
        sgReportsFolder = sRoot & "proj\reports"
        ' This is reset on every call because the paging rule test lowers it to 10, and the shared
        ' value would otherwise cap the tweet counts of later tests.
        twitterMonitor.igTweetsMaxInPilotMode = 1000
        ' These fields are non-public statics, so they can only be written through SetPrivate.
        ' Resetting them here means each test starts from the same counter and keys, whatever an
        ' earlier test left.
        SetPrivate(GetType(twitterMonitor), "igTwitterURLCount", 0)
        SetPrivate(GetType(twitter), "sgTwitterBearerToken", "standin-bearer")
        SetPrivate(GetType(twitter), "sgTwitterAcademicBearerToken", "standin-academic")
        SetPrivate(GetType(twitter), "sgTwitterConsumerKey", "standin-key")
        SetPrivate(GetType(twitter), "sgTwitterConsumerSecret", "standin-secret")
        ' Runs before any test's own TestDialogs.Answer call, because each test calls s_NewProject
        ' first.
        TestDialogs.Reset()
        Return sRoot & "proj/"
    End Function

    Private Shared Sub SetPrivate(ByVal t As Type, ByVal sField As String, ByVal oValue As Object)
        ' The field must be static and non-public. If no field has that name, GetField returns
        ' Nothing and the SetValue call fails with a NullReferenceException.
        t.GetField(sField, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, oValue)
    End Sub

    ''' <summary>Raises a control's event (OnClick, OnLinkClicked...) so the handler joined to it runs.</summary>
    Private Shared Sub Raise(ByVal ctl As Control, ByVal sOnEvent As String, Optional ByVal e As EventArgs = Nothing)
        ' The protected On<Event> method with a single parameter is the one that raises the event,
        ' so calling it runs the joined handler just as a user action would. First throws if no
        ' method matches the name.
        Dim m As MethodInfo = ctl.GetType.GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name = sOnEvent AndAlso x.GetParameters.Length = 1)
        ' EventArgs.Empty serves click events. Link events must pass their own
        ' LinkLabelLinkClickedEventArgs, which is why e is optional.
        m.Invoke(ctl, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Opens the Data Collection form (its Load fills the combo boxes), runs the action on it, closes it.</summary>
    Private Shared Sub WithForm(ByVal action As Action(Of frmDataCollection))
        TestDialogs.Ui(Sub()
                           Dim frm As New frmDataCollection
                           frm.Show()
                           Try
                               action(frm)
                           Finally
                               ' Dispose is in Finally so that a failed assertion inside the
                               ' action still closes the form before the next test opens another.
                               frm.Dispose()
                           End Try
                       End Sub)
    End Sub

    Private Shared Function Rows(ByVal sFile As String) As List(Of String())
        ' Drops the header line, then every empty line (not only trailing ones), then splits on
        ' tabs. A header plus "cycling<tab>1612…" gives one row with r(0) = "cycling" and r(1) =
        ' the ID.
        Return File.ReadAllLines(sFile).Skip(1).Where(Function(s) s <> "").Select(Function(s) s.Split(ControlChars.Tab)).ToList
    End Function

    ' ---- Jobs ----

    <Fact>
    Public Sub TwitterSearchOnce_SavesEachQuerysTweetsInTheLanguageChosen_AndTheProjectConverts()
        Dim sProject As String = s_NewProject()
        WithForm(Sub(frm)
                     ' A visit to the Tweeters tab first: the search still searches.
                     Raise(frm.tabTimelines, "OnClick")
                     ' Three queries, one per line. "zebra crossing" matches no sample tweet, so
                     ' it must add no rows.
                     frm.txtTwitterQueries.Text = "cycling" & vbCrLf & "rain" & vbCrLf & "zebra crossing"
                     frm.cboLanguage.Text = "en"
                     Raise(frm.cmdMonitorTwitter, "OnClick")
                 End Sub)
        Dim sTweets As List(Of String()) = Rows(sProject & "TwitterSearches_Tweets.txt")
        ' Read from the raw file because Rows skips the header line.
        Assert.Equal("Query", File.ReadAllLines(sProject & "TwitterSearches_Tweets.txt")(0).Split(ControlChars.Tab)(0))
        ' cycling in English: tweets 1, 2, 5, 9, 10, 11, 12 (6 is Spanish); rain: 3, 4, 5, 7, 8.
        Assert.Equal(7, sTweets.Where(Function(r) r(0) = "cycling").Count)
        Assert.Equal(5, sTweets.Where(Function(r) r(0) = "rain").Count)
        ' StartsWith("zebra") covers the whole "zebra crossing" query, so a query with no matches
        ' writes nothing, not even an empty row.
        Assert.DoesNotContain(sTweets, Function(r) r(0).StartsWith("zebra"))
        ' Columns are checked by position, so adding or moving a column in the saved file shifts
        ' these indexes.
        Dim rowReply As String() = sTweets.First(Function(r) r(1) = "1612000000000000002")
        Assert.Equal("carol_k", rowReply(8))
        Assert.Equal("IE", rowReply(6))
        Assert.Equal("alice_rides", rowReply(13))
        ' The project converts the file when it opens: one feed per tweeter.
        TestDialogs.Answer("No", "No")
        ' The two "No" answers queued above are given to the dialogs this conversion raises, in
        ' that order.
        TestDialogs.Ui(Sub() twitterMonitor.ConvertAndProcessTwitterFile(sgRSSDataFolder & sgActiveProject & "TwitterSearches_Tweets.txt", 2, "", "en", False, Nothing))
        ' The feed name is the second tab-separated field of each rssindex line. It is sorted
        ' before comparing because the file order is not part of the rule.
        Dim sFeeds As String() = File.ReadAllLines(sProject & "rssindex.txt").Select(Function(s) s.Split(ControlChars.Tab)(1)).ToArray
        Assert.Equal({"alice_rides", "bob_weather", "carol_k", "dave99"}, sFeeds.OrderBy(Function(s) s).ToArray)
    End Sub

    <Fact>
    Public Sub FullArchiveSearch_AsksForDates_AndKeepsOnlyTweetsBetweenThem()
        Dim sProject As String = s_NewProject()
        ' Six answers, read as year, month and day for the start date and then for the end date: 9
        ' to 10 January 2023.
        TestDialogs.Answer("2023", "1", "9", "2023", "1", "10")
        WithForm(Sub(frm)
                     ' The combo box is filled by the form's Load, which has already run inside
                     ' WithForm, so index 1 exists here.
                     frm.cboAccessMethod.SelectedIndex = 1
                     frm.txtTwitterQueries.Text = "rain"
                     Raise(frm.cmdMonitorTwitter, "OnClick")
                 End Sub)
        ' 9 and 10 January, whole days: tweets 4, 5 and 7 (3 is 8 January, 8 is 11 January).
        Assert.Equal({"1612000000000000004", "1612000000000000005", "1612000000000000007"}, Rows(sProject & "TwitterSearches_Tweets.txt").Select(Function(r) r(1)).OrderBy(Function(s) s).ToArray)
    End Sub

    <Fact>
    Public Sub TwitterSearch_EmptyQueryBox_WarnsAndSavesNothing()
        Dim sProject As String = s_NewProject()
        WithForm(Sub(frm)
                     ' A box holding only a line break counts as no query at all.
                     frm.txtTwitterQueries.Text = vbCrLf
                     Raise(frm.cmdMonitorTwitter, "OnClick")
                 End Sub)
        Assert.Contains(TestDialogs.Seen, Function(s) s.Contains("at least one query"))
        ' The warning stops the job before any tweet file is created.
        Assert.False(File.Exists(sProject & "TwitterSearches_Tweets.txt"))
    End Sub

    <Fact>
    Public Sub Timelines_FromTheBox_SaveEachUsersTweets_WithoutRetweetsWhenTicked()
        Dim sProject As String = s_NewProject()
        WithForm(Sub(frm)
                     ' The leading "@" is accepted, so both "@bob_weather" and "dave99" name
                     ' users.
                     frm.txtUserNames.Text = "@bob_weather" & vbCrLf & "dave99"
                     frm.chkRemoveRetweetsFromOtherUsers.Checked = True
                     Raise(frm.cmdDownloadTimelines, "OnClick")
                 End Sub)
        Dim sIDs As String() = Rows(sProject & "TwitterSearches_Tweets.txt").Select(Function(r) r(1)).OrderBy(Function(s) s).ToArray
        ' bob: 3, 7, 11; dave: 8 (4 is his retweet).
        Assert.Equal({"1612000000000000003", "1612000000000000007", "1612000000000000008", "1612000000000000011"}, sIDs)
    End Sub

    <Fact>
    Public Sub TweetsByStatusID_FromAFileOfIDsAndURLs_AreSavedAndConverted()
        Dim sProject As String = s_NewProject()
        Dim sIDFile As String = sProject & "ids.txt"
        ' A bare ID, a status URL whose last segment is the ID, and "999". Only the first two come
        ' back as rows, in the order they were given.
        File.WriteAllLines(sIDFile, {"1612000000000000003", "https://twitter.com/alice_rides/status/1612000000000000009", "999"})
        ' The path is given to the file dialog the handler opens to ask for the ID file.
        TestDialogs.Answer(sIDFile)
        WithForm(Sub(frm)
                     frm.chkGetTweetsFromStatusIDs.Checked = True
                     Raise(frm.cmdMonitorTwitter, "OnClick")
                 End Sub)
        ' Saved under "raw data", named after the ID file with "_Tweets" added.
        Dim sTweets As List(Of String()) = Rows(sProject & "raw data/ids_Tweets.txt")
        Assert.Equal({"1612000000000000003", "1612000000000000009"}, sTweets.Select(Function(r) r(1)).ToArray)
        ' Column 2 holds the creation time in ISO form with seconds and a "Z".
        Assert.Equal("2023-01-08T14:05:00Z", sTweets(0)(2))
        ' rssindex.txt exists only if the saved tweets were converted into a project.
        Assert.True(File.Exists(sProject & "rssindex.txt"))
    End Sub

    <Fact>
    Public Sub YouTube_QueriesFromTheEarliestDateSet_SaveCommentsAndRepliesOfMatchingVideos()
        Dim sProject As String = s_NewProject()
        ' Year, month and day for the earliest-date dialog that the first button raises.
        TestDialogs.Answer("2023", "1", "1")
        WithForm(Sub(frm)
                     Raise(frm.cmdSetYouTubeVideosEarliestDate, "OnClick")
                     frm.txtYouTubeV3ApiKey.Text = "standin-key"
                     frm.txtYouTubeQueries.Text = "cycling" & vbCrLf & "zebra"
                     frm.optYouTubeUseAllYouTubeVideos.Checked = True
                     ' Unticked so that the second comment by the same poster (Ugc1b) is kept.
                     frm.chkMaxOneYouTubeCommentPerUser.Checked = False
                     Raise(frm.cmdYouTubeV3SearchesFromBox, "OnClick")
                 End Sub)
        ' Only vidCycle001 is from 2023: its comment, reply and second comment, under the query.
        Dim sComments As List(Of String()) = Rows(sProject & "_Temp/YouTube.comments.txt")
        ' Column 3 holds the comment ID. A reply's ID is its parent's ID with a ".r1"-style
        ' suffix.
        Assert.Equal({"Ugc1a", "Ugc1a.r1", "Ugc1b"}, sComments.Select(Function(r) r(3)).OrderBy(Function(s) s).ToArray)
        Assert.All(sComments, Sub(r) Assert.Equal("cycling", r(0)))
        ' Column 14 is checked only on the reply row.
        Assert.Equal("1", sComments.First(Function(r) r(3) = "Ugc1a.r1")(14))
        ' Each row has a cell under every heading, the poster info last.
        Dim iHeadings As Integer = File.ReadLines(sProject & "_Temp/YouTube.comments.txt").First.Split(ControlChars.Tab).Length
        ' Reply rows are checked too, so a reply that leaves out a cell would fail here.
        Assert.All(sComments, Sub(r) Assert.Equal(iHeadings, r.Length))
    End Sub

    <Fact>
    Public Sub YouTube_MissingApiKey_WarnsAndCollectsNothing()
        Dim sProject As String = s_NewProject()
        WithForm(Sub(frm)
                     frm.txtYouTubeQueries.Text = "rain"
                     frm.txtYouTubeV3ApiKey.Text = ""
                     Raise(frm.cmdYouTubeV3SearchesFromBox, "OnClick")
                 End Sub)
        Assert.Contains(TestDialogs.Seen, Function(s) s.Contains("YouTube Data API v3 key"))
        ' No _Temp folder means the handler returned before collecting anything.
        Assert.False(Directory.Exists(sProject & "_Temp"))
    End Sub

    <Fact>
    Public Sub YouTube_AnonymisedVideoID_CommenterNamesBecomePseudonymsWithAnIndex()
        Dim sProject As String = s_NewProject()
        WithForm(Sub(frm)
                     frm.txtYouTubeV3ApiKey.Text = "standin-key"
                     ' With this option, the queries box holds video IDs instead of search terms.
                     frm.optVideoIDs.Checked = True
                     frm.txtYouTubeQueries.Text = "vidRain0001"
                     frm.chkMaxOneYouTubeCommentPerUser.Checked = False
                     frm.chkAnonymiseUsers.Checked = True
                     frm.chkSaveAnonymisationIndexes.Checked = True
                     Raise(frm.cmdYouTubeV3SearchesFromBox, "OnClick")
                 End Sub)
        Dim sComments As List(Of String()) = Rows(sProject & "_Temp/YouTube.comments.txt")
        Assert.Equal(3, sComments.Count)
        ' Column 7 is the commenter name column. No original first name may be left in it.
        Assert.DoesNotContain(sComments, Function(r) r(7).Contains("Susan") OrElse r(7).Contains("Mary"))
        ' Susan's two comments share one pseudonym, in the name and the channel columns.
        Dim sSusan As String() = sComments.Where(Function(r) r(3) = "Ugr1a" OrElse r(3) = "Ugr1a.r2").Select(Function(r) r(7)).Distinct.ToArray
        Assert.Single(sSusan)
        Assert.StartsWith("@", sSusan(0))
        ' Each index line maps an original "@name" to its pseudonym, separated by a tab.
        Assert.Contains(File.ReadAllLines(sProject & "_Temp/AnonymisationIndex.txt"), Function(s) s.StartsWith("@Susan White" & ControlChars.Tab))
    End Sub

    <Fact>
    Public Sub Reddit_Subreddits_BecomeAProjectOfTheirPosts()
        Dim sProject As String = s_NewProject()
        ' Answers the one Yes/No dialog the Reddit job raises.
        TestDialogs.Answer("Yes")
        WithForm(Sub(frm)
                     frm.txtSubreddits.Text = "cycling" & vbCrLf & "weather"
                     frm.chkAllowOnlyOneCommentPerRedditUser.Checked = False
                     Raise(frm.cmdStartReddit, "OnClick")
                 End Sub)
        Assert.True(File.Exists(sProject & "rssindex.txt"))
        ' Each feed in the project is written as an XML file under "time series". The post titles
        ' are then looked for across all of them together.
        Assert.NotEmpty(Directory.GetFiles(sProject & "time series", "*.xml"))
        Dim sItems As String = String.Join(" ", Directory.GetFiles(sProject & "time series", "*.xml").Select(Function(f) File.ReadAllText(f)))
        Assert.Contains("Lobster mitts changed my life", sItems)
        Assert.Contains("My basement agrees with this headline", sItems)
        ' about.txt records the subreddits collected.
        Assert.Contains("weather", File.ReadAllText(sProject & "about.txt"))
    End Sub

    <Fact>
    Public Sub TikTok_CreatorsVideosOverTwoMonths_TheirCommentsBecomeAProject()
        Dim sProject As String = s_NewProject()
        WithForm(Sub(frm)
                     frm.txtTikTokClientKey.Text = "standin-key"
                     frm.txtTikTokClientSecretKey.Text = "standin-secret"
                     frm.txtTikTokQueries.Text = "@examplereader" & vbCrLf & "@samplecreator"
                     ' Dates are given as yyyyMMdd: 1 January to 28 February 2023.
                     frm.txtTikTokFromDate.Text = "20230101"
                     frm.txtTikTokToDate.Text = "20230228"
                     frm.optQueriesAreTikTokUsers.Checked = True
                     Raise(frm.cmdStartTikTok, "OnClick")
                 End Sub)
        Dim sComments As List(Of String()) = Rows(sProject & "raw data/TikTokVideos comments.txt")
        Assert.Equal(6, sComments.Count)
        Dim rowComment As String() = sComments.First(Function(r) r(1) = "7191000000000000005")
        ' Column 0 holds the creator name without the "@" typed in the query.
        Assert.Equal("samplecreator", rowComment(0))
        Assert.Equal("Cycling through the snow in the city", rowComment(7))
        Assert.True(File.Exists(sProject & "rssindex.txt"))
        Assert.Contains("Data from TikTok comments", File.ReadAllText(sProject & "about.txt"))
    End Sub

    <Fact>
    Public Sub TikTok_StartButton_NeedsQueriesKeyAndSecret()
        s_NewProject()
        WithForm(Sub(frm)
                     frm.txtTikTokClientKey.Text = "key"
                     frm.txtTikTokQueries.Text = "cats"
                     ' With key and queries set but the secret empty, the button stays disabled.
                     ' Setting the secret enables it, so all three boxes are needed.
                     Assert.False(frm.cmdStartTikTok.Enabled)
                     frm.txtTikTokClientSecretKey.Text = "secret"
                     Assert.True(frm.cmdStartTikTok.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Quit_WithDataCollected_WarnsBeforeQuitting()
        Dim sProject As String = s_NewProject()
        ' Any content in the tweet file counts as collected data and brings up the quit warning.
        File.WriteAllText(sProject & "TwitterSearches_Tweets.txt", "x")
        TestDialogs.Answer("No")
        WithForm(Sub(frm) Raise(frm.cmdQuit, "OnClick"))
        Assert.Contains(TestDialogs.Seen, Function(s) s.StartsWith("Are you sure you want to quit?") AndAlso s.Contains("All information will be lost"))
        ' Answering "No" cancels the quit, so the collected file is left in place.
        Assert.True(File.Exists(sProject & "TwitterSearches_Tweets.txt"))
    End Sub

    <Fact>
    Public Sub HelpLinks_AreJoinedAndMarkedVisited()
        s_NewProject()
        WithForm(Sub(frm)
                     ' Links(0) is the label's first link. LinkVisited is only set if the joined
                     ' handler ran.
                     Raise(frm.llblYouTubeV3, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(frm.llblYouTubeV3.Links(0)))
                     Raise(frm.lklSignForTikTokResearch, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(frm.lklSignForTikTokResearch.Links(0)))
                     Assert.True(frm.llblYouTubeV3.LinkVisited)
                     Assert.True(frm.lklSignForTikTokResearch.LinkVisited)
                 End Sub)
    End Sub

    ' ---- Rules ----

    <Fact>
    Public Sub TwitterSearch_FollowsNextTokenPages_ButStopsAtThePilotLimit()
        s_NewProject()
        Dim sURL As String = twitter.sgTwitter2RecentSearchRootURL & "cycling%20OR%20rain&max_results=10"
        Dim iuLast As ULong = 0
        Dim s1 As String = "", s2 As String = "", s3 As String = "", s4 As String = ""
        TestDialogs.Ui(Sub()
                           Dim frm As New Form
                           ' With iuLast = 0 there is no lower ID bound, so the next_token pages
                           ' are followed until all 12 sample tweets are in.
                           twitter.GetTwitterSearchResults("q", sURL, False, False, iuLast, s1, s2, s3, s4, "standin-bearer", twitter.igTwitterV2ApiQueryTypeRecent, Nothing, frm)
                           Assert.Equal(12, twitter.igTwitterEntries)
                           ' The largest ID is that of tweet 12, the newest.
                           Assert.Equal(1612000000000000012UL, twitter.iu_GetLargestIDInResults())
                           twitterMonitor.igTweetsMaxInPilotMode = 10
                           ' The third argument is the only one changed from the first call. With
                           ' it True and the limit lowered to 10, paging stops at 10 of the 12.
                           twitter.GetTwitterSearchResults("q", sURL, True, False, iuLast, s1, s2, s3, s4, "standin-bearer", twitter.igTwitterV2ApiQueryTypeRecent, Nothing, frm)
                           Assert.Equal(10, twitter.igTwitterEntries)
                           ' Only tweets after the last ID saved are asked for.
                           iuLast = 1612000000000000010UL
                           ' Only IDs above 1612000000000000010 count: tweets 11 and 12, hence 2.
                           twitter.GetTwitterSearchResults("q", sURL, False, False, iuLast, s1, s2, s3, s4, "standin-bearer", twitter.igTwitterV2ApiQueryTypeRecent, Nothing, frm)
                           Assert.Equal(2, twitter.igTwitterEntries)
                       End Sub)
    End Sub

    <Fact>
    Public Sub RedditListing_FollowsTheAfterTokenFromPageToPage()
        Dim sProject As String = s_NewProject()
        TestDialogs.Ui(Sub()
                           Dim sw As New StreamWriter(sProject & "listing.txt")
                           ' limit=1 puts one post on each page, so reaching all three means
                           ' following the after token twice. Posts are written newest first, with
                           ' column 7 holding the ID.
                           Reddit.GetSubRedditListingForURL(twitter.s_WebRoot("https://www.reddit.com/") & "r/cycling/new/.json?limit=1", True, "", sw, "c", New Form)
                           sw.Close()
                       End Sub)
        Assert.Equal({"c3", "c2", "c1"}, File.ReadAllLines(sProject & "listing.txt").Select(Function(s) s.Split(ControlChars.Tab)(7)).ToArray)
        ' A listing request that fails is reported.
        TestDialogs.Ui(Sub()
                           Dim sw As New StreamWriter(sProject & "missing.txt")
                           ' The unknown subreddit makes the request fail. The handler reports it
                           ' in a dialog instead of throwing.
                           Reddit.GetSubRedditListingForURL(twitter.s_WebRoot("https://www.reddit.com/") & "r/nosuchsub/new/.json?limit=1", True, "", sw, "c", New Form)
                           sw.Close()
                       End Sub)
        Assert.Contains(TestDialogs.Seen, Function(s) s.StartsWith("Unable to get results"))
        ' A quotation mark in a comment does not end its text.
        Dim sAfter As String = ""
        Dim swQuoted As New StreamWriter(sProject & "quoted.txt")
        ' The body holds JSON-escaped quotes around "go". The text must run on past them to the
        ' closing quote before the id key.
        Reddit.ParseJsonCommentListings("{""kind"": ""Listing"", ""data"": {""children"": [{""kind"": ""t1"", ""data"": {""body"": ""She said \""go\"" and we rode on"", ""id"": ""c9""}}]}}", swQuoted, sAfter)
        swQuoted.Close()
        ' Column 10 holds the comment body.
        Assert.EndsWith("and we rode on", File.ReadAllLines(sProject & "quoted.txt")(0).Split(ControlChars.Tab)(10))
    End Sub

    <Fact>
    Public Sub Dates_TwitterTimeParameters_AndTikTokDates()
        ' Arguments, as the two results show: start minute, end minute, start hour, end hour,
        ' start day, end day, start month, end month, start year, end year. So
        ' (0,59,0,23,1,2,3,3,2021,2021) covers 00:00 on 1 March to 23:59:59 on 2 March.
        Assert.Equal("&start_time=2021-03-01T00:00:00Z&end_time=2021-03-02T23:59:59Z", twitter.s_Twitter2StartAndEndDatesQueryParametersWithMinutes(0, 59, 0, 23, 1, 2, 3, 3, 2021, 2021))
        Assert.Equal("&start_time=2021-03-01T06:30:00Z&end_time=2021-03-01T07:00:00Z", twitter.s_Twitter2StartAndEndDatesQueryParametersWithMinutes(30, 0, 6, 7, 1, 1, 3, 3, 2021, 2021))
        ' 1673776800 Unix seconds is 15 January 2023 10:00 in UTC. The test expects that clock
        ' time.
        Assert.Equal(New Date(2023, 1, 15, 10, 0, 0), TikTok.d_GetTikTokDate("1673776800"))
        ' Relative text is measured from Now. One minute either side allows for the time the call
        ' takes.
        Assert.InRange(TikTok.d_GetTikTokDate("3h ago"), Now.AddHours(-3).AddMinutes(-1), Now.AddHours(-3).AddMinutes(1))
        ' Text that is neither a number nor a relative age throws FormatException instead of
        ' returning a default date.
        Assert.Throws(Of FormatException)(Function() TikTok.d_GetTikTokDate("yesterday"))
        ' The ISO form without seconds is accepted, and the time keeps the clock time written,
        ' 14:05.
        Assert.Equal(New Date(2023, 1, 8, 14, 5, 0), twitterMonitor.d_GetTwitterYouTubeOrScopusOrUnixDate("2023-01-08T14:05Z"))
    End Sub

    <Fact>
    Public Sub TikTokVideoQuery_OverMoreThanThirtyDays_IsSplitIntoWindowsTheApiAccepts()
        Dim sProject As String = s_NewProject()
        Dim sQueryFile As String = sProject & "q.txt"
        ' The blank line between the two queries must be skipped without any warning.
        File.WriteAllLines(sQueryFile, {"read", "", "snow"})
        Dim sListFile As String = ""
        TestDialogs.Ui(Sub()
                           TikTok.sgTikTokClientKey = "k"
                           TikTok.sgTikTokClientSecret = "s"
                           ' The key and secret must be set before the token is requested.
                           TikTok.TikTokSetAccessToken()
                           ' 1 December to 31 January is 62 days, more than one window the API
                           ' accepts, so the range is split. sListFile is filled by the call with
                           ' the path of the saved list.
                           TikTok.TikTokGetVideosMatchingQueries(sQueryFile, "20221201", "20230131", sListFile, New Form)
                       End Sub)
        Dim sVideos As List(Of String()) = Rows(sListFile)
        Assert.Equal({"7190000000000000001", "7190000000000000002", "7190000000000000003"}, sVideos.Select(Function(r) r(0)).OrderBy(Function(s) s).ToArray)
        ' Column 10 holds the query that found the video.
        Assert.Equal("snow", sVideos.First(Function(r) r(0) = "7190000000000000003")(10))
        ' No dialog was shown: the split windows, the blank query line and the token all went
        ' through without a warning.
        Assert.Empty(TestDialogs.Seen)
    End Sub

    <Fact>
    Public Sub Json_ParsesEscapesNestingAndLongNumbers_AndReadsSingleValues()
        ' The 19-digit id is more digits than a Double holds exactly, so it must survive parsing
        ' as its exact text.
        Dim oReply As Object = JSON.o_ParseJson("{""data"": [{""id"": 7190000000000000003, ""text"": ""say \""hi\""\n\u00e9"", ""ok"": true, ""none"": null, ""m"": {""n"": [1, 2]}}], ""meta"": {}}")
        Dim oItem As Object = JSON.l_JsonList(oReply, "data")(0)
        Assert.Equal("7190000000000000003", JSON.s_JsonText(oItem, "id"))
        Assert.Equal("say ""hi""" & vbLf & "é", JSON.s_JsonText(oItem, "text"))
        Assert.Equal("true", JSON.s_JsonText(oItem, "ok"))
        ' null and missing paths both give "", so callers cannot tell them apart by this value.
        Assert.Equal("", JSON.s_JsonText(oItem, "none"))
        ' Dotted paths step through nested objects: "m.n" is the array inside m.
        Assert.Equal(2, JSON.l_JsonList(oItem, "m.n").Count)
        Assert.Equal("", JSON.s_JsonText(oReply, "meta.next_token"))
        ' A key with no value is malformed and throws FormatException.
        Assert.Throws(Of FormatException)(Function() JSON.o_ParseJson("{""a"": }"))
        Dim sToken As String = "{""access_token"": ""abc"", ""expires_in"": 3600, ""scope"": ""read""}"
        Assert.Equal("abc", JSON.s_GetJsonValue(sToken, "access_token", 0, sToken.Length))
        Assert.Equal("3600", JSON.s_GetJsonValue(sToken, "expires_in", 0, sToken.Length))
        ' The last two arguments bound the search. "scope" lies past position 20, so it is not
        ' found and "" comes back.
        Assert.Equal("", JSON.s_GetJsonValue(sToken, "scope", 0, 20))
        ' A string ending in an escaped backslash still closes at its quote.
        Dim sPath As String = "{""dir"": ""C:\\"", ""n"": 1}"
        ' Inside the JSON, C:\\ is an escaped backslash, so the quote after it closes the string.
        ' The content end found from position 1 is the final brace, at Length - 1.
        Assert.Equal(sPath.Length - 1, JSON.i_GetPositionOfContentEnd(sPath, 1, "{", "}"))
    End Sub
End Class
