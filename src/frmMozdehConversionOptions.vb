' Collects the options for converting a folder of tab-separated text data into a project: which
' columns hold the label, author, date, text, author ID or URL, retweet count, gender and extra
' info, plus filtering, sampling and date-range choices. The column boxes are filled by the preset
' buttons, the data type combo box or GuessColumns, and every change to one of them recolours the
' boxes against igColCount. Results stay in the controls and public fields after cmdOK closes the
' form, so callers read them afterwards. The JK preset may also rewrite the .txt files in
' sgInputDataFolder once, leaving .bak copies.
Option Explicit On

Imports System.IO

Public Class frmMozdehConversionOptions

    ''' <summary>
    ''' Highest column number treated as plausible; WarningColours turns a column box red when its
    ''' value exceeds this, e.g. "150" against 100.
    ''' </summary>
    Public igColCount As Int32 = 100
    ''' <summary>
    ''' Together with bgPickingEndDate, records which date box opened the calendar, so
    ''' mcdCalendarPick_DateChanged knows which bound to write.
    ''' </summary>
    Dim bgPickingStartDate As Boolean
    Dim bgPickingEndDate As Boolean = False
    ''' <summary>
    ''' Start and end of the picked date range, set only from the calendar; dgEndDate is stored one
    ''' day after the picked day.
    ''' </summary>
    Public dgStartDate As Date
    Public dgEndDate As Date
    ''' <summary>
    ''' Makes GiveCalendarInfo show its message at most once per form instance.
    ''' </summary>
    Dim bgCalendarInfoGiven As Boolean = False
    ''' <summary>
    ''' When empty, the JK preset skips reformatting the data files.
    ''' </summary>
    Public sgInputDataFolder As String
    ''' <summary>
    ''' Sampling code chosen in cmdOK_Click: 0 unlimited, 1 daily, 2 weekly, 3 monthly, 4 yearly, 5
    ''' one ever, 6 per file, 7 merge all.
    ''' </summary>
    Public igPickOneTextAtRandomPerPeriod As Int32 = 0

    ''' <summary>
    ''' Turns the form's choices into the values read after closing, and only closes once an author
    ''' column is available.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        'Set the number of tweets per user per day via these global variables
        If optTextsPerUserDaily.Checked Then igPickOneTextAtRandomPerPeriod = 1
        ' Each checked option overwrites the code in turn, so if none is checked the previous
        ' value, initially 0, is kept.
        If optTextsPerUserWeekly.Checked Then igPickOneTextAtRandomPerPeriod = 2
        If optTextsPerUserMonthly.Checked Then igPickOneTextAtRandomPerPeriod = 3
        If optTextsPerUserYearly.Checked Then igPickOneTextAtRandomPerPeriod = 4
        If optTextsPerUserOneEver.Checked Then igPickOneTextAtRandomPerPeriod = 5
        If optTextsPerUserPerFile.Checked Then igPickOneTextAtRandomPerPeriod = 6
        If optTextsPerUserUnlimited.Checked Then igPickOneTextAtRandomPerPeriod = 0
        If optTextsPerUserMergeAll.Checked Then igPickOneTextAtRandomPerPeriod = 7

        'Set years to 0 if year filtering not activated
        If chkFilterByYear.Checked = False Then
            ' A year range of 0 to 0 is what the validation messages describe as ignoring the year
            ' range.
            txtFirstYear.Text = "0"
            txtLastYear.Text = "0"
        End If

        'Remove all spaces from tweeters to extract as these are are not allowed and will never be matched.
        If txtTweetersToExtract.Text <> "" Then txtTweetersToExtract.Text = txtTweetersToExtract.Text.Replace(" ", "")

        ' Any value other than "-1", including an empty box, counts as a gender column and
        ' triggers the reminder.
        If txtGenderColumn.Text <> "-1" Then
            MsgBox("To activate the gender information:" & vbCrLf & "After the project has been indexed and when you see the Search screen, select" & vbCrLf & vbCrLf & "Load gender as recorded in original tweet info file and saved to headers" & vbCrLf & vbCrLf & "from the Advanced menu.")
        End If

        'Send the user name to the URL column if that is the same
        If txtAuthorIDorURLCol.Text = "" OrElse txtAuthorIDorURLCol.Text.Trim = "-1" Then
            ' Falls back to the author name column when no ID or URL column is set; e.g. author
            ' "8" and ID blank gives ID "8".
            If txtTweetAuthorCol.Text <> "" AndAlso txtTweetAuthorCol.Text.Trim <> "-1" Then
                txtAuthorIDorURLCol.Text = txtTweetAuthorCol.Text
            Else
                ' Exiting here skips Me.Close, so the form stays open for the user to correct the
                ' columns.
                MsgBox("Author name column must be selected.")
                Exit Sub
            End If
        End If

        Me.Close()

    End Sub

    Private Sub optFilterIdenticalTweetsFromSameTweeter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFilterIdenticalTweetsFromSameTweeter.CheckedChanged
        ' The copy options only apply when a duplicate filter is on; the label warning depends on
        ' the same choice.
        EnableFilterOptions()
        LabelWarning()
    End Sub
    ''' <summary>
    ''' Enables the three copy options exactly when either duplicate-filtering option is checked.
    ''' </summary>
    Private Sub EnableFilterOptions()
        Dim bTemp As Boolean = False
        If optFilterIdenticalTweets.Checked OrElse optFilterIdenticalTweetsFromSameTweeter.Checked Then bTemp = True
        chkRemoveAtNames.Enabled = bTemp
        chkRemoveHashtags.Enabled = bTemp
        chkRemoveLinks.Enabled = bTemp
    End Sub
    Private Sub optFilterIdenticalTweets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFilterIdenticalTweets.CheckedChanged
        EnableFilterOptions()
        LabelWarning()
    End Sub
    Private Sub optDontFilterTweets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDontFilterTweets.CheckedChanged
        EnableFilterOptions()
        LabelWarning()
    End Sub

    ''' <summary>
    ''' The year boxes are only editable while year filtering is on; cmdOK_Click zeroes them
    ''' otherwise.
    ''' </summary>
    Private Sub chkFilterByYear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilterByYear.CheckedChanged
        txtFirstYear.Enabled = chkFilterByYear.Checked
        txtLastYear.Enabled = chkFilterByYear.Checked
    End Sub

    Private Sub txtFirstYear_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFirstYear.Validating

        Dim TextValue As Integer

        'Check the text entered into txtFirstYear is a number 
        Try
            ' Val returns 0 for text that does not start with a number, e.g. "abc" gives 0, which
            ' the message treats as ignoring the range.
            TextValue = Val(txtFirstYear.Text)
        Catch excp As Exception
            MsgBox("Sorry, you must enter a valid number. Enter 0 to ignore the year range.")
            e.Cancel = True
        End Try
    End Sub

    Private Sub txtLastYear_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLastYear.Validating

        Dim TextValue As Integer

        'Check the text entered into txtLastYear is a number 
        Try
            TextValue = Val(txtLastYear.Text)
        Catch excp As Exception
            MsgBox("Sorry, you must enter a valid number. Enter 0 to ignore the year range.")
            e.Cancel = True
        End Try

    End Sub
    Private Sub txtLabelsToExtract_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtLabelsToExtract.Validating
        LabelWarning()
    End Sub
    Private Sub chkIgnoreTweetsWithDifferentLabel_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkIgnoreTweetsWithDifferentLabel.CheckedChanged
        LabelWarning()
    End Sub
    ''' <summary>
    ''' Shown when label filtering may interact with duplicate removal: labels are given and either
    ''' different-label tweets are ignored or a duplicate filter is selected.
    ''' </summary>
    Private Sub LabelWarning()
        If (chkIgnoreTweetsWithDifferentLabel.Checked Or Not optDontFilterTweets.Checked) AndAlso txtLabelsToExtract.Text <> "" Then
            MsgBox("Warning! Duplicate removal occurs BEFORE all label checks so a valid label tweet might be removed if it is identical to a tweet with a different label")
        End If
    End Sub

    ''' <summary>
    ''' Fills the data type list, colours the column boxes and enlarges the form so that cmdOK and
    ''' chkIgnoreSentiment fit with an 80-pixel margin.
    ''' </summary>
    Private Sub frmMozdehConversionOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cboDataType.Items.Add("Twitter")
        cboDataType.Items.Add("Patents")

        WarningColours()

        ' E.g. cmdOK at Y = 500 with height 30 makes the form at least 610 pixels tall.
        If Me.Height < cmdOK.Height + cmdOK.Location.Y + 80 Then Me.Height = cmdOK.Height + cmdOK.Location.Y + 80
        If Me.Width < cmdOK.Width + cmdOK.Location.X + 80 Then Me.Width = cmdOK.Width + cmdOK.Location.X + 80
        If Me.Height < chkIgnoreSentiment.Height + chkIgnoreSentiment.Location.Y + 80 Then Me.Height = chkIgnoreSentiment.Height + chkIgnoreSentiment.Location.Y + 80
        If Me.Width < chkIgnoreSentiment.Width + chkIgnoreSentiment.Location.X + 80 Then Me.Width = chkIgnoreSentiment.Width + chkIgnoreSentiment.Location.X + 80

    End Sub

    ''' <summary>
    ''' Rechecks all six main column boxes; any exception is swallowed so a recolouring failure
    ''' never interrupts editing.
    ''' </summary>
    Private Sub WarningColours()
        Try
            WarningColours(txtTweetAuthorCol, igColCount)
            WarningColours(txtTweetLabelCol, igColCount)
            WarningColours(txtTweetDateCol, igColCount)
            WarningColours(txtTweetTextCol, igColCount)
            WarningColours(txtAuthorIDorURLCol, igColCount)
            WarningColours(txtTweetRetweetCol, igColCount)
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Red when the numeric value exceeds iMaxCol, otherwise black; non-numeric text gives Val 0
    ''' and stays black.
    ''' </summary>
    Private Sub WarningColours(ByRef txtText As TextBox, ByVal iMaxCol As Int32)
        If Val(txtText.Text) > iMaxCol Then
            txtText.ForeColor = Color.Red
        Else
            txtText.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Guesses 1-based column numbers from header names by case-insensitive substring matching; the
    ''' array elements longer than two characters are lowercased in place. A later header that
    ''' matches the same test overwrites an earlier one, e.g. "Date", "Text", "Author" sets date 1,
    ''' text 2 and author 3. An empty array leaves everything but the extra info boxes untouched.
    ''' </summary>
    Public Sub GuessColumns(ByRef sHeaders() As String)

        Dim bAuthorFound As Boolean, bNameFound As Boolean
        Dim iHeader As Int32

        ' Extra info columns are never guessed, so they are reset to "not used".
        txtExtraInfoCol1.Text = "-1"
        txtExtraInfoCol2.Text = "-1"

        For iHeader = 0 To UBound(sHeaders)
            If sHeaders(iHeader).Length > 2 Then '"text" is 4 letters and is what most files have so no point looping unless a longer string
                sHeaders(iHeader) = sHeaders(iHeader).ToLower
                ' The text test comes first, so a header such as "textdate" counts as text, not as
                ' a date.
                If sHeaders(iHeader).IndexOf("text") >= 0 OrElse sHeaders(iHeader).IndexOf("title") >= 0 Then
                    txtTweetTextCol.Text = CStr(iHeader + 1)
                ElseIf sHeaders(iHeader).IndexOf("authorid") >= 0 Then 'only one "id" so this must come first
                    txtAuthorIDorURLCol.Text = CStr(iHeader + 1)
                    bNameFound = True
                ElseIf sHeaders(iHeader).IndexOf("author") >= 0 Then
                    txtTweetAuthorCol.Text = CStr(iHeader + 1)
                    bAuthorFound = True
                ElseIf sHeaders(iHeader).IndexOf("date") >= 0 OrElse sHeaders(iHeader).IndexOf("year") >= 0 Then
                    txtTweetDateCol.Text = CStr(iHeader + 1)
                ElseIf sHeaders(iHeader).IndexOf("gender") >= 0 OrElse sHeaders(iHeader).IndexOf("female") >= 0 Then
                    txtGenderColumn.Text = CStr(iHeader + 1)
                ElseIf sHeaders(iHeader).IndexOf("retweets") >= 0 OrElse sHeaders(iHeader).IndexOf("citations") >= 0 OrElse sHeaders(iHeader).IndexOf("score") >= 0 OrElse sHeaders(iHeader).IndexOf("rating") >= 0 Then
                    txtTweetRetweetCol.Text = CStr(iHeader + 1)
                End If
            End If
        Next iHeader

        ' With only an "authorid" header, its column serves as the author name column too.
        If bAuthorFound = False And bNameFound Then
            txtTweetAuthorCol.Text = txtAuthorIDorURLCol.Text
        End If

    End Sub

    Private Sub txtTweetLabelCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTweetLabelCol.TextChanged
        WarningColours()
    End Sub

	Private Sub txtTweetAuthorCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTweetAuthorCol.TextChanged
		WarningColours()
	End Sub

	Private Sub txtTweetDateCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTweetDateCol.TextChanged
		WarningColours()
	End Sub

	Private Sub txtTweetTextCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTweetTextCol.TextChanged
		WarningColours()
	End Sub

	Private Sub txtTweetNameCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAuthorIDorURLCol.TextChanged
		WarningColours()
	End Sub

	Private Sub txtTweetRetweetCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTweetRetweetCol.TextChanged
		WarningColours()
	End Sub

    ''' <summary>
    ''' Applies preset column layouts for the two listed data types, then recolours since the
    ''' numbers changed.
    ''' </summary>
    Private Sub cboDataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDataType.SelectedIndexChanged

        Select Case cboDataType.Text

            Case "Twitter"
                txtTweetLabelCol.Text = "1"
                lblLabel.Text = "Column containing label of tweet"
                txtTweetAuthorCol.Text = "8"
                txtTweetDateCol.Text = "3"
                txtTweetTextCol.Text = "4"
                txtAuthorIDorURLCol.Text = "9"
                txtTweetRetweetCol.Text = "11"

            Case "Patents"
                txtTweetLabelCol.Text = "4"
                lblLabel.Text = "Column containing label of patent"
                txtTweetAuthorCol.Text = "1"
                txtTweetDateCol.Text = "3"
                txtTweetTextCol.Text = "2"
                txtAuthorIDorURLCol.Text = "4"
                txtTweetRetweetCol.Text = "7"
        End Select
        WarningColours()

    End Sub

    ''' <summary>
    ''' Rejects zero, negative and non-numeric values (Val gives 0), keeping focus in the box until
    ''' a positive column is entered.
    ''' </summary>
    Private Sub txtTweetLabelCol_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTweetLabelCol.Validating

        Try
            If Val(txtTweetLabelCol.Text) <= 0.0 Then
                MsgBox("Sorry, the label must be a valid number and at least 1.")
                e.Cancel = True
            End If
        Catch exp As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same layout as the "Twitter" choice in cboDataType.
    ''' </summary>
    Private Sub cmdTwitterSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTwitterSettings.Click
        txtTweetLabelCol.Text = "1"
        txtTweetAuthorCol.Text = "8"
        txtTweetDateCol.Text = "3"
        txtTweetTextCol.Text = "4"
        txtAuthorIDorURLCol.Text = "9"
        txtTweetRetweetCol.Text = "11"
    End Sub

    Private Sub cmdPatents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPatents.Click
        txtTweetLabelCol.Text = "1"
        txtTweetAuthorCol.Text = "1"
        txtTweetDateCol.Text = "4"
        txtTweetTextCol.Text = "5"
        txtAuthorIDorURLCol.Text = "3"
        txtTweetRetweetCol.Text = "-1"
    End Sub
    ''' <summary>
    ''' Also selects removing identical texts from the same author.
    ''' </summary>
    Private Sub cmdTripAdvisorSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTripAdvisorSettings.Click
        txtTweetLabelCol.Text = "9"
        txtTweetAuthorCol.Text = "11"
        txtTweetDateCol.Text = "14"
        txtTweetTextCol.Text = "20"
        txtAuthorIDorURLCol.Text = "11"
        txtTweetRetweetCol.Text = "17"
        txtExtraInfoCol1.Text = "16" 'place of the hotel
        txtExtraInfoCol2.Text = "13" 'Coming from a week, month, thr.....
        ' Setting this option raises its CheckedChanged handler, which enables the copy options
        ' and may show the label warning.
        optFilterIdenticalTweetsFromSameTweeter.Checked = True
    End Sub

    ''' <summary>
    ''' Shows the calendar and directs its next selection to the start date; the caption tells the
    ''' user which bound is being picked.
    ''' </summary>
    Private Sub txtFirstDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFirstDate.Click
        mcdCalendarPick.Visible = True
        bgPickingStartDate = True
        bgPickingEndDate = False
        Me.Text = "Select start date"
    End Sub
    Private Sub txtLastDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLastDate.Click
        mcdCalendarPick.Visible = True
        bgPickingStartDate = False
        bgPickingEndDate = True
        Me.Text = "Select end date"
    End Sub

    ''' <summary>
    ''' Writes the picked day to whichever bound is being chosen; if no date box has been clicked
    ''' yet, both flags are false and nothing changes.
    ''' </summary>
    Private Sub mcdCalendarPick_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles mcdCalendarPick.DateChanged
        If bgPickingStartDate Then
            txtFirstDate.Text = mcdCalendarPick.SelectionStart
            dgStartDate = mcdCalendarPick.SelectionStart
        ElseIf bgPickingEndDate Then
            txtLastDate.Text = mcdCalendarPick.SelectionStart
            ' E.g. picking 5 March shows 5 March but stores 6 March, one day after the picked day.
            dgEndDate = mcdCalendarPick.SelectionStart.AddDays(1)
        End If
    End Sub
    Private Sub GiveCalendarInfo()
        If bgCalendarInfoGiven = False Then
            MsgBox("Please use the calendar only to enter the start and end dates. Dates you type into the text boxes will be ignored.")
            bgCalendarInfoGiven = True
        End If
    End Sub

    ''' <summary>
    ''' Preset layout that also sets the gender and first extra info columns.
    ''' </summary>
    Private Sub cmdRalrodorSettings_Click(sender As Object, e As EventArgs) Handles cmdRalrodorSettings.Click

        txtTweetLabelCol.Text = "9"
        txtTweetAuthorCol.Text = "1"
        txtTweetDateCol.Text = "2"
        txtTweetTextCol.Text = "10"
        txtAuthorIDorURLCol.Text = "1"
        txtTweetRetweetCol.Text = "5"
        txtGenderColumn.Text = "4"
        txtExtraInfoCol1.Text = "3"
        txtExtraInfoCol2.Text = "-1"

    End Sub

    ''' <summary>
    ''' Preset that also turns on ignoring sentiment and, if a data folder is known, rewrites its
    ''' files for this layout.
    ''' </summary>
    Private Sub cmdJKSettings_Click(sender As Object, e As EventArgs) Handles cmdJKSettings.Click

        txtTweetLabelCol.Text = "2"
        txtTweetAuthorCol.Text = "5"
        txtTweetDateCol.Text = "-1"
        txtTweetTextCol.Text = "7"
        txtAuthorIDorURLCol.Text = "5"
        txtTweetRetweetCol.Text = "-1"
        txtGenderColumn.Text = "6"
        txtExtraInfoCol1.Text = "-1"
        txtExtraInfoCol2.Text = "-1"

        chkIgnoreSentiment.Checked = True

        If sgInputDataFolder <> "" Then ReformatJkDataFilesIfNecessary()

    End Sub

    Private Sub cmdUsers_Click(sender As Object, e As EventArgs) Handles cmdUsers.Click

        txtTweetLabelCol.Text = "2"
        txtTweetAuthorCol.Text = "3"
        txtTweetDateCol.Text = "-1"
        txtTweetTextCol.Text = "5"
        txtAuthorIDorURLCol.Text = "1"
        txtTweetRetweetCol.Text = "-1"
        txtGenderColumn.Text = "-1"
        txtExtraInfoCol1.Text = "4"
        txtExtraInfoCol2.Text = "-1"

    End Sub

    ''' <summary>
    ''' End stops the whole application at once, without closing forms normally; only a Yes answer
    ''' does this.
    ''' </summary>
    Private Sub cmdQuit_Click(sender As Object, e As EventArgs) Handles cmdQuit.Click
        If MsgBox("Are you sure you want to quit?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then End
    End Sub

    ''' <summary>
    ''' Rewrites each .txt file in sgInputDataFolder without double quotes, keeping the original as
    ''' name.txt.bak. Only the header and lines with a non-empty seventh field are kept, and two
    ''' fields are rebuilt. Any existing .bak file in the folder marks the folder as done and skips
    ''' all work.
    ''' </summary>
    Private Sub ReformatJkDataFilesIfNecessary()

        Dim sFiles() As String
        Dim iFile As Int32
        Dim sOutputLine As String, sBits() As String
        Dim OldTextStrea As IO.StreamReader = Nothing
        Dim NewTextStrea As IO.StreamWriter = Nothing

        sFiles = System.IO.Directory.GetFiles(sgInputDataFolder, "*.bak")
        If UBound(sFiles) >= 0 Then Exit Sub 'jk data has already been processed in this data folder

        Dim sText As String = Me.Text
        ' Caption and wait cursor are restored in the Finally block, even if a file operation
        ' fails.
        Me.Text = "Please wait five minutes..."
        Me.Cursor = Cursors.WaitCursor
        ' Lets the form repaint the new caption and cursor before the long loop starts.
        Application.DoEvents()

        'The DBM_tweets.txt  and DBM_tweets.error.log files cannot be read into Excel due to the format and so these files need silumtaneously be reading into Excel and resaved to remove the quotes and make it compatible.
        'Searching cannot be done by any other text using ExcelDataBrowser as Excel does not retain the tweets at the bottom of each file which run over onto multiple lines.
        'To make it easier to check everything, the whole file is converted not just the DBM_tweets.txt  and DBM_tweets.error.log files as every file can be easily checked from now on using ExcelDataBrowser.
        'However, Excel cannot save to a name with the same extension so the text files are backed up with a .bak extension and replaced with .txt files without quotes.

        'Create backup weft files with the extension .bak and also create the new replacement files with quotes removed
        sFiles = System.IO.Directory.GetFiles(sgInputDataFolder, "*.txt")

        ' An exception stops the loop after closing the streams; files already renamed keep their
        ' .bak copy, which then stops later runs.
        Try
            For iFile = 0 To UBound(sFiles)

                'Move the files over
                File.Move(sFiles(iFile), sFiles(iFile) & ".bak")
                Application.DoEvents()

                'Create stream reader and writer
                OldTextStrea = New System.IO.StreamReader(sFiles(iFile) & ".bak")
                NewTextStrea = New System.IO.StreamWriter(sFiles(iFile))

                ' The first line is copied with quotes removed but is not split or filtered, so a
                ' header row always survives.
                sOutputLine = OldTextStrea.ReadLine
                If sOutputLine IsNot Nothing Then
                    NewTextStrea.WriteLine(sOutputLine.Replace("""", ""))
                    sOutputLine = OldTextStrea.ReadLine
                End If

                While sOutputLine IsNot Nothing

                    sOutputLine = sOutputLine.Replace("""", "")
                    sBits = sOutputLine.Split(CChar(vbTab))

                    ' Lines with fewer than seven tab-separated fields or an empty seventh field
                    ' are dropped, not copied.
                    If UBound(sBits) >= 6 AndAlso sBits(6) <> "" Then 'line has tweet

                        ' Must run before field 2 is changed below, so field 5 gets the unprefixed
                        ' value; e.g. "abc" and "u" give "abc-u".
                        sBits(4) = sBits(1) & "-" & sBits(4) 'combine username and url 

                        ' Puts the first character of field 3, if any, in front of field 2. With
                        ' sBits(2) = "x" and sBits(1) = "abc", field 2 becomes "xabc".
                        sBits(1) = Mid(sBits(2), 1, 1) & sBits(1) 'add rt or tweet letter in from of ~

                        ' Rejoins the fields from index 0 to the last one with tabs via
                        ' s_ConvertArrayToList.
                        NewTextStrea.WriteLine(s_ConvertArrayToList(sBits, 0, UBound(sBits), vbTab))
                    End If

                    sOutputLine = OldTextStrea.ReadLine

                End While

                ' Closing here flushes each new file before the next iteration replaces the stream
                ' variables.
                OldTextStrea.Close()
                NewTextStrea.Close()

            Next iFile

        Finally
            ' Covers the case where an exception left a stream open; closing an already closed
            ' stream again has no effect.
            If OldTextStrea IsNot Nothing Then OldTextStrea.Close()
            If NewTextStrea IsNot Nothing Then NewTextStrea.Close()

            'Return the GUI back to status quo
            Me.Text = sText
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Preset layout that also turns on adding the label to the author URL.
    ''' </summary>
    Private Sub cmdF1000ResearchSettings_Click(sender As Object, e As EventArgs) Handles cmdF1000ResearchSettings.Click

        txtTweetLabelCol.Text = "7"
        txtTweetAuthorCol.Text = "5"
        txtTweetDateCol.Text = "-1"
        txtTweetTextCol.Text = "8"
        txtAuthorIDorURLCol.Text = "5"
        txtTweetRetweetCol.Text = "2"
        txtGenderColumn.Text = "-1"
        txtExtraInfoCol1.Text = "1"
        txtExtraInfoCol2.Text = "3"
        chkConversionOptionsAddLabelToAuthorURL.Checked = True

    End Sub

End Class
