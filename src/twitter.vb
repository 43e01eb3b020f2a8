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

    ''' <summary>Set when a debugger is attached at the start: shows the utilities.</summary>
    Public bgDebugMode As Boolean = False
    ''' <summary>The academic research variant of the program (marked on the start window).</summary>
    Public bgAcademicResearchVersion As Boolean = False
    ''' <summary>Logs each text's sentiment result to SentiStrengthResultsLog.txt.</summary>
    Public bgLogResults As Boolean = False
    ''' <summary>The variant that always anonymises usernames.</summary>
    Public bgCompulsoryAnonymityVersion As Boolean = False

    ''' <summary>
    ''' Where the open project's data came from, such as "Twitter", "YouTube", "TikTok", "TikTok
    ''' videos" or "TripAdvisor"; "" when not known. Never Nothing.
    ''' </summary>
    Public sgDataSource As String = ""

    ''' <summary>What the data source calls the reposts of a post (a column heading and search label).</summary>
    Public sgRetweetsName As String = "Retweets"
    ''' <summary>What the data source calls an author, before the author's number.</summary>
    Public sgAuthorTypeName As String = "Tweeter "
    ''' <summary>What the data source calls a post, before the post's number.</summary>
    Public sgItemNameHash As String = "Tweet #"
    ''' <summary>What the data source calls a post.</summary>
    Public sgItemName As String = "tweet"

    ''' <summary>The web root of the program's pages: gender name lists, installation help.</summary>
    Public ReadOnly Property sgMozdehUrl As String
        Get
            Return s_WebRoot("https://mozdeh.example/")
        End Get
    End Property

    ''' <summary>The web root under which SentStrength_Data/ holds the sentiment lexicons.</summary>
    Public ReadOnly Property sgSentiStrengthUrl As String
        Get
            Return s_WebRoot("https://sentistrength.example/")
        End Get
    End Property

    ''' <summary>
    ''' Chi-square of the 2x2 table iAo iBo / iCo iDo (first row, second row). Expected counts are
    ''' row total × column total / N; 10, 20, 30, 40 give 12, 18, 28, 42 and about 0.794.
    ''' bUseYatesCorrection subtracts 0.5 from each |observed − expected|;
    ''' bYatesIfAnyExpectedUnder5 does so only when an expected count is under 5 (as
    ''' Stats.f_ChiSq1). An empty row or column gives 0.
    ''' </summary>
    Public Function f_ChiSq(ByVal iAo As Double, ByVal iBo As Double, ByVal iCo As Double, ByVal iDo As Double, ByVal bYatesIfAnyExpectedUnder5 As Boolean, ByVal bUseYatesCorrection As Boolean) As Double
        Dim N As Double = iAo + iBo + iCo + iDo
        If N <= 0 Then Return 0
        Dim Ae As Double = (iAo + iBo) * (iAo + iCo) / N
        Dim Be As Double = (iAo + iBo) * (iBo + iDo) / N
        Dim Ce As Double = (iCo + iDo) * (iAo + iCo) / N
        Dim De As Double = (iCo + iDo) * (iBo + iDo) / N
        If Ae = 0 OrElse Be = 0 OrElse Ce = 0 OrElse De = 0 Then Return 0

        Dim fCorrection As Double = 0
        If bUseYatesCorrection Then fCorrection = 0.5
        If bYatesIfAnyExpectedUnder5 AndAlso Math.Min(Math.Min(Ae, Be), Math.Min(Ce, De)) < 5 Then fCorrection = 0.5

        Return (Math.Abs(iAo - Ae) - fCorrection) ^ 2 / Ae +
               (Math.Abs(iBo - Be) - fCorrection) ^ 2 / Be +
               (Math.Abs(iCo - Ce) - fCorrection) ^ 2 / Ce +
               (Math.Abs(iDo - De) - fCorrection) ^ 2 / De
    End Function

    ''' <summary>
    ''' Turns each tab, carriage return and line feed in sText into a space, so that the text fits
    ''' in one column of a tab-delimited line.
    ''' </summary>
    Public Sub CleanTextFromTabCrLf(ByRef sText As String)
        If sText Is Nothing Then Exit Sub
        sText = s_StripLfCrTab(sText)
    End Sub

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
    ''' of 100. Each user found is appended to swOut in the Twitter2UserInfo.txt columns and to
    ''' swProjectOut as UserName, Country, DisplayName, Location, Description. Returns False when no
    ''' bearer token is given or a request fails.
    ''' </summary>
    Public Function b_GetTwitterUserInfoFromUsernameList(ByRef iFeeds() As Integer, ByVal iFeedCount As Integer, ByRef swOut As IO.StreamWriter, ByRef swProjectOut As IO.StreamWriter, ByRef frmForm As Form) As Boolean
        Dim sBearer As String = s_TwitterV2BearerAuthorisation()
        Dim iStatus As Integer
        Dim hdrHeaders As Net.WebHeaderCollection = Nothing
        Dim bOK As Boolean = sBearer <> ""
        swProjectOut.WriteLine("UserName" & vbTab & "Country" & vbTab & "DisplayName" & vbTab & "Location" & vbTab & "Description")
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
                swOut.WriteLine(s_JsonText(oUser, "id") & vbTab & s_JsonText(oUser, "username") & vbTab & s_StripLfCrTab(s_JsonText(oUser, "name")) & vbTab & sLocation & vbTab & s_StripLfCrTab(s_JsonText(oUser, "description")) & vbTab & s_JsonText(oUser, "public_metrics.followers_count") & vbTab & s_JsonText(oUser, "public_metrics.following_count") & vbTab & s_JsonText(oUser, "public_metrics.tweet_count") & vbTab & s_JsonText(oUser, "created_at"))
                swProjectOut.WriteLine(s_JsonText(oUser, "username") & vbTab & Countries.s_FindCountryInTwitterLocationField(sLocation) & vbTab & s_StripLfCrTab(s_JsonText(oUser, "name")) & vbTab & sLocation & vbTab & s_StripLfCrTab(s_JsonText(oUser, "description")))
            Next
        Next
        swOut.Close()
        swProjectOut.Close()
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

    ''' <summary>
    ''' Builds two user networks from a raw tweets file (a header line, then one tweet a line, tab
    ''' separated, with 1-based iTextCol and iUserCol): sNetFile has an arrow from a tweeter to each
    ''' @user that the tweet mentions, and sCoNetFile a line between two @users mentioned in the same
    ''' tweet. The nodes of the first are chosen by iSelectionType (as in mdiMain.s_NameNetwork: 1
    ''' largest minimum of posts from and to, 2 most from + to, 3 most to, 4 most from, 5 the users
    ''' listed in sTweetersFile, 6 all users), at most iMaxNodes of them; the co-network takes the
    ''' users most often mentioned (the listed users for 5). sResFile lists every user with the
    ''' posts from and to them.
    ''' </summary>
    Public Sub TwitterCreateNetworkFromAtUserTweets(ByVal sRawTweetsFile As String, ByVal sTweetersFile As String, ByVal iTextCol As Integer, ByVal iUserCol As Integer, ByVal iMaxNodes As Integer, ByVal iSelectionType As Integer, ByVal bScaledNumbers As Boolean, ByVal sResFile As String, ByVal sNetFile As String, ByVal sCoNetFile As String, ByRef frmForm As Form)
        Dim sUser(1000) As String, iUserLessPtr(1000) As Integer, iUserMorePtr(1000) As Integer
        Dim iPostsFrom(1000) As Integer, iPostsTo(1000) As Integer
        Dim iUserCount As Integer
        Dim sTweeter As String = "", sAtUsers() As String = Nothing
        Dim i, j, iPos As Integer

        'Pass 1: posts from and to each user
        frmForm.Text = "Counting @users in " & sRawTweetsFile
        Application.DoEvents()
        Dim srTweets As New IO.StreamReader(sRawTweetsFile)
        Dim sLine As String = srTweets.ReadLine 'header
        If sLine IsNot Nothing Then sLine = srTweets.ReadLine
        Do Until sLine Is Nothing
            If b_GetTweeterAndAtUsers(sLine, iTextCol - 1, iUserCol - 1, sTweeter, sAtUsers) Then
                iPos = i_AddNetworkUser(sTweeter, sUser, iUserLessPtr, iUserMorePtr, iPostsFrom, iPostsTo, iUserCount)
                iPostsFrom(iPos) += 1
                For i = 0 To UBound(sAtUsers)
                    iPos = i_AddNetworkUser(sAtUsers(i), sUser, iUserLessPtr, iUserMorePtr, iPostsFrom, iPostsTo, iUserCount)
                    iPostsTo(iPos) += 1
                Next i
            End If
            sLine = srTweets.ReadLine
        Loop
        srTweets.Close()

        Dim iListed(iUserCount) As Integer
        If iSelectionType = 5 Then
            'the listed users, one a line, with or without @
            Dim srList As New IO.StreamReader(sTweetersFile)
            sLine = srList.ReadLine
            Do Until sLine Is Nothing
                sLine = s_TwitterUserName(sLine)
                If sLine <> "" Then
                    iPos = Trie.i_GetTriePositionForString(sLine, sUser, iUserLessPtr, iUserMorePtr, iUserCount, True)
                    If iPos > 0 Then iListed(iPos) = 1
                End If
                sLine = srList.ReadLine
            Loop
            srList.Close()
        End If

        'Scores for choosing the nodes
        Dim iScore(iUserCount) As Integer, iCoScore(iUserCount) As Integer
        For i = 1 To iUserCount
            Select Case iSelectionType
                Case 1 : iScore(i) = Math.Min(iPostsFrom(i), iPostsTo(i))
                Case 3 : iScore(i) = iPostsTo(i)
                Case 4 : iScore(i) = iPostsFrom(i)
                Case 5 : iScore(i) = iListed(i) * (iPostsFrom(i) + iPostsTo(i))
                Case Else : iScore(i) = iPostsFrom(i) + iPostsTo(i)
            End Select
            iCoScore(i) = iPostsTo(i)
            If iSelectionType = 5 Then iCoScore(i) *= iListed(i)
        Next i

        Dim sNodeName() As String = Nothing, iNodeOfUser() As Integer = Nothing, iNodes As Integer
        Dim sCoNodeName() As String = Nothing, iCoNodeOfUser() As Integer = Nothing, iCoNodes As Integer
        Dim iIndex() As Integer = i_SelectNetworkNodes(iScore, iUserCount, iMaxNodes, sUser, sNodeName, iNodeOfUser, iNodes)
        i_SelectNetworkNodes(iCoScore, iUserCount, iMaxNodes, sUser, sCoNodeName, iCoNodeOfUser, iCoNodes)

        'Pass 2: the links between the chosen users
        frmForm.Text = "Making networks of " & iNodes & " and " & iCoNodes & " users"
        Application.DoEvents()
        Dim iMatrix(iNodes, iNodes) As Integer, iCoMatrix(iCoNodes, iCoNodes) As Integer
        Dim iFrom, iTo, iAt() As Integer
        srTweets = New IO.StreamReader(sRawTweetsFile)
        sLine = srTweets.ReadLine
        If sLine IsNot Nothing Then sLine = srTweets.ReadLine
        Do Until sLine Is Nothing
            If b_GetTweeterAndAtUsers(sLine, iTextCol - 1, iUserCol - 1, sTweeter, sAtUsers) Then
                iFrom = iNodeOfUser(Trie.i_GetTriePositionForString(sTweeter, sUser, iUserLessPtr, iUserMorePtr, iUserCount, True))
                ReDim iAt(UBound(sAtUsers))
                For i = 0 To UBound(sAtUsers)
                    iAt(i) = Trie.i_GetTriePositionForString(sAtUsers(i), sUser, iUserLessPtr, iUserMorePtr, iUserCount, True)
                    If iFrom > 0 AndAlso iNodeOfUser(iAt(i)) > 0 Then iMatrix(iFrom, iNodeOfUser(iAt(i))) += 1
                Next i
                For i = 0 To UBound(iAt)
                    For j = i + 1 To UBound(iAt)
                        iTo = Math.Min(iCoNodeOfUser(iAt(i)), iCoNodeOfUser(iAt(j)))
                        If iTo > 0 Then iCoMatrix(iTo, Math.Max(iCoNodeOfUser(iAt(i)), iCoNodeOfUser(iAt(j)))) += 1
                    Next j
                Next i
            End If
            sLine = srTweets.ReadLine
        Loop
        srTweets.Close()

        'Node sizes: posts sent and received, scaled to the largest
        Dim fNodeSize(iNodes) As Single, fCoNodeSize(iCoNodes) As Single
        SetNetworkNodeSizes(sNodeName, iNodes, sUser, iUserLessPtr, iUserMorePtr, iUserCount, iPostsFrom, iPostsTo, True, fNodeSize)
        SetNetworkNodeSizes(sCoNodeName, iCoNodes, sUser, iUserLessPtr, iUserMorePtr, iUserCount, iPostsFrom, iPostsTo, False, fCoNodeSize)
        Matrices.SaveMatrixToPajekFileGenericWithNodeInfo(True, sNodeName, fNodeSize, Nothing, iNodes, iMatrix, sNetFile, Not bScaledNumbers)
        Matrices.SaveMatrixToPajekFileGenericWithNodeInfo(False, sCoNodeName, fCoNodeSize, Nothing, iCoNodes, iCoMatrix, sCoNetFile, Not bScaledNumbers)

        'Results: every user, in the order used to choose the nodes
        Dim swRes As New IO.StreamWriter(sResFile)
        swRes.WriteLine("User" & vbTab & "Posts from user mentioning @users" & vbTab & "Posts mentioning @user" & vbTab & "In network" & vbTab & "In co-network")
        For i = 1 To iUserCount
            iPos = iIndex(i)
            swRes.WriteLine(sUser(iPos) & vbTab & iPostsFrom(iPos) & vbTab & iPostsTo(iPos) & vbTab & (iNodeOfUser(iPos) > 0) & vbTab & (iCoNodeOfUser(iPos) > 0))
        Next i
        swRes.Close()

    End Sub

    ''' <summary>
    ''' Writes the files that the Network window reads beside a network made by
    ''' TwitterCreateNetworkFromAtUserTweets: (network).NodeInfo.txt, node name tab posts, and
    ''' (network).ArrowInfo.txt, node tab node tab post, one line for each post behind a link.
    ''' bFromToNetwork: the links are tweeter -> @user and a node's posts are those it sent;
    ''' otherwise the links join @users mentioned together and a node's posts are those mentioning it.
    ''' </summary>
    Public Sub MakeNetworkInfoFilesForTwitter(ByVal sNetFile As String, ByVal sRawTweetsFile As String, ByVal iUserCol As Integer, ByVal iTextCol As Integer, ByVal bFromToNetwork As Boolean)
        Dim sNode(1000) As String, iNodeLessPtr(1000) As Integer, iNodeMorePtr(1000) As Integer
        Dim iNodeCount As Integer
        Dim sLine As String, iPos As Integer

        'node names from the *Vertices part of the Pajek file: 1 "name" ...
        Dim srNet As New IO.StreamReader(sNetFile)
        sLine = srNet.ReadLine
        If sLine IsNot Nothing Then sLine = srNet.ReadLine
        Do Until sLine Is Nothing OrElse sLine.StartsWith("*")
            iPos = sLine.IndexOf("""")
            If iPos >= 0 Then
                If iNodeCount + 1 >= UBound(sNode) Then
                    ReDim Preserve sNode(2 * UBound(sNode))
                    ReDim Preserve iNodeLessPtr(UBound(sNode))
                    ReDim Preserve iNodeMorePtr(UBound(sNode))
                End If
                Trie.i_GetTriePositionForString(sLine.Substring(iPos + 1, sLine.IndexOf("""", iPos + 1) - iPos - 1), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount)
            End If
            sLine = srNet.ReadLine
        Loop
        srNet.Close()
        Dim sNodeInfo(iNodeCount) As String

        Dim sTweeter As String = "", sAtUsers() As String = Nothing, sText As String
        Dim i, j, iA As Integer
        Dim swArrows As New IO.StreamWriter(s_ChopFileNameExtension(sNetFile) & ".ArrowInfo.txt")
        Dim srTweets As New IO.StreamReader(sRawTweetsFile)
        sLine = srTweets.ReadLine
        If sLine IsNot Nothing Then sLine = srTweets.ReadLine
        Do Until sLine Is Nothing
            If b_GetTweeterAndAtUsers(sLine, iTextCol - 1, iUserCol - 1, sTweeter, sAtUsers) Then
                sText = sLine.Split(vbTab)(iTextCol - 1)
                If bFromToNetwork Then
                    iA = Trie.i_StringIsInTrie(sTweeter, sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount)
                    If iA > 0 Then
                        sNodeInfo(iA) &= sText & " | "
                        For i = 0 To UBound(sAtUsers)
                            If Trie.i_StringIsInTrie(sAtUsers(i), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount) > 0 Then swArrows.WriteLine(sTweeter & vbTab & sAtUsers(i) & vbTab & sText)
                        Next i
                    End If
                Else
                    For i = 0 To UBound(sAtUsers)
                        iA = Trie.i_StringIsInTrie(sAtUsers(i), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount)
                        If iA > 0 Then
                            sNodeInfo(iA) &= sText & " | "
                            For j = i + 1 To UBound(sAtUsers)
                                If Trie.i_StringIsInTrie(sAtUsers(j), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount) > 0 Then swArrows.WriteLine(sAtUsers(i) & vbTab & sAtUsers(j) & vbTab & sText)
                            Next j
                        End If
                    Next i
                End If
            End If
            sLine = srTweets.ReadLine
        Loop
        srTweets.Close()
        swArrows.Close()

        Dim swNodes As New IO.StreamWriter(s_ChopFileNameExtension(sNetFile) & ".NodeInfo.txt")
        For i = 1 To iNodeCount
            If sNodeInfo(i) <> "" Then swNodes.WriteLine(sNode(i) & vbTab & sNodeInfo(i).Substring(0, sNodeInfo(i).Length - 3))
        Next i
        swNodes.Close()
    End Sub

    ''' <summary>
    ''' Splits a raw tweets file (header line first) into (file)_Male.txt and (file)_Female.txt by
    ''' the gender inferred from the first name of each tweet's author (column 8, the author's name)
    ''' with the project's male and female name lists. Both files start with the header.
    ''' </summary>
    Public Sub SplitRawDataFolderByGender(ByVal sRawTweetsFile As String)
        Dim sMaleFile As String = sgRSSDataFolder & "\Male Names.txt"
        Dim sFemaleFile As String = sgRSSDataFolder & "\Female Names.txt"
        If Not IO.File.Exists(sMaleFile) Then sMaleFile = sgGenderFolder & "Male Names.txt"
        If Not IO.File.Exists(sFemaleFile) Then sFemaleFile = sgGenderFolder & "Female Names.txt"
        'each line with M, F or U and a tab in front
        Dim sGendered As String = s_ChopFileNameExtension(sRawTweetsFile) & "_gendered.tmp"
        InferGenderFromNames_IndividualFile(sRawTweetsFile, 7, sMaleFile, sFemaleFile, sGendered)
        If Not IO.File.Exists(sMaleFile) OrElse Not IO.File.Exists(sFemaleFile) Then Exit Sub

        Dim srGendered As New IO.StreamReader(sGendered)
        Dim swMale As New IO.StreamWriter(s_ChopFileNameExtension(sRawTweetsFile) & "_Male.txt")
        Dim swFemale As New IO.StreamWriter(s_ChopFileNameExtension(sRawTweetsFile) & "_Female.txt")
        Dim sLine As String = srGendered.ReadLine
        If sLine IsNot Nothing Then
            swMale.WriteLine(sLine.Substring(2))
            swFemale.WriteLine(sLine.Substring(2))
            sLine = srGendered.ReadLine
        End If
        Do Until sLine Is Nothing
            If sLine.StartsWith("M" & vbTab) Then swMale.WriteLine(sLine.Substring(2))
            If sLine.StartsWith("F" & vbTab) Then swFemale.WriteLine(sLine.Substring(2))
            sLine = srGendered.ReadLine
        Loop
        srGendered.Close()
        swMale.Close()
        swFemale.Close()
        IO.File.Delete(sGendered)
    End Sub

    ''' <summary>
    ''' A tweeter or @user as a node name: lower case, with no leading @ and no address before the
    ''' last / (so "https://twitter.com/Ann_B" and "@ann_b" both give "ann_b").
    ''' </summary>
    Private Function s_TwitterUserName(ByVal sUser As String) As String
        sUser = sUser.Trim.ToLower.TrimEnd("/"c)
        Return sUser.Substring(sUser.LastIndexOf("/") + 1).TrimStart("@"c)
    End Function

    ''' <summary>
    ''' The tweeter of a raw data line and the different @users that its text mentions, other than
    ''' the tweeter. False when the line is too short or mentions nobody.
    ''' </summary>
    Private Function b_GetTweeterAndAtUsers(ByRef sLine As String, ByVal iTextCol As Integer, ByVal iUserCol As Integer, ByRef sTweeter As String, ByRef sAtUsers() As String) As Boolean
        Dim sFields() As String = sLine.Split(vbTab)
        If UBound(sFields) < Math.Max(iTextCol, iUserCol) Then Return False
        sTweeter = s_TwitterUserName(sFields(iUserCol))
        If sTweeter = "" Then Return False
        Dim sText As String = sFields(iTextCol)
        Dim sFound As String = "|", sAt As String
        Dim iEnd As Integer
        Dim iPos As Integer = sText.IndexOf("@")
        Do While iPos >= 0
            iEnd = iPos + 1
            Do While iEnd < sText.Length AndAlso (Char.IsLetterOrDigit(sText(iEnd)) OrElse sText(iEnd) = "_"c)
                iEnd += 1
            Loop
            sAt = sText.Substring(iPos + 1, iEnd - iPos - 1).ToLower
            If sAt <> "" AndAlso sAt <> sTweeter AndAlso sFound.IndexOf("|" & sAt & "|") < 0 Then sFound &= sAt & "|"
            iPos = sText.IndexOf("@", iEnd)
        Loop
        If sFound = "|" Then Return False
        sAtUsers = sFound.Trim("|"c).Split("|"c)
        Return True
    End Function

    ''' <summary>
    ''' The trie position of a user, added with zero counts when new; the arrays double when full.
    ''' </summary>
    Private Function i_AddNetworkUser(ByVal sName As String, ByRef sUser() As String, ByRef iLessPtr() As Integer, ByRef iMorePtr() As Integer, ByRef iPostsFrom() As Integer, ByRef iPostsTo() As Integer, ByRef iUserCount As Integer) As Integer
        If iUserCount + 1 >= UBound(sUser) Then
            Dim iNewSize As Integer = 2 * UBound(sUser)
            ReDim Preserve sUser(iNewSize)
            ReDim Preserve iLessPtr(iNewSize)
            ReDim Preserve iMorePtr(iNewSize)
            ReDim Preserve iPostsFrom(iNewSize)
            ReDim Preserve iPostsTo(iNewSize)
        End If
        Return Trie.i_GetTriePositionForString(sName, sUser, iLessPtr, iMorePtr, iUserCount)
    End Function

    ''' <summary>
    ''' Numbers the users with a score above 0 as nodes 1, 2... in decreasing order of score, at
    ''' most iMaxNodes of them. Returns all the users (1-based) in that order.
    ''' </summary>
    Private Function i_SelectNetworkNodes(ByRef iScore() As Integer, ByVal iUserCount As Integer, ByVal iMaxNodes As Integer, ByRef sUser() As String, ByRef sNodeName() As String, ByRef iNodeOfUser() As Integer, ByRef iNodes As Integer) As Integer()
        Dim iIndex(iUserCount) As Integer
        Dim i As Integer
        For i = 1 To iUserCount
            iIndex(i) = i
        Next i
        If iUserCount > 1 Then Sort.QuickSortNumbersDescendingViaIndex(iScore, iIndex, 1, iUserCount)
        ReDim iNodeOfUser(iUserCount)
        ReDim sNodeName(Math.Min(iUserCount, iMaxNodes))
        iNodes = 0
        For i = 1 To iUserCount
            If iNodes >= iMaxNodes OrElse iScore(iIndex(i)) <= 0 Then Exit For
            iNodes += 1
            iNodeOfUser(iIndex(i)) = iNodes
            sNodeName(iNodes) = sUser(iIndex(i))
        Next i
        Return iIndex
    End Function

    ''' <summary>
    ''' Node sizes from the posts of each node's user (sent and received for a from->to network,
    ''' received for a co-network), scaled so that the largest is igMaxPajekVertexSize.
    ''' </summary>
    Private Sub SetNetworkNodeSizes(ByRef sNodeName() As String, ByVal iNodes As Integer, ByRef sUser() As String, ByRef iLessPtr() As Integer, ByRef iMorePtr() As Integer, ByVal iUserCount As Integer, ByRef iPostsFrom() As Integer, ByRef iPostsTo() As Integer, ByVal bFromToNetwork As Boolean, ByRef fNodeSize() As Single)
        Dim i, iPos As Integer
        Dim fMax As Single
        For i = 1 To iNodes
            iPos = Trie.i_GetTriePositionForString(sNodeName(i), sUser, iLessPtr, iMorePtr, iUserCount, True)
            fNodeSize(i) = iPostsTo(iPos)
            If bFromToNetwork Then fNodeSize(i) += iPostsFrom(iPos)
            If fNodeSize(i) > fMax Then fMax = fNodeSize(i)
        Next i
        If fMax > 0 Then
            For i = 1 To iNodes
                fNodeSize(i) = fNodeSize(i) / fMax * Matrices.igMaxPajekVertexSize
            Next i
        End If
    End Sub

End Module
