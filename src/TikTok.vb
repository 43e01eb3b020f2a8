Imports System.IO

''' <summary>
''' Collects TikTok videos and comments through the TikTok Research API (client-credentials token,
''' video query, video comment list) into the tab-separated files that the TikTok imports read:
''' TikTokVideos.text (one video a line) and "... comments.txt" (one comment a line).
''' </summary>
Module TikTok
    ''' <summary>Start of the current day of requests: the daily quota is waited out from it.</summary>
    Public dgTikTokApiStartDate As Date
    Public sgTikTokClientKey As String = ""
    Public sgTikTokClientSecret As String = ""
    Private sgTikTokAccessToken As String = ""

    Private Const sgTikTokVideoFields As String = "id,video_description,create_time,region_code,view_count,like_count,hashtag_names,comment_count,share_count,username"
    Private Const sgTikTokCommentFields As String = "id,video_id,text,like_count,reply_count,parent_comment_id,create_time"
    ''' <summary>The Research API takes at most 30 days in one video query.</summary>
    Private Const igTikTokMaxDaysPerQuery As Integer = 30

    Private ReadOnly Property sgTikTokApiRoot As String
        Get
            Return twitter.s_WebRoot("https://open.tiktokapis.com/v2/")
        End Get
    End Property

    ''' <summary>Gets a client access token for sgTikTokClientKey and sgTikTokClientSecret; "" and a message when refused.</summary>
    Public Sub TikTokSetAccessToken()
        Dim iStatus As Integer
        Dim sReply As String = s_TikTokApiPost(sgTikTokApiRoot & "oauth/token/", "client_key=" & Uri.EscapeDataString(sgTikTokClientKey) & "&client_secret=" & Uri.EscapeDataString(sgTikTokClientSecret) & "&grant_type=client_credentials", "application/x-www-form-urlencoded", iStatus)
        sgTikTokAccessToken = ""
        Try
            sgTikTokAccessToken = s_JsonText(o_ParseJson(sReply), "access_token")
        Catch ex As Exception
        End Try
        If sgTikTokAccessToken = "" Then MsgBox("TikTok did not accept the client key and secret." & vbCrLf & iStatus & " " & sReply)
    End Sub

    ''' <summary>
    ''' Saves the videos matching each line of sQueryFile (a keyword query) between sFromDate and
    ''' sToDate (YYYYMMDD) to TikTokVideos.text in the data folder, whose name comes back in
    ''' sVideoListFile.
    ''' </summary>
    Public Sub TikTokGetVideosMatchingQueries(ByVal sQueryFile As String, ByVal sFromDate As String, ByVal sToDate As String, ByRef sVideoListFile As String, ByRef frmForm As Form)
        Dim sw As StreamWriter = sw_OpenTikTokVideoList(sVideoListFile, True)
        For Each sQuery As String In File.ReadAllLines(sQueryFile)
            If sQuery.Trim = "" Then Continue For
            SaveTikTokVideosForQuery("{""and"": [{""operation"": ""IN"", ""field_name"": ""keyword"", ""field_values"": [" & s_TikTokJsonString(sQuery.Trim) & "]}]}", sQuery.Trim, sFromDate, sToDate, sw, frmForm)
        Next
        sw.Close()
    End Sub

    ''' <summary>
    ''' Saves the videos of the usernames in sUsernameFile (one a line), iMaxUsersPerQuery to a query,
    ''' between sFromDate and sToDate (YYYYMMDD) to TikTokVideos.text in the data folder, whose name
    ''' comes back in sVideoListFile. bFirst starts a new file and is then cleared, so later calls add
    ''' to it.
    ''' </summary>
    Public Sub TikTokGetCreatorVideosInBatchQueries(ByVal sUsernameFile As String, ByVal sFromDate As String, ByVal sToDate As String, ByRef bFirst As Boolean, ByVal iMaxUsersPerQuery As Integer, ByRef sVideoListFile As String, ByRef frmForm As Form)
        Dim sNames As New List(Of String)
        For Each sLine As String In File.ReadAllLines(sUsernameFile)
            If sLine.Trim.Trim("@"c) <> "" Then sNames.Add(sLine.Trim.Trim("@"c))
        Next
        Dim sw As StreamWriter = sw_OpenTikTokVideoList(sVideoListFile, bFirst)
        bFirst = False
        For iBatch As Integer = 0 To sNames.Count - 1 Step iMaxUsersPerQuery
            Dim sBatch As New List(Of String)
            For i As Integer = iBatch To Math.Min(sNames.Count, iBatch + iMaxUsersPerQuery) - 1
                sBatch.Add(s_TikTokJsonString(sNames(i)))
            Next
            SaveTikTokVideosForQuery("{""and"": [{""operation"": ""IN"", ""field_name"": ""username"", ""field_values"": [" & String.Join(", ", sBatch) & "]}]}", "", sFromDate, sToDate, sw, frmForm)
        Next
        sw.Close()
    End Sub

    Private Function sw_OpenTikTokVideoList(ByRef sVideoListFile As String, ByVal bNew As Boolean) As StreamWriter
        sVideoListFile = sgDataFolder & "\TikTokVideos.text"
        If bNew OrElse Not File.Exists(sVideoListFile) Then
            Dim swNew As New StreamWriter(sVideoListFile, False, System.Text.Encoding.UTF8)
            swNew.WriteLine("Video_ID" & vbTab & "Video_description" & vbTab & "Create_time" & vbTab & "Region_code" & vbTab & "View_count" & vbTab & "Like_count" & vbTab & "Hashtag_names" & vbTab & "Comment_count" & vbTab & "Share_count" & vbTab & "Username" & vbTab & "Query")
            Return swNew
        End If
        Return New StreamWriter(sVideoListFile, True, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Runs one video query over the date range, in windows of at most 30 days, following cursor
    ''' pages, and writes a line per video. sLabel fills the Query column (the username when "").
    ''' </summary>
    Private Sub SaveTikTokVideosForQuery(ByVal sQueryJson As String, ByVal sLabel As String, ByVal sFromDate As String, ByVal sToDate As String, ByRef sw As StreamWriter, ByRef frmForm As Form)
        Dim dFrom, dTo As Date
        If Not Date.TryParseExact(sFromDate.Trim, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dFrom) OrElse Not Date.TryParseExact(sToDate.Trim, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dTo) OrElse dTo < dFrom Then
            MsgBox("TikTok dates must be YYYYMMDD, the first not after the second: " & sFromDate & " to " & sToDate)
            Exit Sub
        End If
        Dim dWindowStart As Date = dFrom
        Do While dWindowStart <= dTo
            Dim dWindowEnd As Date = dWindowStart.AddDays(igTikTokMaxDaysPerQuery - 1)
            If dWindowEnd > dTo Then dWindowEnd = dTo
            Dim sCursor As String = "0"
            Dim sSearchID As String = ""
            Do
                Dim oData As Object = o_TikTokResearchRequest("research/video/query/?fields=" & sgTikTokVideoFields, "{""query"": " & sQueryJson & ", ""start_date"": """ & dWindowStart.ToString("yyyyMMdd") & """, ""end_date"": """ & dWindowEnd.ToString("yyyyMMdd") & """, ""max_count"": 100, ""cursor"": " & sCursor & If(sSearchID <> "", ", ""search_id"": " & s_TikTokJsonString(sSearchID), "") & "}", frmForm)
                If oData Is Nothing Then Exit Do
                For Each oVideo As Object In l_JsonList(oData, "videos")
                    Dim sHashtags As New List(Of String)
                    For Each oTag As Object In l_JsonList(oVideo, "hashtag_names")
                        sHashtags.Add(CStr(oTag))
                    Next
                    sw.WriteLine(s_JsonText(oVideo, "id") & vbTab & s_StripLfCrTab(s_JsonText(oVideo, "video_description")) & vbTab & s_TikTokDate(s_JsonText(oVideo, "create_time")) & vbTab & s_JsonText(oVideo, "region_code") & vbTab & s_JsonText(oVideo, "view_count") & vbTab & s_JsonText(oVideo, "like_count") & vbTab & String.Join(" ", sHashtags) & vbTab & s_JsonText(oVideo, "comment_count") & vbTab & s_JsonText(oVideo, "share_count") & vbTab & s_JsonText(oVideo, "username") & vbTab & If(sLabel <> "", sLabel, s_JsonText(oVideo, "username")))
                Next
                frmForm.Text = "TikTok videos " & dWindowStart.ToString("yyyyMMdd") & " " & If(sLabel <> "", sLabel, "users") & ": " & s_JsonText(oData, "cursor")
                Application.DoEvents()
                sCursor = s_JsonText(oData, "cursor")
                sSearchID = s_JsonText(oData, "search_id")
                If s_JsonText(oData, "has_more") <> "true" Then Exit Do
            Loop
            dWindowStart = dWindowEnd.AddDays(1)
        Loop
    End Sub

    ''' <summary>
    ''' Saves all comments of each video in sVideoIDFile, which is either TikTokVideos.text (with its
    ''' heading, ID in the first column and username in the tenth) or one video ID or "user/video/ID"
    ''' address a line, to "[name] comments.txt" in the data folder.
    ''' </summary>
    Public Sub TikTokGetCommentsForVideos(ByVal sVideoIDFile As String, ByRef frmForm As Form)
        Dim sLines() As String = File.ReadAllLines(sVideoIDFile)
        Dim sOutFile As String = sgDataFolder & "\" & s_GetFileNameOfFile(s_ChopFileNameExtension(sVideoIDFile)) & " comments.txt"
        Dim sw As New StreamWriter(sOutFile, False, System.Text.Encoding.UTF8)
        sw.WriteLine("TikToker" & vbTab & "Comment_ID" & vbTab & "Create_time" & vbTab & "Text" & vbTab & "Like_count" & vbTab & "Reply_count" & vbTab & "Video_ID")
        For iLine As Integer = 0 To sLines.Length - 1
            Dim sVideoID As String = sLines(iLine).Trim
            Dim sTikToker As String = ""
            If iLine = 0 AndAlso sVideoID.StartsWith("Video_ID" & vbTab) Then Continue For
            If sVideoID.IndexOf(vbTab) >= 0 Then
                Dim sFields() As String = sVideoID.Split(vbTab)
                sVideoID = sFields(0)
                If UBound(sFields) >= 9 Then sTikToker = sFields(9)
            ElseIf sVideoID.IndexOf("/video/") >= 0 Then
                sTikToker = sVideoID.Substring(0, sVideoID.IndexOf("/video/")).Trim("/"c, "@"c)
                sVideoID = sVideoID.Substring(sVideoID.IndexOf("/video/") + 7).Split("?"c, "/"c)(0)
            End If
            If sVideoID = "" OrElse Not IsNumeric(sVideoID) Then Continue For
            frmForm.Text = "TikTok comments " & (iLine + 1) & "/" & sLines.Length & " " & sVideoID
            Application.DoEvents()

            Dim sCursor As String = "0"
            Do
                Dim oData As Object = o_TikTokResearchRequest("research/video/comment/list/?fields=" & sgTikTokCommentFields, "{""video_id"": " & sVideoID & ", ""max_count"": 100, ""cursor"": " & sCursor & "}", frmForm)
                If oData Is Nothing Then Exit Do
                For Each oComment As Object In l_JsonList(oData, "comments")
                    Dim sText As String = s_StripLfCrTab(s_JsonText(oComment, "text"))
                    sw.WriteLine(sTikToker & vbTab & s_JsonText(oComment, "id") & vbTab & s_TikTokDate(s_JsonText(oComment, "create_time")) & vbTab & sText & vbTab & s_JsonText(oComment, "like_count") & vbTab & s_JsonText(oComment, "reply_count") & vbTab & sVideoID)
                Next
                sCursor = s_JsonText(oData, "cursor")
                If s_JsonText(oData, "has_more") <> "true" Then Exit Do
            Loop
        Next
        sw.Close()
    End Sub

    ''' <summary>
    ''' Posts one Research API request and returns its "data" object, or Nothing after an error
    ''' (shown in a message). When the daily quota is used up the request waits until a day after
    ''' dgTikTokApiStartDate and is sent again.
    ''' </summary>
    Private Function o_TikTokResearchRequest(ByVal sPathAndQuery As String, ByVal sJsonBody As String, ByRef frmForm As Form) As Object
        Dim iStatus As Integer
        Dim sReply As String
        Do
            sReply = s_TikTokApiPost(sgTikTokApiRoot & sPathAndQuery, sJsonBody, "application/json", iStatus)
            If iStatus <> 429 Then Exit Do
            frmForm.Text = "TikTok daily limit reached: waiting until " & Format(dgTikTokApiStartDate.AddDays(1), "General Date")
            ResponsiveSleepUntilTimeAfterStart(dgTikTokApiStartDate, 24 * 60 * 60 * 1000 + 1000, frmForm)
            dgTikTokApiStartDate = Now
        Loop
        Dim oReply As Object
        Try
            oReply = o_ParseJson(sReply)
        Catch ex As Exception
            MsgBox("TikTok request failed: " & iStatus & vbCrLf & sReply)
            Return Nothing
        End Try
        If iStatus <> 200 OrElse s_JsonText(oReply, "error.code") <> "ok" Then
            MsgBox("TikTok request failed: " & iStatus & " " & s_JsonText(oReply, "error.code") & vbCrLf & s_JsonText(oReply, "error.message"))
            Return Nothing
        End If
        Return o_JsonMember(oReply, "data")
    End Function

    Private Function s_TikTokApiPost(ByVal sURL As String, ByVal sBody As String, ByVal sContentType As String, ByRef iStatus As Integer) As String
        Dim hrqRequest As Net.HttpWebRequest = CType(Net.WebRequest.Create(sURL), Net.HttpWebRequest)
        Dim hrsResponse As Net.HttpWebResponse
        Dim byBody() As Byte = System.Text.Encoding.UTF8.GetBytes(sBody)
        hrqRequest.Method = "POST"
        hrqRequest.ContentType = sContentType
        If sgTikTokAccessToken <> "" AndAlso sContentType = "application/json" Then hrqRequest.Headers.Add("Authorization", "Bearer " & sgTikTokAccessToken)
        Try
            hrqRequest.ContentLength = byBody.Length
            Using st As Stream = hrqRequest.GetRequestStream()
                st.Write(byBody, 0, byBody.Length)
            End Using
            hrsResponse = CType(hrqRequest.GetResponse(), Net.HttpWebResponse)
        Catch ex As Net.WebException
            hrsResponse = CType(ex.Response, Net.HttpWebResponse)
            If hrsResponse Is Nothing Then
                iStatus = 0
                Return ex.Message
            End If
        End Try
        iStatus = CInt(hrsResponse.StatusCode)
        Using sr As New StreamReader(hrsResponse.GetResponseStream(), System.Text.Encoding.UTF8)
            s_TikTokApiPost = sr.ReadToEnd()
        End Using
        hrsResponse.Close()
    End Function

    Private Function s_TikTokJsonString(ByVal sText As String) As String
        Return """" & sText.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    ''' <summary>A create_time (Unix seconds) as a date in the converters' format.</summary>
    Private Function s_TikTokDate(ByVal sUnixTime As String) As String
        Dim dDate As Date = d_GetTikTokDate(sUnixTime)
        Return s_ConvertDateToTwitterDate(dDate)
    End Function

    ''' <summary>
    ''' Reads a TikTok date: Unix seconds such as "1673776800" (UTC), or an age such as "5m", "3h",
    ''' "1d", "2w" (optionally followed by "ago") counted back from now. Throws on anything else.
    ''' </summary>
    Public Function d_GetTikTokDate(ByVal sDate As String) As Date
        sDate = sDate.Trim.ToLower.Replace("ago", "").Trim
        If sDate <> "" AndAlso sDate.All(AddressOf Char.IsDigit) Then Return New Date(1970, 1, 1, 0, 0, 0).AddSeconds(CDbl(sDate))
        Dim iNumber As Integer
        If sDate.Length < 2 OrElse Not Integer.TryParse(sDate.Substring(0, sDate.Length - 1), iNumber) Then Throw New FormatException("Not a TikTok date: " & sDate)
        Select Case sDate.Substring(sDate.Length - 1)
            Case "s" : Return Now.AddSeconds(-iNumber)
            Case "m" : Return Now.AddMinutes(-iNumber)
            Case "h" : Return Now.AddHours(-iNumber)
            Case "d" : Return Now.AddDays(-iNumber)
            Case "w" : Return Now.AddDays(-7 * iNumber)
        End Select
        Throw New FormatException("Not a TikTok date: " & sDate)
    End Function

    ''' <summary>
    ''' Adds a Video_description column to each comment file that lacks one, taking the description
    ''' of the comment's video (Video_ID, the seventh column) from sVideoFile (TikTokVideos.text: ID
    ''' first, description second).
    ''' </summary>
    Public Sub AugmentTikTokCommentFilesWithVideoDescriptions(ByRef sCommentFiles() As String, ByRef sVideoFile As String)
        Dim dDescriptions As New Dictionary(Of String, String)
        For Each sLine As String In File.ReadAllLines(sVideoFile)
            Dim sFields() As String = sLine.Split(vbTab)
            If UBound(sFields) >= 1 Then dDescriptions(sFields(0)) = sFields(1)
        Next
        For Each sFile As String In sCommentFiles
            Dim sLines() As String = File.ReadAllLines(sFile)
            If sLines.Length = 0 OrElse sLines(0).IndexOf("Video_description") >= 0 Then Continue For
            Dim sw As New StreamWriter(sFile, False, System.Text.Encoding.UTF8)
            sw.WriteLine(sLines(0) & vbTab & "Video_description")
            For iLine As Integer = 1 To sLines.Length - 1
                Dim sFields() As String = sLines(iLine).Split(vbTab)
                Dim sDescription As String = ""
                If UBound(sFields) >= 6 Then dDescriptions.TryGetValue(sFields(6), sDescription)
                sw.WriteLine(sLines(iLine) & vbTab & sDescription)
            Next
            sw.Close()
        Next
    End Sub

    ''' <summary>
    ''' Converts the TikTok comment files matching sFilePattern in sSourceFolder into the project
    ''' sTargetFolder (label: TikToker, author: comment ID, extra information: video ID and
    ''' description), first adding video descriptions from TikTokVideos.text when it is there.
    ''' iPickOneTextAtRandomPerPeriod is passed to the converter; the record-type codes name the kinds
    ''' of rows in TikTok exports, of which the Research API collector writes comments only.
    ''' </summary>
    Public Sub ConvertTikTokToMozdehFormatUTF8(ByVal sSourceFolder As String, ByVal sFilePattern As String, ByVal iPickOneTextAtRandomPerPeriod As Integer, ByVal iCodeForWho As Integer, ByVal iCodeForVideos As Integer, ByVal iCodeForGlobalFormat As Integer, ByVal iCodeForVideoInfo As Integer, ByVal iCodeForComments As Integer, ByVal iCodeForPageDetails As Integer, ByVal iCodeForNewSubtitles As Integer, ByVal sTargetFolder As String, ByRef frmForm As Form)
        Dim sFiles() As String = Directory.GetFiles(sSourceFolder, sFilePattern)
        If sFiles.Length = 0 Then Exit Sub
        Dim sVideoFile As String = sSourceFolder & "\TikTokVideos.text"
        If File.Exists(sVideoFile) Then AugmentTikTokCommentFilesWithVideoDescriptions(sFiles, sVideoFile)
        Dim iDescriptionCol As Integer = -1
        If File.ReadAllLines(sFiles(0))(0).IndexOf("Video_description") > 0 Then iDescriptionCol = 7
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sSourceFolder, sFilePattern, "", "", "", -1, 0, 1, 3, 2, 4, 6, iDescriptionCol, -1, sTargetFolder, False, False, False, False, iPickOneTextAtRandomPerPeriod, False, False, False, False, False, 0, 0, Date.MinValue, Date.MinValue, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(False, False), -1, -1, frmForm)
    End Sub

    ''' <summary>Adds to the project's about file what was collected from TikTok, with the queries.</summary>
    Public Sub SaveTiktokAboutFile(ByVal sQueries As String, ByVal dCollected As Date, ByVal sAboutFile As String)
        Dim sw As New StreamWriter(sAboutFile, True)
        sw.WriteLine("Data from TikTok comments")
        sw.WriteLine("Collected from the TikTok Research API starting " & Format(dCollected, "General Date"))
        sw.WriteLine("Queries:")
        sw.WriteLine(sQueries)
        sw.Close()
    End Sub

    ''' <summary>Sends one video query (a whole request body in JSON) and reports how many videos came back.</summary>
    Public Sub TikTokTESTGetVideoList(ByVal sQueryJson As String)
        Dim iStatus As Integer
        Dim sReply As String = s_TikTokApiPost(sgTikTokApiRoot & "research/video/query/?fields=" & sgTikTokVideoFields, sQueryJson, "application/json", iStatus)
        Try
            Dim oReply As Object = o_ParseJson(sReply)
            MsgBox("TikTok test query: " & iStatus & " " & s_JsonText(oReply, "error.code") & ", " & l_JsonList(oReply, "data.videos").Count & " videos" & vbCrLf & s_JsonText(oReply, "error.message"))
        Catch ex As Exception
            MsgBox("TikTok test query failed: " & iStatus & vbCrLf & sReply)
        End Try
    End Sub
End Module
