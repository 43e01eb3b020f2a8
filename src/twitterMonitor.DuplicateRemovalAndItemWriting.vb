' Filters tab-separated Twitter or Tumblr data files into deduplicated copies, writes matching
' text entries into per-day time-series files with itemstart headings, and appends a tab-separated
' feed index. The filtering entry point picks one of two passes: one keyed on the text field alone
' with an optional lowercase label filter, and one keyed on the text joined with the author field.
' Both passes copy the header line, strip hashtags, mentions or links only from the comparison
' key, and write the original line whenever its key is new. Deduplication and the URL list both
' use a store of parallel string and less/more pointer arrays, searched and extended by
' i_GetTriePositionForString, which callers grow by doubling before each insertion. The per-day
' writer stays open between calls through a module-level filename.
Partial Module twitterMonitor

    ''' <summary>
    ''' Name of the per-day file the time-series writer currently has open; it persists across calls
    ''' so consecutive entries from the same day reuse one writer. It starts as Nothing, which VB
    ''' string comparison treats as equal to an empty string.
    ''' </summary>
    Private sgLastOutputFilename As String

    ''' <summary>
    ''' Records one text entry: registers its label in the URL store, optionally strips HTML, and
    ''' appends a heading plus the text to the file for the entry's day under sTimeSeriesFolder. The
    ''' arrays, counts, writer and error fields are all ByRef state carried between calls by the
    ''' caller; iErrors counts every failure while sError keeps only the first.
    ''' </summary>
    Private Sub WriteCommentAndDummyInfo(ByRef sText As String, ByRef sLabelURLAuthor As String, _
        ByVal dEntryDate As Date, ByRef sTextToMatch() As String, ByVal bFilterOutHTMLFromText As Integer, ByRef iEntryCount As Integer, _
        ByRef sSourceURL() As String, ByRef sSourceURLLabel() As String, ByRef sAuthorName() As String, _
        ByRef iSourceURLLessPtr() As Integer, ByRef iSourceURLMorePtr() As Integer, _
        ByRef iURLCount As Integer, ByRef iMaxURLs As Integer, _
        ByRef sTimeSeriesFolder As String, ByRef sFilenameNoExt As String, _
        ByRef swTimeSeries As System.IO.StreamWriter, _
                ByRef iErrors As Integer, ByRef sError As String)

        ' Texts shorter than two characters are dropped before any matching or registration, so
        ' they neither add a URL entry nor advance iEntryCount.
        If sText.Length < 2 Then Exit Sub

        Dim iCitations As Integer
        Dim iIndex As Integer
        Dim sFilename As String
        Dim sDummy As String
        Dim sDummy2 As String

        ' A Nothing match list accepts every text; otherwise at least one element must occur
        ' somewhere inside the text.
        If (sTextToMatch Is Nothing OrElse b_AnyArrayElementFoundWithinText(sTextToMatch, sText)) Then 'Write link context to series file
            ' Growth happens before the lookup so the store always has a free slot for one
            ' insertion, and doubling all five parallel arrays together keeps them the same
            ' length.
            If iURLCount = iMaxURLs Then
                iMaxURLs = iMaxURLs * 2
                ReDim Preserve sSourceURL(iMaxURLs)
                ReDim Preserve sSourceURLLabel(iMaxURLs)
                ReDim Preserve iSourceURLLessPtr(iMaxURLs)
                ReDim Preserve iSourceURLMorePtr(iMaxURLs)
                ReDim Preserve sAuthorName(iMaxURLs)
            End If
            iIndex = i_GetTriePositionForString(sLabelURLAuthor, sSourceURL, iSourceURLLessPtr, iSourceURLMorePtr, iURLCount, False)
            ' Only an entry treated as newly added whose label slot is still empty gets its label
            ' and author filled, so later occurrences leave the first values in place.
            If iIndex = iURLCount AndAlso sSourceURLLabel(iIndex) = "" Then
                sSourceURLLabel(iIndex) = sLabelURLAuthor
                sAuthorName(iIndex) = sLabelURLAuthor
            End If

            ' bFilterOutHTMLFromText is an Integer, so any non-zero value enables stripping. If
            ' stripping throws, the text becomes empty and the entry is skipped below without
            ' counting as an error.
            Try
                If bFilterOutHTMLFromText Then sText = s_HTMLWithoutTags(sText).Trim
            Catch ex As Exception
                sText = ""
            End Try
            If sText <> "" Then
                iEntryCount += 1
                Try
                    ' Month and day are formatted without padding, so the name has a
                    ' year.month.day.xml shape with one or two digits in the last two parts; each
                    ' entry is routed by its own date, not by arrival order.
                    sFilename = Format(Year(dEntryDate), "") & "." & _
                        Format(Month(dEntryDate), "") & "." & Format(dEntryDate.Day, "") & ".xml"
                    ' sgLastOutputFilename outlives each call, so the daily writer stays open across calls and is
                    ' reopened only when an entry falls on a different day. Closing the last
                    ' writer is left to the caller, which receives it through the ByRef
                    ' swTimeSeries.
                    If sgLastOutputFilename <> sFilename Then
                        ' An empty sgLastOutputFilename means no writer has been opened yet, so there is nothing to
                        ' close.
                        If sgLastOutputFilename <> "" Then
                            swTimeSeries.Close()
                            Application.DoEvents()
                        End If
                        ' Opened in append mode, so re-running, or returning to a day seen
                        ' earlier, adds to that day's existing file instead of replacing it.
                        swTimeSeries = New System.IO.StreamWriter(sTimeSeriesFolder & "\" & sFilename, True, System.Text.Encoding.UTF8)
                        sgLastOutputFilename = sFilename
                    End If

                    ' A negative citation count together with the never-assigned dummy strings
                    ' (Nothing compares equal to an empty string) makes the heading just the
                    ' itemstart comment, carrying the entry count as item ID and the URL store
                    ' index as feed ID.
                    iCitations = -1

                    WriteDataToFeedItemHeading(swTimeSeries, dEntryDate, iEntryCount, iIndex, iCitations, sDummy, sDummy2, "")
                    swTimeSeries.WriteLine(sText)
                Catch ex As Exception
                    ' Every write failure is counted, but sError keeps only the first message
                    ' together with the text that caused it.
                    iErrors += 1
                    If sError = "" Then sError = ex.Message & vbCrLf & "At line:" & vbCrLf & sText
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads the last space-separated token as a number, so the year must be the final word of the
    ''' string. Val parses leading digits, e.g. "abc 42x" gives 42; a string with no space, one
    ''' whose last space is its first character, or one whose conversion throws returns 0.
    ''' </summary>
    Public Function i_GetYearFromDate(ByRef sDateString As String) As Integer
        Dim iPos As Integer
        iPos = sDateString.LastIndexOf(" ")
        If iPos > 0 Then
            Try
                i_GetYearFromDate = CInt(Val(sDateString.Substring(iPos + 1)))
            Catch ex As Exception
                GoTo Err
            End Try
        Else
Err:
            i_GetYearFromDate = 0
        End If

    End Function

    ''' <summary>
    ''' Appends one tab-separated line per URL store entry to rssindex.txt: index, URL, the constant
    ''' 60, label and author. Entries run from 1 to iURLCount, so slot 0 of the arrays is never
    ''' written, and because the file is opened for append, repeated calls add further lines rather
    ''' than replacing the file.
    ''' </summary>
    Public Sub MakeRssIndex(ByRef sSourceURL() As String, ByRef sSourceURLLabel() As String, ByRef sAuthorName() As String, _
        ByVal iURLCount As Integer, _
        ByVal bTruncateLabelAtFirstAmpersand As Boolean, _
        ByRef sTargetFolder As String)

        Dim iIndex, iPos As Integer

        Dim swTarget As System.IO.StreamWriter

        swTarget = New System.IO.StreamWriter(sTargetFolder & "\rssindex.txt", True, System.Text.Encoding.UTF8)

        ' Truncation rewrites the caller's label array in place. An ampersand at position 0 is
        ' ignored, so a label starting with one stays whole; e.g. "News & Views" becomes "News "
        ' with its trailing space.
        If bTruncateLabelAtFirstAmpersand Then
            For iIndex = 1 To iURLCount
                iPos = sSourceURLLabel(iIndex).IndexOf("&")
                If iPos > 0 Then
                    sSourceURLLabel(iIndex) = sSourceURLLabel(iIndex).Substring(0, iPos)
                End If
            Next iIndex
        End If

        For iIndex = 1 To iURLCount
            swTarget.WriteLine(iIndex & vbTab & sSourceURL(iIndex) & vbTab & "60" & vbTab & _
                sSourceURLLabel(iIndex) & vbTab & sAuthorName(iIndex))
        Next iIndex
        swTarget.Close()

    End Sub




    ''' <summary>
    ''' Chooses the dedup pass: the all-duplicates pass applies the label filter but ignores the
    ''' author column, while the per-author pass uses the author column but ignores the label list.
    ''' On return sTwitterDataFile names the new file, so later reads use the filtered copy, and the
    ''' result is the number of distinct keys kept, excluding the header.
    ''' </summary>
    Private Function i_MakeFilteredVersionOfTwitterOrTumblrDataFile( _
                     ByRef sTwitterDataFile As String, _
                        ByVal iTextCol As Integer, _
                        ByRef sLabelsToExtractLC() As String, _
                        ByVal iLabelCol As Integer, _
                        ByVal iTweeterCol As Integer, _
                        ByVal bRemoveDuplicateTweetsWithSameTweeter As Boolean, _
                        ByVal bRemovePostsWhenLongerVersionOfSamePostFromSameAuthor As Boolean, _
                        ByVal bRemoveAllDuplicateTweets As Boolean, _
                        ByVal bRemoveHashtagsBeforeDuplicateCheck As Boolean, _
                        ByVal bRemoveAtsBeforeDuplicateCheck As Boolean, _
                        ByVal bRemoveLinksBeforeDuplicateCheck As Boolean, _
                        ByRef frmform As Form) As Integer

        'Make and use a filtered version of a Twitter datafile.
        'optionally remove duplicates
        'The filtered file is written to a new file, whose name is returned in sTwitterDataFile.

        'work out the target filename
        Dim sOutputFile As String
        Dim iOutputLineCount As Integer

        If bRemoveAllDuplicateTweets Then
            ' The suffix differs per mode, so both filtered copies can sit beside the source
            ' without overwriting each other.
            sOutputFile = s_ChopFileNameExtension(sTwitterDataFile) & "_AllFiltered.txt"
            iOutputLineCount = i_MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets( _
                                sTwitterDataFile, iTextCol, sLabelsToExtractLC, iLabelCol, bRemoveHashtagsBeforeDuplicateCheck, bRemoveAtsBeforeDuplicateCheck, bRemoveLinksBeforeDuplicateCheck, _
                                        sOutputFile, frmform)
        Else
            sOutputFile = s_ChopFileNameExtension(sTwitterDataFile) & "_FilteredByTweeter.txt"
            iOutputLineCount = i_MakeFilteredVersionOfTwitterDataFileRemoveDuplicateTweetsWithSameTweeter( _
                                    sTwitterDataFile, iTextCol, iTweeterCol, bRemovePostsWhenLongerVersionOfSamePostFromSameAuthor, bRemoveHashtagsBeforeDuplicateCheck, bRemoveAtsBeforeDuplicateCheck, bRemoveLinksBeforeDuplicateCheck, _
                                     sOutputFile, frmform)
        End If

        sTwitterDataFile = sOutputFile
        i_MakeFilteredVersionOfTwitterOrTumblrDataFile = iOutputLineCount
    End Function



    ''' <summary>
    ''' Streams the source once and keeps a line only if its text field, after optional stripping,
    ''' has not appeared in any earlier row, whatever the author; the first occurrence wins and is
    ''' written unchanged.
    ''' </summary>
    Private Function i_MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets(ByRef sSourceTwitterDataFile As String, _
                    ByVal iTweetCol As Integer, _
                    ByRef sLabelsToExtractLC() As String, _
                    ByVal iLabelCol As Integer, _
                    ByVal bRemoveHashtagsBeforeDuplicateCheck As Boolean, _
                    ByVal bRemoveAtsBeforeDuplicateCheck As Boolean, _
                    ByVal bRemoveLinksBeforeDuplicateCheck As Boolean, _
                    ByRef sTargetTwitterDataFile As String, _
                    ByRef frmForm As Form) As Integer

        'Make a copy of the filtered datafile with all duplicates removed.

        If frmForm IsNot Nothing Then
            frmForm.Text = "Counting lines in file " & sSourceTwitterDataFile
            Application.DoEvents()
        End If
        Dim iMaxTweets As Integer
        ' Presizing the store from the line count avoids repeated doubling while the file is read.
        iMaxTweets = i_CountLinesInFile(sSourceTwitterDataFile, False)

        Dim sTweets() As String
        Dim iTriePtrLess() As Integer
        Dim iTriePtrMore() As Integer

        Dim iTriePos As Integer
        Dim iMaxTriePos As Integer

        Dim sInputFileNameNoExt As String
        Dim sLine As String
        Dim sTweetLCFields() As String
        Dim iCount As Integer

        Dim srInputFile As System.IO.StreamReader
        Dim swOutputFile As System.IO.StreamWriter

        sInputFileNameNoExt = s_FileNameOfFileWithoutExtension(sSourceTwitterDataFile)

        ' If the arrays cannot be allocated, the user is told and End terminates the whole
        ' application, not just this pass.
        Try
            ReDim sTweets(iMaxTweets)
            ReDim iTriePtrLess(iMaxTweets)
            ReDim iTriePtrMore(iMaxTweets)
        Catch en As Exception
            MsgBox("System error. Can't create storage for " & iMaxTweets & _
                    " texts. Try a computer with more memory, if possible." & vbCrLf & vbCrLf & en.Message, MsgBoxStyle.Critical, "MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets")
            End
        End Try

        ' With no label list, the label column becomes -1, which both disables the label filter
        ' and makes the column-count check below depend only on the text column.
        If sLabelsToExtractLC Is Nothing Then iLabelCol = -1

        srInputFile = New System.IO.StreamReader(sSourceTwitterDataFile)
        swOutputFile = New System.IO.StreamWriter(sTargetTwitterDataFile, False, System.Text.Encoding.UTF8)
        Try

            ' The first line is treated as a header and copied without filtering.
            sLine = srInputFile.ReadLine

            'Copy and write headers
            If sLine IsNot Nothing Then
                swOutputFile.WriteLine(sLine)
                sLine = srInputFile.ReadLine
            End If

            'Write filtered tweets
            Do While sLine IsNot Nothing
                ' Checked before each insertion so the store always has room for one more key.
                If iTriePos = iMaxTweets Then
                    Try
                        iMaxTweets = iMaxTweets * 2
                        ReDim Preserve sTweets(iMaxTweets)
                        ReDim Preserve iTriePtrLess(iMaxTweets)
                        ReDim Preserve iTriePtrMore(iMaxTweets)
                    Catch en As Exception
                        MsgBox("System error. Can't extend storage for " & iMaxTweets & _
                                " texts. Try a computer with more memory, if possible." & vbCrLf & vbCrLf & en.Message, MsgBoxStyle.Critical, "MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets")
                        End
                    End Try
                End If
                ' Blank lines are neither written nor counted toward the progress figure.
                If sLine <> "" Then
                    sTweetLCFields = sLine.Split(vbTab)
                    iCount += 1
                    ' Progress is shown every 10000 non-empty lines as a share of the current
                    ' capacity, which grows whenever the store doubles.
                    If iCount Mod 10000 = 0 And frmForm IsNot Nothing Then
                        frmForm.Text = sInputFileNameNoExt & ": Filtering out duplicates... " & _
                            Format(iCount / iMaxTweets, "0.0%")
                        Application.DoEvents()
                    End If
                    ' Rows with too few columns to reach the text or label column are silently
                    ' skipped.
                    If UBound(sTweetLCFields) >= iTweetCol AndAlso UBound(sTweetLCFields) >= iLabelCol Then
                        Dim bAllowed As Boolean
                        'Filter out if labeltoextract specified and not part of this label
                        If iLabelCol >= 0 Then
                            ' The label field is lowercased and must equal one list element
                            ' exactly, so the list is expected in lowercase; e.g. a field "News"
                            ' passes only if "news" is listed.
                            bAllowed = b_AnyArrayElementExactlyMatchesText(sLabelsToExtractLC, sTweetLCFields(iLabelCol).ToLower)
                        Else
                            bAllowed = True
                        End If
                        ' Stripping changes only the split copy of the text field, so the
                        ' comparison key loses hashtags, mentions or links while sLine is still
                        ' written in full.
                        If bAllowed Then
                            'Now remove links, hashtags or Ats AFTER filtering by label
                            If (bRemoveAtsBeforeDuplicateCheck Or bRemoveHashtagsBeforeDuplicateCheck Or bRemoveLinksBeforeDuplicateCheck) Then
                                'Don't need to modify line as we're checking for duplicates not filtering on something else
                                RemoveHashTagsAtsLinksFromTweet(sTweetLCFields(iTweetCol), bRemoveAtsBeforeDuplicateCheck, bRemoveHashtagsBeforeDuplicateCheck, bRemoveLinksBeforeDuplicateCheck)
                            End If
                            ' The returned index is ignored; iTriePos is passed as the entry
                            ' count, and the line counts as new when that count rises above its
                            ' previous maximum.
                            i_GetTriePositionForString(sTweetLCFields(iTweetCol), sTweets, iTriePtrLess, iTriePtrMore, iTriePos, False)
                            If iTriePos > iMaxTriePos Then 'New tweet here
                                iMaxTriePos = iTriePos
                                swOutputFile.WriteLine(sLine) 'we write the original line
                            End If
                        End If
                    End If
                End If
                sLine = srInputFile.ReadLine
            Loop

        Finally
            ' These closes run even if a read or write throws, so both files are released.
            srInputFile.Close()
            swOutputFile.Close()
        End Try

        Application.DoEvents()
        ' The result is the number of distinct keys stored, which matches the number of data lines
        ' written.
        i_MakeFilteredVersionOfTwitterDataFileRemoveAllDuplicateTweets = iTriePos

    End Function

    Private Sub RemoveHashTagsAtsLinksFromTweet(ByRef sTweet As String, _
                ByVal bRemoveAts As Boolean, ByVal bRemoveHashtags As Boolean, ByVal bRemoveLinks As Boolean)

        'Remove hashtags, Ats or links from the text
        Dim iPos As Integer
        Dim sNewLine As String
        Dim bFirstWord As Boolean

        'if there are no Ats in the text bypass removing ats
        If bRemoveAts Then If sTweet.IndexOf("@") < 0 Then bRemoveAts = False
        ' Clearing a flag when its marker is absent from the whole text skips the per-word search
        ' for it; links get no such shortcut.
        If bRemoveHashtags Then If sTweet.IndexOf("#") < 0 Then bRemoveHashtags = False

        Dim sWords() As String

        sWords = sTweet.Split(CType(" ", Char))

        'Rebuild line
        bFirstWord = True
        For iPos = 0 To UBound(sWords)
            'Skip words that are hashtags, Ats or links to be removed
            If (bRemoveHashtags AndAlso sWords(iPos).IndexOf("#") >= 0) OrElse _
                (bRemoveAts AndAlso sWords(iPos).IndexOf("@") >= 0) OrElse _
                (bRemoveLinks AndAlso sWords(iPos).IndexOf("://") >= 0) Then
            Else
                If bFirstWord Then
                    sNewLine = sWords(iPos)
                    bFirstWord = False
                Else
                    sNewLine &= " " & sWords(iPos)
                End If
            End If
        Next iPos

        If bFirstWord Then sTweet = "" Else sTweet = sNewLine
    End Sub

    ''' <summary>
    ''' Keeps a line only if the same text from the same author has not been seen before, so
    ''' identical text from different authors is kept. No label filter is applied in this pass.
    ''' </summary>
    Private Function i_MakeFilteredVersionOfTwitterDataFileRemoveDuplicateTweetsWithSameTweeter(ByRef sSourceTwitterDataFile As String, _
                ByVal iTweetCol As Integer, _
                ByVal iTweeterCol As Integer, ByVal bRemovePostsWhenLongerVersionOfSamePostFromSameAuthor As Boolean, _
                ByVal bRemoveHashtagsBeforeDuplicateCheck As Boolean, _
                ByVal bRemoveAtsBeforeDuplicateCheck As Boolean, _
                ByVal bRemoveLinksBeforeDuplicateCheck As Boolean, _
                   ByRef sTargetTwitterDataFile As String, _
            ByRef frmForm As Form) As Integer

        'Make a copy of the filtered datafile with duplicates with the same user name removed.

        Dim iMaxTweets As Integer = i_CountLinesInFile(sSourceTwitterDataFile, False)

        Dim sTweets() As String
        ReDim sTweets(iMaxTweets)
        Dim iTriePtrLess() As Integer
        Dim iTriePtrMore() As Integer
        ReDim iTriePtrLess(iMaxTweets)
        ReDim iTriePtrMore(iMaxTweets)

        Dim iTriePos As Integer
        Dim iMaxTriePos As Integer

        Dim sLine As String
        Dim sTweetLCFields() As String
        Dim iCount As Integer
        Dim iColToSplit As Integer

        Dim srInputFile As System.IO.StreamReader
        Dim swOutputFile As System.IO.StreamWriter


        ' Using the larger of the two column indexes lets a single bounds check cover both fields
        ' before either is read.
        If iTweetCol > iTweeterCol Then
            iColToSplit = iTweetCol
        Else
            iColToSplit = iTweeterCol
        End If

        srInputFile = New System.IO.StreamReader(sSourceTwitterDataFile)
        swOutputFile = New System.IO.StreamWriter(sTargetTwitterDataFile, False, System.Text.Encoding.UTF8)

        sLine = srInputFile.ReadLine

        'Copy and write headers
        If sLine IsNot Nothing Then
            swOutputFile.WriteLine(sLine)
            sLine = srInputFile.ReadLine
        End If

        'Write filtered tweets
        Do While sLine IsNot Nothing
            If iTriePos = iMaxTweets Then
                Try
                    iMaxTweets = iMaxTweets * 2
                    ReDim Preserve sTweets(iMaxTweets)
                    ReDim Preserve iTriePtrLess(iMaxTweets)
                    ReDim Preserve iTriePtrMore(iMaxTweets)
                Catch en As Exception
                    MsgBox("System error. Can't extend storage for " & iMaxTweets & _
                            " Tweets. Use x64 version of Webometric Analyst if not already using - or a computer with more memory." & vbCrLf & vbCrLf & en.Message, MsgBoxStyle.Critical, "MakeFilteredVersionOfTwitterDataFileRemoveDuplicateTweetsWithSameTweeter")
                    End
                End Try
            End If
            If sLine <> "" Then
                sTweetLCFields = sLine.Split(vbTab)
                iCount += 1
                If iCount Mod 10000 = 0 And frmForm IsNot Nothing Then
                    frmForm.Text = "Filtering out duplicates... " & _
                        Format(iCount / iMaxTweets, "0.0%")
                    Application.DoEvents()
                End If
                If UBound(sTweetLCFields) >= iColToSplit Then
                    If bRemoveAtsBeforeDuplicateCheck Or bRemoveHashtagsBeforeDuplicateCheck Or bRemoveLinksBeforeDuplicateCheck Then
                        'Don't need to modify line as we're checking for duplicates not filtering on something else
                        RemoveHashTagsAtsLinksFromTweet(sTweetLCFields(iTweetCol), bRemoveAtsBeforeDuplicateCheck, bRemoveHashtagsBeforeDuplicateCheck, bRemoveLinksBeforeDuplicateCheck)
                    End If

                    ' Text and author are joined with no separator to form the key; e.g. "hello"
                    ' from "amy" gives "helloamy", so the same text from "bob" is a different key
                    ' and both lines are written.
                    Dim sTweetAndTweeter As String = sTweetLCFields(iTweetCol) & sTweetLCFields(iTweeterCol)
                    i_GetTriePositionForString(sTweetAndTweeter, sTweets, iTriePtrLess, iTriePtrMore, iTriePos, False)
                    If iTriePos > iMaxTriePos Then 'New tweet here
                        'Don't need to modify line as we won't write it, we'll write the original version
                        swOutputFile.WriteLine(sLine) 'we write the original line
                        iMaxTriePos = iTriePos
                    End If
                End If
            End If
            sLine = srInputFile.ReadLine
        Loop

        srInputFile.Close()
        swOutputFile.Close()

        Application.DoEvents()
        i_MakeFilteredVersionOfTwitterDataFileRemoveDuplicateTweetsWithSameTweeter = iTriePos

    End Function


    ''' <summary>
    ''' Writes the heading from s_MakeFeedItemHeading22 as its own line, ahead of the item text that
    ''' callers write next.
    ''' </summary>
    Private Sub WriteDataToFeedItemHeading(ByRef swOutput As System.IO.StreamWriter, _
            ByVal dDate As Date, _
            ByVal iItemID As Integer, _
            ByVal iFeedID As Integer, ByVal iCitations As Integer, ByRef sInfo1 As String, ByRef sInfo2 As String, ByRef sGender As String)
        swOutput.WriteLine(s_MakeFeedItemHeading22(dDate, iItemID, iFeedID, iCitations, sInfo1, sInfo2, sGender))
    End Sub

    ''' <summary>
    ''' Builds the itemstart comment from item ID, feed ID and formatted date, adding a Cites part
    ''' only when iCitations is zero or more and an Info part only when either info string or the
    ''' gender is non-empty, with the gender after "|@@". E.g. item 5, feed 2, 3 citations and no
    ''' info give the base part followed by "&lt;--Cites 3--&gt;"; the Cites part opens with
    ''' "&lt;--" in every branch.
    ''' </summary>
    Public Function s_MakeFeedItemHeading22(ByRef dDate As Date, ByRef iItemID As Integer, ByRef iFeedID As Integer, ByVal iCitations As Integer, _
                                            ByRef sInfo1 As String, ByRef sInfo2 As String, ByRef sGender As String) As String

        Dim sOutput As String

        'ordinary heading with publication date plus citation and info fields
        'ordinary heading with publication date and citation as return count from query
        'ordinary heading plus citations as return count from query plus gender

        If sInfo1 <> "" OrElse sInfo2 <> "" OrElse sGender <> "" Then
            If iCitations >= 0 Then
                If sGender <> "" Then
                    sOutput = "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & s_MozdehDateTime(dDate) & "--><--" _
                        & "Cites " & iCitations & "--><" _
                        & "!--Info " & sInfo1 & "|" & sInfo2 & "|@@" & sGender & "-->"
                Else
                    sOutput = "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & s_MozdehDateTime(dDate) & "--><--" _
                        & "Cites " & iCitations & "--><" _
                        & "!--Info " & sInfo1 & "|" & sInfo2 & "-->"
                End If
            Else
                If sGender <> "" Then
                    sOutput = "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & s_MozdehDateTime(dDate) & "--><" _
                        & "!--Info " & sInfo1 & "|" & sInfo2 & "|@@" & sGender & "-->"
                Else
                    sOutput = "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & s_MozdehDateTime(dDate) & "--><" _
                        & "!--Info " & sInfo1 & "|" & sInfo2 & "-->"
                End If
            End If
        Else
            If iCitations >= 0 Then
                sOutput = "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & s_MozdehDateTime(dDate) & "--><--" _
                    & "Cites " & iCitations & "-->"

            Else
                sOutput = "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & s_MozdehDateTime(dDate) & "-->"
            End If
        End If

        s_MakeFeedItemHeading22 = sOutput

    End Function


End Module
