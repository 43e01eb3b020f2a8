' Converts saved TikTok comment and video text files, PMC citation context files and Scopus
' bibliometric files into a Mozdeh project inside the wizard. Each import follows the same path:
' the user picks a folder, matching *.txt files are found, and column headers are read from the
' first file. Settings are then gathered from an options dialog for TikTok, fixed values for PMC,
' or a run of input boxes for Scopus, and passed to a twitterMonitor conversion routine that
' writes into sgRSSDataFolder & sgActiveProject. Afterwards a note is appended to about.txt, a
' trailing backslash is added to sgActiveProject, a language group is requested, and the project
' is opened. The routines share form-level flags such as bgSplitByMonth and bgSplitByYear, a
' twitterMonitor flag, and sgActiveProject.
Option Explicit On

Imports vb = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Xml.XPath
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Thread
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Security

Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

#Region "Processing new data - Convert TikTok to Mozdeh"

    ''' <summary>
    ''' Prepares the options dialog for TikTok video files and shows it modally. The caller then
    ''' reads the controls through GetInfoFromConversionOptions, so every default set here becomes a
    ''' conversion setting unless the user changes it.
    ''' </summary>
    Private Sub ConvertTikTokVideoFilesToMozdehFormat_GetConversionOptions(ByRef  frmConversionOptions As frmMozdehConversionOptions, ByRef sColHeaders As String, ByVal iColCount As Integer)
        With frmConversionOptions
            ' Appends the active project name to the dialog title so the user can see which
            ' project will receive the data.
            .Text &= " " & modRSSData.sgActiveProject

            .lblFileColumnsInfo.Text = sColHeaders
            .igColCount = iColCount

            ' Hides the filtering group but selects the no-filter option first, so
            ' GetInfoFromConversionOptions sets neither duplicate-removal flag unless the user
            ' changes it.
            .gpbxFiltering.Visible = False
            .optDontFilterTweets.Checked = True
            'no, continue... default filters
            .chkIgnoreTweetsWithDifferentLabel.Visible = False
            ' The box is unchecked before it is hidden, so bTruncateLabelAtFirstAmpersand stays
            ' False because the user cannot tick it.
            .chkTruncateQueriesAtFirstAmpersand.Checked = False
            frmConversionOptions.chkTruncateQueriesAtFirstAmpersand.Visible = False
            'Hide this box - truncation doesn't work on Netvizz data and there shouldn't be ampersands in YouTube labels anyway.

            .txtTweetLabelCol.Text = "10"
            ' The text boxes hold 1-based column numbers, and GetInfoFromConversionOptions
            ' subtracts 1 from each. For example, text column "2" becomes index 1 and date column
            ' "3" becomes index 2.
            .txtTweetTextCol.Text = "2"
            ' The author and author ID/URL defaults both point at column 10, the same column as
            ' the label, so label, author and author URL all come from one field unless the user
            ' edits them.
            .txtTweetAuthorCol.Text = "10"
            .txtAuthorIDorURLCol.Text = "10"
            .txtTweetDateCol.Text = "3"
            .txtExtraInfoCol1.Text = "7"
            .txtExtraInfoCol2.Text = "8"
            ' The retweet-count box is shown here because the same options form is also used for
            ' other imports where it may be hidden. A default of "6" is read back as index 5.
            .txtTweetRetweetCol.Text = "6"
            .txtTweetRetweetCol.Visible = True
            frmConversionOptions.lblTweetRetweetCol.Visible = True
            ' Blocks until the user closes the dialog. The form is not disposed, so its controls
            ' can still be read afterwards.
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Needs at least one entry in sFiles, because the description file is looked for in the folder
    ''' of sFiles(0). The caller only reaches this point after finding files or ending the program.
    ''' </summary>
    Private Sub AugmentTikTokCommentFilesWithVideoDescriptionFromFile(ByRef sFiles() As String)

        Dim sVideoDescriptionFile As String = modBasicFileOperations.s_FolderOfFile(sFiles(0)) & "\TikTokVideos.text"
        ' If the default description file is missing, the user is asked to locate one.
        If System.IO.File.Exists(sVideoDescriptionFile) = False Then 'the file name written by Mozdeh under TikTok/download videos.
            ofdOpenFileDialog.Title = "Select file created by Mozdeh, with a list of the videos, if any"
            ' Cancelling skips augmentation only. The caller still goes on to convert the comment
            ' files without video descriptions.
            If ofdOpenFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
            sVideoDescriptionFile = ofdOpenFileDialog.FileName
        End If

        ' Passes both the comment file list and the chosen description file to the TikTok module
        ' for augmentation.
        TikTok.AugmentTikTokCommentFilesWithVideoDescriptions(sFiles, sVideoDescriptionFile)

    End Sub

    ''' <summary>
    ''' Imports TikTok comment files. The augmentation step runs before the column headers are read,
    ''' so the headers come from the files after augmentation.
    ''' </summary>
    Private Sub ConvertTikTokFilesToMozdehFormat()
        Dim sDataSourceFolder As String
        Dim bRemoveDuplicateTweetsWithSameTweeter As Boolean = False
        Dim bRemoveAllDuplicateTweets As Boolean = False
        Dim bTruncateLabelAtFirstAmpersand As Boolean = False
        Dim bRemoveHashtags As Boolean = False
        Dim bRemoveAts As Boolean = False
        Dim bRemoveLinks As Boolean = False
        Dim iMaxAts, iMaxHashes As Integer
        Dim bRemovePostsWhenLongerVersionOfSamePost As Boolean = False
        ' Windows file matching ignores case, so "*comments.txt" also picks up names ending in
        ' "Comments.txt".
        Dim sFileSearchString As String = "*comments.txt" 'allows user to choose
        Dim sLanguageGroup As String = ""
        fbdFolderBrowser.Description = "Select folder with saved TikTok comment files. All *Comments.txt files in this folder will be processed."
        ' Cancelling leaves this import; every End in these routines stops the whole application,
        ' not just this import.
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        sDataSourceFolder = fbdFolderBrowser.SelectedPath

        ' An empty result gives UBound of -1, which is the test on the next line.
        Dim sFiles() As String = Directory.GetFiles(sDataSourceFolder, sFileSearchString)
        If UBound(sFiles) < 0 Then
            ' Falls back to all *.txt files only if the user agrees. Answering No ends the
            ' program.
            If MsgBox("Error! No files found ending in " & sFileSearchString & ControlChars.NewLine & "Process files ending in *.txt instead?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then End
            ' sFileSearchString is changed as well as sFiles, so the converter later scans with
            ' the same pattern that found the files.
            sFileSearchString = "*.txt"
            sFiles = Directory.GetFiles(sDataSourceFolder, sFileSearchString)
            If UBound(sFiles) < 0 Then
                MsgBox("Error! No files in " & sDataSourceFolder & " end in " & sFileSearchString & ControlChars.NewLine & "Giving up.")
                End
            End If
        End If

        AugmentTikTokCommentFilesWithVideoDescriptionFromFile(sFiles)

        Dim sColHeaders As String = vbNullString
        Dim iColCount As Integer
        ' Reads headers from the first non-empty path only. The header text and column count are
        ' used just to fill the options dialog.
        For Each sFile As String In sFiles
            If sFile = "" Then Continue For
            sColHeaders = TextProcessing.s_ListColumnHeaders(sFile, iColCount, 26)
            Exit For
        Next

        Dim frmConversionOptions As New frmMozdehConversionOptions 'Get as much info as possible first, rather than in the background.
        ' Sets the shared form-level flag for monthly splitting before the options are gathered
        ' and the conversion runs.
        bgSplitByMonth = True
        ConvertTikTokFilesToMozdehFormat_GetConversionOptions(frmConversionOptions, sColHeaders, iColCount)

        'Get info from frmConversionOptions
        Dim iLabelCol, iAuthorCol, iDateCol, iTextCol, iUserURLCol, iRetweetCountCol, iFirstYear, iLastYear, iExtraInfoCol1, iExtraInfoCol2 As Integer
        Dim sLabelsToExtract, sTweetersToExtract As String
        Dim bTextIsJapanese As Boolean = False
        Dim bTextIsChinese As Boolean = False

        ' Copies the dialog's control values into locals: column numbers become 0-based indexes,
        ' and checkboxes become flags. The flags start as False here because that routine only
        ' ever sets some of them to True.
        GetInfoFromConversionOptions(frmConversionOptions, iLabelCol, iAuthorCol, iDateCol, iTextCol, iUserURLCol, iRetweetCountCol, iFirstYear, iLastYear, iExtraInfoCol1, iExtraInfoCol2, sLabelsToExtract, sTweetersToExtract, bRemoveAts, bRemoveHashtags, bRemoveLinks, bTruncateLabelAtFirstAmpersand, bRemoveAllDuplicateTweets, bRemoveDuplicateTweetsWithSameTweeter, bRemovePostsWhenLongerVersionOfSamePost, bTextIsJapanese, bTextIsChinese, iMaxAts, iMaxHashes)

        'Convert files to Mozdeh format.
        Text = "Converting TikTok to Mozdeh format..."
        Me.Cursor = Cursors.WaitCursor
        ' Writes the converted data into the project folder, which is sgRSSDataFolder &
        ' sgActiveProject with no trailing separator yet. The literal -1, False and 1 arguments
        ' are fixed for TikTok, and the segmentation value is derived from the Japanese and
        ' Chinese checkboxes.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sDataSourceFolder, sFileSearchString, sLabelsToExtract, sTweetersToExtract, "", iUserURLCol, iLabelCol, iAuthorCol, iTextCol, iDateCol, iRetweetCountCol, iExtraInfoCol1, iExtraInfoCol2, -1, sgRSSDataFolder & sgActiveProject, bRemoveDuplicateTweetsWithSameTweeter, bRemovePostsWhenLongerVersionOfSamePost, bRemoveAllDuplicateTweets, bTruncateLabelAtFirstAmpersand, frmConversionOptions.igPickOneTextAtRandomPerPeriod, False, bRemoveHashtags, bRemoveAts, bRemoveLinks, frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Checked, iFirstYear, iLastYear, frmConversionOptions.dgStartDate, frmConversionOptions.dgEndDate, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(bTextIsJapanese, bTextIsChinese), iMaxAts, iMaxHashes, Me)

        ' Opens about.txt in append mode, so each import adds its note after any earlier text
        ' instead of replacing it.
        Dim swWriter As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swWriter.WriteLine("Data from TikTok comments")
        swWriter.WriteLine("Source folder: " & sDataSourceFolder)
        ' Records the sampling period chosen in the dialog in readable form.
        swWriter.WriteLine(s_PeriodDescription(frmConversionOptions.igPickOneTextAtRandomPerPeriod))
        swWriter.Close()

        'Open the converted project?
        sgActiveProject = sgActiveProject & "\"
        ' Japanese is tested before Chinese, so if both boxes are ticked the group ends up as
        ' "zh". If neither is ticked it stays "" and the user is asked.
        If bTextIsJapanese = True Then sLanguageGroup = "ja"
        If bTextIsChinese = True Then sLanguageGroup = "zh"
        ' The language group and indexing options are set before the project is opened, so opening
        ' uses them.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)
        OpenSelectedProject()
    End Sub

    ''' <summary>
    ''' Imports TikTok video description files. It follows the same steps as the comment import,
    ''' except there is no augmentation step, it matches "*Videos.txt", and it uses the video
    ''' options dialog and about.txt wording.
    ''' </summary>
    Private Sub ConvertTikTokVideoFilesToMozdehFormat()
        Dim sDataSourceFolder As String
        Dim bRemoveDuplicateTweetsWithSameTweeter As Boolean = False
        Dim bRemoveAllDuplicateTweets As Boolean = False
        Dim bTruncateLabelAtFirstAmpersand As Boolean = False
        Dim bRemoveHashtags As Boolean = False
        Dim bRemoveAts As Boolean = False
        Dim bRemoveLinks As Boolean = False
        Dim iMaxAts, iMaxHashes As Integer
        Dim bRemovePostsWhenLongerVersionOfSamePost As Boolean = False
        Dim sFileSearchString As String = "*Videos.txt" 'allows user to choose
        Dim sLanguageGroup As String = ""
        fbdFolderBrowser.Description = "Select folder with saved TikTok video files. All *videos.txt files will be processed."
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        sDataSourceFolder = fbdFolderBrowser.SelectedPath

        Dim sFiles() As String = Directory.GetFiles(sDataSourceFolder, sFileSearchString)
        If UBound(sFiles) < 0 Then
            ' As with comments, answering No ends the application instead of returning to the
            ' wizard.
            If MsgBox("Error! No files found ending in " & sFileSearchString & ControlChars.NewLine & "Process files ending in *.txt instead?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then End
            sFileSearchString = "*.txt"
            sFiles = Directory.GetFiles(sDataSourceFolder, sFileSearchString)
            If UBound(sFiles) < 0 Then
                MsgBox("Error! No files in " & sDataSourceFolder & " end in " & sFileSearchString & ControlChars.NewLine & "Giving up.")
                End
            End If
        End If

        Dim sColHeaders As String = vbNullString
        Dim iColCount As Integer
        For Each sFile As String In sFiles
            If sFile = "" Then Continue For
            sColHeaders = TextProcessing.s_ListColumnHeaders(sFile, iColCount, 26)
            Exit For
        Next

        Dim frmConversionOptions As New frmMozdehConversionOptions 'Get as much info as possible first, rather than in the background.
        bgSplitByMonth = True
        ConvertTikTokVideoFilesToMozdehFormat_GetConversionOptions(frmConversionOptions, sColHeaders, iColCount)

        'Get info from frmConversionOptions
        Dim iLabelCol, iAuthorCol, iDateCol, iTextCol, iUserURLCol, iRetweetCountCol, iFirstYear, iLastYear, iExtraInfoCol1, iExtraInfoCol2 As Integer
        Dim sLabelsToExtract, sTweetersToExtract As String
        Dim bTextIsJapanese As Boolean = False
        Dim bTextIsChinese As Boolean = False

        GetInfoFromConversionOptions(frmConversionOptions, iLabelCol, iAuthorCol, iDateCol, iTextCol, iUserURLCol, iRetweetCountCol, iFirstYear, iLastYear, iExtraInfoCol1, iExtraInfoCol2, sLabelsToExtract, sTweetersToExtract, bRemoveAts, bRemoveHashtags, bRemoveLinks, bTruncateLabelAtFirstAmpersand, bRemoveAllDuplicateTweets, bRemoveDuplicateTweetsWithSameTweeter, bRemovePostsWhenLongerVersionOfSamePost, bTextIsJapanese, bTextIsChinese, iMaxAts, iMaxHashes)

        'Convert files to Mozdeh format.
        Text = "Converting TikTok video descriptions to Mozdeh format..."
        Me.Cursor = Cursors.WaitCursor
        ' Uses the same argument layout as the comment conversion. Only the folder contents,
        ' search pattern and dialog defaults differ.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sDataSourceFolder, sFileSearchString, sLabelsToExtract, sTweetersToExtract, "", iUserURLCol, iLabelCol, iAuthorCol, iTextCol, iDateCol, iRetweetCountCol, iExtraInfoCol1, iExtraInfoCol2, -1, sgRSSDataFolder & sgActiveProject, bRemoveDuplicateTweetsWithSameTweeter, bRemovePostsWhenLongerVersionOfSamePost, bRemoveAllDuplicateTweets, bTruncateLabelAtFirstAmpersand, frmConversionOptions.igPickOneTextAtRandomPerPeriod, False, bRemoveHashtags, bRemoveAts, bRemoveLinks, frmConversionOptions.chkIgnoreTweetsWithDifferentLabel.Checked, iFirstYear, iLastYear, frmConversionOptions.dgStartDate, frmConversionOptions.dgEndDate, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(bTextIsJapanese, bTextIsChinese), iMaxAts, iMaxHashes, Me)

        Dim swWriter As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swWriter.WriteLine("Data from TikTok videos")
        swWriter.WriteLine("Source folder: " & sDataSourceFolder)
        swWriter.WriteLine(s_PeriodDescription(frmConversionOptions.igPickOneTextAtRandomPerPeriod))
        swWriter.Close()

        'Open the converted project?
        sgActiveProject = sgActiveProject & "\"
        If bTextIsJapanese = True Then sLanguageGroup = "ja"
        If bTextIsChinese = True Then sLanguageGroup = "zh"
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)
        OpenSelectedProject()
    End Sub

    ''' <summary>
    ''' Turns the options form into plain values. Only some flags are ever set to True and none are
    ''' reset, so callers must pass them in as False. The "longer version" flag and the language
    ''' flags are assigned directly.
    ''' </summary>
    Private Sub GetInfoFromConversionOptions(ByRef frmConversionOptions As frmMozdehConversionOptions, ByRef iLabelCol As Integer, ByRef iAuthorCol As Integer, ByRef iDateCol As Integer, ByRef iTextCol As Integer, ByRef iUserURLCol As Integer, ByRef iRetweetCountCol As Integer, ByRef iFirstYear As Integer, ByRef iLastYear As Integer, ByRef iExtraInfoCol1 As Integer, ByRef iExtraInfoCol2 As Integer, ByRef sLabelsToExtract As String, ByRef sTweetersToExtract As String, ByRef bRemoveAtsBeforeDuplicateCheck As Boolean, ByRef bRemoveHashtagsBeforeDuplicateCheck As Boolean, ByRef bRemoveLinksBeforeDuplicateCheck As Boolean, ByRef bTruncateLabelAtFirstAmpersand As Boolean, ByRef bRemoveAllDuplicateTweets As Boolean, ByRef bRemoveDuplicateTweetsWithSameTweeter As Boolean, ByRef bRemovePostsWhenLongerVersionOfSamePost As Boolean, ByRef bTextIsJapanese As Boolean, ByRef bTextIsChinese As Boolean, ByRef iMaxAts As Integer, ByRef iMaxHashes As Integer)

        'Get info from frmConversionOptions
        With frmConversionOptions
            ' Val reads the leading number and ignores the rest. Text such as "10" becomes 9,
            ' while empty or non-numeric text gives 0 - 1 = -1.
            iLabelCol = CInt(Val(.txtTweetLabelCol.Text) - 1)
            iAuthorCol = CInt(Val(.txtTweetAuthorCol.Text) - 1)
            iDateCol = CInt(Val(.txtTweetDateCol.Text) - 1)
            iTextCol = CInt(Val(.txtTweetTextCol.Text) - 1)
            iUserURLCol = CInt(Val(.txtAuthorIDorURLCol.Text) - 1)
            iRetweetCountCol = CInt(Val(.txtTweetRetweetCol.Text) - 1)
            ' Years are kept exactly as typed, with no offset. Empty boxes give 0.
            iFirstYear = CInt(Val(.txtFirstYear.Text))
            iLastYear = CInt(Val(.txtLastYear.Text))
            iExtraInfoCol1 = CInt(Val(.txtExtraInfoCol1.Text) - 1)
            iExtraInfoCol2 = CInt(Val(.txtExtraInfoCol2.Text) - 1)
            sLabelsToExtract = .txtLabelsToExtract.Text
            sTweetersToExtract = .txtTweetersToExtract.Text
            If .chkRemoveAtNames.Checked Then bRemoveAtsBeforeDuplicateCheck = True
            If .chkRemoveHashtags.Checked Then bRemoveHashtagsBeforeDuplicateCheck = True
            If .chkRemoveLinks.Checked Then bRemoveLinksBeforeDuplicateCheck = True
            If .chkTruncateQueriesAtFirstAmpersand.Checked Then bTruncateLabelAtFirstAmpersand = True '(Legacy)
            bRemovePostsWhenLongerVersionOfSamePost = .chkRemovePostsWhenLongerVersionOfSamePost.Checked
            ' The two duplicate options are exclusive: identical-from-anyone is checked first, so
            ' at most one of the two flags becomes True.
            If .optFilterIdenticalTweets.Checked Then
                bRemoveAllDuplicateTweets = True
            ElseIf .optFilterIdenticalTweetsFromSameTweeter.Checked Then
                bRemoveDuplicateTweetsWithSameTweeter = True
            End If

            bTextIsJapanese = .chkJapanese.Checked
            bTextIsChinese = .chkChinese.Checked

            ' Val never throws on bad text, but CInt can overflow on a huge value such as "1e20",
            ' and that case becomes -1. An empty box gives 0, not -1.
            Try
                iMaxAts = CInt(Val(.txtMaxAts.Text))
            Catch ex As Exception
                iMaxAts = -1
            End Try
            Try
                iMaxHashes = CInt(Val(.txtMaxHashes.Text))
            Catch ex As Exception
                iMaxHashes = -1
            End Try

        End With
    End Sub

#End Region

#Region "Processing new data - Convert Bibliometric citations to Mozdeh"

    ''' <summary>
    ''' Imports PMC citation context files with no questions asked: every column setting is fixed
    ''' here, and the files are split by year.
    ''' </summary>
    Private Sub ConvertPmcCitationContextsToMozdehFormat()
        Dim sDataSourceFolder As String
        Dim bRemovePostsWhichAreRepliesToOthers As Boolean = False
        Dim bPosIAm As Boolean = False, bNegIAm As Boolean = False, bRemoveRetweets As Boolean = False, bRemoveAts As Boolean = False, bRemoveLinks As Boolean = False
        ' Sets the shared yearly-split flag before the folder is chosen, so it remains set even if
        ' the user cancels.
        bgSplitByYear = True
        Dim sLabelColForExcludingDocuments As String = ""

        fbdFolderBrowser.Description = "Select folder with ONLY saved PMC citation context files"
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        sDataSourceFolder = fbdFolderBrowser.SelectedPath

        ' There is no check for an empty folder here. With no files the header loop does nothing
        ' and sColHeaders stays vbNullString.
        Dim sFiles() As String = Directory.GetFiles(sDataSourceFolder, "*.txt")

        Dim sColHeaders As String = vbNullString
        For Each sFile As String In sFiles
            If sFile = "" Then Continue For
            Dim iColCount As Integer = 0
            sColHeaders = TextProcessing.s_ListColumnHeaders(sFile, iColCount, 12)
            Exit For
        Next

        ' These fixed values are passed in the same positions that the Scopus call uses for its
        ' settings. iNameSim1 goes where the identifier column goes, the two "4" strings go where
        ' the text and required columns go, and iNameSim2 goes where the citation count goes.
        ' iCueCheck takes the slot the Scopus call fills with -1, iLocCheck the aggregation slot
        ' (0 = year), and iTextDupCheck the abstract slot (0 = ignore).
        Dim iLabelCol As Integer = -1
        Dim iAuthorCol As Integer = 1
        Dim iDateCol As Integer = 2
        Dim sIDColNos As String = "4"
        Dim sAuthorNames As String = "4"
        Dim iNameSim1 As Integer = 1
        Dim iNameSim2 As Integer = -1
        Dim iCueCheck As Integer = 0
        Dim iLocCheck As Integer = 0
        Dim iTextDupCheck As Integer = 0

        ' This flag lives on twitterMonitor and is not reset here, so it stays True for any later
        ' conversion in the same session.
        twitterMonitor.bgRenameURLsWithSameNameButDifferentLabels = True 'so that multiple authors with the same URL but different names ARE allowed. Should catch multiple IDs in Scopus.
        Text = "Working..."
        Me.Cursor = Cursors.WaitCursor
        ' Output goes to the unterminated project folder, as in the TikTok imports.
        twitterMonitor.ConvertBibliometricFilesToMozdehFormatUTF8(sDataSourceFolder, sLabelColForExcludingDocuments, iNameSim1, iLabelCol, iAuthorCol, sIDColNos, sAuthorNames, iDateCol, iNameSim2, iCueCheck, iLocCheck, sgRSSDataFolder & sgActiveProject, bRemovePostsWhichAreRepliesToOthers, bPosIAm, bNegIAm, bRemoveRetweets, bRemoveAts, bRemoveLinks, iTextDupCheck, False, Me, False)
        Dim swWriter As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swWriter.WriteLine("Data from PMC citation context")
        swWriter.WriteLine("Source folder: " & sDataSourceFolder)
        swWriter.Close()
        sgActiveProject = sgActiveProject & "\"
        'Open the converted project?
        Dim sLanguageGroup As String = "" 'not to know whether to set a different language group
        ' An empty group means the user is asked to choose one.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)
        OpenSelectedProject()
    End Sub

    ''' <summary>
    ''' Imports Scopus-style bibliometric files. The user answers nine input-box questions, whose
    ''' 1-based answers are mostly turned into 0-based indexes before one call to the bibliometric
    ''' converter.
    ''' </summary>
    Private Sub ConvertScopusFilesToMozdehFormat()
        Dim sDataSourceFolder As String
        Dim bRemovePostsWhichAreRepliesToOthers As Boolean = False
        Dim bPosIAm As Boolean = False, bNegIAm As Boolean = False, bRemoveRetweets As Boolean = False, bRemoveAts As Boolean = False, bRemoveLinks As Boolean = False
        bgSplitByYear = True
        ' Undated records will still be indexed. Like bgSplitByYear, this flag is set before any
        ' cancel point and is not cleared afterwards.
        bgIndexTweetEvenIfDateUnknown = True 'Scopus has some bogus dates (e.g. 1987 instead of 1897)

        ' The document label filter is asked for before the folder. A blank answer keeps all
        ' documents, and "|" separates multiple labels. The label column itself is chosen later in
        ' question 1.
        Dim sLabelColForExcludingDocuments As String = InputBox("Enter exact label(s) of set of documents to extract (leave blank for all documents, |-separated for multiple)." & ControlChars.NewLine & "You can choose which column is the label column later." & ControlChars.NewLine & "Use Webometric Analyst to filter by author country first.")

        fbdFolderBrowser.Description = "Select folder with ONLY saved bibliometric data files - in alphabetical date order if from different years"
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        sDataSourceFolder = fbdFolderBrowser.SelectedPath

        Dim sFiles() As String = Directory.GetFiles(sDataSourceFolder, "*.txt")
        If UBound(sFiles) < 0 Then
            ' With no *.txt files the whole application ends, not just this import.
            MsgBox("Fatal error: No *.txt files found in folder " & sDataSourceFolder)
            End
        End If

        Dim sColHeaders As String = vbNullString
        For Each sFile As String In sFiles
            If sFile = "" Then Continue For
            Dim iColCount As Integer = 0
            sColHeaders = TextProcessing.s_ListColumnHeaders(sFile, iColCount, 12)
            Exit For
        Next

        ' Cancelling an input box returns "", which becomes Val 0 - 1 = -1. Accepting the default
        ' "3" gives label index 2.
        Dim iLabelCol As Integer = CInt(Val(InputBox("Which column contains search label (e.g. Query, Publication, subject category, document type)?" & ControlChars.NewLine & sColHeaders, "Question 1 out of 9", "3")) - 1)
        Dim iAuthorCol As Integer = CInt(Val(InputBox("Which column contains the text owner (e.g. author list or journal name)?" & ControlChars.NewLine & "FirstNameCol (16) to use gender, last name is 15." & ControlChars.NewLine & "Warning! Authors are assumed to have the same label." & ControlChars.NewLine & sColHeaders, "Question 2/9", "16")) - 1)
        Dim iDateCol As Integer = CInt(Val(InputBox("Which column contains publication date?" & ControlChars.NewLine & sColHeaders, "Question 3/9", "11")) - 1)
        ' Column lists stay as 1-based comma-separated text, only trimmed, and are passed on
        ' without conversion. For example, "2,12,13" is passed exactly as typed.
        Dim sTextColNos As String = InputBox("Which column(s) contain text to index? Can enter comma-separated list, if necessary." & ControlChars.NewLine & sColHeaders, "Question 4/9", "2,12,13").Trim()
        Dim sImportantColNos As String = InputBox("Which of your selected column(s) must be non-empty or the record should be ignored? Can enter comma-separated list, if necessary." & ControlChars.NewLine & sColHeaders, "Question 5/9", "12").Trim()
        ' The default is rebuilt from the author index: an author answer of 16 gives iAuthorCol
        ' 15, so the default shown here is "16" again.
        Dim iIDCol As Integer = CInt(Val(InputBox("Which column contains identifier(s) of text owner (e.g. scopus IDs 17 or journal name 3)? Each identifier is allowed only one label." & ControlChars.NewLine & sColHeaders, "Question 6/9", CStr(iAuthorCol + 1))) - 1)
        Dim iCiteCountCol As Integer = CInt(Val(InputBox("Which column contains the citation count?" & ControlChars.NewLine & sColHeaders, "Question 7/9", "14")) - 1)
        ' The aggregation code is not offset: 0, 1 or 2 is passed straight through for year, month
        ' or day.
        Dim iAggregation As Integer = CInt(Val(InputBox("Aggregate your data by year (0), month (1) or day (2)?" & ControlChars.NewLine & sColHeaders, "Question 8/9", "0")))
        ' Unlike the other single-column answers, the abstract column keeps its 1-based number
        ' with no subtraction. The default 12 stays 12, and 0 means ignore.
        Dim iAbstractCol As Integer = CInt(Val(InputBox("To carefully remove copyright statements, enter abstract col or 0 to ignore. [Fairly safe]" & ControlChars.NewLine & sColHeaders, "Final question before processing", "12")))
        'If your data was downloaded from Scopus as a CSV saved in Excel XLSX format, then use the 'TXT file converter to convert it into TXT first, apply duplicate checks, and ensure the reply column is set correctly.
        twitterMonitor.bgRenameURLsWithSameNameButDifferentLabels = True 'so that multiple authors with the same URL but different names ARE allowed. Should catch multiple IDs in Scopus.
        Text = "Working..."
        Me.Cursor = Cursors.WaitCursor
        ' The literal -1 sits between the citation-count and aggregation arguments and is fixed
        ' for this import.
        twitterMonitor.ConvertBibliometricFilesToMozdehFormatUTF8(sDataSourceFolder, sLabelColForExcludingDocuments, iIDCol, iLabelCol, iAuthorCol, sTextColNos, sImportantColNos, iDateCol, iCiteCountCol, -1, iAggregation, sgRSSDataFolder & sgActiveProject, bRemovePostsWhichAreRepliesToOthers, bPosIAm, bNegIAm, bRemoveRetweets, bRemoveAts, bRemoveLinks, iAbstractCol, False, Me, False)
        Dim swWriter As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swWriter.WriteLine("Data from citations")
        swWriter.WriteLine("Source folder: " & sDataSourceFolder)
        swWriter.Close()
        ' The separator is added after about.txt is written, for the same reason as in the other
        ' imports.
        sgActiveProject = sgActiveProject & "\"
        'Open the converted project?
        Dim sLanguageGroup As String = "" 'not to know whether to set a different language group
        ' An empty language group makes the user choose one before the project opens.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)
        OpenSelectedProject()
    End Sub

#End Region

End Class
