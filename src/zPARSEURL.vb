Option Compare Text
Option Explicit On

Module zPARSEURL

    Public Function s_GetFileAndPathFromURL(ByRef sURL As String) As String
        'e.g. Gets arts/first.htm from http://www.example.com/arts/first.htm
        Dim sShorter As String
        If InStr(sURL, "//", CompareMethod.Text) = 0 Then
            s_GetFileAndPathFromURL = ""
        Else
            sShorter = Mid(sURL, InStr(sURL, "//", CompareMethod.Text) + 2)
            If InStr(sShorter, "/", CompareMethod.Text) = 0 Then
                s_GetFileAndPathFromURL = ""
            Else
                s_GetFileAndPathFromURL = Mid(sShorter, InStr(sShorter, "/", CompareMethod.Text) + 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Inputs of length 0 or 1 both give "", and so does Nothing, since Len(Nothing) is 0.
    ''' </summary>
    Public Function s_Chop(ByRef sText As String) As String
        'returns string with last character chopped off
        If Len(sText) > 1 Then
            s_Chop = Left$(sText, Len(sText) - 1)
        Else
            s_Chop = ""
        End If
    End Function


    ''' <summary>
    ''' Scans from the last character backwards and returns everything up to and including the
    ''' nearest "/", "\" or ":". A drive prefix alone therefore counts as a folder: "c:file.txt"
    ''' gives "c:".
    ''' </summary>
    Public Function s_GetFolderFromFileName(ByRef sFileName As String) As String
        'e.g. returns "c:\folder\" from "c:\folder\this.txt"

        Dim iLength As Integer
        Dim iCount As Integer
        Dim sChar As String

        iLength = Len(sFileName)
        For iCount = iLength To 1 Step -1
            sChar = Mid$(sFileName, iCount, 1)
            If sChar = "/" Or sChar = "\" Or sChar = ":" Then
                Return Left$(sFileName, iCount)
            End If
        Next iCount

        ' With no separator at all the whole input comes back, not "", so "this.txt" returns
        ' "this.txt".
        Return sFileName

    End Function


    Public Function sGetDomain(ByVal sURL As String) As String

        'Gets domain (e.g. "www.example.com/") from query_parameter string (e.g. the q= query_parameter string in a google search result)

        If Left$(sURL, 7) = "http://" Then
            sURL = Mid$(sURL, 8)
        End If

        If InStr(sURL, "/", CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(sURL, "/", CompareMethod.Text) - 1)
        End If

        If InStr(sURL, " ", CompareMethod.Text) > 0 Then
            sURL = ""
        End If

        If InStr(sURL, "\", CompareMethod.Text) > 0 Then
            sURL = ""
        End If

        If Left(sURL, 1) = "." Then
            sURL = "www" & sURL
        End If

        Return sURL

    End Function


    ''' <summary>
    ''' Returns 0 for an accepted domain, 4 for a rejected one, and 1 when the domain is accepted
    ''' but starts with a dot. Letters, digits, "-", ":", "@" and "." are allowed, and any other
    ''' character returns 4 at once. The counts of "@" and ":" are then checked together. So
    ''' "host:80", "a:b@host" and "a:b@host:80" are kept, while "ab@host" (one "@" and no colon) and
    ''' "a:b:c" (two colons and no "@") are rejected.
    ''' </summary>
    Public Function i_ValidateDomainOld2(ByRef sDomain As String) As Integer

        Dim bLastWasDot As Integer, iCount As Integer
        Dim iValidReturn As Integer, iInvalidReturn As Integer, sChar As String, iReturn As Integer
        Dim iAtCount As Integer, iColonCount As Integer
        iValidReturn = 0 : iInvalidReturn = 4
        iReturn = iValidReturn
        ' Anything shorter than four characters is rejected before the scan.
        If Len(sDomain) < 4 Then
            Return iInvalidReturn
        End If
        ' The leading-dot code 1 is only provisional: any later rule that sets 4 overrides it, and
        ' a leading ".." still returns 4 during the scan.
        If Left$(sDomain, 1) = "." Then iReturn = 1
        For iCount = 1 To Len(sDomain)
            sChar = Mid$(sDomain, iCount, 1)
            If (sChar >= "0" And sChar <= "9") Or (sChar >= "a" And sChar <= "z") Or (sChar >= "A" And sChar <= "Z") Or sChar = "-" Then
                bLastWasDot = 0
            ElseIf sChar = ":" Then
                bLastWasDot = 0
                iColonCount += 1
                If iCount = 1 Then iReturn = 4
                If iCount = Len(sDomain) Then iReturn = 4
            ElseIf sChar = "@" Then
                bLastWasDot = 0
                iAtCount += 1
                If iCount = 1 Then iReturn = 4
                If iCount = Len(sDomain) Then iReturn = 4
            ElseIf sChar = "." Then
                ' bLastWasDot is a 0/1 flag that every non-dot character clears, so only directly
                ' adjacent dots fail. "a..b" returns 4, while "a.b.c" and a trailing dot pass.
                If bLastWasDot = 1 Then
                    Return iInvalidReturn
                End If
                bLastWasDot = 1
            Else
                Return iInvalidReturn
            End If
        Next iCount
        ' These rules run after the loop because they need the final counts; a hyphen at either
        ' end also gives 4.
        If iAtCount > 1 Then iReturn = 4
        If iAtCount = 1 And iColonCount = 0 Then iReturn = 4
        If iColonCount > 2 Then iReturn = 4
        If iColonCount = 2 And iAtCount = 0 Then iReturn = 4
        If Left$(sDomain, 1) = "-" Then iReturn = 4
        If Right$(sDomain, 1) = "-" Then iReturn = 4
        Return iReturn
    End Function


    ''' <summary>
    ''' Uses InStrRev to find the last "." and keeps that dot, so "file.txt" gives "file." rather
    ''' than "file". A dot in a folder name also counts when the file has none: "c:\a.b\file" gives
    ''' "c:\a.b.". With no dot at all the input is returned unchanged.
    ''' </summary>
    Public Function s_ChopExtension(ByRef sFileName As String) As String
        Dim iCount As Integer

        iCount = InStrRev(sFileName, ".", -1, CompareMethod.Text)
        If iCount > 0 Then
            Return Left$(sFileName, iCount)
        Else
            Return sFileName
        End If
    End Function
    Public Function s_GetHostFromURL(ByRef sURL As String) As String
        Dim sShorter As String
        If InStr(sURL, "http://", CompareMethod.Text) <> 1 Then
            s_GetHostFromURL = ""
            Exit Function
        End If

        sShorter = Mid$(sURL, InStr(sURL, "//", CompareMethod.Text) + 2)
        If InStr(sShorter, "/", CompareMethod.Text) = 0 Then
            s_GetHostFromURL = sShorter
        Else
            s_GetHostFromURL = Left$(sShorter, InStr(sShorter, "/", CompareMethod.Text) - 1)
        End If
    End Function


    ''' <summary>
    ''' Finds the first "=" at or after iStart, skips forward over any characters to a single or
    ''' double quote, then collects characters up to the next quote of either kind. Because either
    ''' quote closes the value, href="it's" yields "it". Returns "" for empty HTML or when there is
    ''' no "=". When no quote follows, the unassigned sReturn (Nothing) is returned, which VB's =
    ''' treats as equal to "".
    ''' </summary>
    Public Function s_GetURLfromHTML(ByRef iStart As Integer, ByRef sHTML As String) As String
        Dim iCount As Integer, sChar As String, sReturn As String

        If sHTML = "" Then
            s_GetURLfromHTML = ""
            Exit Function
        End If

        iCount = InStr(iStart, sHTML, "=", CompareMethod.Text)
        If iCount = 0 Then
            s_GetURLfromHTML = ""
        Else
            ' iCount starts on the "=", and each pass reads the next character before advancing,
            ' so the loop ends with iCount on the opening quote.
            Do While iCount < Len(sHTML)
                sChar = Mid(sHTML, iCount + 1, 1)
                iCount = iCount + 1
                If sChar = "'" Or sChar = Chr(34) Then
                    Exit Do
                End If

            Loop

            ' The same read-ahead continues from the opening quote; the closing quote is not added
            ' to the result.
            Do While iCount < Len(sHTML)
                sChar = Mid(sHTML, iCount + 1, 1)
                iCount = iCount + 1
                If sChar = "'" Or sChar = Chr(34) Then
                    Exit Do
                End If
                sReturn = sReturn & sChar
            Loop

            Return sReturn
        End If
    End Function
    Public Function s_GetFileNameFromURL(ByRef sURL As String) As String
        Dim iLastInstance As Integer
        Dim sShorter As String

        sShorter = sURL

        If InStr(sShorter, "/", CompareMethod.Text) <> 0 And Right(sShorter, 1) <> "/" Then
            iLastInstance = 0
            While iLastInstance <> -1
                If InStr(sShorter, "/", CompareMethod.Text) <> 0 Then
                    sShorter = Right$(sShorter, Len(sShorter) - InStr(sShorter, "/", CompareMethod.Text))
                Else
                    iLastInstance = -1
                End If
            End While

            s_GetFileNameFromURL = sShorter

            If InStr(s_GetFileNameFromURL, "/", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, "\", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, ":", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, "*", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, "?", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, "<", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, ">", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, "|", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
            If InStr(s_GetFileNameFromURL, """", CompareMethod.Text) <> 0 Then s_GetFileNameFromURL = ""
        Else
            s_GetFileNameFromURL = ""
        End If

        If s_GetFileNameFromURL = "" Then
            s_GetFileNameFromURL = "index.html"
        End If
    End Function
    Public Function s_URLRoot(ByRef sFullURL As String) As String
        Dim iCount As Integer

        iCount = 1
        While InStr(iCount, sFullURL, "/", CompareMethod.Text) <> 0
            iCount = InStr(iCount, sFullURL, "/", CompareMethod.Text) + 1
        End While

        If iCount < 10 Then
            s_URLRoot = sFullURL & "/"
            Exit Function
        Else
            Return Left$(sFullURL, iCount - 1)
        End If
    End Function


    Public Function s_GetPathFromURL(ByVal sActualPath As String) As String

        Dim iCount As Integer, iCount2 As Integer


        If InStr(sActualPath, "http://", CompareMethod.Text) > 0 Then
            sActualPath = Right$(sActualPath, Len(sActualPath) - 7)
        End If
        If InStr(sActualPath, ":", CompareMethod.Text) > 0 Or InStr(sActualPath, "/", CompareMethod.Text) <= 0 Then
            s_GetPathFromURL = "ERROR/"
            Exit Function
        End If
        ' Exits at the first position with no "/" at or after it, one past the last slash. If the
        ' string ends in "/", the loop completes and For leaves iCount at Len + 1, which is the
        ' same position.
        For iCount = 1 To Len(sActualPath)
            If Not InStr(iCount, sActualPath, "/", CompareMethod.Text) > 0 Then
                Exit For
            End If
        Next iCount
        sActualPath = Left$(sActualPath, iCount - 1)
        ' InStr from iCount2 equals iCount2 only when that character is a slash. The replacement
        ' keeps the length, so the loop bound stays valid.
        For iCount2 = 1 To Len(sActualPath)
            If InStr(iCount2, sActualPath, "/", CompareMethod.Text) = iCount2 Then
                sActualPath = Left$(sActualPath, iCount2 - 1) & "\" & Right$(sActualPath, Len(sActualPath) - iCount2)
            End If
        Next iCount2
        s_GetPathFromURL = sActualPath

    End Function

    Public Function s_URLPath(ByVal sURL As String) As String
        'Returns the root path of the URL, forcing it to have a / at the end
        Dim iCount As Integer

        If InStr(sURL, "http://", CompareMethod.Text) <> 1 Or Len(sURL) < 8 Then
            s_URLPath = "http://ERROR/"
            Exit Function
        End If
        ' Same scan as in s_GetPathFromURL: iCount ends one past the last slash.
        For iCount = 1 To Len(sURL)
            If Not InStr(iCount, sURL, "/", CompareMethod.Text) > 0 Then
                Exit For
            End If
        Next iCount

        If InStr(8, sURL, "/", CompareMethod.Text) <> 0 Then
            sURL = Left$(sURL, iCount - 1)
        End If

        If Right$(sURL, 1) <> "/" Then
            sURL = sURL & "/"
        End If

        Return sURL

    End Function

    ''' <summary>
    ''' Finds each start tag named sTag in turn and looks inside it for sArgument as plain text
    ''' before the first "&gt;" after the tag name. The result is the position just after the
    ''' argument name, where s_GetTagArgument starts looking for "=". For "&lt;a href=x&gt;" with
    ''' sTag "a" and sArgument "href", the tag name ends at 3, "href" is found at 4, and 8 is
    ''' returned. The match is a substring search, so "name" also matches inside "username". Returns
    ''' -1 when no such tag holds the argument.
    ''' </summary>
    Public Function i_FindTagArgumentNameEnd(ByRef sHTML As String, ByRef iStart As Integer, ByRef sTag As String, ByRef sArgument As String) As Integer
        'find the end of the argument after the requested argument
        'e.g. find the end of input in sHTML = <input type="text" name="q" maxlength="12"> given iStat=1 and sTag="input" and sArgument="name"
        'Note TagName MUST NOT be case sensitive

        Dim iFoundTagNameEnd As Integer, iFoundArgumentNameEnd As Integer, iFirstCloseAngleBracket As Integer

        iFoundTagNameEnd = i_FindTagNameEnd(sHTML, iStart, sTag)

        Do While iFoundTagNameEnd > 0

            iFirstCloseAngleBracket = InStr(iFoundTagNameEnd, sHTML, ">", CompareMethod.Text)
            iFoundArgumentNameEnd = InStr(iFoundTagNameEnd, sHTML, sArgument, CompareMethod.Text)
            ' A missing ">" makes iFirstCloseAngleBracket 0, and no match can be below it. That
            ' tag is then skipped and the next one is tried from one character later.
            If iFoundArgumentNameEnd < iFirstCloseAngleBracket And iFoundArgumentNameEnd > 0 Then
                Return iFoundArgumentNameEnd + Len(sArgument)
            End If
            iFoundTagNameEnd = i_FindTagNameEnd(sHTML, iFoundTagNameEnd + 1, sTag)
        Loop

        Return -1

    End Function
    ''' <summary>
    ''' Visits each "&lt;" from iStart and asks s_TagName for its name, comparing it to sTag without
    ''' regard to case. On a match it searches for sTag again from just after the "&lt;", which
    ''' finds the name itself even after leading whitespace, and returns the position after it. For
    ''' "&lt;a href=x&gt;" and sTag "a" it returns 3. Closing tags such as "&lt;/a&gt;" get an empty
    ''' name from s_TagName and so never match. Returns -1 if no tag matches.
    ''' </summary>
    Public Function i_FindTagNameEnd(ByRef sHTML As String, ByRef iStart As Integer, ByRef sTag As String) As Integer
        'find the end of a tag of a given name (after the requested instance of it)
        'e.g. find the character just after "input" in sHTML = <input type="text" name="q" maxlength="12"> given iStart=1 and sTag="input"
        Dim iFoundTag As Integer, iEndTagStart As Integer
        iFoundTag = InStr(iStart, sHTML, "<", CompareMethod.Text)
        Do While iFoundTag > 0
            If s_TagName(iFoundTag, sHTML) = sTag Then      'Looks for html start tage <foundtag> within sHTML
                iEndTagStart = InStr(iFoundTag + 1, sHTML, sTag, CompareMethod.Text)
                Return iEndTagStart + Len(sTag) ' position just after the tag name in the start tag
            End If
            iFoundTag = InStr(iFoundTag + 1, sHTML, "<", CompareMethod.Text)
        Loop
        Return -1
    End Function
    ''' <summary>
    ''' iStart must point at a "&lt;". Spaces, CR and LF after it are skipped, then a run of
    ''' letters, digits, "-" and "_" is read. The run is returned at the first other character,
    ''' provided a "&gt;" occurs at or after that character. So "&lt; b&gt;" gives "b", while
    ''' "&lt;/a&gt;" gives "" because "/" ends an empty run. A name that runs to the end of the
    ''' string, or has no later "&gt;", also gives "".
    ''' </summary>
    Public Function s_TagName(ByRef iStart As Integer, ByRef sHTML As String) As String
        'gets the name of the tage starting with the '<' after iStart in sHTML
        Dim iCount As Integer, iInnerCount As Integer, sChar As String
        iCount = iStart + 1
        While iCount < Len(sHTML)
            sChar = Mid(sHTML, iCount, 1)
            If sChar = " " Or sChar = Chr(13) Or sChar = Chr(10) Or sChar = vbCrLf Then
                iCount = iCount + 1
            Else
                iInnerCount = iCount
                Do While iInnerCount <= Len(sHTML)
                    sChar = Mid(sHTML, iInnerCount, 1)
                    If sChar >= "a" And sChar <= "z" Or sChar >= "A" And sChar <= "Z" Or sChar = "-" Or sChar = "_" Or (sChar >= "0" And sChar <= "9") Then
                        iInnerCount = iInnerCount + 1
                    Else
                        If InStr(iInnerCount, sHTML, ">", CompareMethod.Text) > iCount Then
                            Return Mid(sHTML, iCount, iInnerCount - iCount)
                        Else
                            Return ""
                        End If
                    End If
                Loop
                Return ""
            End If
        End While
        Return ""
    End Function
    ''' <summary>
    ''' Looks for the first "=" at or after iStart and skips spaces, CR and LF. A value opened by a
    ''' quote runs to the next quote of the same kind and is returned without its quotes. An
    ''' unquoted value runs to the first space, quote, CR, LF or "&gt;". A value that reaches the
    ''' end of sHTML without its terminator gives "". Tracing "&lt;a href=x&gt;" from 8: "=" is at
    ''' 8, the value starts at 9, the "&gt;" at 10 ends it, and "x" is returned.
    ''' </summary>
    Public Function s_GetTagArgument(ByRef iStart As Integer, ByRef sHTML As String) As String
        'Given some sHTML and iStart which is the iStart of the position of the = sign after the name of an argument in it
        'Returns the value of an argument within an HTML tag, given iStart pointing to the equals sign in it
        'e.g. s_GetTagArgument(iStart,"<input type="hidden" name="action" value="query”>") if iStart was the position of the
        '= sign after value will return "query"

        Dim iFirstQuote As Integer, iSecondQuote As Integer, sChar As String, sNextChar As String

        ' InStr returns 0 when there is no "=", which makes iFirstQuote 1; the < 2 test catches
        ' exactly that case.
        iFirstQuote = InStr(iStart, sHTML, "=", CompareMethod.Text) + 1
        If iFirstQuote < 2 Then
            s_GetTagArgument = "" : Exit Function
        End If

        sChar = Mid(sHTML, iFirstQuote, 1)

        Do While (sChar = Chr(13) Or sChar = " " Or sChar = Chr(10) Or sChar = vbCrLf) And iFirstQuote < Len(sHTML)
            iFirstQuote = iFirstQuote + 1
            sChar = Mid(sHTML, iFirstQuote, 1)
        Loop

        iSecondQuote = iFirstQuote
        Select Case sChar
            Case Chr(34), "'"
                Do While iSecondQuote < Len(sHTML)
                    iSecondQuote = iSecondQuote + 1
                    sNextChar = Mid(sHTML, iSecondQuote, 1)
                    If sNextChar = sChar Then
                        Return Mid(sHTML, iFirstQuote + 1, iSecondQuote - iFirstQuote - 1)
                    End If
                Loop
            Case Else
                Do While iSecondQuote < Len(sHTML)
                    iSecondQuote = iSecondQuote + 1
                    sChar = Mid(sHTML, iSecondQuote, 1)
                    If sChar = " " Or sChar = "'" Or sChar = Chr(34) Or sChar = Chr(13) Or sChar = Chr(10) Or sChar = vbCrLf Or sChar = ">" Then
                        Return Mid(sHTML, iFirstQuote, iSecondQuote - iFirstQuote)
                    End If
                Loop
        End Select

        Return ""

    End Function


    ''' <summary>
    ''' Returns "" both when the tag or argument is not found and when the value is empty or
    ''' unterminated, so callers cannot tell these cases apart. iStart is passed on unchanged.
    ''' </summary>
    Public Function s_FindTagArgument(ByRef sHTML As String, ByRef iStart As Integer, ByRef sTag As String, ByRef sArgument As String) As String
        'finds a given argument in a given type of tag after the specified instance of that argument type in the HTML
        'e.g. finds query in sHTML = <input type="hidden" name="action" value="query"> given iStart=1 and sTag="input" and sArgument="value"
        Dim iArgumentNameEnd As Integer

        iArgumentNameEnd = i_FindTagArgumentNameEnd(sHTML, iStart, sTag, sArgument)
        If iArgumentNameEnd > 0 Then
            Return s_GetTagArgument(iArgumentNameEnd, sHTML)
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' Converts CR, LF and tab to spaces and commas to semicolons, then collapses runs of spaces
    ''' and trims one space from each end. For example, "a," then CRLF then " b" becomes "a; b".
    ''' </summary>
    Public Function s_CommaListFormat(ByRef sText As String) As String
        'returns equivalent string with commas replaced by semicolons and whitespace reduced to single spaces
        Dim sChar As String, sReturn As String, iCount As Integer

        Do While iCount < Len(sText)
            iCount = iCount + 1
            sChar = Mid(sText, iCount, 1)
            Select Case sChar
                Case Chr(13) & Chr(10), Chr(13), Chr(10), Chr(9)
                    sReturn = sReturn & " "
                Case "," : sReturn = sReturn & ";"
                Case Else : sReturn = sReturn & sChar
            End Select
        Loop
        ' Each pass removes the second space of the first double space, so a run of n spaces takes
        ' n - 1 passes. Afterwards no run is longer than one space, which is why a single trim at
        ' each end is enough.
        Do While InStr(sReturn, Chr(32) & Chr(32), CompareMethod.Text) > 0
            iCount = InStr(sReturn, Chr(32) & Chr(32), CompareMethod.Text)
            sReturn = Left$(sReturn, iCount) & Mid$(sReturn, iCount + 2)
        Loop
        If Left$(sReturn, 1) = " " Then sReturn = Mid$(sReturn, 2)
        If Right$(sReturn, 1) = " " Then sReturn = Left$(sReturn, Len(sReturn) - 1)
        s_CommaListFormat = sReturn
    End Function

    ''' <summary>
    ''' Each space, CR, LF and tab becomes its own "+", so two spaces give "++" and a CRLF also
    ''' gives "++". The listed punctuation becomes %XX codes, and every other character, including
    ''' non-ASCII ones, is copied unchanged.
    ''' </summary>
    Public Function s_URLEncode(ByRef sText As String) As String
        'returns equivalent string with only single spaces, tabs and newlines replaced by "+" (correct encoding for HTML POST query)
        Dim sChar As String, sReturn As String, iCount As Integer

        Do While iCount < Len(sText)
            iCount = iCount + 1
            sChar = Mid(sText, iCount, 1)
            Select Case sChar
                Case Chr(32), Chr(13) & Chr(10), Chr(13), Chr(10), Chr(9) : sReturn = sReturn & "+"
                Case "&" : sReturn = sReturn & "%26"
                Case "?" : sReturn = sReturn & "%3F"
                Case ":" : sReturn = sReturn & "%3A"
                Case "/" : sReturn = sReturn & "%2F"
                Case "\" : sReturn = sReturn & "%5C"
                Case "#" : sReturn = sReturn & "%23"
                ' "%" itself is encoded, so text that is already encoded gets encoded again: "%20"
                ' becomes "%2520".
                Case "%" : sReturn = sReturn & "%25"
                Case "(" : sReturn = sReturn & "%28"
                Case ")" : sReturn = sReturn & "%29"
                Case "+" : sReturn = sReturn & "%2B"
                Case "=" : sReturn = sReturn & "%3D"
                Case "'" : sReturn = sReturn & "%27"
                Case Chr(34) : sReturn = sReturn & "%22"
                Case "!" : sReturn = sReturn & "%21"
                Case "." : sReturn = sReturn & "%2E"
                Case "," : sReturn = sReturn & "%2C"
                Case "~" : sReturn = sReturn & "%7E"
                Case Else : sReturn = sReturn & sChar
            End Select
        Loop
        s_URLEncode = sReturn
    End Function

    Public Function s_ChopTarget(ByRef sURL As String) As String
        ' returns equivalent string with whitespace at the ends chopped off
        Dim sChar As String

        If InStr(sURL, "#", CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(sURL, "#", CompareMethod.Text) - 1)
        End If


        Dim bReachedNonSpaceChar As Boolean = False

        While Len(sURL) > 0 And Not bReachedNonSpaceChar
            sChar = Left$(sURL, 1)
            Select Case sChar
                Case " ", Chr(13) & Chr(10), Chr(13), Chr(10), Chr(9) : sURL = Mid$(sURL, 2)
                Case Else : bReachedNonSpaceChar = True
            End Select
        End While

        bReachedNonSpaceChar = False

        While Len(sURL) > 0 And Not bReachedNonSpaceChar
            sChar = Right$(sURL, 1)
            Select Case sChar
                Case " ", Chr(13) & Chr(10), Chr(13), Chr(10), Chr(9) : sURL = Left$(sURL, Len(sURL) - 1)
                Case Else : bReachedNonSpaceChar = True
            End Select
        End While


        If InStr(sURL, Chr(13), CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(sURL, Chr(13), CompareMethod.Text) - 1)
        End If
        If InStr(sURL, Chr(10), CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(sURL, Chr(10), CompareMethod.Text) - 1)
        End If
        If InStr(sURL, vbCrLf, CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(sURL, vbCrLf, CompareMethod.Text) - 1)
        End If
        If InStr(sURL, Chr(9), CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(sURL, Chr(9), CompareMethod.Text) - 1)
        End If
        s_ChopTarget = sURL
    End Function

    ''' <summary>
    ''' Scans backwards for the last "." and returns what follows it, or "" when there is no dot. A
    ''' dot in a folder name is found when the file has none: "c:\a.b\file" gives "b\file".
    ''' </summary>
    Public Function s_FileType(ByRef sFileName As String) As String
        'returns filetype eg txt from c:\folder\file.txt
        Dim iCount As Integer
        For iCount = Len(sFileName) To 1 Step -1
            If Mid$(sFileName, iCount, 1) = "." Then
                Return Mid$(sFileName, iCount + 1)
            End If
        Next iCount
        Return ""
    End Function


    Public Function s_RationaliseURL(ByVal sURL As String) As String

        'Normalises slashes, relative path segments and stray characters in sURL

        Dim iCount As Integer, iFinalChopStart As Integer, iDotDotStart As Integer

        ' Only the first backslash search covers the whole string; later searches start at
        ' position 8.
        iCount = InStr(sURL, Chr(92), CompareMethod.Text)
        Do While iCount > 0
            sURL = Left$(sURL, iCount - 1) & "/" & Mid$(sURL, iCount + 1)
            iCount = InStr(8, sURL, "\", CompareMethod.Text)
        Loop
        iDotDotStart = InStr(8, sURL, "/../", CompareMethod.Text)
        Do While iDotDotStart > 0
            iFinalChopStart = 0
            iCount = InStr(8, sURL, "/", CompareMethod.Text)
            Do While iCount < iDotDotStart
                iFinalChopStart = iCount
                iCount = InStr(iCount + 2, sURL, "/", CompareMethod.Text)
            Loop
            If iFinalChopStart = 0 Then
                Return ""
            Else
                sURL = Left$(sURL, iFinalChopStart) & Mid$(sURL, iDotDotStart + 4)
            End If
            iDotDotStart = InStr(8, sURL, "/../", CompareMethod.Text)
        Loop

        iCount = InStr(8, sURL, "/./", CompareMethod.Text)
        Do While iCount > 0
            sURL = Left$(sURL, iCount) & Mid$(sURL, iCount + 3)
            iCount = InStr(8, sURL, "/./", CompareMethod.Text)
        Loop
        iCount = InStr(8, sURL, "/.", CompareMethod.Text)
        Do While iCount = Len(sURL) - 1
            sURL = Left$(sURL, iCount)
            iCount = -4
        Loop

        iCount = InStr(8, sURL, "./", CompareMethod.Text)
        Do While iCount > 0
            sURL = Left$(sURL, iCount - 1) & Mid$(sURL, iCount + 1)
            iCount = InStr(8, sURL, "./", CompareMethod.Text)
        Loop
        iCount = InStr(8, sURL, "//", CompareMethod.Text)
        Do While iCount > 0
            sURL = Left$(sURL, iCount) & Mid$(sURL, iCount + 2)
            iCount = InStr(8, sURL, "//", CompareMethod.Text)
        Loop
        If InStr(8, sURL, ">", CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(8, sURL, ">", CompareMethod.Text) - 1)
        End If
        If InStr(8, sURL, "<", CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(8, sURL, "<", CompareMethod.Text) - 1)
        End If
        ' Only the first "%7E", in either case, is decoded to "~".
        If InStr(sURL, "%7E", CompareMethod.Text) > 0 Then
            sURL = Left$(sURL, InStr(sURL, "%7E", CompareMethod.Text) - 1) & "~" & Mid$(sURL, InStr(sURL, "%7E", CompareMethod.Text) + 3)
        End If
        If InStr(4, s_GetHostFromURL(sURL), ":80", CompareMethod.Text) = Len(s_GetHostFromURL(sURL)) - 2 Then
            'this is to cover for the fact that some older browsers return :80 at the end of the path when it hasn't been specified in the href
            iCount = InStr(8, sURL, ":80", CompareMethod.Text)
            If iCount > 0 Then
                sURL = Left$(sURL, iCount - 1) & Mid$(sURL, iCount + 3)
            End If
        End If
        ' Every space is removed, not only those at the ends.
        While InStr(sURL, " ", CompareMethod.Text) > 0
            sURL = Left$(sURL, InStr(sURL, " ", CompareMethod.Text) - 1) & Mid$(sURL, InStr(sURL, " ", CompareMethod.Text) + 1)
        End While
        Return sURL
    End Function

    ''' <summary>
    ''' Finds the first sTag regardless of case, skips the spaces after it, and returns the text up
    ''' to the next CRLF, or to the end of sHeader when no CRLF follows. For "X:  v" with sTag "X:",
    ''' the value starts at 5 after two spaces and "v" is returned. Returns "" when sTag is absent.
    ''' </summary>
    Public Function s_GetHeaderArgument(ByRef sHeader As String, ByRef sTag As String) As String
        'Returns the argument after the first sTag in sHeader
        'eg returns "www.google.com/" given inputs of "HTTP/1.0 302 Found"+CrLf+"Location: www.google.com/"+CrLf and "Location: "


        On Error Resume Next
        Dim iStart As Integer, iEnd As Integer
        iStart = InStr(sHeader, sTag, CompareMethod.Text)
        If iStart < 1 Then
            s_GetHeaderArgument = ""
            Exit Function
        End If
        iStart = iStart + Len(sTag)
        iEnd = InStr(iStart, sHeader, vbCrLf, CompareMethod.Text)
        ' InStr gives 0 when no CRLF follows, which is below iStart, so the value then runs to the
        ' end.
        If iEnd < iStart Then
            iEnd = Len(sHeader) + 1
        End If
        Do While iStart < Len(sHeader) And Mid(sHeader, iStart, 1) = " "
            iStart = iStart + 1
        Loop
        s_GetHeaderArgument = Mid(sHeader, iStart, iEnd - iStart)
    End Function

    ''' <summary>
    ''' Pads the input to a multiple of three characters and turns each three-character group into a
    ''' 24-character string of "0" and "1" by subtracting powers of two from each character code.
    ''' That string is read back in four 6-character pieces, and the last iPad output characters are
    ''' replaced with "=". sOriginalString is ByRef and is both padded and consumed three characters
    ''' per group, so a variable passed in ends the call empty. An empty input runs no group and
    ''' returns the unassigned result, Nothing.
    ''' </summary>
    Public Function s_DorrariaEncodeBase64(ByRef sOriginalString As String) As String
        'Base64 encoding
        Dim binstr As String
        Dim CurByte As Integer
        Dim B6CharNum As Double
        Dim iCount As Integer
        Dim jCount As Integer
        Dim sBase64Encoded As String
        ' A short final group is filled by appending zero characters to the input itself. The
        ' output characters that come only from them are then replaced by "=". For example "ab"
        ' encodes as "YWI=".
        Dim iPad As Integer = (3 - Len(sOriginalString) Mod 3) Mod 3
        Select Case Len(sOriginalString) Mod 3
            Case 1 : sOriginalString = sOriginalString & Chr(0) & Chr(0)
            Case 2 : sOriginalString = sOriginalString & Chr(0)
        End Select

        ' After padding, the length is a multiple of three, so the / division here is exact and
        ' gives the number of groups.
        For iCount = 1 To Len(sOriginalString) / 3
            binstr = ""

            ' Each byte loop starts at 2^7, so it yields exactly eight digits for codes 0 to 255:
            ' "a" (97) gives "01100001".
            CurByte = Asc(Left$(sOriginalString, 1))
            For jCount = 7 To 0 Step -1
                If 2 ^ jCount <= CurByte Then
                    binstr = binstr + "1"
                    CurByte = CurByte - 2 ^ jCount
                Else
                    binstr = binstr + "0"
                End If
            Next jCount

            CurByte = Asc(Mid$(sOriginalString, 2, 1))
            For jCount = 7 To 0 Step -1
                If 2 ^ jCount <= CurByte Then
                    binstr = binstr + "1"
                    CurByte = CurByte - 2 ^ jCount
                Else
                    binstr = binstr + "0"
                End If
            Next jCount

            CurByte = Asc(Mid$(sOriginalString, 3, 1))
            For jCount = 7 To 0 Step -1
                If 2 ^ jCount <= CurByte Then
                    binstr = binstr + "1"
                    CurByte = CurByte - 2 ^ jCount
                Else
                    binstr = binstr + "0"
                End If
            Next jCount
            ' jCount takes the values 1, 7, 13 and 19, the starts of the four 6-digit pieces.
            For jCount = 1 To 19 Step 6
                B6CharNum = Val(Mid$(binstr, jCount, 6))
                Select Case B6CharNum
                    Case 0 : sBase64Encoded = sBase64Encoded & "A"
                    Case 1 : sBase64Encoded = sBase64Encoded & "B"
                    Case 10 : sBase64Encoded = sBase64Encoded & "C"
                    Case 11 : sBase64Encoded = sBase64Encoded & "D"
                    Case 100 : sBase64Encoded = sBase64Encoded & "E"
                    Case 101 : sBase64Encoded = sBase64Encoded & "F"
                    Case 110 : sBase64Encoded = sBase64Encoded & "G"
                    Case 111 : sBase64Encoded = sBase64Encoded & "H"
                    Case 1000 : sBase64Encoded = sBase64Encoded & "I"
                    Case 1001 : sBase64Encoded = sBase64Encoded & "J"
                    Case 1010 : sBase64Encoded = sBase64Encoded & "K"
                    Case 1011 : sBase64Encoded = sBase64Encoded & "L"
                    Case 1100 : sBase64Encoded = sBase64Encoded & "M"
                    Case 1101 : sBase64Encoded = sBase64Encoded & "N"
                    Case 1110 : sBase64Encoded = sBase64Encoded & "O"
                    Case 1111 : sBase64Encoded = sBase64Encoded & "P"
                    Case 10000 : sBase64Encoded = sBase64Encoded & "Q"
                    Case 10001 : sBase64Encoded = sBase64Encoded & "R"
                    Case 10010 : sBase64Encoded = sBase64Encoded & "S"
                    Case 10011 : sBase64Encoded = sBase64Encoded & "T"
                    Case 10100 : sBase64Encoded = sBase64Encoded & "U"
                    Case 10101 : sBase64Encoded = sBase64Encoded & "V"
                    Case 10110 : sBase64Encoded = sBase64Encoded & "W"
                    Case 10111 : sBase64Encoded = sBase64Encoded & "X"
                    Case 11000 : sBase64Encoded = sBase64Encoded & "Y"
                    Case 11001 : sBase64Encoded = sBase64Encoded & "Z"
                    Case 11010 : sBase64Encoded = sBase64Encoded & "a"
                    Case 11011 : sBase64Encoded = sBase64Encoded & "b"
                    Case 11100 : sBase64Encoded = sBase64Encoded & "c"
                    Case 11101 : sBase64Encoded = sBase64Encoded & "d"
                    Case 11110 : sBase64Encoded = sBase64Encoded & "e"
                    Case 11111 : sBase64Encoded = sBase64Encoded & "f"
                    Case 100000 : sBase64Encoded = sBase64Encoded & "g"
                    Case 100001 : sBase64Encoded = sBase64Encoded & "h"
                    Case 100010 : sBase64Encoded = sBase64Encoded & "i"
                    Case 100011 : sBase64Encoded = sBase64Encoded & "j"
                    Case 100100 : sBase64Encoded = sBase64Encoded & "k"
                    Case 100101 : sBase64Encoded = sBase64Encoded & "l"
                    Case 100110 : sBase64Encoded = sBase64Encoded & "m"
                    Case 100111 : sBase64Encoded = sBase64Encoded & "n"
                    Case 101000 : sBase64Encoded = sBase64Encoded & "o"
                    Case 101001 : sBase64Encoded = sBase64Encoded & "p"
                    Case 101010 : sBase64Encoded = sBase64Encoded & "q"
                    Case 101011 : sBase64Encoded = sBase64Encoded & "r"
                    Case 101100 : sBase64Encoded = sBase64Encoded & "s"
                    Case 101101 : sBase64Encoded = sBase64Encoded & "t"
                    Case 101110 : sBase64Encoded = sBase64Encoded & "u"
                    Case 101111 : sBase64Encoded = sBase64Encoded & "v"
                    Case 110000 : sBase64Encoded = sBase64Encoded & "w"
                    Case 110001 : sBase64Encoded = sBase64Encoded & "x"
                    Case 110010 : sBase64Encoded = sBase64Encoded & "y"
                    Case 110011 : sBase64Encoded = sBase64Encoded & "z"
                    Case 110100 : sBase64Encoded = sBase64Encoded & "0"
                    Case 110101 : sBase64Encoded = sBase64Encoded & "1"
                    Case 110110 : sBase64Encoded = sBase64Encoded & "2"
                    Case 110111 : sBase64Encoded = sBase64Encoded & "3"
                    Case 111000 : sBase64Encoded = sBase64Encoded & "4"
                    Case 111001 : sBase64Encoded = sBase64Encoded & "5"
                    Case 111010 : sBase64Encoded = sBase64Encoded & "6"
                    Case 111011 : sBase64Encoded = sBase64Encoded & "7"
                    Case 111100 : sBase64Encoded = sBase64Encoded & "8"
                    Case 111101 : sBase64Encoded = sBase64Encoded & "9"
                    Case 111110 : sBase64Encoded = sBase64Encoded & "+"
                    Case 111111 : sBase64Encoded = sBase64Encoded & "/"
                End Select
            Next jCount
            sOriginalString = Mid$(sOriginalString, 4)
        Next iCount
        ' iPad was computed before padding changed the length: it is 1 when the length left a
        ' remainder of 2, and 2 when it left a remainder of 1.
        If iPad > 0 Then
            sBase64Encoded = Left$(sBase64Encoded, Len(sBase64Encoded) - iPad) & New String("="c, iPad)
        End If
        Return sBase64Encoded
    End Function


    ''' <summary>
    ''' Same steps as sGetDomain, applied to a local copy so the ByRef argument is not changed.
    ''' </summary>
    Public Function s_GetDomain(ByRef sURL As String) As String

        Dim sDomain As String

        sDomain = sURL

        If Left$(sDomain, 7) = "http://" Then
            sDomain = Mid$(sDomain, 8)
        End If

        If InStr(sDomain, "/", CompareMethod.Text) > 0 Then
            sDomain = Left$(sDomain, InStr(sDomain, "/", CompareMethod.Text) - 1)
        End If

        If InStr(sDomain, " ", CompareMethod.Text) > 0 Then
            sDomain = ""
        End If

        If InStr(sDomain, "\", CompareMethod.Text) > 0 Then
            sDomain = ""
        End If

        If Left(sDomain, 1) = "." Then
            sDomain = "www" & sDomain
        End If

        Return sDomain

    End Function


    ''' <summary>
    ''' Same rules and return codes as i_ValidateDomainOld2, step for step.
    ''' </summary>
    Public Function i_ValidateDomain_old(ByRef sDomain As String) As Integer

        Dim bLastWasDot As Integer, iCount As Integer
        Dim iValidReturn As Integer, iInvalidReturn As Integer, sChar As String, iReturn As Integer
        Dim iAtCount As Integer, iColonCount As Integer
        iValidReturn = 0 : iInvalidReturn = 4
        iReturn = iValidReturn
        If Len(sDomain) < 4 Then
            Return iInvalidReturn
        End If
        If Left$(sDomain, 1) = "." Then iReturn = 1
        For iCount = 1 To Len(sDomain)
            sChar = Mid$(sDomain, iCount, 1)
            If (sChar >= "0" And sChar <= "9") Or (sChar >= "a" And sChar <= "z") Or (sChar >= "A" And sChar <= "Z") Or sChar = "-" Then
                bLastWasDot = 0
            ElseIf sChar = ":" Then
                bLastWasDot = 0
                iColonCount += 1
                If iCount = 1 Then iReturn = 4
                If iCount = Len(sDomain) Then iReturn = 4
            ElseIf sChar = "@" Then
                bLastWasDot = 0
                iAtCount += 1
                If iCount = 1 Then iReturn = 4
                If iCount = Len(sDomain) Then iReturn = 4
            ElseIf sChar = "." Then
                If bLastWasDot = 1 Then
                    Return iInvalidReturn
                End If
                bLastWasDot = 1
            Else
                Return iInvalidReturn
            End If
        Next iCount
        If iAtCount > 1 Then iReturn = 4
        If iAtCount = 1 And iColonCount = 0 Then iReturn = 4
        If iColonCount > 2 Then iReturn = 4
        If iColonCount = 2 And iAtCount = 0 Then iReturn = 4
        If Left$(sDomain, 1) = "-" Then iReturn = 4
        If Right$(sDomain, 1) = "-" Then iReturn = 4
        Return iReturn
    End Function


    Public Function s_DownDirectory(ByVal sURL As String) As String

        Dim iCount As Integer, iLength As Integer

        iLength = Len(sURL)
        If Right$(sURL, 1) = "/" Then iLength = iLength - 1
        For iCount = iLength To 1 Step -1
            If Mid$(sURL, iCount, 1) = "/" Then
                sURL = Left$(sURL, iCount)
                Exit For
            End If
        Next iCount

        If Len(sURL) > 9 Then Return sURL Else Return ""

    End Function


    ''' <summary>
    ''' True when any character has a code below 33, that is a space or a control character; an
    ''' empty string gives False.
    ''' </summary>
    Public Function b_IllegalCharacters(ByRef sURL As String) As Boolean
        Dim iCount As Integer
        For iCount = 1 To Len(sURL)
            If Asc(Mid$(sURL, iCount, 1)) < 33 Then
                Return True
            End If
        Next iCount
        Return False
    End Function

    Public Function s_GetFullURL(ByRef sShortURL As String) As String
        If Mid$(sShortURL, 1, 1) = "." Then
            Return "http://www" & sShortURL
        Else
            Return "http://" & sShortURL
        End If
    End Function
    Public Function s_GetPartialURL(ByRef sFullURL As String) As String
        If sFullURL.IndexOf("http://www.") = 0 Then
            Return sFullURL.Substring(10)
        Else
            Return sFullURL.Substring(7)
        End If
    End Function
    ''' <summary>
    ''' Hands sURL to Process.Start and shows a message box instead of letting any exception escape.
    ''' </summary>
    Public Sub OpenPageInBrowser(ByRef sURL As String)
        Try
            Process.Start(sURL)
        Catch ex As Exception
            MessageBox.Show("Unable to open link" & sURL)
        End Try
    End Sub
    ''' <summary>
    ''' Marks the link as visited first, then opens sLink, or the label's Text when sLink is empty.
    ''' A failure shows the exception message instead of propagating.
    ''' </summary>
    Public Sub ActivateLinkLabelLink(ByRef lklLinkLabel As System.Windows.Forms.LinkLabel, Optional ByRef sLink As String = "")
        lklLinkLabel.LinkVisited = True
        If sLink <> "" Then
            Try
                System.Diagnostics.Process.Start(sLink)
            Catch ex As Exception
                MessageBox.Show("Unable to open link " & sLink & vbNewLine & ex.Message)
            End Try
        Else
            Try
                System.Diagnostics.Process.Start(lklLinkLabel.Text)
            Catch ex As Exception
                MessageBox.Show("Unable to open link " & lklLinkLabel.Text & vbNewLine & ex.Message)
            End Try
        End If
    End Sub

    'Keeps only letters, digits, whitespace and common punctuation of Twitter messages to be used as keywords
    Public Function s_CleanTextFromNonASCII(ByRef sText As String) As String
        Dim iCount As Integer, iLength As Integer
        Dim sChar As String, sReturn As String

        sReturn = ""

        If sText Is Nothing Then
            Return ""
        End If

        iLength = sText.Length - 1

        For iCount = 0 To iLength
            sChar = sText.Substring(iCount, 1)
            ' Keeps each character that matches one of the listed ranges or characters and drops
            ' the rest; Nothing gives "". Select Case compares under Option Compare Text, so the
            ' ranges "a" To "z" and "A" To "Z" follow that text ordering rather than raw character
            ' codes.
            Select Case sChar
                Case "a" To "z", "A" To "Z", "0" To "9", " ", Chr(13), Chr(10), " ", ",", ".", ":", ";", "&", "'", "!", "?", "(", ")", "[", "]", ChrW(163), "$", "-", "=", "%", "#", "@", "_", "|"
                    sReturn = sReturn & sChar
            End Select
        Next iCount

        Return sReturn

    End Function

    ''' <summary>
    ''' Counts every tab in the input, wherever it is, and returns that many tabs, so text with two
    ''' tabs anywhere gives a string of two tabs. A Nothing argument makes .Length throw
    ''' NullReferenceException.
    ''' </summary>
    Public Function s_MakeTextWithSameNumberOfTabs(ByRef sTextWithTabs As String) As String

        Dim sReturn As String = ""
        Dim iTab As Integer, iPosition As Integer

        For iPosition = 0 To sTextWithTabs.Length - 1
            If sTextWithTabs.Substring(iPosition, 1) = vbTab Then
                iTab = iTab + 1
            End If
        Next iPosition

        For iPosition = 1 To iTab
            sReturn = sReturn & vbTab
        Next iPosition

        Return sReturn

    End Function

    ''' <summary>
    ''' CRLF pairs are replaced first so each becomes one space; lone CR, LF and tab are replaced
    ''' afterwards. So "a", CRLF, "b" gives "a b" rather than "a  b". Each InStr check only skips a
    ''' Replace that would change nothing.
    ''' </summary>
    Public Function s_ConvertWhiteSpaceToSpace(ByVal sText As String) As String
        If InStr(sText, Chr(13) & Chr(10), CompareMethod.Text) > 0 Then
            sText = Replace(sText, Chr(13) & Chr(10), " ", 1, -1, CompareMethod.Text)
        End If
        If InStr(sText, Chr(13), CompareMethod.Text) > 0 Then
            sText = Replace(sText, Chr(13), " ", 1, -1, CompareMethod.Text)
        End If
        If InStr(sText, Chr(10), CompareMethod.Text) > 0 Then
            sText = Replace(sText, Chr(10), " ", 1, -1, CompareMethod.Text)
        End If
        If InStr(sText, Chr(9), CompareMethod.Text) > 0 Then
            sText = Replace(sText, Chr(9), " ", 1, -1, CompareMethod.Text)
        End If
        Return sText
    End Function

    Public Function s_CleanTextToGoInHTMLQuotes(ByRef sText As String) As String
        'Replaces characters that would break an HTML attribute value with spaces
        Dim iCount As Integer, iLength As Integer
        Dim sChar As String, sReturn As String

        sReturn = ""

        If sText Is Nothing Then
            Return ""
        End If

        iLength = sText.Length - 1

        For iCount = 0 To iLength
            sChar = sText.Substring(iCount, 1)
            Select Case sChar
                ' Each listed character becomes a space, "/" included, so "a/b" gives "a b".
                Case Chr(13), Chr(10), vbTab, "^", Chr(34), "<", ">", "/"
                    sReturn = sReturn & " "
                Case Else
                    sReturn = sReturn & sChar
            End Select
        Next iCount

        If sReturn = "" Then
            Return ""
        End If

        ' Runs after the character scan and turns each "&amp;" into "&".
        If sReturn.IndexOf("&amp;") >= 0 Then
            sReturn = sReturn.Replace("&amp;", "&")
        End If

        ' A single Replace pass halves runs of spaces, so four spaces become two.
        If sReturn.IndexOf("  ") >= 0 Then
            sReturn = sReturn.Replace("  ", " ")
        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Splits the text after the first "?" on "&amp;", then splits each pair at its first "=". So
    ''' "p?a=1&amp;b" fills sKeys with "a" and "b", fills sValues with "1" and Nothing, and sets
    ''' iLastPair to 1. iLastPair is the upper bound of the arrays, one less than the number of
    ''' pairs. A pair like "a=b=c" gives key "a" and value "b=c", and nothing is URL-decoded.
    ''' </summary>
    Public Sub GetQueryParameters(ByRef sURL As String, ByRef sKeys() As String, ByRef sValues() As String, ByRef iLastPair As Integer)
        'fills sKeys() and sValues() with the pairs after the ? in sURL; Returns iLastPair = number of pairs
        Dim sQuery As String, sPairs() As String, iEquals As Integer, iCount As Integer
        Dim iQuestion As Integer = sURL.IndexOf("?")
        ' No "?" (IndexOf gives -1), or a "?" as the first character, gives -1 and leaves both
        ' arrays as they were. A "?" at the end yields one empty pair, so iLastPair is 0 with an
        ' empty key.
        If iQuestion <= 0 OrElse iQuestion = sURL.Length Then
            iLastPair = -1 : Exit Sub
        End If      'can't activate if no parameters after ?
        sQuery = sURL.Substring(iQuestion + 1)
        sPairs = sQuery.Split("&")
        iLastPair = UBound(sPairs)
        ' ReDim without Preserve creates fresh arrays, so values from earlier calls are discarded
        ' and pairs without "=" keep a Nothing value.
        ReDim sKeys(iLastPair)
        ReDim sValues(iLastPair)
        For iCount = 0 To iLastPair
            iEquals = sPairs(iCount).IndexOf("=")
            If iEquals < 0 Then sKeys(iCount) = sPairs(iCount) : Continue For
            sKeys(iCount) = sPairs(iCount).Substring(0, iEquals)
            sValues(iCount) = sPairs(iCount).Substring(iEquals + 1)
        Next iCount
    End Sub

End Module
