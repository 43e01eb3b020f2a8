' Converts a folder of tab-separated post files into per-day XML time-series files plus an RSS
' index. The public converter optionally samples texts per period and builds de-duplicated copies
' of each file. It then reads every row and passes it to WriteCommentAndInfoIfValid, which filters
' it, registers its author URL in a shared trie and appends it to the open day file. The trie
' arrays, entry counter, error count and open StreamWriter are shared across all rows and files by
' ByRef parameters. MakeRssIndex is called only after every file has been read and the last day
' file closed.
Imports System.IO
Partial Module twitterMonitor
    Public Sub ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8(ByVal sOriginalDataFolder As String, ByRef sFileNameEndingPattern As String, ByRef sLabelsToExtractLC As String, ByRef sTweetersToExtractLC As String, ByRef sTextsToMatch As String, ByVal iAuthorURLCol As Integer, ByVal iLabelCol As Integer, ByVal iAuthorCol As Integer, ByVal iTextCol As Integer, ByVal iDateCol As Integer, ByVal iRatingCol As Integer, ByVal iExtraInfoCol1 As Integer, ByVal iExtraInfoCol2 As Integer, ByVal iGenderCol As Integer, ByVal sTargetFolder As String, ByVal bRemoveDuplicateTextsWithSameAuthor As Boolean, ByVal bRemovePostsWhenLongerVersionOfSamePostFromSameAuthor As Boolean,
                                                                 ByVal bRemoveAllDuplicateTexts As Boolean, ByVal bTruncateLabelAtFirstAmpersand As Boolean, ByVal iPickOneTextAtRandomPerPeriod As Integer, ByVal bExcludeUngenderedCommenters As Boolean, ByVal bRemoveHashtagsBeforeDuplicateCheck As Boolean, ByVal bRemoveAtsBeforeDuplicateCheck As Boolean, ByVal bRemoveLinksBeforeDuplicateCheck As Boolean, ByVal bIgnoreTweetsWithDifferentLabel As Boolean, ByVal iFirstYear As Integer, ByVal iLastYear As Integer, ByVal dFirstDay As Date, ByVal dLastDay As Date, ByVal bFilterOutHTMLFromText As Boolean,
                                                                 ByVal iRatingMultiplier As Integer, ByVal bUseFilenamesAsLabels As Boolean, ByVal bAddLabelToUsername As Boolean, ByVal bAddLabelToAuthorUrl As Boolean, ByVal iTextSegmentation As Integer, ByVal iMaxAts As Integer, ByVal iMaxHashes As Integer, ByRef frmform As System.Windows.Forms.Form)
        Dim sLabelToExtract() As String
        ' Filters are pipe-separated lists; they are lower-cased, outer pipes are trimmed and the
        ' rest split, so "|Alpha|beta|" becomes {"alpha","beta"}. An empty setting leaves the
        ' array Nothing, which later means no filter.
        If sLabelsToExtractLC <> "" Then sLabelToExtract = sLabelsToExtractLC.ToLower.Trim("|").Split("|")
        Dim sTweeterToExtract() As String
        If sTweetersToExtractLC <> "" Then sTweeterToExtract = sTweetersToExtractLC.ToLower.Trim("|").Split("|")
        Dim sTextToMatch() As String
        ' Unlike the label and author lists, match texts keep their case because they are searched
        ' for as given within each text.
        If sTextsToMatch <> "" Then sTextToMatch = sTextsToMatch.Trim("|").Split("|")
        Dim sTimeSeriesFolder As String = sTargetFolder & "\time series"
        Dim sRSSRawDataFolder As String = sTargetFolder & "\raw data"
        ' The highest column index any field uses; rows with fewer fields than this are skipped
        ' whole. For example, a text column of 4 and a gender column of 7 give 7, so a row needs
        ' at least 8 tab-separated fields.
        Dim iMaxCol As Integer = Math.Max(Math.Max(Math.Max(Math.Max(Math.Max(Math.Max(Math.Max(Math.Max(iAuthorURLCol, iLabelCol), iAuthorCol), iTextCol), iDateCol), iRatingCol),
                                                  iExtraInfoCol1), iExtraInfoCol2), iGenderCol)
        If Not Directory.Exists(sTimeSeriesFolder) Then Directory.CreateDirectory(sTimeSeriesFolder)
        If Not Directory.Exists(sRSSRawDataFolder) Then Directory.CreateDirectory(sRSSRawDataFolder)
        ' Any non-zero integer counts as True here. The sampled files are written to a Periods
        ' subfolder, and the rest of the conversion reads from that subfolder instead of the
        ' original one.
        If iPickOneTextAtRandomPerPeriod Then
            Call PickRandomTextsForEachUserDuringTimePeriod(sOriginalDataFolder, sFileNameEndingPattern, iPickOneTextAtRandomPerPeriod, iAuthorURLCol, iDateCol, iTextCol, sOriginalDataFolder & "\Periods", frmform)
            sOriginalDataFolder = sOriginalDataFolder & "\Periods"
        End If

        Dim sFiles() As String
        sFiles = Directory.GetFiles(sOriginalDataFolder, sFileNameEndingPattern)

        If sFiles Is Nothing OrElse UBound(sFiles) < 0 Then MsgBox("Fatal error! Can't find any text files in " & sOriginalDataFolder & vbCrLf & sFileNameEndingPattern, MsgBoxStyle.OkOnly, "ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8") : Exit Sub

        ' When a name's "_AllFiltered.txt" counterpart sits next to it in sorted order, the entry
        ' is dropped. This keeps only one of each such pair.
        Call RemoveUnfilteredFilesIfThereAreFilteredFiles(sFiles)
        If sFiles Is Nothing OrElse UBound(sFiles) < 0 Then MsgBox("Fatal error! Folder contains a mix of filtered and unfiltered files " & sOriginalDataFolder & vbCrLf & sFileNameEndingPattern & vbCrLf & "Please try again after moving the files to be processed into a different folder and renaming them to simple names.", MsgBoxStyle.OkOnly, "ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8") : Exit Sub

        ' Sorting fixes the order in which files are read, which affects the order of entry
        ' numbers and of trie positions.
        Call QuickSortStrings(sFiles, 0, UBound(sFiles), 0)
        Dim iErrors As Integer

        Dim iEntryCount As Integer = 0

        Dim iURLCount As Integer
        Dim sFilenameNoExt As String
        Dim iLineCount As Integer
        Dim iFile As Integer
        Dim iProgress As Integer
        Dim swTimeSeries As System.IO.StreamWriter
        Dim iMaxURLs As Integer
        Dim sSourceURL() As String
        Dim sSourceURLLabel() As String
        Dim sAuthorName() As String
        Dim iSourceURLLessPtr() As Integer
        Dim iSourceURLMorePtr() As Integer
        Dim sError As String

        Try
            For iFile = 0 To UBound(sFiles)

                iLineCount = i_CountLinesInFile(sFiles(iFile), False)
                iProgress = 0
                sFilenameNoExt = s_GetFileNameOfFileWithoutExtension(sFiles(iFile))
                ' De-duplication needs a filtered copy unless the file is already one; the
                ' returned count replaces the line count used for progress and for sizing the
                ' arrays.
                If (bRemoveDuplicateTextsWithSameAuthor Or bRemoveAllDuplicateTexts) AndAlso sFiles(iFile).IndexOf("_AllFiltered.txt") < 0 Then 'need to make _AllFiltered version of this file first
                    iLineCount = i_MakeFilteredVersionOfTwitterOrTumblrDataFile(sFiles(iFile), iTextCol, sLabelToExtract, iLabelCol, iAuthorCol, bRemoveDuplicateTextsWithSameAuthor, bRemovePostsWhenLongerVersionOfSamePostFromSameAuthor, bRemoveAllDuplicateTexts, bRemoveHashtagsBeforeDuplicateCheck, bRemoveAtsBeforeDuplicateCheck, bRemoveLinksBeforeDuplicateCheck, frmform)
                End If

                ' A value of 1 applies Japanese segmentation and 2 applies Chinese segmentation
                ' before the file is read; any other value leaves the file alone.
                Select Case iTextSegmentation
                    Case 1
                        Call SegmentJapanese(sFiles(iFile), 3, CStr(iFile + 1) & "/" & UBound(sFiles) + 1 & ": ")
                    Case 2
                        Call SegmentChinese(sFiles(iFile), 3, CStr(iFile + 1) & "/" & UBound(sFiles) + 1 & ": ")
                End Select

                ' The URL arrays are sized only once, from the first file's line count.
                ' WriteCommentAndInfoIfValid doubles them whenever the count of URLs reaches this
                ' capacity.
                If iMaxURLs = 0 Then
                    iMaxURLs = iLineCount
                    ReDim sSourceURL(iMaxURLs)
                    ReDim sSourceURLLabel(iMaxURLs)
                    ReDim sAuthorName(iMaxURLs)
                    ReDim iSourceURLLessPtr(iMaxURLs)
                    ReDim iSourceURLMorePtr(iMaxURLs)
                End If

                Dim srText As StreamReader = New StreamReader(sFiles(iFile))
                Try
                    If frmform IsNot Nothing Then
                        frmform.Text = "Adding " & iFile + 1 & "/" & UBound(sFiles) + 1 & " to index: " & sFiles(iFile)

                        Application.DoEvents()
                    End If
                    Dim sLine As String

                    ' The first line is treated as column headings and is never converted.
                    sLine = srText.ReadLine 'skip headings
                    If sLine IsNot Nothing Then sLine = srText.ReadLine 'first sLine of content

                    Dim sData() As String

                    Do While (sLine IsNot Nothing)

                        If sLine <> "" Then
                            ' Each column parameter indexes into this split row; a negative index
                            ' marks a field that is absent.
                            sData = sLine.Split(vbTab)

                            iProgress = iProgress + 1
                            If iProgress Mod 1000 = 0 AndAlso frmform IsNot Nothing Then
                                ' The title is updated every 1000 non-empty rows. For example, row
                                ' 3000 of 12000 shows "3000/12000: 25.0%".
                                frmform.Text = iProgress & "/" & iLineCount & ": " & Format(iProgress / iLineCount, "0.0%") & " " & sFilenameNoExt & " copying to Mozdeh format..."
                                Application.DoEvents()
                            End If

                            ' swTimeSeries is passed ByRef, so the day file opened for one row
                            ' stays open for following rows and following files until the Finally
                            ' below closes it.
                            Call WriteCommentAndInfoIfValid(sData, iLabelCol, iAuthorCol, iAuthorURLCol, iDateCol, iTextCol, iRatingCol, iExtraInfoCol1, iExtraInfoCol2, iGenderCol, iMaxCol, iFirstYear, iLastYear, dFirstDay, dLastDay, sLabelToExtract, sTweeterToExtract, sTextToMatch, bIgnoreTweetsWithDifferentLabel, bFilterOutHTMLFromText, bUseFilenamesAsLabels, bExcludeUngenderedCommenters, bAddLabelToUsername, bAddLabelToAuthorUrl, iMaxAts, iMaxHashes, iEntryCount, iRatingMultiplier, sSourceURL, sAuthorName, sSourceURLLabel, iSourceURLLessPtr, iSourceURLMorePtr, iURLCount, iMaxURLs, sTimeSeriesFolder, sFilenameNoExt, swTimeSeries, iErrors, sError)
                        End If
                        sLine = srText.ReadLine
                    Loop

                Finally
                    srText.Close()
                End Try

                Application.DoEvents()
            Next iFile
        Finally
            ' This Finally closes whichever day file is still open, even when a read fails.
            If swTimeSeries IsNot Nothing Then swTimeSeries.Close() : Application.DoEvents()
        End Try

        ' The index is built once from the URLs, labels and author names gathered over all files.
        Call MakeRssIndex(sSourceURL, sAuthorName, sSourceURLLabel, iURLCount, bTruncateLabelAtFirstAmpersand, sTargetFolder)
        If iErrors > 0 Then MsgBox(iErrors & " errors processing file - the first error was" & vbCrLf & sError, MsgBoxStyle.OkOnly, "ConvertTwitterOrTumblrOrYouTubeOrNetvizzFilesToMozdehFormatUTF8")
    End Sub

    'checks if there are any files in string() sOriginalDataFolder which end in _AllFiltered.txt and if so, removes the file without this ending (the "unfiltered version")
    Public Sub RemoveUnfilteredFilesIfThereAreFilteredFiles(ByRef sOriginalDataFiles() As String)
        ' A list with zero or one file cannot contain a filtered and unfiltered pair, so it is
        ' returned unchanged.
        If UBound(sOriginalDataFiles) < 1 Then Exit Sub

        ' The names are sorted through this index array, so the original array keeps its order
        ' until it is rebuilt.
        Dim iFiles(UBound(sOriginalDataFiles)) As Integer
        Dim i, iCount, iNewCount As Integer
        Dim sFilteredFileName As String
        Dim sNewFiles() As String

        For i = 0 To UBound(sOriginalDataFiles)
            iFiles(i) = i
        Next

        QuickSortStringsViaIndex(sOriginalDataFiles, iFiles, 0, UBound(sOriginalDataFiles))

        For i = 0 To UBound(sOriginalDataFiles)
            ' This builds the name the filtered copy would have, e.g. "C:\data\feed.txt" becomes
            ' "C:\data\feed_AllFiltered.txt".
            sFilteredFileName = s_ChopFileNameExtension(sOriginalDataFiles(iFiles(i))) & "_AllFiltered.txt"
            ' Only the neighbours in sorted order are compared; a match blanks this entry, and
            ' blank entries are left out when the array is rebuilt.
            If i > 0 AndAlso sFilteredFileName = sOriginalDataFiles(iFiles(i - 1)) Then
                sOriginalDataFiles(iFiles(i)) = ""
                iCount = iCount + 1
            End If
            If i < UBound(sOriginalDataFiles) AndAlso sFilteredFileName = sOriginalDataFiles(iFiles(i + 1)) Then
                sOriginalDataFiles(iFiles(i)) = ""
                iCount = iCount + 1
            End If
        Next
        If iCount = 0 Then Exit Sub

        ' The new upper bound is the old one less the number of blanked names; for example, 5
        ' names with 1 blanked gives bounds 0 to 3.
        ReDim sNewFiles(UBound(sOriginalDataFiles) - iCount)
        For i = 0 To UBound(sOriginalDataFiles)
            If sOriginalDataFiles(i) <> "" Then
                sNewFiles(iNewCount) = sOriginalDataFiles(i)
                iNewCount = iNewCount + 1
            End If
        Next
        ' The caller's array is replaced because the parameter is ByRef.
        sOriginalDataFiles = sNewFiles
    End Sub

    Private Sub WriteCommentAndInfoIfValid(ByRef sData() As String, ByVal iLabelCol As Integer, ByVal iAuthorCol As Integer, ByVal iAuthorURLCol As Integer, ByVal iDateCol As Integer, ByVal iTextCol As Integer, ByVal iRatingCol As Integer, ByVal iExtraInfoCol1 As Integer, ByVal iExtraInfoCol2 As Integer, ByVal iGenderCol As Integer, ByVal iMaxCol As Integer, ByVal iFirstYear As Integer, ByVal iLastYear As Integer, ByVal dFirstDay As Date, ByVal dLastDay As Date, ByRef sLabelToExtract() As String, ByRef sTweeterToExtract() As String, ByRef sTextToMatch() As String, ByVal bIgnoreTweetsWithDifferentLabel As Integer, ByVal bFilterOutHTMLFromText As Integer, ByVal bUseFilenamesAsLabels As Integer, ByVal bExcludeUngenderedCommenters As Boolean, ByVal bAddLabelToAuthorName As Boolean, ByVal bAddLabelToAuthorUrl As Boolean, ByVal iMaxAts As Integer, ByVal iMaxHashes As Integer, ByRef iEntryCount As Integer, ByVal iRatingMultiplier As Integer, ByRef sSourceURL() As String, ByRef sSourceURLLabel() As String, ByRef sAuthorName() As String, ByRef iSourceURLLessPtr() As Integer, ByRef iSourceURLMorePtr() As Integer, ByRef iURLCount As Integer, ByRef iMaxURLs As Integer, ByRef sTimeSeriesFolder As String, ByRef sFilenameNoExt As String, ByRef swTimeSeries As StreamWriter, ByRef iErrors As Integer, ByRef sError As String)

        ' Static values persist across calls. When there is no date column, every row is stamped
        ' with the time of the first call, so all such rows land in one day file.
        Static dFirstCallTime As Date = Now
        ' This holds the name of the day file currently open in swTimeSeries, so it is reopened
        ' only when the day changes.
        Static sgLastTimeSeriesFilename As String
        Static sgMaleNames As String = sgGenderFolder & "Male Names.txt"
        Static sgFemaleNames As String = sgGenderFolder & "Female Names.txt"

        Dim iPtr, iFileYear As Integer
        Dim dCurrentTweetAt As Date
        Dim sPerSecondDateTimeInfo As String
        Dim iRatingValue As Integer
        Dim sExtraInfo1, sExtraInfo2 As String
        Dim sGender As String
        Dim bWithinDateRange As Boolean

        ' When no author URL column is given, the author name serves as the URL key.
        If iAuthorURLCol < 0 AndAlso iAuthorCol >= 0 Then iAuthorURLCol = iAuthorCol

        ' With bIgnoreTweetsWithDifferentLabel set, a row is kept only if its label equals its
        ' author URL, ignoring case.
        If UBound(sData) >= iMaxCol AndAlso (Not bIgnoreTweetsWithDifferentLabel OrElse sData(iLabelCol).ToLower = sData(iAuthorURLCol).ToLower) Then
            bWithinDateRange = True
            If iDateCol >= 0 Then
                ' A year bound of 0 is ignored, so either end can be left open.
                If iFirstYear > 0 OrElse iLastYear > 0 Then
                    iFileYear = i_GetYearFromDate(sData(iDateCol))
                    If iFirstYear > 0 AndAlso iFileYear < iFirstYear Then bWithinDateRange = False
                    If iLastYear > 0 AndAlso iFileYear > iLastYear Then bWithinDateRange = False
                End If
                ' #12:00:00 AM# is the default Date value, so an unset first or last day applies
                ' no bound. If a date cannot be parsed, the exception is swallowed and the row
                ' stays within range.
                If dFirstDay <> #12:00:00 AM# OrElse dLastDay <> #12:00:00 AM# Then
                    Try
                        Dim dTweetDate As Date = d_GetTwitterYouTubeOrScopusOrUnixDate(sData(iDateCol))
                        If dFirstDay <> #12:00:00 AM# AndAlso dTweetDate < dFirstDay Then bWithinDateRange = False
                        If dLastDay <> #12:00:00 AM# AndAlso dTweetDate > dLastDay Then bWithinDateRange = False
                    Catch ex As Exception

                    End Try
                End If
                dCurrentTweetAt = d_GetTwitterYouTubeOrScopusOrUnixDate(sData(iDateCol))
            Else

                dCurrentTweetAt = dFirstCallTime
            End If

            ' The date test runs first; the @ and # limits are applied only to rows within range.
            If bWithinDateRange AndAlso b_TextPassesAtAndHashCountTest(sData(iTextCol), iMaxAts, iMaxHashes) Then

                ' Author and label filters need an exact match of the lower-cased field to one
                ' list element, while the text filter below accepts a substring.
                If (sTweeterToExtract Is Nothing OrElse b_AnyArrayElementExactlyMatchesText(sTweeterToExtract, sData(iAuthorURLCol).ToLower)) Then

                    If (sLabelToExtract Is Nothing OrElse b_AnyArrayElementExactlyMatchesText(sLabelToExtract, sData(iLabelCol).ToLower)) Then

                        If sTextToMatch Is Nothing OrElse b_AnyArrayElementFoundWithinText(sTextToMatch, sData(iTextCol)) Then

                            ' The author is looked up in the male and female name lists; a row
                            ' whose author gets NOGENDER is dropped only when ungendered
                            ' commenters are excluded.
                            If bExcludeUngenderedCommenters = False OrElse i_InferGenderFromName(sData(iAuthorCol), sgMaleNames, sgFemaleNames) <> NOGENDER Then

                                ' Appending "@label" keeps authors with the same name in different
                                ' feeds apart, e.g. "sam" in feed "news" becomes "sam@news".
                                If bAddLabelToAuthorName Then sData(iAuthorCol) = sData(iAuthorCol) & "@" & sData(iLabelCol) ' need to handle authors with same names in different feeds
                                If bAddLabelToAuthorUrl Then sData(iAuthorURLCol) = sData(iAuthorURLCol) & "@" & sData(iLabelCol) ' need to handle authors with same names in different feeds

                                ' Capacity is doubled before the trie lookup so the arrays can
                                ' take a new entry. For example, 1000 slots become 2000, and all
                                ' five arrays are grown together to keep the same indices.
                                If iURLCount = iMaxURLs Then
                                    iMaxURLs = iMaxURLs * 2
                                    ReDim Preserve sSourceURL(iMaxURLs)
                                    ReDim Preserve sSourceURLLabel(iMaxURLs)
                                    ReDim Preserve iSourceURLLessPtr(iMaxURLs)
                                    ReDim Preserve iSourceURLMorePtr(iMaxURLs)
                                    ReDim Preserve sAuthorName(iMaxURLs)
                                End If
                                ' The code treats a returned position equal to iURLCount, with an
                                ' empty label, as a newly added URL.
                                iPtr = i_GetTriePositionForString(sData(iAuthorURLCol), sSourceURL, iSourceURLLessPtr, iSourceURLMorePtr, iURLCount, False)

                                If iPtr = iURLCount AndAlso sSourceURLLabel(iPtr) = "" Then 'new sSourceURL we haven't seen before
                                    If bUseFilenamesAsLabels Then
                                        ' Labels come from file names when bUseFilenamesAsLabels
                                        ' is set, so a URL is labelled after the first file that
                                        ' contains it.
                                        sSourceURLLabel(iPtr) = sFilenameNoExt    'labels are filenames, so same URL can have different labels if in different files
                                    Else
                                        sSourceURLLabel(iPtr) = sData(iLabelCol) 'labels are Labels as in original fileNOT the filenames (default) and they should be unique
                                    End If
                                    sAuthorName(iPtr) = sData(iAuthorCol)
                                ElseIf Not bUseFilenamesAsLabels AndAlso bgRenameURLsWithSameNameButDifferentLabels AndAlso iLabelCol >= 0 AndAlso sData(iLabelCol) <> sSourceURLLabel(iPtr) Then ' we've already seen this sSourceURL but with a different label - strip and add the label so it's unique
                                    If iURLCount = iMaxURLs Then
                                        iMaxURLs = iMaxURLs * 2
                                        ReDim Preserve sSourceURL(iMaxURLs)
                                        ReDim Preserve sSourceURLLabel(iMaxURLs)
                                        ReDim Preserve iSourceURLLessPtr(iMaxURLs)
                                        ReDim Preserve iSourceURLMorePtr(iMaxURLs)
                                        ReDim Preserve sAuthorName(iMaxURLs)
                                    End If
                                    sData(iAuthorURLCol) &= "_" & sData(iLabelCol)
                                    iPtr = i_GetTriePositionForString(sData(iAuthorURLCol), sSourceURL, iSourceURLLessPtr, iSourceURLMorePtr, iURLCount, False)

                                    If iPtr = iURLCount AndAlso sSourceURLLabel(iPtr) = "" Then 'new sSourceURL we haven't seen before
                                        sSourceURLLabel(iPtr) = sData(iLabelCol)
                                        sAuthorName(iPtr) = sData(iAuthorCol)
                                    End If
                                End If

                                Try
                                    ' If HTML stripping throws, the text is emptied, so the row is
                                    ' then skipped by the test below.
                                    If bFilterOutHTMLFromText Then sData(iTextCol) = s_HTMLWithoutTags(sData(iTextCol)).Trim
                                Catch ex As Exception
                                    sData(iTextCol) = ""
                                End Try

                                ' iEntryCount rises only for rows that are written, so entry
                                ' numbers run on without gaps across all files.
                                If sData(iTextCol) <> "" AndAlso b_IsTwitterSpam(sData(iTextCol)) = False Then
                                    iEntryCount = iEntryCount + 1

                                    Try
                                        ' Day files are named year.month.day.xml without zero
                                        ' padding, e.g. 2021.3.7.xml. Each file is opened in
                                        ' append mode, so a day that reappears later in the input
                                        ' adds to its existing file.
                                        sPerSecondDateTimeInfo = Format(Year(dCurrentTweetAt), "") & "." & Format(Month(dCurrentTweetAt), "") & "." & Format(dCurrentTweetAt.Day, "") & ".xml"
                                        If sgLastTimeSeriesFilename <> sPerSecondDateTimeInfo OrElse swTimeSeries Is Nothing Then
                                            If swTimeSeries IsNot Nothing Then swTimeSeries.Close() : Application.DoEvents()
                                            swTimeSeries = New StreamWriter(sTimeSeriesFolder & "\" & sPerSecondDateTimeInfo, True, System.Text.Encoding.UTF8)
                                            sgLastTimeSeriesFilename = sPerSecondDateTimeInfo
                                        End If
                                        ' A value of -1 means no rating. Val reads the leading
                                        ' number and CInt rounds half to even: "4.5" gives 4 with
                                        ' a multiplier of 1, and 9 with a multiplier of 2.
                                        iRatingValue = -1
                                        If iRatingCol >= 0 AndAlso iRatingCol <= UBound(sData) Then
                                            Try
                                                If iRatingMultiplier = 1 Then
                                                    iRatingValue = CInt(Val(sData(iRatingCol)))
                                                Else
                                                    iRatingValue = CInt(Val(sData(iRatingCol)) * iRatingMultiplier)
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        End If
                                        ' Extra fields that lie beyond the end of a short row
                                        ' become empty strings.
                                        If iExtraInfoCol1 >= 0 Then
                                            If iExtraInfoCol1 <= UBound(sData) Then
                                                sExtraInfo1 = sData(iExtraInfoCol1)
                                            Else
                                                sExtraInfo1 = ""
                                            End If
                                        End If
                                        If iExtraInfoCol2 >= 0 Then
                                            If iExtraInfoCol2 <= UBound(sData) Then
                                                sExtraInfo2 = sData(iExtraInfoCol2)
                                            Else
                                                sExtraInfo2 = ""
                                            End If
                                        End If
                                        If iGenderCol >= 0 AndAlso iGenderCol <= UBound(sData) Then
                                            sGender = sData(iGenderCol)
                                        End If
                                        ' Each entry is a heading carrying its date, entry number,
                                        ' URL index, rating, extras and gender, followed by the
                                        ' text on its own line.
                                        Call WriteDataToFeedItemHeading(swTimeSeries, dCurrentTweetAt, iEntryCount, iPtr, iRatingValue, sExtraInfo1, sExtraInfo2, sGender)
                                        swTimeSeries.WriteLine(sData(iTextCol))
                                    Catch ex As Exception
                                        ' Every failure is counted, but only the first message and
                                        ' its tab-joined row are kept for the final report.
                                        iErrors = iErrors + 1
                                        If sError = "" Then sError = ex.Message & vbCrLf & "At line:" & vbCrLf & s_ConvertArrayToList(sData, 0, UBound(sData), vbTab)
                                    End Try
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A negative limit turns off that check. For example, with iMaxAts = 2 a text containing three
    ''' "@" characters fails, while with iMaxAts = -1 it passes.
    ''' </summary>
    Private Function b_TextPassesAtAndHashCountTest(ByRef sText As String, ByVal iMaxAts As Integer, ByVal iMaxHashes As Integer) As Boolean
        If iMaxAts >= 0 Then
            If i_CountCharsInString(sText, "@") > iMaxAts Then Return False
        End If

        If iMaxHashes >= 0 Then
            If i_CountCharsInString(sText, "#") > iMaxHashes Then Return False
        End If

        Return True
    End Function

End Module
