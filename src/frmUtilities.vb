' Offers menu-driven utilities over text files. One command reads lines carrying "<!--itemstart "
' markers, writes each marker's inner text to an .iteminfo.txt file, and writes a per-feed item
' count with a start date to a .feedinfo.txt file beside it. The other reads one URL per line and
' shows a message for each line that cannot be turned into an HttpWebRequest, then shows
' "Finished". Each command picks its input file through the shared ofdOpenFile dialog before
' calling its worker method.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO
Imports System.Net

Public Class frmUtilities
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------

#Region "Utilities"

    ''' <summary>
    ''' End stops the whole process at once and skips the normal form closing events.
    ''' </summary>
    Private Sub mnuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnd.Click
        End
    End Sub

    Private Sub mnuListAllItemsInFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuListAllItemsInFile.Click
        Dim sInputRSSItemList As String
        Dim sOutputRSSItemInfoList As String
        Dim sOutputFeedItemInfoList As String

        ofdOpenFile.Title = "Choose a text file containing the list of feed URLs"
        If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK OrElse ofdOpenFile.FileName = "" Then Return

        sInputRSSItemList = ofdOpenFile.FileName
        ' The output names reuse the input path without its extension, so list.txt yields
        ' list.iteminfo.txt and list.feedinfo.txt in the same folder.
        sOutputRSSItemInfoList = s_ChopFileNameExtension(ofdOpenFile.FileName) & ".iteminfo.txt"
        sOutputFeedItemInfoList = s_ChopFileNameExtension(ofdOpenFile.FileName) & ".feedinfo.txt"
        ListAllItemsInFile(sInputRSSItemList, sOutputRSSItemInfoList, sOutputFeedItemInfoList)
        ofdOpenFile.FileName = sInputRSSItemList
    End Sub

    Private Sub ListAllItemsInFile(ByRef sInputRSSItemList As String, ByRef sOutputRSSItemInfoList As String, ByRef sOutputFeedItemInfoList As String)
        Dim srItemList As StreamReader
        Dim swItemInfo As StreamWriter
        Dim swFeedInfo As StreamWriter
        Dim sInputLine As String
        Dim iItemStartPos As Integer
        Dim iItemHitCounter As Integer
        Dim sInputLineParts() As String
        Dim sFeedURL As String
        Dim sFeedStartDate As String

        srItemList = New StreamReader(sInputRSSItemList)
        swItemInfo = New StreamWriter(sOutputRSSItemInfoList)
        swFeedInfo = New StreamWriter(sOutputFeedItemInfoList)

        ' The Finally block closes all three streams even if a line is too short for Substring or
        ' has fewer than four space-separated parts.
        Try
            sInputLine = srItemList.ReadLine
            While sInputLine IsNot Nothing
                iItemStartPos = sInputLine.IndexOf("<!--itemstart ")
                If iItemStartPos >= 0 Then
                    ' Drops the 14-character "<!--itemstart " prefix and the last 3 characters,
                    ' counting from the start of the line rather than from iItemStartPos.
                    sInputLine = sInputLine.Substring(14, sInputLine.Length - 17)
                    swItemInfo.WriteLine(sInputLine)
                    sInputLineParts = sInputLine.Split(New Char() {" "c})
                    ' Counts runs of consecutive items that share the feed URL in field 1. For
                    ' items A, A, B the feed file gets "A 2 …" and then "B 1 …", each followed by
                    ' fields 2 and 3 of the first item in that run.
                    If sInputLineParts(1) = sFeedURL Then
                        iItemHitCounter += 1
                    Else
                        ' The count is zero only before the first item is seen, so no line is
                        ' written for the initial empty feed.
                        If iItemHitCounter > 0 Then swFeedInfo.WriteLine(sFeedURL & " " & iItemHitCounter.ToString & " " & sFeedStartDate)
                        iItemHitCounter = 1
                        sFeedStartDate = sInputLineParts(2) & " " & sInputLineParts(3)
                        sFeedURL = sInputLineParts(1)
                    End If
                End If
                sInputLine = srItemList.ReadLine
            End While
            ' Writes the last run, because the loop only writes a run when the next feed URL
            ' starts.
            swFeedInfo.WriteLine(sFeedURL & " " & iItemHitCounter.ToString & " " & sFeedStartDate)
        Finally
            srItemList.Close()
            swItemInfo.Close()
            swFeedInfo.Close()
        End Try
    End Sub



    '------------------------------------------------------------------------------------------------------------

#End Region

    '------------------------------------------------------------------------------------------------------------

#Region "Check all URIs in a file"

    Private Sub mnuTestURLsForValidURI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTestURLsForValidURI.Click
        Dim sInputFileOfURLs As String

        ofdOpenFile.Title = "Choose a text file containing the list of URLs (nothing else)"
        If ofdOpenFile.ShowDialog <> Windows.Forms.DialogResult.OK OrElse ofdOpenFile.FileName = "" Then Return

        sInputFileOfURLs = ofdOpenFile.FileName
        CheckAllURLsInFile(sInputFileOfURLs)
        ofdOpenFile.FileName = sInputFileOfURLs
    End Sub

    ''' <summary>
    ''' Reads lines in file order, and blank lines are passed to CheckURI like any other line.
    ''' </summary>
    Sub CheckAllURLsInFile(ByRef sFileName As String)

        Dim srURLs As StreamReader
        Dim sLine As String

        srURLs = New StreamReader(sFileName)
        sLine = srURLs.ReadLine
        While Not (sLine Is Nothing)
            CheckURI(sLine)
            sLine = srURLs.ReadLine
        End While
        srURLs.Close()

        MsgBox("Finished")
    End Sub

    Private Sub CheckURI(ByRef sURL As String)

        Dim HttpWReq As HttpWebRequest

        Try
            ' Create throws for malformed text or an unsupported scheme, and CType throws when the
            ' request is not an HTTP one, such as ftp. The request is only built here and is never
            ' sent.
            HttpWReq = CType(WebRequest.Create(sURL), HttpWebRequest)
        Catch ex As Exception
            MsgBox("Error at url:" & sURL)
        End Try

        HttpWReq = Nothing
    End Sub


#End Region

End Class
