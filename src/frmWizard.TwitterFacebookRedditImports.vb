' Each importer here asks the user for a folder of exported social-media files and a few options,
' then calls the shared twitterMonitor converter to write the posts into the active project
' folder. Each importer then appends a short source note to the project's about.txt, adds a
' trailing backslash to sgActiveProject, asks for the indexing language group and opens the
' project, always in that order. The Reddit importers first turn raw downloads into tab-separated
' files, or filter existing ones into a "raw data" subfolder, before converting. Three button
' handlers build a follow-up tweeters project, test file and internet access, and pick the data
' folder.
Imports System.IO

Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imports a folder of saved Twitter text files: optional anonymisation in place, then column
    ''' mapping through the conversion options form, then conversion with the chosen segmentation
    ''' and filters.
    ''' </summary>
    Private Sub ConvertTwitterFilesToMozdehFormat()
        Dim bPunctuationBoundariesForSentences As Boolean
        Dim bPunctuationBoundariesForPhrases As Boolean
        Dim sFileColumns As String
        Dim iColCount As Integer
        Dim iLabelFieldNum As Integer
        Dim iUsernameInOwnColumnFieldNum As Integer
        Dim iPostDateFieldNum As Integer
        Dim iPostTextFieldNum As Integer
        Dim iTweeterIDFieldNum As Integer
        Dim iFavesCountFieldNum As Integer
        Dim iRetweetCountFieldNum As Integer
        Dim iRetweetTextFieldNum As Integer
        Dim iStartTextFieldNum As Integer
        Dim iEndTextFieldNum As Integer
        Dim iSegmentTextLengthAfterNSpaces As Integer
        Dim iSegmentTextMinimumLength As Integer
        Dim sMustContainText As String
        Dim sMustNotContainText As String

        Dim sSelectedFolder As String
        Dim bLabelWithFilename As Boolean = False
        Dim bIncludeMedia As Boolean = False
        Dim bIncludeURLDomains As Boolean = False
        Dim bIncludeURLFullAddress As Boolean = False
        Dim bIncludeHashtags As Boolean = False
        Dim bIncludeMentions As Boolean = False
        Dim bLabelWithTag As Boolean = False
        Dim sLanguageGroup As String = ""
        Dim frmOptions As frmMozdehConversionOptions

        ' Only *.txt files in the chosen folder are read later, so the prompt asks for a folder
        ' holding nothing but the data files.
        fbdFolderBrowser.Description = "Select folder with ONLY saved Twitter data file(s) - in alphabetical date order. Make this now if you don't have it."
        ' Cancelling leaves this import.
        If fbdFolderBrowser.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        sSelectedFolder = fbdFolderBrowser.SelectedPath

        Dim sAnonymise As String = InputBox("Anonymise usernames in tweets and for tweeters?" & vbCrLf &
                      "F: Full anonymisation - @usernames replaced with numbers and user channel IDs replaced with numbers." & vbCrLf &
                                 "P: Partial anonymisation - as above but separate files created with the username/number and channelID/number indexes, and copies of original comment files saved." & vbCrLf &
                                 "N: No - no anonymisation.", "Anonymisation may be necessary for ethical purposes.", "N")
        ' InputBox returns an empty string when cancelled, so cancel and blank input both fall
        ' back to "N", no anonymisation.
        If sAnonymise Is Nothing OrElse sAnonymise = "" Then sAnonymise = "N"
        ' Only the first letter counts and case is ignored, so "Partial" and "p" pick the same
        ' mode; any letter other than p or f leaves the files untouched.
        Select Case sAnonymise.Substring(0, 1).ToLower
            Case "p"
                ' Anonymisation runs on the source files before their headers are read, so the
                ' column list and the conversion both see the anonymised text; the two flags are
                ' True for partial and False for full.
                TextProcessing.AnonymiseAllTwitterFilesInFolder(sSelectedFolder, "*.txt", True, True, Me)
            Case "f"
                TextProcessing.AnonymiseAllTwitterFilesInFolder(sSelectedFolder, "*.txt", False, False, Me)
        End Select

        ' Only the first path returned is sampled for the header list and column count shown in
        ' the options form; the loop exits after one file.
        For Each sFilepath As String In Directory.GetFiles(sSelectedFolder, "*.txt")
            If sFilepath = "" Then Continue For
            sFileColumns = TextProcessing.s_ListColumnHeaders(sFilepath, iColCount, 20)
            Exit For
        Next

        ' The options form is shown modally, and its fields and properties (start and end dates,
        ' random-pick period, the ignore-different-label box) are read after it closes.
        frmOptions = New frmMozdehConversionOptions
        With frmOptions
            .Text &= " " & fbdFolderBrowser.SelectedPath
            .lblFileColumnsInfo.Text = sFileColumns
            .igColCount = iColCount
            ' The dialog result is not checked; the values below are read from the form however it
            ' was closed.
            .ShowDialog()
            ' The column numbers, filters, include flags and segmentation settings passed here are
            ' the locals that the conversion call below reads.
            GetInfoFromConversionOptions(frmOptions, iLabelFieldNum, iUsernameInOwnColumnFieldNum, iPostDateFieldNum,
                                    iPostTextFieldNum, iTweeterIDFieldNum, iFavesCountFieldNum, iRetweetCountFieldNum,
                                    iRetweetTextFieldNum, iStartTextFieldNum, iEndTextFieldNum,
                                    sMustContainText, sMustNotContainText,
                                    bIncludeHashtags, bIncludeURLFullAddress, bIncludeMentions, bIncludeURLDomains, bIncludeMedia,
                                    bLabelWithFilename, bLabelWithTag,
                                    bPunctuationBoundariesForSentences, bPunctuationBoundariesForPhrases,
                                    iSegmentTextLengthAfterNSpaces, iSegmentTextMinimumLength)

            Me.Text = "Working..."
            Me.Cursor = Cursors.WaitCursor

            ' Reads every *.txt file in the source folder and writes the converted posts into
            ' sgRSSDataFolder & sgActiveProject; the segmentation code is built from the two
            ' punctuation flags.
            twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sSelectedFolder, "*.txt",
                                                sMustContainText, sMustNotContainText, "",
                                                iTweeterIDFieldNum, iLabelFieldNum, iUsernameInOwnColumnFieldNum, iPostTextFieldNum, iPostDateFieldNum, iFavesCountFieldNum,
                                                -1, -1, -1,
                                                sgRSSDataFolder & sgActiveProject,
                                                bLabelWithFilename, bLabelWithTag, bIncludeMedia, bIncludeURLDomains, .igPickOneTextAtRandomPerPeriod, False,
                                                bIncludeURLFullAddress,
                                                bIncludeHashtags, bIncludeMentions,
                                                .chkIgnoreTweetsWithDifferentLabel.Checked, iRetweetCountFieldNum, iRetweetTextFieldNum,
                                                .dgStartDate, .dgEndDate, False,
                                                1, False, False, False,
                                                twitterMonitor.i_TextSegmentationValue(bPunctuationBoundariesForSentences, bPunctuationBoundariesForPhrases), iSegmentTextLengthAfterNSpaces, iSegmentTextMinimumLength,
                                                Me)

            ' The True argument opens about.txt for appending, so notes from earlier imports into
            ' the same project are kept.
            Dim swAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
            swAbout.WriteLine("Data from Twitter")
            swAbout.WriteLine("Source folder: " & sSelectedFolder)
            ' The random-pick period chosen on the options form is recorded as readable text next
            ' to the source folder.
            swAbout.WriteLine(s_PeriodDescription(.igPickOneTextAtRandomPerPeriod))
            swAbout.Close()
        End With
        ' The backslash is added only after every path above has been built with its own "\"
        ' separator.
        sgActiveProject = sgActiveProject & "\"

        'ask for language group, i.e. ja, zh, ko, without which the rss options file does not know how to index it properly.
        If bPunctuationBoundariesForSentences Then sLanguageGroup = "ja"
        ' Either punctuation-based segmentation choice presets the language group to "ja";
        ' otherwise an empty group is passed.
        If bPunctuationBoundariesForPhrases Then sLanguageGroup = "ja"
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile(sLanguageGroup)

        OpenSelectedProject()
    End Sub
    ''' <summary>
    ''' Imports tab-separated Facebook export files, mapping columns through a series of prompts
    ''' that take 1-based numbers and store 0-based indexes.
    ''' </summary>
    Private Sub ConvertNetVizzFacebookFilesToMozdehFormat()
        Dim sSelectedFolder As String
        Dim iLabelFieldNum As Integer
        Dim iAuthorFieldNum As Integer 'normally a post_by field
        Dim iPostDateFieldNum As Integer 'normally a date of the comment
        Dim iAuthorIDFieldNum As Integer
        Dim iLikeCountField As Integer
        Dim sTagField As String

        Dim sFileColumns As String
        Dim bLabelWithFilename As Boolean = False
        Dim bIncludeMedia As Boolean = False
        Dim bIncludeURLDomains As Boolean = False
        Dim bIncludeURLFullAddress As Boolean = False
        Dim bIncludeHashtags As Boolean = False
        Dim bIncludeMentions As Boolean = False

        ' This value is passed as the first filter string to the converter; the prompt says blank
        ' keeps all comments.
        Dim sPostByMatch As String = InputBox("Enter ID of original poster to extract (leave blank to extract all comments).", "post_by field", "")

        fbdFolderBrowser.Description = "Select folder with ONLY saved NetVizz files (*.tab). Name your files with the name of the group that they are from for best results."
        If fbdFolderBrowser.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        sSelectedFolder = fbdFolderBrowser.SelectedPath

        'ask if good to use filename for the label, as will normally be the case for Facebook versions, else ask which column has the labels
        Dim bApproveUseFilenameAsLabel As Boolean = False

        ' When Yes is chosen, bApproveUseFilenameAsLabel goes to the converter and the label
        ' column prompt is skipped.
        If MsgBox("Label each post with the filename?" & vbCrLf &
               "Make sure your files have meaningful names before clicking Yes.", MsgBoxStyle.YesNo, "Recommend YES.") = MsgBoxResult.Yes Then
            bApproveUseFilenameAsLabel = True
        End If

        ' The header list from the first *.tab path found is shown inside each column prompt
        ' below.
        For Each sFilepath As String In Directory.GetFiles(sSelectedFolder, "*.tab")
            If sFilepath = "" Then Continue For
            sFileColumns = TextProcessing.s_ListColumnHeaders(sFilepath, 0, 12)
            Exit For
        Next

        ' Default label column used when the filename is approved as the label; this value is not
        ' reduced by one.
        iLabelFieldNum = 3 'ID or username of the original poster for a Facebook post
        ' Val("3") - 1 gives index 2; blank or non-numeric input gives Val = 0 and so index -1.
        If bApproveUseFilenameAsLabel = False Then iLabelFieldNum = Val(InputBox("Which column should be used to label the posts (usually post_by)?" & vbCrLf & sFileColumns, , "3")) - 1 'iLabel - 1 as zero indexed
        iAuthorFieldNum = Val(InputBox("Which column contains the original post authors (post_by)?" & vbCrLf & sFileColumns, , "3")) - 1
        iPostDateFieldNum = Val(InputBox("Which column contains the comment date (comment_published)?" & vbCrLf & sFileColumns, , "10")) - 1
        ' The comment column is kept as the text of its 0-based index, so the default "9" becomes
        ' "8", and it is turned back into an integer with CInt in the call below.
        sTagField = CStr(Val(InputBox("Which column contains the comments? (comment_message)" & vbCrLf & sFileColumns, , "9").Trim) - 1) 'this is usully 9. named 'tag' by Facebook
        ' The author ID column is the same column as the author name.
        iAuthorIDFieldNum = iAuthorFieldNum
        ' Default "11" gives index 10 for the like count.
        iLikeCountField = Val(InputBox("Which column contains the like count? (comment_like_count)" & vbCrLf & sFileColumns, , "11")) - 1

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor

        ' No date range, no retweet columns and no segmentation are used; the filename-as-label
        ' choice is passed in the second group of flags near the end.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sSelectedFolder, "*.tab",
                                                sPostByMatch, "", "",
                                                iAuthorIDFieldNum, iLabelFieldNum, iAuthorFieldNum, CInt(sTagField), iPostDateFieldNum, iLikeCountField,
                                                0, 0, -1,
                                                sgRSSDataFolder & sgActiveProject,
                                                bLabelWithFilename, False, bIncludeMedia, bIncludeURLDomains, 0, False,
                                                bIncludeURLFullAddress,
                                                bIncludeHashtags, bIncludeMentions,
                                                False, 0, 0,
                                                Nothing, Nothing, False,
                                                1, bApproveUseFilenameAsLabel, False, False,
                                                twitterMonitor.i_TextSegmentationValue(False, False), -1, -1,
                                                Me)

        ' The about note records only the source and folder; the column choices are not written.
        Dim swAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swAbout.WriteLine("Data from Facebook")
        swAbout.WriteLine("Source folder: " & sSelectedFolder)
        swAbout.Close()

        sgActiveProject = sgActiveProject & "\"
        ' An empty language group is passed because Facebook imports set no punctuation-based
        ' segmentation.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile("")

        OpenSelectedProject()
    End Sub
    ''' <summary>
    ''' Converts raw Reddit comment downloads into one tab-separated file per source file in a
    ''' second folder, then converts that folder with a fixed column map.
    ''' </summary>
    Private Sub ConvertPushShiftRedditFilesToMozdehFormat()
        Dim sSelectedFolder As String
        Dim sTabSelectedFolder As String 'saving the TS data here etc

        Dim bLabelWithFilename As Boolean = False
        Dim bIncludeMedia As Boolean = False
        Dim bIncludeURLDomains As Boolean = False
        Dim bIncludeURLFullAddress As Boolean = False
        Dim bIncludeHashtags As Boolean = False
        Dim bIncludeMentions As Boolean = False

        Dim iLabelFieldNum As Integer
        Dim iAuthorFieldNum As Integer
        Dim iAuthorIDFieldNum As Integer
        Dim iPostDateFieldNum As Integer
        Dim iLikeCountFieldNum As Integer
        Dim sTextFieldNum As String
        Dim sContainsText As String
        Dim sMustContainText As String
        Dim sFileColumns As String
        Dim iMaxOneCommentPerUserOption As Integer
        Dim saSubReddits As String()
        Dim saMustContainStrings As String()
        Dim swIntermediateFile As StreamWriter

        ' Every file in this folder is read, whatever its extension, so it must hold only the
        ' downloaded comment files.
        fbdFolderBrowser.Description = "Select folder with ONLY saved PushShift Reddit files (*.*)."
        If fbdFolderBrowser.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        sSelectedFolder = fbdFolderBrowser.SelectedPath
        ' The second folder receives the intermediate .tab files and is the folder later passed to
        ' the converter.
        fbdFolderBrowser.Description = "Select folder for extracted tab-sep files."
        If fbdFolderBrowser.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        sTabSelectedFolder = fbdFolderBrowser.SelectedPath
        Dim bApproveUseFilenameAsLabel As Boolean = False

        ' The headers of the first file are read into sFileColumns here, and the column map below
        ' is fixed.
        For Each sFilepath As String In Directory.GetFiles(sSelectedFolder, "*.*")
            If sFilepath = "" Then Continue For
            sFileColumns = TextProcessing.s_ListColumnHeaders(sFilepath, 0, 12)
            Exit For
        Next

        'Jun 2022 these values are the mapping raw data to Mozdeh "posts" (documents)
        iMaxOneCommentPerUserOption = 0
        ' Option value 6 is passed as the random-pick setting to the converter and is also the
        ' value checked when writing the about note.
        If MsgBox("Only allow one randomly selected comment per user, per file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then iMaxOneCommentPerUserOption = 6
        ' Fixed map of the intermediate tab files: author 0, date 1, label 2, like count 4 and
        ' text 5; column 3 is not mapped here.
        iAuthorFieldNum = 0
        iAuthorIDFieldNum = iAuthorFieldNum
        iPostDateFieldNum = 1
        iLabelFieldNum = 2
        iLikeCountFieldNum = 4
        sTextFieldNum = "5"

        'get a list of subreddits, empty returns an empty group, i.e., all subreddits
        sContainsText = InputBox("Enter comma-separated list of subreddits that the comments must be from, or blank to get all subreddits", , "")
        ' With a blank answer saSubReddits stays Nothing and is passed that way to the parser
        ' below.
        If sContainsText <> "" Then
            ' The whole list is trimmed first, then split on commas; only entries containing a
            ' space are trimmed, so "a, b" gives "a" and "b".
            saSubReddits = sContainsText.Trim.Split(",")
            For iSubReddit As Integer = 0 To saSubReddits.Length - 1
                If saSubReddits(iSubReddit).IndexOf(" ") < 0 Then Continue For
                saSubReddits(iSubReddit) = saSubReddits(iSubReddit).Trim
            Next
        End If

        'now get the matchedword search string
        sMustContainText = InputBox("Enter pipe-separated (|) list of words or phrases (case sensitive) that the comments must include, or blank to get all comments", , "")
        ' Leading and trailing pipes are removed before splitting, so "|cat|dog|" gives the two
        ' entries "cat" and "dog"; blank input leaves saMustContainStrings as Nothing.
        If sMustContainText <> "" Then
            sMustContainText = sMustContainText.Trim("|")
            saMustContainStrings = sMustContainText.Trim.Split("|")
        End If

        Dim bIgnoreNonesuchNames As Boolean = False
        ' The answer is passed to the parser as bIgnoreNonesuchNames.
        If MsgBox("Exclude commenters with gender not detectable from their names?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bIgnoreNonesuchNames = True
        End If

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor

        'New way of doing things which avoids having to call the converter multiple times
        'Loop through the list of files in sSelectedFolder. For each of these, call the initiateintermediaryfileparsing with a filename for the ts file comprising bundling the filename and ts
        Dim sTabFileName As String
        ' Each source file is processed in turn and gets its own intermediate file, so the
        ' converter is run once over the whole output folder instead of once per file.
        Dim saSourceFiles As String() = Directory.GetFiles(sSelectedFolder, "*.*")
        Dim iIndex As Integer
        For iIndex = 0 To UBound(saSourceFiles)
            ' The tab path combines the output folder, the name returned by s_GetFileNameOfFile
            ' for the source file and a ".tab" suffix.
            sTabFileName = sTabSelectedFolder & "\" & modBasicFileOperations.s_GetFileNameOfFile(saSourceFiles(iIndex)) & ".tab"
            ' The tab path and the writer variable are handed over together before parsing; the
            ' parse call below then writes through the same writer.
            Reddit.InitiatePushShiftRedditCommentDownloadedFileParsingShort(sTabFileName, swIntermediateFile)
            ' Progress shows a 1-based position, e.g. the first of 12 files reads "Processing
            ' 1/12" followed by its path; DoEvents lets the title repaint during the long loop.
            Me.Text = "Processing " & iIndex + 1 & "/" & UBound(saSourceFiles) + 1 & " " & saSourceFiles(iIndex)
            Application.DoEvents()

            ' The subreddit list, required strings and name-gender option are applied while
            ' parsing, so only matching comments reach the tab file.
            Reddit.ParsePushShiftRedditJsonDownloadedCommentFileShort(saSourceFiles(iIndex), saSubReddits, saMustContainStrings, bIgnoreNonesuchNames, swIntermediateFile)
            ' The writer is closed after each file so every tab file is complete before the
            ' converter reads it.
            swIntermediateFile.Close()

        Next
        ' After the loop the writer is closed once more if it is set.
        If swIntermediateFile IsNot Nothing Then swIntermediateFile.Close() 'last time

        'Will just pick files with .tab extension in folder and convert.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sTabSelectedFolder, "*.tab",
                                                "", "", "",
                                                iAuthorIDFieldNum, iLabelFieldNum, iAuthorFieldNum, CInt(sTextFieldNum), iPostDateFieldNum, iLikeCountFieldNum,
                                                0, 0, -1,
                                                sgRSSDataFolder & sgActiveProject,
                                                bLabelWithFilename, False, bIncludeMedia, bIncludeURLDomains, iMaxOneCommentPerUserOption, False,
                                                bIncludeURLFullAddress,
                                                bIncludeHashtags, bIncludeMentions,
                                                False, 0, 0,
                                                Nothing, Nothing, False,
                                                1, bApproveUseFilenameAsLabel, True, True,
                                                twitterMonitor.i_TextSegmentationValue(False, False), -1, -1,
                                                Me)

        ' The about note lists the filters used, which the converted posts no longer show.
        Dim swAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swAbout.WriteLine("Data from Reddit via PushShift batch download files")
        swAbout.WriteLine("Source folder: " & sSelectedFolder)
        swAbout.WriteLine(s_PeriodDescription(iMaxOneCommentPerUserOption))
        If sContainsText <> "" Then swAbout.WriteLine("Subreddits: " & sContainsText)
        If sMustContainText <> "" Then swAbout.WriteLine("Comments must contain one of these texts: " & sMustContainText)
        If bIgnoreNonesuchNames = True Then swAbout.WriteLine("Excluding ungendered commenters")
        If iMaxOneCommentPerUserOption = 6 Then swAbout.WriteLine("A maximum of one text (chosen at random) per user.")
        swAbout.Close()
        sgActiveProject = sgActiveProject & "\"

        'ask for language group, i.e. ja, zh, ko, without which the rss options file does not know how to index it properly.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile("")
        OpenSelectedProject()
    End Sub
    ''' <summary>
    ''' Converts Reddit tab files that already exist, first filtering them into a "raw data" folder
    ''' inside the project when any filter is chosen.
    ''' </summary>
    Private Sub ConvertPushShiftTabRedditFilesToMozdehFormat()
        Dim bLabelWithFilename As Boolean = False
        Dim bIncludeMedia As Boolean = False
        Dim bIncludeURLDomains As Boolean = False
        Dim bIncludeURLFullAddress As Boolean = False
        Dim bIncludeHashtags As Boolean = False
        Dim bIncludeMentions As Boolean = False
        Dim bIsANDCondition As Boolean = True

        fbdFolderBrowser.Description = "Select folder for extracted PushShift Reddit tab-sep files."
        If fbdFolderBrowser.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim sSelectedFolder As String = fbdFolderBrowser.SelectedPath

        'Jun 2022 these values are the mapping raw data to Mozdeh "posts" (documents)
        Dim bApproveUseFilenameAsLabel As Boolean = False
        Dim bOneCommentPerUser As Boolean = False
        ' One answer sets both the per-user and the per-subreddit limit, since
        ' bOneCommentPerUserPerSubreddit copies it.
        If MsgBox("Only allow one randomly selected comment per user, per file, per subreddit?", MsgBoxStyle.YesNo, "Click No to include all comments") = MsgBoxResult.Yes Then bOneCommentPerUser = True
        Dim bOneCommentPerUserPerSubreddit As Boolean = bOneCommentPerUser

        ' Same fixed column map as the raw Reddit importer: author 0, date 1, label 2, likes 4,
        ' text 5.
        Dim iAuthorFieldNum As Integer = 0
        Dim iAuthorIDFieldNum As Integer = iAuthorFieldNum
        Dim iPostDateFieldNum As Integer = 1
        Dim iLabelFieldNum As Integer = 2
        Dim iLikeCountFieldNum As Integer = 4
        Dim sTextFieldNum As String = "5"

        'get a list of subreddits, empty returns an empty group, i.e., all subreddits
        Dim sContainsText As String = InputBox("Enter comma-separated list of subreddits that the comments must be from, or blank to get all subreddits", , "").ToLower
        ' Spaces are removed and commas become pipes, so "AskReddit, News" becomes
        ' "askreddit|news", the pipe-separated form passed to the filter.
        If sContainsText.IndexOf(" ") >= 0 Then sContainsText = sContainsText.Replace(" ", "")
        If sContainsText.IndexOf(",") >= 0 Then sContainsText = sContainsText.Replace(",", "|")
        'now get the matchedword search string
        Dim sMustContainText As String = InputBox("Enter pipe-separated (|) list of words or phrases (case sensitive) that the comments must include, or blank to get all comments", , "")

        Dim bRemoveNonesuch As Boolean = False
        If MsgBox("Exclude commenters with gender not detectable from their names?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bRemoveNonesuch = True
        End If
        'ask here if user wants a AND condition or OR condition for the search terms falling within either of these groups
        If sContainsText <> "" AndAlso sMustContainText <> "" Then
            ' Only asked when both lists are given; otherwise bIsANDCondition keeps its default
            ' True.
            If MsgBox("Match EITHER text OR subreddit to keep comment? (click No if comment must match both text AND subreddit)", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then bIsANDCondition = False
        End If

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor

        Dim sIntermediateDataFolder As String
        ' The filter step runs only when at least one filter is on; otherwise the source folder is
        ' converted directly and nothing is copied.
        If bRemoveNonesuch = True OrElse bOneCommentPerUser OrElse sContainsText <> "" OrElse sMustContainText <> "" Then
            'make a new folder named raw data in the active project
            sIntermediateDataFolder = sgRSSDataFolder & sgActiveProject & "\raw data"
            If Not Directory.Exists(sIntermediateDataFolder) Then
                Directory.CreateDirectory(sIntermediateDataFolder)
            End If
            ' The text column is passed as CInt("5") = 5; the subreddit pattern goes in one text
            ' slot and the required texts in another, with an empty string in the slot between
            ' them.
            twitterMonitor.FilterTabSeparatedFilesByAuthorLabelAndText(sSelectedFolder, "*.tab", iLabelFieldNum, iAuthorFieldNum, CInt(sTextFieldNum), bOneCommentPerUser, bRemoveNonesuch, sContainsText, "", sMustContainText, bIsANDCondition, bOneCommentPerUserPerSubreddit, sIntermediateDataFolder, Me)
        Else
            ' With no filters the converter reads the chosen folder directly.
            sIntermediateDataFolder = sSelectedFolder
        End If
        'Will just pick files with .tab extension in folder and convert.
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sIntermediateDataFolder, "*.tab",
                                                "", "", "",
                                                iAuthorIDFieldNum, iLabelFieldNum, iAuthorFieldNum, CInt(sTextFieldNum), iPostDateFieldNum, iLikeCountFieldNum,
                                                0, 0, -1,
                                                sgRSSDataFolder & sgActiveProject,
                                                bLabelWithFilename, False, bIncludeMedia, bIncludeURLDomains, If(bOneCommentPerUser, 6, 0), False,
                                                bIncludeURLFullAddress,
                                                bIncludeHashtags, bIncludeMentions,
                                                False, 0, 0,
                                                Nothing, Nothing, False,
                                                1, bApproveUseFilenameAsLabel, False, False,
                                                twitterMonitor.i_TextSegmentationValue(False, False), -1, -1,
                                                Me)

        ' The source folder written here is the one the user chose, even when the converter read
        ' the filtered "raw data" copy.
        Dim swAbout As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        swAbout.WriteLine("Data from Reddit via PushShift batch download files, tab version")
        swAbout.WriteLine("Source folder: " & sSelectedFolder)
        If sContainsText <> "" Then swAbout.WriteLine("Subreddits: " & sContainsText)
        If sMustContainText <> "" Then swAbout.WriteLine("Comments must contain one of these texts: " & sMustContainText)
        If bRemoveNonesuch = True Then swAbout.WriteLine("Excluding ungendered commenters")
        If bOneCommentPerUser Then swAbout.WriteLine("A maximum of one text (chosen at random) per user, per file.")
        swAbout.Close()
        sgActiveProject = sgActiveProject & "\"

        'ask for language group, i.e. ja, zh, ko, without which the rss options file does not know how to index it properly.
        AskForLanguageGroupAndLoadRSSIndexingOptionsFile("")
        OpenSelectedProject()
    End Sub
    ''' <summary>
    ''' Prepares a new project built from the users found in the tweets of the selected project,
    ''' stopping at any cancel or missing-file case.
    ''' </summary>
    Private Sub cmdMakeTweetersProject_Click(sender As Object, e As EventArgs) Handles cmdMakeTweetersProject.Click
        ' Reads the selected project's name from the list; the name is used for the new project
        ' name and the raw data path.
        Dim sProjName As String = lstProjects.Items(lstProjects.SelectedIndex).ToString
        ' Only Yes continues; No and Cancel both leave the handler.
        If MsgBox("This will create a new project from the tweets gathered by the tweeters mentioned in the selected project " & vbCrLf & sProjName & vbCrLf & vbCrLf & "This may take days to collect, if the original project has a lot of tweeters. Are you sure you want to?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
        txtNewProjectName.Text = sProjName & " tweeters"
        'get the original Twitter files. First try the project folder, then the original folder
        Dim sFolder As String = sgRSSDataFolder & sProjName & "\raw data\"
        ' A missing raw data folder gives an empty array, whose UBound is -1, so the same check
        ' below covers both the missing folder and the folder with no *.txt files.
        Dim sOriginalTweets As String() = If(Directory.Exists(sFolder), Directory.GetFiles(sFolder, "*.txt"), New String() {})
        ' When the project holds no tweet files the user is asked for another folder, which must
        ' contain at least one *.txt file.
        If UBound(sOriginalTweets) < 0 Then
            fbdFolderBrowser.Description = "Select folder with original Mozdeh tweet files"
            If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            sOriginalTweets = Directory.GetFiles(fbdFolderBrowser.SelectedPath, "*.txt")
            If UBound(sOriginalTweets) < 0 Then
                MsgBox("No .txt files found in " & fbdFolderBrowser.SelectedPath & vbCrLf & "Giving up.")
                Exit Sub
            End If
        End If
        ' The Tweeters folder is made beside the first tweet file found, whichever folder that
        ' came from.
        Dim sMakeFolder As String = modBasicFileOperations.s_FolderOfFile(sOriginalTweets(0)) & "\Tweeters"
        Try
            ' Any failure to create the folder ends the handler with the exception message shown.
            MkDir(sMakeFolder)
        Catch ex As Exception
            MsgBox("Sorry, could not make " & sMakeFolder & vbCrLf & ex.Message)
            Exit Sub
        End Try
        ' Sets the shared tweeter username file path that the message below tells the user to
        ' accept as the default.
        sgTweeterUsernameFile = sMakeFolder & "\Tweeters.txt"
        'get all the unique users in column 9 (0 index) and put them in the tweeters file.
        'set creating tweeter set to true
        modBasicFileOperations.ExtractUniqueColNWithColMFromAllFiles(sOriginalTweets, 8, 8, True, sgTweeterUsernameFile, Me)
        MsgBox("Now click:" & vbCrLf & "1) Start new project" & vbCrLf & "2) The <Tweeters> tab" & vbCrLf & "3) <Download Users' Tweets from File> and accept the default filename")
        ' Enabling the start button lets the user follow the three steps just shown.
        cmdStartNewProject.Enabled = True
    End Sub
    ''' <summary>
    ''' Checks in order that the data folder exists, that a file can be created in it and that a web
    ''' request succeeds, stopping at the first failure with advice.
    ''' </summary>
    Private Sub cmdTestInstallation_Click(sender As Object, e As EventArgs) Handles cmdTestInstallation.Click
        Dim sText As String
        Dim sTestResult As String

        ' The data folder is checked before any file is written into it.
        If Not Directory.Exists(sgRSSDataFolder) Then
            MsgBox("Mozdeh could not create folder " & sgRSSDataFolder & vbCrLf & vbCrLf & "Please try the following:" & vbCrLf & "Move Mozdeh to a location on your computer where folders can be created." & vbCrLf & "If you are on your own computer, run Mozdeh as 'administrator' (a right click menu option)." & vbCrLf & "If you are on a work/university computer, ask IT support to help you run Mozdeh with permissions to create folders/files and access the internet.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Dim sFilename As String

        Try
            ' Randomize seeds Rnd so the test file name differs between runs.
            Randomize()
            ' Rnd() is below 1, so the number is formatted to five digits; for example 0.01234
            ' gives 1234, written "01234".
            sFilename = sgRSSDataFolder & "Delete test zasdfasdfa" & Format(100000 * Rnd(), "00000")
            ' The created file is closed at once so its handle is released and the file can be
            ' deleted after a pass.
            File.Create(sFilename).Close()
            Application.DoEvents()
        Catch ex As Exception
            MsgBox("Could not create a test file!" & vbCrLf & sFilename & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Please try the following:" & vbCrLf & "Move Mozdeh to a location on your computer where files can be created." & vbCrLf & "If you are on your own computer, run Mozdeh as 'administrator' (a right click menu option)." & vbCrLf & "If you are on a work/university computer, ask IT support to help you run Mozdeh with permissions to create folders/files and access the internet.", MsgBoxStyle.Critical)
            Exit Sub
        End Try

        'check internet connection
        Me.Cursor = Cursors.WaitCursor
        sText = Me.Text
        Me.Text = "Checking internet..."
        Application.DoEvents()
        ' The returned text is either the page or the failure text that is shown to the user.
        sTestResult = twitter.s_RunTestLikeTwitterQueryWithUserAccessToken("https://mozdeh.example/Mozdeh/tree/main")
        Me.Cursor = Cursors.Default
        Me.Text = sText
        Application.DoEvents()
        ' Success is judged only by whether the response contains the fixed marker substring; any
        ' other response is shown as a failure.
        If sTestResult.IndexOf("ozdeh") < 0 Then
            MsgBox("Startup check failed. Could not access the internet." & vbCrLf & sTestResult & vbCrLf & vbCrLf & "Please try the following:" & "If you are on your own computer, run Mozdeh as 'administrator' (a right click menu option)." & vbCrLf & "If you are on a work/university computer, ask IT support to help you run Mozdeh with permissions to create folders/files and access the internet.")
        Else
            MsgBox("Test passed! Mozdeh can create files and folders and can access the internet.")
            ' The test file is removed only after a pass, and any error while deleting it is
            ' ignored.
            Try
                File.Delete(sFilename)
                Application.DoEvents()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The chosen path is copied into the data folder box only when the dialog closes with OK;
    ''' cancel leaves the box as it was.
    ''' </summary>
    Private Sub cmdSuggestFolder_Click(sender As Object, e As EventArgs) Handles cmdSuggestFolder.Click
        fbdFolderBrowser.Description = "Select or create Moz_data folder to save the data created or imported by Mozdeh"
        If fbdFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtSaveDataFolder.Text = fbdFolderBrowser.SelectedPath
        End If
    End Sub
End Class
