Option Compare Text
Imports System.IO
''' <summary>
''' All state is Shared and the parsers share one cursor, igCharPos, so only one page can be
''' processed at a time and calls must not overlap.
''' </summary>
Public Class WebDownload
    ''' <summary>
    ''' Both limits fit Int16. The arrays hold MAX + 1 entries; entries 1 to the count are used and
    ''' entry 0 never is.
    ''' </summary>
    Const MAX_LINKS As Int16 = 20000
    Const MAX_IMAGES As Int16 = 500
    Public Shared LinkCount As Integer
    Public Shared ImageCount As Integer
    Public Shared DontLogErrors As Boolean
    Public Shared PageSize As Integer
    Public Shared MIME_Type As String
    Public Shared ETag As String
    Public Shared sgLink(MAX_LINKS) As String
    Public Shared sgImage(MAX_IMAGES) As String
    Public Shared ErrorLogFile As String = "C:\temp\WebPageErrorLog.txt"
    Public Shared GetTimeoutSecs As Integer = 300
    Public Shared IncludesRelativePaths As Boolean

    Public Shared DontCheckHeaders As Boolean
    Public Shared AugmentedCrawl As Boolean
    Public Shared igHeader As Integer

    Public Shared LocalFilePath As String ' used as both input and output
    Public Shared LocalSave As Boolean

    Private Shared igCharPos As Integer
    Private Shared sgBaseURL As String
    Private Shared igPageUsesHTMLBaseCommand As Integer

    ''' <summary>
    ''' Fetches the page into httpClass and sets MIME_Type, ETag and PageSize from it. Only one
    ''' redirect hop is followed, and only for status 303 with a non-empty new URL when
    ''' bAllowRedirects is set. sNewURL itself is not changed here.
    ''' </summary>
    Public Shared Sub Download(ByRef sNewURL As String, Optional ByVal bAllowRedirects As Boolean = False)
        httpClass.GetURLHTTPWebResponse(sNewURL, "")
        If bAllowRedirects Then
            If httpClass.igHttpResponseType = 303 Then
                If httpClass.sgChangedURL <> "" Then
                    httpClass.GetURLHTTPWebResponse(httpClass.sgChangedURL, "")
                End If
            End If
        End If


        MIME_Type = zPARSEURL.s_GetHeaderArgument(httpClass.sgResponseHeader, "Content-Type:")
        ETag = zPARSEURL.s_GetHeaderArgument(httpClass.sgResponseHeader, "ETag:")
        ' A 200 with an empty body is recast as 505 so callers treat it as a failure.
        If httpClass.sgHTML = "" And httpClass.igHttpResponseType = 200 Then
            httpClass.igHttpResponseType = 505
            LogNonFatalError("HTML page  of type " + MIME_Type + " is empty!" & vbTab & httpClass.sgURL)
        End If

        PageSize = Len(httpClass.sgHTML)
        If PageSize < 6000 Then
            ' by default wwwcache.ja.net returns a 1,230 byte page when Google filters a search result so treat this as invalid

            If InStr(httpClass.sgHTML, "wwwcache.ja.net", CompareMethod.Text) > 0 Then
                httpClass.igHttpResponseType = 404
                ' The changed URL is cleared so this response cannot be followed as a redirect.
                httpClass.sgChangedURL = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one line to ErrorLogFile, opening and closing the file each time. On Error Resume
    ''' Next means a log that cannot be written never raises to the caller.
    ''' </summary>
    Public Shared Sub LogNonFatalError(ByRef sMsg As String)
        Dim swLog As StreamWriter

        On Error Resume Next

        If DontLogErrors = False Then
            swLog = New StreamWriter(ErrorLogFile, True)
            swLog.WriteLine(sMsg)
            swLog.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns the CONTENT of the first META tag whose NAME equals sName or "DC." &amp; sName,
    ''' compared case-insensitively, or "" if there is none.
    ''' </summary>
    Public Shared Function s_META(ByRef sName As String, ByRef sHTML As String) As String
        Dim iTag As Integer
        Dim sArgName As String

        iTag = zPARSEURL.i_FindTagArgumentNameEnd(sHTML, 1, "META", "NAME")
        While iTag > 0
            sArgName = zPARSEURL.s_GetTagArgument(iTag, sHTML)
            If sArgName = sName Or sArgName = "DC." + sName Then
                ' CONTENT is searched from the "<" that opens the matching tag rather than from
                ' iTag, so a CONTENT written before NAME in the same tag is still reached.
                Return zPARSEURL.s_FindTagArgument(sHTML, InStrRev(sHTML, "<", iTag), "META", "CONTENT")
            End If

            iTag = zPARSEURL.i_FindTagArgumentNameEnd(sHTML, iTag + 1, "META", "NAME")
        End While

        Return ""
    End Function

    ''' <summary>
    ''' Fills sgImage(1..ImageCount) with distinct IMG SRC values, stopping at MAX_IMAGES. Relative
    ''' paths are appended to the page's path, including root-relative ones once their leading "/"
    ''' is dropped.
    ''' </summary>
    Public Shared Sub ListImages(ByRef sHTML As String, ByRef sURL As String)
        Dim sImage As String
        Dim iImg As Integer
        Dim iFound As Integer
        Dim bLinkExists As Boolean
        Dim sURLPath As String

        sURLPath = zPARSEURL.s_URLPath(sURL)

        ImageCount = 0

        ' scan through the page looking for link tags
        iFound = zPARSEURL.i_FindTagArgumentNameEnd(sHTML, 1, "IMG", "SRC")
        While iFound > 0 And ImageCount < MAX_IMAGES

            bLinkExists = False

            ' extract the URL from this tag
            sImage = zPARSEURL.s_GetTagArgument(iFound, sHTML)

            ' skip null links
            If sImage = "" Then
                bLinkExists = True
            End If

            If zPARSEURL.s_GetHostFromURL(sImage) = "" Then
                ' rationalise relative paths
                If Mid(sImage, 1, 1) = "/" Then
                    sImage = Mid(sImage, 2)
                End If
                sImage = sURLPath & sImage
            End If

            If Not bLinkExists Then
                ' check for duplicates
                For iImg = 1 To ImageCount
                    If sgImage(iImg) = sImage Then
                        bLinkExists = True
                    End If
                Next iImg
                If bLinkExists = False Then
                    ImageCount += 1
                    sgImage(ImageCount) = sImage
                End If
            End If

            iFound = zPARSEURL.i_FindTagArgumentNameEnd(sHTML, iFound + 4, "IMG", "SRC")
        End While
    End Sub

    ''' <summary>
    ''' Bit flags: 1 for nofollow, 2 for noindex, 3 for both, and 0 when the robots META is absent
    ''' or names neither.
    ''' </summary>
    Public Shared Function Robots(ByRef sHTML As String) As Integer
        Dim sRobot As String

        sRobot = s_META("robots", sHTML)
        If InStr(sRobot, "nofollow", CompareMethod.Text) Then Robots = 1
        If InStr(sRobot, "noindex", CompareMethod.Text) Then Robots = Robots + 2

    End Function

    ''' <summary>
    ''' Works like ListImages but for FRAME SRC. It writes into sgLink and resets LinkCount, so it
    ''' replaces any list built by ListLinks.
    ''' </summary>
    Public Shared Sub ListFrames(ByRef sHTML As String, ByRef sURL As String)
        Dim sFrame As String
        Dim iFrm As Integer
        Dim iFound As Integer
        Dim bLinkExists As Boolean
        Dim sURLPath As String


        sURLPath = zPARSEURL.s_URLPath(sURL)

        LinkCount = 0

        ' scan through the page looking for link tags
        iFound = zPARSEURL.i_FindTagArgumentNameEnd(sHTML, 1, "FRAME", "SRC")
        While iFound > 0 And LinkCount < MAX_LINKS

            bLinkExists = False

            ' extract the URL from this tag
            sFrame = zPARSEURL.s_GetTagArgument(iFound, sHTML)

            ' skip null links
            If sFrame = "" Then
                bLinkExists = True
            End If

            If zPARSEURL.s_GetHostFromURL(sFrame) = "" Then
                ' rationalise relative paths
                If Mid(sFrame, 1, 1) = "/" Then
                    sFrame = Mid(sFrame, 2)
                End If
                sFrame = sURLPath & sFrame
            End If

            If Not bLinkExists Then
                ' check for duplicates
                For iFrm = 1 To LinkCount
                    If sgLink(iFrm) = sFrame Then
                        bLinkExists = True
                    End If
                Next iFrm
                If bLinkExists = False Then
                    LinkCount += 1
                    sgLink(LinkCount) = sFrame
                End If
            End If

            iFound = zPARSEURL.i_FindTagArgumentNameEnd(sHTML, iFound + 4, "frame", "src")
        End While
    End Sub

    Private Shared Function s_Header(ByRef sHTML As String) As String
        Dim iLoc As Integer

        iLoc = InStr(sHTML, vbCrLf & vbCrLf, CompareMethod.Text)
        If iLoc > 0 Then
            s_Header = Mid(sHTML, 1, iLoc - 1)
            sHTML = Mid(sHTML, iLoc + 4)
        End If

        s_Header = ""

    End Function

    Public Shared Sub ListLinks(ByRef sHTML As String, ByRef sURL As String)
        Dim sTag As String
        Dim sPreviousArg As String
        Dim sArg As String
        Dim bScript As Boolean

        Dim iCharStore As Integer
        Dim iCharStrt As Integer


        LinkCount = 0
        igCharPos = 0
        igPageUsesHTMLBaseCommand = 0

        If sURL <> "" Then
            sgBaseURL = zPARSEURL.s_URLPath(sURL)
        Else
            sgBaseURL = ""
        End If

        ' check if the page includes <base> - this tag can occur anywhere in the HTML
        iCharStrt = InStr(sHTML, "<base", CompareMethod.Text)
        If iCharStrt > 0 Then
            igCharPos = iCharStrt

            sPreviousArg = "href"
            sArg = s_TagArgument(sPreviousArg, sHTML)
            If InStr(sArg, "http://", CompareMethod.Text) > 0 Then
                ' -1 is True in Visual Basic; AddToLinkList tests this as a Boolean.
                igPageUsesHTMLBaseCommand = -1
                sgBaseURL = sArg
                If Mid(sgBaseURL, Len(sgBaseURL)) <> "/" Then sgBaseURL = sgBaseURL & "/"
            End If
            igCharPos = 0
        End If

        ' PageSize, set by Download from httpClass.sgHTML, bounds this scan and every cursor
        ' helper. sHTML must therefore be the page last downloaded, or PageSize must be set to its
        ' length first.
        While igCharPos < PageSize
            igCharPos = igCharPos + 1

            ' look for opening tag indicators
            If Mid(sHTML, igCharPos, 1) = "<" Then
                sTag = s_TagName(sHTML)
                ' Tags inside a script are not examined, so URLs written by script are never
                ' collected. Only a "/script" tag ends the skip.
                If bScript = True Then
                    ' we're scanning inside a script - look for the end of the script
                    If sTag = "/script" Then bScript = False
                Else
                    Select Case sTag
                        Case "a"
                            sPreviousArg = "href"
                            sArg = s_TagArgument(sPreviousArg, sHTML)
                            If sArg <> "" Then
                                AddToLinkList(sArg)
                            End If
                        Case "area"
                            sPreviousArg = "href"
                            sArg = s_TagArgument(sPreviousArg, sHTML)
                            If sArg <> "" Then
                                AddToLinkList(sArg)
                            End If
                        Case "frame"
                            sPreviousArg = "src"
                            sArg = s_TagArgument(sPreviousArg, sHTML)
                            If sArg <> "" Then
                                AddToLinkList(sArg)
                            End If
                        Case "meta"
                            ' s_TagArgument moves the cursor past http-equiv and its value, or
                            ' onto the ">" if it is absent. The cursor is put back before the name
                            ' attribute is looked for, so either attribute may come first in the
                            ' tag.
                            iCharStore = igCharPos
                            sPreviousArg = "http-equiv"
                            sArg = s_TagArgument(sPreviousArg, sHTML)
                            If sArg = "refresh" Then
                                sPreviousArg = "content"
                                sArg = s_TagArgument(sPreviousArg, sHTML)
                                If InStr(sArg, "=", CompareMethod.Text) > 0 Then
                                    If sArg <> "" Then
                                        ' Takes everything after the first "=". For example,
                                        ' content="5; URL=next.html" adds next.html; AddToLinkList
                                        ' strips any leading spaces.
                                        AddToLinkList(Mid(sArg, InStr(sArg, "=", CompareMethod.Text) + 1))
                                    End If
                                End If
                            End If

                            igCharPos = iCharStore
                            sPreviousArg = "name"
                            sArg = s_TagArgument(sPreviousArg, sHTML)
                            ' Compared case-insensitively under Option Compare Text, so
                            ' name="robots" matches. NOFOLLOW discards every link gathered so far
                            ' on this page, not only later ones.
                            If sArg = "ROBOTS" Then
                                sPreviousArg = "content"
                                sArg = s_TagArgument(sPreviousArg, sHTML)
                                If InStr(sArg, "NOFOLLOW", CompareMethod.Text) > 0 Then
                                    LinkCount = 0
                                    Exit Sub
                                End If
                            End If
                        Case "script"
                            bScript = True
                    End Select
                End If
            End If

        End While
    End Sub

    ''' <summary>
    ''' Scans forward from the shared cursor for sArgument and returns its value. The name is
    ''' matched case-insensitively under Option Compare Text. It returns "" if a "&gt;" comes first,
    ''' if no "=" follows the name, or if the page ends before the value does. The cursor is left on
    ''' the value's terminator, so a later call on the same tag only looks further on.
    ''' </summary>
    Public Shared Function s_TagArgument(ByRef sArgument As String, ByRef sHTML As String) As String
        Dim iTagArgInstance As Integer
        Dim sChar As String
        Dim sEndChar As String
        Dim bTerminated As Boolean
        Dim sRet As String

        sEndChar = Mid(sArgument, 1, 1)
        iTagArgInstance = 1
        While igCharPos < PageSize And Not bTerminated
            igCharPos = igCharPos + 1

            sChar = Mid(sHTML, igCharPos, 1)
            If sEndChar = sChar Then

                If iTagArgInstance = Len(sArgument) Then
                    bTerminated = True
                Else
                    iTagArgInstance = iTagArgInstance + 1
                    sEndChar = Mid(sArgument, iTagArgInstance, 1)
                End If
            Else
                If sChar = ">" Then
                    ' end of the tag and the arg has not been found
                    Return ""
                End If

                If iTagArgInstance > 1 Then
                    ' looks like an word similar to the arg has been found eg "rel" rather than "href" - start again
                    sEndChar = Mid(sArgument, 1, 1)
                    iTagArgInstance = 1
                End If
            End If
        End While

        SkipWhitespace(sHTML)
        If igCharPos < PageSize Then
            If Mid(sHTML, igCharPos, 1) <> "=" Then
                Return ""
            End If
        Else
            Return ""
        End If

        SkipWhitespace(sHTML)
        If igCharPos >= PageSize Then
            Return ""
        End If

        ' Quoted values may contain spaces and end at the matching quote, a line break or a tab.
        ' Unquoted values end at whitespace or ">". For example, href = "a b.html" gives a b.html.
        Select Case Mid(sHTML, igCharPos, 1)
            Case "'"
                bTerminated = True
                sEndChar = "'"
            Case Chr(34)
                ' quotation mark
                bTerminated = True
                sEndChar = Chr(34)
            Case Else
                ' Steps back one so the loop's increment re-reads the first character of an
                ' unquoted value.
                igCharPos = igCharPos - 1
                bTerminated = False
        End Select

        While igCharPos < PageSize
            igCharPos = igCharPos + 1
            sChar = Mid(sHTML, igCharPos, 1)
            If bTerminated Then
                Select Case sChar
                    Case vbCr, vbLf, vbCrLf, vbTab, sEndChar
                        Return sRet
                    Case Else
                        sRet = sRet + sChar
                End Select
            Else
                Select Case sChar
                    Case " ", vbCr, vbLf, vbCrLf, vbTab, ">"
                        Return sRet
                    Case Else
                        sRet = sRet + sChar
                End Select
            End If

        End While
        Return ""

    End Function
    ''' <summary>
    ''' Reads the tag name after the "&lt;" at the cursor, skipping whitespace, as a run of letters
    ''' and "/". Option Compare Text makes the range cover lower case too. Digits end the name, so
    ''' "&lt;h1&gt;" gives "h". The cursor is left on the first character after the name, such as
    ''' the "&gt;" of "&lt;br&gt;".
    ''' </summary>
    Public Shared Function s_TagName(ByRef sHTML As String) As String
        Dim iLastCharPos As Integer
        Dim sChar As String

        igCharPos = igCharPos + 1
        While igCharPos < PageSize
            sChar = Mid(sHTML, igCharPos, 1)

            Select Case sChar
                Case " ", vbCr, vbLf, vbCrLf, vbTab

                    igCharPos = igCharPos + 1

                Case Else
                    ' first character of the tag has been found

                    ' find the end of the tag name
                    For iLastCharPos = igCharPos To PageSize

                        Select Case Mid(sHTML, iLastCharPos, 1)
                            Case "A" To "Z", "/"
                            Case Else
                                s_TagName = Mid(sHTML, igCharPos, iLastCharPos - igCharPos)
                                igCharPos = iLastCharPos
                                Exit Function
                        End Select

                    Next iLastCharPos

                    ' the end of the page was reached before the end of the tag name
                    Return ""
            End Select
        End While
        Return ""
    End Function


    ''' <summary>
    ''' Always advances at least one character first. A call made on the last letter of a name lands
    ''' on the "=", and a call made on the "=" lands on the value. It stops at PageSize.
    ''' </summary>
    Public Shared Sub SkipWhitespace(ByRef sHTML As String)
        Dim sChar As String

        While igCharPos < PageSize

            igCharPos = igCharPos + 1

            sChar = Mid(sHTML, igCharPos, 1)

            Select Case sChar
                Case " ", vbCr, vbLf, vbCrLf, vbTab
                Case Else
                    Exit Sub
            End Select
        End While

    End Sub


    ''' <summary>
    ''' Normalises a link against sgBaseURL and appends it to sgLink. The link is skipped if it is
    ''' fragment-only, not plain http, in a rejected domain, holds illegal characters, or is already
    ''' listed. Any runtime error drops the link silently.
    ''' </summary>
    Public Shared Sub AddToLinkList(ByVal sURL As String)
        Dim i As Integer
        Dim iLenURL As Integer
        Dim iLenLink As Integer
        Dim sAugmentedURL As String

        On Error GoTo L0

        While Mid(sURL, 1, 1) = " "
            sURL = Mid(sURL, 2)
        End While

        ' skip internal links ie those which start #
        If Left(sURL, 1) = "#" Then
            Exit Sub
        End If

        'chop off internal links - eg Chop off <A HREF="SOHR/wawpaae.html#10">
        If InStr(sURL, "#", CompareMethod.Text) > 0 Then
            sURL = Mid(sURL, 1, InStr(sURL, "#", CompareMethod.Text) - 1)
        End If

        ' Any colon counts as a protocol, so https, mailto and javascript links are dropped. So is
        ' a relative link with a colon in its query.
        If InStr(sURL, ":", CompareMethod.Text) > 0 Then
            ' link includes the protocol - only accept this if it's http (ie not ftp:/ etc)
            If Mid(sURL, 1, 7) <> "http://" Then
                Exit Sub
            End If
        Else

            ' the link does not specify the protocol - check if it includes a host - needed for non-relative paths
            If zPARSEURL.s_GetHostFromURL(sURL) = "" Then
                ' the URL doesn't include the host - it's a relative path
                IncludesRelativePaths = True

                If igPageUsesHTMLBaseCommand Then
                    ' the page includes <base> tag so add this path to the URL
                    If Mid(sURL, 1, 1) = "/" Then
                        sURL = "http://" & zPARSEURL.s_GetHostFromURL(sgBaseURL) & sURL
                    Else
                        sURL = sgBaseURL & sURL
                    End If
                Else
                    ' base the link on the page's URL
                    If Mid(sURL, 1, 1) = "/" Then
                        ' the link is absolute and refers to the root of the server
                        sURL = "http://" & zPARSEURL.s_GetHostFromURL(sgBaseURL) & sURL
                    Else
                        ' the link is the same type as the URL
                        sURL = sgBaseURL & sURL
                    End If
                End If
            End If
        End If

        sURL = zPARSEURL.s_RationaliseURL(sURL)
        If modSiteNameExtractionAndSiteADMs.i_ValidateDomain(zPARSEURL.s_GetDomain(sURL)) <> 0 Then
            ' reject urls with invalid domains
            Exit Sub
        End If

        If zPARSEURL.b_IllegalCharacters(sURL) Then
            Exit Sub
        End If

        iLenURL = Len(sURL)

        For i = 1 To LinkCount
            ' check the links already added for this link
            iLenLink = Len(sgLink(i))
            ' Length is compared first as a cheap filter. The string comparison is
            ' case-insensitive under Option Compare Text, so URLs differing only in case count as
            ' duplicates.
            If iLenURL = iLenLink Then    ' may as well check for a link of the same length as iLenURL
                If sgLink(i) = sURL Then
                    Exit Sub
                End If
            End If
        Next i

        If LinkCount < MAX_LINKS Then
            LinkCount = LinkCount + 1
            sgLink(LinkCount) = sURL
        End If

        ' Each parent path from s_DownDirectory is also listed until it returns "". The walk stops
        ' at the first parent already listed, leaving that parent's own parents unchecked.
        If AugmentedCrawl Then
            ' add all the path sections of this URL
            sAugmentedURL = zPARSEURL.s_DownDirectory(sURL)
            While sAugmentedURL <> ""
                iLenURL = Len(sAugmentedURL)

                For i = 1 To LinkCount
                    ' check the links already added for this partial link
                    iLenLink = Len(sgLink(i))
                    If iLenURL = iLenLink Then    ' may as well check for a link of the same length as iLenURL
                        If sgLink(i) = sAugmentedURL Then
                            Exit Sub
                        End If
                    End If
                Next i

                If LinkCount < MAX_LINKS Then
                    LinkCount = LinkCount + 1
                    sgLink(LinkCount) = sAugmentedURL
                End If

                sAugmentedURL = zPARSEURL.s_DownDirectory(sAugmentedURL)
            End While
        End If

        Exit Sub
L0: ' memory error - don't add anything
    End Sub

    ''' <summary>
    ''' Writes the page text without tags or script. With bOneBigFile it appends to sFileName.
    ''' Otherwise each call writes a new numbered file, such as sFileName &amp; "1.txt" and then
    ''' "2.txt", and the counter persists across calls.
    ''' </summary>
    Public Shared Sub PrintHTMLWithoutTags(ByRef sHTML As String, ByRef sFileName As String, ByVal bOneBigFile As Boolean)
        Dim iCol As Integer
        Dim iSpaceFound As Integer
        Dim iChar As Integer
        Dim iLastCharPrinted As Integer
        Dim bInsideTag As Boolean
        Dim bInsideScript As Boolean
        Dim sTag As String
        Static iPageCount As Integer

        Dim swOutput As StreamWriter
        If bOneBigFile Then
            swOutput = New StreamWriter(sFileName, True)
        Else
            iPageCount = iPageCount + 1
            swOutput = New StreamWriter(sFileName & Format(iPageCount, "") & ".txt", False)
        End If

        igCharPos = 0
        iLastCharPrinted = 0 ' used for removing consequtive spaces and tabs and line feeds
        While igCharPos < PageSize
            igCharPos = igCharPos + 1

            ' look for opening tag indicators
            If Mid(sHTML, igCharPos, 1) = "<" Then
                If bInsideTag = False And bInsideScript = False Then

                    ' iSpaceFound is -1 (True) after whitespace or at the start of a run, and
                    ' False (0) after text. This collapses each run of whitespace to one space and
                    ' drops leading whitespace.
                    If igCharPos > iLastCharPrinted + 1 Then
                        ' some characters which were not tags and not scripting have been found - print them to the file
                        iSpaceFound = -1 ' Initialise to the fact the previous character is not an space

                        For iChar = iLastCharPrinted + 1 To igCharPos - 1
                            Select Case Mid(sHTML, iChar, 1)

                                Case vbLf, vbCr, vbTab, " "
                                    If iSpaceFound <> -1 Then
                                        ' write a space and increment the column counter or start a new line
                                        iSpaceFound = -1
                                        ' iCol counts spaces written, so every twenty-first space
                                        ' becomes a line break.
                                        If iCol = 20 Then
                                            iCol = 0
                                            swOutput.WriteLine()
                                        Else
                                            iCol = iCol + 1
                                            swOutput.Write(" ")
                                        End If
                                    End If

                                Case Else
                                    swOutput.Write(Mid(sHTML, iChar, 1))
                                    iSpaceFound = False

                            End Select
                        Next iChar
                        If iCol > 0 Then
                            swOutput.WriteLine()
                            iCol = 0
                        Else
                            If iSpaceFound = False Then
                                swOutput.Write(" ")
                                iSpaceFound = -1
                            End If
                        End If
                    End If
                    iLastCharPrinted = igCharPos
                End If

                sTag = s_TagName(sHTML)
                bInsideTag = True
                If bInsideScript Then
                    ' we're scanning inside a script - look for the end of the script
                    If sTag = "/script" Then bInsideScript = False
                Else
                    ' check if this tag starts a script (scripting can be included within <HEAD> tags)
                    If sTag = "script" Then bInsideScript = True
                End If
            End If

            ' This is checked after the "<" branch, not as an Else, because s_TagName can leave
            ' the cursor on the ">" of a short tag like "<br>".
            If Mid(sHTML, igCharPos, 1) = ">" Then
                If bInsideTag Then
                    bInsideTag = False
                    iLastCharPrinted = igCharPos
                End If
            End If
        End While


        swOutput.Close()
    End Sub
    ''' <summary>
    ''' Returns the page text without tags or script, with whitespace collapsed and a space wherever
    ''' a tag separated text. For example, "&lt;p&gt; Hi  there &lt;/p&gt;x" gives "Hi there x". The
    ''' scan is bounded by Len(sHTML), but s_TagName still stops at PageSize.
    ''' </summary>
    Public Shared Function s_HTMLWithoutTags(ByRef sHTML As String) As String
        Dim iChar As Integer
        Dim iSpaceFound As Integer
        Dim iHTMLLen As Integer
        Dim iLastCharPrinted As Integer
        Dim bInsideTag As Boolean
        Dim bInsideScript As Boolean
        Dim sTextOnly As String
        Dim sTag As String

        sTextOnly = ""
        iSpaceFound = -1 ' Initialise to the fact the previous character is not an space
        iHTMLLen = Len(sHTML)

        igCharPos = 0
        iLastCharPrinted = 0 ' used for removing consequtive spaces and tabs and line feeds
        While igCharPos < iHTMLLen
            igCharPos = igCharPos + 1

            ' look for opening tag indicators
            If Mid(sHTML, igCharPos, 1) = "<" Then
                If bInsideTag = False And bInsideScript = False Then

                    If igCharPos > iLastCharPrinted + 1 Then
                        ' some characters which were not tags and not scripting have been found - save them
                        For iChar = iLastCharPrinted + 1 To igCharPos - 1
                            Select Case Mid(sHTML, iChar, 1)

                                Case vbLf, vbCr, vbTab, " "
                                    If iSpaceFound <> -1 Then
                                        ' append to the space and only add a space if the previous character was not a space
                                        iSpaceFound = -1
                                        sTextOnly = sTextOnly & " "
                                    End If

                                Case Else
                                    sTextOnly = sTextOnly & Mid(sHTML, iChar, 1)
                                    iSpaceFound = False

                            End Select
                        Next iChar
                        If iSpaceFound = False Then
                            sTextOnly = sTextOnly & " "
                            iSpaceFound = -1
                        End If
                    End If
                    iLastCharPrinted = igCharPos
                End If

                sTag = s_TagName(sHTML)
                bInsideTag = True
                If bInsideScript Then
                    ' we're scanning inside a script - look for the end of the script
                    If sTag = "/script" Then bInsideScript = False
                Else
                    ' check if this tag starts a script (scripting can be included within <HEAD> tags)
                    If sTag = "script" Then bInsideScript = True
                End If
            End If

            If Mid(sHTML, igCharPos, 1) = ">" Then
                If bInsideTag Then
                    bInsideTag = False
                    iLastCharPrinted = igCharPos
                End If
            End If
        End While

        ' print any characters after the last tag
        For iChar = iLastCharPrinted + 1 To iHTMLLen
            Select Case Mid(sHTML, iChar, 1)

                Case vbLf, vbCr, vbTab, " "
                    If iSpaceFound <> -1 Then
                        ' write a space and increment the column counter or start a new line
                        iSpaceFound = -1
                        sTextOnly = sTextOnly & " "
                    End If

                Case Else
                    sTextOnly = sTextOnly & Mid(sHTML, iChar, 1)
                    iSpaceFound = False

            End Select
        Next iChar

        ' A trailing space is trimmed. iSpaceFound is still -1 when no text was added, hence the
        ' length check.
        If iSpaceFound Then
            If Len(sTextOnly) > 0 Then
                Return Mid(sTextOnly, 1, Len(sTextOnly) - 1)
            End If
        End If
        Return sTextOnly
    End Function


    Public Shared Function b_OKToCrawlSite(ByRef sIP As String) As Boolean
        Dim sSubnet As String
        Dim iHostNo As Integer

        ' check this is not one of the webcrawler's sites
        If Len(sIP) >= Len("203.0.113.0") Then
            sSubnet = Mid(sIP, 1, Len("203.0.113."))
            If sSubnet = "203.0.113." Then
                iHostNo = Val(Mid(sIP, Len(sSubnet) + 1))
                If iHostNo <= 23 Then Exit Function
            End If
        End If
        If Len(sIP) >= Len("203.0.113.10") Then
            sSubnet = Mid(sIP, 1, Len("203.0.113.1"))
            If sSubnet = "203.0.113.1" Or sSubnet = "203.0.113.2" Or sSubnet = "203.0.113.3" Then
                iHostNo = Val(Mid(sIP, Len(sSubnet) + 1))
                If iHostNo <= 23 Then Exit Function
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads httpClass.sgHTML, so it describes the page last downloaded. IndexOf is case-sensitive,
    ''' so only the exact tags "&lt;TITLE&gt;" and "&lt;title&gt;" are found. It falls back to the
    ''' first H1 when the title is empty or contains "ntitled", which covers "Untitled" and
    ''' "untitled".
    ''' </summary>
    Public Shared Function s_PageTitle(iMaxChars As Integer) As String
        Dim i, j As Integer
        Dim sTitle As String
        sTitle = ""
        i = httpClass.sgHTML.IndexOf("<TITLE>")
        If i > 0 Then
            i = i + 7
            j = httpClass.sgHTML.IndexOf("</TITLE>", i)
        Else
            i = httpClass.sgHTML.IndexOf("<title>")
            If i > 0 Then
                i = i + 7
                j = httpClass.sgHTML.IndexOf("</title>", i)
            End If
        End If

        If i > 0 And j > 0 Then sTitle = httpClass.sgHTML.Substring(i, j - i)
        If sTitle = "" Or sTitle.IndexOf("ntitled") > 0 Then
            ' page title unspecified or untitled - try for the header
            i = httpClass.sgHTML.IndexOf("<H1")
            If i > 0 Then
                ' The H1 may carry attributes, so its text starts after the next ">".
                i = httpClass.sgHTML.IndexOf(">", i + 1) + 1
                If i > 0 Then
                    j = httpClass.sgHTML.IndexOf("</H1>", i)
                Else
                    j = -1
                End If
            Else
                i = httpClass.sgHTML.IndexOf("<h1")
                If i > 0 Then
                    i = httpClass.sgHTML.IndexOf(">", i + 1) + 1
                    If i > 0 Then
                        j = httpClass.sgHTML.IndexOf("</h1>", i)
                    Else
                        j = -1
                    End If
                End If
            End If
            If i > 0 And j > 0 Then sTitle = httpClass.sgHTML.Substring(i, j - i)
        End If

        If sTitle = "" Or sTitle.IndexOf("ntitled") >= 0 Then
            Return ""
        Else
            sTitle = sTitle.Trim ' remove leading and trailing spaces
            ' Cuts at the last space at or before iMaxChars; with no such space the title becomes
            ' "". For example, "Annual report summary" with 10 gives "Annual".
            If sTitle.Length > iMaxChars Then
                j = sTitle.LastIndexOf(" ", iMaxChars)
                If i > 0 And j > 0 Then
                    sTitle = sTitle.Substring(0, j)
                Else
                    sTitle = ""
                End If
            End If

            Return sTitle
        End If
    End Function
End Class
