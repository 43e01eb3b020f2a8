' Lists the project folders found under the data folder, shows the about text and subproject and
' feed-list files for the selected project, checks a typed name for a new project, and starts an
' import chosen from a numbered menu. Every path is built by joining sgRSSDataFolder directly to a
' project name, so that setting has to end with a separator. The selection handler and the import
' code both rely on markers such as about.txt, which b_ValidProjectFolder looks for before a
' folder is listed. The import path sets sgActiveProject, builds the project folder without a
' trailing "\", and adds the "\" just before OpenSelectedProject runs.
Imports System.IO
Imports System.Net.Http

Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the projects frame to the top-left corner and sizes the form to it, with a margin for
    ''' the borders and title bar. It then fills lstProjects again from the subfolders of
    ''' sgRSSDataFolder that pass every filter below.
    ''' </summary>
    Private Sub LoadProjectsFrame()
        Dim sErrorMsg As String
        Dim sProjects() As String
        Dim sProject As String
        Dim iPos As Integer

        sErrorMsg = "Error! Mozdeh data folder "

        fraProjects.Text = "Projects in " & sgRSSDataFolder
        fraProjects.Top = 0
        fraProjects.Left = 0
        fraProjects.Visible = True

        Me.Width = fraProjects.Width + 28
        Me.Height = fraProjects.Height + 60

        Me.Text = "Wizard Step 1"

        lstProjects.Items.Clear()

        tttToolTip.SetToolTip(lstProjects, "Projects in " & sgRSSDataFolder)

        If IO.Directory.Exists(sgRSSDataFolder) Then
            ' A subfolder is listed only if all five tests pass. Its path must not contain
            ' "sentistrength_data" in any case, and must not contain "stanford-segmenter" in the
            ' exact case given. Its own name must not contain "vocabularies" or start with "_". It
            ' must also hold a marker that b_ValidProjectFolder accepts. For example,
            ' "C:\data\_Temp" is skipped by the underscore test.
            sProjects = IO.Directory.GetDirectories(sgRSSDataFolder)
            For Each sProject In sProjects
                'Only list project folders if they meet certain other criteria
                If Not sProject.ToLower.IndexOf("sentistrength_data") >= 0 Then
                    If Not s_GetFileNameOfFile(sProject).IndexOf("vocabularies") >= 0 Then
                        If Not sProject.IndexOf("stanford-segmenter") >= 0 Then
                            If Not s_GetFileNameOfFile(sProject).IndexOf("_") = 0 Then
                                If b_ValidProjectFolder(sProject) Then
                                    ' Keeps only the last path segment, so "C:\data\Elections" is
                                    ' listed as "Elections"; under Mono the last separator may be "/".
                                    iPos = Math.Max(InStrRev(sProject, "\"), InStrRev(sProject, "/"))
                                    If iPos > 0 Then sProject = Mid(sProject, iPos + 1)
                                    lstProjects.Items.Add(sProject)
                                End If
                            End If
                        End If
                    End If
                End If
            Next sProject
        Else
            ' An empty setting and a folder that does not exist get different messages, so the
            ' user knows whether to edit the ini file or create the folder.
            If sgRSSDataFolder = "" Then
                MsgBox(sErrorMsg & "not found in rssmonitor.ini file! Please fix this.")
            Else
                MsgBox(sErrorMsg & "does not exist!! " & sgRSSDataFolder)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts a folder as a project as soon as one known subfolder or file is found. The order of
    ''' the checks only decides which one returns first. Paths are joined with "\". The argument is
    ''' passed ByRef but is never changed.
    ''' </summary>
    Private Function b_ValidProjectFolder(ByRef sFoldername As String) As Boolean
        If IO.Directory.Exists(sFoldername & "\_Temp") Then Return True
        If IO.Directory.Exists(sFoldername & "\raw data") Then Return True
        If IO.Directory.Exists(sFoldername & "\latest feed") Then Return True
        If IO.Directory.Exists(sFoldername & "\time series") Then Return True
        If IO.Directory.Exists(sFoldername & "\time series date sorted") Then Return True
        If IO.Directory.Exists(sFoldername & "\daily index") Then Return True
        If IO.Directory.Exists(sFoldername & "\complete binary items") Then Return True
        If IO.Directory.Exists(sFoldername & "\complete index") Then Return True
        If IO.File.Exists(sFoldername & "\about.txt") Then Return True
        If IO.File.Exists(sFoldername & "\rssindex.txt") Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Returns True when the directory can be made. On any exception it shows the message with
    ''' ex.Message and returns False.
    ''' </summary>
    Private Function b_SafeMakeDir(ByRef sPath As String) As Boolean
        Dim sPartialPath As String

        Try
            Dim iParentDirPos As Integer
            ' InStr is 1-based and returns 0 when the text is not found. These two calls find the
            ' second "\", which is 5 in "C:\a\b".
            iParentDirPos = InStr(sPath, "\")
            iParentDirPos = InStr(iParentDirPos + 1, sPath, "\")


            While iParentDirPos > 0

                sPartialPath = sPath.Substring(0, iParentDirPos - 2)
                If IO.Directory.Exists(sPartialPath) Then
                    IO.Directory.CreateDirectory(sPartialPath)
                End If

                iParentDirPos = InStr(iParentDirPos + 1, sPath, "\")
            End While

            ' Directory.CreateDirectory creates any missing parent folders and does nothing if the
            ' folder already exists, so this one call builds the full path.
            IO.Directory.CreateDirectory(sPath)
            b_SafeMakeDir = True
        Catch ex As Exception

            MsgBox("Error! Can't make directory " & sPartialPath & vbNewLine & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs each time the selected project changes. It enables the three project buttons, shows
    ''' that project's about.txt, lists its subproject and feed-list files, and counts them in
    ''' igSubProjectsCount.
    ''' </summary>
    Private Sub lstProjects_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstProjects.SelectedIndexChanged
        Dim sAboutFile As String
        Dim sWorkingString As String
        Dim sFoldername As String
        Dim fReader As StreamReader

        ' SelectedIndex is -1 when the selection is cleared, for example after the list is
        ' refilled, so there is no item to read.
        If lstProjects.SelectedIndex < 0 Then Exit Sub
        sAboutFile = sgRSSDataFolder & lstProjects.Items.Item(lstProjects.SelectedIndex).ToString & "\about.txt"

        cmdOpenSelectedProject.Enabled = True
        cmdDeleteSelectedProject.Enabled = True
        cmdMakeTweetersProject.Enabled = True

        ' When there is no about.txt, the box is hidden so text from the project selected before
        ' does not stay on screen.
        If IO.File.Exists(sAboutFile) Then
            fReader = New StreamReader(sAboutFile)
            txtAbout.Text = fReader.ReadToEnd
            fReader.Close()
            txtAbout.Visible = True
            txtAbout.BackColor = Color.White
        Else
            txtAbout.Visible = False
        End If

        'Fill up the subproject box

        On Error Resume Next

        sFoldername = sgRSSDataFolder & lstProjects.Text & "\subprojects"

        ' The count starts at zero for each selection and grows by one for every .dat and .txt
        ' file in both the subproject list and the feed-list list.
        igSubProjectsCount = 0

        lstSubProjects.Items.Clear()

        If IO.Directory.Exists(sFoldername) Then

            'Get .dat files in folder
            sWorkingString = Dir(sFoldername & "\*.dat", FileAttribute.Normal)
            ' Dir with a pattern returns the first match, and each later Dir() with no argument
            ' returns the next match. An empty string ends the loop.
            Do While sWorkingString <> ""
                ' Drops the four-character extension, so "Sports.dat" is listed as "Sports".
                lstSubProjects.Items.Add(sWorkingString.Substring(0, sWorkingString.Length - 4))
                sWorkingString = Dir()

                igSubProjectsCount += 1
            Loop

            'Get .txt files in folder
            sWorkingString = Dir(sFoldername & "\*.txt", FileAttribute.Normal)
            Do While sWorkingString <> ""
                lstSubProjects.Items.Add(sWorkingString.Substring(0, sWorkingString.Length - 4))
                sWorkingString = Dir()

                igSubProjectsCount += 1
            Loop

        ElseIf Not IO.Directory.Exists(sFoldername) Then
            IO.Directory.CreateDirectory(sFoldername)
        End If

        'Fill up the feed lists box

        lstFeedLists.Items.Clear()

        ' Dir with the Directory attribute returns the folder's name when the feedlists folder
        ' exists, and an empty string otherwise.
        If Dir(sFoldername & "\feedlists", FileAttribute.Directory) <> "" Then
            'Get .dat files in folder
            sWorkingString = Dir(sFoldername & "\feedlists\*.dat", FileAttribute.Normal)
            Do While sWorkingString <> ""
                lstFeedLists.Items.Add(sWorkingString.Substring(0, sWorkingString.Length - 4))
                sWorkingString = Dir()

                igSubProjectsCount += 1
            Loop

            'Get .txt files in folder
            sWorkingString = Dir(sFoldername & "\feedlists\*.txt", FileAttribute.Normal)
            Do While sWorkingString <> ""
                lstFeedLists.Items.Add(sWorkingString.Substring(0, sWorkingString.Length - 4))
                sWorkingString = Dir()

                igSubProjectsCount += 1
            Loop
        ElseIf Not IO.Directory.Exists(sFoldername & "\feedlists") Then
            IO.Directory.CreateDirectory(sFoldername & "\feedlists")
        End If

    End Sub

    ''' <summary>
    ''' Cuts the text at its last "/", keeping only what comes before it, and then replaces every
    ''' remaining "/" with "%2F". For example, "ex.co/abc/" becomes "ex.co/abc" and then
    ''' "ex.co%2Fabc", while "ex.co/abc" becomes "ex.co". Text with no "/" is returned unchanged.
    ''' </summary>
    Public Function s_MakeFolderNameFromShortURL(ByRef sShortURL As String) As String
        'Function returns a plausible folder name from a shortened url.
        Dim i As Integer
        Dim iLength As Integer
        Dim sWorkingString As String

        sWorkingString = sShortURL
        If InStr(sWorkingString, "/") > 0 Then
            'Check that there is a last slash
            iLength = Len(sWorkingString)
            For i = iLength To 1 Step -1
                If Mid(sWorkingString, i, 1) = "/" Then
                    sWorkingString = sWorkingString.Substring(0, i - 1)
                    Exit For
                End If
            Next i

            If InStr(sWorkingString, "/") > 0 Then
                i = InStr(sWorkingString, "/")
                Do While i > 0
                    sWorkingString = sWorkingString.Substring(0, i - 1) & "%2F" & Mid(sWorkingString, i + 1)
                    ' The "%2F" that was put in fills positions i to i+2, so the search starts
                    ' again at i+3.
                    i = InStr(i + 3, sWorkingString, "/")
                Loop

            End If
        End If

        Return sWorkingString

    End Function

    ''' <summary>
    ''' Re-checks the name on every key press, so the buttons follow what is typed.
    ''' </summary>
    Private Sub txtNewProjectName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtNewProjectName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' KeyPress fires before the typed character reaches Text, so a printable character is
        ' appended here to check the name as it will read.
        EnableSuitableButtons(If(Char.IsControl(eventArgs.KeyChar), txtNewProjectName.Text, txtNewProjectName.Text & eventArgs.KeyChar))

        ' A null character is marked as handled, so it never reaches the text box.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks the name again when the box loses focus, which covers text pasted without key
    ''' presses. Cancel is written back as it was, so focus is never kept in the box.
    ''' </summary>
    Private Sub txtNewProjectName_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtNewProjectName.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        EnableSuitableButtons(txtNewProjectName.Text)
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub EnableSuitableButtons(ByRef sNewProjectName As String)
        ' Both buttons are enabled only for a name that is not empty, passes the Windows name
        ' check, and does not start with "_". LoadProjectsFrame hides folders whose name starts
        ' with "_", so such a project would never appear in the list.
        If sNewProjectName <> "" AndAlso sNewProjectName.IndexOf("_") <> 0 AndAlso b_FilenameOrFoldernameSegmentIsValidWindowsName(sNewProjectName) Then
            cmdStartNewProject.Enabled = True
            cmdImportData.Enabled = True

        Else
            cmdStartNewProject.Enabled = False
            cmdImportData.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The static flag lets only the first call enter the loop, and every later call returns at
    ''' once. The loop never exits and writes a rising counter to the title, once per
    ''' ResponsiveSleep(1000).
    ''' </summary>
    Private Sub TitleUpdate()
        Static bTitleUpdateStarted As Boolean = False
        Static iTitleCounter As Integer

        If Not bTitleUpdateStarted Then
            bTitleUpdateStarted = True

            Do
                iTitleCounter = iTitleCounter + 1
                Me.Text = iTitleCounter
                ResponsiveSleep(1000)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the file is not there yet. It tries each location in turn and leaves after
    ''' the first attempt that throws no exception. A message appears only if the last location also
    ''' throws.
    ''' </summary>
    Private Sub TestFileDownload(ByRef sUkIrelandFile As String)

        Dim arrDownloadLocations =
            {"https://downloads.example/project/UKIrelandTweetsVocabulary.txt",
             "https://mirror1.example/project/pics/UKIrelandTweetsVocabulary.txt",
             "http://mirror2.example/pics/UKIrelandTweetsVocabulary.txt"}

        If Not IO.File.Exists(sUkIrelandFile) Then

            For i As Integer = 0 To UBound(arrDownloadLocations)
                Try
                    'Load list
                    Cursor = Cursors.WaitCursor
                    Application.DoEvents()
                    Dim sWordFrequencyReferenceSetFile As String = arrDownloadLocations(i)
                    Dim byData() As Byte
                    Dim sHeaders As String = ""
                    Dim sProblemDescription As String = ""
                    byData = httpClass.by_GetURLDataBin(sWordFrequencyReferenceSetFile, sHeaders, sProblemDescription)
                    ' The file is written only when more than one byte came back. FileMode.Create
                    ' makes a new file or overwrites one that exists.
                    If byData.Length > 1 Then
                        'Save the file
                        Dim fsFileStream As New FileStream(sUkIrelandFile, FileMode.Create)
                        fsFileStream.Write(byData, 0, byData.Length)
                        fsFileStream.Close()
                    End If
                    Cursor = Cursors.Default
                    Application.DoEvents()
                    Exit For
                Catch ex As Exception
                    If i = UBound(arrDownloadLocations) Then
                        MsgBox("[cmdLoadWordFrequencyReferenceSet] Can't save file " & sUkIrelandFile & " from " & UBound(arrDownloadLocations) + 1 & " web locations! Please instead download the zipfile SentimentAndGender_subfolders_of_moz_data.zip from here https://downloads.example/project and unzip it inside the moz_data folder and try again.", , ex.Message)
                        Cursor = Cursors.Default
                        Exit For
                    End If
                End Try
            Next

        End If

    End Sub

    ''' <summary>
    ''' Each assignment to sQueryTrimmed replaces the one before it, so only the last query is sent.
    ''' That query is an EQ match on sUsername with cursor 0, max_count 100, and the date range from
    ''' sStartDate to sEndDate.
    ''' </summary>
    Private Sub cmdUtilities_Click(sender As Object, e As EventArgs) Handles cmdUtilities.Click

        TikTok.sgTikTokClientKey = "YOUR_TIKTOK_CLIENT_KEY"
        TikTok.sgTikTokClientSecret = "YOUR_TIKTOK_CLIENT_SECRET"
        Dim sQuery As String = "{ ""query"": { ""and"": [ { ""operation"": ""IN"", ""field_name"": ""region_code"", ""field_values"": [""JP"", ""US""] }, {""operation"": ""EQ"", ""field_name"": ""hashtag_name"", ""field_values"":[""animal""] } ],  ""not"": [ {""operation "": ""EQ"", ""field_name"": ""video_length"", ""field_values"": [""SHORT""] } ] }, ""max_count"": 100, ""cursor"": 0, ""start_date"": ""20230101"", ""end_date"": ""20230115""}"
        'Same query trimmed of spaces
        Dim sQueryTrimmed As String = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""region_code"", ""field_values"": [""JP"", ""US""]}, {""operation"":""EQ"", ""field_name"":""hashtag_name"", ""field_values"":[""animal""]} ], ""not"": [ {""operation"": ""EQ"", ""field_name"": ""video_length"", ""field_values"": [""SHORT""]} ]}, ""max_count"": 100, ""cursor"": 0, ""start_date"": ""20230101"", ""end_date"": ""20230115""}"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""region_code"", ""field_values"": [""JP"", ""US""]}, {""operation"":""EQ"", ""field_name"":""hashtag_name"", ""field_values"":[""animal""]} ] }, ""max_count"": 100, ""cursor"": 0, ""start_date"": ""20230101"", ""end_date"": ""20230115""}"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""region_code"", ""field_values"": [""JP"", ""US""]} ] }, ""max_count"": 100, ""cursor"": 0, ""start_date"": ""20230101"", ""end_date"": ""20230115""}"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""username"", ""field_values"": [""booktok"", ""championsleague""]} ] }, ""max_count"": 100, ""cursor"": 0, ""start_date"": ""20230101"", ""end_date"": ""20230115""}"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""username"", ""field_values"": [""championsleague""]} ] }, ""max_count"": 100, ""cursor"": 0, ""start_date"": ""20230101"", ""end_date"": ""20230115""}"
        Dim sStartDate As String = "20230101"
        Dim sEndDate As String = "20230115"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""username"", ""field_values"": [""championsleague""]} ] }, ""max_count"": 100, ""cursor"": 0, ""start_date"": """ & sStartDate & """, ""end_date"": """ & sEndDate & """}"
        Dim sUsername As String = "championsleague"
        Dim sCursor As String = "0"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""username"", ""field_values"": [""" & sUsername & """]} ] }, ""max_count"": 100, ""cursor"": " & sCursor & ", ""start_date"": """ & sStartDate & """, ""end_date"": """ & sEndDate & """}"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""IN"", ""field_name"": ""username"", ""field_values"": [""" & sUsername & """]} ] }, ""max_count"": 100, ""cursor"": " & sCursor & ", ""start_date"": """ & sStartDate & """, ""end_date"": """ & sEndDate & """}"
        sQueryTrimmed = "{""query"": {""and"": [ {""operation"": ""EQ"", ""field_name"": ""username"", ""field_values"": [""" & sUsername & """]} ] }, ""max_count"": 100, ""cursor"": " & sCursor & ", ""start_date"": """ & sStartDate & """, ""end_date"": """ & sEndDate & """}"

        ' The access token is set first, so the video-list request that follows can use it.
        TikTok.TikTokSetAccessToken()
        TikTok.TikTokTESTGetVideoList(sQueryTrimmed)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Sets the split-by-time options before the filename is parsed, so d_GetDateFromFileName
        ' reads the text under those settings. The suggested text shows the dotted filename form
        ' that is expected.
        bgSplitDataByHour = True
        igSplitDataByMinutes = 5
        Dim sdate As String : sdate = InputBox("", , "2008.1.2.17.55.xml")
        MsgBox(Format(d_GetDateFromFileName(sdate), "General date"))

    End Sub

    Private Sub lklblNewProjectHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklblNewProjectHelp.LinkClicked
        ' Opens the help page found at twitter.sgMozdehUrl followed by the page name.
        zPARSEURL.ActivateLinkLabelLink(lklblNewProjectHelp, twitter.sgMozdehUrl & "TwitterQuerySetGeneration.html")
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Shows the entered text next to its percent-encoded form from Uri.EscapeDataString. The
        ' suggested text has quotes and commas, which both get encoded.
        Dim sUrl As String = InputBox("Enter url part to translate", , """54,-3,500km")
        MsgBox(sUrl & vbCrLf & Uri.EscapeDataString(sUrl))
    End Sub

    ''' <summary>
    ''' Takes one trailing "\" off the typed name and refuses a name that is empty or already used
    ''' as a folder in sgRSSDataFolder. It then turns the button off and runs the importer for the
    ''' number chosen.
    ''' </summary>
    Private Sub cmdImportData_Click(sender As Object, e As EventArgs) Handles cmdImportData.Click
        sgActiveProject = txtNewProjectName.Text
        If sgActiveProject.EndsWith("\") Then sgActiveProject = sgActiveProject.Substring(0, sgActiveProject.Length - 1)
        If sgActiveProject = "" Then
            MsgBox("Please enter a name for your new project in the box on the screen.")
            Return
        End If

        If IO.Directory.Exists(sgRSSDataFolder & sgActiveProject) Then
            MsgBox("The project " & sgActiveProject & " already exists. To open it, select it from the project list and click Open Selected Project.")
            Return
        End If

        cmdImportData.Enabled = False

        Dim sImportFormatChoice As String
        Dim sMsg As String
        sMsg = "Where is your data from?" & vbCrLf &
            "1 TikTok comments collected by Mozdeh" & vbCrLf &
            "2 TikTok *video descriptions* in standard Mozdeh or Webometric Analyst format" & vbCrLf &
            "3 YouTube comments in standard Mozdeh or Webometric Analyst format" & vbCrLf &
            "4 Scopus API bibliometric data" & vbCrLf &
            "5 TripAdvisor plain text files extracted from SocSciBot crawl" & vbCrLf &
            "6 Twitter in standard Mozdeh or Webometric Analyst format" & vbCrLf &
            "7 Other tab-delimited format data" & vbCrLf & vbCrLf &
            "8 Facebook comments downloaded by Netvizz (Bernhard Rieder)" & vbCrLf &
            "9 Reddit comments downloaded from files.pushshift.io/reddit/comments/ [processing may take days]" & vbCrLf &
            "10 Reddit comments in .tab files extracted using (9) above from files.pushshift.io/reddit/comments/ [also slow]" & vbCrLf &
            "11 PMC citation contexts extracted by Webometric Analyst" & vbCrLf &
            "12 Text only, not tab delimited. One text per line" & vbCrLf &
            "13 Web pages (some formats), including crawled TripAdvisor web pages" & vbCrLf &
            "0 Quit"
        ' The answer is trimmed, so " 3 " picks option 3. Cancel returns an empty string, which
        ' matches no Case, so no importer runs.
        sImportFormatChoice = InputBox(sMsg, "Input format choice [One label per ID]", "2").Trim

        Select Case sImportFormatChoice
            Case "0"
                ' Turns the button back on when the user quits, so another import can be started.
                cmdImportData.Enabled = True
                Exit Sub
            Case "1"
                ConvertTikTokFilesToMozdehFormat()
            Case "2"
                ConvertTikTokVideoFilesToMozdehFormat()
            Case "3"
                ConvertYouTubeFilesToMozdehFormat()
            Case "4"
                ConvertScopusFilesToMozdehFormat()
            Case "5"
                ConvertTripAdvisorFilesToMozdehFormat()
            Case "6"
                ConvertTwitterFilesToMozdehFormat()
            Case "7"
                ConvertAnyFilesToMozdehFormat()
            Case "8"
                ConvertNetVizzFacebookFilesToMozdehFormat()
            Case "9"
                ConvertPushShiftRedditFilesToMozdehFormat()
            Case "10"
                ConvertPushShiftTabRedditFilesToMozdehFormat()
            Case "11"
                ConvertPmcCitationContextsToMozdehFormat()
            Case "12"
                ConvertTextFilesToMozdehFormat()
            Case "13"
                Dim frmImportWizard As New frmDataImportWizard
                frmImportWizard.ShowDialog()
                ' Adds the trailing "\" that OpenSelectedProject expects, as
                ' ConvertTextFilesToMozdehFormat also does.
                sgActiveProject = sgActiveProject & "\"
                OpenSelectedProject()
        End Select

    End Sub

    ''' <summary>
    ''' Takes every *.txt file in a chosen folder, can anonymise those files first, and converts
    ''' them into the new project folder. It then adds a note to about.txt, asks for the language
    ''' options, and opens the project.
    ''' </summary>
    Private Sub ConvertTextFilesToMozdehFormat()
        Dim sTextFolder As String
        Dim sReplyFilter As String = "*.txt"
        fbdFolderBrowser.Description = "Select folder with saved plain text files. All *.txt files in this folder will be processed."
        ' Cancelling the folder dialog leaves this import.
        If Not fbdFolderBrowser.ShowDialog() = DialogResult.OK Then Exit Sub
        sTextFolder = fbdFolderBrowser.SelectedPath
        Dim sAnonmiseFiles As String = InputBox("Anonymise files?" & vbCrLf &
                                       "F: Full anonymisation - @usernames replaced with numbers and user channel IDs replaced with numbers." & vbCrLf &
                                       "P: Partial anonymisation - as above but separate files created with the username/number and channelID/number indexes, and copies of original comment files saved." & vbCrLf &
                                       "N: No - no anonymisation.", "Anonymisation may be necessary for ethical purposes.", "N")
        ' Cancel returns an empty string, which is treated as "N", so Substring(0, 1) always has a
        ' character to read.
        If sAnonmiseFiles Is Nothing OrElse sAnonmiseFiles = "" Then sAnonmiseFiles = "N"
        ' Only the first letter counts, in any case, so "Full" acts as "f". Any letter other than
        ' f or p means no anonymisation.
        Select Case sAnonmiseFiles.Substring(0, 1).ToLower
            Case "f"
                TextProcessing.AnonymiseAllTextFilesInFolder(sTextFolder, "*.txt", False, False, Me)
            Case "p"
                TextProcessing.AnonymiseAllTextFilesInFolder(sTextFolder, "*.txt", True, True, Me)
        End Select
        Dim sReplyFiles As String() = Directory.GetFiles(sTextFolder, sReplyFilter)
        ' UBound of an empty array is -1. End then stops the whole program, not just this import.
        If UBound(sReplyFiles) < 0 Then
            MsgBox("Error! No files found in  ending in " & sReplyFilter)
            End
        End If

        Text = "Working..."
        Cursor = Cursors.WaitCursor
        ' sgActiveProject has no trailing "\" at this point, so the output folder is the data
        ' folder joined to the bare project name.
        twitterMonitor.ConvertTextFilesToMozdehFormatUTF8(sTextFolder, sReplyFilter, "", sgRSSDataFolder & sgActiveProject, False, Me)
        ' Opens about.txt in append mode and creates it if missing. That file also lets
        ' b_ValidProjectFolder list the project, and it is the text shown when the project is
        ' selected.
        Dim strwTemp As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        strwTemp.WriteLine("Data from tab-delimited file(s)")
        strwTemp.WriteLine("Imported from folder " & sTextFolder)
        strwTemp.Close()
        ' The "\" is added only after every path above has been built, so those paths are not
        ' affected by it.
        sgActiveProject = sgActiveProject & "\"
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile("")
        OpenSelectedProject()
    End Sub

End Class
