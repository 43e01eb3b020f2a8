' Menu handlers on the main form that find duplicate tweets in a raw data file, preset
' pronoun-based search queries, and add YouTube video titles to the project's time series files.
' The title path runs from the menu handler, which asks for a tab-separated file and 1-based
' column numbers. It then goes through a reader that fills parallel ID, title and pointer arrays
' via i_GetTriePositionForString, and ends in a writer that rewrites each XML time series file in
' place. The four arrays travel together because every lookup needs all of them and titles are
' stored at the index the lookup returns.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports MozdehTwitterTimeSeriesAnalysis.frmSearch
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.Http
Imports System.Drawing.Drawing2D
Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the unique and the duplicate tweets to two new files. The text column is chosen
    ''' automatically when the fourth header contains "Title"; otherwise the user is asked for it.
    ''' Cancelling either save dialog abandons the whole operation.
    ''' </summary>
    Private Sub mnuCountDuplicateTweetsFromRawDataFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCountDuplicateTweetsFromRawDataFile.Click
        Dim sFirstLine As String
        Dim sListOfColumnHeaders() As String = Nothing
        Dim i_ColumnOfTexts As Integer
        Dim sListOfUniqueTexts As String
        Dim sListOfDuplicateTexts As String

        ofdOpenFile.Title = "Select raw data plain text file of tweets"
        ofdOpenFile.InitialDirectory = sgDataFolder
        If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Return

        sFirstLine = s_ListColumnHeaders(ofdOpenFile.FileName, sListOfColumnHeaders)

        ' Header index 3 is the fourth column, so the automatic choice is the 1-based column 4.
        ' For example, headers "ID, Date, Author, Title" give i_ColumnOfTexts = 4, which is passed
        ' on as 0-based 3.
        If (sListOfColumnHeaders IsNot Nothing) AndAlso (UBound(sListOfColumnHeaders) >= 3) AndAlso (sListOfColumnHeaders(3).IndexOf("Title") >= 0) Then
            i_ColumnOfTexts = 4
        Else
            ' Val of a cancelled or non-numeric answer is 0, which the next check treats as a
            ' cancel.
            i_ColumnOfTexts = Val(InputBox("Which column contains the TWEETS (select Title column)" + vbCrLf + sFirstLine, , "4"))
            If i_ColumnOfTexts < 1 Then Return
        End If

        ' Output names reuse the input path without its extension, so tweets.txt gives
        ' tweets_UniqueTweets.txt and tweets_duplicateTweets.txt, unless the user picks other
        ' names in the save dialog.
        sListOfUniqueTexts = s_ChopFileNameExtension(ofdOpenFile.FileName) & "_UniqueTweets.txt"

        sListOfDuplicateTexts = s_ChopFileNameExtension(ofdOpenFile.FileName) & "_duplicateTweets.txt"

        If b_SetFilenameAsDefaultAndRequestConfirmationIfExists(sListOfUniqueTexts, "file to save list of unique tweets", sfdSaveFile) Then
            sListOfUniqueTexts = sfdSaveFile.FileName
        Else
            Return
        End If

        If b_SetFilenameAsDefaultAndRequestConfirmationIfExists(sListOfDuplicateTexts, "file to save list of duplicate tweets", sfdSaveFile) Then
            sListOfDuplicateTexts = sfdSaveFile.FileName
        Else
            Return
        End If

        Call LookBusy("Working")
        With ofdOpenFile
            ' Converts the user's 1-based column number to a 0-based index.
            twitterMonitor.MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets(.FileName, i_ColumnOfTexts - 1, sListOfUniqueTexts, sListOfDuplicateTexts)
        End With
        LookReady("Finished! The table of duplicate tweets is here: " + sListOfDuplicateTexts)
    End Sub

    Private Sub mnuSetParasocialQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSetParasocialQuery.Click
        ' Fills the search box with second-person pronouns and informal terms of address. For
        ' YouTube data it also switches on searching by video.
        frmSearch.DefInstance.txtSearch.Text = "you your you're ur u yourself yours you've you'd you'll mate matey bro bruh    dude fella pal bud buddy"
        If sgDataSource = "YouTube" Then
            frmSearch.DefInstance.chkSearchByVideo.Checked = True
        End If
    End Sub

    Private Sub mnuSetIdentificationQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSetIdentificationQuery.Click
        ' Fills the search box with a first-person pronoun query, using the same YouTube
        ' video-search switch as the parasocial query.
        frmSearch.DefInstance.txtSearch.Text = "I I've I'd I'll me my myself mine"
        If sgDataSource = "YouTube" Then
            frmSearch.DefInstance.chkSearchByVideo.Checked = True
        End If
    End Sub

    Private Sub mnuYouTubeVideoTitlesAddFromSeparateFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuYouTubeVideoTitlesAddFromSeparateFile.Click
        Dim i_IDColumn As Integer
        Dim i_TitleColumn As Integer
        Dim sListColumnHeaders As String
        Dim sYouTubeInfoFile As String
        Dim iUpdated As Integer
        Dim iNotUpdated As Integer

        ' Starts the dialog in the project's "_Temp" folder when it exists, and in the project
        ' folder otherwise.
        sYouTubeInfoFile = sgRSSDataFolder + sgActiveProject + "_Temp"
        If Not Directory.Exists(sYouTubeInfoFile) Then
            sYouTubeInfoFile = sgRSSDataFolder + sgActiveProject
        End If

        ofdOpenFile.Title = "Select plain text file with YouTube IDs and titles (e.g., from Webometric Analyst YouTube tab)"
        ofdOpenFile.InitialDirectory = sYouTubeInfoFile
        If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Return

        sListColumnHeaders = s_ListColumnHeaders(ofdOpenFile.FileName)
        ' Columns are entered 1-based, with defaults 2 for the ID and 6 for the title as in the
        ' schema comment below, and converted to 0-based for the call. An answer of 0, from a
        ' cancel or bad input, stops the handler.
        i_IDColumn = Val(InputBox("Column of YouTube IDs? WARNING - BACKUP time series plain text FOLDER before doing this." _
                                  + vbCrLf + vbCrLf + sListColumnHeaders, , "2"))
        If i_IDColumn < 1 Then Return

        i_TitleColumn = Val(InputBox("Column of YouTube titles?" + vbCrLf + vbCrLf + sListColumnHeaders, , "6"))
        If i_TitleColumn < 1 Then Return
        Call LookBusy("Working")

        Call YouTubeVideoTitlesAddFromSeparateFile(ofdOpenFile.FileName, i_IDColumn - 1, i_TitleColumn - 1, iUpdated, iNotUpdated)

        ' This code does not touch the connection files named here; the message only tells the
        ' user to delete them.
        Call LookReady(iUpdated & " titleschanged and " & iNotUpdated & " not changed. Delete " & sgRSSDataFolder & sgActiveProject & "Comment-VideoConnections.txt_vids.txt and " & sgRSSDataFolder & sgActiveProject & "Comment-VideoConnections.txt and restart if using video queries.")
    End Sub

    Public Sub YouTubeVideoTitlesAddFromSeparateFile(ByRef sYouTubeVideoInfoFile As String, ByVal iIdCol As Integer, ByVal iTitleCol As Integer, ByRef iChanged As Integer, _
                                                     ByRef iNotChanged As Integer)
        Dim iVideoMax As Integer
        Dim sVideoID() As String
        Dim sVideoTitle() As String
        Dim iVideoIDLessPtr() As Integer
        Dim iVideoIDMorePtr() As Integer
        Dim iVideoCount As Integer

        ' The reader fills the arrays, and the updater then only looks IDs up in them.
        Call YouTubeVideoTitlesReadFromFile(sYouTubeVideoInfoFile, iIdCol, iTitleCol, sVideoID, sVideoTitle, iVideoIDLessPtr, iVideoIDMorePtr, iVideoCount, iVideoMax)
        Call UpdateTimeSeriesPlainTextFilesWithVideoTitles(sVideoID, sVideoTitle, iVideoIDLessPtr, iVideoIDMorePtr, iVideoCount, iChanged, iNotChanged)
    End Sub

    Public Sub YouTubeVideoTitlesReadFromFile(ByRef sYouTubeVideoInfoFile As String, ByVal iIdCol As Integer, ByVal iTitleCol As Integer, ByRef sVideoID() As String, ByRef sVideoTitle() As String, ByRef iVideoIDLessPtr() As Integer, ByRef iVideoIDMorePtr() As Integer, ByRef iVideoCount As Integer, ByRef iVideoMax As Integer)
        Dim oSR As StreamReader
        Dim arrLine() As String
        Dim sLine As String

        ' The array bound equals the line count, so each data row has a slot. Fewer than two lines
        ' means there are no data rows, and the routine returns before the arrays are allocated.
        iVideoMax = i_CountLinesInFile(sYouTubeVideoInfoFile, False)
        If iVideoMax < 2 Then Exit Sub
        ReDim sVideoID(iVideoMax)
        ReDim sVideoTitle(iVideoMax)
        ReDim iVideoIDLessPtr(iVideoMax)
        ReDim iVideoIDMorePtr(iVideoMax)

        oSR = New StreamReader(sYouTubeVideoInfoFile)

        ' schema: ID,	URL,	hh:mm:ss,	mean viewer %,	r1,	Title,	Channel,	date,	view count,	duration (s),	quartile 1 %,	median %,	quartile 3 %
        sLine = oSR.ReadLine
        If sLine IsNot Nothing Then
            sLine = oSR.ReadLine
        End If
        While Not sLine Is Nothing
            arrLine = sLine.Split(vbTab)
            ' Rows too short to reach the title or ID column are ignored.
            If UBound(arrLine) >= Math.Max(iIdCol, iTitleCol) Then

                If arrLine(iIdCol).IndexOf("https://www.youtube.com/watch?v=") >= 0 Then
                    arrLine(iIdCol) = arrLine(iIdCol).Replace("https://www.youtube.com/watch?v=", "")
                End If

                ' Stores the title at the index that i_GetTriePositionForString returns for the
                ' ID, which keeps sVideoTitle parallel to sVideoID.
                sVideoTitle(i_GetTriePositionForString(arrLine(iIdCol), sVideoID, iVideoIDLessPtr, iVideoIDMorePtr, iVideoCount, False)) = arrLine(iTitleCol)
            End If
            sLine = oSR.ReadLine
        End While
        oSR.Close()
    End Sub

    Public Sub UpdateTimeSeriesPlainTextFilesWithVideoTitles(ByRef sVideoID() As String, ByRef sVideoTitle() As String, _
                                                             ByRef iVideoIDLessPtr() As Integer, ByRef iVideoIDMorePtr() As Integer, _
                                                             ByVal iVideoCount As Integer, ByRef iChanged As Integer, _
                                                             ByRef iNotChanged As Integer)
        Dim sTimeSeriesFiles() As String
        Dim iTimeSeriesFiles As Integer

        ' Processes only .xml files in the project's "time series plain text" folder. The counters
        ' accumulate across files and are not reset here.
        sTimeSeriesFiles = System.IO.Directory.GetFiles(sgRSSDataFolder + sgActiveProject + "time series plain text", "*.xml")

        For iTimeSeriesFiles = 0 To UBound(sTimeSeriesFiles)
            Call UpdateTimeSeriesPlainTextFileWithVideoTitles(sVideoID, sVideoTitle, iVideoIDLessPtr, iVideoIDMorePtr, iVideoCount, sTimeSeriesFiles(iTimeSeriesFiles), iChanged, iNotChanged)
        Next iTimeSeriesFiles
    End Sub

    Public Sub UpdateTimeSeriesPlainTextFileWithVideoTitles(ByRef sVideoID() As String, ByRef sVideoTitle() As String, ByRef iVideoIDLessPtr() As Integer, _
                                                            ByRef iVideoIDMorePtr() As Integer, ByVal iVideoCount As Integer, ByRef sTimeSeriesFile As String, _
                                                            ByRef iChanged As Integer, ByRef iNotChanged As Integer)
        Dim sTimeSeriesTempFile As String
        Dim oSR As StreamReader
        Dim osW As StreamWriter
        Dim sLine As String
        Dim sID As String
        Dim iStart As Integer
        Dim iFinish As Integer
        Dim iPosn As Integer
        Dim bChanged As Boolean = False

        sTimeSeriesTempFile = sTimeSeriesFile + "_temp"
        ' Renames the original to "_temp" so that a fresh file can be written under the original
        ' name while the old content is read line by line.
        File.Move(sTimeSeriesFile, sTimeSeriesTempFile)
        Application.DoEvents()

        oSR = New StreamReader(sTimeSeriesTempFile)
        osW = New StreamWriter(sTimeSeriesFile)

        sLine = oSR.ReadLine
        While Not sLine Is Nothing
            If sLine.Length > 60 Then ' only bother if possibility video information might be in here. 60 is arbitrary. 77 minimum
                ' Only item-start lines that also contain the "|-->" terminator are candidates.
                If sLine.IndexOf("<!--itemstart ") = 0 Then
                    If sLine.IndexOf("|-->") > 0 Then
                        iStart = sLine.IndexOf("<!--Info ")
                        If iStart > 0 Then
                            ' 9 is the length of "<!--Info ", so iStart moves to the first
                            ' character of the ID. In "...<!--Info abc123|x|-->" the ID runs up to
                            ' the next "|", giving sID = "abc123".
                            iStart += 9
                            iFinish = sLine.IndexOf("|", iStart)
                            If iFinish > 0 Then
                                sID = sLine.Substring(iStart, iFinish - iStart)
                                iPosn = i_GetTriePositionForString(sID, sVideoID, iVideoIDLessPtr, iVideoIDMorePtr, iVideoCount, True)
                                ' A position of 0 or an empty title counts as not changed. Lines
                                ' without the Info marker are counted neither way.
                                If (iPosn > 0) AndAlso (sVideoTitle(iPosn) <> "") Then
                                    ' Replace changes every "|-->" on the line, inserting the
                                    ' title before the terminator, and turns "&amp;" in titles
                                    ' back into "&".
                                    osW.WriteLine(sLine.Replace("|-->", "|" & sVideoTitle(iPosn).Replace("&amp;", "&") & "-->"))
                                    bChanged = True
                                    iChanged += 1
                                Else
                                    iNotChanged += 1
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The flag makes sure each input line is written once, either modified or unchanged,
            ' and it is reset before the next line.
            If Not bChanged Then
                osW.WriteLine(sLine)
            Else
                bChanged = False
            End If
            sLine = oSR.ReadLine
        End While
        oSR.Close()
        osW.Close()
        Application.DoEvents()
        ' The temporary copy is deleted only after both streams are closed.
        File.Delete(sTimeSeriesTempFile)
    End Sub


    Private Sub mnuMineAssociationsSeparatelyByLabel_Click(sender As Object, e As EventArgs) Handles mnuMineAssociationsSeparatelyByLabel.Click

        ' Delegates to the search form's per-label word frequency routine.
        Call frmSearch.DefInstance.WordFrequenciesForLabelMatches()
    End Sub


End Class
