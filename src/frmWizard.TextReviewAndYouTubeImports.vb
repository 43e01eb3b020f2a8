' Builds a project from folders of tab-delimited text files: generic exports, SteemIt dumps,
' TripAdvisor reviews and YouTube comments, with TikTok files sharing the same column dialog. Each
' importer asks for a folder and lists its files by pattern. Most importers read the header of the
' first file and preset 1-based column numbers in frmMozdehConversionOptions before showing it
' modally; SteemIt uses fixed columns instead. They then hand all choices to
' twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8, which writes
' into sgRSSDataFolder & sgActiveProject. After that, each importer appends source notes to
' about.txt, appends a backslash to sgActiveProject, and calls
' AskForLanguageGroupAndLoadRSSIndexingOptionsFile and then OpenSelectedProject. Globals such as
' bgSplitByMonth, bgIgnoreSentiment and twitterMonitor.bgRenameURLsWithSameNameButDifferentLabels
' are set here and stay set for later code.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports System.Text.RegularExpressions

Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Generic importer for any folder of tab-delimited *.txt files. The column layout comes from
    ''' the first file's header and from the user's choices in the options dialog; the notice below
    ''' states the input rules before the folder is chosen.
    ''' </summary>
    Private Sub ConvertAnyFilesToMozdehFormat()
        MsgBox("This is an experimental feature. The input for this is a set of one or more files in a single folder with the following properties:" & vbCrLf &
               "1) Plain text, tab delimited format" & vbCrLf &
               "2) The first line must contain the names of the headings" & vbCrLf &
               "3) One column must contain text data" & vbCrLf &
               "4) To include dates, one column must contain the date in standard format, such as: 2010-12-01 or Mon Apr 04 20:13:22 +0000 2016")

        ' Author-per-text and ampersand truncation stay False throughout this method. The other
        ' removal flags start False and are switched on only from the dialog's checkboxes.
        Dim sCorpusFolder As String
        Dim bKeepOnlyOneTextFromEachAuthor As Boolean = False
        Dim bTruncateQueriesAtFirstAmpersand As Boolean = False
        Dim bRemoveHashtags As Boolean = False
        Dim bRemoveAtNames As Boolean = False
        Dim bRemoveHTTPLinks As Boolean = False
        ' Only files matching this pattern are converted, and the same pattern is passed on to the
        ' converter so both see the same file set.
        Dim sFileChosen As String = "*.txt"

        fbdFolderBrowser.Description = "Select folder with saved plain text tab delimited files. All *.txt files in this folder will be processed."
        ' Cancelling leaves this import.
        If fbdFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            sCorpusFolder = fbdFolderBrowser.SelectedPath
        Else
            ' Folder selection canceled.
            Exit Sub
        End If

        ' GetFiles returns an empty array rather than Nothing when nothing matches, so UBound
        ' gives -1 and the check below catches it.
        Dim sFileList() As String = Directory.GetFiles(sCorpusFolder, sFileChosen)
        Dim sFile As String
        Dim sHeader As String
        Dim sColHeadersArray() As String
        Dim sLanguageGroup As String = ""

        ' An empty folder ends the whole application with End, not just this import.
        If UBound(sFileList) < 0 Then
            MsgBox("Error! No files found in  ending in " & sFileChosen)
            End
        End If

        Dim iColCount As Integer

        ' Only the first non-empty path is inspected; every other file is assumed to share its
        ' header layout.
        For Each sFile In sFileList
            If sFile <> "" Then
                ' iColCount is given no other value in this method, and the two-column check below
                ' reads it right after this call.
                sHeader = TextProcessing.s_ListColumnHeaders(sFile, iColCount, 26)
                sColHeadersArray = TextProcessing.s_ColumnHeaders(sFile)
                Exit For
            End If
        Next

        ' A file with fewer than two tab-separated columns cannot hold both text and metadata, so
        ' the application stops here. sFile still holds the inspected path because the loop exited
        ' on it.
        If iColCount < 2 Then
            MsgBox("Error! File " & sFile & " does not contain multiple columns or is not tab delimited.")
            End
        End If

        ' Parse header to get column number in source file

        Dim frmConversionOptions As New frmMozdehConversionOptions
        ' The dialog is told the input folder before it is shown, along with the header text and
        ' column count set just below.
        frmConversionOptions.sgInputDataFolder = sCorpusFolder

        '==============================================================

        frmConversionOptions.Text = frmConversionOptions.Text & " " & sgActiveProject
        frmConversionOptions.lblFileColumnsInfo.Text = sHeader
        frmConversionOptions.igColCount = iColCount

        ' Defaults are filled in first and GuessColumns runs after, so guesses from real header
        ' names can replace the fixed defaults.
        SetDefaultTextConversionOptions(frmConversionOptions)
        ' Lets the dialog's pending updates be processed before the column guessing starts.
        Application.DoEvents()


        frmConversionOptions.GuessColumns(sColHeadersArray)

        ' Modal. Every value read below comes from the dialog's state after it closes, whichever
        ' way it was closed.
        frmConversionOptions.ShowDialog()

        Dim iLabelColumn, iStatusTextCol, iTweetDateCol As Integer
        Dim iTweetTextCol, iAuthorIDorURLCol, iTweetRetweetCol As Integer
        Dim iFirstYear, iLastYear As Integer
        Dim iExtraInfoCol1, iExtraInfoCol2 As Integer
        Dim iColumnOfGender As Integer

        ' The dialog holds 1-based column numbers as text; subtracting one gives zero-based
        ' indexes. For example "7" becomes 6. A blank or non-numeric box gives Val = 0 and so -1,
        ' and the default "-1" for the retweet column becomes -2.
        iLabelColumn = Val(frmConversionOptions.txtTweetLabelCol.Text) - 1
        iStatusTextCol = Val(frmConversionOptions.txtTweetAuthorCol.Text) - 1
        iTweetDateCol = Val(frmConversionOptions.txtTweetDateCol.Text) - 1
        iTweetTextCol = Val(frmConversionOptions.txtTweetTextCol.Text) - 1
        iAuthorIDorURLCol = Val(frmConversionOptions.txtAuthorIDorURLCol.Text) - 1
        iTweetRetweetCol = Val(frmConversionOptions.txtTweetRetweetCol.Text) - 1
        ' Years are used as typed, with no shift; a blank box gives 0.
        iFirstYear = Val(frmConversionOptions.txtFirstYear.Text)
        iLastYear = Val(frmConversionOptions.txtLastYear.Text)
        iExtraInfoCol1 = Val(frmConversionOptions.txtExtraInfoCol1.Text) - 1
        iExtraInfoCol2 = Val(frmConversionOptions.txtExtraInfoCol2.Text) - 1
        iColumnOfGender = Val(frmConversionOptions.txtGenderColumn.Text) - 1

        ' Chinese is tested second, so if both boxes are ticked the group is "zh". The numeric
        ' code below follows the same order and gives 2.
        If frmConversionOptions.chkJapanese.Checked = True Then sLanguageGroup = "ja"
        If frmConversionOptions.chkChinese.Checked = True Then sLanguageGroup = "zh"

        Dim sFilterByThisLabel As String = frmConversionOptions.txtLabelsToExtract.Text
        Dim sFilterByThisTweeter As String = frmConversionOptions.txtTweetersToExtract.Text
        Dim bAddLabelToUsername As Boolean = frmConversionOptions.chkConversionOptionsAddLabelToUsername.Checked
        Dim bAddLabelToAuthorURL As Boolean = frmConversionOptions.chkConversionOptionsAddLabelToAuthorURL.Checked
        Dim bUseFilenamesAsLabels As Boolean = frmConversionOptions.chkUseFilenamesAsLabels.Checked

        ' 0 means no special segmentation, 1 means Japanese and 2 means Chinese; this value is
        ' passed straight to the converter as its language code.
        Dim iLanguageCode As Integer = 0
        If frmConversionOptions.chkJapanese.Checked = True Then iLanguageCode = 1
        If frmConversionOptions.chkChinese.Checked = True Then iLanguageCode = 2

        If frmConversionOptions.chkRemoveAtNames.Checked = True Then bRemoveAtNames = True
        If frmConversionOptions.chkRemoveHashtags.Checked = True Then bRemoveHashtags = True
        If frmConversionOptions.chkRemoveLinks.Checked = True Then bRemoveHTTPLinks = True
        If frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Checked = True Then bTruncateQueriesAtFirstAmpersand = True
        ' The global flag is only ever set to True here, so a True left by an earlier import
        ' carries over even when the box is unticked.
        If frmConversionOptions.chkIgnoreSentiment.Checked = True Then bgIgnoreSentiment = True

        ' These two options are read before conversion because the dialog's checkbox and radio
        ' states decide duplicate handling inside the converter.
        Dim bRemovePostsWhenLongerVersionOfSamePostExists As Boolean = frmConversionOptions.chkRemovePostsWhenLongerVersionOfSamePost.Checked
        Dim bFilterIdenticalTweetsFromSameTweeter As Boolean = frmConversionOptions.optFilterIdenticalTweetsFromSameTweeter.Checked

        ' Val truncates nothing here but yields 0 for an empty box; the limits are passed as read.
        Dim iMaxAts As Integer = Val(frmConversionOptions.txtMaxAts.Text)
        Dim iMaxHashes As Integer = Val(frmConversionOptions.txtMaxHashes.Text)

        ' Set on the shared converter before the call, so it also affects any later conversion in
        ' the session.
        twitterMonitor.bgRenameURLsWithSameNameButDifferentLabels = True

        ' The caption and wait cursor are the only progress signal while the converter runs on the
        ' UI thread.
        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor

        ' Arguments are positional. The gender column is passed only by this importer; the others
        ' pass -1 in that slot. The output folder is built by concatenation, so sgActiveProject
        ' must not yet end in a backslash.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sCorpusFolder, _
        sFileChosen, sFilterByThisLabel, sFilterByThisTweeter, "", iAuthorIDorURLCol, _
        iLabelColumn, iStatusTextCol, iTweetTextCol, iTweetDateCol, iTweetRetweetCol, _
        iExtraInfoCol1, iExtraInfoCol2, iColumnOfGender, sgRSSDataFolder & sgActiveProject, _
        bFilterIdenticalTweetsFromSameTweeter, bRemovePostsWhenLongerVersionOfSamePostExists, bKeepOnlyOneTextFromEachAuthor, _
        bTruncateQueriesAtFirstAmpersand, frmConversionOptions.igPickOneTextAtRandomPerPeriod, False, bRemoveHashtags, bRemoveAtNames, _
        bRemoveHTTPLinks, frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Checked, _
        iFirstYear, iLastYear, frmConversionOptions.dgStartDate, frmConversionOptions.dgEndDate, False, _
        1, bUseFilenamesAsLabels, bAddLabelToUsername, bAddLabelToAuthorURL, _
        iLanguageCode, _
        iMaxAts, iMaxHashes, Me)

        ' The append mode adds to an existing about.txt or creates it, so notes from repeated
        ' imports into one project accumulate.
        Dim writerAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        writerAbout.WriteLine("Data from tab-delimited file(s)")
        writerAbout.WriteLine("Imported from folder " & sCorpusFolder)
        ' Records the one-text-per-period choice in readable form.
        writerAbout.WriteLine(s_PeriodDescription(frmConversionOptions.igPickOneTextAtRandomPerPeriod))
        writerAbout.Close()
        ' The backslash is added only after the about.txt path, which supplies its own separator,
        ' has been used. The next two calls then get the folder-style name.
        sgActiveProject = sgActiveProject & "\"

        ' The language group is chosen before the project opens, so indexing options match the
        ' segmentation used in conversion.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)

        OpenSelectedProject()

        Return

    End Sub

    ''' <summary>
    ''' Maps the dialog's sampling code to a line for about.txt. For example 3 gives the per-month
    ''' text and 0 the unlimited text. Any code outside 0 to 7 returns an empty string, so WriteLine
    ''' then writes a blank line.
    ''' </summary>
    Function s_PeriodDescription(ByVal iPickOneTextAtRandomPerPeriod As Integer) As String

        Select Case iPickOneTextAtRandomPerPeriod
            Case 1
                Return "One text per user per day."
            Case 2
                Return "One text per user per week."
            Case 3
                Return "One text per user per month."
            Case 4
                Return "One text per user per year."
            Case 5
                Return "One text per user."
            Case 6
                Return "One text per file."
            Case 0
                Return "Unlimited texts per user."
            Case 7
                Return "Merged user texts."
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Fills the options dialog with a layout matching the YouTube search-file positions used
    ''' elsewhere in this class. All values are 1-based text and are shifted down by the caller
    ''' after the dialog closes.
    ''' </summary>
    Private Sub SetDefaultTextConversionOptions(ByRef frmConversionOptions As frmMozdehConversionOptions)

        With frmConversionOptions

            ' The filtering group is shown for generic imports but starts with "don't filter"
            ' chosen. The label-mismatch and ampersand options are hidden because they do not
            ' apply to this input.
            .gpbxFiltering.Visible = True
            .optDontFilterTweets.Checked = True
            .chkIgnoreTweetsWithDifferentLabel.Visible = False
            .chkTruncateQueriesAtFirstAmpersand.Checked = False
            .chkTruncateQueriesAtFirstAmpersand.Visible = False

            .txtTweetLabelCol.Text = "1"
            .txtTweetTextCol.Text = "7"
            .txtTweetAuthorCol.Text = "8"
            .txtAuthorIDorURLCol.Text = "9"
            .txtTweetDateCol.Text = "5"
            .txtExtraInfoCol1.Text = "3"
            .txtExtraInfoCol2.Text = "2"
            ' "-1" is meant as "no column"; after the caller's minus one it reaches the converter
            ' as -2.
            .txtTweetRetweetCol.Text = "-1"

        End With


    End Sub

    ''' <summary>
    ''' Imports a SteemIt dump with a fixed column layout and no options dialog. The column numbers
    ''' below are passed to the converter as they stand, with no shift by one.
    ''' </summary>
    Private Sub ConvertSteemItFilesToMozdehFormat()
        Dim sFolderWithCSVfiles As String
        Dim bRemovePostsWhenLongerVersionOfSamePostExists As Boolean = False
        Dim sFileChosen As String = "*.txt"


        ' Years and start and end dates are never assigned here, so they reach the converter as
        ' zero and the default Date value.
        Dim iLabelColumn, iStatusTextCol, iTweetDateCol, iTweetTextCol, iAuthorIDorURLCol, iTweetRetweetCol As Integer
        Dim bFilterIdenticalTweetsFromSameTweeter, bKeepOnlyOneTextFromEachAuthor, bTruncateQueriesAtFirstAmpersand, bRemoveHashtags, bRemoveAtNames, bRemoveHTTPLinks As Boolean
        Dim iFirstYear, iLastYear, iExtraInfoCol1, iExtraInfoCol2 As Integer
        Dim bFilterTweetsWithDifferentLabel As Boolean
        Dim sFilterByThisLabel, sFilterByThisTweeter As String
        Dim dStartDate, dEndDate As Date

        ' A preset start folder is tried; if setting it throws, the error is ignored and the
        ' dialog opens without it.
        Try
            fbdFolderBrowser.SelectedPath = "E:\data\steem\data\all one file\En"
        Catch ex As Exception
        End Try
        fbdFolderBrowser.Description = "Select folder with saved SteemIt data dump. All *.txt files in this folder will be processed."
        ' Unlike the generic importer, cancelling here ends the whole application.
        If fbdFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            sFolderWithCSVfiles = fbdFolderBrowser.SelectedPath
        Else
            ' Folder selection canceled.
            End
        End If
        Dim sFileList() As String = Directory.GetFiles(sFolderWithCSVfiles, sFileChosen)
        ' With no matching files the application also ends.
        If UBound(sFileList) < 0 Then
            MsgBox("Error! No files found ending in " & sFileChosen)
            End
        End If


        ' The status-text and author ID columns share index 1, and the retweet slot is filled from
        ' index 5.
        iLabelColumn = 6
        iStatusTextCol = 1
        iTweetDateCol = 4
        iTweetTextCol = 3
        iAuthorIDorURLCol = 1
        iTweetRetweetCol = 5

        ' Global monthly splitting is switched on before conversion, and nothing in this method
        ' resets it.
        bgSplitByMonth = True
        bFilterIdenticalTweetsFromSameTweeter = False
        bKeepOnlyOneTextFromEachAuthor = False
        bTruncateQueriesAtFirstAmpersand = False
        bRemoveHashtags = False
        bRemoveAtNames = False
        bRemoveHTTPLinks = False

        ' Index 6 serves both as the label column and as the first extra-info column.
        iExtraInfoCol1 = 6
        iExtraInfoCol2 = 7
        bFilterTweetsWithDifferentLabel = False
        sFilterByThisLabel = ""
        sFilterByThisTweeter = ""

        Me.Text = "Working - this may take many hours..."
        Me.Cursor = Cursors.WaitCursor
        ' Repaints the caption and cursor before the long, blocking conversion starts.
        Application.DoEvents()

        ' Passes 0 as the sampling code, so no per-period sampling applies, and -1 for gender. The
        ' segmentation value is requested with both language flags False.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sFolderWithCSVfiles, sFileChosen, sFilterByThisLabel, sFilterByThisTweeter, "", iAuthorIDorURLCol, iLabelColumn, iStatusTextCol, iTweetTextCol, iTweetDateCol, iTweetRetweetCol, iExtraInfoCol1, iExtraInfoCol2, -1, sgRSSDataFolder & sgActiveProject, _
        bFilterIdenticalTweetsFromSameTweeter, bRemovePostsWhenLongerVersionOfSamePostExists, bKeepOnlyOneTextFromEachAuthor, _
        bTruncateQueriesAtFirstAmpersand, 0, False, bRemoveHashtags, bRemoveAtNames, bRemoveHTTPLinks, bFilterTweetsWithDifferentLabel, _
        iFirstYear, iLastYear, dStartDate, dEndDate, False, 100, False, False, False, twitterMonitor.i_TextSegmentationValue(False, False), -1, -1, Me)

        ' Notes are appended after conversion, then the trailing backslash is added for the calls
        ' that follow.
        Dim writerAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        writerAbout.WriteLine("Data from SteemIt")
        writerAbout.WriteLine("Imported from SteemIt folder " & sFolderWithCSVfiles)
        writerAbout.Close()
        sgActiveProject = sgActiveProject & "\"

        ' No language group is suggested for SteemIt data.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile("")
        OpenSelectedProject()

    End Sub

    ''' <summary>
    ''' Imports TripAdvisor review files using a preset column layout. The user can adjust it in the
    ''' dialog and can then filter reviews by author location before conversion.
    ''' </summary>
    Private Sub ConvertTripAdvisorFilesToMozdehFormat()
        Dim sFolderWithCSVfiles As String
        Dim bFilterIdenticalTweetsFromSameTweeter As Boolean = False
        Dim bKeepOnlyOneTextFromEachAuthor As Boolean = False
        Dim bTruncateQueriesAtFirstAmpersand As Boolean = False
        Dim bRemoveHashtags As Boolean = False
        Dim bRemoveAtNames As Boolean = False
        Dim bRemoveHTTPLinks As Boolean = False
        Dim bRemovePostsWhenLongerVersionOfSamePostExists As Boolean = False
        Dim iPageNumberCol, iFolderCol As Integer
        Dim sFileChosen As String = "*.txt"
        Dim sLanguageGroup As String = ""
        Dim sFile As String

        ' Cancelling or finding no files returns to the wizard, which differs from the SteemIt
        ' importer.
        fbdFolderBrowser.Description = "Select folder with saved TripAdvisor review file(s) extracted from SocSciBot crawls. All *.txt files in this folder will be processed."
        If fbdFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            sFolderWithCSVfiles = fbdFolderBrowser.SelectedPath
        Else
            ' Folder selection canceled.
            Exit Sub
        End If
        Dim sFileList() As String = Directory.GetFiles(sFolderWithCSVfiles, sFileChosen)

        If UBound(sFileList) < 0 Then
            MsgBox("Error! No files found ending in " & sFileChosen)
            Exit Sub
        End If

        Dim sHeader As String
        Dim iColCount As Integer

        ' Reads only the first file's header; later files must use the same columns.
        For Each sFile In sFileList
            If sFile <> "" Then
                sHeader = TextProcessing.s_ListColumnHeaders(sFile, iColCount, 26)
                Exit For
            End If
        Next

        ' Monthly splitting is forced on for review data and stays on globally.
        bgSplitByMonth = True

        Dim frmConversionOptions As New frmMozdehConversionOptions
        frmConversionOptions.Text = frmConversionOptions.Text & " " & sgActiveProject

        '==============================================================

        frmConversionOptions.lblLabelExamples.Text = "Examples: Hotels, Hotels-1.0, Hotels-5.0, Camping," & vbCrLf & _
        "Hostels, Farms, B&Bs / Inns, Things to Do, Apartment Hotels," & vbCrLf & _
        "Speciality Lodging, Ranches, Villas, Lodges," & vbCrLf & _
        "Cottages, Spas, Restaurants"

        ' The header summary lets the user check the preset 1-based columns below against the real
        ' file.
        frmConversionOptions.lblFileColumnsInfo.Text = sHeader
        frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Visible = False
        ' The retweet column box is relabelled for the review rating. Its value is then read back
        ' as iRatingCol and passed in the converter's retweet slot.
        frmConversionOptions.lblTweetRetweetCol.Text = "Column containging the user rating"
        frmConversionOptions.igColCount = iColCount
        ' Duplicate texts from the same reviewer are filtered by default, unlike the other
        ' importers.
        frmConversionOptions.optFilterIdenticalTweetsFromSameTweeter.Checked = True
        frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Visible = False
        frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Checked = False
        frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Visible = False
        frmConversionOptions.txtTweetLabelCol.Text = "9"
        frmConversionOptions.txtTweetTextCol.Text = "20"
        frmConversionOptions.txtTweetAuthorCol.Text = "11"
        frmConversionOptions.txtAuthorIDorURLCol.Text = "11"
        frmConversionOptions.txtTweetDateCol.Text = "14"
        frmConversionOptions.txtExtraInfoCol1.Text = "16"
        frmConversionOptions.txtExtraInfoCol2.Text = "13"
        frmConversionOptions.txtTweetRetweetCol.Text = "17"

        ' Modal; the presets may be overwritten by the user before they are read back.
        frmConversionOptions.ShowDialog()

        Dim iLabelColumn, iStatusTextCol, iTweetDateCol, iTweetTextCol, iAuthorIDorURLCol, iRatingCol As Integer
        Dim iFirstYear, iLastYear As Integer
        Dim iExtraInfoCol1, iExtraInfoCol2 As Integer
        Dim bJapanese, bChinese As Boolean
        Dim sFilterByThisLabel, sFilterByThisTweeter As String

        ' None of the column, filter and flag locals is set elsewhere before conversion, so the
        ' values used below come from this call.
        GetInfoFromConversionOptions(frmConversionOptions, iLabelColumn, iStatusTextCol, iTweetDateCol, iTweetTextCol, iAuthorIDorURLCol, iRatingCol, iFirstYear, iLastYear, iExtraInfoCol1, iExtraInfoCol2, sFilterByThisLabel, sFilterByThisTweeter, _
        bRemoveAtNames, bRemoveHashtags, bRemoveHTTPLinks, bTruncateQueriesAtFirstAmpersand, bKeepOnlyOneTextFromEachAuthor, _
        bFilterIdenticalTweetsFromSameTweeter, bRemovePostsWhenLongerVersionOfSamePostExists, bJapanese, bChinese, iPageNumberCol, iFolderCol)

        ' Chinese is tested last, so it wins if both language flags are set.
        If bJapanese = True Then sLanguageGroup = "ja"
        If bChinese = True Then sLanguageGroup = "zh"

        twitterMonitor.bgRenameURLsWithSameNameButDifferentLabels = True

        ' Allow filtering of reviews
        Dim sFilterReviewsBylocation As String
        ' InputBox returns an empty string on cancel or empty entry, which skips filtering. The
        ' pipe separates alternative location strings, and the default offers a preset list of UK
        ' places.
        sFilterReviewsBylocation = InputBox("Enter a location name here (case sensitive) to only include post authors from a specific location (e.g, United Kingdom, Germany)?" & vbCrLf & _
                                            "This must EXACTLY match the address entered by the user. Partial matches are allowed (no wildcards), so it could match anywhere in the address" & vbCrLf & _
                                            "Use | to separate multiple (e.g., UK|United Kingdom", "", "United Kingdom|Great Britain|, England|, Scotland|, Wales|, Northern Ireland|London|Birmingham|Leeds|Glasgow|Sheffield|Bradford|Edinburgh|Liverpool|Manchester|Bristol")

        Dim iLocationCol As Integer
        Dim iFilteredLineCount As Integer
        Dim iOriginalLineCount As Integer

        Me.Text = "Filtering file..."

        ' The location filter is applied to the files before conversion, so the converter only
        ' sees reviews that passed it.
        If sFilterReviewsBylocation <> "" Then

            ' Location is taken from a fixed column, independent of the columns chosen in the
            ' dialog.
            iLocationCol = 12 ' Location is in column L

            ' The kept and original line counts come back through the last two arguments for the
            ' confirmation message.
            YouTubeV3.FilterFilesByColumnText(sFolderWithCSVfiles, sFileChosen, iLocationCol, sFilterReviewsBylocation, iFilteredLineCount, iOriginalLineCount)
            Me.Cursor = Cursors.Default
            ' Any answer other than Yes, including Cancel, ends the application.
            If MsgBox("The filtering stage found " & iFilteredLineCount & " reviews out of " & iOriginalLineCount & ". New files are in backup folder." & vbCrLf & sFolderWithCSVfiles & vbCrLf & "Continue making project?", vbYesNoCancel) <> MsgBoxResult.Yes Then End

        End If

        Me.Text = "Working - this may take many hours..."
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' The rating column goes in the retweet slot, and -1 is passed for gender. The page-number
        ' and folder columns come from the dialog.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sFolderWithCSVfiles, sFileChosen, sFilterByThisLabel, sFilterByThisTweeter, "", iAuthorIDorURLCol, iLabelColumn, iStatusTextCol, iTweetTextCol, iTweetDateCol, iRatingCol, iExtraInfoCol1, iExtraInfoCol2, -1, sgRSSDataFolder & sgActiveProject, _
        bFilterIdenticalTweetsFromSameTweeter, bRemovePostsWhenLongerVersionOfSamePostExists, bKeepOnlyOneTextFromEachAuthor, _
        bTruncateQueriesAtFirstAmpersand, frmConversionOptions.igPickOneTextAtRandomPerPeriod, False, bRemoveHashtags, bRemoveAtNames, bRemoveHTTPLinks, frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Checked, _
        iFirstYear, iLastYear, frmConversionOptions.dgStartDate, frmConversionOptions.dgEndDate, False, 1, False, False, _
        False, twitterMonitor.i_TextSegmentationValue(bJapanese, bChinese), iPageNumberCol, iFolderCol, Me)

        Dim writerAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        writerAbout.WriteLine("Data from TripAdvisor")
        writerAbout.WriteLine("Imported from TripAdvisor folder " & sFolderWithCSVfiles)
        writerAbout.WriteLine(s_PeriodDescription(frmConversionOptions.igPickOneTextAtRandomPerPeriod))

        ' The location filter is recorded only when one was used, so about.txt states which subset
        ' the project holds.
        If sFilterReviewsBylocation <> "" Then _
            writerAbout.WriteLine("With author location filters " & sFilterReviewsBylocation)
        writerAbout.Close()
        sgActiveProject = sgActiveProject & "\"


        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)
        OpenSelectedProject()

    End Sub

    ''' <summary>
    ''' Imports YouTube comment files. It can anonymise them first, can fall back to any *.txt file,
    ''' presets columns to match one of two header layouts, and can keep one post per user before
    ''' conversion.
    ''' </summary>
    Private Sub ConvertYouTubeFilesToMozdehFormat()

        ' NOTE: Renaming procedures are limited to 26 column comments files

        Dim sFolderWithCSVfiles As String
        Dim bFilterIdenticalTweetsFromSameTweeter As Boolean = False
        Dim bKeepOnlyOneTextFromEachAuthor As Boolean = False
        Dim bTruncateQueriesAtFirstAmpersand As Boolean = False
        Dim bRemoveHashtags As Boolean = False
        Dim bRemoveAtNames As Boolean = False
        Dim bRemoveHTTPLinks As Boolean = False
        Dim bRemovePostsWhenLongerVersionOfSamePostExists As Boolean = False
        ' The narrower pattern is tried first; if it finds nothing, the user is offered *.txt
        ' below.
        Dim sFileChosen As String = "*.comments.txt"
        Dim sFile As String
        Dim sLanguageGroup As String = ""

        fbdFolderBrowser.Description = "Select folder with saved YouTube comment files. All *.comment.txt files in this folder will be processed."
        If fbdFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            sFolderWithCSVfiles = fbdFolderBrowser.SelectedPath
        Else
            ' Folder selection canceled.
            Exit Sub
        End If
        ' Anonymisation runs before the file list is built, so the later steps work on the
        ' anonymised files.
        Dim sAnonymise As String = InputBox("Anonymise files?" & vbCrLf & "F: Full anonymisation - @usernames replaced with numbers and user channel IDs replaced with numbers." & vbCrLf & "P: Partial anonymisation - as above but separate files created with the username/number and channelID/number indexes, and copies of original comment files saved." & vbCrLf & "N: No - no anonymisation.", "Anonymisation may be necessary for ethical purposes.", "N")
        ' Cancelling the box returns an empty string, which is treated as the "N" answer.
        If sAnonymise Is Nothing OrElse sAnonymise = "" Then sAnonymise = "N"

        ' Only the first letter counts, case-insensitively, so "Full" acts as "f". Any letter
        ' other than f or p skips anonymisation.
        Select Case sAnonymise.Substring(0, 1).ToLower
            Case "f"
                TextProcessing.AnonymiseAllYouTubeCommentFilesInFolder(sFolderWithCSVfiles, "*.comments.txt", True, True, Me)
            Case "p"
                TextProcessing.AnonymiseAllYouTubeCommentFilesInFolder(sFolderWithCSVfiles, "*.comments.txt", False, False, Me)
        End Select
        Dim sFileList() As String = Directory.GetFiles(sFolderWithCSVfiles, sFileChosen)

        ' Saying No to the fallback ends the application, and so does an empty *.txt search.
        If UBound(sFileList) < 0 Then
            If MsgBox("Error! No files found ending in " & sFileChosen & vbCrLf & "Process files ending in *.txt instead?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then End
            sFileChosen = "*.txt"
            sFileList = Directory.GetFiles(sFolderWithCSVfiles, sFileChosen)
            If UBound(sFileList) < 0 Then
                MsgBox("Error! No files in " & sFolderWithCSVfiles & " end in " & sFileChosen & vbCrLf & "Giving up.")
                End
            End If
        End If

        Dim sHeader As String
        Dim iColCount As Integer

        ' The first file's header decides the preset layout for every file.
        For Each sFile In sFileList
            If sFile <> "" Then
                sHeader = TextProcessing.s_ListColumnHeaders(sFile, iColCount, 26)
                Exit For
            End If
        Next

        Dim frmConversionOptions As New frmMozdehConversionOptions

        ' Monthly splitting is forced on and stays set globally.
        bgSplitByMonth = True

        frmConversionOptions.Text = frmConversionOptions.Text & " " & sgActiveProject

        '==============================================================

        frmConversionOptions.lblFileColumnsInfo.Text = sHeader
        frmConversionOptions.igColCount = iColCount

        ' The filtering group is hidden, and "don't filter" is selected so hidden controls cannot
        ' change the result.
        frmConversionOptions.gpbxFiltering.Visible = False
        frmConversionOptions.optDontFilterTweets.Checked = True
        frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Visible = False
        frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Checked = False
        frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Visible = False
        frmConversionOptions.txtTweetLabelCol.Text = "1"

        ' Files whose header contains "Search" (case-sensitive) get the search-result layout with
        ' two extra-info columns. Others get a shifted layout, and their extra-info boxes are left
        ' as the dialog sets them.
        If sHeader.IndexOf("Search") >= 0 Then

            frmConversionOptions.txtTweetTextCol.Text = "7"
            frmConversionOptions.txtTweetAuthorCol.Text = "8"
            frmConversionOptions.txtAuthorIDorURLCol.Text = "9"
            frmConversionOptions.txtTweetDateCol.Text = "5"
            frmConversionOptions.txtExtraInfoCol1.Text = "3"
            frmConversionOptions.txtExtraInfoCol2.Text = "2"

        Else

            frmConversionOptions.txtTweetTextCol.Text = "5"
            frmConversionOptions.txtTweetAuthorCol.Text = "6"
            frmConversionOptions.txtAuthorIDorURLCol.Text = "7"
            frmConversionOptions.txtTweetDateCol.Text = "3"

        End If

        ' Column 13 fills the retweet slot, and that box and its label are made visible so the
        ' user can change it.
        frmConversionOptions.txtTweetRetweetCol.Text = "13"
        frmConversionOptions.txtTweetRetweetCol.Visible = True
        frmConversionOptions.lblTweetRetweetCol.Visible = True

        Dim iLabelColumn, iStatusTextCol, iTweetDateCol, iTweetTextCol, iAuthorIDorURLCol, iRatingCol As Integer
        Dim iFirstYear, iLastYear As Integer
        Dim iExtraInfoCol1, iExtraInfoCol2 As Integer
        Dim sFilterByThisLabel, sFilterByThisTweeter As String
        Dim bJapanese, bChinese As Boolean
        Dim iPageNumberCol, iFolderCol As Integer

        frmConversionOptions.ShowDialog()

        ' Both flags are cleared before the dialog values are read back into them.
        bJapanese = False
        bChinese = False

        GetInfoFromConversionOptions(frmConversionOptions, iLabelColumn, iStatusTextCol, iTweetDateCol, iTweetTextCol, iAuthorIDorURLCol, iRatingCol, iFirstYear, iLastYear, iExtraInfoCol1, iExtraInfoCol2, sFilterByThisLabel, sFilterByThisTweeter, _
        bRemoveAtNames, bRemoveHashtags, bRemoveHTTPLinks, bTruncateQueriesAtFirstAmpersand, bKeepOnlyOneTextFromEachAuthor, _
        bFilterIdenticalTweetsFromSameTweeter, bRemovePostsWhenLongerVersionOfSamePostExists, bJapanese, bChinese, iPageNumberCol, iFolderCol)

        ' This choice changes the files in the folder before conversion. It uses the same file
        ' pattern and the author ID column read from the dialog.
        If MsgBox("Allow a maximum of one post per user, per file?" & vbCrLf & _
            "YES if you will conduct word frequency analyses." & vbCrLf & _
            "NO if you will analyse dialogs between users.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Me.Text = "Removing duplicate posters..."
            Me.Cursor = Cursors.WaitCursor
            YouTubeV3.AllowOnlyOnePostFromEachUser(sFolderWithCSVfiles, sFileChosen, iAuthorIDorURLCol)
        End If

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor

        ' The converter receives the possibly narrowed file pattern, so a *.txt fallback is
        ' honoured. Gender is passed as -1.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sFolderWithCSVfiles, _
        sFileChosen, sFilterByThisLabel, sFilterByThisTweeter, "", iAuthorIDorURLCol, iLabelColumn, _
        iStatusTextCol, iTweetTextCol, iTweetDateCol, iRatingCol, iExtraInfoCol1, iExtraInfoCol2, -1, _
        sgRSSDataFolder & sgActiveProject, bFilterIdenticalTweetsFromSameTweeter, _
        bRemovePostsWhenLongerVersionOfSamePostExists, bKeepOnlyOneTextFromEachAuthor, _
        bTruncateQueriesAtFirstAmpersand, frmConversionOptions.igPickOneTextAtRandomPerPeriod, False, bRemoveHashtags, bRemoveAtNames, _
        bRemoveHTTPLinks, frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Checked, iFirstYear, _
        iLastYear, frmConversionOptions.dgStartDate, frmConversionOptions.dgEndDate, False, _
        1, False, False, False, _
        twitterMonitor.i_TextSegmentationValue(bJapanese, bChinese), iPageNumberCol, iFolderCol, Me)

        Dim writerAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        writerAbout.WriteLine("Data from YouTube")
        writerAbout.WriteLine("Source folder: " & sFolderWithCSVfiles)
        writerAbout.WriteLine(s_PeriodDescription(frmConversionOptions.igPickOneTextAtRandomPerPeriod))
        writerAbout.Close()
        sgActiveProject = sgActiveProject & "\"

        ' The language group is derived after the about notes but before indexing options are
        ' loaded, which is when it is used.
        If bJapanese = True Then sLanguageGroup = "ja"
        If bChinese = True Then sLanguageGroup = "zh"

        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)
        OpenSelectedProject()


    End Sub


    ''' <summary>
    ''' Presets the options dialog for TikTok files and shows it modally; the caller reads the
    ''' chosen values afterwards. The header string is only read here, and the column count is
    ''' passed by value.
    ''' </summary>
    Private Sub ConvertTikTokFilesToMozdehFormat_GetConversionOptions(ByRef frmConversionOptions As frmMozdehConversionOptions, ByRef sColHeaders As String, iColCount As Integer)

        frmConversionOptions.Text = frmConversionOptions.Text & " " & sgActiveProject
        frmConversionOptions.lblFileColumnsInfo.Text = sColHeaders
        frmConversionOptions.igColCount = iColCount

        frmConversionOptions.gpbxFiltering.Visible = False
        frmConversionOptions.optDontFilterTweets.Checked = True
        frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Visible = False
        frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Checked = False
        frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Visible = False
        frmConversionOptions.txtTweetLabelCol.Text = "1"

        ' 1-based presets: text in 4, author in 2, date in 3. The author ID column is set to "-1",
        ' meaning none.
        frmConversionOptions.txtTweetTextCol.Text = "4"
        frmConversionOptions.txtTweetAuthorCol.Text = "2"
        frmConversionOptions.txtAuthorIDorURLCol.Text = "-1"
        frmConversionOptions.txtTweetDateCol.Text = "3"
        frmConversionOptions.txtExtraInfoCol1.Text = "7" ' headline in video search
        ' The second extra-info column is preset only when "Video_description" appears after the
        ' start of the header. A match at position 0 gives 0, which is not greater than 0, so it
        ' takes the -1 branch.
        If sColHeaders.IndexOf("Video_description") > 0 Then
            frmConversionOptions.txtExtraInfoCol2.Text = "8" 'comment in user search
        Else
            frmConversionOptions.txtExtraInfoCol2.Text = "-1"
        End If
        ' Column 5 fills the retweet slot, and the box and its label are made visible so the user
        ' can see and change it.
        frmConversionOptions.txtTweetRetweetCol.Text = "5"
        frmConversionOptions.txtTweetRetweetCol.Visible = True
        frmConversionOptions.lblTweetRetweetCol.Visible = True

        frmConversionOptions.ShowDialog()

    End Sub

End Class
