' Handles the main MDI window's own events and a set of menu commands that maintain and report on
' the collected feed data. The commands cover saving matching vocabulary, renumbering feed IDs,
' counting items per feed per day and listing feeds that repeat identical posts. Click handlers
' collect choices through the shared ofdOpenFile, sfdSaveFile and fbdFolder dialogs and then call
' worker methods. The workers read and write shared globals such as sgVocab, igFeedCount and the
' time series file tables. Several handlers change a dialog's Filter or InitialDirectory, and
' later handlers inherit those settings unless they set their own. Load shows the search window
' docked to fill the frame, and MdiChildActivate keeps maximized children docked instead.
Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Cached word frequency window, created on first use and reused afterwards. The click handler
    ''' builds a fresh instance when setting MdiParent or showing it throws, as Show does on a form
    ''' that has been closed and disposed.
    ''' </summary>
    Private frmgWordFrequencyAnalysis As frmWordFrequencyAnalysis


    ''' <summary>
    ''' Under Mono a maximized child swaps this window's menu for a copy without the menus marked
    ''' MenuMerge.Remove (File, Analyse, Subprojects) that is never updated, so a child that opens
    ''' maximized fills the window docked instead, as the search window does.
    ''' </summary>
    Private Sub mdiMain_MdiChildActivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate
        If Me.ActiveMdiChild IsNot Nothing AndAlso Me.ActiveMdiChild.WindowState = FormWindowState.Maximized Then
            Me.ActiveMdiChild.WindowState = FormWindowState.Normal
            Me.ActiveMdiChild.Dock = DockStyle.Fill
        End If
    End Sub

    ''' <summary>
    ''' Only Yes ends the application, through End, which stops the process at once. It doesn't wait
    ''' for other forms to close normally. No and Cancel both cancel the close and leave the window
    ''' open.
    ''' </summary>
    Private Sub mdiMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sMessage As String

        sMessage = "Are you sure you want to close?"
        ' The unsaved-changes warning is added only while bgItemIsSpam refers to an array, meaning
        ' a spam list is in memory.
        If bgItemIsSpam IsNot Nothing Then
            sMessage &= vbCrLf & "Don't close if you have unsaved spam list changes!!"
        End If
        If (MsgBox(sMessage, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes) Then
            Application.DoEvents()
            Try
                End
            Catch refExc As Exception
                MsgBox("Error trying to close! System will now crash." & vbCrLf & refExc.Message)
                End
            End Try
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub mdiMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The caption is built once here from the current global day limits, so it shows the
        ' values in force when the window loaded.
        mnuSetMaxDaysBeforeAndAfterTodayToCollect.Text = "Alter max days before (" & igDaysBeforeFeedToCollect.ToString & ") and after (" & igDaysAfterFeedToCollect.ToString & ") today to collect/index"

        ' These four menu items are hidden at every start, whatever their designer setting.
        mnuAggregate.Visible = False
        mnuTest.Visible = False
        mnuSaveRssIndex.Visible = False
        mnuRenameVocabularyAndAllIndexFileExtensions.Visible = False

        Application.DoEvents()
        ' Each DoEvents lets the search window process pending messages before the next step. It
        ' ends up shown, in front and docked to fill the frame, matching how MdiChildActivate
        ' treats maximized children.
        frmSearch.DefInstance.Show()
        Application.DoEvents()
        frmSearch.DefInstance.BringToFront()
        Application.DoEvents()
        frmSearch.DefInstance.Dock = DockStyle.Fill
        Application.DoEvents()

        ' For a data source whose name contains "TripAdvisor", the time series graph is turned off
        ' both in the menu tick and in the search window's flag, so the two stay in step.
        If sgDataSource.IndexOf("TripAdvisor") >= 0 Then
            mnuShowTimeSeries.Checked = False
            frmSearch.DefInstance.bgShowTimeSeriesGraph = False
        End If

        ' The search is case-sensitive, so "witter" matches both "Twitter" and "twitter". Any
        ' other source gets a warning appended to the menu caption.
        If sgDataSource.IndexOf("witter") < 0 Then
            mnuGetCountriesOfUsers.Text &= " ***FOR TWITTER ONLY, DO NOT USE!!!***"
        End If

    End Sub

    Private Sub mnuSaveRssIndex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveRssIndex.Click
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        SaveFeedDataToFileAndBackup()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuSaveVocabMatchingSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveVocabMatchingSearch.Click
        Dim sSearch As String, iCount As Integer

        ' InputBox returns an empty string on Cancel as well as on empty input, so both abort
        ' before the save dialog opens.
        sSearch = InputBox("Enter first few letters of words to match", "Single word only", "a@")
        If sSearch = "" Then Exit Sub

        sfdSaveFile.Filter = "Text (*.txt)|*.txt"
        sfdSaveFile.InitialDirectory = sgReportsFolder
        sfdSaveFile.Title = "Enter file name for saved vocabulary"
        If sfdSaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Not sfdSaveFile.FileName = "" Then
                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()
                iCount = i_SaveVocabMatchingSearch(sSearch, sfdSaveFile.FileName)
                MsgBox(iCount & " words found and saved to " & sfdSaveFile.FileName)
                Me.Cursor = Cursors.Default
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes every vocabulary word that starts with sSearch as "word&lt;tab&gt;count" and returns
    ''' how many were written. It returns 0 without writing if the file can't be opened. The match
    ''' is an exact, case-sensitive prefix comparison over sgVocab(1) to sgVocab(igVocabTotalWords).
    ''' For example, with search "ab", the word "abc" is saved, while "a" and "xab" are not.
    ''' </summary>
    Public Function i_SaveVocabMatchingSearch(ByVal sSearch As String, ByVal sSaveFile As String) As Integer
        Dim iWord, iSearchLength As Integer, iCount As Integer
        Dim swrSaveData As System.IO.StreamWriter

        Try
            swrSaveData = New IO.StreamWriter(sSaveFile, False)
        Catch ExceptionErr As Exception
            MsgBox("Can't open file " & sSaveFile, , ExceptionErr.Message)
            Return 0
        End Try

        iSearchLength = sSearch.Length
        For iWord = 1 To igVocabTotalWords
            ' The length test keeps Substring from throwing on words shorter than the search text,
            ' such as "a" when searching "ab".
            If iSearchLength <= sgVocab(iWord).Length Then
                If sgVocab(iWord).Substring(0, iSearchLength) = sSearch Then
                    swrSaveData.WriteLine(sgVocab(iWord) & vbTab & igVocabCount(iWord))
                    iCount += 1
                End If
            End If
        Next
        swrSaveData.Close()
        Return iCount
    End Function

    Private Sub mnuLoadSentimentStrengths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadSentimentStrengths.Click

        ofdOpenFile.Filter = "Text (*.txt)|*.txt"
        ' The suggested file is sentiment.txt in the item and feed ID folder. The real-analysis
        ' flag is set only after LoadSentimentStrengths returns.
        ofdOpenFile.FileName = sgItemAndFeedIDFolder & "\sentiment.txt"
        ofdOpenFile.Title = "Select sentiment strength list"
        If ofdOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            LoadSentimentStrengths(ofdOpenFile.FileName)
            bgUseRealSentimentAnalysis = True
            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub mnuRenumberFeedIDsConsecutivePerFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenumberFeedIDsConsecutivePerFile.Click
        ofdOpenFile.Title = "Select a file in the folder where all files should have their feed IDs changed."
        ofdOpenFile.Filter = "XML (*.xml)|*.xml"
        ofdOpenFile.InitialDirectory = sgTimeSeriesDirectory
        If ofdOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ofdOpenFile.Filter = "Text (*.txt)|*.txt"
            ' The whole folder of the chosen file is processed, not just that file.
            Dim sFolder As String = s_FolderOfFile(ofdOpenFile.FileName)
            If MsgBox("Backup rssindex.txt and files in " & ofdOpenFile.FileName & " as they are about to be deleted or changed", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
            RenumberFeedIDsConsecutivePerFile(sFolder)
        End If
    End Sub
    ''' <summary>
    ''' Rewrites every .xml file in sFolder, replacing the ID in each item header with a new one
    ''' from i_GetTriePositionForInteger. That call is fed the value ExtractDataFromFeedItemHeading
    ''' returns in iCountry. For each file it also writes a "&lt;name&gt;.new-oldfeeds.txt" map with
    ''' one line per new ID, holding the new ID and the value stored at that index of
    ''' iOriginalFeedIDs. It then saves feed data and replaces rssindex.txt with placeholder rows,
    ''' one for each ID up to the largest per-file count.
    ''' </summary>
    Public Sub RenumberFeedIDsConsecutivePerFile(ByVal sFolder As String)
        Dim sFiles() As String, sFile As String
        Dim iMaxFeedID As Integer
        Dim iOriginalFeedIDs(), iFeedIDLessPtr() As Integer
        Dim iFeedIDMorePtr() As Integer
        Dim iFeedIDCount, iMaxFeedIDCount As Integer
        Dim iNewFeedID, iNewID As Integer
        Dim sFeedLine, sFeedURL As String
        Dim srdOriginal As System.IO.StreamReader
        Dim swrNew As System.IO.StreamWriter
        Dim dPostDate As Date
        Dim iLanguage, iCountry, iByteLength As Integer

        ' The three arrays start with room for 20000 entries and keep their capacity across files.
        ' iFeedIDCount is reset to 0 for each file, so numbering restarts in every file.
        iMaxFeedIDCount = 20000
        ReDim iOriginalFeedIDs(iMaxFeedIDCount)
        ReDim iFeedIDLessPtr(iMaxFeedIDCount)
        ReDim iFeedIDMorePtr(iMaxFeedIDCount)

        sFiles = System.IO.Directory.GetFiles(sFolder, "*.xml")

        For Each sFile In sFiles
            iFeedIDCount = 0
            Try
                ' Renaming the original to .temp first frees the original name for the writer, so
                ' the rewritten file takes its place.
                System.IO.File.Move(sFile, sFile & ".temp")
                Application.DoEvents()

                srdOriginal = New IO.StreamReader(sFile & ".temp")
                Application.DoEvents()
                swrNew = New System.IO.StreamWriter(sFile)
            Catch exErr As Exception
                ' Answering No skips this file and carries on with the next. Yes or Cancel ends
                ' the whole run, leaving files already processed in their rewritten form.
                If MsgBox("Error, give up? " & exErr.Message, MsgBoxStyle.YesNoCancel) = MsgBoxResult.No Then
                    Continue For
                Else
                    Exit Sub
                End If
            End Try

            sFeedLine = srdOriginal.ReadLine
            Do Until sFeedLine Is Nothing
                ' Only lines containing "<!--itemstart " are parsed and rewritten. Every other
                ' line is copied unchanged.
                If InStr(sFeedLine, "<!--itemstart ") > 0 Then
                    'assumes a feed header line format like this (code depends on this): <!--itemstart 12 a 1 2009.4.28.3.29-->

                    ExtractDataFromFeedItemHeading(sFeedLine, dPostDate, iLanguage, iCountry, iByteLength, False, sFeedURL, "")
                    ' Capacity doubles whenever the count reaches it, for example from 20000 to
                    ' 40000. ReDim Preserve keeps the entries already stored.
                    If iFeedIDCount = iMaxFeedIDCount Then
                        iMaxFeedIDCount *= 2
                        ReDim Preserve iOriginalFeedIDs(iMaxFeedIDCount)
                        ReDim Preserve iFeedIDLessPtr(iMaxFeedIDCount)
                        ReDim Preserve iFeedIDMorePtr(iMaxFeedIDCount)
                    End If

                    iNewFeedID = i_GetTriePositionForInteger(iCountry, iOriginalFeedIDs, iFeedIDLessPtr, iFeedIDMorePtr, iFeedIDCount, 0)
                    WriteDataToFeedItemHeading(swrNew, dPostDate, iLanguage, iNewFeedID, iByteLength, sFeedURL)
                Else
                    swrNew.WriteLine(sFeedLine)
                End If
                sFeedLine = srdOriginal.ReadLine
            Loop
            Try
                swrNew.Close()
                srdOriginal.Close()
                ' The .temp copy is deleted only after both streams are closed. The map lines read
                ' "newID<tab>originalID".
                System.IO.File.Delete(sFile & ".temp")
                swrNew = New System.IO.StreamWriter(s_ChopFileNameExtension(sFile) & ".new-oldfeeds.txt")
                For iNewID = 1 To iFeedIDCount
                    swrNew.WriteLine(iNewID & vbTab & iOriginalFeedIDs(iNewID))
                Next
                swrNew.Close()
            Catch exErr As Exception
                ' Answering No here goes on with the next steps for this file, including the
                ' maximum-count update below, instead of skipping it.
                If MsgBox("Error, give up? " & exErr.Message, MsgBoxStyle.YesNoCancel) = MsgBoxResult.No Then
                    'Continue
                Else
                    Exit Sub
                End If
            End Try
            ' iMaxFeedID keeps the largest per-file feed count. Files with 12 and 30 distinct
            ' feeds give 30, and that many rows are written to rssindex.txt.
            If iMaxFeedID < iFeedIDCount Then
                iMaxFeedID = iFeedIDCount
            End If
        Next
        SaveFeedDataToFileAndBackup()

        Try
            ' The old index is kept as rssindex_original.txt. Any failure of the move, such as
            ' that name already existing, is ignored and the new file is written anyway.
            System.IO.File.Move(sgRSSDataFolder & sgActiveProject & "rssindex.txt", sgRSSDataFolder & sgActiveProject & "rssindex_original.txt")
        Catch ex As Exception

        End Try
        Try
            swrNew = New System.IO.StreamWriter(sgRSSDataFolder & sgActiveProject & "rssindex.txt")
            For iNewID = 1 To iMaxFeedID
                ' Each placeholder row has the form "3<tab>URL<tab>60<tab>-<tab>-".
                swrNew.WriteLine(Format$(iNewID) & vbTab & "URL" & vbTab & "60" & vbTab & "-" & vbTab & "-")
            Next
            swrNew.Close()
        Catch ex As Exception
            MsgBox("Error saving rssindex.txt!" & ex.Message)
        End Try

        MsgBox("Finished! " & iMaxFeedID & " different feeds max per file")
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Dim sName As String
        ' Shows how d_GetDateFromFileName reads a file name in the year.month.day.hour.minute form
        ' given as the default.
        sName = InputBox("enter date", , "2010.2.20.03.30")
        MsgBox(Format$(d_GetDateFromFileName(sName), "General date"))
    End Sub


    Private Sub mnuSwapItemAndFeedIDs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSwapItemAndFeedIDs.Click
        ofdOpenFile.Title = "Select a file in the folder where all files should have their Item IDs swapped with their feed IDs."
        ofdOpenFile.Filter = "XML (*.xml)|*.xml"
        ofdOpenFile.InitialDirectory = sgTimeSeriesDirectory
        If ofdOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not ofdOpenFile.FileName = "" Then
                ofdOpenFile.Filter = "Text (*.txt)|*.txt"
                ' The folder passed on ends with a backslash, unlike the folder given to the feed
                ' ID renumbering.
                Dim sFolder As String = s_FolderOfFile(ofdOpenFile.FileName) & "\"
                If MsgBox("Please backup files in " & ofdOpenFile.FileName & " as they are about to be changed", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
                SwapItemAndFeedIDsInTimeSeriesFiles(sFolder)
            End If
        End If
    End Sub

    Private Sub mnuRenumberItemIDsConsecutivePerFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenumberItemIDsConsecutivePerFile.Click
        ofdOpenFile.Title = "Select a file in the folder where all files should have their Item IDs changed."
        ofdOpenFile.Filter = "XML (*.xml)|*.xml"
        ofdOpenFile.InitialDirectory = sgTimeSeriesDirectory
        If ofdOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not ofdOpenFile.FileName = "" Then
                ofdOpenFile.Filter = "Text (*.txt)|*.txt"
                Dim sFolder As String = s_FolderOfFile(ofdOpenFile.FileName) & "\"
                If MsgBox("Please backup files in " & sFolder & " as they are about to be changed", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
                MakeItemIDsConsecutiveInTimeSeriesFiles(sFolder)
            End If
        End If
    End Sub

    Private Sub mnuSaveAs64Bit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs64Bit.Click

        mnuSaveAs64Bit.Checked = Not mnuSaveAs64Bit.Checked
        ' bg32bit always holds the opposite of the menu tick.
        bg32bit = Not mnuSaveAs64Bit.Checked

    End Sub

    Private Sub mnuTestPageFileLoading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTestPageFileLoading.Click
        Dim sOrigFilter As String
        Dim pf As PagedFile
        Dim swrSaveData As IO.StreamWriter

        sOrigFilter = ofdOpenFile.Filter
        ofdOpenFile.Title = "Select a binary paged file"
        ofdOpenFile.Filter = "Binary (*.dat)|*.dat"
        ofdOpenFile.InitialDirectory = sgRSSDataFolder & sgActiveProject & "complete index"
        If ofdOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            pf = New PagedFile
            pf.b_LoadAllPageFileData(ofdOpenFile.FileName, True)
            ' Output goes to the reports folder, and any earlier file there is overwritten.
            swrSaveData = New System.IO.StreamWriter(sgReportsFolder & "\del page file.txt", False)
            pf.PrintPages(swrSaveData)
            swrSaveData.Close()
            ofdOpenFile.Filter = sOrigFilter
        End If
    End Sub

    Private Sub mnuTestIndexMerging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTestIndexMerging.Click
        Dim sTargetFolder As String, sSourceFolder As String

        fbdFolder.SelectedPath = sgRSSDataFolder & sgActiveProject & "daily index"
        fbdFolder.Description = "Enter source folder containing subfolders with files to be merged"
        If fbdFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Not fbdFolder.SelectedPath = "" Then
                ' Source and target paths both get a trailing backslash before the merge is
                ' called.
                sSourceFolder = fbdFolder.SelectedPath & "\"
                fbdFolder.Description = "Select target folder for results"
                fbdFolder.SelectedPath = sgRSSDataFolder & sgActiveProject & "complete index"
                If fbdFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If Not fbdFolder.SelectedPath = "" Then
                        sTargetFolder = fbdFolder.SelectedPath & "\"
                        MergeAllFilesWithSameNameInSourceSubfolders(sSourceFolder, sTargetFolder, Me)
                    End If
                End If
            End If
        End If
    End Sub


    Private Sub mnuMakeMergedIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMakeMergedIndex.Click
        mnuMakeMergedIndex.Checked = Not mnuMakeMergedIndex.Checked
        ' The flag is the inverse of the tick, so a ticked item means new indexes are not added to
        ' the main index when created.
        bgAddNewIndexToMainIndexWhenCreated = Not mnuMakeMergedIndex.Checked
    End Sub


    Private Sub mnuEmotionAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEmotionAnalysis.Click
        ' Without loaded sentiment scores, the user can classify every text now. The form is
        ' disabled during the run, and the project must be reopened afterwards before the options
        ' take effect. With scores loaded, a single cached sentiment window is shown.
        If Not bgEmoLoaded Then
            If MsgBox("No sentiment scores found! Classify sentiment of all texts in project now?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                Me.Enabled = False
                Application.DoEvents()
                DetectSentimentAndCountCitationsInAllTexts(True, True, False, "", Me, Nothing, Nothing)
                Me.Cursor = Cursors.Default
                Me.Enabled = True
                Me.Text = Application.ProductName
                Try
                    ' Closing the splash screen may fail, and any error from it is ignored.
                    WaitSplashScreen.Close()
                Catch ex As Exception

                End Try
                MsgBox("Please close and re-open this project to activate the sentiment analysis options")
            End If
        Else
            If frmgSentimentAnalysis Is Nothing Then
                frmgSentimentAnalysis = New frmSentimentAnalysis
                frmgSentimentAnalysis.MdiParent = Me
            End If
            frmgSentimentAnalysis.Show()
            frmgSentimentAnalysis.BringToFront()
        End If

    End Sub

    Private Sub mnuCountItemsPerFeedPerDay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCountItemsPerFeedPerDay.Click
        Dim sMatchText As String
        Dim bReportZeros As Boolean

        sMatchText = InputBox("Enter string that must be contained in feed URL [optional]", , "")
        If Not MsgBox("Report zeros in results?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then bReportZeros = False Else bReportZeros = True

        sfdSaveFile.Title = "Enter file name for saved feed info"
        sfdSaveFile.FileName = sgReportsFolder & "\ItemsPerFeedPerDay.txt"
        If sfdSaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = "Working..."
            Application.DoEvents()
            ' The match text is lowercased here and compared with lowercased URLs, so the filter
            ' ignores case.
            CountItemsPerFeedPerDay(sMatchText.ToLower, bReportZeros, sfdSaveFile.FileName)
            Me.Cursor = Cursors.Default
            Me.Text = "Finished! Results in " & sfdSaveFile.FileName
        End If
    End Sub

    Private Sub CountItemsPerFeedPerDay(ByVal sMatchText As String, ByVal bReportZeros As Boolean, ByVal sOutputFileName As String)
        'Counts the number of items by each feed ID per day in the time series files.
        'Helper proc for mnuCountItemsPerFeedPerDay_Click
        Dim iItemID As Integer, iOrderedFile, iFeed As Integer
        ' Both arrays are indexed by feed ID from 1 to igFeedCount.
        Dim iCounts(igFeedCount) As Integer
        Dim bSelectedFeeds(igFeedCount) As Boolean
        Dim swrResults As System.IO.StreamWriter

        ' An empty match string selects every feed.
        If sMatchText = "" Then
            For iFeed = 1 To igFeedCount
                bSelectedFeeds(iFeed) = True
            Next
        Else
            For iFeed = 1 To igFeedCount
                If Not sgFeedURL(iFeed).ToLower.IndexOf(sMatchText) < 0 Then
                    bSelectedFeeds(iFeed) = True
                Else
                    bSelectedFeeds(iFeed) = False
                End If
            Next
        End If

        swrResults = New System.IO.StreamWriter(sOutputFileName)

        For iOrderedFile = 1 To igOrderedTimeSeriesFileCount
            ' igOrderedTimeSeriesLastItemTodayID holds cumulative last item IDs, so file iOrderedFile
            ' covers the items just after the previous file's last ID. With last IDs 0, 50 and
            ' 120, file 2 covers items 51 to 120.
            For iItemID = igOrderedTimeSeriesLastItemTodayID(iOrderedFile - 1) + 1 To igOrderedTimeSeriesLastItemTodayID(iOrderedFile)
                ' Items are counted for every feed, and the selection only limits what is written.
                iCounts(igFeedOfItem(iItemID)) += 1
            Next

            For iFeed = 1 To igFeedCount
                If bSelectedFeeds(iFeed) Then
                    ' Each output line is "feedID<tab>time series file name<tab>count".
                    If bReportZeros OrElse iCounts(iFeed) > 0 Then
                        swrResults.WriteLine(iFeed & vbTab & sgOrderedTimeSeriesFileName(iOrderedFile) & vbTab & iCounts(iFeed))
                    End If
                End If
                ' Every feed's count is cleared after each file, selected or not, so each line
                ' counts one file only.
                iCounts(iFeed) = 0
            Next
        Next

        swrResults.Close()
    End Sub

    Private Sub mnuWordFrequencyAnalysisSubprojects_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWordFrequencyAnalysisSubprojects.Click
        If frmgWordFrequencyAnalysis Is Nothing Then
            frmgWordFrequencyAnalysis = New frmWordFrequencyAnalysis
        End If
        Try
            frmgWordFrequencyAnalysis.MdiParent = Me
            frmgWordFrequencyAnalysis.Show()
            frmgWordFrequencyAnalysis.BringToFront()
        Catch ex As Exception
            frmgWordFrequencyAnalysis = New frmWordFrequencyAnalysis
            frmgWordFrequencyAnalysis.MdiParent = Me
            frmgWordFrequencyAnalysis.Show()
            frmgWordFrequencyAnalysis.BringToFront()
        End Try
    End Sub

    ''' <summary>
    ''' Collects the options, a default file name and an output file. It then calls the consecutive
    ''' worker when bIdenticalPostsMustBeConsecutive is True, or ListFeedsWithIdenticalPosts
    ''' otherwise.
    ''' </summary>
    Public Sub ListFeedsWithConsecutiveIdenticalPosts(ByVal bIdenticalPostsMustBeConsecutive As Boolean)
        Dim bRemoveHashTags, bRemoveAts As Boolean, iMinConsecutive As Integer
        Dim sInOrValue As String

        If MsgBox("Remove terms starting with @?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bRemoveAts = True
        Else
            bRemoveAts = False
        End If

        If MsgBox("Remove terms starting with #?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bRemoveHashTags = True
        Else
            bRemoveHashTags = False
        End If

        Try
            ' Val turns non-numeric text or a cancelled box into 0, which exits. Fractions are
            ' rounded when stored in the Integer, so "5.6" gives 6.
            iMinConsecutive = Val(InputBox("Minimum consecutive identical posts in the same time period?", , "5"))
            If iMinConsecutive < 1 Then Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        If bIdenticalPostsMustBeConsecutive Then
            sInOrValue = "consecutive "
        Else
            sInOrValue = ""
        End If


        sfdSaveFile.Title = "Enter file name for saved list of spam feeds"
        ' The suggested name is, for example, "Identical consecutive 5 SpamFeeds.txt".
        sfdSaveFile.FileName = sgReportsFolder & "\Identical " & sInOrValue & iMinConsecutive & " SpamFeeds.txt"
        If sfdSaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Not sfdSaveFile.FileName = "" Then
                Me.Cursor = Cursors.WaitCursor
                Me.Text = "Working..."
                Application.DoEvents()
                If bIdenticalPostsMustBeConsecutive Then
                    ListFeedsWithConsecutiveIdenticalPosts(iMinConsecutive, bRemoveHashTags, bRemoveAts, sfdSaveFile.FileName)
                Else
                    ListFeedsWithIdenticalPosts(iMinConsecutive, bRemoveHashTags, bRemoveAts, sfdSaveFile.FileName)
                End If
                Me.Cursor = Cursors.Default
                Me.Text = "Finished! Results in " & sfdSaveFile.FileName
            End If
        End If

    End Sub
    ''' <summary>
    ''' Lists each feed that has at least iMinConsecutive identical posts in a row. The feed ID goes
    ''' to the save file, and the feed name with the repeated text goes to a matching "_names.txt"
    ''' file. Texts are compared after hashtags and @ terms are removed as chosen. Each feed is
    ''' reported at most once.
    ''' </summary>
    Public Sub ListFeedsWithConsecutiveIdenticalPosts(ByVal iMinConsecutive As Integer, ByVal bRemoveHashTags As Boolean, ByVal bRemoveAts As Boolean, ByRef sSaveFileName As String)
        Dim [iF], iStartFeedIndex, iEndFeedIndex, i, j, iItemFeedIndex As Integer
        Dim sText1 As String = "", sText2 As String = ""
        Dim bGetFirstPostInPeriod As Boolean
        Dim swrSaveData, swrNames As IO.StreamWriter
        'Code assumes <ItemActualFeedID>, i.e., the ItemIndex, has the spam feeds not yet put in spam feed IDs.

        swrSaveData = New System.IO.StreamWriter(sSaveFileName)
        swrNames = New IO.StreamWriter(s_ChopFileNameExtension(sSaveFileName) & "_names.txt")

        ' Loads the per-feed item lists used through igFeedIndexEndPosOfFeedItemIDs and
        ' igFeedIndexItemList.
        LoadIndexOfFeedsOfAllItemsFromFile()

        'For each feed
        For [iF] = 1 To igFeedCount
            ' The title shows progress every 100 feeds, for example "50.0% 500 of 1000".
            If ([iF] Mod 100) = 0 Then Me.Text = Format$([iF] / igFeedCount * 100, "0.0") & "% " & [iF] & " of " & igFeedCount : Application.DoEvents()

            ' End positions are cumulative. With end positions 10 and 25 for feeds 1 and 2, feed
            ' 2's items are at list positions 11 to 25.
            iStartFeedIndex = igFeedIndexEndPosOfFeedItemIDs([iF] - 1) + 1
            iEndFeedIndex = igFeedIndexEndPosOfFeedItemIDs([iF])

            ' Feeds with fewer items than the required run can't qualify and are skipped without
            ' reading any text.
            If iEndFeedIndex - iStartFeedIndex + 1 < iMinConsecutive Then Continue For

            'Get first post
            iItemFeedIndex = igFeedIndexItemList(iStartFeedIndex)
            GetRSSItemFromIDFastForwardSequential(iItemFeedIndex, sText1, 100, 0, 0)
            RemoveHashtagsAndAtsAndDollars(sText1, bRemoveHashTags, bRemoveAts, True)

            bGetFirstPostInPeriod = True
            j = 1
            For i = iStartFeedIndex + 1 To iEndFeedIndex
                iItemFeedIndex = igFeedIndexItemList(i)
                ' The two buffers take new items in turn, so each new text overwrites the older
                ' one. The comparison is always between the two most recent posts.
                If bGetFirstPostInPeriod Then
                    GetRSSItemFromIDFastForwardSequential(iItemFeedIndex, sText2, 100, 0, 0)
                    RemoveHashtagsAndAtsAndDollars(sText2, bRemoveHashTags, bRemoveAts, True)
                    bGetFirstPostInPeriod = False
                Else
                    GetRSSItemFromIDFastForwardSequential(iItemFeedIndex, sText1, 100, 0, 0)
                    RemoveHashtagsAndAtsAndDollars(sText1, bRemoveHashTags, bRemoveAts, True)
                    bGetFirstPostInPeriod = True
                End If

                ' j is the length of the current run of identical texts. For a minimum of 3, the
                ' texts A, B, B, B give j values 1, 2 and 3, and the feed is reported at the
                ' fourth item.
                If sText1 = sText2 Then
                    j += 1
                Else
                    j = 1
                End If

                If Not j < iMinConsecutive Then
                    'spam infection detected
                    swrSaveData.WriteLine([iF])
                    ' With a minimum of 2 or more, reaching it means the last comparison matched,
                    ' so both buffers hold the same text.
                    swrNames.WriteLine(sgFeedName([iF]) & vbTab & sText1)
                    Exit For 'ignore the rest of the feed's items
                End If
            Next
        Next

        swrSaveData.Close()
        swrNames.Close()
    End Sub
End Class
