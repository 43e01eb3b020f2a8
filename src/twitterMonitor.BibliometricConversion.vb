Option Explicit On

Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.DateTime
Imports System.Math

Partial Module twitterMonitor



    ''' <summary>
    ''' All column arguments are 0-based indexes into a tab-split row, except
    ''' iTryToRemoveCopyrightStatementsCol, which is shifted down by one below. sIDs, sLabels,
    ''' sAuthors, iCitedByCount and iNewsfeedItems are parallel arrays indexed by trie position.
    ''' iDocs holds their capacity and iAllocated is handed to the trie lookup. The form is used
    ''' only to show progress in its title bar.
    ''' </summary>
    Public Sub ConvertBibliometricFilesToMozdehFormatUTF8(ByVal sBibliometricFolder As String, ByVal sLabel As String, ByVal iAuthorIDorURLCol As Integer, ByVal iLabelCol As Integer, ByVal iAuthorCol As Integer, ByVal sTextCols As String, ByVal sTextColsMustBeNonEmpty As String, ByVal iDateCol As Integer, ByVal iCitedByCol As Integer, ByVal iExtraInfoCol As Integer, ByVal iDateAggregationLevel As Integer, ByVal sTargetFolder As String, ByVal bRemoveDuplicateTweetsWithSameTweeter As Boolean, ByVal bRemoveAllDuplicateTweets As Boolean, ByVal bTruncateLabelAtFirstAmpersand As Boolean, ByVal bRemoveHashtagsBeforeDuplicateCheck As Boolean, ByVal bRemoveAtsBeforeDuplicateCheck As Boolean, ByVal bRemoveLinksBeforeDuplicateCheck As Boolean, ByVal iTryToRemoveCopyrightStatementsCol As Integer, ByVal bFilterOutHTMLFromText As Boolean, ByRef frmform As System.Windows.Forms.Form, Optional ByVal bMakeURLsDifferent As Boolean = False)

        Dim i As Integer
        Dim iTrieNode As Integer
        Dim iInputLines As Integer = 0
        Dim dDate As Date
        Dim sDoc As String
        Dim sInfo As String
        Dim sAuthors(), sLabels() As String
        Dim iNewsfeedItems() As Integer

        Dim iDocs As Integer
        Dim sIDs() As String

        Dim iCount As Integer
        Dim iCitedByCount() As Integer
        Dim iAllocated As Integer

        Dim iSourceItemID As Integer
        Dim sLine As String
        Dim oFiles() As String

        Dim sLastOutputFilename As String = ""
        Dim sw As IO.StreamWriter
        Dim sEx As String = ""
        Dim iErrors As Integer = 0

        Dim sNewFilename As String

        Dim iCitedBy As Integer
        Dim sExtraInfo As String = ""
        Dim iColsArray() As Integer
        Dim iNumColsInColsArray As Integer
        Dim iMustBeNonEmptyColsArray() As Integer
        Dim iNumColsInMustBeNonEmptyColsArray As Integer
        Dim sText As String
        Dim iMinimumNumberColsNeeded As Integer
        Dim sLabelArray() As String
        Dim sTimeSeriesFolder As String
        Dim sRawDataFolder As String

        ' A row is used only if it reaches the highest of these indexes; the extra info column is
        ' bounds-checked separately where it is read.
        iMinimumNumberColsNeeded = Max(iAuthorIDorURLCol, Max(iLabelCol, Max(iAuthorCol, Max(iDateCol, iCitedByCol))))

        ' make arrays of required data locations

        MakeListOfNumbersInText(sTextCols, ",", -1, iColsArray, iNumColsInColsArray)
        MakeListOfNumbersInText(sTextColsMustBeNonEmpty, ",", -1, iMustBeNonEmptyColsArray, iNumColsInMustBeNonEmptyColsArray)

        ' A "|" separated filter such as "A|B" becomes {"A","B"}, and each row's label must equal
        ' one of the entries.
        sLabelArray = sLabel.Split("|")

        sTimeSeriesFolder = sTargetFolder & "\time series"
        sRawDataFolder = sTargetFolder & "\raw data"

        ' Converts a 1-based column number to a 0-based index, so passing 5 cleans sa(4) and
        ' passing 0 turns the cleaning off.
        iTryToRemoveCopyrightStatementsCol -= 1

        If Not Directory.Exists(sTimeSeriesFolder) Then
            Directory.CreateDirectory(sTimeSeriesFolder)
        End If
        If Not Directory.Exists(sRawDataFolder) Then
            Directory.CreateDirectory(sRawDataFolder)
        End If
        oFiles = Directory.GetFiles(sBibliometricFolder, "*.txt")
        QuickSortStrings(oFiles, 0, UBound(oFiles), 0)


        For iSourceItemID = 0 To UBound(oFiles)

            sLine = s_GetFileNameOfFile(oFiles(iSourceItemID))
            sInfo = s_ChopFileNameExtension(sLine)

            i = 0

            ' Arrays are sized only once, from the first file's line count plus 2; rows from later
            ' files rely on the doubling further down.
            If iDocs = 0 Then

                If iInputLines < 1 Then
                    iInputLines = i_CountLinesInFile(oFiles(iSourceItemID), False)
                End If
                iDocs = iInputLines + 2

                ' allocate initial data points
                ReDim sIDs(iDocs)
                ReDim iCitedByCount(iDocs)

                ReDim sAuthors(iDocs)
                ReDim sLabels(iDocs)
                ReDim iNewsfeedItems(iDocs)

            End If

            Dim sr As StreamReader = New StreamReader(oFiles(iSourceItemID))

            frmform.Text = "Adding to index: " & oFiles(iSourceItemID)
            System.Windows.Forms.Application.DoEvents()

            ' The first line is read and discarded as column titles, and the next line is read
            ' only if the file was not empty.
            sDoc = sr.ReadLine()

            If Not sDoc Is Nothing Then
                sDoc = sr.ReadLine() ' skip titles
            End If

            Do Until sDoc Is Nothing
                Dim sa() As String
                If sDoc <> "" Then

                    ' read in a line and index

                    sa = sDoc.Split(vbTab)
                    ' Counts non-empty lines within the current file only, since i is reset for
                    ' each file; it drives the progress text and the "#" suffix below.
                    i += 1

                    If (i Mod 100000) = 0 Then
                        frmform.Text = "Copying " & CStr(iSourceItemID + 1) & "/" & UBound(oFiles) + 1 & " " & s_GetFileNameOfFile(oFiles(iSourceItemID)) & " to Mozdeh format... " & CStr(i)

                        System.Windows.Forms.Application.DoEvents()
                    End If

                    If UBound(sa) >= iMinimumNumberColsNeeded Then

                        ' temporary hack for corrupt analysis of labels...
                        If iLabelCol >= 0 Then
                            ' The search is case-insensitive through ToLower, and 9 is the length
                            ' of "subjmain(", so "x SubjMain(1234..." leaves the label as "1234".
                            iTrieNode = sa(iLabelCol).ToLower().IndexOf("subjmain(")
                            If iTrieNode >= 0 Then
                                sa(iLabelCol) = sa(iLabelCol).Substring(iTrieNode + 9, 4)
                            End If
                        End If

                        ' enlarge arrays if necessary
                        If iDocs = iAllocated Then
                            ' Capacity is doubled before any lookup, so there is room for a slot
                            ' that the trie lookup may add.
                            iDocs = iDocs * 2
                            ReDim Preserve sIDs(iDocs)
                            ReDim Preserve sLabels(iDocs)
                            ReDim Preserve iCitedByCount(iDocs)
                            ReDim Preserve iNewsfeedItems(iDocs)
                            ReDim Preserve sAuthors(iDocs)
                        End If

                        ' With an empty sLabel the filter is bypassed entirely; otherwise the
                        ' row's label must match an entry exactly, including case.
                        If sLabel = "" OrElse b_LabelInListOrListBlank(sa(iLabelCol), sLabelArray) Then

                            If (iLabelCol >= 0 AndAlso sa(iLabelCol) = "") Then
                                ' Rows with an empty label get the line number appended, so "u" on
                                ' row 7 becomes "u#7" and unlabeled rows in one file do not share
                                ' a key.
                                sa(iAuthorIDorURLCol) &= "#" & CStr(i)
                            End If

                            iTrieNode = i_GetTriePositionForString(sa(iAuthorIDorURLCol), sIDs, iCitedByCount, iNewsfeedItems, iAllocated, False)

                            ' Label and author are stored only when the lookup returns position
                            ' iAllocated and that slot has no label yet, so a key that was already
                            ' seen keeps its first label and author.
                            If iTrieNode = iAllocated AndAlso sLabels(iTrieNode) = "" Then

                                If Not iLabelCol < 0 Then
                                    sLabels(iTrieNode) = sa(iLabelCol)
                                Else
                                    ' With no label column the file name without extension is the
                                    ' label, so "physics.txt" gives "physics".
                                    sLabels(iTrieNode) = sInfo
                                End If

                                sAuthors(iTrieNode) = sa(iAuthorCol)

                            ElseIf bgRenameURLsWithSameNameButDifferentLabels AndAlso iLabelCol >= 0 AndAlso sa(iLabelCol) <> sLabels(iTrieNode) Then

                                ' same URL but a different label, and switch is on to rename
                                If iAllocated = iDocs Then
                                    iDocs = iDocs * 2
                                    ReDim Preserve sIDs(iDocs)
                                    ReDim Preserve sLabels(iDocs)
                                    ReDim Preserve iCitedByCount(iDocs)
                                    ReDim Preserve iNewsfeedItems(iDocs)
                                    ReDim Preserve sAuthors(iDocs)
                                End If

                                ' Appending the label turns "u" under label "B" into the key
                                ' "u_B", so one URL seen under two labels gets separate slots.
                                sa(iAuthorIDorURLCol) &= "_" & sa(iLabelCol)

                                iTrieNode = i_GetTriePositionForString(sa(iAuthorIDorURLCol), sIDs, iCitedByCount, iNewsfeedItems, iAllocated, False)

                                If iTrieNode = iAllocated AndAlso sLabels(iTrieNode) = "" Then

                                    If Not iLabelCol < 0 Then
                                        sLabels(iTrieNode) = sa(iLabelCol)
                                    Else
                                        sLabels(iTrieNode) = sInfo
                                    End If

                                    sAuthors(iTrieNode) = sa(iAuthorCol)
                                End If

                            End If

                            ' Both cleaning passes edit the array element in place, so the column
                            ' is cleaned before it is joined into the text below.
                            If Not iTryToRemoveCopyrightStatementsCol < 0 Then
                                CleanKeywordsFromAbstract(sa(iTryToRemoveCopyrightStatementsCol))
                                RemoveAbstractCopyrightStatement(sa(iTryToRemoveCopyrightStatementsCol))
                            End If

                            ' With more than one text column, the last listed column is treated as
                            ' a keyword list and the one at index 1 as the title.
                            If iNumColsInColsArray > 1 Then CleanKeywords(sa(iColsArray(iNumColsInColsArray)))

                            If iNumColsInColsArray >= 0 Then CleanTitleFromStandardStarts(sa(iColsArray(1)))

                            ' A row whose joined text comes back empty is skipped and produces no
                            ' output item.
                            sText = s_JoinColumns(sa, iColsArray, iNumColsInColsArray, " ", iMustBeNonEmptyColsArray, iNumColsInMustBeNonEmptyColsArray)

                            ' Angle brackets are stripped because the text is written into .xml
                            ' files, where they would read as markup.
                            If sText.IndexOf("<") >= 0 Then
                                sText = sText.Replace("<", "")
                            End If
                            If sText.IndexOf(">") >= 0 Then
                                sText = sText.Replace(">", "")
                            End If
                            If sText <> "" Then

                                ' The counter advances before the Try, so a row that then fails
                                ' still uses up an item number.
                                iCount += 1

                                Try
                                    ' A 4-character date such as "2015" becomes 1 January 2015.
                                    ' Other forms are standardised at the given aggregation level
                                    ' and parsed, and a parse failure lands in the Catch.
                                    If sa(iDateCol).Length = 4 Then
                                        dDate = New DateTime(CInt(Val(sa(iDateCol))), 1, 1)
                                    Else

                                        dDate = Date.Parse(s_StandardiseBibliometricDate(sa(iDateCol), iDateAggregationLevel))

                                    End If

                                    ' create file with date name if necessary

                                    sNewFilename = Format(dDate.Year, "") & "." & Format(dDate.Month, "") & "." & Format(dDate.Day, "") & ".xml"

                                    ' The file name uses unpadded parts, so 7 March 2015 gives
                                    ' "2015.3.7.xml". The writer stays open while consecutive rows
                                    ' share a date, and append mode means a date met again, later
                                    ' or on another run, adds to the existing file.
                                    If sNewFilename <> sLastOutputFilename Then
                                        If sLastOutputFilename <> "" Then
                                            sw.Close()
                                            System.Windows.Forms.Application.DoEvents()

                                        End If
                                        sw = New IO.StreamWriter(sTimeSeriesFolder & "\" & sNewFilename, True, System.Text.Encoding.UTF8)

                                        sLastOutputFilename = sNewFilename

                                    End If
                                    ' -1 stands for no count. Val reads a leading number, so "12
                                    ' cites" gives 12 and text with no leading digits gives 0; a
                                    ' CInt overflow is caught and leaves -1.
                                    iCitedBy = -1
                                    If iCitedByCol >= 0 Then
                                        If iCitedByCol <= UBound(sa) Then
                                            Try
                                                iCitedBy = CInt(Val(sa(iCitedByCol)))
                                            Catch e As Exception
                                            End Try
                                        End If
                                    End If
                                    sExtraInfo = ""
                                    If iExtraInfoCol >= 0 Then
                                        If iExtraInfoCol <= UBound(sa) Then
                                            sExtraInfo = sa(iExtraInfoCol)
                                        End If
                                    End If
                                    ' The heading carries the item number and the trie position of
                                    ' the row's ID, ahead of the text line.
                                    WriteDataToFeedItemHeading(sw, dDate, iCount, iTrieNode, iCitedBy, sExtraInfo, "", "")

                                    sw.WriteLine(sText)
                                Catch e As Exception
                                    ' Only the first error's message and its source line are kept
                                    ' for the final report; later errors are only counted.
                                    iErrors += 1
                                    If sEx = "" Then sEx = e.Message & vbCrLf & "At line:" & vbCrLf & sDoc
                                End Try


                            End If
                        End If
                    End If
                End If
                sDoc = sr.ReadLine()
            Loop
            sr.Close()
            System.Windows.Forms.Application.DoEvents()
            ' File.Copy is called with overwrite, so it replaces any file of that name already in
            ' "raw data".
            File.Copy(oFiles(iSourceItemID), sRawDataFolder & "\" & s_GetFileNameOfFile(oFiles(iSourceItemID)), True)
        Next

        ' Closes the writer left open by the last written row, if any row was written.
        If sLastOutputFilename <> "" Then
            sw.Close()
            System.Windows.Forms.Application.DoEvents()
        End If

        ' sIDs is passed as both the first and third argument, and iAllocated bounds how many
        ' entries are used.
        MakeRssIndex(sIDs, sLabels, sIDs, iAllocated, bTruncateLabelAtFirstAmpersand, sTargetFolder)

        If iErrors > 0 Then
            MsgBox(iErrors & " errors processing file - the first error was" & vbCrLf & sEx, MsgBoxStyle.OkOnly, "ConvertTwitterFilesToMozdehFormat")
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the list is Nothing; otherwise it needs an exact, case-sensitive match
    ''' against some element.
    ''' </summary>
    Function b_LabelInListOrListBlank(ByRef sLabel As String, ByRef sLabelList() As String) As Boolean

        Dim i As Integer

        If sLabelList Is Nothing OrElse sLabelList.Length < 0 Then
            Return True
        End If

        For i = 0 To UBound(sLabelList)
            If sLabel = sLabelList(i) Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Edits the field in place. A match on "eywords" catches both "Keywords" and "keywords".
    ''' </summary>
    Private Sub CleanKeywords(ByRef sKeywordList As String)

        ' at moment this just gets rid of the copyright text in the Keywords column

        Dim sKeywordArray() As String
        Dim i As Integer

        ' only need to go further if keywords list contains a copyright or 'keywords' statement
        If sKeywordList.IndexOf("©") >= 0 OrElse sKeywordList.IndexOf("eywords") >= 0 Then
            ' Without pipes the whole field is dropped, so "© 2019 Publisher" becomes "".
            If sKeywordList.IndexOf("|") < 0 Then
                'copyright not delimited by pipes - therefore 
                ' just string of keywords with no remaining useful info
                sKeywordList = ""
                Return
            End If

            ' In "a|Keywords: x|b" only the middle element is blanked, and "a" and "b" survive.
            sKeywordArray = sKeywordList.Split("|")
            For i = 0 To UBound(sKeywordArray)
                ' if contains © then set string element at this index to ""
                If sKeywordArray(i).IndexOf("©") >= 0 Then
                    sKeywordArray(i) = ""
                End If
                ' if contains eywords then set string element at this index to ""
                If sKeywordArray(i).IndexOf("eywords") >= 0 Then
                    sKeywordArray(i) = ""
                End If

            Next

            ' Rejoining with "|" keeps the surviving keywords pipe-delimited like the input.
            sKeywordList = TextProcessing.s_ConvertStringArrayToString(sKeywordArray, "|")
        End If

    End Sub

    Public Sub CleanTitleFromStandardStarts(ByRef sTitle As String)

        ' so far:
        ' LANCET titles starting "Chapter"
        ' PLOS ONE Titles starting "Data Descriptor"
        ' PLOS ONE Titles starting ": Research letter" or variants

        Dim pattern As String

        pattern = "Chapter"
        Dim iPos As Integer = sTitle.IndexOf(pattern)
        ' Allowing position 0 or 1 tolerates one leading character. Replace removes every
        ' occurrence and Trim drops the left-over spaces, so "Chapter 3 Heart" becomes "3 Heart".
        If iPos = 0 Or iPos = 1 Then
            ' LANCET - first deal with Chapters because pesky invisible 201 causes problems here
            sTitle = sTitle.Replace(pattern, "").Trim
        End If


        ' Replace is case-sensitive, which is why each phrase is listed in two capitalisations. It
        ' removes the phrase wherever it occurs, not only at the start, and leaves the title
        ' unchanged when the phrase is absent.
        pattern = "Data Descriptor:"
        If Not sTitle.IndexOf(sTitle) < 0 Then
            sTitle = sTitle.Replace(pattern, "").Trim
        End If
        pattern = "Data descriptor:"
        If Not sTitle.IndexOf(sTitle) < 0 Then
            sTitle = sTitle.Replace(pattern, "").Trim
        End If
        pattern = ": Research letter"
        If Not sTitle.IndexOf(sTitle) < 0 Then
            sTitle = sTitle.Replace(pattern, "").Trim
        End If
        pattern = ": RESEARCH LETTER"
        If Not sTitle.IndexOf(sTitle) < 0 Then
            sTitle = sTitle.Replace(pattern, "").Trim
        End If

    End Sub

End Module
