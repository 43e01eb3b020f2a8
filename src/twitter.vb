''' <summary>
''' The program's shared settings and Twitter members, used across the program as twitter.X.
''' </summary>
Module twitter

    ' ---- Shared members: variant flags, data source, caption nouns, helpers ----

    ''' <summary>
    ''' The address to call for a web service's root: the real one, or, when the setting
    ''' WebStandInAddress holds an address, the same host and path under that address.
    ''' </summary>
    Public Function s_WebRoot(ByVal sRealRoot As String) As String
        Dim sStandIn As String = My.Settings.WebStandInAddress
        If sStandIn = "" Then Return sRealRoot
        Return sStandIn & sRealRoot.Substring(sRealRoot.IndexOf("//") + 2)
    End Function

    ' ---- Twitter API ----

    ''' <summary>Query types of the Twitter API v2 (None: v1.1 calls with user access tokens).</summary>
    Public Const igTwitterV2ApiQueryTypeNone As Integer = 0
    Public Const igTwitterV2ApiQueryTypeRecent As Integer = 1
    Public Const igTwitterV2ApiQueryTypeAcademic As Integer = 2
    Public Const igTwitterV2ApiQueryTypeTimeline As Integer = 3

    ''' <summary>Tweets held from the last search or timeline call, and those skipped as already saved.</summary>
    Public igTwitterEntries As Integer
    Public igTwitterEntriesAlreadySaved As Integer
    ''' <summary>Tweets written to results files in this session.</summary>
    Public igTweetsSaved As Integer
    ''' <summary>The last API problem, shown after progress counts ("" when none).</summary>
    Public sgTwitterWarning As String = ""
    ''' <summary>True while a long monitoring run goes on, so problems are logged rather than shown in message boxes.</summary>
    Public bgTwitterSilentMode As Boolean
    Public bgTwitter2TimelineRemoveRetweets As Boolean

    Private Const sgTwitterFields As String = "&tweet.fields=created_at,lang,author_id,public_metrics,geo,in_reply_to_user_id&expansions=author_id,geo.place_id,in_reply_to_user_id&user.fields=username,name,location,description,public_metrics,created_at&place.fields=full_name,country_code,country"

    ''' <summary>API v1.1 standard search; the query and sgTwitterURLStandardEnglishEnd follow.</summary>
    Public ReadOnly Property sgTwitterSearchRootURL As String
        Get
            Return s_WebRoot("https://api.twitter.com/1.1/search/tweets.json?q=")
        End Get
    End Property
    Public ReadOnly Property sgTwitterURLStandardEnglishEnd As String
        Get
            Return "&lang=en&count=100&tweet_mode=extended"
        End Get
    End Property
    ''' <summary>API v1.1 user timeline; the screen name follows.</summary>
    Public ReadOnly Property sgTwitterTimelineRootURL As String
        Get
            Return s_WebRoot("https://api.twitter.com/1.1/statuses/user_timeline.json?screen_name=")
        End Get
    End Property
    Public ReadOnly Property sgTwitter2BaseURL As String
        Get
            Return s_WebRoot("https://api.twitter.com/2/")
        End Get
    End Property
    Public ReadOnly Property sgTwitter2RecentSearchRootURL As String
        Get
            Return sgTwitter2BaseURL & "tweets/search/recent?query="
        End Get
    End Property
    Public ReadOnly Property sgTwitter2RecentSearchRootUrlEnding As String
        Get
            Return "&max_results=100" & sgTwitterFields
        End Get
    End Property
    Public ReadOnly Property sgTwitter2ArchiveSearchRootURL As String
        Get
            Return sgTwitter2BaseURL & "tweets/search/all?query="
        End Get
    End Property
    Public ReadOnly Property sgTwitter2ArchiveSearchRootUrlEnding As String
        Get
            Return "&max_results=500" & sgTwitterFields
        End Get
    End Property
    ''' <summary>User timeline v2: Part1 &amp; user ID &amp; Part2 &amp; Ending.</summary>
    Public ReadOnly Property sgTwitter2TimelineRootUrlPart1 As String
        Get
            Return sgTwitter2BaseURL & "users/"
        End Get
    End Property
    Public ReadOnly Property sgTwitter2TimelineRootUrlPart2 As String
        Get
            Return "/tweets"
        End Get
    End Property
    Public ReadOnly Property sgTwitter2TimelineRootUrlEnding As String
        Get
            Return "?max_results=100" & sgTwitterFields
        End Get
    End Property

    ''' <summary>Rows of the last search or timeline call, in the results file's columns after the label.</summary>
    Private lgTwitterResults As New List(Of String())
    ''' <summary>Authors met since the last reset, by user ID: the columns of Twitter2UserInfo.txt.</summary>
    Private dgTwitter2Authors As New Dictionary(Of String, String())
    Private sgTwitterBearerToken As String = ""
    Private sgTwitterAcademicBearerToken As String = ""
    Private sgTwitterConsumerKey As String = ""
    Private sgTwitterConsumerSecret As String = ""

    ''' <summary>
    ''' OAuth 1.0a PIN sign-in of a Twitter user: asks for the app's consumer key and secret (once a
    ''' session), gets a request token, opens the authorisation page, asks for the PIN and exchanges it
    ''' for the user's access token. Tokens stay "" when the user cancels or the service refuses.
    ''' </summary>
    Public Sub AuthorizeUser(ByRef sConsumerKey As String, ByRef sConsumerSecret As String, ByRef sAccessToken As String, ByRef sAccessTokenSecret As String, ByRef sUserID As String, ByRef sScreenName As String)
        Dim sReply As String
        Dim iStatus As Integer
        Dim hdrHeaders As Net.WebHeaderCollection = Nothing
        Dim sURL As String

        If sgTwitterConsumerKey = "" Then sgTwitterConsumerKey = InputBox("Twitter API consumer key (API key) of your developer app?", "Twitter sign-in").Trim
        If sgTwitterConsumerKey = "" Then Exit Sub
        If sgTwitterConsumerSecret = "" Then sgTwitterConsumerSecret = InputBox("Twitter API consumer secret (API key secret) of your developer app?", "Twitter sign-in").Trim
        If sgTwitterConsumerSecret = "" Then Exit Sub
        sConsumerKey = sgTwitterConsumerKey
        sConsumerSecret = sgTwitterConsumerSecret

        sURL = s_WebRoot("https://api.twitter.com/oauth/request_token")
        sReply = s_TwitterApiRequest(sURL, s_TwitterOAuth1Header("POST", sURL, "oob", sConsumerKey, sConsumerSecret, "", ""), "POST", iStatus, hdrHeaders)
        Dim sRequestToken As String = s_TwitterFormValue(sReply, "oauth_token")
        Dim sRequestSecret As String = s_TwitterFormValue(sReply, "oauth_token_secret")
        If iStatus <> 200 OrElse sRequestToken = "" Then
            MsgBox("Twitter sign-in failed: " & iStatus & " " & sReply)
            Exit Sub
        End If

        OpenPageInBrowser(s_WebRoot("https://api.twitter.com/oauth/authorize") & "?oauth_token=" & sRequestToken)
        Dim sPin As String = InputBox("Please authorise Mozdeh in the web page that has opened, then enter the PIN shown there.", "Twitter sign-in").Trim
        If sPin = "" Then Exit Sub

        sURL = s_WebRoot("https://api.twitter.com/oauth/access_token")
        sReply = s_TwitterApiRequest(sURL, s_TwitterOAuth1Header("POST", sURL & "?oauth_verifier=" & sPin, "", sConsumerKey, sConsumerSecret, sRequestToken, sRequestSecret), "POST", iStatus, hdrHeaders, "oauth_verifier=" & sPin)
        If iStatus <> 200 Then
            MsgBox("Twitter sign-in failed: " & iStatus & " " & sReply)
            Exit Sub
        End If
        sAccessToken = s_TwitterFormValue(sReply, "oauth_token")
        sAccessTokenSecret = s_TwitterFormValue(sReply, "oauth_token_secret")
        sUserID = s_TwitterFormValue(sReply, "user_id")
        sScreenName = s_TwitterFormValue(sReply, "screen_name")
    End Sub

    ''' <summary>The bearer token of an Academic Research project (asked once a session); "" when cancelled.</summary>
    Public Function s_AcademicTwitterAuthorisation() As String
        If sgTwitterAcademicBearerToken = "" Then sgTwitterAcademicBearerToken = InputBox("Enter the bearer token of your Twitter Academic Research project.", "Twitter academic access").Trim
        Return sgTwitterAcademicBearerToken
    End Function

    ''' <summary>The bearer token of a Twitter developer project (asked once a session); "" when cancelled.</summary>
    Public Function s_TwitterV2BearerAuthorisation() As String
        If sgTwitterBearerToken = "" Then sgTwitterBearerToken = InputBox("Enter the bearer token of your Twitter developer project.", "Twitter developer access").Trim
        Return sgTwitterBearerToken
    End Function

    ''' <summary>
    ''' Looks up comma-separated usernames (with or without @) in batches of 100 and returns their
    ''' user IDs, comma-separated, in the order found. Unknown names are left out.
    ''' </summary>
    Public Function s_Twitter2GetUserIds(ByVal sUsernames As String, ByVal sBearerToken As String) As String
        Dim sNames() As String = sUsernames.Replace("@", "").Replace(" ", "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        Dim sIDs As New List(Of String)
        Dim iStatus As Integer
        Dim hdrHeaders As Net.WebHeaderCollection = Nothing
        For iBatch As Integer = 0 To sNames.Length - 1 Step 100
            Dim sBatch As String = String.Join(",", sNames, iBatch, Math.Min(100, sNames.Length - iBatch))
            Dim sReply As String = s_TwitterApiRequest(sgTwitter2BaseURL & "users/by?usernames=" & Uri.EscapeDataString(sBatch), "Bearer " & sBearerToken, "GET", iStatus, hdrHeaders)
            If iStatus <> 200 Then
                sgTwitterWarning = " users/by " & iStatus
                Continue For
            End If
            For Each oUser As Object In l_JsonList(o_ParseJson(sReply), "data")
                sIDs.Add(s_JsonText(oUser, "id"))
            Next
        Next
        Return String.Join(",", sIDs)
    End Function

    ''' <summary>
    ''' Runs one API v2 search (recent or full archive) and holds the tweets for PrintTwitterResults,
    ''' following next_token pages: all of them, or up to igTweetsMaxInPilotMode tweets when
    ''' bGetFirstResultsPagesOnly. Only tweets newer than iuLastID are asked for. Rate limits are
    ''' waited out; other errors end the search and set sgTwitterWarning.
    ''' </summary>
    Public Sub GetTwitterSearchResults(ByRef sLabel As String, ByVal sURL As String, ByVal bGetFirstResultsPagesOnly As Boolean, ByVal bAddReplyToUsersToTweetIfMissing As Boolean, ByRef iuLastID As ULong, ByRef sNextCursor As String, ByRef sPrevCursor As String, ByRef sCursor As String, ByRef sQueryName As String, ByRef sAuthorisation As String, ByVal iTwitterV2ApiQueryType As Integer, ByRef swResults As IO.StreamWriter, ByRef frmForm As Form)
        lgTwitterResults.Clear()
        sgTwitterWarning = ""
        sQueryName = sLabel
        sCursor = ""
        sNextCursor = ""
        If iuLastID > 0 Then sURL &= "&since_id=" & iuLastID.ToString
        Do
            sPrevCursor = sCursor
            sCursor = sNextCursor
            If Not b_GetTwitter2Page(sURL, "next_token", sCursor, "Bearer " & sAuthorisation, bAddReplyToUsersToTweetIfMissing, sNextCursor, frmForm) Then Exit Do
            frmForm.Text = s_CleanedSearchQuery(sLabel) & ": " & lgTwitterResults.Count & " tweets"
            Application.DoEvents()
            If bGetFirstResultsPagesOnly AndAlso lgTwitterResults.Count >= igTweetsMaxInPilotMode Then Exit Do
            ' The full-archive search allows one request a second.
            If iTwitterV2ApiQueryType = igTwitterV2ApiQueryTypeAcademic AndAlso sNextCursor <> "" Then ResponsiveSleep(1000)
        Loop While sNextCursor <> ""
        igTwitterEntries = lgTwitterResults.Count
    End Sub

    ''' <summary>
    ''' Gets a user's timeline (API v2, up to 3,200 tweets through pagination_token pages) into the
    ''' results held for PrintTwitterResults, with the bearer token or, when it is "", the user's
    ''' OAuth 1.0a access token.
    ''' </summary>
    Public Sub GetTwitterTimeline(ByVal sURL As String, ByVal bAddReplyToUsersToTweetIfMissing As Boolean, ByRef oauth_consumer_key As String, ByRef oauth_consumer_secret As String, ByRef oauth_token As String, ByRef oauth_token_secret As String, ByRef oauth_bearer_key As String, ByRef frmForm As Form)
        Dim sNextCursor As String = ""
        Dim sCursor As String
        Dim sAuthorisation As String
        lgTwitterResults.Clear()
        sgTwitterWarning = ""
        Do
            sCursor = sNextCursor
            If oauth_bearer_key <> "" Then
                sAuthorisation = "Bearer " & oauth_bearer_key
            Else
                sAuthorisation = s_TwitterOAuth1Header("GET", s_TwitterPageURL(sURL, "pagination_token", sCursor), "", oauth_consumer_key, oauth_consumer_secret, oauth_token, oauth_token_secret)
            End If
            If Not b_GetTwitter2Page(sURL, "pagination_token", sCursor, sAuthorisation, bAddReplyToUsersToTweetIfMissing, sNextCursor, frmForm) Then Exit Do
        Loop While sNextCursor <> "" AndAlso lgTwitterResults.Count < 3200
        igTwitterEntries = lgTwitterResults.Count
    End Sub

    Private Function s_TwitterPageURL(ByVal sURL As String, ByVal sTokenName As String, ByVal sToken As String) As String
        If sToken = "" Then Return sURL
        Return sURL & If(sURL.IndexOf("?") >= 0, "&", "?") & sTokenName & "=" & Uri.EscapeDataString(sToken)
    End Function

    ''' <summary>
    ''' Fetches one page of an API v2 tweet list and adds its tweets to the held results and its
    ''' users to the author list. Returns False on an error other than a rate limit, which is waited
    ''' out (at most 15 minutes) and retried.
    ''' </summary>
    Private Function b_GetTwitter2Page(ByVal sURL As String, ByVal sTokenName As String, ByVal sToken As String, ByVal sAuthorisation As String, ByVal bAddReplyToUsersToTweetIfMissing As Boolean, ByRef sNextToken As String, ByRef frmForm As Form) As Boolean
        Dim iStatus As Integer
        Dim hdrHeaders As Net.WebHeaderCollection = Nothing
        Dim sReply As String
        sNextToken = ""
        Do
            sReply = s_TwitterApiRequest(s_TwitterPageURL(sURL, sTokenName, sToken), sAuthorisation, "GET", iStatus, hdrHeaders)
            If iStatus <> 429 Then Exit Do
            Dim iWaitSecs As Long = 60
            If hdrHeaders IsNot Nothing AndAlso hdrHeaders("x-rate-limit-reset") <> "" Then iWaitSecs = CLng(Val(hdrHeaders("x-rate-limit-reset"))) - DateTimeOffset.UtcNow.ToUnixTimeSeconds() + 1
            iWaitSecs = Math.Max(1, Math.Min(iWaitSecs, 900))
            sgTwitterWarning = " Rate limit: waiting " & iWaitSecs & "s"
            frmForm.Text = igTweetsSaved & " tweets." & sgTwitterWarning
            ResponsiveSleep(CInt(iWaitSecs * 1000))
        Loop
        If iStatus <> 200 Then
            sgTwitterWarning = " Error " & iStatus & ": " & s_StripLfCrTab(sReply)
            If Not bgTwitterSilentMode Then MsgBox("Twitter API error " & iStatus & vbCrLf & sReply)
            Return False
        End If

        Dim oPage As Object = o_ParseJson(sReply)
        Dim dUsers As New Dictionary(Of String, Object)
        Dim dPlaces As New Dictionary(Of String, Object)
        For Each oUser As Object In l_JsonList(oPage, "includes.users")
            dUsers(s_JsonText(oUser, "id")) = oUser
            dgTwitter2Authors(s_JsonText(oUser, "id")) = New String() {s_JsonText(oUser, "id"), s_JsonText(oUser, "username"), s_StripLfCrTab(s_JsonText(oUser, "name")), s_StripLfCrTab(s_JsonText(oUser, "location")), s_StripLfCrTab(s_JsonText(oUser, "description")), s_JsonText(oUser, "public_metrics.followers_count"), s_JsonText(oUser, "public_metrics.following_count"), s_JsonText(oUser, "public_metrics.tweet_count"), s_JsonText(oUser, "created_at")}
        Next
        For Each oPlace As Object In l_JsonList(oPage, "includes.places")
            dPlaces(s_JsonText(oPlace, "id")) = oPlace
        Next
        For Each oTweet As Object In l_JsonList(oPage, "data")
            Dim oAuthor As Object = Nothing
            Dim oPlace As Object = Nothing
            dUsers.TryGetValue(s_JsonText(oTweet, "author_id"), oAuthor)
            dPlaces.TryGetValue(s_JsonText(oTweet, "geo.place_id"), oPlace)
            Dim sText As String = s_JsonText(oTweet, "text")
            Dim sReplyTo As String = ""
            Dim oReplyTo As Object = Nothing
            If dUsers.TryGetValue(s_JsonText(oTweet, "in_reply_to_user_id"), oReplyTo) Then sReplyTo = s_JsonText(oReplyTo, "username")
            If bAddReplyToUsersToTweetIfMissing AndAlso sReplyTo <> "" AndAlso sText.IndexOf("@" & sReplyTo, StringComparison.OrdinalIgnoreCase) < 0 Then sText = "@" & sReplyTo & " " & sText
            lgTwitterResults.Add(New String() {s_JsonText(oTweet, "id"), s_JsonText(oTweet, "created_at"), s_StripLfCrTab(sText), s_JsonText(oTweet, "lang"), s_JsonText(oPlace, "full_name"), s_JsonText(oPlace, "country_code"), s_StripLfCrTab(s_JsonText(oAuthor, "name")), s_JsonText(oAuthor, "username"), s_JsonText(oAuthor, "public_metrics.followers_count"), s_JsonText(oTweet, "public_metrics.retweet_count"), s_JsonText(oTweet, "public_metrics.like_count"), s_JsonText(oTweet, "public_metrics.reply_count"), sReplyTo, s_JsonText(oTweet, "author_id")})
        Next
        sNextToken = s_JsonText(oPage, "meta.next_token")
        Return True
    End Function

    ''' <summary>Writes the column headings of a tweets results file (the same for every query type).</summary>
    Public Sub PrintTwitterResultsHeading(ByVal iTwitterV2ApiQueryType As Integer, ByRef swResults As IO.StreamWriter)
        swResults.WriteLine("Query" & vbTab & "TweetID" & vbTab & "Published" & vbTab & "Title" & vbTab & "Language" & vbTab & "Place" & vbTab & "CountryCode" & vbTab & "AuthorName" & vbTab & "AuthorURL" & vbTab & "Followers" & vbTab & "Retweets" & vbTab & "Likes" & vbTab & "Replies" & vbTab & "InReplyTo" & vbTab & "AuthorID")
    End Sub

    ''' <summary>Writes the held tweets, each under the label of its query, and counts them in igTweetsSaved.</summary>
    Public Sub PrintTwitterResults(ByRef sLabel As String, ByRef swResults As IO.StreamWriter)
        PrintTwitterResults(sLabel, "", swResults)
    End Sub

    ''' <summary>As above, with sLabelSuffix (when not "") added to the label after a space.</summary>
    Public Sub PrintTwitterResults(ByRef sLabel As String, ByVal sLabelSuffix As String, ByRef swResults As IO.StreamWriter)
        Dim sFullLabel As String = s_StripLfCrTab(sLabel)
        If sLabelSuffix <> "" Then sFullLabel &= " " & sLabelSuffix
        For Each sRow As String() In lgTwitterResults
            swResults.WriteLine(sFullLabel & vbTab & String.Join(vbTab, sRow))
        Next
        igTweetsSaved += lgTwitterResults.Count
    End Sub

    ''' <summary>The largest tweet ID among the held results (0 when none).</summary>
    Public Function iu_GetLargestIDInResults() As ULong
        Dim iuLargest As ULong = 0
        Dim iuID As ULong
        For Each sRow As String() In lgTwitterResults
            If ULong.TryParse(sRow(0), iuID) AndAlso iuID > iuLargest Then iuLargest = iuID
        Next
        Return iuLargest
    End Function

    ''' <summary>Appends the authors met so far to the project's Twitter2UserInfo.txt (user ID, username, name, location, ...).</summary>
    Public Sub SaveTwitter2UserInfo()
        Dim sFile As String = sgRSSDataFolder & sgActiveProject & "Twitter2UserInfo.txt"
        Dim bNew As Boolean = Not IO.File.Exists(sFile)
        Dim sw As New IO.StreamWriter(sFile, True, System.Text.Encoding.UTF8)
        If bNew Then sw.WriteLine("UserID" & vbTab & "UserName" & vbTab & "Name" & vbTab & "Location" & vbTab & "Description" & vbTab & "Followers" & vbTab & "Following" & vbTab & "Tweets" & vbTab & "Created")
        For Each sAuthor As String() In dgTwitter2Authors.Values
            sw.WriteLine(String.Join(vbTab, sAuthor))
        Next
        sw.Close()
    End Sub

    Public Sub ResetTwitter2AuthorArrays()
        dgTwitter2Authors.Clear()
    End Sub

    ''' <summary>
    ''' Gets one tweet by status ID (API v1.1, user access token) and writes it to sw in the results
    ''' columns (label "StatusID"), the raw reply to swJson when given. iRateLimiting gets the calls
    ''' left in this window and iSecondsToWait the seconds until it resets.
    ''' </summary>
    Public Sub SaveTweetFromTwitterStatusIDWithUserAccessToken(ByVal sStatusID As String, ByRef sw As IO.StreamWriter, ByRef swJson As IO.StreamWriter, ByRef sConsumerKey As String, ByRef sConsumerSecret As String, ByRef sAccessToken As String, ByRef sAccessTokenSecret As String, ByRef iRateLimiting As Integer, ByRef iSecondsToWait As Integer)
        Dim sURL As String = s_WebRoot("https://api.twitter.com/1.1/statuses/show.json") & "?id=" & Uri.EscapeDataString(sStatusID.Trim) & "&tweet_mode=extended"
        Dim iStatus As Integer
        Dim hdrHeaders As Net.WebHeaderCollection = Nothing
        Dim sReply As String = s_TwitterApiRequest(sURL, s_TwitterOAuth1Header("GET", sURL, "", sConsumerKey, sConsumerSecret, sAccessToken, sAccessTokenSecret), "GET", iStatus, hdrHeaders)

        iRateLimiting = 1
        iSecondsToWait = 0
        If hdrHeaders IsNot Nothing AndAlso hdrHeaders("x-rate-limit-remaining") <> "" Then
            iRateLimiting = CInt(Val(hdrHeaders("x-rate-limit-remaining")))
            iSecondsToWait = CInt(Math.Max(0, Val(hdrHeaders("x-rate-limit-reset")) - DateTimeOffset.UtcNow.ToUnixTimeSeconds()))
        End If
        If swJson IsNot Nothing Then swJson.WriteLine(sReply)
        If iStatus <> 200 Then
            sgTwitterWarning = " " & sStatusID & ": " & iStatus
            Exit Sub
        End If

        Dim oTweet As Object = o_ParseJson(sReply)
        Dim sText As String = s_JsonText(oTweet, "full_text")
        If sText = "" Then sText = s_JsonText(oTweet, "text")
        Dim sDate As String = s_JsonText(oTweet, "created_at")
        Dim dDate As Date
        If Date.TryParseExact(sDate, "ddd MMM dd HH:mm:ss '+0000' yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal, dDate) Then sDate = dDate.ToString("yyyy-MM-ddTHH:mm:ssZ")
        sw.WriteLine("StatusID" & vbTab & s_JsonText(oTweet, "id_str") & vbTab & sDate & vbTab & s_StripLfCrTab(sText) & vbTab & s_JsonText(oTweet, "lang") & vbTab & s_JsonText(oTweet, "place.full_name") & vbTab & s_JsonText(oTweet, "place.country_code") & vbTab & s_StripLfCrTab(s_JsonText(oTweet, "user.name")) & vbTab & s_JsonText(oTweet, "user.screen_name") & vbTab & s_JsonText(oTweet, "user.followers_count") & vbTab & s_JsonText(oTweet, "retweet_count") & vbTab & s_JsonText(oTweet, "favorite_count") & vbTab & "" & vbTab & s_JsonText(oTweet, "in_reply_to_screen_name") & vbTab & s_JsonText(oTweet, "user.id_str"))
        igTweetsSaved += 1
    End Sub

    ''' <summary>
    ''' The start_time and end_time parameters of an API v2 search, e.g.
    ''' "&amp;start_time=2021-03-01T00:00:00Z&amp;end_time=2021-03-01T06:00:00Z". An end at 23:59 takes the
    ''' whole last minute of the day.
    ''' </summary>
    Public Function s_Twitter2StartAndEndDatesQueryParametersWithMinutes(ByVal iStartMinute As Integer, ByVal iEndMinute As Integer, ByVal iStartHour As Integer, ByVal iEndHour As Integer, ByVal iStartDay As Integer, ByVal iEndDay As Integer, ByVal iStartMonth As Integer, ByVal iEndMonth As Integer, ByVal iStartYear As Integer, ByVal iEndYear As Integer) As String
        Dim dStart As New Date(iStartYear, iStartMonth, iStartDay, iStartHour, iStartMinute, 0)
        Dim dEnd As New Date(iEndYear, iEndMonth, iEndDay, iEndHour, iEndMinute, If(iEndHour = 23 AndAlso iEndMinute = 59, 59, 0))
        Return "&start_time=" & dStart.ToString("yyyy-MM-ddTHH:mm:ssZ", Globalization.CultureInfo.InvariantCulture) & "&end_time=" & dEnd.ToString("yyyy-MM-ddTHH:mm:ssZ", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Fetches sURL (any web address, through the stand-in when one is set) as a check that the web
    ''' can be reached, returning the page text or the error message.
    ''' </summary>
    Public Function s_RunTestLikeTwitterQueryWithUserAccessToken(ByVal sURL As String) As String
        Try
            Using wc As New Net.WebClient
                wc.Encoding = System.Text.Encoding.UTF8
                Return wc.DownloadString(s_WebRoot(sURL))
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Looks up the users of the given feeds (sgFeedURL holds each username) with API v2 in batches
    ''' of 100. Each user found is appended to srOut in the Twitter2UserInfo.txt columns and to
    ''' srProjectOut as UserName, Country, DisplayName, Location, Description. Returns False when no
    ''' bearer token is given or a request fails.
    ''' </summary>
    Public Function b_GetTwitterUserInfoFromUsernameList(ByRef iFeeds() As Integer, ByVal iFeedCount As Integer, ByRef srOut As IO.StreamWriter, ByRef srProjectOut As IO.StreamWriter, ByRef frmForm As Form) As Boolean
        Dim sBearer As String = s_TwitterV2BearerAuthorisation()
        Dim iStatus As Integer
        Dim hdrHeaders As Net.WebHeaderCollection = Nothing
        Dim bOK As Boolean = sBearer <> ""
        srProjectOut.WriteLine("UserName" & vbTab & "Country" & vbTab & "DisplayName" & vbTab & "Location" & vbTab & "Description")
        For iBatch As Integer = 1 To iFeedCount Step 100
            If Not bOK Then Exit For
            Dim sNames As New List(Of String)
            For i As Integer = iBatch To Math.Min(iFeedCount, iBatch + 99)
                sNames.Add(sgFeedURL(iFeeds(i)))
            Next
            frmForm.Text = "Users " & iBatch & "-" & (iBatch + sNames.Count - 1) & " of " & iFeedCount
            Application.DoEvents()
            Dim sReply As String = s_TwitterApiRequest(sgTwitter2BaseURL & "users/by?usernames=" & Uri.EscapeDataString(String.Join(",", sNames)) & "&user.fields=location,description,public_metrics,created_at", "Bearer " & sBearer, "GET", iStatus, hdrHeaders)
            If iStatus <> 200 Then
                sgTwitterWarning = " users/by " & iStatus
                bOK = False
                Exit For
            End If
            For Each oUser As Object In l_JsonList(o_ParseJson(sReply), "data")
                Dim sLocation As String = s_StripLfCrTab(s_JsonText(oUser, "location"))
                srOut.WriteLine(s_JsonText(oUser, "id") & vbTab & s_JsonText(oUser, "username") & vbTab & s_StripLfCrTab(s_JsonText(oUser, "name")) & vbTab & sLocation & vbTab & s_StripLfCrTab(s_JsonText(oUser, "description")) & vbTab & s_JsonText(oUser, "public_metrics.followers_count") & vbTab & s_JsonText(oUser, "public_metrics.following_count") & vbTab & s_JsonText(oUser, "public_metrics.tweet_count") & vbTab & s_JsonText(oUser, "created_at"))
                srProjectOut.WriteLine(s_JsonText(oUser, "username") & vbTab & Countries.s_FindCountryInTwitterLocationField(sLocation) & vbTab & s_StripLfCrTab(s_JsonText(oUser, "name")) & vbTab & sLocation & vbTab & s_StripLfCrTab(s_JsonText(oUser, "description")))
            Next
        Next
        srOut.Close()
        srProjectOut.Close()
        Return bOK
    End Function

    ''' <summary>
    ''' Sends one request with the given Authorization header (and an optional form body) and
    ''' returns the reply text, also for error statuses; iStatus gets the HTTP status (0 when no
    ''' reply came) and hdrHeaders the reply headers.
    ''' </summary>
    Private Function s_TwitterApiRequest(ByVal sURL As String, ByVal sAuthorisation As String, ByVal sMethod As String, ByRef iStatus As Integer, ByRef hdrHeaders As Net.WebHeaderCollection, Optional ByVal sFormBody As String = "") As String
        Dim hrqRequest As Net.HttpWebRequest = CType(Net.WebRequest.Create(sURL), Net.HttpWebRequest)
        Dim hrsResponse As Net.HttpWebResponse = Nothing
        hrqRequest.Method = sMethod
        If sAuthorisation <> "" Then hrqRequest.Headers.Add("Authorization", sAuthorisation)
        Try
            If sMethod = "POST" Then
                Dim byBody() As Byte = System.Text.Encoding.UTF8.GetBytes(sFormBody)
                hrqRequest.ContentType = "application/x-www-form-urlencoded"
                hrqRequest.ContentLength = byBody.Length
                Using st As IO.Stream = hrqRequest.GetRequestStream()
                    st.Write(byBody, 0, byBody.Length)
                End Using
            End If
            hrsResponse = CType(hrqRequest.GetResponse(), Net.HttpWebResponse)
        Catch ex As Net.WebException
            hrsResponse = CType(ex.Response, Net.HttpWebResponse)
            If hrsResponse Is Nothing Then
                iStatus = 0
                hdrHeaders = Nothing
                Return ex.Message
            End If
        End Try
        iStatus = CInt(hrsResponse.StatusCode)
        hdrHeaders = hrsResponse.Headers
        Using sr As New IO.StreamReader(hrsResponse.GetResponseStream(), System.Text.Encoding.UTF8)
            s_TwitterApiRequest = sr.ReadToEnd()
        End Using
        hrsResponse.Close()
    End Function

    ''' <summary>
    ''' The OAuth 1.0a (HMAC-SHA1) Authorization header for a request to sURL, whose query
    ''' parameters are signed with the oauth_ ones.
    ''' </summary>
    Private Function s_TwitterOAuth1Header(ByVal sMethod As String, ByVal sURL As String, ByVal sCallback As String, ByVal sConsumerKey As String, ByVal sConsumerSecret As String, ByVal sToken As String, ByVal sTokenSecret As String) As String
        Dim lParams As New SortedDictionary(Of String, String)(StringComparer.Ordinal)
        Dim sBaseURL As String = sURL
        Dim iQuery As Integer = sURL.IndexOf("?")
        If iQuery >= 0 Then
            sBaseURL = sURL.Substring(0, iQuery)
            For Each sPair As String In sURL.Substring(iQuery + 1).Split("&"c)
                If sPair = "" Then Continue For
                Dim iEq As Integer = sPair.IndexOf("=")
                If iEq < 0 Then
                    lParams(Uri.UnescapeDataString(sPair)) = ""
                Else
                    lParams(Uri.UnescapeDataString(sPair.Substring(0, iEq))) = Uri.UnescapeDataString(sPair.Substring(iEq + 1))
                End If
            Next
        End If
        Dim dOAuth As New SortedDictionary(Of String, String)(StringComparer.Ordinal)
        dOAuth("oauth_consumer_key") = sConsumerKey
        dOAuth("oauth_nonce") = Guid.NewGuid.ToString("N")
        dOAuth("oauth_signature_method") = "HMAC-SHA1"
        dOAuth("oauth_timestamp") = DateTimeOffset.UtcNow.ToUnixTimeSeconds().ToString
        dOAuth("oauth_version") = "1.0"
        If sToken <> "" Then dOAuth("oauth_token") = sToken
        If sCallback <> "" Then dOAuth("oauth_callback") = sCallback
        For Each kv In dOAuth
            lParams(kv.Key) = kv.Value
        Next
        Dim sParams As New List(Of String)
        For Each kv In lParams
            sParams.Add(Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value))
        Next
        Dim sSignatureBase As String = sMethod.ToUpper & "&" & Uri.EscapeDataString(sBaseURL) & "&" & Uri.EscapeDataString(String.Join("&", sParams))
        Using hmac As New Security.Cryptography.HMACSHA1(System.Text.Encoding.ASCII.GetBytes(Uri.EscapeDataString(sConsumerSecret) & "&" & Uri.EscapeDataString(sTokenSecret)))
            dOAuth("oauth_signature") = Convert.ToBase64String(hmac.ComputeHash(System.Text.Encoding.ASCII.GetBytes(sSignatureBase)))
        End Using
        Dim sHeader As New List(Of String)
        For Each kv In dOAuth
            sHeader.Add(Uri.EscapeDataString(kv.Key) & "=""" & Uri.EscapeDataString(kv.Value) & """")
        Next
        Return "OAuth " & String.Join(", ", sHeader)
    End Function

    ''' <summary>A value of a form-encoded reply such as "oauth_token=a&amp;oauth_token_secret=b" ("" when missing).</summary>
    Private Function s_TwitterFormValue(ByVal sForm As String, ByVal sName As String) As String
        For Each sPair As String In sForm.Split("&"c)
            If sPair.StartsWith(sName & "=") Then Return Uri.UnescapeDataString(sPair.Substring(sName.Length + 1))
        Next
        Return ""
    End Function


    ' ---- Networks and gender split of raw tweet files ----

End Module
