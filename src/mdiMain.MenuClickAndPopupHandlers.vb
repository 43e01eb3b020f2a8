' Menu and popup handlers for the main MDI window, plus a cached default instance of the form.
' Most handlers either bring a shared tool form to the front or run a long index or project job.
' Those jobs follow one pattern: ask for a Yes, show a wait cursor and caption, call DoEvents so
' that state repaints, run the job synchronously, then report. Several of them end the process
' with End, so any results are picked up on the next start. Each Popup handler forwards to its
' Click handler, so both events run the same action.
Imports System.Collections.Concurrent
Imports System.Xml

Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lazily creates the form and caches it, and makes a new one when the cached form has been
    ''' disposed. m_InitializingDefInstance is True only while the constructor runs. Setting the
    ''' property swaps the cached instance; setting Nothing makes the next Get build a fresh form.
    ''' </summary>
    Public Shared Property DefInstance() As mdiMain
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New mdiMain()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As mdiMain)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' End stops the process at once. No further form events or Finally blocks run, so anything not
    ''' yet saved is lost.
    ''' </summary>
    Private Sub MDIForm_Terminate_Renamed()


        End
    End Sub
    Public Sub mnuBlogCategorisation_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuBlogCategorisation.Click
        frmVariousFeedOperations.DefInstance.Show()
        frmVariousFeedOperations.DefInstance.BringToFront()
    End Sub
    ''' <summary>
    ''' Forwarding to the Click handler means that opening this item's popup opens the same form
    ''' that a click does. Every Popup handler below uses the same pattern.
    ''' </summary>
    Public Sub mnuBlogCategorisation_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuBlogCategorisation.Popup
        mnuBlogCategorisation_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuBuildFeedIndexForItems_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuBuildFeedIndexForItems.Click

        ' MsgBoxStyle.YesNoCancel treats No, Cancel and closing the box alike: only Yes lets the
        ' build go ahead.
        If MsgBox("Are you sure you want to build a new index? This will start with the time series plain text folder.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        Dim dStartTime As Date
        dStartTime = Now
        Cursor = Cursors.WaitCursor
        Text = "Building index..."
        ' DoEvents lets the wait cursor and the new caption paint before BuildNewItemFeedIndex
        ' blocks the UI thread for the whole build.
        Application.DoEvents()

        BuildNewItemFeedIndex()

        Dim dEndTime As Date

        dEndTime = Now

        Cursor = Cursors.Default
        Text = "Index built"

        ' The duration is a TimeSpan in its default format. For example, a start of 10:00:00 and
        ' an end of 12:30:15 shows "02:30:15".
        MsgBox("Finished building item/feed index." & vbCrLf & "Started " & Format(dStartTime, "General Date") & vbCrLf & "Ended " & Format(dEndTime, "General Date") & vbCrLf & "Duration " & dEndTime.Subtract(dStartTime).ToString())
    End Sub
    Public Sub mnuBuildFeedIndexForItems_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuBuildFeedIndexForItems.Popup
        mnuBuildFeedIndexForItems_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuBuildNewIndex_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuBuildNewIndex.Click
        Dim dStartDate As Date
        Dim dEndDate As Date
        Dim sMessage As String

        If MsgBox("Are you sure you want to build a new index? This will be ADDED to the current one, not overwriting it.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        ' The options dialog is modal, but its result is not checked, so indexing starts however
        ' the dialog is closed.
        Dim frmIn As New frmIndexingOptions
        frmIn.ShowDialog()

        dStartDate = Now
        Cursor = Cursors.WaitCursor
        Text = "Indexing"
        Application.DoEvents()


        WaitSplashScreen.Show()

        ' The splash is shown before this synchronous call and closed after it. If
        ' IndexWholeProject throws, the splash stays open and the cursor stays busy.
        IndexWholeProject(Me, True)

        WaitSplashScreen.Close()

        mnuAnalysis.Enabled = True

        dEndDate = Now

        Cursor = Cursors.Default
        ' Restores the caption to the running assembly's name, replacing the "Indexing" text set
        ' above.
        Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name

        ' The counts come from globals that hold their values after indexing. Format(x, "") gives
        ' plain digits with no grouping, and s_TimeTakenBreakdown adds the elapsed time from the
        ' two timestamps.
        sMessage = "Finished building index. The data includes:" & vbCrLf & Format(igFeedCount, "") & " users" & vbCrLf & Format(igOrderedTimeSeriesFileCount, "") & " time intervals (months or days)" & vbCrLf & Format(igVocabTotalWords, "") & " different words in the vocabulary" & vbCrLf & s_TimeTakenBreakdown(dStartDate, dEndDate)
        MsgBox(sMessage, MsgBoxStyle.Information, "Shutting down... restart to use index")
        ' The summary is logged after the user closes the message box. The End that follows
        ' terminates the program, as the box title warns, so the new index is used only after a
        ' restart.
        WriteToIndexBuildRecord(sMessage)

        End

    End Sub
    Public Sub mnuBuildNewIndex_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuBuildNewIndex.Popup
        mnuBuildNewIndex_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuChangeIndexingOptions_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuChangeIndexingOptions.Click
        'UPGRADE_NOTE: Object frmIndexingOptions.DefInstance may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        frmIndexingOptions.DefInstance.ShowDialog()

    End Sub
    Public Sub mnuChangeIndexingOptions_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuChangeIndexingOptions.Popup
        mnuChangeIndexingOptions_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuCheckSavedIndex_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuCheckSavedIndex.Click
        ' The item ID check on the plain text file runs before the saved index check. Both run on
        ' every click, with nothing between them to stop the second.
        CheckSavedFeedIDsForItemIDsInPlainTextFile()
        CheckSavedIndex()
    End Sub
    Public Sub mnuCheckSavedIndex_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuCheckSavedIndex.Popup
        mnuCheckSavedIndex_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuClassification_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuClassification.Click
        frmClassification.DefInstance.Show()
        frmClassification.DefInstance.BringToFront()
    End Sub
    Public Sub mnuClassification_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuClassification.Popup
        mnuClassification_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuDeleteEntireIndex_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuDeleteEntireIndex.Click

        ' Both confirmations must return Yes. Any other answer to either box leaves the index
        ' untouched.
        If MsgBox("Are you sure you want to delete the entire index, then quit the program???", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            If MsgBox("Are you REALLY sure you want to delete the entire index, then quit the program??? Index building is very time consuming (many days) and once deleted, the index cannot be recovered!!!", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Cursor = Cursors.WaitCursor

                ' The vocabulary and main index are deleted before the item/feed index. The End
                ' below exits right after, so no code runs against the deleted index in this
                ' session.
                DeleteVocabularyAndAllIndex()
                DeleteItemFeedIndex()

                Cursor = Cursors.Default

                End

            End If

        End If

    End Sub
    Public Sub mnuDeleteEntireIndex_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuDeleteEntireIndex.Popup
        mnuDeleteEntireIndex_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuExit_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuExit.Click
        Dim sMsg As String
        sMsg = "Are you sure you want to close?"
        ' The spam warning is added only when bgItemIsSpam has been created. When it is Nothing,
        ' the plain question is shown.
        If bgItemIsSpam IsNot Nothing Then
            sMsg = sMsg & vbCrLf & "Don't close if you have unsaved spam list changes!!"
        End If
        If MsgBox(sMsg, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            Application.DoEvents()
            ' End normally never returns. The Catch shows a message and calls End again if the
            ' call throws.
            Try
                End
            Catch ex As Exception
                MsgBox("Error trying to close! System will now crash." & vbCrLf & ex.Message)
                End
            End Try
        End If
    End Sub
    Public Sub mnuExit_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuExit.Popup
        mnuExit_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuFilterOriginalTimeSeriesFiles_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuFilterOriginalTimeSeriesFiles.Click
        ' Each click flips the check mark, and the global always copies the new state. Because the
        ' Popup handler forwards here, a popup flips it as well.
        mnuFilterOriginalTimeSeriesFiles.Checked = Not mnuFilterOriginalTimeSeriesFiles.Checked
        bgFilterNonASCIIFromTimeSeriesFile = mnuFilterOriginalTimeSeriesFiles.Checked
    End Sub
    Public Sub mnuFilterOriginalTimeSeriesFiles_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuFilterOriginalTimeSeriesFiles.Popup
        mnuFilterOriginalTimeSeriesFiles_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuLanguageClassification_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuLanguageClassification.Click
        frmLanguageClassification.DefInstance.Show()
        frmLanguageClassification.DefInstance.BringToFront()
    End Sub
    Public Sub mnuLanguageClassification_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuLanguageClassification.Popup
        mnuLanguageClassification_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuLoadFeedIndexForItems_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuLoadFeedIndexForItems.Click

        LoadAllItemFeedIndexes()
        ' Resume Next is enabled after the load. If UBound raises an error on the array, the whole
        ' MsgBox statement is skipped silently. Str puts a leading space before a non-negative
        ' number, so an upper bound of 500 shows " 500 items loaded".
        On Error Resume Next
        MsgBox(Str(UBound(igFeedIndexItemList)) & " items loaded")

    End Sub
    Public Sub mnuLoadFeedIndexForItems_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuLoadFeedIndexForItems.Popup
        mnuLoadFeedIndexForItems_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuMakeDailyFeedsFromIndividualItems_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuMakeDailyFeedsFromIndividualItems.Click

        If MsgBox("Are you sure you wish to convert the individual feed items into aggregated daily feeds (i.e. joining all the separate items from one feed together)? This may take a LONG time, whole days if you have tens of thousands of feeds collected for several months!", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        Cursor = Cursors.WaitCursor
        ' Disabling the whole form blocks any other menu action during the conversion. The form is
        ' never re-enabled, because End follows.
        Enabled = False
        Application.DoEvents()

        ConvertAllNewIndividualFeedsToAggregatedDailyFeeds()

        Text = "Finished converting"
        Cursor = Cursors.Default

        MsgBox("Finished merging individual items to daily feeds! The program will now close. When you start the program again you will see a new/updated project folder with the whole feed data.")
        End
    End Sub
    Public Sub mnuMakeDailyFeedsFromIndividualItems_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuMakeDailyFeedsFromIndividualItems.Popup
        mnuMakeDailyFeedsFromIndividualItems_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuMakeDailyVocabulariesForWholeProject_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuMakeDailyVocabulariesForWholeProject.Click
        Dim sNewFolder As String
        If MsgBox("This will create a series of vocabulary files, one per day of the project. It will take a while, hours or days for a big project. Are you sure you wish to do this?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        Cursor = Cursors.WaitCursor
        ' The path is built by plain concatenation, so sgRSSDataFolder and sgActiveProject must
        ' already end in a backslash for the result to be a valid folder.
        sNewFolder = sgRSSDataFolder & sgActiveProject & "daily vocabularies\"
        CreateDailyVocabularyForCurrentProject(sNewFolder, -1)
        Cursor = Cursors.Default
        MsgBox("Finished creating vocabularies for project: saved in " & sNewFolder)
        ' The folder path is wrapped in quotes so that a path with spaces reaches explorer.exe as
        ' one argument.
        Shell("explorer.exe """ & sNewFolder & """", AppWinStyle.NormalFocus)
    End Sub
    Public Sub mnuMakeDailyVocabulariesForWholeProject_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuMakeDailyVocabulariesForWholeProject.Popup
        mnuMakeDailyVocabulariesForWholeProject_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuMergeFeedProjects_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuMergeFeedProjects.Click
        Cursor = Cursors.WaitCursor
        MergeRSSProjects()

        Cursor = Cursors.Default
        ' The message reads sgNewProjectName after MergeRSSProjects returns. No error is caught
        ' here, so if the merge throws, the wait cursor stays on.
        MsgBox("Finished merging projects to form the new project " & sgNewProjectName & ". Please close down this program and restart to see the new project.")
    End Sub
    Public Sub mnuMergeFeedProjects_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuMergeFeedProjects.Popup
        mnuMergeFeedProjects_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuRegisterSubsetOfItemsToUse_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuRegisterSubsetOfItemsToUse.Click
        ' A new selection form is used each time and dropped after the dialog closes. In this
        ' entry point the advanced options start unchecked and hidden, unlike the manage entry
        ' point below. After the dialog, the search form refreshes its selected subproject.
        With New frmSubProjectSelection
            .chkShowAdvancedOptions.CheckState = System.Windows.Forms.CheckState.Unchecked
            .fraAdvancedOptions.Visible = False
            .ShowDialog()
        End With
        frmSearch.DefInstance.ShowSelectedSubproject()

    End Sub
    Public Sub mnuRegisterSubsetOfItemsToUse_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuRegisterSubsetOfItemsToUse.Popup
        mnuRegisterSubsetOfItemsToUse_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuRenameVocabularyAndAllIndexFileExtensions_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuRenameVocabularyAndAllIndexFileExtensions.Click
        Dim sFrom As String
        Dim sTo As String

        If MsgBox("Are you sure?? Must delete vocab dat files first.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
        ' InputBox returns "" on Cancel, so either cancellation skips the rename. Beep and End
        ' still run, so the program closes whether or not anything was renamed.
        sFrom = InputBox("What would you like the index file extensions changed FROM?", , "bin")
        sTo = InputBox("What would you like the index file extensions changed TO?", , "dat")
        If sFrom <> "" And sTo <> "" Then
            Cursor = Cursors.WaitCursor
            Enabled = False
            RenameVocabularyAndAllIndexFileExtensions(sFrom, sTo)
        End If
        Beep()
        End
    End Sub
    Public Sub mnuRenameVocabularyAndAllIndexFileExtensions_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuRenameVocabularyAndAllIndexFileExtensions.Popup
        mnuRenameVocabularyAndAllIndexFileExtensions_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuSetFolderForReports_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuSetFolderForReports.Click
        Dim sDir As String

        Dim s As String
        ' An empty answer, including Cancel, leaves sgReportsFolder unchanged.
        s = InputBox("Enter a location for a folder to save the Mozdeh reports", , sgReportsFolder)
        If s = "" Then Exit Sub
        ' One trailing backslash is removed, so "C:\Reports\" becomes "C:\Reports". This keeps the
        ' "\*.*" pattern below and the stored folder free of a doubled separator.
        If s.LastIndexOf("\") = s.Length - 1 Then
            s = s.Substring(0, s.Length - 1)
        End If
        On Error Resume Next ' Turn error checking off.
        ' Under Resume Next, an error from Dir leaves sDir as Nothing, which VB compares equal to
        ' "", so that case falls through to the create branch below unless the folder exists.
        sDir = Dir(s & "\*.*", FileAttribute.Directory)
        ' When the folder already exists, it becomes the reports folder. The save dialog on the
        ' shared default instance, not necessarily Me, starts there next time.
        If sDir <> "" OrElse System.IO.Directory.Exists(s) Then
            sgReportsFolder = s
            DefInstance.sfdSaveReports.InitialDirectory = sgReportsFolder
            Exit Sub
        Else
            ' From here on, a MkDir failure jumps to CreateFolder instead of being ignored. On
            ' success, the new folder is stored the same way as an existing one.
            On Error GoTo CreateFolder
            MkDir(s)
            sgReportsFolder = s
            DefInstance.sfdSaveReports.InitialDirectory = sgReportsFolder
        End If
        Exit Sub
' Reached only through the error handler, so sgReportsFolder keeps its old value when the folder
' cannot be made.
CreateFolder:
        MsgBox("Folder " & s & " does not exist and can't be created! Please chose another location.", MsgBoxStyle.Critical)
    End Sub
    Public Sub mnuSetFolderForReports_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuSetFolderForReports.Popup
        mnuSetFolderForReports_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuSubprojectsChangeDefault_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuSubprojectsChangeDefault.Click
        ' ChangeSubProjectFolder is called on a new instance that is never shown. Whatever it does
        ' runs without the dialog appearing first.
        With New frmSubProjectSelection
            .ChangeSubProjectFolder()
        End With
    End Sub
    Public Sub mnuSubprojectsChangeDefault_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuSubprojectsChangeDefault.Popup
        mnuSubprojectsChangeDefault_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuSubprojectsManage_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuSubprojectsManage.Click
        With New frmSubProjectSelection
            .chkShowAdvancedOptions.CheckState = System.Windows.Forms.CheckState.Checked
            .fraAdvancedOptions.Visible = True
            .ShowDialog()
        End With
        frmSearch.DefInstance.ShowSelectedSubproject()

    End Sub
    Public Sub mnuSubprojectsManage_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuSubprojectsManage.Popup
        mnuSubprojectsManage_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Unlike the other handlers, this pair has no Handles clause, so it runs only if attached with
    ''' AddHandler or called directly.
    ''' </summary>
    Public Sub mnuSummaryOfAllFeedsInOneDay_Click(eventSender As Object, eventArgs As EventArgs)
        frmOneDayOfFeedsSummary.DefInstance.Show()
        frmOneDayOfFeedsSummary.DefInstance.BringToFront()
    End Sub
    Public Sub mnuSummaryOfAllFeedsInOneDay_Popup(eventSender As Object, eventArgs As EventArgs)
        mnuSummaryOfAllFeedsInOneDay_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuTest_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuTest.Click
        frmTest.DefInstance.Show()
        frmTest.DefInstance.BringToFront()
    End Sub
    Public Sub mnuTest_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuTest.Popup
        mnuTest_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuTimeSeriesGraph_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuTimeSeriesGraph.Click
        frmTimeSeriesGraph.DefInstance.Show()
        frmTimeSeriesGraph.DefInstance.BringToFront()
    End Sub
    Public Sub mnuTimeSeriesGraph_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuTimeSeriesGraph.Popup
        mnuTimeSeriesGraph_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuTimeSeriesStats_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuTimeSeriesStats.Click
        frmTimeSeriesScanning.DefInstance.Show()
        frmTimeSeriesScanning.DefInstance.BringToFront()
    End Sub
    Public Sub mnuTimeSeriesStats_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuTimeSeriesStats.Popup
        mnuTimeSeriesStats_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuViewReports_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuViewReports.Click
        ViewReports()
    End Sub
    Public Sub mnuViewReports_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuViewReports.Popup
        mnuViewReports_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuWordSearchAndTimeSeries_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuWordSearchAndTimeSeries.Click
        frmSearch.DefInstance.Show()
        frmSearch.DefInstance.BringToFront()
    End Sub
    Public Sub mnuWordSearchAndTimeSeries_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuWordSearchAndTimeSeries.Popup
        mnuWordSearchAndTimeSeries_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Writes one line per ordered time series file: the feed ID of the file's first item, the file
    ''' name, and the raw marker line. The results are written to a text file that is then opened in
    ''' Notepad. A nonzero argument selects the plain text folder and its output file; zero selects
    ''' the XML time series folder.
    ''' </summary>
    Sub ListFirstIDinEachFeed_delete(ByRef iUsePlainTextFolder As Integer)
        On Error GoTo ListFirstIDinEachFeed

        Dim sDir As String
        Dim i As Integer
        Dim iEndOfFeedId As Integer
        Dim bEndOfFeed As Boolean
        Dim iFeedID As Integer
        Dim sLine As String
        Dim sOutputFile As String
        Cursor = Cursors.WaitCursor

        If iUsePlainTextFolder Then
            sDir = sgRSSDataFolder & sgActiveProject & "time series plain text\"
            sOutputFile = sgRSSDataFolder & sgActiveProject & "FirstFeedIDsPlainText.txt"
        Else
            sDir = sgRSSDataFolder & sgActiveProject & "time series\"
            sOutputFile = sgRSSDataFolder & sgActiveProject & "FirstFeedIDs.txt"
        End If

        ' Not on an Integer works bit by bit. An argument of 0 gives -1 (True), and -1 gives 0
        ' (False); 1 would give -2, which also converts to True.
        LoadTimeSeriesFileListIntoGlobalVariables(Not iUsePlainTextFolder)

        FileOpen(2, sOutputFile, OpenMode.Output)

        For i = 1 To igOrderedTimeSeriesFileCount
            ' Channel 1 is reopened for each file, while channel 2 stays open for the whole run.
            ' The error handler closes both.
            FileOpen(1, sDir & sgOrderedTimeSeriesFileName(i) & ".xml", OpenMode.Input)

            bEndOfFeed = False
            Application.DoEvents()
            While bEndOfFeed = False


                ' LineInput runs before the EOF check. An empty file therefore raises an error,
                ' which goes to the handler and stops processing of the remaining files.
                sLine = LineInput(1)

                If InStr(sLine, "<!--itemstart ") > 0 Then
                    ' The marker "<!--itemstart " is 14 characters long, so the ID starts at
                    ' character 15 when the marker begins the line. In "<!--itemstart 1234 x", the
                    ' next space is at 19, so Mid(sLine, 15, 4) gives "1234".
                    iEndOfFeedId = InStr(15, sLine, " ")
                    If iEndOfFeedId <= 0 Then
                        ' In this branch iFeedID keeps the value from an earlier file, or 0 for
                        ' the first one, and the line below still prints it.
                        MsgBox("Error in file" & sgTimeSeriesDirectory & sgOrderedTimeSeriesFileName(i) & " at line " & sLine & vbCrLf & "Continuing anyway")
                    Else
                        iFeedID = Val(Mid(sLine, 15, iEndOfFeedId - 15))
                    End If

                    PrintLine(2, Format(iFeedID, "") & vbTab & sgOrderedTimeSeriesFileName(i) & vbTab & sLine)
                    ' Only the first item marker in each file is recorded. The file is closed, and
                    ' the loop moves on to the next file.
                    FileClose(1)
                    bEndOfFeed = True
                End If
                If bEndOfFeed = False Then
                    ' A file with no marker is closed at EOF and writes no line, so the output can
                    ' have fewer lines than there are files.
                    If EOF(1) Then
                        bEndOfFeed = True
                        FileClose(1)
                    End If

                End If
            End While
        Next i

        FileClose(2)
        Cursor = Cursors.Default


        ' Notepad opens only after channel 2 is closed, so it sees the complete output.
        Shell("notepad.exe """ & sOutputFile & """", AppWinStyle.NormalFocus)
        Exit Sub


ListFirstIDinEachFeed:
        ' FileClose(1, 2) closes both channels, whichever of them is still open when the error
        ' happened.
        FileClose(1, 2)
        MsgBox("ListFirstIDinEachFeed file error!" & vbCrLf & Err.Description)
    End Sub

    Private Sub mnuSetMaxDaysBeforeAndAfterTodayToCollect_Click(sender As Object, e As EventArgs) Handles mnuSetMaxDaysBeforeAndAfterTodayToCollect.Click
        ' Val reads the leading number from the input, so "30 days" gives 30. Cancel or
        ' non-numeric text gives 0, which sets that limit to zero days.
        igDaysBeforeFeedToCollect = Val(InputBox("Maximum days before today that feed items can be collected? (older feed items will be ignored)", , igDaysBeforeFeedToCollect.ToString))
        igDaysAfterFeedToCollect = Val(InputBox("Maximum days AFTER today that feed items can be collected? ('newer' feed items will be ignored)", , igDaysAfterFeedToCollect.ToString))
        ' The menu caption is rebuilt from the stored values, so it always shows the limits that
        ' are in effect.
        mnuSetMaxDaysBeforeAndAfterTodayToCollect.Text = "Alter max days before (" & igDaysBeforeFeedToCollect.ToString & ") and after (" & igDaysAfterFeedToCollect.ToString & ") today to collect/index"

    End Sub


End Class
