' Runs batch operations on the active project's data from a child window of the main MDI form:
' marking listed words in a saved web page, building new projects from chosen feeds or from items
' with enough words, counting items and words, repairing item IDs, and running a Boolean search.
' Each click handler reads its inputs from text boxes, check boxes and file dialogs, shows a busy
' caption and wait cursor, calls a shared routine, then puts the caption and cursor back. The web
' page marking is done in this file: AnnotateWordsInWebPage loads and sorts the word list, and
' AnnotateWordsInPage makes one pass over the page, wrapping matches and counting them into an
' array that the caller reports. The handlers share the lazily created default form instance and
' the global data folder and active project paths.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Reflection
Imports System.Text
Imports VB = Microsoft.VisualBasic
Friend Class frmVariousFeedOperations
	Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        ' A new form becomes the default instance only while DefInstance is building one, or when
        ' this form type declares the program's entry point; any other instance created later
        ' stays separate.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Reflection failures here are swallowed, so a form that cannot be checked simply
                ' does not become the default instance.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Attaching to the main MDI window and showing both windows happens in the constructor, so
        ' creating the form through DefInstance is enough to display it.
        Me.MdiParent = mdiMain.DefInstance
        mdiMain.DefInstance.Show()
        Me.Show()
    End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmVariousFeedOperations
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmVariousFeedOperations
		Get
			' A disposed default instance is replaced too, so a closed window is rebuilt rather
			' than reused. The flag is set only around the constructor call so that the
			' constructor stores itself as the default.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmVariousFeedOperations
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmVariousFeedOperations)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 

    Private Sub cmdAnnotateWordsInWebPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnnotateWordsInWebPage.Click

        Dim sWordListFileName As String
        Dim iWordColumn As Integer
        Dim sWebPageFileName As String

        ' The text box holds a 1-based column number, but Split arrays are 0-based, so typing 2
        ' gives index 1.
        iWordColumn = Val(txtWordColumn.Text) - 1
        ofdOpenFile.Title = "Select the file with the words in column " & Format(iWordColumn + 1, "")
        If ofdOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sWordListFileName = ofdOpenFile.FileName
            ofdOpenFile.Title = "Select the **web page file**"
            If ofdOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                sWebPageFileName = ofdOpenFile.FileName
                Me.Text = "Working..."
                Cursor = Cursors.WaitCursor
                AnnotateWordsInWebPage(sWordListFileName, iWordColumn, sWebPageFileName)
                Me.Text = Assembly.GetExecutingAssembly.GetName.Name
                Cursor = Cursors.Default

            Else
                ' user cancelled
            End If
        Else
            ' user cancelled
        End If

    End Sub
    Public Sub AnnotateWordsInWebPage(ByRef sWordListFileName As String, ByRef iWordCol As Integer, ByRef sWebPageFileName As String)
        Dim iWordCount As Integer
        Dim sWordList() As String
        Dim sTabbed() As String
        Dim sLine As String
        Dim i As Integer
        Dim iWordIndexes() As Integer, iWordsSortedToNormal() As Integer, iWordFreq() As Integer
        Dim sWebPage As String

        ' The arrays are sized from the line count and filled from index 1, so index 0 stays
        ' unused and the header line's slot is spare.
        iWordCount = i_CountLinesInFile(sWordListFileName, False)
        ReDim sWordList(iWordCount), iWordFreq(iWordCount), iWordsSortedToNormal(iWordCount)
        iWordCount = 0
        FileOpen(1, sWordListFileName, OpenMode.Input)
        Try
            ' The first line is read and discarded as a header, so the word list file must have
            ' one.
            sLine = LineInput(1) ' first line skipped
            While Not EOF(1)
                sLine = LineInput(1)
                sTabbed = Split(sLine, vbTab)
                iWordCount = iWordCount + 1
                ' A line with fewer tab-separated fields than the chosen column makes this index
                ' fail.
                sWordList(iWordCount) = sTabbed(iWordCol)
                ' Each entry starts as its own line number, so after the sort this array tells
                ' which original line sits at each sorted position.
                iWordsSortedToNormal(iWordCount) = iWordCount
            End While
        Finally
            FileClose(1)
        End Try

        QuickSortStringsWithNumbers(sWordList, iWordsSortedToNormal, 1, iWordCount) ' sort words alphabetically

        PermutationInverse(iWordsSortedToNormal, iWordIndexes, iWordCount) ' create the rank array (array element = original line number of this rank)

        FileOpen(1, sWebPageFileName, OpenMode.Binary)

        ' The string is pre-filled with as many spaces as the file has bytes, so FileGet reads the
        ' whole file into it in one call.
        sWebPage = Space(CInt(LOF(1)))
        FileGet(1, sWebPage)
        FileClose(1)

        ' File number 2 is opened and closed inside this call, which must finish before number 2
        ' is reused below for the text report. Hit counts come back in iWordFreq, indexed by
        ' sorted position.
        AnnotateWordsInPage(sWordList, iWordCount, sWebPage, "<span style=""background-color: rgb(255, 204, 153);"">", "</span>", sWebPageFileName & ".annotated.html", iWordFreq)

        FileOpen(2, sWebPageFileName & ".annotated.txt", OpenMode.Output)
        PrintLine(2, "Word" & vbTab & "Times found in page")
        For i = 1 To iWordCount
            ' The word list and the counts are both indexed by sorted position, so looking both up
            ' through iWordIndexes(i) pairs each word with its own count.
            PrintLine(2, sWordList(iWordIndexes(i)) & vbTab & Format(iWordFreq(iWordIndexes(i)), ""))
        Next i
        FileClose(2)

    End Sub

    ''' <summary>
    ''' Copies sHTML to the output file, wrapping every whole word from the body that is found in
    ''' the sorted list with sBefore and sAfter, and adding one to that word's iWordFreq slot.
    ''' iPosPreviousHTMLTag always marks the last character already written, so the text between it
    ''' and the current position is the word still being built up.
    ''' </summary>
    Private Sub AnnotateWordsInPage(ByRef sWordListSorted() As String, ByRef iWordCount As Integer, ByRef sHTML As String, ByRef sBefore As String, ByRef sAfter As String, ByRef sOutputFileName As String, ByRef iWordFreq() As Integer)
        Dim iLenHTML As Integer
        Dim i As Integer
        Dim iWordInd As Integer
        Dim sWordF As String
        Dim sLowWordF As String
        Dim sLowHTML As String
        Dim sC As String
        Dim iBodyPos As Integer
        Dim iPos As Integer
        Dim iPosPreviousHTMLTag As Integer

        iLenHTML = Len(sHTML)
        sLowHTML = LCase(sHTML)

        ' The search uses the lowercased copy so that <BODY> is found too; positions match the
        ' original because LCase keeps the length.
        iBodyPos = InStr(sLowHTML, "<body") ' ignore head contents and rubbish at start of page

        FileOpen(2, sOutputFileName, OpenMode.Output)

        If iBodyPos > 0 Then
            Print(2, Mid(sHTML, 1, iBodyPos - 1))
            ' When there is no body tag, the marker keeps its default of 0 and the scan starts at
            ' the first character.
            iPosPreviousHTMLTag = iBodyPos - 1
        Else
            iBodyPos = 1
        End If

        For i = iBodyPos To iLenHTML ' cycle through whole file
            sC = Mid(sLowHTML, i, 1)

            '20100315 - now check for hyphens in words (only word chars (most used first) else pass): 
            Select Case sC
                ' Letters, digits and hyphens in the lowercased text extend the current word, so
                ' "e-mail" stays one word. Any other character ends it.
                Case "a" To "z", "-", "0" To "9"
                    ' still inside a word
                Case Else
                    ' With nothing pending, a tag is copied whole and any other character is
                    ' copied alone.
                    If i = iPosPreviousHTMLTag + 1 Then ' no word waiting before this char
                        If sC = "<" Then ' aka start of tag
                            ' spool to end of tag
                            iPos = InStr(i + 1, sLowHTML, ">")
                            Print(2, Mid(sHTML, iPosPreviousHTMLTag + 1, iPos - iPosPreviousHTMLTag))
                            iPosPreviousHTMLTag = iPos
                            ' Changing the loop variable makes Next resume just after ">", so text
                            ' inside tags and their attributes is never matched. For example, a
                            ' "<p>" starting at 1 sets i to 3, and scanning resumes at 4.
                            i = iPos
                        Else
                            Print(2, Mid(sHTML, iPosPreviousHTMLTag + 1, 1))
                            iPosPreviousHTMLTag = i
                        End If
                    Else
                        ' The pending word is taken from the original text to keep its case in the
                        ' output. For "<p>cats</p>" with the tag at 1, the "<" at 8 gives
                        ' Mid(sHTML, 4, 4) = "cats".
                        sWordF = Mid(sHTML, iPosPreviousHTMLTag + 1, i - iPosPreviousHTMLTag - 1)
                        'sWordF now contains the whole plural so far
                        sLowWordF = LCase(sWordF)
                        ' Only the lookup key is lowercased and put through RemovePlurals. The
                        ' output keeps sWordF unchanged, so the list words are matched in their
                        ' reduced, lowercase form.
                        RemovePlurals(sLowWordF)
                        iWordInd = i_FindStringPositionInSortedArray(sLowWordF, sWordListSorted, 1, iWordCount)
                        If iWordInd > 0 Then ' found spike word
                            iWordFreq(iWordInd) += 1
                            ' The character that ended the word is written straight after the
                            ' closing markup, so it is never inside the highlight.
                            Print(2, sBefore & sWordF & sAfter & sC)
                        Else
                            Print(2, sWordF & sC)
                        End If
                        iPosPreviousHTMLTag = i
                        ' The "<" that ended a word has already been written, so this copies only
                        ' from the next character to ">". In the "cats" example that is Mid(sHTML,
                        ' 9, 3) = "/p>".
                        If sC = "<" Then
                            iPos = InStr(i + 1, sLowHTML, ">")
                            Print(2, Mid(sHTML, iPosPreviousHTMLTag + 1, iPos - iPosPreviousHTMLTag))
                            iPosPreviousHTMLTag = iPos
                            i = iPos
                        End If
                    End If
            End Select
        Next i
        ' This writes whatever follows the last written character. A word that runs to the very
        ' end of the text comes out here without a lookup.
        If iPosPreviousHTMLTag < iLenHTML Then
            Print(2, Mid(sHTML, iPosPreviousHTMLTag + 1))
        End If
        FileClose(2)

    End Sub

    Private Sub cmdConsolidateFeedIDs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConsolidateFeedIDs.Click
        ' Step #1 in merging the feeds into one project
        ' First ensure that there are no duplicate files or folders in the plain text folder
        ' Then create a new project from this project. By copying this project and selecting only those feeds with items in the Item and Feed IDs folder
        ' this will produce a consolidated project. After demanding this new project only those feeds with items will be included.
        ' NOTES
        ' After doing this, make sure you go through the files in the Monitoring/Current feed IDs folder and delete any that are not connected to a time series
        ' Ensure that you make the new project active once this is done
        If MsgBox("This may take a long time, several hours if you have a lot of data. Are you sure you want to do this?", vbYesNoCancel) = MsgBoxResult.Yes Then
            Dim sInactiveFileName As String
            Dim sNewProjectName As String

            Me.Text = "Working..."
            Cursor = Cursors.WaitCursor
            ' unless you have special reason, delete all the files in the Current feed ids folder first!! (or just move them)

            sInactiveFileName = sgRSSDataFolder & sgActiveProject & "inactiveFeeds.txt"
            SaveFileOFEmptyOrOldFeeds(sInactiveFileName, 0, 0)

            ' now make new project


            sNewProjectName = sgActiveProject.Substring(0, sgActiveProject.Length - 1) & ".ActiveFeeds"
            sInactiveFileName = sgRSSDataFolder & sgActiveProject & "inactiveFeeds.txt"
            ' The -1 arguments are the same value that a checked ignore-list box sends from the
            ' feed-list handler.
            CreateNewProjectFromSelectedFeeds(sInactiveFileName, -1, -1, sNewProjectName)

            Me.Text = Assembly.GetExecutingAssembly.GetName.Name
            Cursor = Cursors.Default
            MsgBox("New project created: " & sNewProjectName)
            End
        End If
    End Sub

    Private Sub cmdCountItemsByFeed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCountItemsByFeed.Click
        If MsgBox("This may take a long time, several hours if you have a lot of data. Are you sure you want to do this?", vbYesNoCancel) = MsgBoxResult.Yes Then
            sfdSaveFile.FileName = "ItemsByFeed.txt"
            sfdSaveFile.Title = "Type in a new file name for the results"
            If sfdSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> "" Then
                Me.Text = "Working..."
                Cursor = Cursors.WaitCursor
                GenerateItemsPerDayStatisticsForFeeds(sfdSaveFile.FileName, 0)
                Me.Text = Assembly.GetExecutingAssembly.GetName.Name
                Cursor = Cursors.Default
            Else
                ' This message also appears when the user just cancels the save dialog.
                MsgBox("You must enter a file name! Operation cancelled.")
            End If
        End If
    End Sub

    Private Sub cmdFixBadItemIDsInTimeSeriesFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFixBadItemIDsInTimeSeriesFile.Click
        Me.Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor show before the long call. The button stays disabled for
        ' the whole run, so it cannot be clicked again.
        Application.DoEvents()
        cmdFixBadItemIDsInTimeSeriesFile.Enabled = False
        FixBadItemIDsInTimeSeriesFile("")
        cmdFixBadItemIDsInTimeSeriesFile.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdMakeNewProjectWithoutBlankItems_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMakeNewProjectWithoutBlankItems.Click
        Dim iMinWordsNeeded As Integer
        iMinWordsNeeded = Val(txtMinWordsNeeded.Text)
        ' A minimum below 1 keeps every item, so the user is asked before making a copy with no
        ' effect.
        If iMinWordsNeeded < 1 Then
            If MsgBox("Must have at least 1 word as the minimum to keep otherwise the project is the same!" & vbCrLf & "CArry on anyway?", vbYesNoCancel) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        Dim i As Integer
        Dim iItemsKept As Integer
        Dim sNewProjectName As String
        Dim writer As System.IO.StreamWriter

        ' first measure the number of words in each item
        ' then create a new project with all the non-blank items in it
        ' then copy both the rssindex.txt file and the indexing options.txt file from the original project into the new project

        '20130430
        sNewProjectName = InputBox("Type in a name for the project to be built from the non-blank items", "Creating new project with just results of this search", sgActiveProject.Substring(0, sgActiveProject.Length - 1) & ".noblank")
        If sNewProjectName = "" Then
            Exit Sub
        End If
        ' A name ending in a backslash is trimmed before the existence check, so "X\" and "X" are
        ' treated as the same project.
        If sNewProjectName.LastIndexOf("\") = sNewProjectName.Length - 1 Then ' remove last backslash if there is one
            sNewProjectName = sNewProjectName.Substring(0, sNewProjectName.Length - 1)
        End If
        If System.IO.Directory.Exists(sgRSSDataFolder & sNewProjectName) Then
            MsgBox("Error! Project already exists!")
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        Text = "Loading item count per word"
        Application.DoEvents()

        Dim iWordCountPerItem() As Integer ' sets to 0 all items with less than the minimum words needed to keep
        ' The counts are read from the same file that the measure-words button suggests by
        ' default, so that step has to have been run first.
        LoadCountOfWordsPerItem(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\item word counts.dat", iWordCountPerItem, igLastFeedItemIDUsed)

        ' This turns the count array into a list of IDs: a kept item holds its own ID and a
        ' dropped item holds 0. With a minimum of 3 and counts 5, 0, 3 for items 1 to 3, the array
        ' becomes 1, 0, 3.
        For i = 1 To igLastFeedItemIDUsed
            If iWordCountPerItem(i) >= iMinWordsNeeded Then
                iWordCountPerItem(i) = i
            Else
                iWordCountPerItem(i) = 0
            End If

        Next i

        Text = "Making project"
        Application.DoEvents()

        ' iItemsKept starts at the total number of items. After the prune call it is used as the
        ' number of surviving IDs in positions 1 to iItemsKept.
        iItemsKept = igLastFeedItemIDUsed
        PruneZeroElementsOutOfArray(iWordCountPerItem, iItemsKept, False)
        System.IO.Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName)
        ' The separator is added back here so that every path below is built by plain joining.
        sNewProjectName = sNewProjectName & "\"
        ' rssindex.txt is copied without an existence check, unlike the two optional files below,
        ' so it must be present in the source project.
        System.IO.File.Copy(sgRSSDataFolder & sgActiveProject & "rssindex.txt", sgRSSDataFolder & sNewProjectName & "rssindex.txt")
        If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "indexing options.txt") Then
            System.IO.File.Copy(sgRSSDataFolder & sgActiveProject & "indexing options.txt", sgRSSDataFolder & sNewProjectName & "indexing options.txt")
        End If
        If System.IO.File.Exists(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt") Then
            System.IO.File.Copy(sgRSSDataFolder & sgActiveProject & "Banned TimeSeries.txt", sgRSSDataFolder & sNewProjectName & "Banned TimeSeries.txt")
        End If

        System.IO.Directory.CreateDirectory(sgRSSDataFolder & sNewProjectName & "time series plain text") ' create new folder in project

        writer = New System.IO.StreamWriter(sgRSSDataFolder & sNewProjectName & "about.txt", False, System.Text.Encoding.UTF8)
        writer.WriteLine("Made [" & s_Chop(sNewProjectName) & "] from [" & s_Chop(sgActiveProject) & "] from the" & Str(iItemsKept) & " non-blank items.")
        writer.Close()

        ' then use the rssindex file to print all these items to the date folders in the new project
        PrintAllItemsToDateFolders(iWordCountPerItem, 1, iItemsKept, sgRSSDataFolder & sNewProjectName & "time series plain text\")

        ' This marker file records that the kept item IDs have gaps. Its text says indexing the
        ' project will deal with it.
        writer = New System.IO.StreamWriter(sgRSSDataFolder & sNewProjectName & "item ids not consecutive.txt", False, System.Text.Encoding.UTF8)
        writer.WriteLine("The item IDs are not consecutive in this project. This will be rectified and this file deleted when the project is indexed.")
        writer.Close()

        Cursor = Cursors.Default
        Text = "Project made"
        Application.DoEvents()
        MsgBox("New project " & sNewProjectName & " built only containing items with >=" & iMinWordsNeeded & " word(s) from original project!" & _
                vbCrLf & "Close down Mozdeh and restart it to see the new project")
    End Sub

    Private Sub cmdMeasureWordsPerItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMeasureWordsPerItem.Click

        sfdSaveFile.Title = "Select the file for the results to be saved in."
        sfdSaveFile.FileName = "item word counts"
        ' The suggested folder and name match the word-count file that the no-blank project
        ' builder loads.
        sfdSaveFile.InitialDirectory = sgRSSDataFolder & sgActiveProject & "Item and Feed IDs"

        If sfdSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If sfdSaveFile.FileName <> "" Then
                cmdMeasureWordsPerItem.Enabled = False
                Cursor = Cursors.WaitCursor
                Me.Text = "Working..."
                Application.DoEvents()
                ' The form itself is passed to the counting routine along with the output file
                ' name.
                CountWordsPerItem(sfdSaveFile.FileName, Me)
                cmdMeasureWordsPerItem.Enabled = True
                Me.Text = "Finished!"
                Beep()
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub cmdProduceNewProjectFromFeedList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProduceNewProjectFromFeedList.Click
        Dim iIgnoreList As Integer
        ' With Option Strict Off, True stored in an Integer becomes -1, so a checked box sends -1
        ' and an unchecked one sends 0.
        If chkIgnoreList.Checked Then
            iIgnoreList = True
        End If

        If MsgBox("This may take a long time, hours if you have a lot of data. Are you sure you want to do this?", vbYesNoCancel) = MsgBoxResult.Yes Then
            ofdOpenFile.Title = "Select a file containing the IDs of the feeds to convert into a new project, one per line."
            If ofdOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso ofdOpenFile.FileName <> "" Then
                Me.Text = "Working..."
                Cursor = Cursors.WaitCursor
                CreateNewProjectFromSelectedFeeds(ofdOpenFile.FileName, iIgnoreList, 0, "")
                Me.Text = Assembly.GetExecutingAssembly.GetName.Name
                Cursor = Cursors.Default
            Else
                MsgBox("You must enter a file name! Operation cancelled.")
            End If
        End If
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        Cursor = Cursors.WaitCursor
        cmdSearch.Enabled = False
        Application.DoEvents()

        ' The search text is lowercased before the search. The original text is kept only for the
        ' window title.
        Dim sSearch As String = LCase(txtSearch.Text)
        Dim iRSSItemsIDsOfHits() As Integer
        Dim iHitCount As Integer
        Dim i As Integer

        Dim iFeedHitsByFeed() As Integer
        Dim sHitIDs As String
        Dim iFeedCount As Integer

        Dim iNumberOfItemsPerDayHit() As Integer
        Dim iItemCountOfHits As Integer

        GetArrayOfRSSItemsContainingBooleanString(sSearch, iRSSItemsIDsOfHits, iHitCount, iFeedHitsByFeed, iFeedCount, iItemCountOfHits, 0, Nothing)
        For i = 1 To iHitCount
            ' Str puts a space before each non-negative number, so IDs 4 and 17 build up " 4 17"
            ' without adding a separator.
            sHitIDs = sHitIDs & Str(iRSSItemsIDsOfHits(i))
        Next i
        ' The count shown in the title is iFeedCount, not iHitCount, and the ID list comes from
        ' the item IDs of the hits.
        Me.Text = txtSearch.Text & Str(iFeedCount) & " matches found (ID=" & sHitIDs & ")"

        Application.DoEvents()


        ReDim iNumberOfItemsPerDayHit(igFeedCount)

        If chkSaveToFile.Checked Then
            sfdSaveFile.Title = "Type in a new file name for the" & Str(iFeedCount) & " results"
            If sfdSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> "" Then
                ' Both outputs are named by adding text to the chosen name: ".txt" for the ID list
                ' and "feeds.txt", with no dot, for the item text.
                PrintListOfItemIDsToFile(iFeedHitsByFeed, iFeedCount, sfdSaveFile.FileName & ".txt", 0)
                PrintAllItemsText(iFeedHitsByFeed, iFeedCount, sfdSaveFile.FileName & "feeds.txt")
            Else
            End If
        End If

        If chkMakeTimeSeriesFilesFromItems.Checked Then
            sfdSaveFile.Title = "Type in an index file name in a new folder for the" & Str(iFeedCount) & " feed results time series"
            If sfdSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> "" Then

                ' A one-line index file holding the search and the result count is written next to
                ' the chosen name. The items are then printed into date folders under that file's
                ' folder.
                Dim writer As New System.IO.StreamWriter(sfdSaveFile.FileName & ".txt", False, System.Text.Encoding.UTF8)
                writer.WriteLine(sSearch & Str(iFeedCount) & " feeds")
                writer.Close()


                PrintAllItemsToDateFolders(iFeedHitsByFeed, 1, iFeedCount, s_GetFolderFromFileName(sfdSaveFile.FileName))
            Else
            End If
        End If

        ' Added 20100126 as this prevents indexing from ops
        If iFeedCount = 0 Then mdiMain.DefInstance.mnuBuildNewIndex.Enabled = False

        Cursor = Cursors.Default
        cmdSearch.Enabled = True

    End Sub

End Class
