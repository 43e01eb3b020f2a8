' Authorises this program against Reddit with the OAuth authorisation-code flow, downloads public
' subreddit JSON listings page by page, and turns both those pages and line-per-comment downloaded
' dumps into tab-separated files. Authorisation first gets a user code through the browser and a
' pasted redirect URL. It then swaps that code for access and refresh tokens, which are kept in
' the module fields below and renewed from the refresh token once the stored expiry has passed.
' Listing downloads open one tab writer, send each fetched page to a text-scanning parser that
' also supplies the next page token, and close the writer at the end. Dump parsing pairs a
' header-writing Initiate routine with its matching Parse routine, which filters each comment
' before writing it as a row.
Imports System.IO
Module Reddit
    Private sgRedditStateString As String
    ''' <summary>
    ''' Set only by b_RedditUserAuthorise and b_RedditReAuthorise; it is blanked when the code
    ''' exchange returns no access token.
    ''' </summary>
    Private sgRedditOAuthToken As String
    Private sgRedditRefreshToken As String
    ''' <summary>
    ''' Set to one second before the server's expires_in lifetime. Until the first authorisation it
    ''' holds Date's default minimum value, so any expiry check against Now finds it already
    ''' expired.
    ''' </summary>
    Private dgRedditAccessExpiresDateTime As Date

    ''' <summary>
    ''' Already percent-encoded because it is concatenated directly into both the authorize URL and
    ''' the token form body, and the same value must appear in both requests.
    ''' </summary>
    Private sgMozdehRedditRedirectURIEncoded As String = "http%3A%2F%2Fauthredirect.example%2F"
    Private sgMozdehRedditClientID As String = "YOUR_REDDIT_CLIENT_ID"
    ''' <summary>
    ''' Sent as the UserAgent on every request this module makes, including the token, refresh and
    ''' listing calls.
    ''' </summary>
    Private sgUserAgent As String = "Windows:authredirect.example:v5.7 (by /u/exampleuser)"
    ''' <summary>
    ''' Rebuilt on each read by passing the Reddit root through twitter.s_WebRoot, so listing URLs
    ''' follow whatever that call returns at the moment.
    ''' </summary>
    Private ReadOnly Property sgRedditApiBaseUrl As String
        Get
            Return twitter.s_WebRoot("https://www.reddit.com/")
        End Get
    End Property
    Private sgRedditApiBaseBearerUrl As String = "https://oauth.reddit.com/"
    ''' <summary>
    ''' -99 is a sentinel meaning no request window has started yet; the first call to
    ''' PauseRedditDataGatheringIfNecessary replaces it with a fresh count of 60.
    ''' </summary>
    Private igRedditRequestsLeftThisMinute As Integer = -99
    Private dgRedditRequestMinuteEnd As Date


    ''' <summary>
    ''' Returns True only when the code exchange yields a non-empty access token, and only then are
    ''' the token, refresh token, expiry and state stored. On the False path only the access token
    ''' is cleared.
    ''' </summary>
    Public Function b_RedditUserAuthorise() As Boolean
        'get string
        Dim sStateString, sAuthCode As String
        ' Returns only after a non-empty code has been accepted. Choosing Cancel in its prompt
        ' ends the whole program, so it never returns empty-handed.
        RedditGetUserPermissionToAuthorise(sStateString, sAuthCode)

        If sAuthCode = "" Then Return False

        'get token
        Dim sToken, sRefreshToken As String
        Dim dExpires As Date
        ' Any exception inside this exchange shows a message and ends the program, so an empty
        ' sToken here means the response simply had no access_token value.
        RedditAuthoriseWithUserCode(sStateString, sAuthCode, sToken, sRefreshToken, dExpires)

        If sToken = "" Then
            sgRedditOAuthToken = ""
            b_RedditUserAuthorise = False
        Else
            sgRedditOAuthToken = sToken
            sgRedditRefreshToken = sRefreshToken
            dgRedditAccessExpiresDateTime = dExpires
            sgRedditStateString = sStateString
            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds the authorize URL with a fresh random state and opens it in the browser. It then
    ''' keeps asking the user to paste the redirected URL until that URL holds a code with a
    ''' matching state and no error.
    ''' </summary>
    Private Sub RedditGetUserPermissionToAuthorise(ByRef sStateString As String, ByRef sUserAuthorisationCode As String)
        ' The upper bound of 15 gives 16 random bytes. BitConverter writes these as dash-separated
        ' hex pairs, so removing the dashes leaves 32 hex characters; for example, bytes 0A and FF
        ' become "0A-FF" and then "0AFF".
        Dim arrStateBytes(15) As Byte
        Using oRng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            oRng.GetBytes(arrStateBytes)
        End Using
        sStateString = BitConverter.ToString(arrStateBytes).Replace("-", "")


        ' duration=permanent asks for a refresh token along with the access token, and scope=read
        ' limits access to reading. The commented list names other scopes that could be added to
        ' this parameter.
        Dim sURL As String = "https://www.reddit.com/api/v1/authorize?client_id=" & sgMozdehRedditClientID & "&response_type=code" &
            "&state=" & sStateString & "&redirect_uri=" &
            sgMozdehRedditRedirectURIEncoded & "&duration=permanent" &
            "&scope=read"
        'History	Access my voting and submission history
        'Identity	Access my reddit username and signup date
        'MySubreddits	Access the list of subreddits I moderate, contribute to, and subscribe to
        'Read	Access posts and comments through my account
        'Subscribe	Manage my subreddit subscriptions
        'SavesAccess	my saved content
        'Submit	Submit content on my behalf
        'Vote	Submit and change my votes on comments and posts


        Dim sAfterUrl As String
        ' 1 = 0 is never true, so the loop ends only through Exit Do on success or End on Cancel.
        Do Until 1 = 0 'loop until we find the secret
            ' End stops the entire application, not just this sign-in attempt.
            If MsgBox("Please authorise Mozdeh at the web page that will open next. Click cancel to close Mozdeh.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                End
            End If

            Try
                ' Passing a URL to Process.Start opens it with the default handler. If that
                ' throws, the Catch shows a message and the loop prompts again.
                Process.Start(sURL)

                ' InputBox returns an empty string when cancelled. That string yields no code, so
                ' the user gets the "Code not found" message and another attempt.
                sAfterUrl = InputBox("Copy the URL that your webpage was redirected to here", "Reddit authorisation of Mozdeh")

                Dim iTokenNumber As Integer
                Dim sTokens() As String
                Dim sValues() As String
                ' The loop below reads sTokens and sValues as parallel arrays indexed from 0 up to
                ' and including iTokenNumber.
                Call GetQueryParameters(sAfterUrl, sTokens, sValues, iTokenNumber)

                Dim sError As String = ""
                Dim sState As String = ""
                Dim iTokenPosition As Integer
                ' If a parameter name appears more than once, the later value overwrites the
                ' earlier one.
                For iTokenPosition = 0 To iTokenNumber
                    Select Case sTokens(iTokenPosition)
                        Case "code" : sUserAuthorisationCode = sValues(iTokenPosition)
                        Case "error" : sError = sValues(iTokenPosition)
                        Case "state" : sState = sValues(iTokenPosition)
                    End Select
                Next

                ' The checks run in order. A provider error is reported first; then a state that
                ' differs from the one generated above rejects a redirect that did not come from
                ' this request; only then is a missing code reported.
                If sError <> "" Then
                    MsgBox("Could not get access." & vbCrLf & sError)
                ElseIf sState <> sStateString Then
                    MsgBox("Strange state change error. Please try again and tell Alex if this keeps occurring, with a screenshot of this error message" & vbCrLf & sState & " <> " & sStateString & vbCrLf & sURL & vbCrLf & sAfterUrl)
                ElseIf sUserAuthorisationCode = "" Then
                    MsgBox("Code not found. Maybe you did not copy the  correct URL? Please try again and tell Alex if this keeps occurring, with a screenshot of this error message" & vbCrLf & sURL & vbCrLf & sAfterUrl)
                Else
                    Exit Do
                End If
            Catch ex As System.Exception
                MessageBox.Show("Unable to open link " & sURL)
            End Try

        Loop


    End Sub

    ''' <summary>
    ''' Exchanges the user code for tokens with a form POST to the access_token endpoint. It uses
    ''' HTTP Basic authentication made from the client ID and an empty secret, and on success fills
    ''' the three ByRef outputs.
    ''' </summary>
    Private Sub RedditAuthoriseWithUserCode(ByRef sStateString As String, ByRef sUserAuthorisationCode As String, ByRef sOAuthToken As String, ByRef sRefreshToken As String, ByRef dExpires As Date)

        ' The redirect_uri must be the same encoded value that was sent in the authorize URL, or
        ' the exchange is refused.
        Dim sData As String = "grant_type=authorization_code" & "&code=" & sUserAuthorisationCode & "&redirect_uri=" & sgMozdehRedditRedirectURIEncoded

        Dim arrData As Byte() = System.Text.Encoding.UTF8.GetBytes(sData)
        ' The Basic credential is "clientid:", meaning an empty password, encoded in Base64. For
        ' example, "ab:" encodes to "YWI6".
        Dim arrKeys As Byte() = System.Text.Encoding.UTF8.GetBytes(sgMozdehRedditClientID & ":") ' Note the trailing colon ':'
        Dim sEncodedClientID As String = System.Convert.ToBase64String(arrKeys)
        Dim oNewWebRequest As System.Net.HttpWebRequest = DirectCast(System.Net.HttpWebRequest.Create("https://www.reddit.com/api/v1/access_token"), System.Net.HttpWebRequest)
        oNewWebRequest.Headers.Add("Authorization", "Basic " & sEncodedClientID)
        oNewWebRequest.UserAgent = sgUserAgent
        oNewWebRequest.Method = "POST"
        ' ContentLength must equal the number of bytes written below and must be set before
        ' GetRequestStream is called.
        oNewWebRequest.ContentLength = arrData.Length
        oNewWebRequest.ContentType = "application/x-www-form-urlencoded"
        ' Send the data string to the resource by writing it to the Stream 
        Dim oDataStream As Stream = oNewWebRequest.GetRequestStream()
        oDataStream.Write(arrData, 0, arrData.Length)
        oDataStream.Close()

        ' Get the response to the request and read it as a string
        Try
            Dim oWebResponse As System.Net.WebResponse = oNewWebRequest.GetResponse()
            Dim oResponseStream As Stream = oWebResponse.GetResponseStream()
            Dim oEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
            Dim oStreamReader As New System.IO.StreamReader(oResponseStream, oEncode)
            Dim sResponseString As String = ""
            sResponseString = oStreamReader.ReadToEnd()
            oStreamReader.Close()
            oWebResponse.Close()

            ' All three values are searched across the whole response, from position 1 to its
            ' length.
            sOAuthToken = s_GetJsonValue(sResponseString, "access_token", 1, sResponseString.Length)
            sRefreshToken = s_GetJsonValue(sResponseString, "refresh_token", 1, sResponseString.Length)
            Dim sExpiry As String = s_GetJsonValue(sResponseString, "expires_in", 1, sResponseString.Length)

            ' Val returns 0 for a missing or non-numeric value. For example, "3600" gives an
            ' expiry 3599 seconds from now, while 0 gives one second in the past, so the next
            ' expiry check renews straight away.
            Dim iExpiry As Integer = Val(sExpiry)

            dExpires = Now.AddSeconds(iExpiry - 1)
        Catch ex As System.Exception
            ' The message shows the form data, including the user code, and End then closes the
            ' program.
            MessageBox.Show("Unable to convert code into access token. Please try again and tell Alex if this keeps occurring, with a screenshot of this error message" & vbCrLf & sData & vbCrLf & ex.Message)
            End
        End Try

    End Sub

    ''' <summary>
    ''' Writes every listed subreddit into one tab file. For each non-empty name it fetches
    ''' whichever of the links, comments and new listings are selected, and all of them share the
    ''' same writer and the same optional JSON log.
    ''' </summary>
    Public Sub GetSubredditListings(ByRef sSubRedditName() As String, ByRef sSaveJsonFile As String, ByRef sSaveTabFile As String, ByVal bSaveAllPages As Boolean, ByVal bSaveLinks As Boolean, ByVal bSaveComments As Boolean, ByVal bSaveNew As Boolean, ByRef frmForm As Form)
        Dim swOut As StreamWriter

        Call InitiateRedditCommentListings(sSaveTabFile, swOut)

        Dim sURL As String
        Dim iC As Integer
        For iC = 0 To UBound(sSubRedditName)
            'clean name
            If sSubRedditName(iC).IndexOf(" ") >= 0 Then sSubRedditName(iC) = sSubRedditName(iC).Trim

            If sSubRedditName(iC) <> "" Then

                If bSaveLinks Then
                    ' limit=100 asks for up to 100 items per page; later pages add an after token
                    ' to this same base URL.
                    sURL = sgRedditApiBaseUrl & "r/" & sSubRedditName(iC) & "/.json?limit=100"
                    Call GetSubRedditListingForURL(sURL, bSaveAllPages, sSaveJsonFile, swOut, sSubRedditName(iC) & " links", frmForm)
                End If

                If bSaveComments Then
                    sURL = sgRedditApiBaseUrl & "r/" & sSubRedditName(iC) & "/comments/.json?limit=100"
                    Call GetSubRedditListingForURL(sURL, bSaveAllPages, sSaveJsonFile, swOut, sSubRedditName(iC) & " comments", frmForm)
                End If

                If bSaveNew Then
                    sURL = sgRedditApiBaseUrl & "r/" & sSubRedditName(iC) & "/new/.json?limit=100"
                    Call GetSubRedditListingForURL(sURL, bSaveAllPages, sSaveJsonFile, swOut, sSubRedditName(iC) & " new", frmForm)
                End If

            End If
        Next

        ' Closes the writer that InitiateRedditCommentListings opened, which had already
        ' overwritten any existing tab file.
        swOut.Close()
    End Sub

    ''' <summary>
    ''' Single-name version of GetSubredditListings. The name is trimmed only inside the URLs, the
    ''' caption uses it as given, and an empty name is not skipped here.
    ''' </summary>
    Public Sub GetSubredditListing(ByRef sSubRedditName As String, ByRef sSaveJsonFile As String, ByRef sSaveTabFile As String, ByVal bSaveAllPages As Boolean, ByVal bSaveLinks As Boolean, ByVal bSaveComments As Boolean, ByVal bSaveNew As Boolean, ByRef frmForm As Form)
        Dim swOut As StreamWriter

        Call InitiateRedditCommentListings(sSaveTabFile, swOut)

        Dim sURL As String

        If bSaveLinks Then
            sURL = sgRedditApiBaseUrl & "r/" & (sSubRedditName).Trim & "/.json?limit=100"
            Call GetSubRedditListingForURL(sURL, bSaveAllPages, sSaveJsonFile, swOut, sSubRedditName & " links", frmForm)
        End If

        If bSaveComments Then
            sURL = sgRedditApiBaseUrl & "r/" & (sSubRedditName).Trim & "/comments/.json?limit=100"
            Call GetSubRedditListingForURL(sURL, bSaveAllPages, sSaveJsonFile, swOut, sSubRedditName & " comments", frmForm)
        End If


        If bSaveNew Then
            sURL = sgRedditApiBaseUrl & "r/" & (sSubRedditName).Trim & "/new/.json?limit=100"
            Call GetSubRedditListingForURL(sURL, bSaveAllPages, sSaveJsonFile, swOut, sSubRedditName & " new", frmForm)
        End If

        swOut.Close()
    End Sub

    ''' <summary>
    ''' Fetches successive pages of one listing, parses each into the tab writer, and optionally
    ''' appends the raw JSON to a log. Paging ends after one page when bSaveAllPages is False, when
    ''' no after token comes back, after 10 pages, or when a failed request leaves the JSON empty.
    ''' </summary>
    Public Sub GetSubRedditListingForURL(ByRef sBaseURL As String, ByVal bSaveAllPages As Boolean, ByRef sSaveJsonFile As String, ByRef swOutTabSep As StreamWriter, ByRef sCaption As String, ByRef frmForm As Form)
        Dim sUrl, sJson, sAfter As String
        Dim iCount As Integer

        Do
            ' The first pass uses the bare URL and the caption alone. Later passes add the
            ' previous page's after token and a page number; for example, the third page shows
            ' "name links:3".
            If iCount = 0 Then
                sUrl = sBaseURL
                frmForm.Text = sCaption
                ' DoEvents lets the form repaint its new caption and handle input while this loop
                ' runs.
                Application.DoEvents()
            Else
                sUrl = sBaseURL & "&after=" & sAfter
                frmForm.Text = sCaption & ":" & iCount + 1
                Application.DoEvents()
            End If

            Call GetRedditAPIResult(sUrl, sJson)

            ' Sets sAfter ByRef from this page, so the next pass and the exit test both depend on
            ' it.
            Call ParseJsonCommentListings(sJson, swOutTabSep, sAfter)

            ' A one-second pause between page requests, since ResponsiveSleep takes milliseconds
            ' elsewhere in this module.
            Call ResponsiveSleep(1000)


            If sSaveJsonFile <> "" Then
                ' Opened in append mode on every page. Each entry is the request URL, the raw JSON
                ' and a blank line, and the log grows across runs because nothing here truncates
                ' it.
                Dim swOut As New StreamWriter(sSaveJsonFile, True)
                swOut.WriteLine(sUrl)
                swOut.WriteLine(sJson)
                swOut.WriteLine()
                swOut.Close()
            End If

            ' With all pages enabled and an after token on every page, iCount reaches 10 after the
            ' tenth page and the exit test stops the loop there.
            iCount += 1
        Loop Until (bSaveAllPages = False OrElse sAfter = "" OrElse iCount = 10) OrElse sJson = ""

    End Sub

    ''' <summary>
    ''' Creates or overwrites the tab file and writes its header. The Kind column receives Reddit's
    ''' raw type prefix, such as t1, and the header's legend maps that digit to a meaning.
    ''' </summary>
    Public Sub InitiateRedditCommentListings(ByRef sFilename As String, ByRef swOut As StreamWriter)
        swOut = New StreamWriter(sFilename)
        swOut.WriteLine("Author" & vbTab & "CommentDate" & vbTab & "SubRedditName" & vbTab & "SubredditID" & vbTab & "CommentPermanentURL" & vbTab & "LinkToURL" & vbTab & "Kind: 1=comment,2=account,3=link,4=message,5=subreddit,6=award" & vbTab & "CommentID" & vbTab & "UPs" & vbTab & "Downs" & vbTab & "Comment")
    End Sub

    ''' <summary>
    ''' Reads a listing without a JSON parser. Each child item is treated as the text between one
    ''' occurrence of the kind marker and the next, and every field is searched only inside that
    ''' slice. The patterns rely on a space after each colon, so compact JSON would not match.
    ''' </summary>
    Public Sub ParseJsonCommentListings(ByRef sJson As String, ByRef swOut As StreamWriter, ByRef sAfterToken As String)

        Dim iNextPosition, iStartPosition As Integer

        Dim dStartEpoch As New Date(1970, 1, 1, 0, 0, 0, 0)

        ' The listing's own kind value does not begin with t, so the first match is the first
        ' child item. With no children the result is -1, and the loop below never runs.
        iStartPosition = sJson.IndexOf("""kind"": ""t")
        ' The after token is searched only in the text ahead of the first child. An empty result
        ' tells GetSubRedditListingForURL to stop paging.
        sAfterToken = s_GetTextInMiddle(sJson, """after"": """, """", 0, iStartPosition)

        Dim sPermalink, sUrl, sKind, sSubredditName, sSubredditID, sAuthor, sCreated, sID, sText, sUps, sDown As String

        ' Stops when no child was found (-1) or when the previous slice reached the end of the
        ' JSON.
        Do Until iStartPosition <= 0 OrElse iStartPosition >= sJson.Length


            ' Starting 7 characters in lands inside the current 10-character marker, so the search
            ' moves on to the next item rather than matching this one again.
            iNextPosition = sJson.IndexOf("""kind"": ""t", iStartPosition + 7)

            ' The last item's slice runs to the end of the JSON.
            If iNextPosition < 0 Then
                iNextPosition = sJson.Length
            End If

            sKind = s_GetTextInMiddle(sJson, """kind"": """, """", iStartPosition, iNextPosition)

            ' Comments carry link_url; when it is absent, the post's own url is used instead.
            sUrl = s_GetTextInMiddle(sJson, """link_url"": """, """", iStartPosition, iNextPosition)
            If sUrl = "" Then sUrl = s_GetTextInMiddle(sJson, """url"": """, """", iStartPosition, iNextPosition)

            sPermalink = s_GetTextInMiddle(sJson, """permalink"": """, """", iStartPosition, iNextPosition)

            sSubredditName = s_GetTextInMiddle(sJson, """subreddit"": """, """", iStartPosition, iNextPosition)

            sSubredditID = s_GetTextInMiddle(sJson, """subreddit_id"": """, """", iStartPosition, iNextPosition)

            sAuthor = s_GetTextInMiddle(sJson, """author"": """, """", iStartPosition, iNextPosition)

            ' Read as seconds since 1970 up to the next comma. For example, 86400 becomes
            ' 1970-01-02 00:00.
            sCreated = s_GetTextInMiddle(sJson, """created"": ", ",", iStartPosition, iNextPosition)

            ' Reset for each item. Val turns non-numeric text into 0, which gives 1970-01-01, and
            ' the Try absorbs out-of-range values, leaving the epoch date in place.
            dStartEpoch = New Date(1970, 1, 1, 0, 0, 0, 0)
            Try
                dStartEpoch = dStartEpoch.AddSeconds(Val(sCreated))
            Catch ex As Exception
            End Try


            sID = s_GetTextInMiddle(sJson, """id"": """, """", iStartPosition, iNextPosition)

            ' The text comes from the first non-empty field in the order body, selftext, title,
            ' link_title. It keeps JSON escapes as they are, except that \n becomes a space so
            ' each item stays on one tab-separated line.
            sText = s_GetJsonStringInMiddle(sJson, """body"": """, iStartPosition, iNextPosition)

            If sText = "" Then
                sText = s_GetJsonStringInMiddle(sJson, """selftext"": """, iStartPosition, iNextPosition)
            End If
            If sText = "" Then
                sText = s_GetJsonStringInMiddle(sJson, """title"": """, iStartPosition, iNextPosition)
            End If
            If sText = "" Then
                sText = s_GetJsonStringInMiddle(sJson, """link_title"": """, iStartPosition, iNextPosition)
            End If
            If sText.IndexOf("\n") >= 0 Then sText = sText.Replace("\n", " ")

            ' ups is first read up to "}" for when it is the last field in its object. If that
            ' capture runs on into later fields, it contains a space and is read again up to a
            ' comma; for example, `5, "x": 1` becomes `5`.
            sUps = s_GetTextInMiddle(sJson, """ups"": ", "}", iStartPosition, iNextPosition)
            If sUps = "" OrElse sUps.IndexOf(" ") > 0 Then sUps = s_GetTextInMiddle(sJson, """ups"": ", ",", iStartPosition, iNextPosition)

            sDown = s_GetTextInMiddle(sJson, """downs"": ", ",", iStartPosition, iNextPosition)

            ' Columns are written in the same order as the header from
            ' InitiateRedditCommentListings.
            swOut.WriteLine(sAuthor & vbTab & s_ConvertDateToTwitterDate(dStartEpoch) & vbTab & sSubredditName & vbTab & sSubredditID & vbTab & sPermalink & vbTab & sUrl & vbTab & sKind & vbTab & sID & vbTab & sUps & vbTab & sDown & vbTab & sText)

            iStartPosition = iNextPosition
        Loop

    End Sub

    ''' <summary>
    ''' Returns the raw, still-escaped JSON string value that follows sStartText. The start must be
    ''' found at or after iStart and before iEnd. A backslash skips the next character, so an
    ''' escaped quote does not end the value; for example, `"body": "say \"hi\""` gives `say
    ''' \"hi\"`. If the start is missing or no closing quote occurs before iEnd, it returns "".
    ''' </summary>
    Private Function s_GetJsonStringInMiddle(ByRef sJson As String, ByVal sStartText As String, ByVal iStart As Integer, ByVal iEnd As Integer) As String
        Dim iPos As Integer = sJson.IndexOf(sStartText, iStart)
        If iPos < 0 OrElse iPos >= iEnd Then Return ""
        iPos += sStartText.Length
        Dim iEndPos As Integer = iPos
        Do While iEndPos < iEnd
            If sJson.Chars(iEndPos) = "\"c Then
                iEndPos += 2
            ElseIf sJson.Chars(iEndPos) = """"c Then
                Return sJson.Substring(iPos, iEndPos - iPos)
            Else
                iEndPos += 1
            End If
        Loop
        Return ""
    End Function

    ''' <summary>
    ''' Creates or overwrites the file and writes the header whose columns
    ''' ParsePushShiftRedditJsonDownloadedCommentFileLong fills.
    ''' </summary>
    Public Sub InitiatePushShiftRedditCommentDownloadedFileParsingLOng(ByRef sFilename As String, ByRef swOut As StreamWriter)

        swOut = New StreamWriter(sFilename)
        swOut.WriteLine("Author" & vbTab & "CommentDate" & vbTab & "SubRedditName" & vbTab & "SubredditID" & vbTab & "CommentPermanentURL" & vbTab & "LinkID" & vbTab & "ParentID" & vbTab & "CommentID" & vbTab & "Score" & vbTab & "Comment")
    End Sub

    ''' <summary>
    ''' Reads a file holding one compact JSON comment per line, with no spaces after colons. Lines
    ''' whose id matches the line just before are skipped. A row is written only if the body passes
    ''' b_TextIsIndexable, the subreddit filter, the search-text filter and the optional gender
    ''' filter.
    ''' </summary>
    Public Sub ParsePushShiftRedditJsonDownloadedCommentFileLong(ByRef sDownloadedCommentsFileName As String, ByRef sPermittedSubreddits() As String, ByRef sPermittedSearchTexts() As String, bExcludeUngenderedCommenters As Boolean, ByRef swOut As StreamWriter)
        Dim sLine, sLastID As String
        Dim bCandidate As Boolean
        Dim iPosition As Integer
        Dim dCurrentDate As Date
        Dim dLastDate As New Date(1970, 1, 1, 0, 0, 0, 0)
        Dim sSubreddit As String
        Dim sSubRedditID As String
        Dim sID As String
        Dim sScore As String
        Dim sAuthor As String
        Dim sCreated As String
        Dim sBody As String
        Dim sParentID As String
        Dim sPermalink As String
        Dim sLinkID As String

        ' Built once per file and passed to i_InferGenderFromName for each author checked.
        Dim sMaleNamesFile As String = sgGenderFolder & "Male Names.txt"
        Dim sFemaleNamesFile As String = sgGenderFolder & "Female Names.txt"

        Dim srIn As New StreamReader(sDownloadedCommentsFileName)
        sLine = srIn.ReadLine
        Do While sLine IsNot Nothing

            sID = s_GetTextInMiddle(sLine, """id"":""", """")
            ' Only adjacent repeats are dropped, because sLastID holds just the previous id.
            ' Visual Basic string comparison treats Nothing as "", so a first line with no id
            ' counts as a repeat and is skipped.
            If sID <> sLastID Then

                ' Tries created_utc ending at a comma, then ending at "}" for when it is the last
                ' field, then created. Quotes are removed when the number is stored as a string;
                ' for example, "1500000000" in quotes becomes 1500000000.
                sCreated = s_GetTextInMiddle(sLine, """created_utc"":", ",")
                If sCreated = "" Then sCreated = s_GetTextInMiddle(sLine, """created_utc"":", "}")
                If sCreated = "" Then sCreated = s_GetTextInMiddle(sLine, """created"":", ",")
                If sCreated.IndexOf("""") >= 0 Then sCreated = sCreated.Trim(""""c)
                dCurrentDate = New Date(1970, 1, 1, 0, 0, 0, 0)
                Try
                    dCurrentDate = dCurrentDate.AddSeconds(Val(sCreated))
                    dLastDate = dCurrentDate
                    ' A missing date gives Val("") = 0, which is 1970, so it reaches this prompt.
                    ' OK keeps the row, and Cancel ends the program.
                    If dCurrentDate.Year < 2005 Then
                        If MsgBox(sLine, MsgBoxStyle.OkCancel, "Date and time is less than 2005 or not found" & vbCrLf & vbCrLf & "Click cancel to quit") = MsgBoxResult.Cancel Then End
                    End If
                Catch ex As Exception
                    ' dLastDate starts at the 1970 epoch, so a failure on the first line gives
                    ' 1970 as well.
                    dCurrentDate = dLastDate 'use the date of the previous tweet, because this one cannot be retrieved for some reason
                End Try

                ' Searches the whole line; \n is replaced below so each comment stays on one row.
                sBody = s_GetJsonStringInMiddle(sLine, """body"":""", 0, sLine.Length)
                If sBody.IndexOf("\n") >= 0 Then sBody = sBody.Replace("\n", " ")

                sSubreddit = s_GetTextInMiddle(sLine, """subreddit"":""", """")
                sSubRedditID = s_GetTextInMiddle(sLine, """subreddit_id"":""", """")


                sScore = s_GetTextInMiddle(sLine, """score"":", ",")
                sAuthor = s_GetTextInMiddle(sLine, """author"":""", """")
                sPermalink = s_GetTextInMiddle(sLine, """permalink"":""", """")
                sLinkID = s_GetTextInMiddle(sLine, """link_id"":""", """")
                sParentID = s_GetTextInMiddle(sLine, """parent_id"":""", """")


                bCandidate = True

                If b_TextIsIndexable(sBody) = False Then bCandidate = False

                ' A Nothing array turns this filter off. Otherwise the subreddit must equal one
                ' entry exactly, including case.
                If bCandidate And sPermittedSubreddits IsNot Nothing Then
                    bCandidate = False
                    For iPosition = 0 To UBound(sPermittedSubreddits)
                        If sPermittedSubreddits(iPosition) = sSubreddit Then
                            bCandidate = True
                            Exit For
                        End If
                    Next
                End If

                ' IndexOf(String) is case-sensitive, so a search text matches only with the same
                ' capitalisation.
                If bCandidate And sPermittedSearchTexts IsNot Nothing Then
                    bCandidate = False
                    For iPosition = 0 To UBound(sPermittedSearchTexts)
                        If sBody.IndexOf(sPermittedSearchTexts(iPosition)) >= 0 Then
                            bCandidate = True
                            Exit For
                        End If
                    Next
                End If

                If bCandidate And bExcludeUngenderedCommenters Then
                    If i_InferGenderFromName(sAuthor, sMaleNamesFile, sFemaleNamesFile) = NOGENDER Then
                        bCandidate = False
                    End If
                End If


                If bCandidate Then swOut.WriteLine(sAuthor & vbTab & s_ConvertDateToTwitterDate(dCurrentDate) & vbTab & sSubreddit & vbTab & sSubRedditID & vbTab & sPermalink & vbTab & sLinkID & vbTab & sParentID & vbTab & sID & vbTab & sScore & vbTab & sBody)

                ' Updated only for processed lines, so a run of identical ids is compared against
                ' the first line of that run.
                sLastID = sID
            End If

            sLine = srIn.ReadLine
        Loop
        srIn.Close()

    End Sub

    ''' <summary>
    ''' Creates or overwrites the file and writes the header used by
    ''' ParsePushShiftRedditJsonDownloadedCommentFileShort.
    ''' </summary>
    Public Sub InitiatePushShiftRedditCommentDownloadedFileParsingShort(ByRef sFilename As String, ByRef swOut As StreamWriter)
        swOut = New StreamWriter(sFilename)
        swOut.WriteLine("Author" & vbTab & "CommentDate" & vbTab & "SubRedditName" & vbTab & "CommentID" & vbTab & "Score" & vbTab & "Comment")
    End Sub

    ''' <summary>
    ''' Same reading, duplicate skipping and filtering as the long version, but with fewer columns.
    ''' Score falls back to ups when it is absent, and bodies that are exactly [deleted] or
    ''' [removed] are also dropped.
    ''' </summary>
    Public Sub ParsePushShiftRedditJsonDownloadedCommentFileShort(ByRef sDownloadedCommentsFileName As String, ByRef sPermittedSubreddits() As String, ByRef sPermittedSearchTexts() As String, bExcludeUngenderedCommenters As Boolean, ByRef swOut As StreamWriter)
        Dim sLine, sLastID As String
        Dim bCandidate As Boolean
        Dim iPosition As Integer
        Dim dCurrentDate As Date
        Dim dLastDate As New Date(1970, 1, 1, 0, 0, 0, 0)
        Dim sSubreddit As String
        Dim sID As String
        Dim sScore As String
        Dim sAuthor As String
        Dim sCreated As String
        Dim sBody As String

        Dim sMaleNamesFile As String = sgGenderFolder & "Male Names.txt"
        Dim sFemaleNamesFile As String = sgGenderFolder & "Female Names.txt"

        Dim srIn As New StreamReader(sDownloadedCommentsFileName)
        sLine = srIn.ReadLine
        Do While sLine IsNot Nothing

            sID = s_GetTextInMiddle(sLine, """id"":""", """")
            If sID <> sLastID Then

                sCreated = s_GetTextInMiddle(sLine, """created_utc"":", ",")
                If sCreated = "" Then sCreated = s_GetTextInMiddle(sLine, """created_utc"":", "}")
                If sCreated = "" Then sCreated = s_GetTextInMiddle(sLine, """created"":", ",")
                If sCreated.IndexOf("""") >= 0 Then sCreated = sCreated.Trim(""""c)
                dCurrentDate = New Date(1970, 1, 1, 0, 0, 0, 0)
                Try
                    dCurrentDate = dCurrentDate.AddSeconds(Val(sCreated))
                    dLastDate = dCurrentDate
                    If dCurrentDate.Year < 2005 Then
                        If MsgBox(sLine, MsgBoxStyle.OkCancel, "Date and time is less than 2005 or not found" & vbCrLf & vbCrLf & "Click cancel to quit") = MsgBoxResult.Cancel Then End
                    End If
                Catch ex As Exception
                    dCurrentDate = dLastDate 'use the date of the previous tweet, because this one cannot be retrieved for some reason
                End Try
                sBody = s_GetJsonStringInMiddle(sLine, """body"":""", 0, sLine.Length)
                If sBody.IndexOf("\n") >= 0 Then sBody = sBody.Replace("\n", " ")  'there are almost 400 of these in the file I was working on once (excluding vBlank lines).

                sSubreddit = s_GetTextInMiddle(sLine, """subreddit"":""", """")

                sScore = s_GetTextInMiddle(sLine, """score"":", ",")
                ' Used when a line has no score field, so older dumps still fill the Score column.
                If sScore = "" Then sScore = s_GetTextInMiddle(sLine, """ups"":", ",")

                sAuthor = s_GetTextInMiddle(sLine, """author"":""", """")


                bCandidate = True

                If b_TextIsIndexable(sBody) = False Then bCandidate = False

                If bCandidate And sPermittedSubreddits IsNot Nothing Then
                    bCandidate = False
                    For iPosition = 0 To UBound(sPermittedSubreddits)
                        If sPermittedSubreddits(iPosition) = sSubreddit Then
                            bCandidate = True
                            Exit For
                        End If
                    Next
                End If

                If bCandidate And sPermittedSearchTexts IsNot Nothing Then
                    bCandidate = False
                    For iPosition = 0 To UBound(sPermittedSearchTexts)
                        If sBody.IndexOf(sPermittedSearchTexts(iPosition)) >= 0 Then
                            bCandidate = True
                            Exit For
                        End If
                    Next
                End If

                If bCandidate And bExcludeUngenderedCommenters Then
                    If i_InferGenderFromName(sAuthor, sMaleNamesFile, sFemaleNamesFile) = NOGENDER Then
                        bCandidate = False
                    End If
                End If

                If bCandidate Then
                    ' Checked after the other filters; these exact placeholder bodies are never
                    ' written.
                    If sBody = "[deleted]" OrElse sBody = "[removed]" Then bCandidate = False
                End If

                If bCandidate Then swOut.WriteLine(sAuthor & vbTab & s_ConvertDateToTwitterDate(dCurrentDate) & vbTab & sSubreddit & vbTab & sID & vbTab & sScore & vbTab & sBody)

                sLastID = sID
            End If

            sLine = srIn.ReadLine
        Loop
        srIn.Close()

    End Sub

    Public Function b_TextIsIndexable(ByRef sComment As String) As Boolean

        If sComment.Length < 2 Then Return False
        If sComment.IndexOf("://") > 0 AndAlso sComment.IndexOf(" ") < 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Does not work
    ''' </summary>
    Private Sub GetRedditAPIResult_OauthNotWorking(ByRef sURL As String, ByRef sJson As String)

        Dim oNewWebRequest As System.Net.HttpWebRequest = DirectCast(System.Net.HttpWebRequest.Create(sURL), System.Net.HttpWebRequest)
        oNewWebRequest.UserAgent = sgUserAgent
        oNewWebRequest.Method = "GET"
        ' Sends the stored access token as a bearer credential on the request.
        oNewWebRequest.Headers.Add("Authorization", "Bearer " & sgRedditOAuthToken)
        oNewWebRequest.ContentType = "application/x-www-form-urlencoded"

        ' Get the response to the request and read it as a string
        Try
            Dim oWebResponse As System.Net.WebResponse = oNewWebRequest.GetResponse()
            Dim oResponseStream As Stream = oWebResponse.GetResponseStream()
            Dim oEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
            Dim oStreamReader As New System.IO.StreamReader(oResponseStream, oEncode)
            sJson = oStreamReader.ReadToEnd()
            oStreamReader.Close()
            oWebResponse.Close()

        Catch ex As System.Exception
            sJson = ""
            ' Unlike GetRedditAPIResult, this version ends the program after showing the failure.
            MessageBox.Show("Unable to get results" & vbCrLf & sURL & vbCrLf & ex.Message)
            End
        End Try


    End Sub

    ''' <summary>
    ''' A plain GET carrying only the UserAgent, with the body read as UTF-8 into sJson. No OAuth
    ''' token is sent, so it reaches the public listing endpoints.
    ''' </summary>
    Private Sub GetRedditAPIResult(ByRef sURL As String, ByRef sJson As String)

        Dim oNewWebRequest As System.Net.HttpWebRequest = DirectCast(System.Net.HttpWebRequest.Create(sURL), System.Net.HttpWebRequest)
        oNewWebRequest.UserAgent = sgUserAgent
        oNewWebRequest.Method = "GET"
        oNewWebRequest.ContentType = "application/x-www-form-urlencoded"

        ' Get the response to the request and read it as a string
        Try
            Dim oWebResponse As System.Net.WebResponse = oNewWebRequest.GetResponse()
            Dim oResponseStream As Stream = oWebResponse.GetResponseStream()
            Dim oEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
            Dim oStreamReader As New System.IO.StreamReader(oResponseStream, oEncode)
            sJson = oStreamReader.ReadToEnd()
            oStreamReader.Close()
            oWebResponse.Close()

        Catch ex As System.Exception
            ' On any request failure sJson becomes empty, which ends the paging loop in
            ' GetSubRedditListingForURL after this message.
            sJson = ""
            MessageBox.Show("Unable to get results" & vbCrLf & sURL & vbCrLf & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Runs a 60-request window that lasts one minute. The first call starts it. Once the remaining
    ''' count drops below 1, it sleeps until the window ends plus a second, then starts a fresh
    ''' window; for example, 20.4 seconds left gives ts.Seconds = 20 and a 21000 ms pause.
    ''' </summary>
    Private Sub PauseRedditDataGatheringIfNecessary()

        If igRedditRequestsLeftThisMinute = -99 Then
            dgRedditRequestMinuteEnd = Now.AddSeconds(60)
            igRedditRequestsLeftThisMinute = 60
        ElseIf igRedditRequestsLeftThisMinute < 1 Then
            Dim ts As TimeSpan
            ts = dgRedditRequestMinuteEnd.Subtract(Now)
            Dim iPause As Integer = ts.Seconds + 1

            ResponsiveSleep(iPause * 1000)

            dgRedditRequestMinuteEnd = Now.AddSeconds(60)
            igRedditRequestsLeftThisMinute = 60
        End If

    End Sub

    ''' <summary>
    ''' The OAuthToken lasts only at most an hour, when it expires, we can either reauthorise it with a refreshtoken, or we can just get a new one directly. 
    ''' So basically we check the validity before we submit the call and if it is not valid then we reauthorise.
    ''' Only with a GET request.
    ''' </summary>
    Private Function b_ReAuthoriseRedditIfNecessary() As Boolean
        'If the access has expired, then reauthorise via refresh token
        If Now < dgRedditAccessExpiresDateTime Then
            ' Returns without a network call while the stored expiry is still in the future.
            Return True
        Else
            Return b_RedditReAuthorise()
        End If
    End Function

    ''' <summary>
    ''' Renews the tokens with the refresh_token grant, using the same Basic client credential as
    ''' the first exchange. On success it replaces the token, refresh token and expiry; on any error
    ''' it shows a message, returns False and leaves them unchanged.
    ''' </summary>
    Private Function b_RedditReAuthorise() As Boolean
        Dim sData As String = "grant_type=refresh_token" & "&refresh_token=" & sgRedditRefreshToken

        Dim arrData As Byte() = System.Text.Encoding.UTF8.GetBytes(sData)
        Dim arrKeys As Byte() = System.Text.Encoding.UTF8.GetBytes(sgMozdehRedditClientID & ":") ' Note the trailing colon ':'
        Dim sEncodedClientID As String = System.Convert.ToBase64String(arrKeys)
        Dim oNewWebRequest As System.Net.HttpWebRequest = DirectCast(System.Net.HttpWebRequest.Create("https://www.reddit.com/api/v1/access_token"), System.Net.HttpWebRequest)
        oNewWebRequest.Headers.Add("Authorization", "Basic " & sEncodedClientID)
        oNewWebRequest.UserAgent = sgUserAgent
        oNewWebRequest.Method = "POST"
        oNewWebRequest.ContentLength = arrData.Length
        oNewWebRequest.ContentType = "application/x-www-form-urlencoded"
        ' Here the request stream is opened inside the Try, so send failures are caught too and
        ' give False instead of escaping to the caller.
        Try
            ' Send the data string to the resource by writing it to the Stream 
            Dim oDataStream As Stream = oNewWebRequest.GetRequestStream()
            oDataStream.Write(arrData, 0, arrData.Length)
            oDataStream.Close()

            ' Get the response to the request and read it as a string
            Dim oWebResponse As System.Net.WebResponse = oNewWebRequest.GetResponse()
            Dim oResponseStream As Stream = oWebResponse.GetResponseStream()
            Dim oEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
            Dim oStreamReader As New System.IO.StreamReader(oResponseStream, oEncode)
            Dim sResponseString As String = ""
            sResponseString = oStreamReader.ReadToEnd()
            oStreamReader.Close()
            oWebResponse.Close()

            ' The stored refresh token is overwritten with whatever this response supplies for
            ' refresh_token.
            sgRedditOAuthToken = s_GetJsonValue(sResponseString, "access_token", 1, sResponseString.Length)
            sgRedditRefreshToken = s_GetJsonValue(sResponseString, "refresh_token", 1, sResponseString.Length)
            Dim sExpiry As String = s_GetJsonValue(sResponseString, "expires_in", 1, sResponseString.Length)

            Dim iExpiry As Integer = Val(sExpiry)

            ' Same expiry rule as the first exchange: expires_in minus one second, or one second
            ' in the past when the value is missing.
            dgRedditAccessExpiresDateTime = Now.AddSeconds(iExpiry - 1)
        Catch ex As System.Exception
            MessageBox.Show("Unable to reauthorise Reddit. Please try again and tell Alex if this keeps occurring, with a screenshot of this error message" & vbCrLf & sData & vbCrLf & ex.Message)
            Return False
        End Try
        Return True

    End Function

End Module
