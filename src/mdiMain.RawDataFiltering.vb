' Filters tab-delimited tweet files line by line into new output files, driven by menu handlers on
' the main form. Most handlers collect a source file, a 1-based column number and output names
' through dialogs, then call a worker that turns the column into a 0-based index, streams the
' source and writes the result files. Prompts list the column headers through s_ListColumnHeaders.
' Stopword removal loads pipe-padded stopwords with LoadStopWords and then runs s_RemoveStopwords
' on each line, @-name stripping is done by RemoveShortAtsFromText, and short-URL expansion is
' done by s_ExpandShortURLs. Other handlers open a conversion form, write a Pajek network file or
' build a new project folder from a tweet file.
Partial Class mdiMain
    Inherits System.Windows.Forms.Form

    Sub RemoveAtsFromCol(ByRef sSourceFile As String,
                        ByVal iSourceCol As Int32, ByVal sTargetFile As String, ByVal sAtListFile As String)
        Dim iCol As Int32

        ' Converts the 1-based column number from the user into a 0-based index into the split
        ' array.
        iSourceCol -= 1
        Dim srSource As New System.IO.StreamReader(sSourceFile)
        Dim swTarget As New System.IO.StreamWriter(sTargetFile)
        Dim swAtList As New System.IO.StreamWriter(sAtListFile)

        Dim sLine As String
        Dim sItems() As String

        sLine = srSource.ReadLine
        While Not sLine Is Nothing
            ' Empty lines are dropped and are not copied to the target file.
            If sLine <> "" Then
                sItems = sLine.Split(vbTab)
                ' A row with too few columns is copied as it stands.
                If UBound(sItems) >= iSourceCol Then
                    If sItems(iSourceCol).IndexOf("@") >= 0 Then
                        ' The array element is passed ByRef, so the stripped text replaces the
                        ' column in place before the row is rebuilt below.
                        RemoveShortAtsFromText(sItems(iSourceCol), swAtList)
                        ' Rejoins the columns with tabs, so the row keeps its column count; only
                        ' the processed cell changes.
                        For iCol = 0 To UBound(sItems) - 1
                            swTarget.Write(sItems(iCol) & vbTab)
                        Next
                        swTarget.WriteLine(sItems(UBound(sItems)))
                    Else
                        swTarget.WriteLine(sLine)
                    End If
                Else
                    swTarget.WriteLine(sLine)
                End If
            End If
            sLine = srSource.ReadLine
        End While
        srSource.Close()
        swTarget.Close()
        swAtList.Close()
    End Sub

    Sub RemoveShortAtsFromText(ByRef sText As String, ByRef swAtList As System.IO.StreamWriter)
        ' look for @
        Dim lAtSignPos As Int32
        Dim lTest As Int32
        Dim sChar As String

        lAtSignPos = sText.IndexOf("@")
        ' Each pass removes at least the "@" it found, so the text gets shorter and the loop ends.
        While lAtSignPos >= 0

            ' The loop is always left through Exit Sub or Exit For, so the Int32.MaxValue bound is
            ' never reached.
            For lTest = lAtSignPos + 1 To Int32.MaxValue
                ' This happens only when the "@" is the last character, because the alphanumeric
                ' branch exits one step earlier. Only the bare "@" is cut off, and nothing is
                ' logged.
                If lTest = sText.Length Then
                    sText = sText.Substring(0, lTest - 1)
                    Exit Sub
                Else
                    sChar = sText.Substring(lTest, 1)
                    ' True for ASCII letters, digits and "_", which extend the @name; any other
                    ' character ends it.
                    If Not (((sChar < "a") OrElse (sChar > "z")) AndAlso
                                ((sChar < "A") OrElse (sChar > "Z")) AndAlso
                                ((sChar < "0") OrElse (sChar > "9"))) OrElse sChar = "_" Then
                        ' alphaNumeric sChar
                        If lTest >= (sText.Length - 1) Then
                            'End of string
                            If swAtList IsNot Nothing Then
                                ' The @name runs to the end of the text, so everything from the
                                ' "@" onward is logged and cut, and no further "@" can remain.
                                swAtList.WriteLine(sText.Substring(lAtSignPos))
                            End If
                            sText = sText.Substring(0, lAtSignPos)
                            Exit Sub
                        End If

                    Else
                        If swAtList IsNot Nothing Then
                            ' Logs from the "@" up to the ending character. Example: "x @ y" logs
                            ' just "@" and leaves "x  y", with two spaces.
                            swAtList.WriteLine(sText.Substring(lAtSignPos, lTest - lAtSignPos))
                        End If
                        sText = sText.Substring(0, lAtSignPos) & sText.Substring(lTest)
                        Exit For
                    End If

                End If

            Next
            ' Searches again from the start of the shortened text for the next "@".
            lAtSignPos = sText.IndexOf("@")
        End While

    End Sub
    ''' <summary>
    ''' Asks for the tweet file, text column, lower-case choice, stopword file and output name, then
    ''' runs RemoveStopwordsFromCol. Cancelling any dialog stops before any file is written.
    ''' </summary>
    Private Sub mnuRemoveStopwords_Click(sender As Object, e As EventArgs) Handles mnuRemoveStopwords.Click
        Dim iResponse As MsgBoxResult
        Dim sColHeaders() As String = Nothing
        Dim sCh As String
        Dim sStopwordsFile As String
        Dim iCol As Int32
        Dim bConvertToLowerCase As Boolean = False

        ofdOpenFile.Title = "Select file of tweets"
        ofdOpenFile.InitialDirectory = sgDataFolder
        If ofdOpenFile.ShowDialog <> DialogResult.OK Then Exit Sub
        Dim sFilename As String = ofdOpenFile.FileName

        sCh = "Which column contains the text (enter 1 if no columns in file)"
        ' Val returns 0 for a cancelled or non-numeric answer, so the check below then exits.
        iCol = Val(InputBox(sCh & s_ListColumnHeaders(sFilename, sColHeaders), , "4"))
        If iCol < 1 Then Exit Sub

        ' Lower case is applied to both the stopwords and the texts, because the later Replace
        ' matching is case-sensitive.
        iResponse = MsgBox("Convert all tweets to lower case? This is normally necessary because stopword matching is case sensitive", MsgBoxStyle.YesNo)
        If iResponse = MsgBoxResult.Yes Then bConvertToLowerCase = True

        ofdOpenFile.Title = "Select file containing the stopwords to remove, one stopword per line"
        If ofdOpenFile.ShowDialog <> DialogResult.OK Then Exit Sub
        sStopwordsFile = ofdOpenFile.FileName

        sfdSaveFile.FileName = s_ChopFileNameExtension(sFilename) & "_NoStopwords.txt"
        sfdSaveFile.Title = "Name for the results file."
        sfdSaveFile.InitialDirectory = sgDataFolder
        If sfdSaveFile.ShowDialog <> DialogResult.OK Then Exit Sub

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor
        RemoveStopwordsFromCol(sFilename, iCol, bConvertToLowerCase, sStopwordsFile, sfdSaveFile.FileName)
        Me.Text = Application.ProductName
        Me.Cursor = Cursors.Default
        MsgBox("Finished! Results in " & sfdSaveFile.FileName)

    End Sub
    ''' <summary>
    ''' Builds a numbered list of the tab-separated headers on the file's first line for use in
    ''' column prompts, and returns the split headers through sColHeaders. If the first line is
    ''' empty or the file is empty, sReport stays unassigned and Nothing is returned, which adds no
    ''' text when concatenated.
    ''' </summary>
    Private Function s_ListColumnHeaders(ByRef sFilename As String, Optional ByRef sColHeaders() As String = Nothing) As String
        Dim srText As IO.StreamReader
        Dim sLine As String
        Dim iCol As Int32
        Dim sReport As String


        srText = New IO.StreamReader(sFilename)
        sLine = srText.ReadLine
        ' The file is opened only to read its first line, and it is closed again below.
        If sLine <> "" Then
            sColHeaders = sLine.Split(vbTab)

            sReport = "1 " & s_ChopTextIfNecessary(sColHeaders(0), 16) 'NB Cols are labelled 1,2,3 etc not 0,1,2
            ' Columns 1 to 11 each get their own line. From column 12 on they are joined with "; "
            ' to keep the prompt short. Each header is cut to 16 characters.
            For iCol = 2 To UBound(sColHeaders) + 1
                If iCol < 12 Then
                    sReport = sReport & vbCrLf & iCol & " " & s_ChopTextIfNecessary(sColHeaders(iCol - 1), 16)
                Else
                    sReport = sReport & "; " & iCol & " " & s_ChopTextIfNecessary(sColHeaders(iCol - 1), 16)
                End If
                ' The exit comes after column 101 has been appended, so at most 101 headers are
                ' listed.
                If iCol > 100 Then Exit For
            Next
        End If
        srText.Close()
        Application.DoEvents()

        Return sReport

    End Function
    ''' <summary>
    ''' Returns at most the first iMaxLen characters of sText.
    ''' </summary>
    Public Function s_ChopTextIfNecessary(ByRef sText As String, ByVal iMaxLen As Int32) As String
        If sText.Length <= iMaxLen Then Return (sText)
        Return sText.Substring(0, iMaxLen)
    End Function
    ''' <summary>
    ''' Writes sSaveFileName as a copy of sInputFile with stopwords removed from the 1-based column
    ''' iTextCol. Lines without an inner tab are processed as a whole. The stopword arrays are sized
    ''' from the stopword file's line count before loading.
    ''' </summary>
    Sub RemoveStopwordsFromCol(ByRef sInputFile As String, ByVal iTextCol As Int32,
                                           ByVal bConvertToLowerCase As Boolean, ByRef sStopwordsFile As String,
                                           ByRef sSaveFileName As String)
        ' Adds one slot beyond the line count. The arrays below are declared with this upper
        ' bound, so each has iMaxStopWords + 1 elements.
        Dim iMaxStopWords As Int32 = i_CountLinesInFile(sStopwordsFile, False) + 1
        Dim sStopWord(iMaxStopWords) As String
        Dim iStopWordLessPtr(iMaxStopWords) As Int32
        Dim iStopWordMorePtr(iMaxStopWords) As Int32
        Dim iStopWordCount As Int32
        Dim sLine As String
        Dim sItems() As String
        Dim iCol As Int32

        ' Converts the 1-based column to a 0-based index.
        iTextCol -= 1

        Call LoadStopWords(sStopwordsFile, bConvertToLowerCase, sStopWord, iStopWordLessPtr, iStopWordMorePtr, iStopWordCount, iMaxStopWords)

        Dim srText As New IO.StreamReader(sInputFile)
        Dim swTarget As New System.IO.StreamWriter(sSaveFileName)
        Try

            sLine = srText.ReadLine
            While Not sLine Is Nothing
                If sLine <> "" Then
                    ' A tab after position 0 marks a delimited row. A line whose only tab is its
                    ' first character goes to the whole-line branch below.
                    If sLine.IndexOf(vbTab) > 0 Then
                        ' tab-delimitered
                        sItems = sLine.Split(vbTab)
                        If UBound(sItems) >= iTextCol Then
                            sItems(iTextCol) = s_RemoveStopwords(sItems(iTextCol), bConvertToLowerCase, sStopWord, iStopWordCount)

                        End If
                        ' Rejoins all columns with tabs. A row too short for the text column is
                        ' written back unchanged.
                        swTarget.Write(sItems(0))
                        For iCol = 1 To UBound(sItems)
                            swTarget.Write(vbTab & sItems(iCol))
                        Next
                        swTarget.WriteLine()
                    Else
                        swTarget.WriteLine(s_RemoveStopwords(sLine, bConvertToLowerCase, sStopWord, iStopWordCount))

                    End If
                End If
                sLine = srText.ReadLine
            End While
        Finally
            srText.Close()
            swTarget.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Removes whole-word stopwords by wrapping every word in pipes and deleting each "|stopword|"
    ''' match. Example with lower-casing: "The cat." becomes "|the| |cat|.||", then " |cat|.||"
    ''' after removing "|the|", then " cat." once the pipes go; the leading space stays. Empty or
    ''' Nothing input returns "".
    ''' </summary>
    Private Function s_RemoveStopwords(ByVal sText As String, ByVal bConvertToLowerCase As Boolean, ByRef sStopWord() As String, ByRef iStopWordCount As Int32) As String
        Dim iWord As Int32
        'if any stopword is removed then some spaces may be mangled - 
        ' so replace all spaces with |s| - then we can hunt for stopwords up & downstream of spaces
        If sText Is Nothing OrElse sText = "" Then Return ""
        If bConvertToLowerCase Then sText = sText.ToLower

        ' Space and the listed punctuation become "|x|", so each word sits between its own pipes.
        ' A stopword that contains a space can never match, because the text's spaces are now "|
        ' |".
        sText = "|" & sText & "|"
        If sText.IndexOf(" ") >= 0 Then sText = sText.Replace(" ", "| |")
        If sText.IndexOf(",") >= 0 Then sText = sText.Replace(",", "|,|")
        If sText.IndexOf(".") >= 0 Then sText = sText.Replace(".", "|.|")
        If sText.IndexOf(Chr(34)) >= 0 Then sText = sText.Replace(Chr(34), "|" & Chr(34) & "|")
        If sText.IndexOf(":") >= 0 Then sText = sText.Replace(":", "|:|")
        If sText.IndexOf(";") >= 0 Then sText = sText.Replace(";", "|;|")
        If sText.IndexOf("?") >= 0 Then sText = sText.Replace("?", "|?|")
        If sText.IndexOf("!") >= 0 Then sText = sText.Replace("!", "|!|")

        ' Goes through the stored stopwords from index 1 to iStopWordCount. Replace removes every
        ' non-overlapping match in one call.
        For iWord = 1 To iStopWordCount
            If sText.IndexOf(sStopWord(iWord)) >= 0 Then
                ' remove stopword
                sText = sText.Replace(sStopWord(iWord), "")
            End If
        Next
        ' remove the artificial separator pipe
        If sText.IndexOf("|") >= 0 Then sText = sText.Replace("|", "")
        ' remove the extra spaces
        If sText.IndexOf("    ") >= 0 Then sText = sText.Replace("    ", " ")
        ' Runs twice because one pass turns three spaces into two.
        If sText.IndexOf("  ") >= 0 Then sText = sText.Replace("  ", " ")
        If sText.IndexOf("  ") >= 0 Then sText = sText.Replace("  ", " ")

        Return sText

    End Function
    ''' <summary>
    ''' Reads the stopword file one term per line, trims it, optionally lower-cases it and wraps it
    ''' as "|term|" to match the padding in s_RemoveStopwords. Each term then goes to
    ''' Trie.i_GetTriePositionForString along with the caller's arrays and count.
    ''' </summary>
    Private Sub LoadStopWords(ByRef sStopwordsFile As String, ByVal bConvertToLowerCase As Boolean, ByRef sStopWord() As String,
                                           ByRef iStopWordLessPtr() As Int32, ByRef iStopWordMorePtr() As Int32,
                                           ByRef iStopWordCount As Int32, ByRef iMaxStopWords As Int32)
        ' stopwords might be "|word|" or else string may need padding as "|" & string & "|"
        Dim sLine As String

        Dim srText As New IO.StreamReader(sStopwordsFile)

        sLine = srText.ReadLine
        While sLine IsNot Nothing
            If sLine <> "" Then
                ' Trimming can leave an empty string, so emptiness is checked again after it.
                sLine = sLine.Trim
                If bConvertToLowerCase Then sLine = sLine.ToLower
                If sLine <> "" Then
                    Dim sTerm As String = "|" & sLine & "|"
                    Trie.i_GetTriePositionForString(sTerm, sStopWord, iStopWordLessPtr, iStopWordMorePtr, iStopWordCount, False)
                End If
            End If
            sLine = srText.ReadLine
        End While
        srText.Close()

    End Sub

    ''' <summary>
    ''' Opens the ConvertTextToNetwork form modally; this handler does no further work.
    ''' </summary>
    Private Sub mnuConvertColumnsOfTextIntoNetwork_Click(sender As Object, e As EventArgs) Handles mnuConvertColumnsOfTextIntoNetwork.Click
        Dim frmConvert As New ConvertTextToNetwork
        frmConvert.ShowDialog()
    End Sub

    ''' <summary>
    ''' Converts the chosen file to a Pajek network, using columns 1 and 2 as names and the chosen
    ''' column as the value. Output goes next to the input with ".net" added to its full name.
    ''' </summary>
    Private Sub mnuConvertColumnsToPajek_Click(sender As Object, e As EventArgs) Handles mnuConvertColumnsToPajek.Click
        Dim iCol As Int32
        ofdOpenFile.Title = "Select text file containing two text/name columns (cols 1 and 2) then a number column (any col)"
        If ofdOpenFile.ShowDialog = DialogResult.OK Then
            iCol = Val(InputBox("Which column contains the data? The value must be at least 3 (for the 3rd column)", , "3"))
            ' Only columns 3 and above are accepted, so the value column cannot be one of the two
            ' name columns.
            If iCol > 2 Then
                Call Matrices.ConvertColumnsToPajek(ofdOpenFile.FileName, iCol, ofdOpenFile.FileName & ".net")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits a tweet file into a file without retweets and a file of retweets only, using two save
    ''' dialogs. The second dialog's default name is built from the first chosen name.
    ''' </summary>
    Private Sub mnuRemoveRetweets_Click(sender As Object, e As EventArgs) Handles mnuRemoveRetweets.Click
        Dim sCh As String
        Dim iColToProcess As Int32
        Dim sSaveFileName As String
        Dim sColHeaders() As String = Nothing

        ofdOpenFile.Title = "Select file of tweets"
        ofdOpenFile.InitialDirectory = sgDataFolder
        If ofdOpenFile.ShowDialog <> DialogResult.OK Then Exit Sub

        sCh = "Which column contains the texts to be filtered to remove retweets?" & vbCrLf
        iColToProcess = Val(InputBox(sCh & s_ListColumnHeaders(ofdOpenFile.FileName, sColHeaders), , "4"))

        If iColToProcess < 1 Then Exit Sub

        sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & " noRetweets.txt"
        sfdSaveFile.InitialDirectory = sgDataFolder
        sfdSaveFile.Title = "Name for the results file."
        If sfdSaveFile.ShowDialog <> DialogResult.OK Then Exit Sub
        sSaveFileName = sfdSaveFile.FileName

        sfdSaveFile.FileName = s_ChopFileNameExtension(sSaveFileName) & " Retweets only.txt"
        sfdSaveFile.Title = "Name for the file of removed retweets."
        If sfdSaveFile.ShowDialog <> DialogResult.OK Then Exit Sub

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor
        ' After the second dialog, sfdSaveFile.FileName holds the retweet file name.
        RemoveRetweetsFromCol(ofdOpenFile.FileName, iColToProcess, sSaveFileName, sfdSaveFile.FileName)
        Me.Text = Application.ProductName
        Me.Cursor = Cursors.Default
        Beep()

    End Sub
    ''' <summary>
    ''' Sends each line to sRetweetFile if the chosen column starts with "rt" in any case, and to
    ''' sTargetFile otherwise. Short rows stay in the target. Empty lines are dropped.
    ''' </summary>
    Sub RemoveRetweetsFromCol(ByRef sSourceFile As String, ByVal iSourceCol As Int32, ByVal sTargetFile As String, ByVal sRetweetFile As String)

        iSourceCol -= 1
        Dim srSource As System.IO.StreamReader
        Dim swTarget As System.IO.StreamWriter
        Dim swRtList As System.IO.StreamWriter
        Dim sLine As String
        Dim sItems() As String

        srSource = New System.IO.StreamReader(sSourceFile)
        swTarget = New System.IO.StreamWriter(sTargetFile)
        swRtList = New System.IO.StreamWriter(sRetweetFile)

        ' The first line is treated as a header and written to both files, so each output keeps
        ' the column names.
        sLine = srSource.ReadLine
        If sLine IsNot Nothing Then
            swTarget.WriteLine(sLine)
            swRtList.WriteLine(sLine)
            sLine = srSource.ReadLine
        End If
        While Not sLine Is Nothing
            If sLine <> "" Then

                sItems = sLine.Split(vbTab)
                If UBound(sItems) >= iSourceCol Then
                    ' Only a match at position 0 counts. For example, "RT @bob hi" goes to the
                    ' retweet file, while "great" (with "rt" at position 2) stays.
                    If sItems(iSourceCol).ToLower.IndexOf("rt") = 0 Then
                        swRtList.WriteLine(sLine)
                    Else

                        swTarget.WriteLine(sLine)
                    End If
                Else

                    swTarget.WriteLine(sLine)
                End If
            End If
            sLine = srSource.ReadLine
        End While
        srSource.Close()
        swTarget.Close()
        swRtList.Close()
    End Sub

    Private Sub mnuRemoveTweetsSentViaAtUsers_Click(sender As Object, e As EventArgs) Handles mnuRemoveTweetsSentViaAtUsers.Click
        Dim sCh As String
        Dim iColToProcess As Int32
        Dim sSaveFileName As String
        Dim sColHeaders() As String = Nothing

        ofdOpenFile.Title = "Select file of tweets"
        ofdOpenFile.InitialDirectory = sgDataFolder
        If ofdOpenFile.ShowDialog <> DialogResult.OK Then Exit Sub

        sCh = "Which column contains the texts to be filtered to remove tweets sent via @Users?" & vbCrLf
        iColToProcess = Val(InputBox(sCh & s_ListColumnHeaders(ofdOpenFile.FileName, sColHeaders), , "4"))
        If iColToProcess < 1 Then Exit Sub

        sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & " noViaAt.txt"
        sfdSaveFile.InitialDirectory = sgDataFolder
        sfdSaveFile.Title = "Enter a name for the results file."
        If sfdSaveFile.ShowDialog <> DialogResult.OK Then Exit Sub
        sSaveFileName = sfdSaveFile.FileName

        sfdSaveFile.FileName = s_ChopFileNameExtension(sSaveFileName) & " ViaAt User list [not data file].txt"
        sfdSaveFile.Title = "Enter a name for the file of removed via @ tweets."
        If sfdSaveFile.ShowDialog <> DialogResult.OK Then Exit Sub

        Me.Text = "Working..."
        Me.Cursor = Cursors.WaitCursor
        RemoveViaAtTweetsFromCol(ofdOpenFile.FileName, iColToProcess, sSaveFileName, sfdSaveFile.FileName)
        Me.Text = Application.ProductName
        Me.Cursor = Cursors.Default
        Beep()

    End Sub
    ''' <summary>
    ''' Moves each line whose chosen column contains "via @" in any case to sRetweetFile, and writes
    ''' all other lines and short rows to sTargetFile. Empty lines are dropped.
    ''' </summary>
    Sub RemoveViaAtTweetsFromCol(ByRef sSourceFile As String, ByVal iSourceCol As Int32,
                                 ByVal sTargetFile As String, ByVal sRetweetFile As String)

        iSourceCol -= 1
        Dim srSource As System.IO.StreamReader
        Dim swTarget As System.IO.StreamWriter
        Dim swRtList As System.IO.StreamWriter
        Dim sLine As String
        Dim sItems() As String

        srSource = New System.IO.StreamReader(sSourceFile)
        swTarget = New System.IO.StreamWriter(sTargetFile)
        swRtList = New System.IO.StreamWriter(sRetweetFile)

        ' No header line is handled separately here, so a header without "via @" goes to the
        ' target file only.
        sLine = srSource.ReadLine
        While Not sLine Is Nothing
            If sLine <> "" Then

                sItems = sLine.Split(vbTab)
                If UBound(sItems) >= iSourceCol Then
                    ' test for "via @" which is automatically inserted by Twitter when a user replies to a Tweet rather than using @replies.
                    If sItems(iSourceCol).ToLower.IndexOf("via @") >= 0 Then
                        swRtList.WriteLine(sLine)
                    Else

                        swTarget.WriteLine(sLine)
                    End If
                Else

                    swTarget.WriteLine(sLine)
                End If
            End If
            sLine = srSource.ReadLine
        End While
        srSource.Close()
        swTarget.Close()
        swRtList.Close()
    End Sub

    ''' <summary>
    ''' Creates a new project folder under sgRSSDataFolder and converts a chosen tweet file into it
    ''' with fixed source column positions and optional duplicate filtering.
    ''' </summary>
    Private Sub mnuMakeNewProject_Click(sender As Object, e As EventArgs) Handles mnuMakeNewProject.Click
        Dim sSourceFile As String
        Dim sChangesMade As String = ""
        Dim sNewProject As String = ""

        ofdOpenFile.Title = "Select file of tweets to create a new project from"
        ofdOpenFile.InitialDirectory = sgDataFolder
        ' Preselects the default tweet file when it exists; otherwise it only warns and still lets
        ' the user pick a file.
        If IO.File.Exists(sgDataFolder & "\TwitterSearches_Tweets.txt") Then
            ofdOpenFile.FileName = sgDataFolder & "\TwitterSearches_Tweets.txt"
        Else
            MsgBox("You will need to select a file containing a list of tweets as saved by Mozdeh or Webometric Analyst (I can't find it).")
        End If

        If ofdOpenFile.ShowDialog <> DialogResult.OK Then Exit Sub

        sSourceFile = ofdOpenFile.FileName
        Dim iOrigColDate As Int32 = 0
        Dim iOrigColTime As Int32 = 7
        Dim iOrigColTweetID As Int32 = 2
        Dim iOrigColAuthorID As Int32 = 3
        Dim iOrigColAuthorScreenName As Int32 = 8
        Dim iOrigColText As Int32 = 10
        Dim bFilterSQIRTDuplicates As Boolean = False
        Dim bFilterSQIRTDuplicatesWithDuplicateTweetersAlso As Boolean = False
        Dim bOrderByDate As Boolean = True

        ' The second question is asked only when the first is answered No, so at most one of the
        ' two filters is switched on.
        If MsgBox("Filter out duplicate tweets with identical text? This would include retweets?" & vbCrLf & "[Recommended answer: NO]" & vbCrLf & "Note that YES may crash the program for big files > 100Mb", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bFilterSQIRTDuplicates = True
        ElseIf MsgBox("Filter out duplicate tweets with identical text AND from same tweeter? This would include retweets?" & vbCrLf & "[Recommended answer: YES if multiple queries used to gather data, otherwise NO]" & vbCrLf & "Note that YES may crash the program for big files > 100Mb", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bFilterSQIRTDuplicatesWithDuplicateTweetersAlso = True
        End If

        While True
            sNewProject = InputBox("Enter name for the new project - alphanumeric characters and spaces only; please don't use a previously-used project name", , sgActiveProject.TrimEnd("\"c, "/"c) & " modified")
            If sNewProject = "" Then Exit Sub
            ' Backslashes become spaces so the name stays a single folder under sgRSSDataFolder.
            sNewProject = sNewProject.Replace("\", " ")
            Try
                ' Apart from a cancelled prompt, the loop only ends once a new folder has been
                ' created. An existing name asks again.
                If IO.Directory.Exists(sgRSSDataFolder & "\" & sNewProject) Then
                    MsgBox("Sorry, that project already exists: " & sNewProject)
                Else
                    IO.Directory.CreateDirectory(sgRSSDataFolder & "\" & sNewProject)
                    Exit While
                End If

            Catch ex As Exception
                MsgBox("Sorry, that project name isn't allowed: " & sNewProject & vbCrLf & vbCrLf & ex.Message)

            End Try
        End While

        ' The two filter flags are passed with the "also same tweeter" flag first, so swapping
        ' them would change which filter is applied.
        twitterMonitor.ConvertTwitterFileToMozdehFormatUTF8(sSourceFile, "", sChangesMade, iOrigColAuthorScreenName, iOrigColDate,
                                           iOrigColTime, iOrigColAuthorID, iOrigColTweetID, iOrigColText,
                                           sgRSSDataFolder & "\" & sNewProject, bFilterSQIRTDuplicatesWithDuplicateTweetersAlso, bFilterSQIRTDuplicates,
                                           bOrderByDate, False, False, Me)

        MsgBox("The new project has now been created. Next time you start Mozdeh you will see it in the list of available projects.")

    End Sub

    ''' <summary>
    ''' Asks for the file, column, output name and short-URL prefixes, then runs s_ExpandShortURLs
    ''' with a 200 ms delay and service 0. Failures go to a "_fail" file named after the results
    ''' file.
    ''' </summary>
    Private Sub mnuExpandShortURLs_Click(sender As Object, e As EventArgs) Handles mnuExpandShortURLs.Click
        Dim sCh As String
        Dim iColToProcess As Int32
        Dim sColHeaders() As String = Nothing
        Dim iMillisecsDelay As Int32
        Dim sShortURLFormats As String
        Dim iService As Int32
        Dim sResponse As String

        ofdOpenFile.Title = "Select file of tweets"
        ofdOpenFile.InitialDirectory = sgDataFolder
        If ofdOpenFile.ShowDialog <> DialogResult.OK Then Exit Sub

        sCh = "Which column contains the texts to be filtered to expand short URLs?" & vbCrLf
        iColToProcess = Val(InputBox(sCh & s_ListColumnHeaders(ofdOpenFile.FileName, sColHeaders), , "4"))
        If iColToProcess < 1 Then Exit Sub

        sfdSaveFile.FileName = s_ChopFileNameExtension(ofdOpenFile.FileName) & " LongURLs.txt"
        sfdSaveFile.InitialDirectory = sgDataFolder
        sfdSaveFile.Title = "Enter a name for the results file."
        If sfdSaveFile.ShowDialog <> DialogResult.OK Then Exit Sub

        sShortURLFormats = InputBox("Enter list of short URL formats with | between each one, and no spaces anywhere", , "http://bit.ly/|http://t.co/")

        iMillisecsDelay = 200
        iService = 0
        LookBusy("Working")

        ' Passes the column as a 0-based index; a negative value would make s_ExpandShortURLs
        ' search the whole line instead.
        sResponse = s_ExpandShortURLs(ofdOpenFile.FileName, sShortURLFormats, iMillisecsDelay, iService, sfdSaveFile.FileName, s_ChopFileNameExtension(sfdSaveFile.FileName) & "_fail [not data file].txt", iColToProcess - 1)
        LookReady(sResponse & vbCrLf & vbCrLf & "This does not affect the currently loaded project. To see the full URLs in a new project, use the Import Data wizard with a new project",
                  "Finished Expand short URLs service " & iService & "! " & Me.Text)

    End Sub

    ''' <summary>
    ''' Replaces short URLs in each line with their expanded forms and writes the lines to
    ''' sResultsFileName. Each short URL that could not be expanded, and each line with none, is
    ''' logged to sFailFileName. Returns a summary of the converted and failed counts.
    ''' </summary>
    Private Function s_ExpandShortURLs(ByRef sInputFileName As String, ByRef sShortURLFormats As String,
                                     ByVal iMillisecsDelay As Int32, ByVal iService As Int32,
                                     ByRef sResultsFileName As String, ByRef sFailFileName As String, Optional ByVal iColToProcess As Int32 = -1) As String
        ' Holds the short URLs found in one line, filled by GetUniqueShortURLsFromText and read
        ' from index 1 up to iShortURLCount.
        Dim sShortURL(1000) As String
        Dim sLongURL As String
        Dim iTotalLines As Int32 = i_CountLinesInFile(sInputFileName, False)
        Dim iLinesProcessed As Int32
        Dim iShortURLIndex As Int32
        Dim iShortURLCount As Int32
        Dim iConverted As Int32
        Dim iFail As Int32

        ' get list of short URL formats
        Dim sValidFormats() As String = sShortURLFormats.Split("|"c)

        Application.DoEvents()
        Dim srText As IO.StreamReader
        Dim swResults As IO.StreamWriter
        Dim swFail As IO.StreamWriter
        Dim sLine As String
        Dim sCols() As String


        swResults = New System.IO.StreamWriter(sResultsFileName)
        swFail = New System.IO.StreamWriter(sFailFileName)
        Application.DoEvents()

        srText = New IO.StreamReader(sInputFileName)
        sLine = srText.ReadLine

        iConverted = 0

        If sLine IsNot Nothing Then
            If sLine.IndexOf("http://") < 0 Then
                'must be ColumnHeaders

                swResults.WriteLine(sLine)
                sLine = srText.ReadLine

            End If
        End If

        While Not sLine Is Nothing
            If sLine <> "" Then
                iLinesProcessed += 1
                LookBusy(iLinesProcessed & "/" & iTotalLines & " lines processed, " & iConverted & " URLs converted and " & iFail & " URLs not converted or lines with no URLs")
                ' In column mode only that cell is searched for URLs. A row too short for the
                ' column counts as having no URLs.
                If iColToProcess >= 0 Then
                    ' if iColtoProcess >= 0 then the input file is tab delimitered
                    sCols = sLine.Split(vbTab)
                    If UBound(sCols) >= iColToProcess Then
                        GetUniqueShortURLsFromText(sCols(iColToProcess), sValidFormats, sShortURL, iShortURLCount)
                    Else
                        iShortURLCount = 0
                    End If

                Else
                    GetUniqueShortURLsFromText(sLine, sValidFormats, sShortURL, iShortURLCount)
                End If

                For iShortURLIndex = 1 To iShortURLCount

                    LookBusy(sShortURL(iShortURLIndex) & " " & iLinesProcessed & "/" & iTotalLines & " lines processed, " & iConverted & " URLs converted and " & iFail & " URLs not converted or lines with no URLs")

                    ' converts short to long URL where the short URLs are found
                    sLongURL = s_ConvertShortURL(sShortURL(iShortURLIndex), iMillisecsDelay, iService)
                    If sLongURL <> "" Then
                        ' replace short with long
                        sLine = sLine.Replace(sShortURL(iShortURLIndex), sLongURL)
                        iConverted += 1

                    Else
                        swFail.WriteLine(sShortURL(iShortURLIndex) & vbTab & sLine)
                        iFail += 1
                    End If
                Next
                swResults.WriteLine(sLine)
                ' A line with no short URLs is still written to the results, but it is also logged
                ' and counted as a failure.
                If iShortURLCount = 0 Then
                    swFail.WriteLine("0 URLs" & vbTab & sLine)
                    iFail += 1
                End If
            End If
            sLine = srText.ReadLine
        End While
        srText.Close()
        swResults.Close()
        swFail.Close()
        ' iFail counts both failed URLs and lines without URLs, so it can be higher than the
        ' number of failed conversions.
        Return iConverted & " URLs converted and " & iFail & " not converted"
    End Function

End Class
