' Collects TikTok data for the active project and converts it for analysis. The queries are first
' written to a text file in the project folder, either copied from a chosen file or taken from the
' text box. An access token is then set, and comments are fetched in one of three ways: directly
' for the listed videos, or for videos found by creator queries or by keyword queries. The creator
' and keyword fetches hand back the path of their video list through a ByRef argument, which then
' feeds the comment fetch. Finally the comment files are converted, an about file records the
' queries and start time, and the form closes.
#Region "Imports"
Imports System.ComponentModel
Imports System.IO
#End Region

Partial Public Class frmDataCollection
    Inherits System.Windows.Forms.Form

    Private Sub cmdStartTikTok_Click(sender As Object, e As EventArgs) Handles cmdStartTikTok.Click
        Dim sOutputFile As String
        Dim iCodeForWho, iCodeForComments, iCodeForGlobalFormat, iCodeForVideos, iCodeForVideoInfo, iCodeForPageDetails, iCodeForNewSubtitles As Integer
        Dim sInputFile As String
        Dim dDateAndTimeNow As Date

        ' The start time is kept on the TikTok module, so it is shared with the fetch routines
        ' rather than held by this form.
        TikTok.dgTikTokApiStartDate = Now

        sOutputFile = sgRSSDataFolder & sgActiveProject & "\" & "TikTok queries.text"

        ' Typing "file" (any case, spaces trimmed) switches to reading queries from a chosen file,
        ' which overwrites any earlier query file.
        If txtTikTokQueries.Text.ToLower.Trim = "file" Then
            ofdOpenFileDialog.Title = "Select file of IDs or queries (no header line), no @ in usernames"
            If ofdOpenFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            File.Copy(ofdOpenFileDialog.FileName, sOutputFile, True)
        Else
            sInputFile = txtTikTokQueries.Text.Replace("@", "").Replace("https://www.tiktok.com/", "")
            SaveTextToFile(sInputFile, sOutputFile, False)
        End If

        TikTok.sgTikTokClientKey = txtTikTokClientKey.Text
        TikTok.sgTikTokClientSecret = txtTikTokClientSecretKey.Text
        ' The key and secret must be assigned before the token is requested, and every fetch below
        ' needs that token.
        TikTok.TikTokSetAccessToken()

        dDateAndTimeNow = Now

        ' These fixed codes are passed unchanged to the conversion call after the fetch.
        iCodeForWho = 0
        iCodeForComments = 1
        iCodeForGlobalFormat = 2
        iCodeForVideos = 3
        iCodeForVideoInfo = 4
        iCodeForPageDetails = 6
        iCodeForNewSubtitles = 7

        LookBusy("Working")

        If optTikTokGetVideoComments.Checked Then
            TikTok.TikTokGetCommentsForVideos(sOutputFile, Me)
        ElseIf optQueriesAreTikTokUsers.Checked Then
            Dim bFirst As Boolean
            Dim iMaxNumber As Integer
            Dim sFullFilePath As String

            bFirst = True
            iMaxNumber = 10

            TikTok.TikTokGetCreatorVideosInBatchQueries(sOutputFile, txtTikTokFromDate.Text, txtTikTokToDate.Text, bFirst, iMaxNumber, sFullFilePath, Me)

            ' With the just-video-list option, the list's folder is opened in Explorer and the
            ' program ends, skipping the comment fetch and conversion; any Shell failure is
            ' ignored.
            If chkTikTokJustVideoList.Checked Then
                Try
                    Call Shell("explorer.exe " & s_FolderOfFile(sFullFilePath), vbNormalFocus) 'Hopefully shell in the User's directory
                Catch ex As Exception
                End Try
                End
            Else
                TikTok.TikTokGetCommentsForVideos(sFullFilePath, Me)
            End If

        ElseIf optTikTokGetQueryResultVideos.Checked Then
            Dim sBasicOutputFile As String

            TikTok.TikTokGetVideosMatchingQueries(sOutputFile, txtTikTokFromDate.Text, txtTikTokToDate.Text, sBasicOutputFile, Me)

            If chkTikTokJustVideoList.Checked Then
                Try
                    Call Shell("explorer.exe " & s_FolderOfFile(sBasicOutputFile), vbNormalFocus) 'Hopefully shell in the User's directory
                Catch ex As Exception
                End Try
                End
            Else
                TikTok.TikTokGetCommentsForVideos(sBasicOutputFile, Me)
            End If

        End If


        ' The wildcard picks out every comment file in the data folder for conversion.
        Dim sSubStringOfInputFolder = "*comments.txt"
        TikTok.ConvertTikTokToMozdehFormatUTF8(sgDataFolder, sSubStringOfInputFolder, 0, iCodeForWho, iCodeForVideos, iCodeForGlobalFormat, iCodeForVideoInfo, iCodeForComments, iCodeForPageDetails, iCodeForNewSubtitles, sgRSSDataFolder & sgActiveProject, Me)

        SaveTiktokAboutFile(txtTikTokQueries.Text, dDateAndTimeNow, sgRSSDataFolder & sgActiveProject & "about.txt")

        LookReady(Me, "", Application.ProductName & s_CurrentProjectAndSubproject())

        cmdMonitorTwitter.Text = "Stopped"
        Me.Close()

    End Sub

    Private Sub txtSubreddits_Validating(sender As Object, e As CancelEventArgs) Handles txtSubreddits.Validating
        ' Cancelling the Validating event keeps focus in the box until the slash is removed.
        If txtSubreddits.Text.IndexOf("/") >= 0 Then
            MsgBox("Just enter subreddit name(s), not URL(s).")
            e.Cancel = True
        End If
    End Sub
End Class
