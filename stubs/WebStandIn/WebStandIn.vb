' WebStandIn: a plain stand-in for the web services that the program calls, for runs and tests on a
' machine without them. It is not those services. It listens on the given port (any host name, so
' that it also serves as the http_proxy; use it at http://127.0.0.1:<port>/) and answers the requests
' the program makes of the Twitter API (v2 search, timelines, users; v1.1 status; OAuth 1.0a PIN
' sign-in), the YouTube Data API v3 (search, commentThreads), Reddit's JSON listings and the TikTok
' Research API (token, video query, comment list), computing each answer from the tab-separated
' files of its data folder: query matching, date ranges, paging tokens and user lookups. Sign-in
' is a stand-in that accepts any key or token. Recent search covers every post in the data (the
' real service's 7-day window is not applied, so fixed sample data stays searchable). Any other
' request for /<host>/<path> (or, through a proxy, http://<host>/<path>) is answered with the file
' <data>/<host>/<path> when it exists, a redirect listed in <data>/redirects.tsv, or 404.
'
' Start: mono WebStandIn.exe <port> <data folder>
Imports System.Text
Imports System.Web.Script.Serialization

''' <summary>
''' Main starts the server and blocks forever. Start opens the HttpListener and runs Listen on a
''' background thread, which hands each request to the thread pool. Answer splits the URL into host
''' and path, reads the query, body and Authorization header, and routes by host to the Twitter,
''' YouTube, Reddit or TikTok handler, or otherwise to the redirect and static-file lookup. The
''' handlers read their tab-separated tables afresh on each request through Table and Rows, so edits
''' to the data apply without a restart. Replies are built as ordered JObj trees and written by Js,
''' and an exception in routing becomes a 500 carrying its message.
''' </summary>
Public Module Program
    Public Sub Main(ByVal args As String())
        If args.Length < 2 Then
            Console.WriteLine("Usage: mono WebStandIn.exe <port> <data folder>")
            Environment.Exit(1)
        End If
        Dim server As New WebStandInServer(CInt(args(0)), args(1))
        server.Start()
        Console.WriteLine("WebStandIn listening on http://127.0.0.1:" & args(0) & "/ with data " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module

''' <summary>The stand-in server: Start() listens on a background thread until [Stop]().</summary>
Public Class WebStandInServer
    Private ReadOnly listener As New HttpListener
    Private ReadOnly sData As String
    Private ReadOnly iPort As Integer

    Public Sub New(ByVal iListenPort As Integer, ByVal sDataFolder As String)
        iPort = iListenPort
        sData = Path.GetFullPath(sDataFolder)
        ' A wildcard host, so that requests sent through it as a proxy (Host: another site) are taken too.
        listener.Prefixes.Add("http://*:" & iPort & "/")
    End Sub

    ''' <summary>A free TCP port on 127.0.0.1 to listen on.</summary>
    Public Shared Function i_FreePort() As Integer
        Dim tcp As New Sockets.TcpListener(IPAddress.Loopback, 0)
        tcp.Start()
        Dim iFree As Integer = CType(tcp.LocalEndpoint, IPEndPoint).Port
        tcp.Stop()
        Return iFree
    End Function

    Public Sub Start()
        listener.Start()
        Dim th As New Threading.Thread(AddressOf Listen)
        th.IsBackground = True
        th.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub Listen()
        Do While listener.IsListening
            Try
                Dim ctx As HttpListenerContext = listener.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(ctx))
            Catch ex As Exception
                Exit Do
            End Try
        Loop
    End Sub

    ' ---- Requests ----

    Private Class Reply
        Public iStatus As Integer = 200
        Public sBody As String = ""
        Public sContentType As String = "application/json; charset=utf-8"
        Public sLocation As String = ""
        Public byFile As Byte() = Nothing
        Public dHeaders As New Dictionary(Of String, String)
    End Class

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim r As New Reply
        Try
            ' /host/path, or an absolute http://host/path when the request came through a proxy.
            Dim sRaw As String = ctx.Request.RawUrl
            Dim sHost As String, sPath As String, sQuery As String = ""
            If sRaw.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse sRaw.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                Dim u As New Uri(sRaw)
                sHost = u.Host
                sRaw = u.PathAndQuery
                If (sHost = "127.0.0.1" OrElse sHost = "localhost") AndAlso u.Port = iPort Then sHost = ""
            Else
                sHost = ""
            End If
            If sRaw.IndexOf("?") >= 0 Then
                sQuery = sRaw.Substring(sRaw.IndexOf("?") + 1)
                sRaw = sRaw.Substring(0, sRaw.IndexOf("?"))
            End If
            If sHost = "" Then
                Dim sParts As String() = sRaw.TrimStart("/"c).Split(New Char() {"/"c}, 2)
                sHost = sParts(0)
                sPath = "/" & If(sParts.Length > 1, sParts(1), "")
            Else
                sPath = sRaw
            End If
            sPath = Uri.UnescapeDataString(sPath)
            Dim q As Specialized.NameValueCollection = Web.HttpUtility.ParseQueryString(sQuery)
            Dim sBody As String = ""
            If ctx.Request.HasEntityBody Then
                Using sr As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                    sBody = sr.ReadToEnd()
                End Using
            End If
            Dim sAuth As String = If(ctx.Request.Headers("Authorization"), "")
            Select Case sHost.ToLower
                Case "api.twitter.com" : r = Twitter(sPath, q, sBody, sAuth)
                Case "www.googleapis.com" : r = YouTube(sPath, q)
                Case "www.reddit.com", "reddit.com" : r = Reddit(sPath, q)
                Case "open.tiktokapis.com" : r = TikTok(sPath, sBody, sAuth)
                Case Else : r = StaticFile(sHost, sPath, sQuery)
            End Select
        Catch ex As Exception
            r = New Reply With {.iStatus = 500, .sBody = Js(Obj("error", ex.Message))}
        End Try
        Try
            ctx.Response.StatusCode = r.iStatus
            For Each kv In r.dHeaders
                ctx.Response.AddHeader(kv.Key, kv.Value)
            Next
            If r.sLocation <> "" Then ctx.Response.RedirectLocation = r.sLocation
            Dim byOut As Byte() = If(r.byFile, Encoding.UTF8.GetBytes(r.sBody))
            ctx.Response.ContentType = r.sContentType
            ctx.Response.ContentLength64 = byOut.Length
            ctx.Response.OutputStream.Write(byOut, 0, byOut.Length)
            ctx.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Function StaticFile(ByVal sHost As String, ByVal sPath As String, ByVal sQuery As String) As Reply
        Dim sRedirects As String = Path.Combine(sData, "redirects.tsv")
        If File.Exists(sRedirects) Then
            For Each sRow As String() In Rows("redirects.tsv", False)
                Dim u As Uri = Nothing
                If sRow.Length >= 2 AndAlso Uri.TryCreate(sRow(0), UriKind.Absolute, u) AndAlso u.Host.ToLower = sHost.ToLower AndAlso u.AbsolutePath = sPath Then
                    Return New Reply With {.iStatus = 301, .sLocation = sRow(1), .sContentType = "text/html", .sBody = "<a href=""" & sRow(1) & """>moved</a>"}
                End If
            Next
        End If
        Dim sFile As String = Path.Combine(sData, sHost, sPath.TrimStart("/"c).Replace("/", Path.DirectorySeparatorChar))
        If Directory.Exists(sFile) Then sFile = Path.Combine(sFile, "index.html")
        If sHost = "" OrElse sPath.Contains("..") OrElse Not File.Exists(sFile) Then Return New Reply With {.iStatus = 404, .sContentType = "text/plain", .sBody = "Not found"}
        Dim sType As String = "application/octet-stream"
        Select Case Path.GetExtension(sFile).ToLower
            Case ".html", ".htm", "" : sType = "text/html; charset=utf-8"
            Case ".txt", ".tsv" : sType = "text/plain; charset=utf-8"
            Case ".json" : sType = "application/json; charset=utf-8"
            Case ".zip" : sType = "application/zip"
        End Select
        Return New Reply With {.byFile = File.ReadAllBytes(sFile), .sContentType = sType}
    End Function

    ' ---- Twitter ----

    Private Function Twitter(ByVal sPath As String, ByVal q As Specialized.NameValueCollection, ByVal sBody As String, ByVal sAuth As String) As Reply
        Select Case sPath
            Case "/oauth/request_token"
                Return New Reply With {.sContentType = "text/plain", .sBody = "oauth_token=standin-request-token&oauth_token_secret=standin-request-secret&oauth_callback_confirmed=true"}
            Case "/oauth/authorize"
                Return New Reply With {.sContentType = "text/html", .sBody = "<html><body>Stand-in sign-in accepted. PIN: 1234567</body></html>"}
            Case "/oauth/access_token"
                Return New Reply With {.sContentType = "text/plain", .sBody = "oauth_token=standin-access-token&oauth_token_secret=standin-access-secret&user_id=1&screen_name=standin"}
        End Select
        If Not sAuth.StartsWith("Bearer ") AndAlso Not sAuth.StartsWith("OAuth ") Then Return Err(401, Obj("title", "Unauthorized", "status", 401, "detail", "Unauthorized"))
        Dim users = Table("twitter/users.tsv")
        If sPath = "/1.1/statuses/show.json" Then Return TwitterStatus(q("id"), users)
        If sPath = "/2/users/by" Then
            Dim lFound As New List(Of Object)
            For Each sName As String In If(q("usernames"), "").Split(","c)
                Dim u = users.FirstOrDefault(Function(x) x("username").ToLower = sName.Trim.ToLower)
                If u IsNot Nothing Then lFound.Add(TwitterUser(u))
            Next
            Return New Reply With {.sBody = Js(Obj("data", lFound))}
        End If

        Dim tweets = Table("twitter/tweets.tsv")
        Dim sTokenName As String = "next_token"
        Dim iMax As Integer = CInt(Val(If(q("max_results"), "10")))
        Dim lMatch As List(Of Dictionary(Of String, String))
        If sPath = "/2/tweets/search/recent" OrElse sPath = "/2/tweets/search/all" Then
            Dim sQuery As String = If(q("query"), "")
            If sQuery.Trim = "" Then Return Err(400, Obj("title", "Invalid Request", "detail", "query is required"))
            If iMax < 10 OrElse iMax > If(sPath.EndsWith("all"), 500, 100) Then Return Err(400, Obj("title", "Invalid Request", "detail", "max_results out of range"))
            Dim places = Table("twitter/places.tsv")
            Dim m As New TweetQuery(sQuery)
            lMatch = tweets.Where(Function(t) m.b_Matches(t, users, places)).ToList
        ElseIf sPath.StartsWith("/2/users/") AndAlso sPath.EndsWith("/tweets") Then
            Dim sID As String = sPath.Split("/"c)(3)
            If Not users.Any(Function(u) u("id") = sID) Then Return Err(404, Obj("title", "Not Found Error", "detail", "Could not find user with id: [" & sID & "]."))
            sTokenName = "pagination_token"
            Dim bNoRetweets As Boolean = If(q("exclude"), "").Contains("retweets")
            ' A retweet is recognised only by text that starts with "RT @", both here and for
            ' is:retweet in TweetQuery; the real API decides this from each tweet's
            ' referenced-tweet data, not from its text.
            lMatch = tweets.Where(Function(t) t("author_id") = sID AndAlso Not (bNoRetweets AndAlso t("text").StartsWith("RT @"))).ToList
        Else
            Return Err(404, Obj("title", "Not Found", "detail", sPath))
        End If
        ' Date and ID limits, newest first, then a page at the offset the token holds.
        lMatch = lMatch.Where(Function(t) (q("start_time") Is Nothing OrElse DateTimeOffset.Parse(t("created_at")) >= DateTimeOffset.Parse(q("start_time"))) AndAlso
                                   (q("end_time") Is Nothing OrElse DateTimeOffset.Parse(t("created_at")) < DateTimeOffset.Parse(q("end_time"))) AndAlso
                                   (q("since_id") Is Nothing OrElse Decimal.Parse(t("id")) > Decimal.Parse(q("since_id"))) AndAlso
                                   (q("until_id") Is Nothing OrElse Decimal.Parse(t("id")) < Decimal.Parse(q("until_id")))).
                         OrderByDescending(Function(t) Decimal.Parse(t("id"))).ToList
        ' Paging tokens take the readable form "page<offset>" and are not tied to the query, so a
        ' token from one search pages any other; the real service's tokens are opaque.
        Dim iOffset As Integer = i_Token(q(sTokenName))
        Dim lPage = lMatch.Skip(iOffset).Take(iMax).ToList
        Dim lData As New List(Of Object), lUsers As New List(Of Object), lPlaces As New List(Of Object)
        Dim allPlaces = Table("twitter/places.tsv")
        For Each t In lPage
            ' quote_count is always 0 here whatever the data holds, and listed_count in
            ' TwitterUser is likewise always 0; the real v2 API reports each tweet's and user's
            ' own counts.
            Dim oTweet = Obj("id", t("id"), "text", t("text"), "created_at", t("created_at"), "author_id", t("author_id"), "lang", t("lang"),
                             "public_metrics", Obj("retweet_count", Num(t("retweets")), "reply_count", Num(t("replies")), "like_count", Num(t("likes")), "quote_count", 0))
            If t("place_id") <> "" Then oTweet.Add("geo", Obj("place_id", t("place_id")))
            If t("in_reply_to_user_id") <> "" Then oTweet.Add("in_reply_to_user_id", t("in_reply_to_user_id"))
            lData.Add(oTweet)
            For Each sUserID As String In {t("author_id"), t("in_reply_to_user_id")}
                Dim u = users.FirstOrDefault(Function(x) x("id") = sUserID)
                If u IsNot Nothing AndAlso Not lUsers.Any(Function(o) CType(o, JObj)(0).Value.Equals(sUserID)) Then lUsers.Add(TwitterUser(u))
            Next
            Dim p = allPlaces.FirstOrDefault(Function(x) x("id") = t("place_id"))
            If p IsNot Nothing AndAlso Not lPlaces.Any(Function(o) CType(o, JObj)(0).Value.Equals(p("id"))) Then lPlaces.Add(Obj("id", p("id"), "full_name", p("full_name"), "country_code", p("country_code"), "country", p("country")))
        Next
        Dim oMeta = Obj("result_count", lPage.Count)
        If lPage.Count > 0 Then
            oMeta.Add("newest_id", lPage.First()("id"))
            oMeta.Add("oldest_id", lPage.Last()("id"))
        End If
        If iOffset + iMax < lMatch.Count Then oMeta.Add("next_token", s_Token(iOffset + iMax))
        Dim oReply As New JObj
        If lData.Count > 0 Then
            oReply.Add("data", lData)
            oReply.Add("includes", Obj("users", lUsers, "places", lPlaces))
        End If
        oReply.Add("meta", oMeta)
        Return New Reply With {.sBody = Js(oReply)}
    End Function

    Private Function TwitterUser(ByVal u As Dictionary(Of String, String)) As JObj
        Return Obj("id", u("id"), "username", u("username"), "name", u("name"), "location", u("location"), "description", u("description"), "created_at", u("created_at"),
                   "public_metrics", Obj("followers_count", Num(u("followers")), "following_count", Num(u("following")), "tweet_count", Num(u("tweets")), "listed_count", 0))
    End Function

    Private Function TwitterStatus(ByVal sID As String, ByVal users As List(Of Dictionary(Of String, String))) As Reply
        Dim r As New Reply
        ' These rate-limit headers are fixed: every call reports 899 of 900 left and a reset 900
        ' seconds from now, so the remaining count never falls as it does on the real v1.1
        ' endpoint.
        r.dHeaders("x-rate-limit-limit") = "900"
        r.dHeaders("x-rate-limit-remaining") = "899"
        r.dHeaders("x-rate-limit-reset") = (DateTimeOffset.UtcNow.ToUnixTimeSeconds() + 900).ToString
        Dim t = Table("twitter/tweets.tsv").FirstOrDefault(Function(x) x("id") = If(sID, "").Trim)
        If t Is Nothing Then
            r.iStatus = 404
            r.sBody = Js(Obj("errors", New List(Of Object) From {Obj("code", 144, "message", "No status found with that ID.")}))
            Return r
        End If
        Dim u = users.First(Function(x) x("id") = t("author_id"))
        Dim p = Table("twitter/places.tsv").FirstOrDefault(Function(x) x("id") = t("place_id"))
        Dim replyTo = users.FirstOrDefault(Function(x) x("id") = t("in_reply_to_user_id"))
        r.sBody = Js(Obj("created_at", DateTimeOffset.Parse(t("created_at")).UtcDateTime.ToString("ddd MMM dd HH:mm:ss +0000 yyyy", Globalization.CultureInfo.InvariantCulture),
                         "id", Num(t("id")), "id_str", t("id"), "full_text", t("text"), "lang", t("lang"),
                         "in_reply_to_screen_name", If(replyTo Is Nothing, Nothing, replyTo("username")),
                         "user", Obj("id", Num(u("id")), "id_str", u("id"), "name", u("name"), "screen_name", u("username"), "location", u("location"), "followers_count", Num(u("followers"))),
                         "place", If(p Is Nothing, Nothing, Obj("id", p("id"), "full_name", p("full_name"), "country_code", p("country_code"), "country", p("country"))),
                         "retweet_count", Num(t("retweets")), "favorite_count", Num(t("likes"))))
        Return r
    End Function

    ''' <summary>
    ''' A Twitter v2 query: terms (words, "phrases", #tags, @mentions) all present, OR between
    ''' alternatives, (groups), -negation, and the operators from:, lang:, place_country:,
    ''' point_radius:[lon lat Nkm], is:retweet, is:reply and has:geo.
    ''' </summary>
    Private Class TweetQuery
        Private ReadOnly sTokens As New List(Of String)
        Private iPos As Integer
        Private ReadOnly root As Object

        Public Sub New(ByVal sQuery As String)
            Dim i As Integer = 0
            Do While i < sQuery.Length
                Dim c As Char = sQuery(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "("c OrElse c = ")"c Then
                    sTokens.Add(c) : i += 1
                Else
                    Dim j As Integer = i
                    Dim bInQuote As Boolean = False, bInBracket As Boolean = False
                    Do While j < sQuery.Length AndAlso (bInQuote OrElse bInBracket OrElse (Not Char.IsWhiteSpace(sQuery(j)) AndAlso sQuery(j) <> "("c AndAlso sQuery(j) <> ")"c))
                        If sQuery(j) = """"c Then bInQuote = Not bInQuote
                        If sQuery(j) = "["c Then bInBracket = True
                        If sQuery(j) = "]"c Then bInBracket = False
                        j += 1
                    Loop
                    sTokens.Add(sQuery.Substring(i, j - i)) : i = j
                End If
            Loop
            root = ParseOr()
        End Sub

        ' Parsed form: ("or", list), ("and", list), ("not", x) or a term string.
        Private Function ParseOr() As Object
            Dim lParts As New List(Of Object) From {ParseAnd()}
            Do While iPos < sTokens.Count AndAlso sTokens(iPos) = "OR"
                iPos += 1
                lParts.Add(ParseAnd())
            Loop
            Return If(lParts.Count = 1, lParts(0), Tuple.Create("or", CObj(lParts)))
        End Function

        Private Function ParseAnd() As Object
            Dim lParts As New List(Of Object)
            Do While iPos < sTokens.Count AndAlso sTokens(iPos) <> "OR" AndAlso sTokens(iPos) <> ")"
                Dim s As String = sTokens(iPos)
                iPos += 1
                Dim bNot As Boolean = s.StartsWith("-") AndAlso s.Length > 1
                If bNot Then s = s.Substring(1)
                Dim o As Object
                If s = "(" Then
                    o = ParseOr()
                    iPos += 1
                ElseIf s = "-" AndAlso iPos < sTokens.Count AndAlso sTokens(iPos) = "(" Then
                    iPos += 1
                    o = ParseOr()
                    iPos += 1
                    bNot = True
                Else
                    o = s
                End If
                lParts.Add(If(bNot, Tuple.Create("not", o), o))
            Loop
            Return Tuple.Create("and", CObj(lParts))
        End Function

        Public Function b_Matches(ByVal t As Dictionary(Of String, String), ByVal users As List(Of Dictionary(Of String, String)), ByVal places As List(Of Dictionary(Of String, String))) As Boolean
            Return b_Eval(root, t, users, places)
        End Function

        Private Function b_Eval(ByVal o As Object, ByVal t As Dictionary(Of String, String), ByVal users As List(Of Dictionary(Of String, String)), ByVal places As List(Of Dictionary(Of String, String))) As Boolean
            Dim tu = TryCast(o, Tuple(Of String, Object))
            If tu IsNot Nothing Then
                Select Case tu.Item1
                    Case "not" : Return Not b_Eval(tu.Item2, t, users, places)
                    Case "and" : Return CType(tu.Item2, List(Of Object)).All(Function(x) b_Eval(x, t, users, places))
                    Case Else : Return CType(tu.Item2, List(Of Object)).Any(Function(x) b_Eval(x, t, users, places))
                End Select
            End If
            Dim s As String = CStr(o)
            Dim sLower As String = s.ToLower
            Dim p = places.FirstOrDefault(Function(x) x("id") = t("place_id"))
            If sLower.StartsWith("from:") Then
                Dim u = users.FirstOrDefault(Function(x) x("id") = t("author_id"))
                Return u IsNot Nothing AndAlso u("username").ToLower = sLower.Substring(5).TrimStart("@"c)
            End If
            If sLower.StartsWith("lang:") Then Return t("lang").ToLower = sLower.Substring(5)
            If sLower.StartsWith("place_country:") Then Return p IsNot Nothing AndAlso p("country_code").ToLower = sLower.Substring(14)
            If sLower = "is:retweet" Then Return t("text").StartsWith("RT @")
            If sLower = "is:reply" Then Return t("in_reply_to_user_id") <> ""
            If sLower = "has:geo" Then Return p IsNot Nothing
            If sLower.StartsWith("point_radius:[") Then
                Dim sBits As String() = sLower.Substring(14).TrimEnd("]"c).Split(" "c)
                If p Is Nothing OrElse sBits.Length < 3 Then Return False
                Dim dLon As Double = Val(sBits(0)), dLat As Double = Val(sBits(1)), dKm As Double = Val(sBits(2).Replace("km", ""))
                If sBits(2).EndsWith("mi") Then dKm = Val(sBits(2).Replace("mi", "")) * 1.609344
                ' No upper limit is put on the radius here; the real point_radius operator accepts
                ' at most 25 miles and rejects larger values.
                Return f_DistanceKm(dLat, dLon, Val(p("lat")), Val(p("lon"))) <= dKm
            End If
            If s.StartsWith("""") Then Return (" " & s_Words(t("text")) & " ").Contains(" " & s_Words(s.Trim(""""c)) & " ")
            ' Any term not handled above, including an operator this class lacks such as
            ' has:links, is matched as plain words of the text instead of being applied as the
            ' real search applies it; @mentions and #tags likewise match only as words in the
            ' text.
            Return (" " & s_Words(t("text")) & " ").Contains(" " & s_Words(s) & " ")
        End Function

        Private Shared Function f_DistanceKm(ByVal dLat1 As Double, ByVal dLon1 As Double, ByVal dLat2 As Double, ByVal dLon2 As Double) As Double
            Dim r As Double = Math.PI / 180
            Dim a As Double = Math.Sin((dLat2 - dLat1) * r / 2) ^ 2 + Math.Cos(dLat1 * r) * Math.Cos(dLat2 * r) * Math.Sin((dLon2 - dLon1) * r / 2) ^ 2
            Return 6371 * 2 * Math.Asin(Math.Sqrt(a))
        End Function
    End Class

    ''' <summary>Lower-case words of a text (letters, digits, #, @, _ and '), separated by single spaces.</summary>
    Private Shared Function s_Words(ByVal sText As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In sText.ToLower
            sb.Append(If(Char.IsLetterOrDigit(c) OrElse c = "#"c OrElse c = "@"c OrElse c = "_"c OrElse c = "'"c, c, " "c))
        Next
        Return String.Join(" ", sb.ToString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    ' ---- YouTube ----

    Private Function YouTube(ByVal sPath As String, ByVal q As Specialized.NameValueCollection) As Reply
        If If(q("key"), "") = "" Then Return Err(403, Obj("error", Obj("code", 403, "message", "The request is missing a valid API key.", "errors", New List(Of Object) From {Obj("message", "The request is missing a valid API key.", "domain", "global", "reason", "forbidden")})))
        Dim videos = Table("youtube/videos.tsv")
        ' maxResults is not range-checked, so a value such as 200 returns up to 200 search
        ' results; the real search endpoint accepts only 0 to 50.
        Dim iMax As Integer = CInt(Val(If(q("maxResults"), "5")))
        Dim iOffset As Integer = i_Token(q("pageToken"))
        Select Case sPath
            Case "/youtube/v3/search"
                Dim lMatch = videos.AsEnumerable
                If q("q") IsNot Nothing Then
                    ' Words must all appear in the title or description; | separates alternatives and - excludes.
                    Dim lAlternatives = q("q").Split("|"c)
                    lMatch = lMatch.Where(Function(v) lAlternatives.Any(Function(a) a.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).All(Function(w) (" " & s_Words(v("title") & " " & v("description")) & " ").Contains(" " & s_Words(w.TrimStart("-"c)) & " ") <> w.StartsWith("-"))))
                End If
                If q("channelId") IsNot Nothing Then lMatch = lMatch.Where(Function(v) v("channel_id") = q("channelId"))
                If q("videoCategoryId") IsNot Nothing Then lMatch = lMatch.Where(Function(v) v("category_id") = q("videoCategoryId"))
                If q("publishedAfter") IsNot Nothing Then lMatch = lMatch.Where(Function(v) DateTimeOffset.Parse(v("published_at")) >= DateTimeOffset.Parse(q("publishedAfter")))
                If q("publishedBefore") IsNot Nothing Then lMatch = lMatch.Where(Function(v) DateTimeOffset.Parse(v("published_at")) < DateTimeOffset.Parse(q("publishedBefore")))
                Dim lAll = lMatch.OrderByDescending(Function(v) DateTimeOffset.Parse(v("published_at"))).ToList
                Dim lItems As New List(Of Object)
                For Each v In lAll.Skip(iOffset).Take(iMax)
                    lItems.Add(Obj("kind", "youtube#searchResult", "etag", "standin", "id", Obj("kind", "youtube#video", "videoId", v("video_id")),
                                   "snippet", Obj("publishedAt", v("published_at"), "channelId", v("channel_id"), "title", v("title"), "description", v("description"), "channelTitle", v("channel_title"), "liveBroadcastContent", "none", "publishTime", v("published_at"))))
                Next
                Dim oReply = Obj("kind", "youtube#searchListResponse", "etag", "standin")
                If iOffset + iMax < lAll.Count Then oReply.Add("nextPageToken", s_Token(iOffset + iMax))
                ' regionCode is the fixed value "GB" whatever the request, whereas the real API
                ' reports the region the search used.
                oReply.Add("regionCode", "GB")
                oReply.Add("pageInfo", Obj("totalResults", lAll.Count, "resultsPerPage", iMax))
                oReply.Add("items", lItems)
                Return New Reply With {.sBody = Js(oReply)}
            Case "/youtube/v3/commentThreads"
                Dim sVideo As String = If(q("videoId"), "")
                If Not videos.Any(Function(v) v("video_id") = sVideo) Then Return Err(404, Obj("error", Obj("code", 404, "message", "The video identified by the videoId parameter could not be found.")))
                Dim comments = Table("youtube/comments.tsv").Where(Function(c) c("video_id") = sVideo).ToList
                Dim lTop = comments.Where(Function(c) Not c("comment_id").Contains(".")).OrderByDescending(Function(c) DateTimeOffset.Parse(c("published_at"))).ToList
                Dim lItems As New List(Of Object)
                For Each c In lTop.Skip(iOffset).Take(Math.Min(iMax, 100))
                    Dim sTopID As String = c("comment_id")
                    Dim lReplies = comments.Where(Function(x) x("comment_id").StartsWith(sTopID & ".")).Select(Function(x) CObj(YouTubeComment(x))).ToList
                    Dim oThread = Obj("kind", "youtube#commentThread", "etag", "standin", "id", sTopID,
                                      "snippet", Obj("videoId", sVideo, "topLevelComment", YouTubeComment(c), "canReply", True, "totalReplyCount", lReplies.Count, "isPublic", True))
                    If lReplies.Count > 0 Then oThread.Add("replies", Obj("comments", lReplies))
                    lItems.Add(oThread)
                Next
                Dim oReply = Obj("kind", "youtube#commentThreadListResponse", "etag", "standin")
                If iOffset + iMax < lTop.Count Then oReply.Add("nextPageToken", s_Token(iOffset + iMax))
                oReply.Add("pageInfo", Obj("totalResults", lItems.Count, "resultsPerPage", iMax))
                oReply.Add("items", lItems)
                Return New Reply With {.sBody = Js(oReply)}
        End Select
        Return Err(404, Obj("error", Obj("code", 404, "message", "Not Found")))
    End Function

    Private Function YouTubeComment(ByVal c As Dictionary(Of String, String)) As JObj
        Dim oSnippet = Obj("authorDisplayName", c("author_name"), "authorChannelUrl", "http://www.youtube.com/channel/" & c("author_channel_id"), "authorChannelId", Obj("value", c("author_channel_id")),
                           "videoId", c("video_id"), "textDisplay", c("text"), "textOriginal", c("text"))
        If c("comment_id").Contains(".") Then oSnippet.Add("parentId", c("comment_id").Split("."c)(0))
        oSnippet.Add("canRate", True)
        oSnippet.Add("viewerRating", "none")
        oSnippet.Add("likeCount", Num(c("likes")))
        oSnippet.Add("publishedAt", c("published_at"))
        oSnippet.Add("updatedAt", c("published_at"))
        Return Obj("kind", "youtube#comment", "etag", "standin", "id", c("comment_id"), "snippet", oSnippet)
    End Function

    ' ---- Reddit ----

    Private Function Reddit(ByVal sPath As String, ByVal q As Specialized.NameValueCollection) As Reply
        ' /r/<subreddit>/.json (top link posts), /r/<subreddit>/new/.json, /r/<subreddit>/comments/.json
        Dim sParts As String() = sPath.Trim("/"c).Split("/"c)
        If sParts.Length < 3 OrElse sParts(0) <> "r" OrElse sParts(sParts.Length - 1) <> ".json" Then Return Err(404, Obj("message", "Not Found", "error", 404))
        Dim sSub As String = sParts(1).ToLower
        Dim sListing As String = If(sParts.Length = 4, sParts(2), "")
        Dim posts = Table("reddit/posts.tsv").Where(Function(p) p("subreddit").ToLower = sSub).ToList
        If posts.Count = 0 Then Return Err(404, Obj("message", "Not Found", "error", 404))
        Dim lList As List(Of Dictionary(Of String, String))
        Select Case sListing
            Case "" : lList = posts.Where(Function(p) p("kind") = "t3").OrderByDescending(Function(p) Val(p("ups"))).ToList
            Case "new" : lList = posts.Where(Function(p) p("kind") = "t3").OrderByDescending(Function(p) Val(p("created"))).ToList
            Case "comments" : lList = posts.Where(Function(p) p("kind") = "t1").OrderByDescending(Function(p) Val(p("created"))).ToList
            Case Else : Return Err(404, Obj("message", "Not Found", "error", 404))
        End Select
        Dim iLimit As Integer = CInt(Math.Min(100, Val(If(q("limit"), "25"))))
        Dim iStart As Integer = 0
        If q("after") IsNot Nothing Then iStart = lList.FindIndex(Function(p) p("kind") & "_" & p("id") = q("after")) + 1
        Dim lPage = lList.Skip(iStart).Take(iLimit).ToList
        Dim lChildren As New List(Of Object)
        For Each p In lPage
            Dim oData As New JObj
            oData.Add("subreddit", p("subreddit"))
            If p("kind") = "t1" Then
                Dim post = posts.FirstOrDefault(Function(x) x("id") = p("url"))
                oData.Add("link_title", If(post Is Nothing, "", post("title")))
                oData.Add("link_url", If(post Is Nothing, "", post("url")))
                oData.Add("body", p("text"))
                oData.Add("link_id", "t3_" & p("url"))
                oData.Add("permalink", "/r/" & p("subreddit") & "/comments/" & p("url") & "/_/" & p("id") & "/")
            Else
                oData.Add("title", p("title"))
                oData.Add("selftext", p("text"))
                oData.Add("url", p("url"))
                oData.Add("permalink", "/r/" & p("subreddit") & "/comments/" & p("id") & "/")
            End If
            oData.Add("subreddit_id", "t5_" & sSub)
            oData.Add("author", p("author"))
            oData.Add("created", CDbl(Val(p("created"))))
            oData.Add("id", p("id"))
            oData.Add("name", p("kind") & "_" & p("id"))
            oData.Add("ups", Num(p("ups")))
            oData.Add("downs", Num(p("downs")))
            oData.Add("score", Num(p("ups")))
            lChildren.Add(Obj("kind", p("kind"), "data", oData))
        Next
        Dim sAfter As String = Nothing
        If iStart + iLimit < lList.Count AndAlso lPage.Count > 0 Then sAfter = lPage.Last()("kind") & "_" & lPage.Last()("id")
        Return New Reply With {.sBody = Js(Obj("kind", "Listing", "data", Obj("after", sAfter, "dist", lPage.Count, "children", lChildren, "before", Nothing)))}
    End Function

    ' ---- TikTok ----

    Private Function TikTok(ByVal sPath As String, ByVal sBody As String, ByVal sAuth As String) As Reply
        If sPath = "/v2/oauth/token/" Then
            Dim f = Web.HttpUtility.ParseQueryString(sBody)
            If If(f("client_key"), "") = "" OrElse If(f("client_secret"), "") = "" OrElse f("grant_type") <> "client_credentials" Then Return Err(400, Obj("error", "invalid_request", "error_description", "Client key or secret missing.", "log_id", "standin"))
            Return New Reply With {.sBody = Js(Obj("access_token", "clt.standin-token", "expires_in", 7200, "token_type", "Bearer"))}
        End If
        If Not sAuth.StartsWith("Bearer ") OrElse sAuth.Length < 8 Then Return TikTokError(401, "access_token_invalid", "The access token is invalid or not found in the request.")
        Dim oBody As Dictionary(Of String, Object)
        Try
            oBody = CType(New JavaScriptSerializer().DeserializeObject(sBody), Dictionary(Of String, Object))
        Catch ex As Exception
            Return TikTokError(400, "invalid_params", "The request body is not JSON.")
        End Try
        Dim iMax As Integer = CInt(If(oBody.ContainsKey("max_count"), oBody("max_count"), 20))
        Dim iCursor As Integer = CInt(If(oBody.ContainsKey("cursor"), oBody("cursor"), 0))
        If iMax < 1 OrElse iMax > 100 Then Return TikTokError(400, "invalid_params", "max_count must be 1 to 100.")
        Select Case sPath
            Case "/v2/research/video/query/"
                Dim dStart, dEnd As Date
                If Not oBody.ContainsKey("start_date") OrElse Not Date.TryParseExact(CStr(oBody("start_date")), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dStart) OrElse
                   Not oBody.ContainsKey("end_date") OrElse Not Date.TryParseExact(CStr(oBody("end_date")), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dEnd) OrElse
                   dEnd < dStart OrElse (dEnd - dStart).TotalDays > 30 Then Return TikTokError(400, "invalid_params", "start_date and end_date (YYYYMMDD) must be at most 30 days apart.")
                Dim oQuery = TryCast(If(oBody.ContainsKey("query"), oBody("query"), Nothing), Dictionary(Of String, Object))
                If oQuery Is Nothing Then Return TikTokError(400, "invalid_params", "query is required.")
                Dim lAll = Table("tiktok/videos.tsv").Where(Function(v) b_TikTokMatches(oQuery, v) AndAlso
                                                                  d_Unix(v("create_time")) >= dStart AndAlso d_Unix(v("create_time")) < dEnd.AddDays(1)).
                                                      OrderByDescending(Function(v) Val(v("create_time"))).ToList
                Dim lVideos As New List(Of Object)
                For Each v In lAll.Skip(iCursor).Take(iMax)
                    ' Every field is returned for every video, and no fields parameter is read;
                    ' the real Research API requires a fields list on the URL and returns only the
                    ' fields it names.
                    lVideos.Add(Obj("id", Num(v("id")), "username", v("username"), "create_time", Num(v("create_time")), "region_code", v("region_code"), "video_description", v("description"),
                                    "view_count", Num(v("views")), "like_count", Num(v("likes")), "comment_count", Num(v("comments")), "share_count", Num(v("shares")),
                                    "hashtag_names", v("hashtags").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(h) CObj(h)).ToList))
                Next
                Return New Reply With {.sBody = Js(Obj("data", Obj("videos", lVideos, "cursor", iCursor + lVideos.Count, "has_more", iCursor + lVideos.Count < lAll.Count, "search_id", "standin-search"), "error", Obj("code", "ok", "message", "", "log_id", "standin")))}
            Case "/v2/research/video/comment/list/"
                Dim sVideo As String = If(oBody.ContainsKey("video_id"), oBody("video_id").ToString, "")
                Dim lAll = Table("tiktok/comments.tsv").Where(Function(c) c("video_id") = sVideo).OrderBy(Function(c) Val(c("create_time"))).ToList
                Dim lComments As New List(Of Object)
                For Each c In lAll.Skip(iCursor).Take(iMax)
                    lComments.Add(Obj("id", Num(c("id")), "video_id", Num(c("video_id")), "text", c("text"), "like_count", Num(c("likes")), "reply_count", Num(c("replies")),
                                      "parent_comment_id", Num(If(c("parent_comment_id") = "", c("video_id"), c("parent_comment_id"))), "create_time", Num(c("create_time"))))
                Next
                Return New Reply With {.sBody = Js(Obj("data", Obj("comments", lComments, "cursor", iCursor + lComments.Count, "has_more", iCursor + lComments.Count < lAll.Count), "error", Obj("code", "ok", "message", "", "log_id", "standin")))}
        End Select
        Return TikTokError(404, "not_found", sPath)
    End Function

    ''' <summary>A TikTok query: every "and" condition, at least one "or" condition (when any), no "not" condition.</summary>
    Private Function b_TikTokMatches(ByVal oQuery As Dictionary(Of String, Object), ByVal v As Dictionary(Of String, String)) As Boolean
        Dim fCond As Func(Of Object, Boolean) =
            Function(o)
                ' The condition's operation key is never read, so each condition acts as a match
                ' against any of its field_values, and a field name other than the five below
                ' never matches; the real Research API supports further fields and operations.
                Dim c = CType(o, Dictionary(Of String, Object))
                Dim sField As String = CStr(c("field_name"))
                Dim lValues = CType(c("field_values"), Object()).Select(Function(x) CStr(x).ToLower).ToList
                Select Case sField
                    Case "keyword" : Return lValues.Any(Function(x) v("description").ToLower.Contains(x))
                    Case "username" : Return lValues.Contains(v("username").ToLower)
                    Case "region_code" : Return lValues.Contains(v("region_code").ToLower)
                    Case "hashtag_name" : Return lValues.Any(Function(x) (" " & v("hashtags").ToLower & " ").Contains(" " & x & " "))
                    Case "video_id" : Return lValues.Contains(v("id"))
                End Select
                Return False
            End Function
        Dim fList As Func(Of String, Object()) = Function(s) If(oQuery.ContainsKey(s), CType(oQuery(s), Object()), New Object() {})
        Return fList("and").All(fCond) AndAlso (fList("or").Length = 0 OrElse fList("or").Any(fCond)) AndAlso Not fList("not").Any(fCond)
    End Function

    Private Function TikTokError(ByVal iStatus As Integer, ByVal sCode As String, ByVal sMessage As String) As Reply
        Return Err(iStatus, Obj("error", Obj("code", sCode, "message", sMessage, "log_id", "standin")))
    End Function

    ' ---- Data and JSON ----

    ''' <summary>Rows of a tab-separated file of the data folder, each by its heading names.</summary>
    Private Function Table(ByVal sName As String) As List(Of Dictionary(Of String, String))
        Dim lRows As New List(Of Dictionary(Of String, String))
        Dim sRows = Rows(sName, True)
        If sRows.Count = 0 Then Return lRows
        For Each sRow In sRows.Skip(1)
            Dim d As New Dictionary(Of String, String)
            For i As Integer = 0 To sRows(0).Length - 1
                d(sRows(0)(i)) = If(i < sRow.Length, sRow(i), "")
            Next
            lRows.Add(d)
        Next
        Return lRows
    End Function

    Private Function Rows(ByVal sName As String, ByVal bKeepHeading As Boolean) As List(Of String())
        Dim sFile As String = Path.Combine(sData, sName.Replace("/", Path.DirectorySeparatorChar))
        If Not File.Exists(sFile) Then Return New List(Of String())
        Return File.ReadAllLines(sFile, Encoding.UTF8).Where(Function(s) s.Trim <> "" AndAlso Not s.StartsWith("#")).Select(Function(s) s.Split(ControlChars.Tab)).ToList
    End Function

    Private Shared Function d_Unix(ByVal s As String) As Date
        Return New Date(1970, 1, 1).AddSeconds(Val(s))
    End Function

    ''' <summary>Paging tokens hold the offset of the next page.</summary>
    Private Shared Function s_Token(ByVal iOffset As Integer) As String
        Return "page" & iOffset
    End Function

    Private Shared Function i_Token(ByVal sToken As String) As Integer
        If sToken Is Nothing OrElse Not sToken.StartsWith("page") Then Return 0
        Return CInt(Val(sToken.Substring(4)))
    End Function

    Private Function Err(ByVal iStatus As Integer, ByVal o As JObj) As Reply
        Return New Reply With {.iStatus = iStatus, .sBody = Js(o)}
    End Function

    ''' <summary>An ordered JSON object.</summary>
    Private Class JObj
        Inherits List(Of KeyValuePair(Of String, Object))
        Public Overloads Sub Add(ByVal sName As String, ByVal oValue As Object)
            MyBase.Add(New KeyValuePair(Of String, Object)(sName, oValue))
        End Sub
    End Class

    ''' <summary>A JSON number written from its text as it stands (so long IDs stay exact).</summary>
    Private Class JNum
        Public s As String
    End Class

    Private Shared Function Num(ByVal s As String) As JNum
        Return New JNum With {.s = If(s = "", "0", s)}
    End Function

    Private Shared Function Obj(ByVal ParamArray oPairs As Object()) As JObj
        Dim o As New JObj
        For i As Integer = 0 To oPairs.Length - 2 Step 2
            o.Add(CStr(oPairs(i)), oPairs(i + 1))
        Next
        Return o
    End Function

    ''' <summary>Writes JSON laid out as the services do: "name": value, one pair a line, indented.</summary>
    Private Shared Function Js(ByVal o As Object, Optional ByVal sIndent As String = "") As String
        Dim sInner As String = sIndent & "  "
        If o Is Nothing Then Return "null"
        If TypeOf o Is JNum Then Return CType(o, JNum).s
        If TypeOf o Is Boolean Then Return If(CBool(o), "true", "false")
        If TypeOf o Is Integer OrElse TypeOf o Is Long OrElse TypeOf o Is Double Then Return Convert.ToString(o, Globalization.CultureInfo.InvariantCulture)
        If TypeOf o Is String Then
            Dim sb As New StringBuilder("""")
            For Each c As Char In CStr(o)
                Select Case c
                    Case """"c : sb.Append("\""")
                    Case "\"c : sb.Append("\\")
                    Case ControlChars.Lf : sb.Append("\n")
                    Case ControlChars.Cr : sb.Append("\r")
                    Case ControlChars.Tab : sb.Append("\t")
                    Case Else : If AscW(c) < 32 Then sb.Append("\u" & AscW(c).ToString("x4")) Else sb.Append(c)
                End Select
            Next
            Return sb.Append("""").ToString
        End If
        If TypeOf o Is JObj Then
            Dim lPairs = CType(o, JObj).Select(Function(kv) sInner & Js(kv.Key) & ": " & Js(kv.Value, sInner)).ToList
            If lPairs.Count = 0 Then Return "{}"
            Return "{" & vbLf & String.Join("," & vbLf, lPairs) & vbLf & sIndent & "}"
        End If
        Dim lItems = CType(o, IEnumerable).Cast(Of Object).Select(Function(x) sInner & Js(x, sInner)).ToList
        If lItems.Count = 0 Then Return "[]"
        Return "[" & vbLf & String.Join("," & vbLf, lItems) & vbLf & sIndent & "]"
    End Function
End Class
