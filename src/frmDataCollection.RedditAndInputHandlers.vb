' Handles the data-collection form's Reddit run and the input, link and button events of its
' Twitter, YouTube and TikTok controls. The Reddit button gets consent and an anonymisation
' choice, and reads subreddit names from the text box. It calls GetSubredditListings to write raw
' posts into the project's raw data folder, can anonymise those files, and then hands them to
' ConvertRedditFilesToMozdehFormat, which converts them, appends a record to about.txt and closes
' the form. Paths come from the shared sgRSSDataFolder and sgActiveProject values, and several
' text handlers turn start buttons on or off as their boxes fill or empty. Quitting and the date
' prompts can end the whole application with End instead of returning to their caller.
Imports System.IO
Imports System.Net
Partial Public Class frmDataCollection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: consent, anonymisation choice, collection, anonymisation of the
    ''' raw data *.txt files, then conversion. Conversion is called with bRemoveOriginalFiles set,
    ''' so any anonymising has to happen before it.
    ''' </summary>
    Private Sub cmdStartReddit_Click(sender As System.Object, e As System.EventArgs) Handles cmdStartReddit.Click
        '' *************************************************************
        '' Purpose: Collects Reddit posts from one or more subreddits
        '' *************************************************************
        Dim sSaveFile As String
        Dim sSubreddit As String
        Dim sSubreddits As String()
        Dim iSubreddit As Integer
        Dim bGetTopLinkPosts As Boolean
        Dim bGetRecentComments As Boolean
        Dim bGetNewPosts As Boolean
        Dim sAnonChoice As String

        ' Any answer other than Yes, including Cancel or closing the box, returns before anything
        ' is collected or written.
        If MsgBox("Terms and conditions. Use of Mozdeh to gather Reddit posts constitutes agreement to the following:" & vbCrLf & "1) Complying with local laws (e.g., GDPR in the UK/EU) and ethical behaviour." & vbCrLf & "2) Deleting all Reddit data (e.g., the whole Mozdeh project) when no longer needed." & vbCrLf & "3) Complying with the Reddit API terms of use: https://www.reddit.com/wiki/api-terms/" & vbCrLf & vbCrLf & "Click Yes only if you agree.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        sAnonChoice = "f"
        ' When bgCompulsoryAnonymityVersion is set, the prompt is skipped and the preset "f"
        ' forces full anonymisation. InputBox returns an empty string on Cancel, which the next
        ' line turns into no anonymisation.
        If twitter.bgCompulsoryAnonymityVersion = False Then sAnonChoice = InputBox("Anonymise usernames in posts and for post author redditers?" & vbCrLf & "F: Full anonymisation - @usernames replaced with numbers." & vbCrLf & "P: Partial anonymisation - as above but separate file created with the username/number index, and copies of original comment files saved." & vbCrLf & "N: No - no anonymisation.", "Anonymisation may be necessary for ethical purposes.", "N")
        If sAnonChoice Is Nothing OrElse sAnonChoice = "" Then sAnonChoice = "n"

        sSaveFile = sgRSSDataFolder & sgActiveProject & "raw data\" & "RedditPosts.txt"

        ' Each line of the box is one subreddit. Trim strips spaces and any line-break character
        ' left around a name by the split. Blank lines stay as empty entries and are passed on,
        ' and they are also written to about.txt.
        sSubreddits = txtSubreddits.Text.Split(vbCrLf)
        For iSubreddit = 0 To UBound(sSubreddits)
            sSubreddits(iSubreddit) = sSubreddits(iSubreddit).Trim
        Next
        ' Passed empty to GetSubredditListings alongside the array, then reused later to hold the
        ' raw data folder path.
        sSubreddit = ""

        ' Checkbox states are read once here, before the collection starts, so clicks made during
        ' the run do not affect it.
        bGetTopLinkPosts = chkGetTopLinkPosts.Checked
        bGetRecentComments = chkRedditRecentComments.Checked
        bGetNewPosts = chkRedditGetNewPosts.Checked

        GetSubredditListings(sSubreddits, sSubreddit, sSaveFile, True, bGetTopLinkPosts, bGetRecentComments, bGetNewPosts, Me)

        '' If have got here, ie not terminated by user
        If sAnonChoice Is Nothing OrElse sAnonChoice = "" Then sAnonChoice = "N"
        ' Only the first letter counts, lower-cased. "Partial" selects "p" and "FULL" selects "f".
        ' Any other letter, such as "y", matches no case, so the files stay as collected.
        Select Case sAnonChoice.Substring(0, 1).ToLower
            Case "p"
                '' partial anonymisation - with username lookup
                sSubreddit = sgRSSDataFolder & sgActiveProject & "raw data"
                ' Unlike the full case below, both flags are True here. The prompt describes
                ' partial mode as also keeping a username/number index and copies of the original
                ' files.
                TextProcessing.AnonymiseAllRedditFilesInFolder(sSubreddit, "*.txt", True, True, Me)
            Case "f"
                '' full anonymisation - without username lookup
                TextProcessing.AnonymiseAllRedditFilesInFolder(sgRSSDataFolder & sgActiveProject & "raw data", "*.txt", False, False, Me)
            Case "n"
                '' no anonymisation
        End Select

        ' Runs after every choice, so the files are converted whether or not they were anonymised.
        ConvertRedditFilesToMozdehFormat(sSaveFile, sSubreddits)
    End Sub

    ''' <summary>
    ''' Converts every *.txt in the project's raw data folder with fixed settings, then appends the
    ''' source and subreddit list to about.txt and closes the form. The ByRef parameters are only
    ''' read, never assigned.
    ''' </summary>
    Private Sub ConvertRedditFilesToMozdehFormat(ByRef sSaveFile As String, ByRef sSubreddits As String())
        '' *************************************************************
        '' Purpose: Convert Reddit posts to Mozdeh format, add to
        ''          about.txt a line for what type of data.
        '' *************************************************************
        Dim sSourcePath As String
        Dim bRemoveOriginalFiles As Boolean
        Dim bConvertToUTF8 As Boolean
        Dim bOverWriteOnRetry As Boolean
        Dim bAppendResults As Boolean
        Dim bUseSupportedLanguageList As Boolean
        Dim bExcludeRetweets As Boolean
        Dim iMaximumFailedConnections As Integer
        Dim iNumberOfTimesToRetryConnection As Integer
        Dim iDelayBetweenFailedConnections As Integer
        Dim iDelayBetweenSuccessfulConnections As Integer
        Dim iDelayOnReceiptOfDataFalseGetPerhapsDying As Integer
        Dim iSkipTweetsPastThisNumber As Integer
        Dim bOmitBOM As Boolean
        Dim iAllowOnlyOneCommentPerUserPer As Integer

        sSourcePath = sgRSSDataFolder & sgActiveProject & "\raw data"
        ' Most settings are fixed here rather than taken from the form. Only the per-user comment
        ' value below depends on a checkbox: it stays 0 unless the box is ticked.
        bRemoveOriginalFiles = True
        bConvertToUTF8 = False
        bOverWriteOnRetry = False
        bAppendResults = False
        bUseSupportedLanguageList = False
        bExcludeRetweets = False
        iMaximumFailedConnections = 2
        iNumberOfTimesToRetryConnection = 0
        iDelayBetweenFailedConnections = 1
        iDelayBetweenSuccessfulConnections = 10
        iDelayOnReceiptOfDataFalseGetPerhapsDying = 8
        iSkipTweetsPastThisNumber = 0
        bOmitBOM = False

        iAllowOnlyOneCommentPerUserPer = 0
        If chkAllowOnlyOneCommentPerRedditUser.Checked = True Then iAllowOnlyOneCommentPerUserPer = 5     '' day

        ' Title and wait cursor are set before the long conversion. They are not restored
        ' afterwards, because the form closes at the end.
        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor

        ' The many -1, 0, False and Date.MinValue arguments are constants for this Reddit path.
        ' The output location is the project folder itself.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sSourcePath, "*.txt", "", "", "", iSkipTweetsPastThisNumber, iMaximumFailedConnections, iNumberOfTimesToRetryConnection, iDelayBetweenSuccessfulConnections, iDelayBetweenFailedConnections, iDelayOnReceiptOfDataFalseGetPerhapsDying, -1, -1, -1, sgRSSDataFolder & sgActiveProject, bRemoveOriginalFiles, bOmitBOM, bConvertToUTF8, bOverWriteOnRetry, iAllowOnlyOneCommentPerUserPer, False, bAppendResults, bUseSupportedLanguageList, bExcludeRetweets, False, 0, 0, Date.MinValue, Date.MinValue, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(False, False), -1, -1, Me)

        '' Update the about file for this project
        Dim swAbout As New IO.StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        ' The writer was opened with append set to True, so each run adds a block below earlier
        ' ones rather than replacing about.txt; the file is created if it is absent.
        swAbout.WriteLine("Data from Reddit monitoring")
        swAbout.WriteLine("Source file: " & sSourcePath)
        swAbout.WriteLine("Subreddits:")
        Dim iSubreddit As Integer
        ' Writes one line per subreddit entry in the order typed, empty entries included.
        For iSubreddit = 0 To UBound(sSubreddits)
            swAbout.WriteLine(sSubreddits(iSubreddit))
        Next
        swAbout.Close()
        ' Closing the form ends the Reddit run; nothing after the conversion reads the form's
        ' controls.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Downloads tweets for the IDs or URLs in a chosen file, converts and processes the result,
    ''' then closes the form.
    ''' </summary>
    Private Sub cmdCollectTweetsByStatusID_Click(sender As System.Object, e As System.EventArgs) Handles cmdCollectTweetsByStatusID.Click
        ofdOpenFileDialog.Title = "Select file with Twitter status IDs or URLs to download"

        If ofdOpenFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        sfdSaveFileDialog.Title = "Enter a file name to save the results."
        ' The default output name is the input name passed through s_ChopFileNameExtension with
        ' "_Tweets.txt" appended.
        sfdSaveFileDialog.FileName = s_ChopFileNameExtension(ofdOpenFileDialog.FileName) & "_Tweets.txt"
        ' The save dialog appears only when that default file already exists, letting the user
        ' pick another name or cancel. Otherwise the default name is used without asking.
        If IO.File.Exists(sfdSaveFileDialog.FileName) Then
            If sfdSaveFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        End If

        Me.Text = "Collecting tweets"
        ' DoEvents lets the new title repaint before the blocking download begins.
        Application.DoEvents()

        twitterMonitor.CollectTweetsByStatusID(ofdOpenFileDialog.FileName, sfdSaveFileDialog.FileName, Me)
        ' The line count of the ID file, not of the results file, is passed as the count argument.
        twitterMonitor.ConvertAndProcessTwitterFile(sfdSaveFileDialog.FileName, i_CountLinesInFile(ofdOpenFileDialog.FileName, False), "", cboLanguage.Text, chkQueriesMustMatchTweets.Checked, Me)

        cmdMonitorTwitter.Text = "Stopped"
        Me.Text = Application.ProductName & s_CurrentProjectAndSubproject()
        Me.Cursor = Cursors.Default
        Me.Close()

    End Sub

    ''' <summary>
    ''' Relabels the shared monitor button to match the chosen mode, and enables it in either case.
    ''' </summary>
    Private Sub chkGetTweetsFromStatusIDs_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGetTweetsFromStatusIDs.CheckedChanged
        If chkGetTweetsFromStatusIDs.Checked = True Then
            cmdMonitorTwitter.Text = "Get tweets from IDs"
        Else
            cmdMonitorTwitter.Text = "Search Twitter"
        End If
        cmdMonitorTwitter.Enabled = True
    End Sub

    ''' <summary>
    ''' Asks before ending the program. When nothing has been collected, it also tries to remove the
    ''' empty project folder tree.
    ''' </summary>
    Private Sub cmdQuit_Click(sender As System.Object, e As System.EventArgs) Handles cmdQuit.Click
        Dim sWarning As String
        Dim sProjectFolder As String
        Dim sProjectSubFolders As String()
        Dim iSubFolder As Integer

        sWarning = vbCrLf & "All information will be lost, but a plain text file with the data collected so far *may* be available inside the project folder."

        sProjectFolder = sgRSSDataFolder & sgActiveProject
        ' Trim removes leading and trailing backslashes before the Exists check. The warning is
        ' cleared only when every test passes: the project folder exists with no files directly in
        ' it, the data folder has no files, and the _Temp folder is absent or empty.
        If IO.Directory.Exists(sProjectFolder.Trim("\")) Then
            '' project folder exists
            sProjectSubFolders = IO.Directory.GetDirectories(sProjectFolder)         '' get names of sub-folders to delete

            ' GetFiles looks only at the top level, so files inside sub-folders do not count here.
            ' The non-recursive deletes below leave such folders in place instead.
            If IO.Directory.GetFiles(sProjectFolder, "*.*").Length = 0 Then
                '' no files in this project folder
                Try
                    ' Any exception during these checks leaves the warning set, so the user is
                    ' warned and no deletion is attempted.
                    If IO.Directory.GetFiles(sgDataFolder, "*.*").Length = 0 Then
                        '' no files anywhere in Mozdeh\data folder
                        If IO.Directory.Exists(sProjectFolder & "_Temp") Then
                            If IO.Directory.GetFiles(sProjectFolder & "_Temp", "*.*").Length = 0 Then
                                '' no files anywhere in _Temp temporary folder created when program quit with timeline data
                                sWarning = ""
                            End If
                        Else
                            '' no temporary _Temp folder exists
                            sWarning = ""
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

        End If

        ' sProjectSubFolders is filled only in the branch that can clear sWarning, so it is set
        ' whenever the delete loop runs. A Yes answer always ends the application with End,
        ' whether or not cleanup ran; No or Cancel returns to the form.
        If MsgBox("Are you sure you want to quit?" & sWarning, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            If sWarning = "" Then
                '' no warning (never set project or after quitting nothing created)
                Try
                    '' remove all empty sub-folders of project folder
                    For iSubFolder = 0 To UBound(sProjectSubFolders)
                        ' Directory.Delete without the recursive flag throws on a non-empty
                        ' folder. The catch then ends the loop, so later sub-folders and the
                        ' project folder are kept.
                        IO.Directory.Delete(sProjectSubFolders(iSubFolder))
                    Next
                    Application.DoEvents()
                    ' Succeeds only if the project folder is empty by this point.
                    IO.Directory.Delete(sProjectFolder.Trim("\"))
                Catch ex As Exception
                    '''do nothing -  ok if folder(s) not empty
                End Try
            End If
            End
        End If
    End Sub

    Private Sub tabYouTube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabYouTube.Click

    End Sub

    Private Sub tabReddit_Click(sender As System.Object, e As System.EventArgs) Handles tabReddit.Click

    End Sub

    ''' <summary>
    ''' A non-empty subreddit list disables the other search buttons but keeps the Reddit start
    ''' button enabled. Clearing the box re-enables the other buttons.
    ''' </summary>
    Private Sub txtSubreddits_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSubreddits.TextChanged
        If txtSubreddits.Text <> "" Then
            DisableMainSearchButtons()
            cmdStartReddit.Enabled = True
        Else
            EnableMainSearchButtons()
        End If
    End Sub

    Private Sub cmdSetYouTubeVideosEarliestDate_Click(sender As Object, e As EventArgs) Handles cmdSetYouTubeVideosEarliestDate.Click
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iDay As Integer

        ' Val gives 0 for a cancelled box or non-numeric text, which aborts this prompt and the
        ' following ones without changing the date.
        iYear = Val(InputBox("Ealiest year of videos to collect?", , Now.Year))
        If iYear = 0 Then Exit Sub

        iMonth = Val(InputBox("Ealiest month of videos to collect?", , Now.Month))
        If iMonth = 0 Then Exit Sub

        iDay = Val(InputBox("Ealiest day of month of videos to collect?", , Now.Day))
        If iDay = 0 Then Exit Sub

        Try
            ' An impossible combination, such as month 2 with day 30, makes the Date constructor
            ' throw. The catch reports it, and dgEarliestVideoDate keeps its previous value.
            dgEarliestVideoDate = New Date(iYear, iMonth, iDay)
            Me.Text = "Data col " & Format(dgEarliestVideoDate, "General date")
        Catch ex As Exception
            MsgBox("Error, date not set!")
        End Try

    End Sub

    ''' <summary>
    ''' Copies the chosen username file into the project, splits it into names, and passes both to
    ''' DownloadTimelines with no Twitter v2 query type.
    ''' </summary>
    Private Sub cmdDownloadTimelinesFromFile_Click(sender As System.Object, e As System.EventArgs) Handles cmdDownloadTimelinesFromFile.Click
        '' ****************************************
        '' Purpose: Download from each of a set of usernames (given in a text file)
        '' Version: 4. v2
        '' ****************************************
        Dim sUsernameFile As String
        Dim sText As String
        Dim sUserNames As String()
        Dim iNumberOfUsers As Integer
        Dim iQueryType As Integer

        iQueryType = twitter.igTwitterV2ApiQueryTypeNone

        ' Starts the dialog at the remembered username file when there is one.
        If sgTweeterUsernameFile <> "" Then ofdOpenFileDialog.FileName = sgTweeterUsernameFile
        ofdOpenFileDialog.Title = "Select text file with one username per line"
        If (ofdOpenFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK) Then Exit Sub

        sUsernameFile = sgRSSDataFolder & sgActiveProject & "UserNames.txt"
        ' File.Copy with overwrite replaces any UserNames.txt already in the project
        ' folder.
        File.Copy(ofdOpenFileDialog.FileName, sUsernameFile, True)

        ' Reads the original selection, not the copy; both hold the same text just after the copy.
        sText = s_ReadWholeFile(ofdOpenFileDialog.FileName)
        sUserNames = sText.Split(vbCrLf)
        ' Every split entry is counted, so a trailing line break adds an empty final entry: two
        ' names followed by a newline give a count of 3.
        iNumberOfUsers = UBound(sUserNames) + 1

        DownloadTimelines(sUsernameFile, sUserNames, iNumberOfUsers, iQueryType)
    End Sub


    ''' <summary>
    ''' Resolves this machine's own host name through DNS and scans the returned addresses. A lookup
    ''' failure from GetHostEntry reaches the caller, because nothing here catches it.
    ''' </summary>
    Private Function s_GetIPv4Address() As String
        ' Returns the last IPv4 address found for a local host.
        ' An empty string is returned if no IPv4 address is found.

        Dim strIPAddress As String = String.Empty
        Dim strHostName As String

        strHostName = System.Net.Dns.GetHostName()
        If (strHostName.Length > 0) Then
            ' The GetHostEntry method returns an IPHostEntry instance.
            ' The AddressList property is an array of IPAddress instances.
            For Each oIPAddress As IPAddress In Dns.GetHostEntry(strHostName).AddressList
                If (oIPAddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork) Then
                    ' This is an IPv4 address.
                    strIPAddress = oIPAddress.ToString()
                End If
            Next
        End If

        Return strIPAddress
    End Function

    ''' <summary>
    ''' Sets the shared bgAbortResponsiveSleep flag, which this handler never clears. It then pumps
    ''' messages so the new title shows at once.
    ''' </summary>
    Private Sub cmdAbortResponsiveSleep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbortResponsiveSleep.Click
        bgAbortResponsiveSleep = True
        Me.Text = "Waking..."
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Fills the six ByRef outputs by prompting for each part in turn. Declining any retry ends the
    ''' application with End, so the caller regains control only with all six values in range.
    ''' </summary>
    Public Sub RequestStartAndEndDates(ByRef iStartDay As Integer, ByRef iEndDay As Integer, ByRef iStartMonth As Integer, ByRef iEndMonth As Integer, ByRef iStartYear As Integer, ByRef iEndYear As Integer)
        Dim sMessage As String
        '' Applies to Twitter 2.0

        iStartYear = 2006
        iStartMonth = 3
        iStartDay = 26

        iEndYear = 2020
        iEndMonth = 12
        iEndDay = 31

        Do
            Try
                Do
                    ' Val returns a Double, and a cancelled box gives 0, which fails the check and
                    ' leads to the retry question.
                    iStartYear = Val(InputBox("Start year? Earliest tweet was March 26, 2006.", , iStartYear))
                    If iStartYear < 2006 Then
                        If MsgBox("Start date must be at least 2006. Try again?", vbYesNo) <> MsgBoxResult.Yes Then End
                    End If
                Loop Until iStartYear >= 2006

                Do
                    iStartMonth = Val(InputBox("Start month? Earliest tweet was March 26, 2006.", "Start year: " & iStartYear, iStartMonth))
                    If iStartMonth < 1 OrElse iStartMonth > 12 Then
                        If MsgBox("Start month must be 1 to 12. Try again?", vbYesNo) <> MsgBoxResult.Yes Then End
                    End If
                Loop Until iStartMonth >= 1 And iStartMonth <= 12

                Do
                    iStartDay = Val(InputBox("Start day? Earliest tweet was March 26, 2006.", "Start month/year: " & iStartMonth & "/" & iStartYear, iStartDay))
                    If iStartDay < 1 OrElse iStartDay > 31 Then
                        If MsgBox("Start day must be 1 to 31. Try again?", vbYesNo) <> MsgBoxResult.Yes Then End
                    End If
                Loop Until iStartDay >= 1 And iStartDay <= 31

                sMessage = "Start day/month/year: " & iStartDay & "/" & iStartMonth & "/" & iStartYear
                Do
                    ' The end year defaults to the start year and must not be earlier. The end
                    ' month and end day likewise default to the start month and start day.
                    iEndYear = Val(InputBox("End year?", sMessage, iStartYear))
                    If iEndYear < 2006 OrElse iEndYear < iStartYear Then
                        If MsgBox("End year must be at least 2006 and start year. Try again?", vbYesNo) <> MsgBoxResult.Yes Then End
                    End If
                Loop Until iEndYear >= 2006 And iEndYear >= iStartYear

                Do
                    iEndMonth = Val(InputBox("End month?", sMessage & " End year: " & iEndYear, iStartMonth))
                    If iEndMonth < 1 OrElse iEndMonth > 12 Then
                        If MsgBox("End month must be 1 to 12. Try again?", vbYesNo) <> MsgBoxResult.Yes Then End
                    End If
                Loop Until iEndMonth >= 1 And iEndMonth <= 12

                Do
                    iEndDay = Val(InputBox("End day? (whole day will be included)", sMessage & " End month/year: " & iEndMonth & "/" & iEndYear, iStartDay))
                    If iEndDay < 1 OrElse iEndDay > 31 Then
                        If MsgBox("End day must be 1 to 31. Try again?", vbYesNo) <> MsgBoxResult.Yes Then End
                    End If
                Loop Until iEndDay >= 1 And iEndDay <= 31
                ' Leaves the outer loop once all six values are in range.
                Exit Do

            Catch ex As Exception
                ' An exception, such as an Integer overflow from a very long number, lands here.
                ' Yes restarts every prompt from the start year, with already-entered values as
                ' defaults.
                If MsgBox("Invalid input: try again?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then End
            End Try
        Loop

    End Sub

    ''' <summary>
    ''' Only the exact texts 1, 2 and 3 reconfigure the interface; any other text leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub txtTwitter2Type_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txtTwitter2Type.Validating
        If txtTwitter2Type.Text = "1" Then ConfigureInterfaceForRecentSearch()
        If txtTwitter2Type.Text = "2" Then ConfigureInterfaceForAcademicResearch()
        If txtTwitter2Type.Text = "3" Then ConfigureInterfaceForTimelines()
    End Sub

    Private Sub txtTwitterQueries_GotFocus(sender As Object, e As EventArgs) Handles txtTwitterQueries.GotFocus
        ' Clears the placeholder only when the box begins with it, so typed queries are kept.
        If txtTwitterQueries.Text.IndexOf("Queries go here") = 0 Then txtTwitterQueries.Text = ""
    End Sub

    Private Sub txtTwitterQueries_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txtTwitterQueries.Validating
        ' These static locals keep their values between calls. Once the warnings have been shown,
        ' bDoneQuery stops any new ones from being gathered.
        Static bDoneQuery As Boolean = False
        Static sQueryError As String = ""

        If txtTwitterQueries.Text.ToLower.IndexOf("place_country:uk") >= 0 Then
            If bDoneQuery = False Then
                ' The first warning replaces the text, while later ones are appended after a line
                ' break. A message without this first warning therefore begins with a blank line.
                sQueryError = "Warning! place_country:uk does not work! Please use place_country:gb for GB, place_country:ua for Ukraine."
            End If
        End If
        If txtTwitterQueries.Text.ToLower.IndexOf("place-country:") >= 0 Then
            If bDoneQuery = False Then sQueryError &= vbCrLf & "Warning! place-country: should be place_country: with an underscore not hyphen."
        End If
        ' With a MaxLength of 32767, the warning starts at 32757 characters.
        If txtTwitterQueries.Text.Length >= txtTwitterQueries.MaxLength - 10 Then
            If bDoneQuery = False Then sQueryError &= vbCrLf & "Warning! Query box full or nearly full - please check that no queries are missing."
        End If
        If sQueryError = "" Then Exit Sub

        ' Any answer but Yes cancels validation, which keeps focus in the query box for editing.
        If MsgBox(sQueryError & vbCrLf & "Go ahead anyway?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then e.Cancel = True

        ' Set whatever the answer, so later exits from the box pass without warnings.
        bDoneQuery = True
        sQueryError = ""

    End Sub

    Private Sub lklAcademicTwitterV2Access_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklAcademicTwitterV2Access.LinkClicked
        ' Both link handlers pass their own label and a fixed page address to
        ' ActivateLinkLabelLink.
        ActivateLinkLabelLink(lklAcademicTwitterV2Access, "https://developer.twitter.com/en/products/twitter-api/academic-research")
    End Sub

    Private Sub lklStandardTwitterV2Access_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklStandardTwitterV2Access.LinkClicked
        ActivateLinkLabelLink(lklStandardTwitterV2Access, "https://developer.twitter.com/en/portal/petition/essential/basic-info")
    End Sub

    Private Sub cboAccessMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAccessMethod.SelectedIndexChanged
        ' Only these two exact texts switch configuration; other selections change nothing.
        If cboAccessMethod.Text = "Developer bearer token" Then ConfigureInterfaceForRecentSearch()
        If cboAccessMethod.Text = "Academic bearer token" Then ConfigureInterfaceForAcademicResearch()
    End Sub

    Private Sub txtYouTubeV3ApiKey_TextChanged(sender As Object, e As EventArgs) Handles txtYouTubeV3ApiKey.TextChanged
    End Sub

    Private Sub chkAnonymiseUsers_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnonymiseUsers.CheckedChanged
        ' The index and original-comment options only show while anonymisation is ticked. The
        ' Validated handler below repeats the same sync.
        chkSaveAnonymisationIndexes.Visible = chkAnonymiseUsers.Checked
        chkSaveOringinalComments.Visible = chkAnonymiseUsers.Checked
    End Sub

    Private Sub chkAnonymiseUsers_Validated(sender As Object, e As EventArgs) Handles chkAnonymiseUsers.Validated
        chkSaveAnonymisationIndexes.Visible = chkAnonymiseUsers.Checked
        chkSaveOringinalComments.Visible = chkAnonymiseUsers.Checked
    End Sub

    Private Sub lklSignForTikTokResearch_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklSignForTikTokResearch.LinkClicked
        lklSignForTikTokResearch.LinkVisited = True
        OpenPageInBrowser("https://developers.tiktok.com/products/research-api/")
    End Sub

    Private Sub txtTikTokClientKey_TextChanged(sender As Object, e As EventArgs) Handles txtTikTokClientKey.TextChanged
        ' One specific typed value replaces both key boxes with placeholder text. Setting Text
        ' here raises this handler again, but the placeholder does not match, so the nested call
        ' only re-runs CanSearchTikTok.
        If txtTikTokClientKey.Text = "Alex" Then
            txtTikTokClientKey.Text = "YOUR_TIKTOK_CLIENT_KEY"
            txtTikTokClientSecretKey.Text = "YOUR_TIKTOK_CLIENT_SECRET"
        End If
        CanSearchTikTok()
    End Sub

    Private Sub CanSearchTikTok()
        ' Called from all three TikTok text handlers, so the start button follows whether queries,
        ' client key and secret are all non-empty.
        If txtTikTokQueries.Text <> "" AndAlso txtTikTokClientKey.Text <> "" AndAlso txtTikTokClientSecretKey.Text <> "" Then cmdStartTikTok.Enabled = True Else cmdStartTikTok.Enabled = False
    End Sub

    Private Sub txtTikTokQueries_TextChanged(sender As Object, e As EventArgs) Handles txtTikTokQueries.TextChanged
        ' Any @ switches to user queries; removing it does not switch back.
        If txtTikTokQueries.Text.IndexOf("@") >= 0 Then optQueriesAreTikTokUsers.Checked = True
        CanSearchTikTok()
    End Sub

    Private Sub txtTikTokClientSecretKey_TextChanged(sender As Object, e As EventArgs) Handles txtTikTokClientSecretKey.TextChanged
        CanSearchTikTok()
    End Sub

End Class
