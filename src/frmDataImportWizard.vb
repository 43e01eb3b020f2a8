' Imports local files into the active project in three ways, each building a tab-delimited
' intermediate file that twitterMonitor's converter then loads. The web page path walks a folder
' tree of .html or .htm files and writes one row per page with URL, time, title and tag-stripped
' body text. The plain-text review path reads each .txt file line by line through a small state
' machine and writes one row per review. The crawl path cuts each saved .htm page into reviewer
' blocks and writes one row per block, while igFoldersDone drives the progress bar and title. Each
' click handler hides the other buttons, writes its file, converts it, appends a source line to
' the project's about.txt and closes the form.
Option Explicit On

Imports System.IO

Public Class frmDataImportWizard

#Region "Fields"

    ''' <summary>
    ''' Kept at form level so every level of the recursive crawl walk adds to one running count,
    ''' which feeds the percentage, the remaining-time estimate and the progress bar.
    ''' </summary>
    Dim igFoldersDone As Integer 'ProgBar

#End Region

#Region "Functions"

    Private Sub cmdConvertWebPagesToMozdeh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvertWebPagesToMozdeh.Click
        ConvertWebPagesToMozdeh()
    End Sub

    ''' <summary>
    ''' The file pattern is fixed here from the root folder alone: "*.html" if the root has any,
    ''' else "*.htm". That same pattern is then used for every subfolder. If the root has neither,
    ''' the user may still go on, since subfolders can hold pages.
    ''' </summary>
    Private Sub ConvertWebPagesToMozdeh()
        fbdFolderBrowser.SelectedPath = "E:\data\Avery\Pokemon go Archive"
        Dim sHTMLFilePattern As String = "*.html"

        fbdFolderBrowser.Description = "Select folder containing html files to be processed. Subfolders ALSO processed"
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' An empty result array has UBound -1, which is what the "< 0" tests detect.
        Dim sFiles() As String = Directory.GetFiles(fbdFolderBrowser.SelectedPath, sHTMLFilePattern)
        If UBound(sFiles) < 0 Then
            sHTMLFilePattern = "*.htm"
            sFiles = Directory.GetFiles(fbdFolderBrowser.SelectedPath, sHTMLFilePattern)
            If UBound(sFiles) < 0 Then
                If MsgBox("Can't find any files in the root directory! Continue anyway?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
            End If
        End If

        ' The default output sits in the chosen folder. Only when that file already exists does
        ' the save dialog let the user pick another name or confirm overwriting.
        Dim sSaveFile As String = fbdFolderBrowser.SelectedPath & "\Web2Mozdeh.txt"
        If IO.File.Exists(sSaveFile) Then
            sfdSaveFileDialog.FileName = sSaveFile
            sfdSaveFileDialog.Title = "Enter a name for the saved file"
            If sfdSaveFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            sSaveFile = sfdSaveFileDialog.FileName
        End If

        Me.Text = "Converting HTML files..."
        HideButtons(cmdConvertWebPagesToMozdeh)
        Me.Cursor = Cursors.WaitCursor
        ' The intermediate file is written and closed before the converter below runs, because the
        ' converter reads from disk.
        WebConvertToMozdeh(fbdFolderBrowser.SelectedPath, sHTMLFilePattern, sSaveFile)
        Me.Text = System.Windows.Forms.Application.ProductName
        Me.Cursor = Cursors.Default

        ' The converter is given the folder that holds the output file plus a "*.txt" pattern, not
        ' the file name itself.
        Dim sSaveFilePath As String = s_GetPathOfFile(sSaveFile)
        Dim bBackwards As Boolean = False
        ' Both flags keep their default False and only feed i_TextSegmentationValue below.
        Dim bSentences, bHTML As Boolean
        Me.Text = "Exporting to Mozdeh..."
        lblWorking.Visible = True
        Me.Cursor = Cursors.WaitCursor
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sSaveFilePath, "*.txt", "", "", "", 0, 1, 1, 4, 2, -1, -1, -1, -1, sgRSSDataFolder & sgActiveProject, False, False, bBackwards, False, 0, False, False, False, False, False, -1, -1, Nothing, Nothing, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(bSentences, bHTML), -1, -1, Me)
        Me.Text = System.Windows.Forms.Application.ProductName
        lblWorking.Visible = False
        Me.Cursor = Cursors.Default

        ' The True argument opens about.txt for appending, so each import adds a source line to
        ' the project's notes rather than replacing them.
        Dim sw As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        sw.WriteLine("Data from the Web")
        sw.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' A new StreamWriter without the append flag replaces any existing file. A five-column header
    ''' is written, then the recursive overload fills the rows through the same writer.
    ''' </summary>
    Sub WebConvertToMozdeh(ByRef sFolder As String, ByRef sHTMLFilePattern As String, ByRef sSaveFile As String)
        Dim sw As New StreamWriter(sSaveFile)
        sw.WriteLine("Url" & vbTab & "Owner" & vbTab & "PublicationDate" & vbTab & "Title" & vbTab & "PageText")
        WebConvertToMozdeh(sFolder, sHTMLFilePattern, sw)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Depth first: this folder's files are written before any subfolder is entered, and all levels
    ''' share one writer, so rows follow directory listing order.
    ''' </summary>
    Private Sub WebConvertToMozdeh(ByRef sFolder As String, ByRef sHTMLFilePattern As String, ByRef swOut As StreamWriter)
        Dim sFile As String
        For Each sFile In Directory.GetFiles(sFolder, sHTMLFilePattern)
            WebConvertToMozdehOnePage(sFile, swOut)
        Next

        Dim sDir As String
        For Each sDir In Directory.GetDirectories(sFolder)
            WebConvertToMozdeh(sDir, sHTMLFilePattern, swOut)
        Next
    End Sub

    ''' <summary>
    ''' Each page gives at most one row. Date, title and URL are read from the whole file before it
    ''' is cut down, because the title and header block come before the body.
    ''' </summary>
    Private Sub WebConvertToMozdehOnePage(ByRef sHTMLFilename As String, ByRef swOut As StreamWriter)
        Dim sr As New StreamReader(sHTMLFilename)
        Dim sHTML As String = sr.ReadToEnd
        sr.Close()
        Dim sUrl As String, sOwner As String
        Dim sDate As String = s_GetDateOfWebPage(sHTML)
        Dim sTitle As String = s_GetTitleOfWebPage(sHTML)
        sUrl = s_GetUrlOfWebPage(sHTML)

        Dim iBody As Integer
        ' Only the exact spellings "<body" and "<BODY" are tried, and only a match after position
        ' 0 trims the text. Otherwise the whole file, head included, goes to text extraction.
        iBody = sHTML.IndexOf("<body")
        If iBody > 0 Then
            sHTML = sHTML.Substring(iBody)
        Else
            iBody = sHTML.IndexOf("<BODY")
            If iBody > 0 Then sHTML = sHTML.Substring(iBody)
        End If

        Dim sText As String = s_GetTextOfWebPage(sHTML)

        ' This fixed boilerplate sentence is removed wherever it appears, so it never reaches the
        ' PageText column.
        Dim sSearchText As String = "Your Word Cleaner trial has expired, it will only convert max 500 chars of a document. To remove this message click here to buy the full version of Word Cleaner now."
        If sText.IndexOf(sSearchText) >= 0 Then sText = sText.Replace(sSearchText, "")

        ' Pages whose extracted text is empty are skipped, so the header can be followed by fewer
        ' rows than there are files.
        If sText <> "" Then swOut.WriteLine(sUrl & vbTab & sOwner & vbTab & sDate & vbTab & sTitle & vbTab & sText)
    End Sub

    ''' <summary>
    ''' The lowercase tag pair is tried first. If that finds nothing, the uppercase pair is tried
    ''' with the same entity replacements, and if that also finds nothing the title is an empty
    ''' string.
    ''' </summary>
    Function s_GetTitleOfWebPage(ByRef sHTML As String) As String
        Dim sTitle As String = s_GetTextInMiddle(sHTML, "<title>", "</title>")
        If sTitle <> "" Then
            ' "&amp;quot;" is replaced before "&amp;", or it would first become "&quot;" and no
            ' longer match; it ends as two apostrophes.
            Return s_StripLfCrTab(sTitle.Trim.Replace("&amp;quot;", "''").Replace("&amp;", "&").Replace("&#x27;", "'").Replace("&#039;", "'").Replace("&#34;", "'"))
        Else
            sTitle = s_GetTextInMiddle(sHTML, "<TITLE>", "</TITLE>")
            If sTitle <> "" Then
                Return s_StripLfCrTab(sTitle.Trim.Replace("&amp;quot;", "''").Replace("&amp;", "&").Replace("&#x27;", "'").Replace("&#039;", "'").Replace("&#34;", "'"))
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' The URL is the first line after a "&lt;DOCHDR&gt;" marker and its CRLF. Example:
    ''' "...&lt;DOCHDR&gt;" CRLF "abc " CRLF gives "abc". The marker test uses "&gt; 0", so a marker
    ''' at the very start of the file is not looked at.
    ''' </summary>
    Function s_GetUrlOfWebPage(ByRef sHTML As String) As String
        If sHTML.IndexOf("<DOCHDR>") > 0 Then
            Dim sUrl As String = s_GetTextInMiddle(sHTML, "<DOCHDR>" & vbCrLf, vbCrLf).Trim
            If sUrl <> "" Then Return sUrl
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The page is not read. The value is the current local time in the "General Date" format, so
    ''' every page in one run gets the time at which it was processed.
    ''' </summary>
    Function s_GetDateOfWebPage(ByRef sHTML As String) As String
        Dim dWebpage As DateTime = Now()
        Return Format(dWebpage, "General Date")
    End Function

    ''' <summary>
    ''' Tag stripping is done by WebDownload.s_HTMLWithoutTags. The result then gets the same entity
    ''' replacements as the title and passes through s_StripLfCrTab before it is written into a
    ''' single tab-delimited line.
    ''' </summary>
    Function s_GetTextOfWebPage(ByRef sHTML As String) As String
        Dim sText As String = WebDownload.s_HTMLWithoutTags(sHTML)
        If sText <> "" Then
            Return s_StripLfCrTab(sText.Trim.Replace("&amp;quot;", "''").Replace("&amp;", "&").Replace("&#x27;", "'").Replace("&#039;", "'").Replace("&#34;", "'"))
        Else
            Return ""
        End If
    End Function


    Private Sub cmdConvertTripAdvisorReviewsToMozdeh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvertTripAdvisorReviewsToMozdeh.Click
        fbdFolderBrowser.SelectedPath = "E:\data\Avery"
        fbdFolderBrowser.Description = "Select folder containing ONLY Tripadvisor plain text files. Filenames used as labels"
        ' Cancel returns to the form; the End below stops the whole application, not just this form.
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' Only the chosen folder is read, not its subfolders. Each file's name without its
        ' extension becomes the Label column of its reviews.
        Dim sTextFiles() As String = Directory.GetFiles(fbdFolderBrowser.SelectedPath, "*.txt")
        If UBound(sTextFiles) < 0 Then
            MsgBox("Error! No text files (*.txt) found in folder " & fbdFolderBrowser.SelectedPath)
            End
        End If

        ' The output goes into a "trip" subfolder, created when missing. As a result, the folder
        ' handed to the converter below is not the folder holding the source .txt files.
        If Not Directory.Exists(fbdFolderBrowser.SelectedPath & "\trip") Then Directory.CreateDirectory(fbdFolderBrowser.SelectedPath & "\trip")
        Dim sSaveFile As String = fbdFolderBrowser.SelectedPath & "\trip\TripAdvisor2Mozdeh.txt"
        If IO.File.Exists(sSaveFile) Then
            sfdSaveFileDialog.FileName = sSaveFile
            sfdSaveFileDialog.Title = "Enter a name for the saved file"
            If sfdSaveFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            sSaveFile = sfdSaveFileDialog.FileName
        End If
        Dim sSaveFilePath As String = s_GetPathOfFile(sSaveFile)
        Dim bBackwards As Boolean = False

        Me.Text = "Working..."
        lblWorking.Visible = True
        HideButtons(cmdConvertTripAdvisorReviewsToMozdeh)
        Me.Cursor = Cursors.WaitCursor
        ' The intermediate file is closed, in ConvertTripAdvisorReviewsToTabDelimited's Finally
        ' block, before the converter reads its folder.
        ConvertTripAdvisorReviewsToTabDelimited(sTextFiles, sSaveFile)
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sSaveFilePath, "*.txt", "", "", "", 1, 0, 1, 5, 3, 2, 4, -1, -1, sgRSSDataFolder & sgActiveProject, True, True, bBackwards, False, 0, False, False, False, False, False, -1, -1, Nothing, Nothing, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(False, False), -1, -1, Me)
        Me.Text = System.Windows.Forms.Application.ProductName
        lblWorking.Visible = False
        Me.Cursor = Cursors.Default

        Dim sw As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        sw.WriteLine("Data from TripAdvisor")
        sw.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Finally block closes the output writer even when a source file throws partway through,
    ''' for example on a date that cannot be parsed. The rows written before the failure stay in the
    ''' file.
    ''' </summary>
    Public Sub ConvertTripAdvisorReviewsToTabDelimited(ByRef sFileNames() As String, ByRef sSaveFile As String)
        Dim sw As New StreamWriter(sSaveFile)
        Try
            WriteReviewHeaderLine(sw)
            TripAdvisorReviewsConvertToTabDelimited(sFileNames, sw)
        Finally
            sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Files are handled in array order, and all of them append to the same writer after the single
    ''' header.
    ''' </summary>
    Private Sub TripAdvisorReviewsConvertToTabDelimited(ByRef sFileNames() As String, ByRef swOut As StreamWriter)
        Dim i As Integer
        For i = 0 To UBound(sFileNames)
            TripAdvisorReviewsConvertToTabDelimitedOneFile(sFileNames(i), swOut)
        Next
    End Sub

    ''' <summary>
    ''' Four states drive the parse. With no flag set, a nonblank line is taken as the author.
    ''' bFoundPublicationDate then looks for the date, vote and quoted-title lines. bReadingTitle
    ''' gathers the review body until a terminator line writes the row. bReadingReviewText watches
    ''' trailing lines for the next author. Blank lines are skipped in every state.
    ''' </summary>
    Private Sub TripAdvisorReviewsConvertToTabDelimitedOneFile(ByRef sTextFilename As String, ByRef swOut As StreamWriter)
        Dim sIn As String, sReportedAuthor As String
        Dim sr As New StreamReader(sTextFilename)
        Try
            Dim sLeftCurlyQuote As String = ChrW(8220)
            Dim sTitle As String, sDate As String
            Dim sAuthor As String, sReviewText As String
            Dim sLabel As String = s_GetFileNameOfFileWithoutExtension(sTextFilename)
            Dim bFoundPublicationDate As Boolean = False
            Dim bReadingTitle As Boolean = False
            Dim bReadingReviewText As Boolean = False
            Dim iHelpfulVotes As Integer
            Dim iPos As Integer
            sIn = sr.ReadLine
            Do Until sIn Is Nothing
                If sIn <> "" Then
                    If bFoundPublicationDate Then

                        ' "Reviewed " is 9 characters, hence Substring(9). Any " via ..." suffix
                        ' is cut, the rest is parsed with the current culture and stored as
                        ' year-month-day, with month and day padded to two digits, so month 3 and
                        ' day 5 give "-03-05". Date.Parse throws on text it cannot read.
                        If sIn.IndexOf("Reviewed ") = 0 Then
                            sIn = sIn.Substring(9)
                            bFoundPublicationDate = False
                            bReadingTitle = True
                            bReadingReviewText = False
                            iPos = sIn.IndexOf(" via ")
                            If iPos > 0 Then sIn = sIn.Substring(0, iPos)
                            Dim d As Date = Date.Parse(sIn)
                            sDate = d.Year & "-" & Format(d.Month, "00") & "-" & Format(d.Day, "00")

                        ElseIf sIn.IndexOf(" helpful vote") >= 0 Then
                            ' The count is the text before the first space. Example: "12 helpful
                            ' votes" gives "12", and Val turns it into 12. Non-numeric text gives
                            ' 0.
                            iPos = sIn.IndexOf(" ")
                            sIn = sIn.Substring(0, iPos)
                            iHelpfulVotes = Val(sIn)

                        ElseIf sIn.IndexOf("""") = 0 Then
                            ' The first and last characters are dropped. Example: "Great stay"
                            ' wrapped in quote marks becomes Great stay without the quotes. This
                            ' applies to both straight and curly opening quotes.
                            sTitle = sIn.Substring(1, sIn.Length - 2)

                        ElseIf sIn.IndexOf(sLeftCurlyQuote) = 0 Then
                            sTitle = sIn.Substring(1, sIn.Length - 2)

                        End If

                    ElseIf bReadingTitle Then
                        ' Any of these lines ends the body being gathered. The row is written, the
                        ' fields are cleared, and the parser moves on to scanning for the next
                        ' author.
                        If sIn.IndexOf("Room Tip: ") = 0 OrElse _
                        sIn.IndexOf("* Stayed ") = 0 OrElse _
                        sIn.IndexOf("Stayed ") = 0 OrElse sIn.IndexOf("Report") = 1 OrElse sIn.IndexOf("Helpful?") = 0 Then
                            WriteReviewLineAndClearVariables(sLabel, sAuthor, iHelpfulVotes, sDate, sTitle, sReviewText, swOut)
                            bFoundPublicationDate = False
                            bReadingTitle = False
                            bReadingReviewText = True

                        ElseIf sIn.IndexOf("Room Tip: ") = 0 Then
                            WriteReviewLineAndClearVariables(sLabel, sAuthor, iHelpfulVotes, sDate, sTitle, sReviewText, swOut)
                            bFoundPublicationDate = False
                            bReadingTitle = False
                            bReadingReviewText = True
                        Else
                            ' Body lines are joined with single spaces, so a review wrapped over
                            ' several lines becomes one field.
                            If sReviewText = "" Then
                                sReviewText = sIn
                            Else
                                sReviewText = sReviewText & " " & sIn
                            End If
                        End If

                    ElseIf bReadingReviewText Then
                        ' After the management-response notice every flag is False. The next
                        ' nonblank line is then taken as an author by the final Else branch.
                        If sIn.IndexOf("This response is the subjective opinion of the management representative and not of TripAdvisor LLC") = 0 Then
                            bReadingReviewText = False
                            sReportedAuthor = ""
                        ElseIf sIn.IndexOf("Level Contributor") = 0 Then
                            bReadingReviewText = False
                            bFoundPublicationDate = True
                            sAuthor = sReportedAuthor
                            sReportedAuthor = ""

                        ElseIf sIn.IndexOf(", Ireland") >= 0 OrElse sIn.IndexOf(", United Kingdom") >= 0 Then

                        Else
                            ' Each other line replaces the remembered candidate, so only the line
                            ' nearest the "Level Contributor" marker survives.
                            sReportedAuthor = sIn

                        End If
                    Else
                        sAuthor = sIn
                        bFoundPublicationDate = True
                        bReadingTitle = False
                        bReadingReviewText = False
                    End If
                End If
                sIn = sr.ReadLine
            Loop

            ' Final write
            WriteReviewLineAndClearVariables(sLabel, sAuthor, iHelpfulVotes, sDate, sTitle, sReviewText, swOut)
        Finally
            ' The reader is closed even when parsing throws. The final write just above only
            ' happens when the loop completes.
            sr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Six columns, in the same order that WriteReviewLineAndClearVariables writes its fields.
    ''' </summary>
    Private Sub WriteReviewHeaderLine(ByRef swOut As StreamWriter)
        swOut.WriteLine("Label" & vbTab & "Author" & vbTab & "HelpfulVotes" & vbTab & "PublicationDate" & vbTab & "ReviewSummary" & vbTab & "ReviewText")
    End Sub
    ''' <summary>
    ''' A row is written only when review text is present. The fields are then reset through ByRef,
    ''' so the caller's variables start empty for the next review. Votes go to -1, which is what a
    ''' later review without a votes line reports.
    ''' </summary>
    Private Sub WriteReviewLineAndClearVariables(ByRef sLabel As String, ByRef sAuthor As String, ByRef iHelpfulVotes As Integer, ByRef sDate As String, ByRef sTitle As String, ByRef sReviewText As String, ByRef swOut As StreamWriter)
        If sReviewText <> "" Then swOut.WriteLine(sLabel & vbTab & sAuthor & vbTab & iHelpfulVotes & vbTab & sDate & vbTab & sTitle & vbTab & sReviewText)
        sAuthor = ""
        iHelpfulVotes = -1
        sDate = ""
        sTitle = ""
        sReviewText = ""
    End Sub

    Private Sub cmdImportTripAdvisorReviewsFromSocSciBotCrawl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportTripAdvisorReviewsFromSocSciBotCrawl.Click
        fbdFolderBrowser.Description = "Select SocSciBot crawl root folder"
        If fbdFolderBrowser.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' The intermediate file is written in the crawl root folder, unless it already exists and
        ' the user picks another name.
        Dim sSaveFile As String = fbdFolderBrowser.SelectedPath & "\TripAdvisorCrawl5Mozdeh.txt"
        If IO.File.Exists(sSaveFile) Then
            sfdSaveFileDialog.FileName = sSaveFile
            sfdSaveFileDialog.Title = "Enter a name for the saved file"
            If sfdSaveFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            sSaveFile = sfdSaveFileDialog.FileName
        End If

        Dim sSaveFilePath As String = s_GetPathOfFile(sSaveFile)
        Dim bBackwards As Boolean = False
        Me.Text = "Importing TripAdvisor reviews from SocSciBot crawl..."

        lblWorking.Visible = True
        HideButtons(cmdImportTripAdvisorReviewsFromSocSciBotCrawl)
        Me.Cursor = Cursors.WaitCursor
        ' Lets the label text, the hidden buttons and the wait cursor repaint before the long
        ' crawl walk starts.
        Application.DoEvents()
        ConvertTripAdvisorReviewsInCrawlToTabDelimited(fbdFolderBrowser.SelectedPath, sSaveFile, Me)
        ' The label is asked for only after the intermediate file is finished. It is passed to the
        ' converter as its third argument, and the prompt tells the user that blank means all.
        Dim sLabelForExtraction As String = InputBox("Specify label to extract (e.g., Hotels, Restaurants). Blank for all", "Information extracted from SocSciBot and saved to file", "")
        lblWorking.Text = "Please be patient - copying from file to Mozdeh project"
        twitterMonitor.ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(sSaveFilePath, "*.txt", sLabelForExtraction, "", "", 10, 8, 10, 19, 13, 16, 15, 12, -1, sgRSSDataFolder & sgActiveProject, True, True, bBackwards, False, 0, False, False, False, False, False, -1, -1, Nothing, Nothing, False, 1, False, False, False, twitterMonitor.i_TextSegmentationValue(False, False), -1, -1, Me)
        Me.Text = System.Windows.Forms.Application.ProductName
        lblWorking.Visible = False
        Me.Cursor = Cursors.Default

        Dim sw As New StreamWriter(sgRSSDataFolder & sgActiveProject & "\about.txt", True)
        sw.WriteLine("Data from TripAdvisor crawl")
        sw.WriteLine("Data source: SocSciBot crawl at " & fbdFolderBrowser.SelectedPath)
        sw.WriteLine("Warning! Some topics will be wrong if the same person authored reviews in different topic areas")
        sw.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Folders are counted first so the progress bar has a maximum. The start time feeds
    ''' s_TimeLeftHrs. Then the header is written, the tree is walked, and the bar is hidden.
    ''' </summary>
    Private Sub ConvertTripAdvisorReviewsInCrawlToTabDelimited(ByRef sRootSocSciBotFolder As String, ByRef sSaveFile As String, ByRef frmForm As System.Windows.Forms.Form)
        Dim iFoldersTotal As Integer = i_CountSubFoldersAndSubSubfolders(sRootSocSciBotFolder)

        Dim dStartTime As DateTime = Now()
        ProgressBarStart(iFoldersTotal)

        Dim sw As New StreamWriter(sSaveFile)
        ConvertTripAdvisorReviewToTabDelimitedHeader(sw)
        ConvertTripAdvisorReviewsInCrawlToTabDelimited(sRootSocSciBotFolder, iFoldersTotal, dStartTime, sw, frmForm)
        sw.Close()
        ProgressBarStop()
    End Sub


    ''' <summary>
    ''' On .NET, a pattern such as "*.htm" with a three-letter extension also matches ".html" files.
    ''' Each page is converted before this folder's subfolders are visited.
    ''' </summary>
    Private Sub ConvertTripAdvisorReviewsInCrawlToTabDelimited(ByRef sFolder As String, ByRef iFoldersTotal As Integer, _
                                                               ByVal dStartTime As DateTime, ByRef swOut As StreamWriter, _
                                                               ByRef frmForm As System.Windows.Forms.Form)
        Dim sFile As String
        Dim dPercentageComplete As Double

        Dim sWebFilePattern As String = "*.htm"
        For Each sFile In Directory.GetFiles(sFolder, sWebFilePattern)
            ConvertTripAdvisorReviewToTabDelimited(sFile, swOut)
            Application.DoEvents()
        Next

        Dim sDir As String
        For Each sDir In Directory.GetDirectories(sFolder)
            ' The shared counter is raised, and the percentage taken, before descending. Each
            ' subfolder at any depth therefore adds one.
            igFoldersDone = igFoldersDone + 1
            ' With no folders counted the percentage stays 0. Example: igFoldersDone 25 of 200 gives 0.125,
            ' shown as "12.5%". The title is updated only after that subfolder has been processed.
            If iFoldersTotal > 0 Then dPercentageComplete = igFoldersDone / iFoldersTotal
            ConvertTripAdvisorReviewsInCrawlToTabDelimited(sDir, iFoldersTotal, dStartTime, swOut, frmForm)
            frmForm.Text = Format(dPercentageComplete, "0.0%") & " " & igFoldersDone & "/" & iFoldersTotal & ". " & s_TimeLeftHrs(dStartTime, Now(), igFoldersDone, iFoldersTotal) & " " & sDir
            ' Values above the bar's Maximum are ignored by ProgressBarContinue, so an
            ' undercounted total freezes the bar instead of throwing.
            ProgressBarContinue(igFoldersDone)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Page-level fields are computed once and repeated on every review row of the page. These are
    ''' the URL, page title, breadcrumb levels, category and place name. The page is then cut at
    ''' each sGap marker into one block per reviewer, and the fields of each review are searched
    ''' only inside its block.
    ''' </summary>
    Public Sub ConvertTripAdvisorReviewToTabDelimited(ByRef sTripAdvisorHTMLFile As String, ByRef swOut As StreamWriter)
        Dim sGap As String = "<div class=""username mo"">"

        Dim sHTML As String = s_GetContentsOfFile(sTripAdvisorHTMLFile)

        ' Rating/URL/Title
        Dim sURL As String = s_GetTextInMiddle(sHTML, "<DOCHDR>" & vbCrLf, vbCrLf).Trim
        Dim sPageTitle As String = s_GetTextInMiddle(sHTML, "<title>", "</title>").Trim
        twitter.CleanTextFromTabCrLf(sPageTitle)

        ' Location - Restaurants, Hotels etc
        Dim sLocation As String
        sLocation = s_GetTextInMiddle(sHTML, "http://data-vocabulary.org/Breadcrumb", "</ul>")
        Dim sGeoArray(9) As String '10 - trip advisor has seven 0-7 including blank maybe something beyond so set for 9 for safety, becase we need 8.
        ' Each level is found in two steps: first the slice between "', n," and "</li>", then the
        ' title span inside that slice.
        sGeoArray(1) = s_GetTextInMiddle(sLocation, "', 1,", "</li>")
        sGeoArray(1) = s_GetTextInMiddle(sGeoArray(1), "<span itemprop=""title"">", "</span>")
        Dim iGeoLevel As Integer = 1
        ' Level n is looked up only when level n-1 was found, so iGeoLevel ends as the deepest
        ' level tried, which may itself be empty. Example: levels 1 to 3 found and level 4 empty
        ' gives iGeoLevel 4. Element 0 is never filled.
        If sGeoArray(1) <> "" Then
            sGeoArray(2) = s_GetTextInMiddle(sLocation, "', 2,", "</li>")
            sGeoArray(2) = s_GetTextInMiddle(sGeoArray(2), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 2
        End If

        If sGeoArray(2) <> "" Then
            sGeoArray(3) = s_GetTextInMiddle(sLocation, "', 3,", "</li>")
            sGeoArray(3) = s_GetTextInMiddle(sGeoArray(3), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 3
        End If

        If sGeoArray(3) <> "" Then
            sGeoArray(4) = s_GetTextInMiddle(sLocation, "', 4,", "</li>")
            sGeoArray(4) = s_GetTextInMiddle(sGeoArray(4), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 4
        End If

        If sGeoArray(4) <> "" Then
            sGeoArray(5) = s_GetTextInMiddle(sLocation, "', 5,", "</li>")
            sGeoArray(5) = s_GetTextInMiddle(sGeoArray(5), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 5
        End If

        If sGeoArray(5) <> "" Then
            sGeoArray(6) = s_GetTextInMiddle(sLocation, "', 6,", "</li>")
            sGeoArray(6) = s_GetTextInMiddle(sGeoArray(6), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 6
        End If

        If sGeoArray(6) <> "" Then
            sGeoArray(7) = s_GetTextInMiddle(sLocation, "', 7,", "</li>")
            sGeoArray(7) = s_GetTextInMiddle(sGeoArray(7), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 7
        End If

        If sGeoArray(7) <> "" Then
            sGeoArray(8) = s_GetTextInMiddle(sLocation, "', 8,", "</li>")
            sGeoArray(8) = s_GetTextInMiddle(sGeoArray(8), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 8
        End If

        If sGeoArray(8) <> "" Then
            sGeoArray(9) = s_GetTextInMiddle(sLocation, "', 9,", "</li>")
            sGeoArray(9) = s_GetTextInMiddle(sGeoArray(9), "<span itemprop=""title"">", "</span>")
            iGeoLevel = 9
        End If

        Dim iGeo As Integer, sCategory As String, sName As String
        ' The walk goes from the deepest level upward, and every path through the body leaves the
        ' loop. So only the deepest nonempty level is used: it gives the place name, and the level
        ' above it gives the category. At level 1 the category comes from empty element 0 and
        ' becomes "". With no levels found, both columns are written empty.
        For iGeo = iGeoLevel To 1 Step -1
            If sGeoArray(iGeo) <> "" Then
                sName = sGeoArray(iGeo)
                sCategory = sGeoArray(iGeo - 1)
                If sCategory Is Nothing Then sCategory = ""
                If sName.IndexOf("&#39;") >= 0 Then sName = sName.Replace("&#39;", "'")
                If sName.IndexOf("&amp;") >= 0 Then sName = sName.Replace("&amp;", "&")

                ' Order matters: "Apartment Hotels in " must be tested before " Hotels", or
                ' apartment hotels would be filed as Hotels. Category text is not entity-decoded,
                ' so the B&B test matches the raw "&amp;". A category matching none of these keeps
                ' its full breadcrumb text.
                If sCategory.IndexOf(" Restaurants") > 0 Then sCategory = "Restaurants" : Exit For
                If sCategory.IndexOf(" B&amp;Bs / Inns") > 0 Then sCategory = "B&Bs / Inns" : Exit For
                If sCategory.IndexOf(" - Things to Do") > 0 Then sCategory = "Things to Do" : Exit For
                If sCategory.IndexOf("Apartment Hotels in ") = 0 Then sCategory = "Apartment Hotels" : Exit For
                If sCategory.IndexOf(" Hotels") > 0 Then sCategory = "Hotels" : Exit For
                If sCategory.IndexOf("Camping in") = 0 Then sCategory = "Camping" : Exit For
                If sCategory.IndexOf("Speciality Lodging") >= 0 Then sCategory = "Speciality Lodging" : Exit For
                If sCategory.IndexOf("Hostels in") = 0 Then sCategory = "Hostels" : Exit For
                If sCategory.IndexOf("Ranches in") = 0 Then sCategory = "Ranches" : Exit For
                If sCategory.IndexOf("Villas in") = 0 Then sCategory = "Villas" : Exit For
                If sCategory.IndexOf(" Lodges") > 0 Then sCategory = "Lodges" : Exit For
                If sCategory.IndexOf(" Cottages") > 0 Then sCategory = "Cottages" : Exit For
                If sCategory.IndexOf("Farm Stays ") = 0 Then sCategory = "Farms" : Exit For
                If sCategory.IndexOf(" Spa") > 0 Then sCategory = "Spas" : Exit For
                Exit For
            End If
        Next

        ' Only the first star span on the page is used. Its alt text up to " of 5" is appended to
        ' the category. Example: "Hotels" with alt text starting "4.5 of 5" becomes "Hotels-4.5".
        Dim sRatingNum As String = s_GetTextInMiddle(sHTML, "<span class=""star"">", "</span>")
        If sRatingNum <> "" Then
            sRatingNum = s_GetTextInMiddle(sRatingNum, "alt=""", " of 5")
            If sRatingNum <> "" Then sCategory = sCategory & "-" & sRatingNum
        End If

        Dim iEndPos As Integer
        ' Type - Restaurant, Hotel
        Dim iEndAttractions As Integer = sHTML.IndexOf("<h3 class=""tabs_header"">Questions &amp; Answers</h3>".ToString)
        ' Blocks stop at the questions-and-answers header. Without that header they stop at the
        ' page end, so reviewer markers after the header are never read.
        If iEndAttractions < 0 Then iEndAttractions = sHTML.Length - 1

        Dim iStartPos As Integer = sHTML.IndexOf(sGap)

        Dim sReviewerName As String
        Dim sReviewerPlaceOfResidence As String
        Dim sReviewerLevel As String
        Dim sReviewDate As String
        Dim sReviewTitleQuoted As String
        Dim sReviewHelpfulVote As String
        Dim sReviewRating As String
        Dim sReviewSource As String
        Dim sReviewID As String
        Dim sReviewText As String
        Dim sReviewTextShortVersion As String
        Dim iPos As Integer
        ' A block runs from one marker to the next. The search for the next marker starts past the
        ' current marker's text, so the block can never be empty.
        Do While iStartPos > 0 AndAlso iStartPos < iEndAttractions
            iEndPos = sHTML.IndexOf(sGap, iStartPos + sGap.ToString.Length)

            If iEndPos < 0 Then iEndPos = iEndAttractions 'Ending here, covers last review

            ' CompiledReviewText
            sReviewTitleQuoted = s_GetTextInMiddle(sHTML, "&#x201c;<span class='noQuotes'>", "</span>&#x201d;</a>", iStartPos, iEndPos)
            If sReviewTitleQuoted = "" Then
                sReviewTitleQuoted = s_GetTextInMiddle(sHTML, "&#x201c;<span class='noQuotes'>", "</span>&#x201d;</a>", iStartPos, iEndPos)
            End If
            If sReviewTitleQuoted = "" Then
                sReviewTitleQuoted = s_GetTextInMiddle(sHTML, "<div property=""name"" class=""quote"">&#x201c;", "&#x201d;", iStartPos, iEndPos)
            End If
            If sReviewTitleQuoted = "" Then
                sReviewTitleQuoted = s_GetTextInMiddle(sHTML, "<div class=""quote"">&#x201c;", "&#x201d;", iStartPos, iEndPos)
            End If

            If sReviewTitleQuoted <> "" Then
                sReviewTitleQuoted = sReviewTitleQuoted.Replace("&amp;", "&")
                sReviewTitleQuoted = sReviewTitleQuoted.Replace(" - TripAdvisor", "")
            End If

            ' HelpfulVote
            sReviewHelpfulVote = s_GetTextInMiddle(sHTML, "<div class=""helpfulVotesBadge badge"">", "</span>", iStartPos, iEndPos)
            If sReviewHelpfulVote <> "" Then
                sReviewHelpfulVote = s_GetTextInMiddle(sReviewHelpfulVote, "<span class=""badgeText"">", "helpful vote")
            End If
            If sReviewHelpfulVote = "" Then
                sReviewHelpfulVote = s_GetTextInMiddle(sHTML, "'helpful_count'", "</div>", iStartPos, iEndPos)
                If sReviewHelpfulVote <> "" Then
                    sReviewHelpfulVote = s_GetTextInMiddle(sReviewHelpfulVote, "<span class=""badgeText"">", "helpful vote").Trim
                End If
            End If

            ' PublicationDate
            sReviewDate = s_GetTextInMiddle(sHTML, "<span class=""ratingDate relativeDate"" title='", "'", iStartPos, iEndPos).Trim
            If sReviewDate = "" Then
                sReviewDate = s_GetTextInMiddle(sHTML, "datePublished"">Reviewed ", "<", iStartPos, iEndPos).Trim
            End If
            If sReviewDate = "" Then
                sReviewDate = s_GetTextInMiddle(sHTML, "ratingDate"">Reviewed ", "<", iStartPos, iEndPos).Trim
            End If

            ' Rating
            sReviewRating = s_GetTextInMiddle(sHTML, "<span class=""ui_bubble_rating bubble_", """>", iStartPos, iEndPos)
            If sReviewRating = "" Then
                sReviewRating = s_GetTextInMiddle(sHTML, "sprite-rating_s_fill rating_s_fill s", """", iStartPos, iEndPos)

            End If

            ' ReviewSource 
            sReviewSource = "" 'Could be TripAdvisor or any other review site
            sReviewSource = s_GetTextInMiddle(sHTML, "Review collected in partnership with ", "<span ", iStartPos, iEndPos)
            If sReviewSource.IndexOf("&") >= 0 Then sReviewSource = sReviewSource.Replace("&amp;", "&")

            ' Reviewer Level
            sReviewerLevel = s_GetTextInMiddle(sHTML, "<div class=""levelBadge badge lvl_", """>", iStartPos, iEndPos)

            ' Reviewer Name
            sReviewerName = ""
            sReviewerName = s_GetTextInMiddle(sHTML, "'user_name_name_click')"">", "</span>", iStartPos, iEndPos)
            ' Reviewer Place of Residence
            sReviewerPlaceOfResidence = ""
            sReviewerPlaceOfResidence = s_GetTextInMiddle(sHTML, "<div class=""location"">", "</div>", iStartPos, iEndPos).Trim

            ' ReviewTextFull
            sReviewText = ""
            sReviewID = ""
            ' The slice starts inside the paragraph tag. The ID is read between "review_" and the
            ' closing quote and bracket, and the text starts after the first ">". Example: "\"
            ' id=\"review_123\">Nice" gives ID 123 and text "Nice".
            sReviewText = s_GetTextInMiddle(sHTML, "reviewBody", "</p>", iStartPos, iEndPos)
            If sReviewText <> "" Then
                sReviewID = s_GetTextInMiddle(sReviewText, "review_", """>")
                iPos = sReviewText.IndexOf(">")

                If iPos > 0 Then
                    sReviewText = sReviewText.Substring(iPos + 1).Replace(vbCrLf, " ").Trim
                End If
                twitter.CleanTextFromTabCrLf(sReviewText)
                If sReviewText.IndexOf("&") >= 0 Then sReviewText = sReviewText.Replace("&amp;", "&")
                If sReviewText.IndexOf("<br/>") >= 0 Then sReviewText = sReviewText.Replace("<br/>", " ")
            End If

            sReviewTextShortVersion = ""
            ' The short paragraph is kept as a fallback. It fills the Review column only when no
            ' full text was found.
            sReviewTextShortVersion = s_GetTextInMiddle(sHTML, "<p class=""partial_entry"">", "</p>", iStartPos, iEndPos)
            If sReviewTextShortVersion.IndexOf(vbCrLf) >= 0 Then sReviewTextShortVersion = sReviewTextShortVersion.Replace(vbCrLf, " ")

            If sReviewTextShortVersion = "" Then
                ' In this layout the slice starts with the ID digits, ended by a quote. These
                ' digits replace any ID taken from the full text, and the text between the first
                ' ">" and "</p>" becomes the short version.
                sReviewTextShortVersion = s_GetTextInMiddle(sHTML, "<p id=""review_", "</div>", iStartPos, iEndPos)
                If sReviewTextShortVersion <> "" Then
                    iPos = sReviewTextShortVersion.IndexOf("""")
                    If iPos > 0 Then sReviewID = sReviewTextShortVersion.Substring(0, iPos)
                    sReviewTextShortVersion = s_GetTextInMiddle(sReviewTextShortVersion, ">", "</p>").Replace(vbCrLf, " ")
                    If sReviewTextShortVersion.IndexOf("<br/>") >= 0 Then sReviewTextShortVersion = sReviewTextShortVersion.Replace("<br/>", " ")
                End If
            End If
            If sReviewTextShortVersion <> "" Then
                twitter.CleanTextFromTabCrLf(sReviewTextShortVersion)
                If sReviewTextShortVersion.IndexOf("&") >= 0 Then sReviewTextShortVersion = sReviewTextShortVersion.Replace("&amp;", "&")
                If sReviewText = "" Then sReviewText = sReviewTextShortVersion
            End If

            ' Twenty columns, in the same order as ConvertTripAdvisorReviewToTabDelimitedHeader.
            ' Counting from zero, Type is column 8 and Review is column 19. Breadcrumb levels 7 to
            ' 9 are found but not written.
            swOut.WriteLine(sURL & vbTab & sPageTitle & vbTab & sGeoArray(1) & vbTab & sGeoArray(2) & vbTab & sGeoArray(3) & vbTab & sGeoArray(4) & vbTab & sGeoArray(5) & vbTab & sGeoArray(6) & vbTab & sCategory & vbTab & sName & vbTab & sReviewerName & vbTab & sReviewerPlaceOfResidence & vbTab & sReviewerLevel & vbTab & sReviewDate & vbTab & sReviewTitleQuoted & vbTab & sReviewHelpfulVote & vbTab & sReviewRating & vbTab & sReviewSource & vbTab & sReviewID & vbTab & sReviewText)
            ' When another marker exists, this is the same position as iEndPos. When none remains,
            ' it is -1, which ends the loop.
            iStartPos = sHTML.IndexOf(sGap, iStartPos + sGap.Length)
        Loop
    End Sub

    Private Sub ConvertTripAdvisorReviewToTabDelimitedHeader(ByRef swOut As StreamWriter)
        swOut.WriteLine("URL" & vbTab & "PageTitle" & vbTab & "Geo1" & vbTab & "Geo2" & vbTab & "Geo3" & vbTab & "Geo4" & vbTab & "Geo5" & vbTab & "Geo6" & vbTab & "Type" & vbTab & "Name" & vbTab & "AuthorName" & vbTab & "AuthorLocation" & vbTab & "AuthorLevel" & vbTab & "Date" & vbTab & "Title" & vbTab & "HelpfulVote" & vbTab & "Rating" & vbTab & "Source" & vbTab & "ReviewID" & vbTab & "Review")
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        ' End stops the whole application, not just this form. No and Cancel leave everything as
        ' it is.
        If MsgBox("Are you sure you want to quit?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then End
    End Sub
    ''' <summary>
    ''' The clicked button stays visible but disabled, and the other two are hidden. This way only
    ''' one import can run, and the handlers close the form when it finishes.
    ''' </summary>
    Private Sub HideButtons(ByRef btnButton As Button)
        If btnButton IsNot cmdConvertTripAdvisorReviewsToMozdeh Then
            cmdConvertTripAdvisorReviewsToMozdeh.Visible = False
        Else
            cmdConvertTripAdvisorReviewsToMozdeh.Enabled = False
        End If
        If btnButton IsNot cmdImportTripAdvisorReviewsFromSocSciBotCrawl Then
            cmdImportTripAdvisorReviewsFromSocSciBotCrawl.Visible = False
        Else
            cmdImportTripAdvisorReviewsFromSocSciBotCrawl.Enabled = False
        End If
        If btnButton IsNot cmdConvertWebPagesToMozdeh Then
            cmdConvertWebPagesToMozdeh.Visible = False
        Else
            cmdConvertWebPagesToMozdeh.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Exceptions are ignored, for example a negative maximum rejected by the ProgressBar. A
    ''' failure to set up the bar then does not stop the import.
    ''' </summary>
    Private Sub ProgressBarStart(ByVal iMaxValue As Integer)
        Try
            pbProgressBar.Visible = True
            pbProgressBar.Maximum = iMaxValue
            pbProgressBar.Value = 0
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ProgressBarContinue(ByVal iValue As Integer)
        Try
            ' Values outside 0 to Maximum leave the bar where it was.
            If iValue >= 0 And iValue <= pbProgressBar.Maximum Then
                pbProgressBar.Value = iValue
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ProgressBarStop()
        ' The bar is only hidden. Its value and maximum stay until the next ProgressBarStart
        ' resets them.
        pbProgressBar.Visible = False
    End Sub

#End Region

End Class
