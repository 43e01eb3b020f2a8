' Finds short links in text, resolves each to its target, and also holds several menu handlers for
' project summaries and tweet-file tasks. GetUniqueShortURLsFromText collects distinct candidates
' from a line. s_ConvertShortURL resolves one link: it returns a cached answer from a static trie,
' or dispatches by service number to one of four resolvers. The three web-service resolvers share
' httpClass state and clear sgHTML before each download, then pass the reply body to a matching
' extractor. The menu handlers work on module-level globals such as igFeedCount and the ordered
' time-series lists, which must already be loaded.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms
Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills sShortURL from index 1 upward and returns how many distinct links were kept in
    ''' iShortURLCount, so the caller must size sShortURL for every possible match. Each entry in
    ''' sShortURLFormatList is a literal prefix, and every occurrence of each prefix in sLine is
    ''' scanned.
    ''' </summary>
    Private Sub GetUniqueShortURLsFromText(ByRef sLine As String, ByRef sShortURLFormatList() As String, ByRef sShortURL() As String, ByRef iShortURLCount As Integer)

        Dim iPos As Integer
        Dim iPos2 As Integer
        Dim iPosEnd As Integer
        Dim iPosTest As Integer
        Dim q As Integer
        Dim i As Integer


        ' The count starts at zero on each call, so entries left from an earlier call are
        ' overwritten rather than added to.
        iShortURLCount = 0

        For q = 0 To UBound(sShortURLFormatList)

            iPos = sLine.IndexOf(sShortURLFormatList(q))


            Do While iPos >= 0
                iPos2 = iPos + sShortURLFormatList(q).Length - 1

                'first look for return characters

                iPosEnd = sLine.IndexOf(" ", iPos2)

                iPosTest = sLine.IndexOf(vbTab, iPos2)
                ' The nearest delimiter wins: each test replaces iPosEnd only when its hit comes
                ' earlier, or when no space was found (iPosEnd below zero).
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf(",", iPos2)
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf(":", iPos2)
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf(";", iPos2)
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf(".", iPos2)
                ' A dot after the prefix also ends the link, so any part of a path after a dot is
                ' dropped.
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf("?", iPos2)
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf("""", iPos2)
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf("'", iPos2)
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                iPosTest = sLine.IndexOf(")", iPos2)
                If iPosTest > 0 And (iPosTest < iPosEnd Or iPosEnd < 0) Then iPosEnd = iPosTest

                ' The count is raised before the value is stored, which is why results start at
                ' index 1 rather than 0.
                iShortURLCount = iShortURLCount + 1
                If iPosEnd > 0 Then
                    sShortURL(iShortURLCount) = sLine.Substring(iPos, iPosEnd - iPos)
                Else
                    sShortURL(iShortURLCount) = sLine.Substring(iPos)
                End If
                If sShortURL(iShortURLCount).Length > 0 Then
                    ' In Visual Basic this literal is six plain characters with no escape, so when
                    ' it appears after position 0 the last six characters are cut off.
                    If sShortURL(iShortURLCount).IndexOf("\ufffd") > 0 Then
                        sShortURL(iShortURLCount) = sShortURL(iShortURLCount).Substring(0, sShortURL(iShortURLCount).Length - 6)
                    End If
                End If

                If sShortURL(iShortURLCount).Length > 20 Then
                    If sShortURL(iShortURLCount).IndexOf("http://t.co") >= 0 Then  'e.g. When Twitter uses ellipses, http://t.co sometimes remains whole giving a false t.co with rubbish after
                        ' Long t.co matches ending in punctuation or other non-alphanumeric
                        ' characters lose one trailing character, removing a character left behind
                        ' by truncated text.
                        Select Case sShortURL(iShortURLCount).Substring(sShortURL(iShortURLCount).Length - 1, 1)
                            Case "a" To "z", "A" To "Z", "0" To "9"
                            Case Else
                                sShortURL(iShortURLCount) = sShortURL(iShortURLCount).Substring(0, sShortURL(iShortURLCount).Length - 1)
                        End Select
                    End If
                End If

                ' The next search position is taken before the duplicate test, so the loop still
                ' moves forward even if this slot is reused.
                iPos = sLine.IndexOf(sShortURLFormatList(q), iPos + 1)

                'Check for duplicates
                For i = 0 To iShortURLCount - 1
                    ' A duplicate gives its slot back by lowering the count, so the next match
                    ' overwrites it. Comparison is case-sensitive and checks every earlier index,
                    ' including 0.
                    If sShortURL(i) = sShortURL(iShortURLCount) Then
                        iShortURLCount = iShortURLCount - 1
                        Exit For
                    End If
                Next i
            Loop
        Next q

    End Sub
    ''' <summary>
    ''' Resolves one short link with a cache that lasts for the whole session. The Static arrays
    ''' keep every key and its resolved value between calls, so each distinct link triggers at most
    ''' one web lookup per resolved value. iService picks the resolver (0 to 3). Any other value
    ''' stores and returns an empty string.
    ''' </summary>
    Private Function s_ConvertShortURL(ByRef sShortURL As String, ByVal iMillisecondsDelay As Integer, ByVal iService As Integer) As String
        Static iTrieCapacity As Integer = 100000
        Static iTrieNexts(iTrieCapacity) As Integer
        Static iTrieSiblings(iTrieCapacity) As Integer
        Static iTrieLastNode As Integer
        Static sTrieKeysReversed(iTrieCapacity) As String 'The Trie stores the keys in reverse as Forward order is not supported
        Static sTrieCalcValues(iTrieCapacity) As String

        Dim iTriePosition As Integer
        Dim sTemp As String
        ' Before each lookup, all four parallel arrays double together once the last node reaches
        ' capacity, for example from 100000 to 200000 slots, so trie indices stay valid in every
        ' array.
        If iTrieLastNode = iTrieCapacity Then
            iTrieCapacity = iTrieCapacity * 2
            ReDim Preserve sTrieKeysReversed(iTrieCapacity)
            ReDim Preserve sTrieCalcValues(iTrieCapacity)
            ReDim Preserve iTrieNexts(iTrieCapacity)
            ReDim Preserve iTrieSiblings(iTrieCapacity)

        End If
        iTriePosition = i_GetTriePositionForString(sShortURL, sTrieKeysReversed, iTrieNexts, iTrieSiblings, iTrieLastNode, False)
        ' A stored non-empty value, or a position below iTrieLastNode, is returned directly
        ' without any network call or delay.
        If sTrieCalcValues(iTriePosition) <> "" Or iTriePosition < iTrieLastNode Then
            Return sTrieCalcValues(iTriePosition)
        Else
            ' The optional pause spaces out requests to the remote service. DoEvents keeps the
            ' form responsive after the sleep.
            If iMillisecondsDelay > 0 Then
                Threading.Thread.Sleep(iMillisecondsDelay)
                Application.DoEvents()
            End If
            sTemp = ""
            Select Case iService

                Case 0
                    sTemp = s_GetRedirectedURL(sShortURL, Me)
                Case 1
                    sTemp = s_GetExpandedURL(sShortURL, Me)
                Case 2
                    sTemp = s_GetLongURL(sShortURL, Me)
                Case 3
                    sTemp = s_GetUnshortURL(sShortURL, Me)
            End Select
            ' The result is cached even when empty, in the slot returned by the trie lookup.
            sTrieCalcValues(iTriePosition) = sTemp
            Return sTemp
        End If

    End Function
    ''' <summary>
    ''' Sends one header request for the web root form of the URL and reports whether a redirect
    ''' target came back. Only one hop is followed: after the first change, the Until test ends the
    ''' loop and the new URL is returned. With no redirect, the original URL is returned and the
    ''' form title says so.
    ''' </summary>
    Public Function s_GetRedirectedURL(ByVal sURL As String, ByRef frmForm As System.Windows.Forms.Form) As String

        Dim iRedirectCount As Integer

        Do
            httpClass.GetURLHTTPWebHeaderToCheckForRedirect(twitter.s_WebRoot(sURL)) ' is also in UNSHORTNER routine

            If httpClass.sgChangedURL <> "" Then 'redirect
                sURL = httpClass.sgChangedURL

                iRedirectCount = iRedirectCount + 1
                Application.DoEvents()
            Else
                If iRedirectCount = 0 Then
                    frmForm.Text = "No chg to: " & sURL
                    Application.DoEvents()
                End If
                Return sURL
            End If
        Loop Until iRedirectCount > 0

        Return sURL
    End Function
    ''' <summary>
    ''' Expands a link through an external JSON service, retrying without limit while the reply is
    ''' the 503 over-quota page. Each retry waits 60 seconds and shows the attempt number and start
    ''' time in the title bar. The result is parsed by s_ExtractRedirectFromExpandedURLJson and
    ''' shown in the form title.
    ''' </summary>
    Public Function s_GetExpandedURL(ByVal sURL As String, ByRef frmForm As System.Windows.Forms.Form, Optional ByVal iTimeoutSecs As Integer = 30) As String

        Dim bGotURL As Boolean = False
        Dim iPauseLength As Integer = 60 'seconds to pause at google when 503 quota hit
        Dim i_503Call As Integer
        Dim dStartTime As Date = Now()

        ' Clearing sgHTML and turning off the header check makes WebDownload fetch the full body,
        ' not reuse the previous page.
        httpClass.bgCheckHeaderBeforeDownloading = False
        httpClass.sgHTML = "" 'make sure doesn't think already done and just reads the web page


        sURL = "http://expandurl.appspot.com/expand?url=" & zPARSEURL.s_URLEncode(sURL)

        Do
            WebDownload.Download(sURL, False)
            If httpClass.sgHTML.IndexOf("<title>503 Over Quota</title>") < 0 Then bGotURL = True
            i_503Call += 1
            If Not bGotURL Then
                frmForm.Text = "Pause " & i_503Call & " due to 503 over quota from " & Format(dStartTime, "General Date")
                Application.DoEvents()
                Threading.Thread.Sleep(iPauseLength * 1000)
            End If
        Loop Until bGotURL = True

        ' If the body is empty, the response header is shown and no expanded URL is assigned to
        ' the return value.
        If httpClass.sgHTML <> "" Then
            s_GetExpandedURL = s_ExtractRedirectFromExpandedURLJson(httpClass.sgHTML)

        Else
            MsgBox(httpClass.sgResponseHeader)
        End If

        frmForm.Text = s_GetExpandedURL
        Application.DoEvents()

    End Function
    ''' <summary>
    ''' Single attempt against an XML expansion service with no quota retry. The long URL is read
    ''' from its CDATA element.
    ''' </summary>
    Public Function s_GetLongURL(ByVal sURL As String, ByRef frmForm As System.Windows.Forms.Form, Optional ByVal iTimeoutSecs As Integer = 30) As String

        httpClass.bgCheckHeaderBeforeDownloading = False
        httpClass.sgHTML = "" 'make sure doesn't think already done and just reads the web page


        sURL = "http://api.longurl.org/v2/expand?url=" & zPARSEURL.s_URLEncode(sURL)
        WebDownload.Download(sURL, False)
        If httpClass.sgHTML <> "" Then
            s_GetLongURL = s_ExtractRedirectFromLongURLXML(httpClass.sgHTML)
        Else
            MsgBox(httpClass.sgResponseHeader, , "s_GetLongURL empty response")
        End If


        frmForm.Text = s_GetLongURL
        Application.DoEvents()

    End Function
    ''' <summary>
    ''' Single attempt against a JSON service. Here the short link is appended without URL encoding,
    ''' unlike the other two service calls.
    ''' </summary>
    Public Function s_GetUnshortURL(ByVal sURL As String, ByRef frmForm As System.Windows.Forms.Form, Optional ByVal iTimeoutSecs As Integer = 30) As String

        httpClass.bgCheckHeaderBeforeDownloading = False
        httpClass.sgHTML = "" 'make sure doesn't think already done and just reads the web page


        sURL = "http://api.unshort.tk/index.php?u=" & sURL
        WebDownload.Download(sURL, False)
        If httpClass.sgHTML <> "" Then
            s_GetUnshortURL = s_ExtractRedirectFromUnshortURLJson(httpClass.sgHTML)
        Else
            MsgBox(httpClass.sgResponseHeader, , "s_GetLongURL empty response")
        End If


        frmForm.Text = s_GetUnshortURL
        Application.DoEvents()

    End Function
    Private Function s_ExtractRedirectFromUnshortURLJson(ByRef sXML As String) As String
        Dim iPos1 As Integer
        Dim iPos2 As Integer

        iPos1 = sXML.IndexOf("""" & ":" & """")
        If iPos1 < 0 Then Return ""
        iPos1 = iPos1 + 3
        iPos2 = sXML.IndexOf("""}", iPos1)
        If iPos2 < 0 Then Return ""

        Return sXML.Substring(iPos1, iPos2 - iPos1).Replace("\/", "/")

    End Function
    Private Function s_ExtractRedirectFromLongURLXML(ByRef sXML As String) As String
        Dim iPos1 As Integer
        Dim iPos2 As Integer

        ' The offset 19 is the length of the opening marker: ten characters for the tag plus nine
        ' for the CDATA opener.
        iPos1 = sXML.IndexOf("<long-url><![CDATA[")
        If iPos1 < 0 Then Return ""
        iPos1 = iPos1 + 19
        iPos2 = sXML.IndexOf("]]></long-url>", iPos1)
        If iPos2 < 0 Then Return ""

        Return sXML.Substring(iPos1, iPos2 - iPos1)

    End Function
    ''' <summary>
    ''' Reads the end_url value from the reply. When that value does not start with "http" and the
    ''' reply reports InvalidURL, it prefixes the scheme and host of the second-to-last entry in the
    ''' "urls" array.
    ''' </summary>
    Private Function s_ExtractRedirectFromExpandedURLJson(ByRef sJSON As String) As String
        Dim iPos1 As Integer
        Dim iPos2 As Integer
        Dim sRedirect As String
        Dim sURLList As String
        Dim sDomain As String

        iPos1 = sJSON.IndexOf("""end_url""" & ":")
        If iPos1 < 0 Then Return ""
        ' Ten skips the quoted key and its colon. The next quote found is the one that opens the
        ' value.
        iPos1 = iPos1 + 10
        iPos1 = sJSON.IndexOf("""", iPos1)
        If iPos1 < 0 Then Return ""
        iPos1 = iPos1 + 1
        iPos2 = sJSON.IndexOf("""", iPos1)
        If iPos2 < 0 Then Return ""
        sRedirect = sJSON.Substring(iPos1, iPos2 - iPos1).Replace("\/", "/")

        If sRedirect.IndexOf("http") <> 0 Then 'then didn't get the end url from json .. have kludge to help

            If sJSON.IndexOf("""InvalidURL""") >= 0 Then
                'assume statuses cay why we have an invalid URL
                iPos1 = sJSON.IndexOf("urls"": [")
                ' e.g., {"code": "302 ", "ShortURL": "http://t.co/ccg3womd", "ExpandedURL": "http://t.co/", "CodeDesc": "Found.  The requested resource resides temporarily under a different URI.", "start_url": "http://t.co/ccg3womd", "Domain": "t.co", "contentPath": "ccg3womd", "messages": [{"code": "InvalidURL", "type": "ERROR", "text": "InvalidURL: Path (ccg3womd) contains less than 5 characters", "unsafe": false, "others": []}], "urls": ["http://t.co/ccg3womd", "http://tr.im/106r61", "http://lnk.co/VTur2", "http://bit.ly/lPnaVCe", "http://bit.ly/i4fgQi", "http://goo.gl/4OLKV", "http://ow.ly/ak8", "http://post.ly/OnMs", "https://su.pr/1lxPTb", "http://dld.bz/fKTw7"], "status": "200", "end_url": "http://t.co/"
                '                               http://dld.bz/fKTw7"], "status": "200", "end_url": "http://t.co/"
                If iPos1 > 0 Then
                    ' Eight is the length of the "urls" key marker, so iPos1 lands on the first
                    ' URL's opening quote. The substring then drops the last character before the
                    ' closing quote.
                    iPos1 = iPos1 + 8
                    iPos2 = sJSON.IndexOf("""], ", iPos1)
                    If iPos2 > 0 Then
                        sURLList = sJSON.Substring(iPos1, iPos2 - iPos1 - 1)
                        ' now have ... "http://dld.bz/fKTw7"
                        iPos2 = sURLList.LastIndexOf(""", """)

                        ' now have ... [", http://dld.bz/fKTw7
                        If iPos2 > 0 Then
                            sURLList = sURLList.Substring(0, iPos2)
                            iPos1 = sURLList.LastIndexOf(""", """)
                            ' now have ...  http://dld.bz/fKTw7
                            If iPos1 > 0 Then
                                ' The offset four skips the quote-comma-space-quote separator.
                                sDomain = sURLList.Substring(iPos1 + 4).Replace("\/", "/")
                                If sDomain.Length > 10 Then
                                    iPos1 = sDomain.IndexOf("/", 9)
                                    If iPos1 > 0 Then
                                        sRedirect = sDomain.Substring(0, iPos1) & sRedirect
                                    End If
                                End If
                            End If


                        End If
                    End If
                End If
            End If
        End If
        Return sRedirect

    End Function

    ''' <summary>
    ''' Loads gender codes for all feed authors, then counts each of the four known codes over feeds
    ''' 1 to igFeedCount. Codes outside these four are counted in no group but are still included in
    ''' the total used for percentages.
    ''' </summary>
    Private Sub mnuSummariseTweeterGenderInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSummariseTweeterGenderInformation.Click

        Dim bJustLooking As Boolean = False
        Dim iMale As Integer
        Dim iFemale As Integer
        Dim iNonBinary As Integer
        Dim iNone As Integer
        Dim i As Integer
        Dim sResultsText As String = ""
        Dim sSortOrder As String = ""

        modRSSData.LoadGenderInformation(bJustLooking, sResultsText, sSortOrder, False)

        If Not bgFeedGenderLoaded Then
            MsgBox("No gender information available.")
        Else

            For i = 1 To igFeedCount
                Select Case igFeedGender(i)
                    Case MALE
                        iMale += 1
                    Case FEMALE
                        iFemale += 1
                    Case NONBINARY
                        iNonBinary += 1
                    Case NOGENDER
                        iNone += 1
                End Select
            Next i

            ' Each percentage is that group's count over the total author count. For example, 30
            ' of 120 shows as 25.00%.
            MsgBox("Gender information for the authors of the posts" & vbCrLf & vbCrLf &
                   " Male: " & iMale & " (" & Format(iMale / igFeedCount, "0.00%") & ")" & vbCrLf &
                   " Female: " & iFemale & " (" & Format(iFemale / igFeedCount, "0.00%") & ")" & vbCrLf &
                   " Nonbinary: " & iNonBinary & " (" & Format(iNonBinary / igFeedCount, "0.00%") & ")" & vbCrLf &
                   " Unknown gender: " & iNone & " (" & Format(iNone / igFeedCount, "0.00%") & ")" & vbCrLf &
                   " Total authors:  " & igFeedCount & " (100.0%)" & vbCrLf & vbCrLf &
                   "Gender information is inferred from the first name of the author, when present, using a list of common US male and female first names. Nonbinary, if reported is deduced from including they/them pronouns in Twitter profiles.")
        End If
    End Sub

    ''' <summary>
    ''' Downloads one fixed page through the JSON helper's wait-and-retry fetch, writes it to a
    ''' fixed text file and beeps when done.
    ''' </summary>
    Private Sub mnuTest11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTest11.Click

        Dim sURL As String
        sURL = "http://www.university.example/~staff/mycv.html"


        Dim sPage As String
        Dim oStream As StreamWriter
        sPage = JSON.s_GetPageWaitAndTryAgainIfCantGetSimple(sURL, Nothing)

        oStream = New StreamWriter("F:\deldeldel.txt")

        oStream.WriteLine(sPage)

        oStream.Close()

        Beep()

    End Sub
    Private Sub mnuDetectSentimentInAllTexts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDetectSentimentInAllTexts.Click
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' The real-sentiment flag is saved to the options file before the run starts, so the
        ' stored settings match what the run uses.
        bgUseRealSentimentAnalysis = True
        SaveRSSIndexingOptionsFile()

        Dim bDetectSentimentInTitle As Boolean = True
        Dim bDetectSentimentInDescription As Boolean = True
        Dim bDetectSentimentInURL As Boolean = False

        ' Title and description texts are scored; URLs are not.
        DetectSentimentAndCountCitationsInAllTexts(bDetectSentimentInTitle, bDetectSentimentInDescription, bDetectSentimentInURL, "", Me, Nothing, Nothing)
        ' Recording "Sentiment" as the loaded type makes mnuAboutProject report it.
        sgEmotionTypeLoaded = "Sentiment"
        Me.Cursor = Cursors.Default

        Me.Text = "Finished! " & Me.Text

    End Sub
    ''' <summary>
    ''' Reveals two menus that are otherwise hidden. Nothing here hides them again.
    ''' </summary>
    Private Sub mnuShowAdvancedOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowAdvancedOptions.Click
        mnuIndex123.Visible = True
        mnuAggregate.Visible = True
    End Sub
    Private Sub mnuAboutMozdeh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAboutMozdeh.Click
        Dim sAbout As String = ""
        ' Only the first line of about.txt in the sentiment folder is read. A read failure is
        ' caught and ignored, so the dialog still opens.
        If sgSentiStrengthFolder <> "" Then
            If File.Exists(sgSentiStrengthFolder & "\about.txt") Then
                Try
                    Dim oFile1 As System.IO.StreamReader
                    oFile1 = New System.IO.StreamReader(sgSentiStrengthFolder & "\about.txt")
                    sAbout = oFile1.ReadLine
                    oFile1.Close()
                    sAbout = vbCrLf & "Classifying sentiment in " & sAbout
                Catch ex As Exception

                End Try
            End If
        End If
        Dim sAnonymity As String = ""
        If bgCompulsoryAnonymityVersion Then
            sAnonymity = " [compulsory anonymisation variant]"
        End If
        Dim sMessage As String = Application.ProductName & sAnonymity & " version " & Application.ProductVersion & ". Use at your own risk." & vbCrLf &
      "Written by Mike Dalrito, University of Eltador and University of Torvovik, UK" & vbCrLf & vbCrLf &
      "Data Folder: " & s_Chop(modRSSData.sgRSSDataFolder) & vbCrLf & vbCrLf &
      "Part funded by the European Union projects CREEN and CyberEmotions." & vbCrLf
        MsgBox(sMessage & vbCrLf &
               "Incorporating SentiStrength http://sentistrength.wlv.ac.uk/ for the sentiment analysis scores." & vbCrLf &
               sAbout & vbCrLf & vbCrLf &
               "Mozdeh means good news in Persian and is also a female name. It was chosen for sounding nice and being a rare word in Google when it was first released. There is no connection with Mozhdah Jamalzadah, of course." & vbCrLf & vbCrLf &
               "Technical info:" & vbCrLf &
                   s_ApplicationTechicalInfo())

    End Sub

    ''' <summary>
    ''' Builds a one-box project summary from globals. Data source, subproject and emotion type
    ''' lines appear only when set. A post count of 1234567 is shown as 1,234,567.
    ''' </summary>
    Private Sub mnuAboutProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAboutProject.Click
        Dim sMessage As String
        sMessage = "Project: " & s_Chop(sgActiveProject) & vbCrLf
        sMessage = sMessage & "Number of " & s_DateUnits() & "s with data: " & igOrderedTimeSeriesFileCount & vbCrLf
        sMessage = sMessage & "Number of posts: " & Format(igLastFeedItemIDUsed, "#,###,###") & vbCrLf
        sMessage = sMessage & "Number of different post authors: " & Format(igFeedCount, "#,###,###")
        If sgDataSource <> "" Then
            sMessage = sMessage & vbCrLf & "Data from: " & sgDataSource
        End If
        If bgSubProjectSelected Then
            sMessage = sMessage & vbCrLf & "Subproject: " & sgSubProjectName
        End If

        If sgEmotionTypeLoaded <> "" Then
            sMessage = sMessage & vbCrLf & "Emotion/sentiment: " & sgEmotionTypeLoaded
        End If

        MsgBox(sMessage)

    End Sub

    ''' <summary>
    ''' Lists every time-series entry as "index:name" separated by semicolons. Entry 1 is always
    ''' read, so at least one entry is expected.
    ''' </summary>
    Private Sub mnuListTimesDatesUsed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListTimesDatesUsed.Click
        Dim sList As String
        Dim iTimeSeries As Integer
        sList = "1:" & sgOrderedTimeSeriesFileName(1)
        For iTimeSeries = 2 To igOrderedTimeSeriesFileCount
            sList = sList & "; " & iTimeSeries & ":" & sgOrderedTimeSeriesFileName(iTimeSeries)
        Next iTimeSeries
        MsgBox(sList, , "Times/dates in time series. [Enter to close this dialog box]")
    End Sub

    Private Sub mnuListTweetsFromOneTweeter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListTweetsFromOneTweeter.Click

        Dim iCol As Integer
        Dim sUser As String
        Dim s As String

        ofdOpenFile.Title = "Select file of tweets"
        ofdOpenFile.InitialDirectory = sgDataFolder
        If ofdOpenFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            s = "Which column contains the author names (AuthorURL)?" & vbCrLf & s_ListColumnHeaders(ofdOpenFile.FileName, Nothing)
            ' The column number is one-based with a default of 9. Val turns a cancel or
            ' non-numeric text into 0, which stops the task.
            iCol = Val(InputBox(s, , "9"))

            If iCol >= 1 Then
                sUser = InputBox("User name to be selected (do not include the initial @).", , "mikedalrito")
                If sUser <> "" Then
                    sfdSaveFile.FileName = modSiteNameExtractionAndSiteADMs.s_ChopFileNameExtension(ofdOpenFile.FileName) & " " & sUser & ".txt"
                    sfdSaveFile.InitialDirectory = sgDataFolder
                    sfdSaveFile.Title = "Enter a name for " & sUser & "'s tweets file"
                    If sfdSaveFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                        Me.Text = "Working..."
                        Me.Cursor = Cursors.WaitCursor
                        ' The column is converted to zero-based and the user name lowercased to
                        ' match i_SelectUserTweets. iCol is then reused to hold the number of
                        ' tweets copied.
                        iCol = i_SelectUserTweets(ofdOpenFile.FileName, iCol - 1, sUser.ToLower, sfdSaveFile.FileName)
                        MsgBox(iCol & " tweets copied to " & sfdSaveFile.FileName)
                        Me.Text = Application.ProductName
                        Me.Cursor = Cursors.Default
                        Beep()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the header line and then every non-blank tab-separated line whose given column equals
    ''' sUserLC, ignoring case. sUserLC must already be lowercase. Lines with too few columns are
    ''' skipped. The return value counts copied data lines, not the header.
    ''' </summary>
    Public Function i_SelectUserTweets(ByRef sSourceFileName As String, ByVal iSourceCol As Integer, ByVal sUserLC As String, ByRef sSaveFile As String) As Integer
        ' The output file is opened before the source is read, so it is replaced even when nothing
        ' matches.
        Dim oOutFile As New StreamWriter(sSaveFile)
        Dim oFile As New StreamReader(sSourceFileName)
        Dim sLine As String
        Dim sBits() As String
        Dim iUserCount As Integer

        Application.DoEvents()


        sLine = oFile.ReadLine 'headers
        If Not sLine Is Nothing Then
            oOutFile.WriteLine(sLine)
            sLine = oFile.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then
                sBits = sLine.Split(vbTab)
                If UBound(sBits) >= iSourceCol Then
                    If sUserLC = sBits(iSourceCol).ToLower Then
                        oOutFile.WriteLine(sLine)
                        iUserCount += 1
                    End If
                End If
            End If

            sLine = oFile.ReadLine
        End While


        oFile.Close()
        oOutFile.Close()
        Return iUserCount


    End Function


    Private Sub mnuAddCountryCodeToRawDataTweetFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddCountryCodeToRawDataTweetFile.Click

        ofdOpenFile.Title = "Select raw data tweet file"
        ' The initial folder is built by plain concatenation, so the data folder and project name
        ' must carry their own trailing separators.
        ofdOpenFile.InitialDirectory = sgRSSDataFolder & sgActiveProject & "raw data\"
        If ofdOpenFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            sfdSaveFile.Title = "Enter file name for tweet file with extra country column"
            ' The suggested output name is the input name without its extension plus
            ' "_countries.txt".
            sfdSaveFile.FileName = modSiteNameExtractionAndSiteADMs.s_ChopFileNameExtension(ofdOpenFile.FileName) & "_countries.txt"
            If sfdSaveFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                Me.Cursor = Cursors.WaitCursor
                Me.Text = "Working..."
                Application.DoEvents()

                AddCountryCodeToRawDataTweetFile(ofdOpenFile.FileName, sfdSaveFile.FileName)
                Me.Cursor = Cursors.Default
                Me.Text = "Finished! Results in " & sfdSaveFile.FileName

            End If
        End If
    End Sub

End Class
