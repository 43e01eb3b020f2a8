' Finds a country, age and gender for each user (feed) of the active project and keeps them in the
' global per-feed arrays sgFeedCountry, igFeedAge and igFeedGender, indexed 1 to igFeedCount. Each
' file-based pass builds a trie of the project's usernames with GetTrieOfUsersInProject, reads a
' tab-delimited user information file after its header line, looks each username up in the trie
' and maps the trie position to a feed index through iUsersId. Countries come from the saved user
' files or a Twitter lookup and can be written into rssindex.txt as an extra column. Ages and
' genders are parsed from profile text, which must be loaded into sgFeedDescription before ages
' are detected. Menu handlers also list the most frequent vocabulary terms and replace countries
' with other user labels.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads countries saved in the V2-layout user file and, only if none of them matches a project
    ''' user, offers to fetch countries from Twitter. Afterwards every user still without a country
    ''' is set to "None" and appended to that file, so later runs treat it as already checked. The
    ''' menu item is disabled at the start and this method does not enable it again.
    ''' </summary>
    Private Sub GetCountriesOfUsersV2()
        mnuGetCountriesOfUsers.Enabled = False

        ' sMozdehUserInfoFile is read for saved results and appended to;
        ' sMozdehProjectUserInfoFile is overwritten by each Twitter lookup and then read with the
        ' V1 layout, with the username in column 0 and the country in column 1.
        Dim sMozdehUserInfoFile As String = sgRSSDataFolder & sgActiveProject & "Twitter2UserInfo.txt"
        Dim sMozdehProjectUserInfoFile As String = sgRSSDataFolder & sgActiveProject & "TwitterUserInfoFile.txt"

        Me.Text = "Sorting " & igFeedCount & " users"
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Dim sUsers() As String = Nothing
        Dim iUsersLessPtr() As Integer = Nothing
        Dim iUsersMorePtr() As Integer = Nothing
        Dim iUsersId() As Integer = Nothing
        Dim iUsersCount As Integer
        ' GetTrieOfUsersInProject fills these parallel arrays ByRef; they are reused by every
        ' lookup below, and iUsersId turns a trie position into a feed index for sgFeedCountry.
        GetTrieOfUsersInProject(sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount)
        ' An iUsersCount below 1 means the project has no users, so the cursor is restored and the
        ' method stops with the menu item still disabled.
        If iUsersCount < 1 Then Me.Cursor = System.Windows.Forms.Cursors.Default : Exit Sub

        Me.Text = "Checking " & iUsersCount & " users for countries previously found"
        System.Windows.Forms.Application.DoEvents()

        ' Sets sgFeedCountry for each matched line and returns the number of matched lines, or 0
        ' when the file does not exist.
        Dim iUsersMatched As Integer = i_PopulateUserCountriesFromMozdehFileV2(sMozdehUserInfoFile, sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount, Me)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Any saved match skips the online step entirely, so users missing from a partly filled
        ' file are left with an empty country rather than being looked up. Since iUsersMatched is
        ' 0 inside this block, the estimate covers all users at 200,000 users an hour: 50,000
        ' users gives 50000 / 200000, shown as "0.250" hours.
        If iUsersMatched = 0 Then
            Dim iCheck As Integer = MsgBox("This will probably take " & VB.Format((iUsersCount - iUsersMatched) / 200000, "0.000") & " hours for the " & iUsersCount - iUsersMatched & " users out of " & iUsersCount & " not previously found (may be missing). Do it anyway?" & vbCrLf & "No: only use saved results; Cancel: give up.", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1)

            If iCheck = MsgBoxResult.Yes Then

                Me.Text = "Finding user countries from Twitter for " & iUsersCount - iUsersMatched & " users not checked before"
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()

                ' b_GetUserCountriesFromTwitter returns True when there was nothing to fetch or
                ' the lookup succeeded, having then applied the results itself; on False the saved
                ' file is read again so the countries stored in it are applied.
                If Not b_GetUserCountriesFromTwitter(sMozdehProjectUserInfoFile, sMozdehUserInfoFile, sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount) Then
                    i_PopulateUserCountriesFromMozdehFileV2(sMozdehUserInfoFile, sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount, Me)

                End If

                ' Append mode keeps the saved results. Each user still without a country is marked
                ' "None" in memory and written as its URL followed by a tab, so
                ' b_GetUserCountriesFromTwitter, which only collects empty countries, skips it
                ' next time.
                Dim swOut As New System.IO.StreamWriter(sMozdehUserInfoFile, True, System.Text.Encoding.UTF8)

                For i As Integer = 1 To igFeedCount
                    If sgFeedCountry(i) = "" Then
                        sgFeedCountry(i) = "None"
                        swOut.WriteLine(sgFeedURL(i) & vbTab)
                    End If
                Next i
                swOut.Close()

            ElseIf iCheck = MsgBoxResult.No Then
                'nothing, use the file countries
            Else
                ' Cancel leaves straight away, so the window title keeps the progress text shown
                ' before the question.
                Exit Sub
            End If
        End If

        Me.Text = iUsersCount & " users checked online"
        Me.Cursor = System.Windows.Forms.Cursors.Default
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Rewrites rssindex.txt from a backup of itself, appending the feed's country as a sixth
    ''' tab-separated field to each line that has exactly five fields; all other lines are copied
    ''' unchanged. Column 0 holds the feed number and column 1 its URL, and the URL is checked so
    ''' that a line gets the country of the feed it really describes.
    ''' </summary>
    Private Sub SaveRSSIndexWithCountries()
        Dim sFilename As String = sgRSSDataFolder & sgActiveProject & "\rssindex.txt"
        Dim sOldFilename As String
        ' The backup helper moves the index away and sets sOldFilename, which is then read while
        ' the new index is written under the original name.
        BackupMoveFileToNextFreeFilename(sFilename, sOldFilename)
        System.Windows.Forms.Application.DoEvents()

        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(sOldFilename)
        Dim swOut As IO.StreamWriter = New IO.StreamWriter(sFilename)

        Dim sLine As String = sr.ReadLine
        Do Until sLine Is Nothing
            Dim cLines() As String = sLine.Split(vbTab)
            ' Only five-field lines are labelled; a line that already has a country field has six
            ' and is copied as it is, so running this twice does not add a second country.
            If UBound(cLines) = 4 Then
                ' A line whose processing throws is dropped by the empty Catch and is not written
                ' to the new index.
                Try
                    Dim i As Integer = Val(cLines(0))
                    ' A feed number outside 1 to igFeedCount skips the URL check and fails the
                    ' test below, so the line is written without a country.
                    If (i > 0 And i <= igFeedCount) Then
                        ' When the numbered feed's URL differs, the neighbours i - 1 and i + 1 are
                        ' tried before a full scan. Example: a line "12<tab>url" whose URL is now
                        ' sgFeedURL(11) gets i = 11 and the country of feed 11.
                        If cLines(1) <> sgFeedURL(i) Then
                            If ((i > 0) AndAlso (cLines(1) = sgFeedURL(i - 1))) Then
                                i = i - 1
                            ElseIf ((i < igFeedCount) AndAlso (cLines(1) = sgFeedURL(i + 1))) Then
                                i = i + 1
                            Else
                                'find the right URL in the list
                                i = -1
                                ' Linear search over all feeds; if no URL matches, i stays -1 and
                                ' the line is written without a country.
                                For j As Integer = 1 To igFeedCount
                                    If cLines(1) = sgFeedURL(j) Then
                                        i = j
                                        Exit For
                                    End If
                                Next j
                            End If
                        End If
                    End If

                    If (i > 0 And i <= igFeedCount) Then
                        swOut.WriteLine(sLine & vbTab & sgFeedCountry(i))
                    Else
                        swOut.WriteLine(sLine)
                    End If
                Catch ex As Exception
                End Try

            Else
                swOut.WriteLine(sLine)
            End If
            sLine = sr.ReadLine
        Loop

        sr.Close()

        swOut.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds rssindex.txt from its former copy, trusting the feed number in column 0 without
    ''' checking URLs, so it needs an index whose numbering still matches the loaded feeds.
    ''' Five-field lines gain the country as a sixth field. Lines with six or more fields have field
    ''' 5 overwritten in place and are written through SaveArrayToFile, so repeated saves of
    ''' replaced labels update one country column instead of adding more.
    ''' </summary>
    Private Sub UpdateRSSIndexWithCountries()
        Dim sFilename As String = sgRSSDataFolder & sgActiveProject & "\rssindex.txt"
        Dim sOldFilename As String = sgRSSDataFolder & sgActiveProject & "\rssindexFormer.txt"
        ' The current index is moved out of the way to sOldFilename by the helper and read back
        ' from there while the new one is written.
        MoveFileToNextFreeFilename(sFilename, sOldFilename)

        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(sOldFilename)
        Dim swOut As IO.StreamWriter = New IO.StreamWriter(sFilename)

        Dim sLine As String = sr.ReadLine
        Dim cLines() As String
        Dim iFeed As Integer
        Do Until sLine Is Nothing
            cLines = sLine.Split(vbTab)
            If UBound(cLines) = 4 Then
                iFeed = Val(cLines(0))
                If iFeed > 0 And iFeed <= igFeedCount Then
                    swOut.WriteLine(sLine & vbTab & sgFeedCountry(iFeed))
                Else
                    swOut.WriteLine(sLine)
                End If
            ElseIf UBound(cLines) >= 4 Then
                iFeed = Val(cLines(0))
                If iFeed > 0 And iFeed <= igFeedCount Then cLines(5) = sgFeedCountry(iFeed)
                SaveArrayToFile(cLines, swOut)
            Else
                swOut.WriteLine(sLine)
            End If

            sLine = sr.ReadLine
        Loop

        sr.Close()

        swOut.Close()

    End Sub

    ''' <summary>
    ''' Gathers the feeds whose country is still empty, sends their indexes to
    ''' twitter.b_GetTwitterUserInfoFromUsernameList together with two writers, and, when that
    ''' succeeds, reads the freshly written project file with the V1 layout to set the countries.
    ''' Returns True without any lookup when no feed needs a country.
    ''' </summary>
    Private Function b_GetUserCountriesFromTwitter(ByRef sProjectUserInfoFile As String, ByRef sMozdehUserInfoFile As String, ByRef sUsers() As String, ByRef iUsersLessPtr() As Integer, ByRef iUsersMorePtr() As Integer, ByRef iUsersId() As Integer, ByRef iUsersCount As Integer) As Boolean
        'look for all users that do not have a country assigned to them
        Dim iFeedsNeeded(igFeedCount + 1) As Integer
        ' iFeedsNeeded is filled from index 1, with iFeedNeededCount as its used length; sizing it
        ' igFeedCount + 1 lets it hold every feed.
        Dim iFeedNeededCount As Integer
        For i As Integer = 1 To igFeedCount
            If sgFeedCountry(i) = "" Then
                iFeedNeededCount = iFeedNeededCount + 1
                iFeedsNeeded(iFeedNeededCount) = i
            End If
        Next i
        If iFeedNeededCount = 0 Then
            b_GetUserCountriesFromTwitter = True
            Exit Function
        End If

        Dim bOpenedOK As Boolean = False
        ' Existence must be checked before the StreamWriter is created, because opening in append
        ' mode creates the file; only a new file gets the header line.
        If System.IO.File.Exists(sMozdehUserInfoFile) Then bOpenedOK = True
        'assume that if the file exists it is open

        Dim swOut As New System.IO.StreamWriter(sMozdehUserInfoFile, True, System.Text.Encoding.UTF8)

        If Not bOpenedOK Then
            swOut.WriteLine("UserName" & vbTab & "Country" & vbTab & "DisplayName" & vbTab & "Location" & vbTab & "Description")
        End If


        ' False overwrites the project file, so it holds only the users returned by this lookup.
        Dim swProjectCountrysOut As New IO.StreamWriter(sProjectUserInfoFile, False, System.Text.Encoding.UTF8)

        ' The lookup's result becomes this function's result, and only on success is the project
        ' file read back into sgFeedCountry.
        b_GetUserCountriesFromTwitter = twitter.b_GetTwitterUserInfoFromUsernameList(iFeedsNeeded, iFeedNeededCount, swOut, swProjectCountrysOut, Me)
        ' The project file just written holds each user found with a country column.
        If b_GetUserCountriesFromTwitter Then i_PopulateUserCountriesFromMozdehFileV1(sProjectUserInfoFile, sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount, Me)

    End Function

    ''' <summary>
    ''' Reads a V1-layout user file, with the username in column 0 and the country text in column 1,
    ''' and sets each matched user's country to column 1, or to "None" when that is blank. The
    ''' return value counts matching lines, so a username listed twice is counted twice and its last
    ''' line decides the country.
    ''' </summary>
    Private Function i_PopulateUserCountriesFromMozdehFileV1(ByRef sMozdehUserInfoFile As String, ByRef sUsers() As String, ByRef iUsersLessPtr() As Integer, ByRef iUsersMorePtr() As Integer, ByRef iUsersId() As Integer, ByRef iUsersCount As Integer, ByRef frmForm As Form) As Integer
        'Returns the number of matched users
        If Not System.IO.File.Exists(sMozdehUserInfoFile) Then Return 0

        frmSearch.DefInstance.ProgressBarStart(iUsersCount)
        'read a tab delimited file of usernames (not yet full user info)

        Dim srMozdehCountries As System.IO.StreamReader
        Dim bOpenedOK As Boolean
        ' The open is retried for as long as the user answers Yes; answering No runs End, which
        ' terminates the whole application at once instead of returning.
        Do
            Try
                srMozdehCountries = New System.IO.StreamReader(sMozdehUserInfoFile)
                bOpenedOK = True
            Catch ex As Exception
                If MsgBox("Can't open " & sMozdehUserInfoFile & ". Another copy of Mozdeh might be using it Or it might Not exist." & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Try again?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then End
            End Try
        Loop Until bOpenedOK

        ' The first line is a header and is discarded; an empty file leaves sLine as Nothing and
        ' the loop never runs.
        Dim sLine As String = srMozdehCountries.ReadLine
        If Not sLine Is Nothing Then
            sLine = srMozdehCountries.ReadLine
        End If

        Dim cLines() As String

        Dim iUsersMatched As Integer = 0
        Dim iUserPos As Integer
        Dim iUsersChecked As Integer = 0

        Do Until sLine Is Nothing
            cLines = sLine.Split(vbTab)

            ' Lines with fewer than two fields are ignored and do not advance the progress
            ' counter.
            If UBound(cLines) >= 1 Then
                'User Name	Country	Display Name	Location	Description
                iUsersChecked = iUsersChecked + 1
                ' Every 1000 lines the title and progress bar are refreshed and DoEvents keeps the
                ' window responsive; the bar was started at iUsersCount and is advanced with the
                ' match count.
                If iUsersChecked Mod 1000 = 0 Then
                    frmForm.Text = iUsersChecked & " users checked And " & iUsersMatched & " matched from Mozdeh file out of " & iUsersCount & " to be matched"
                    frmSearch.DefInstance.ProgressBarContinue(iUsersMatched)
                    System.Windows.Forms.Application.DoEvents()
                End If


                ' A position above 0 means the username is in the project; iUsersId(iUserPos) is
                ' then its feed index.
                iUserPos = Trie.i_GetTriePositionForString(cLines(0), sUsers, iUsersLessPtr, iUsersMorePtr, iUsersCount, True)

                If iUserPos > 0 Then
                    iUsersMatched = iUsersMatched + 1

                    If cLines(1) <> "" Then
                        sgFeedCountry(iUsersId(iUserPos)) = cLines(1)
                    Else
                        sgFeedCountry(iUsersId(iUserPos)) = "None"
                    End If


                End If
            End If

            sLine = srMozdehCountries.ReadLine
        Loop

        srMozdehCountries.Close()
        frmSearch.DefInstance.ProgressBarStop()
        System.Windows.Forms.Application.DoEvents()

        Return iUsersMatched
    End Function

    ''' <summary>
    ''' Same pass as the V1 reader but for the V2 layout, where the username is in column 1 and
    ''' column 3 holds free-text location that Countries.s_FindCountryInTwitterLocationField turns
    ''' into a country. A location that gives no country is recorded as "None", so the user counts
    ''' as checked.
    ''' </summary>
    Private Function i_PopulateUserCountriesFromMozdehFileV2(ByRef sMozdehProjectUserInfoFile As String, ByRef sUsers() As String, ByRef iUsersLessPtr() As Integer, ByRef iUsersMorePtr() As Integer, ByRef iUsersId() As Integer, ByRef iUsersCount As Integer, ByRef frmForm As Form) As Integer
        ' Column indexes are 0-based positions after splitting each line on tabs.
        Const iUserNameCol As Integer = 1
        Const iCountryCol As Integer = 3

        'Returns the number of matched users
        If Not System.IO.File.Exists(sMozdehProjectUserInfoFile) Then Return 0

        frmSearch.DefInstance.ProgressBarStart(iUsersCount)
        'read a tab delimited file of usernames (not yet full user info)

        Dim srMozdehCountries As System.IO.StreamReader
        Dim bOpenedOK As Boolean
        Do
            Try
                srMozdehCountries = New System.IO.StreamReader(sMozdehProjectUserInfoFile)
                bOpenedOK = True
            Catch ex As Exception
                ' As in the V1 reader, answering No ends the application.
                If MsgBox("Can't open " & sMozdehProjectUserInfoFile & ". Another copy of Mozdeh might be using it." & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Try again?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then End
            End Try
        Loop Until bOpenedOK

        Dim sLine As String = srMozdehCountries.ReadLine
        If Not sLine Is Nothing Then
            sLine = srMozdehCountries.ReadLine
        End If

        Dim cLines() As String

        Dim iUsersMatched As Integer = 0
        Dim iUserPos As Integer
        Dim iUsersChecked As Integer = 0
        Dim sCountry As String

        Do Until sLine Is Nothing
            cLines = sLine.Split(vbTab)

            If UBound(cLines) >= 1 Then
                'User Name	Country	Display Name	Location	Description
                iUsersChecked = iUsersChecked + 1
                If iUsersChecked Mod 1000 = 0 Then
                    frmForm.Text = iUsersChecked & " users checked and " & iUsersMatched & " matched from Mozdeh file out of " & iUsersCount & " to be matched"
                    frmSearch.DefInstance.ProgressBarContinue(iUsersMatched)
                    System.Windows.Forms.Application.DoEvents()
                End If


                iUserPos = Trie.i_GetTriePositionForString(cLines(iUserNameCol), sUsers, iUsersLessPtr, iUsersMorePtr, iUsersCount, True)

                If iUserPos > 0 Then
                    iUsersMatched = iUsersMatched + 1
                    ' Matched users are counted per line, as in the V1 reader, so repeated
                    ' usernames are counted again and the last line wins.
                    sCountry = Countries.s_FindCountryInTwitterLocationField(cLines(iCountryCol))
                    If sCountry <> "" Then
                        sgFeedCountry(iUsersId(iUserPos)) = sCountry
                    Else
                        sgFeedCountry(iUsersId(iUserPos)) = "None"
                    End If


                End If
            End If

            sLine = srMozdehCountries.ReadLine
        Loop

        srMozdehCountries.Close()
        frmSearch.DefInstance.ProgressBarStop()
        System.Windows.Forms.Application.DoEvents()

        Return iUsersMatched
    End Function
    ''' <summary>
    ''' Recomputes igFeedAge for every feed from sgFeedDescription, storing -1 where no age is
    ''' found, and returns how many feeds got an age. sgFeedDescription must already be loaded,
    ''' which b_LoadUserDescriptionsIfNecessary does, and the ReDim discards all earlier ages.
    ''' </summary>
    Private Function i_LoadUserAgesFromDescriptions(ByRef frmForm As Form) As Integer
        'User descriptions are held in the feeds now - 
        'this was previously got from the Mozdeh users file 
        'Why? - waste of memory to hold them in the users file
        'Return the number of users from which ages were detected
        ReDim igFeedAge(igFeedCount + 1)

        frmSearch.DefInstance.ProgressBarStart(igFeedCount)

        Dim iAge As Integer

        Dim iUsersMatched As Integer = 0
        For i As Integer = 1 To igFeedCount
            ' Progress is refreshed every 1000 feeds; unlike the file readers, this loop makes no
            ' DoEvents call.
            If i Mod 1000 = 0 Then
                frmForm.Text = i & " users checked And " & iUsersMatched & " found from Mozdeh file out of " & igFeedCount & " to be matched"
                frmSearch.DefInstance.ProgressBarContinue(iUsersMatched)
            End If
            iAge = i_DetectAgeFromDescription(sgFeedDescription(i))
            ' i_DetectAgeFromDescription returns either -1 or a positive number, so this counts
            ' found ages.
            If iAge >= 0 Then iUsersMatched += 1

            igFeedAge(i) = iAge

        Next i

        frmSearch.DefInstance.ProgressBarStop()

        Return iUsersMatched
    End Function
    ''' <summary>
    ''' Looks for "year old" or "years old" in the lowercased description, splits it into clauses at
    ''' full stops and, in the first clause where the phrase follows a recognised lead-in, reads the
    ''' number before the phrase with Val. Returns that number when it is above 0; otherwise it
    ''' tries the next clause and finally returns -1.
    ''' </summary>
    Function i_DetectAgeFromDescription(ByRef sDescription As String) As Integer
        'Returns -1 If no age found
        Dim iOut As Integer = -1

        If sDescription Is Nothing Then Return iOut
        ' Nothing and descriptions under four characters return -1 at once.
        If sDescription.Length < 4 Then Return iOut


        Dim iPos As Integer
        ' This first test runs on the lowercased text, like the clauses below, and iPos must be
        ' above 0. A description starting with the phrase returns -1.
        iPos = sDescription.ToLower.IndexOf("year old")
        If iPos < 0 Then
            iPos = sDescription.ToLower.IndexOf("years old")
        End If
        If iPos > 0 Then
            'might be an age
            'split the description into clauses
            Dim cClauses() As String = sDescription.ToLower.Split(".")
            Dim iClauseCount As Integer = UBound(cClauses)
            Dim sAgeString As String
            For j As Integer = 0 To iClauseCount

                iPos = cClauses(j).IndexOf("year old")
                If iPos < 0 Then
                    iPos = cClauses(j).IndexOf("years old")
                End If
                If iPos > 0 Then 'Could be an age

                    ' An iPos of 2 or 3 means one or two characters plus a space come before the
                    ' phrase. Example: "25 year old" has the phrase at 3, so Substring(0, 3) is
                    ' "25 " and Val gives 25.
                    If iPos = 2 Or iPos = 3 Then
                        'could be "XX y/o" or "Xyo"
                        sAgeString = cClauses(j).Substring(0, iPos).Trim
                        Try
                            ' Val reads leading digits and gives 0 for text that is not a number,
                            ' such as "twenty", so such a clause falls through to the next one.
                            iOut = Val(sAgeString)
                            If iOut > 0 Then
                                Return iOut
                            End If
                        Catch ex As Exception

                        End Try
                    ElseIf iPos = 4 Or iPos = 5 Then
                        'could be "Ayo" or "A 17y/o" or " 7yo"
                        'might have an "A" in front
                        If cClauses(j).Substring(0, 1) = "a" Then
                            ' The clause must start with "a", and the number sits between index 2
                            ' and the phrase. Example: "a 19 year old" has the phrase at 5, so
                            ' Substring(2, 3) is "19 " and Val gives 19.
                            sAgeString = cClauses(j).Substring(2, iPos - 2).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    ElseIf iPos > 5 Then
                        ' Longer lead-ins are matched by prefix, each using its own length as the
                        ' start of the number, and the order matters where one prefix begins
                        ' another. Example: "i'm just a 20 year old" fails "i'm a " and "just a ",
                        ' then matches "i'm just a " (11 characters) with the phrase at 14, so
                        ' Substring(11, 3) is "20 "; testing "i'm " first would read "just a 20 "
                        ' and get 0.
                        If cClauses(j).IndexOf("i'm a ") = 0 Then
                            'e.g. "I'm a 15 year old" - work out the space between "i'm a" and "XX y/o" : this will support up to XX = 99
                            sAgeString = cClauses(j).Substring(6, iPos - 6).Trim
                            'if iPos = 8=6+2 then i need it to be 6 then the blank 7th then the 2 digits
                            'if iPos = 7 then
                            'i need it to be 0-1-2. first 3 characters are 012=indices 0-1-2; 6 characters are i'm a then space=indices 0-1-2-3-4-5
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("just a ") = 0 Then
                            sAgeString = cClauses(j).Substring(7, iPos - 7).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("i'm just a ") = 0 Then
                            sAgeString = cClauses(j).Substring(11, iPos - 11).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("i'm ") = 0 Then
                            sAgeString = cClauses(j).Substring(4, iPos - 4).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("im just a ") = 0 Then
                            sAgeString = cClauses(j).Substring(10, iPos - 10).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("im a ") = 0 Then
                            sAgeString = cClauses(j).Substring(5, iPos - 5).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("im ") = 0 Then
                            sAgeString = cClauses(j).Substring(3, iPos - 3).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("i am just a ") = 0 Then
                            sAgeString = cClauses(j).Substring(12, iPos - 12).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("i am just ") = 0 Then
                            ' "i am just " comes after "i am just a ". Example: "i am just 20
                            ' years old" has the phrase at 13, so Substring(10, 3) is "20 ".
                            sAgeString = cClauses(j).Substring(10, iPos - 10).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf cClauses(j).IndexOf("i am ") = 0 Then
                            ' "i am " is tested last. Example: "i am 30 years old" has the phrase
                            ' at 8, so Substring(5, 3) is "30 ".
                            sAgeString = cClauses(j).Substring(5, iPos - 5).Trim
                            Try
                                iOut = Val(sAgeString)
                                If iOut > 0 Then
                                    Return iOut
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                End If
            Next j
        End If

        ' Reached when the phrase is missing, sits at index 0 of the whole text, or no clause
        ' yields a positive number.
        Return -1
    End Function

    ''' <summary>
    ''' Sets igFeedGender from pronoun markers in each loaded feed's name and description. A feed is
    ''' changed only when the markers point one way: he/him without she/her gives MALE, she/her
    ''' without he/him gives FEMALE, and they/them with neither of those gives NONBINARY; other
    ''' feeds keep their current gender.
    ''' </summary>
    Private Function i_LoadUserGendersFromPronouns(ByRef frmForm As Form) As Integer
        'User descriptions are held in the feeds
        'Return the number of users from which genders were detected
        Dim iUsersMatched As Integer = 0
        Dim bHeHim, bSheHer, bTheyThem As Boolean
        Dim bCheckMade As Boolean

        frmSearch.DefInstance.ProgressBarStart(igFeedCount)

        For i As Integer = 1 To igFeedCount
            If i Mod 1000 = 0 Then
                frmForm.Text = i & " users checked and " & iUsersMatched & " found from Mozdeh file out of " & igFeedCount & " to be matched"
                frmSearch.DefInstance.ProgressBarContinue(iUsersMatched)
            End If

            ' DetectGenderFromPronouns reads sgFeedName(i) first and falls back to the description
            ' only if the name has no marker.
            DetectGenderFromPronouns(sgFeedName(i), sgFeedDescription(i), bHeHim, bSheHer, bTheyThem, bCheckMade)
            If bCheckMade Then
                'we found an authoritative source of pronouns
                If bHeHim And Not bSheHer Then
                    igFeedGender(i) = MALE
                    iUsersMatched += 1
                ElseIf bSheHer And Not bHeHim Then
                    igFeedGender(i) = FEMALE
                    iUsersMatched += 1
                ElseIf bTheyThem And Not bHeHim And Not bSheHer Then
                    igFeedGender(i) = NONBINARY
                    iUsersMatched += 1
                End If
            End If

        Next i

        frmSearch.DefInstance.ProgressBarStop()

        Return iUsersMatched
    End Function

    ''' <summary>
    ''' Reads the user information file after its header and, for each line that names a project
    ''' user, runs the pronoun check on column iAuthorInfoCol and then on iDescriptionCol. It
    ''' applies the same one-way rules as the per-feed version to igFeedGender and returns the
    ''' number of lines that set a gender.
    ''' </summary>
    Private Function i_LoadUserGendersFromPronouns(ByRef sMozdehUserInfoFile As String, ByVal iUserCol As Integer, ByVal iDescriptionCol As Integer, ByVal iAuthorInfoCol As Integer, ByRef sUsers() As String, ByRef iUsersLessPtr() As Integer, ByRef iUsersMorePtr() As Integer, ByRef iUsersId() As Integer, ByRef iUsersCount As Integer, ByRef frmForm As Form) As Integer
        'Return the number of users from which genders were detected
        'Returns the number of matched users
        If Not System.IO.File.Exists(sMozdehUserInfoFile) Then Return 0

        frmSearch.DefInstance.ProgressBarStart(iUsersCount)
        'read a tab delimited file of usernames (not yet full user info)

        Dim srMozdehUsers As New System.IO.StreamReader(sMozdehUserInfoFile)

        Dim sLine As String = srMozdehUsers.ReadLine
        If Not sLine Is Nothing Then
            sLine = srMozdehUsers.ReadLine
        End If

        Dim cLines() As String

        Dim iUsersMatched As Integer = 0
        Dim iUserPos As Integer
        Dim iUsersChecked As Integer = 0
        Dim bHeHim, bSheHer, bTheyThem As Boolean
        Dim bCheckMade As Boolean

        Do Until sLine Is Nothing
            cLines = sLine.Split(vbTab)

            ' The line must reach iDescriptionCol; iUserCol and iAuthorInfoCol are read too, so
            ' they must not exceed it. The menu caller passes 0 or 1 for the username, 2 for the
            ' display name and 4 for the description.
            If UBound(cLines) >= iDescriptionCol Then
                'may not need the author info col, but it is automatically included in tsv fields in Gnip output
                'User Name	Country	Display Name	Location	Description
                iUsersChecked = iUsersChecked + 1
                If iUsersChecked Mod 1000 = 0 Then
                    frmForm.Text = iUsersChecked & " users checked and " & iUsersMatched & " found from Mozdeh file out of " & iUsersCount & " to be matched"
                    frmSearch.DefInstance.ProgressBarContinue(iUsersMatched)
                End If

                iUserPos = Trie.i_GetTriePositionForString(cLines(iUserCol), sUsers, iUsersLessPtr, iUsersMorePtr, iUsersCount, True)

                If iUserPos > 0 Then
                    DetectGenderFromPronouns(cLines(iAuthorInfoCol), cLines(iDescriptionCol), bHeHim, bSheHer, bTheyThem, bCheckMade)
                    If bCheckMade Then
                        'we found an authoritative source of pronouns
                        If bHeHim And Not bSheHer Then
                            igFeedGender(iUsersId(iUserPos)) = MALE
                            iUsersMatched += 1
                        ElseIf bSheHer And Not bHeHim Then
                            igFeedGender(iUsersId(iUserPos)) = FEMALE
                            iUsersMatched += 1
                        ElseIf bTheyThem And Not bHeHim And Not bSheHer Then
                            igFeedGender(iUsersId(iUserPos)) = NONBINARY
                            iUsersMatched += 1
                        End If
                    End If
                End If
            End If

            sLine = srMozdehUsers.ReadLine
        Loop

        srMozdehUsers.Close()
        frmSearch.DefInstance.ProgressBarStop()
        System.Windows.Forms.Application.DoEvents()

        Return iUsersMatched


    End Function
    ''' <summary>
    ''' Sets the three flags from "he/him", "she/her" and "they/them", also with spaces around the
    ''' slash, found case-insensitively, looking at sAuthor first and at sDescription only when
    ''' sAuthor gave none. bCheckMade becomes True as soon as a text of more than five characters
    ''' contains "/", even if no marker is found, so callers also test the flags. Example: sAuthor
    ''' "Sam (she/her)" gives bSheHer True and the description is not read.
    ''' </summary>
    Private Sub DetectGenderFromPronouns(ByRef sAuthor As String, ByRef sDescription As String, ByRef bHeHim As Boolean, ByRef bSheHer As Boolean, ByRef bTheyThem As Boolean, ByRef bCheckMade As Boolean)
        'look for occurrences of gender pronoun marking in the Author column of the tweet (may contain User Bio)
        bCheckMade = False
        bHeHim = False
        bSheHer = False
        bTheyThem = False
        Dim sLc As String

        ' sAuthor must not be Nothing; a Nothing sDescription is skipped. Text of 5 characters or
        ' fewer is skipped, since the shortest marker, "he/him", has 6.
        If sAuthor.Length > 5 Then
            ' A text with no "/" cannot hold any of the markers, so the lowercasing and searches
            ' are skipped.
            If Not sAuthor.IndexOf("/") < 0 Then
                sLc = sAuthor.ToLower
                If sLc.IndexOf("he/him") >= 0 Or (Not sLc.IndexOf("he / him") < 0) Then
                    bHeHim = True
                Else
                    bHeHim = False
                End If

                If sLc.IndexOf("she/her") >= 0 Or Not (sLc.IndexOf("she / her") < 0) Then
                    bSheHer = True
                Else
                    bSheHer = False
                End If

                If sLc.IndexOf("they/them") >= 0 Or (Not sLc.IndexOf("they / them") < 0) Then
                    bTheyThem = True
                Else
                    bTheyThem = False
                End If
                bCheckMade = True
            End If
        End If

        ' The description can only add flags when sAuthor set none, so markers from the two texts
        ' are never combined.
        If Not bHeHim AndAlso Not bSheHer AndAlso Not bTheyThem AndAlso sDescription IsNot Nothing AndAlso sDescription.Length > 5 Then
            If Not sDescription.IndexOf("/") < 0 Then
                sLc = sDescription.ToLower

                If sLc.IndexOf("he/him") >= 0 Or (Not sLc.IndexOf("he / him") < 0) Then
                    bHeHim = True
                Else
                    bHeHim = False
                End If

                If sLc.IndexOf("she/her") >= 0 Or Not (sLc.IndexOf("she / her") < 0) Then
                    bSheHer = True
                Else
                    bSheHer = False
                End If

                If sLc.IndexOf("they/them") >= 0 Or (Not sLc.IndexOf("they / them") < 0) Then
                    bTheyThem = True
                Else
                    bTheyThem = False
                End If
                bCheckMade = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads profile descriptions into sgFeedDescription, taking column iDescriptionCol of each
    ''' line whose iUserCol names a project user; a later line for the same user overwrites an
    ''' earlier one. The ReDim clears all descriptions first, so feeds absent from the file end with
    ''' Nothing. Returns the number of matched lines, or 0 when the file is missing or cannot be
    ''' opened.
    ''' </summary>
    Private Function i_LoadUserDescriptions(ByRef sMozdehUserInfoFile As String, ByVal iUserCol As Integer, ByVal iDescriptionCol As Integer, ByRef sUsers() As String, ByRef iUsersLessPtr() As Integer, ByRef iUsersMorePtr() As Integer, ByRef iUsersId() As Integer, ByRef iUsersCount As Integer, ByRef frmForm As Form) As Integer
        'Returns the number of matched users
        If Not System.IO.File.Exists(sMozdehUserInfoFile) Then Return 0

        frmSearch.DefInstance.ProgressBarStart(igFeedCount)
        'read a tab delimited file of usernames (not yet full user info)
        ReDim sgFeedDescription(igFeedCount)

        Dim srMozdehUsers As System.IO.StreamReader
        Try
            srMozdehUsers = New System.IO.StreamReader(sMozdehUserInfoFile)
        Catch ex As Exception
            MsgBox("Can't open user information file " & sMozdehUserInfoFile & vbCrLf & vbCrLf & "Please exit Mozdeh and restart it and try again." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "LoadUserDescriptions")
            Return 0
        End Try

        Dim sLine As String = srMozdehUsers.ReadLine
        If Not sLine Is Nothing Then
            sLine = srMozdehUsers.ReadLine
        End If

        Dim cLines() As String

        Dim iUsersMatched As Integer = 0
        Dim iUserPos As Integer
        Dim iUsersChecked As Integer = 0

        Do Until sLine Is Nothing
            cLines = sLine.Split(vbTab)

            If UBound(cLines) >= iDescriptionCol Then
                'may not need the author info col, but it is automatically included in tsv fields in Gnip output
                'User Name	Country	Display Name	Location	Description
                iUsersChecked = iUsersChecked + 1
                If iUsersChecked Mod 1000 = 0 Then
                    frmForm.Text = iUsersChecked & " users checked and " & iUsersMatched & " found from Mozdeh file out of " & iUsersCount & " to be matched"
                    frmSearch.DefInstance.ProgressBarContinue(iUsersMatched)
                End If

                iUserPos = Trie.i_GetTriePositionForString(cLines(iUserCol), sUsers, iUsersLessPtr, iUsersMorePtr, iUsersCount, True)

                If iUserPos > 0 Then
                    sgFeedDescription(iUsersId(iUserPos)) = cLines(iDescriptionCol)
                    iUsersMatched = iUsersMatched + 1
                End If
            End If

            sLine = srMozdehUsers.ReadLine
        Loop

        srMozdehUsers.Close()
        frmSearch.DefInstance.ProgressBarStop()
        System.Windows.Forms.Application.DoEvents()

        Return iUsersMatched

    End Function

    Private Sub mnuListTopHashtags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListTopHashtags.Click
        ListTopVocabulary("h#", "hashtags")
    End Sub

    Private Sub mnuListTopWords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListTopWords.Click
        ListTopVocabulary("", "words")
    End Sub

    Private Sub mnuListTopUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListTopUsers.Click
        ListTopVocabulary("a@", "@users")
    End Sub

    ''' <summary>
    ''' Asks how many to list, saves the top terms of the project vocabulary in
    ''' (reports)\Top (name).txt and opens it. sPrefix "h#" selects hashtags and "a@" @users, as
    ''' the vocabulary stores them; "" selects the words that are neither.
    ''' </summary>
    Private Sub ListTopVocabulary(ByVal sPrefix As String, ByVal sName As String)
        ' Val of the reply gives 0 for Cancel or non-numeric text, which stops here; the default
        ' offered is 100.
        Dim iTop As Integer = Val(InputBox("How many of the most frequent " & sName & " to list?", , "100"))
        If iTop < 1 Then Exit Sub
        ' The report name follows the kind, for example "Top hashtags.txt" in sgReportsFolder, and
        ' an existing report of that name is overwritten.
        Dim sSaveFile As String = sgReportsFolder & "\Top " & sName & ".txt"
        Me.Cursor = Cursors.WaitCursor
        Dim iCount As Integer = i_SaveTopVocabulary(sPrefix, iTop, sSaveFile)
        Me.Cursor = Cursors.Default
        If iCount = 0 Then
            MsgBox("No " & sName & " found in the vocabulary of this project.")
        Else
            ' Notepad is started with Shell on the saved file, and the call returns without
            ' waiting for it.
            Shell("notepad.exe """ & sSaveFile & """", AppWinStyle.NormalFocus)
        End If
    End Sub

    ''' <summary>
    ''' Saves the iTop most frequent vocabulary terms starting with sPrefix (or, for "", with none of
    ''' h#, a@ and s$), one a line with its frequency, most frequent first, with the h or a marker
    ''' removed. Returns the number saved.
    ''' </summary>
    Public Function i_SaveTopVocabulary(ByVal sPrefix As String, ByVal iTop As Integer, ByVal sSaveFile As String) As Integer
        ' iWord collects the vocabulary indexes of the chosen terms from position 1, with iWords
        ' as its length; igVocabTotalWords + 1 slots are enough for every term.
        Dim iWord(igVocabTotalWords) As Integer
        Dim iWords, iw As Integer
        For iw = 1 To igVocabTotalWords
            If sgVocab(iw) <> "" Then
                If sPrefix = "" Then
                    ' For plain words a term is kept only if stripping removes nothing, which
                    ' leaves out hashtags, @users and $ terms.
                    If s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(sgVocab(iw)) = sgVocab(iw) Then iWords += 1 : iWord(iWords) = iw
                ElseIf sgVocab(iw).StartsWith(sPrefix) Then
                    iWords += 1
                    iWord(iWords) = iw
                End If
            End If
        Next iw
        ' iIndex starts as 1 to iWords and iFreq holds each term's count; the writing loop reads
        ' both iWord and iFreq through iIndex, taking iIndex(1) first.
        Dim iIndex(iWords) As Integer, iFreq(iWords) As Integer
        For iw = 1 To iWords
            iIndex(iw) = iw
            iFreq(iw) = igVocabCount(iWord(iw))
        Next iw
        If iWords > 1 Then QuickSortNumbersDescendingViaIndex(iFreq, iIndex, 1, iWords)
        ' Example: three hashtags with counts 5, 9 and 2 and an iTop of 100 give iTop = 3 and
        ' lines in the order 9, 5, 2; with no matching terms only the header is written and 0 is
        ' returned.
        If iTop > iWords Then iTop = iWords

        Dim swOut As New IO.StreamWriter(sSaveFile)
        swOut.WriteLine(If(sPrefix = "", "Word", If(sPrefix = "h#", "Hashtag", "@user")) & vbTab & "Frequency")
        For iw = 1 To iTop
            swOut.WriteLine(s_StripInitialAorHorSFromUsersAndHashtagsAndDollars(sgVocab(iWord(iIndex(iw)))) & vbTab & iFreq(iIndex(iw)))
        Next iw
        swOut.Close()
        Return iTop
    End Function

    ''' <summary>
    ''' Each of these toggles flips its menu tick and copies it into the matching report flag on the
    ''' search form.
    ''' </summary>
    Private Sub mnuReportGendersForSearches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportGendersForSearches.Click
        mnuReportGendersForSearches.Checked = Not mnuReportGendersForSearches.Checked
        frmSearch.DefInstance.bgReportSearchMatchGenders = mnuReportGendersForSearches.Checked
    End Sub

    Private Sub mnuReportCountriesForSearches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportCountriesForSearches.Click
        mnuReportCountriesForSearches.Checked = Not mnuReportCountriesForSearches.Checked
        frmSearch.DefInstance.bgReportSearchMatchCountries = mnuReportCountriesForSearches.Checked
    End Sub

    Private Sub mnuReportMatchingUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportMatchingUsers.Click
        mnuReportMatchingUsers.Checked = Not mnuReportMatchingUsers.Checked
        frmSearch.DefInstance.bgReportSearchMatchUsers = mnuReportMatchingUsers.Checked
    End Sub

    Private Sub mnuSortCountriesAlphabetically_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSortCountriesAlphabetically.Click
        mnuSortCountriesAlphabetically.Checked = Not mnuSortCountriesAlphabetically.Checked
        frmSearch.DefInstance.PopulateCountryBoxIfNecessary()
    End Sub

    ''' <summary>
    ''' The user information file saved when getting countries, with its username and description
    ''' columns (0-based): the project's Twitter2UserInfo.txt (V2) or TwitterUserInfoFile.txt
    ''' (V1), whose columns are UserName, Country, DisplayName, Location, Description.
    ''' </summary>
    Private Function s_UserInfoFile(ByRef iUserCol As Integer, ByRef iDescriptionCol As Integer) As String
        ' The V2 file wins whenever it exists; otherwise the V1 path is returned whether or not it
        ' exists, so callers check existence themselves.
        If IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Twitter2UserInfo.txt") Then
            iUserCol = 1
            iDescriptionCol = 4
            Return sgRSSDataFolder & sgActiveProject & "Twitter2UserInfo.txt"
        End If
        iUserCol = 0
        iDescriptionCol = 4
        Return sgRSSDataFolder & sgActiveProject & "TwitterUserInfoFile.txt"
    End Function

    ''' <summary>
    ''' Sets each user's country to the text in iLabelCol of the lines of sFile whose iUserCol
    ''' holds the user (the first line is a header), "None" where that text is blank. Users not in
    ''' the file keep their country. Returns the number of users given a label, each counted once.
    ''' </summary>
    Private Function i_ReplaceCountriesWithLabelsFromFile(ByVal sFile As String, ByVal iUserCol As Integer, ByVal iLabelCol As Integer) As Integer
        Dim sUsers() As String = Nothing, iUsersLessPtr() As Integer = Nothing, iUsersMorePtr() As Integer = Nothing
        Dim iUsersId() As Integer = Nothing, iUsersCount As Integer
        ' A fresh trie of the project's usernames is built on each call.
        GetTrieOfUsersInProject(sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount)
        Dim iPos As Integer
        ' The set holds feed indexes, so a user on several lines is counted once while its last
        ' line sets the label. Example: the lines "alice<tab>X" then "alice<tab>" leave alice with
        ' "None" and a count of 1.
        Dim hsMatched As New HashSet(Of Integer)
        Dim sCols() As String
        Dim sr As New IO.StreamReader(sFile)
        Dim sLine As String = sr.ReadLine
        If sLine IsNot Nothing Then sLine = sr.ReadLine
        Do Until sLine Is Nothing
            sCols = sLine.Split(vbTab)
            ' Lines too short to reach both columns are skipped.
            If UBound(sCols) >= Math.Max(iUserCol, iLabelCol) Then
                iPos = Trie.i_GetTriePositionForString(sCols(iUserCol), sUsers, iUsersLessPtr, iUsersMorePtr, iUsersCount, True)
                If iPos > 0 Then
                    sgFeedCountry(iUsersId(iPos)) = If(sCols(iLabelCol).Trim = "", "None", sCols(iLabelCol).Trim)
                    hsMatched.Add(iUsersId(iPos))
                End If
            End If
            sLine = sr.ReadLine
        Loop
        sr.Close()
        Return hsMatched.Count
    End Function

    ''' <summary>
    ''' Replaces countries in memory with another profile column chosen by the user; the change
    ''' lasts until the program closes unless saved through mnuSavedReplacedLabels.
    ''' </summary>
    Private Sub mnuReplaceCountryWithOtherUserLabelTemporary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReplaceCountryWithOtherUserLabelTemporary.Click
        Dim iUserCol, iDescriptionCol As Integer
        Dim sFile As String = s_UserInfoFile(iUserCol, iDescriptionCol)
        If Not IO.File.Exists(sFile) Then MsgBox("No user information file found: " & sFile) : Exit Sub
        ' The user gives a 1-based column, 4 by default, and iCol - 1 turns it into the 0-based
        ' index; 0 or Cancel stops here.
        Dim iCol As Integer = Val(InputBox("Which column of the user profiles should replace the countries?" & vbNewLine & s_ListColumnHeaders(sFile), , "4"))
        If iCol < 1 Then Exit Sub
        Dim iMatched As Integer = i_ReplaceCountriesWithLabelsFromFile(sFile, iUserCol, iCol - 1)
        ' The country box is refreshed and saving is enabled, since the labels in memory now
        ' differ from rssindex.txt.
        frmSearch.DefInstance.PopulateCountryBoxIfNecessary()
        mnuSavedReplacedLabels.Enabled = True
        MsgBox(iMatched & " users' countries replaced until " & Application.ProductName & " closes or the labels are saved.")
    End Sub

    Private Sub mnuReplaceCountryWithLabelFromFileOfUsernames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReplaceCountryWithLabelFromFileOfUsernames.Click
        ofdOpenFile.Title = "Select tab-delimited file with a header line, then username tab label on each line"
        ofdOpenFile.Filter = "Text (*.txt)|*.txt"
        If ofdOpenFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' The chosen file must start with a header line; column 0 is matched as the username and
        ' column 1 becomes the label.
        Dim iMatched As Integer = i_ReplaceCountriesWithLabelsFromFile(ofdOpenFile.FileName, 0, 1)
        frmSearch.DefInstance.PopulateCountryBoxIfNecessary()
        mnuSavedReplacedLabels.Enabled = True
        MsgBox(iMatched & " users' countries replaced by labels from " & ofdOpenFile.FileName)
    End Sub

    Private Sub mnuSavedReplacedLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSavedReplacedLabels.Click
        ' Writes the in-memory countries, replaced labels included, into rssindex.txt through
        ' UpdateRSSIndexWithCountries.
        UpdateRSSIndexWithCountries()
        MsgBox("Country labels saved in " & sgRSSDataFolder & sgActiveProject & "rssindex.txt")
    End Sub

    ''' <summary>
    ''' Discards every country in memory, replaced labels included, and reads them again from the V2
    ''' user file if it exists, else from the V1 file; users absent from that file are left with an
    ''' empty country.
    ''' </summary>
    Private Sub mnuFindCountryLabelsAgain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFindCountryLabelsAgain.Click
        Dim sUsers() As String = Nothing, iUsersLessPtr() As Integer = Nothing, iUsersMorePtr() As Integer = Nothing
        Dim iUsersId() As Integer = Nothing, iUsersCount As Integer
        For i As Integer = 1 To igFeedCount
            sgFeedCountry(i) = ""
        Next i
        GetTrieOfUsersInProject(sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount)
        If IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Twitter2UserInfo.txt") Then
            i_PopulateUserCountriesFromMozdehFileV2(sgRSSDataFolder & sgActiveProject & "Twitter2UserInfo.txt", sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount, Me)
        Else
            i_PopulateUserCountriesFromMozdehFileV1(sgRSSDataFolder & sgActiveProject & "TwitterUserInfoFile.txt", sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount, Me)
        End If
        frmSearch.DefInstance.PopulateCountryBoxIfNecessary()
        Me.Text = Application.ProductName
    End Sub

    ''' <summary>
    ''' Loads the users' descriptions from the user information file unless already loaded.
    ''' Returns False, with a message, when there is no such file.
    ''' </summary>
    Private Function b_LoadUserDescriptionsIfNecessary() As Boolean
        ' A non-Nothing sgFeedDescription is taken to mean descriptions are loaded, so unchecking
        ' the report menu, which sets it to Nothing, is what forces a reload.
        If sgFeedDescription IsNot Nothing Then Return True
        Dim iUserCol, iDescriptionCol As Integer
        Dim sFile As String = s_UserInfoFile(iUserCol, iDescriptionCol)
        If Not IO.File.Exists(sFile) Then
            MsgBox("No user descriptions found. Get countries of Twitter users first. " & sFile)
            Return False
        End If
        Dim sUsers() As String = Nothing, iUsersLessPtr() As Integer = Nothing, iUsersMorePtr() As Integer = Nothing
        Dim iUsersId() As Integer = Nothing, iUsersCount As Integer
        GetTrieOfUsersInProject(sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount)
        i_LoadUserDescriptions(sFile, iUserCol, iDescriptionCol, sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount, Me)
        ' Loading descriptions enables age detection and turns on the description report tick.
        mnuDetectAgeFromUserDescriptions.Enabled = True
        mnuReportUserDescriptionsWhenClickingOnResults.Checked = True
        Return True
    End Function

    Private Sub mnuReportUserDescriptionsWhenClickingOnResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportUserDescriptionsWhenClickingOnResults.Click
        ' Unchecking frees both descriptions and ages, so ages must be detected again after
        ' descriptions are reloaded.
        If mnuReportUserDescriptionsWhenClickingOnResults.Checked Then
            mnuReportUserDescriptionsWhenClickingOnResults.Checked = False
            sgFeedDescription = Nothing
            igFeedAge = Nothing
        Else
            Me.Cursor = Cursors.WaitCursor
            b_LoadUserDescriptionsIfNecessary()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuIdentifyGendersFromPronouns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIdentifyGendersFromPronouns.Click
        Dim iUserCol, iDescriptionCol As Integer
        Dim sFile As String = s_UserInfoFile(iUserCol, iDescriptionCol)
        If Not IO.File.Exists(sFile) Then MsgBox("No user descriptions found. Get countries of Twitter users first. " & sFile) : Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' LoadGenderInformation runs first, so for users with pronoun markers the pronoun result
        ' is the one left in igFeedGender.
        LoadGenderInformation(False)
        Dim sUsers() As String = Nothing, iUsersLessPtr() As Integer = Nothing, iUsersMorePtr() As Integer = Nothing
        Dim iUsersId() As Integer = Nothing, iUsersCount As Integer
        GetTrieOfUsersInProject(sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount)
        'the display name (column 3) of the profile can hold pronouns as well as the description
        Dim iMatched As Integer = i_LoadUserGendersFromPronouns(sFile, iUserCol, iDescriptionCol, 2, sUsers, iUsersLessPtr, iUsersMorePtr, iUsersId, iUsersCount, Me)
        Me.Cursor = Cursors.Default
        Me.Text = Application.ProductName
        MsgBox(iMatched & " users' genders identified from pronouns in their profiles.")
    End Sub

    ''' <summary>
    ''' Age detection needs descriptions in memory, so they are loaded first when needed; the count
    ''' reported is of feeds whose descriptions gave an age.
    ''' </summary>
    Private Sub mnuDetectAgeFromUserDescriptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDetectAgeFromUserDescriptions.Click
        If Not b_LoadUserDescriptionsIfNecessary() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim iAges As Integer = i_LoadUserAgesFromDescriptions(Me)
        Me.Cursor = Cursors.Default
        Me.Text = Application.ProductName
        MsgBox(iAges & " users' ages found in their descriptions. They are reported with the descriptions when clicking on results.")
    End Sub

End Class
