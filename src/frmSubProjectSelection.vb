' Lets the user pick, load and manage subprojects, which are saved lists of selected item IDs or
' feed IDs kept in the subproject folder and its feedlists subfolder. Two list boxes show the
' lists found on disk, and the process-item and process-feed option buttons decide which list each
' command works on. Commands turn the selected entry into a path through the two choose-file
' helpers, read lists into flag arrays indexed by ID, and write results in binary as a count
' followed by the IDs in ascending order. After writing, several commands load the result as the
' active subproject and rerun the Load handler so the lists show the new file. Merge and intersect
' take two clicks and keep the first pick in static locals between them.
Option Strict Off
Option Explicit On

Friend Class frmSubProjectSelection
	Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
	''' <summary>
	''' Shared instance handed out by DefInstance; it is rebuilt when missing or disposed, so asking
	''' again after the form is closed and disposed gives a fresh form.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmSubProjectSelection
	''' <summary>
	''' True only while the DefInstance getter is constructing a new form.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmSubProjectSelection
		Get
			' A disposed form cannot be shown again, so it is handled the same way as no instance
			' at all.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmSubProjectSelection()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmSubProjectSelection)
			' Assigning replaces the shared instance; assigning Nothing makes the next Get build a
			' new form.
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Besides showing the advanced commands, this visibility decides what a click in either list
	''' does: with the frame visible it only switches the processing mode, and otherwise it loads
	''' the entry and closes the form.
	''' </summary>
	Private Sub chkShowAdvancedOptions_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowAdvancedOptions.CheckStateChanged
        fraAdvancedOptions.Visible = chkShowAdvancedOptions.Checked
	End Sub

	''' <summary>
	''' Merges two lists of the same kind into their union over two clicks. The first click stores
	''' list A in the static locals and disables the other mode's option button, so the second pick
	''' must be the same kind. The second click resolves list B, asks for a target name, counts and
	''' writes every ID present in either list, loads the result and refreshes the form.
	''' </summary>
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		' Static, so the first pick survives until the second click; an empty stored path means
		' the next click is treated as a first click.
		Static sgAdd1ProjectFileNameOnly As String
		Static sgAdd1ProjectFileNameAndPath As String
		Static sgAdd1ProjectPathOnly As String
		Dim sFileNameAndPathB As String
		Dim sFileNameOnlyB As String
		Dim sPathOnlyB As String
		Dim sNewName As String
		Dim sNewProjectNameAndPath As String
		Dim iArrayA() As Integer
		Dim iArrayB() As Integer
		Dim iCountA, iCountB As Integer
		Dim iCount As Integer
		Dim iMergedCount As Integer
		
		On Error GoTo ErrorHandler
		' The stored path is the only thing that marks which click this is.
		If sgAdd1ProjectFileNameAndPath = "" Then
			If optProcessItemLists.Checked = True Then 
                ' Returns the full path and fills the name and folder through ByRef. An empty
                ' result, from the use-all entry or a cancelled browse, leaves the state empty, so
                ' the next click starts over.
                sgAdd1ProjectFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sgAdd1ProjectFileNameOnly, sgAdd1ProjectPathOnly)
                If sgAdd1ProjectFileNameAndPath <> "" Then
                    optProcessFeedLists.Enabled = False
                End If
			Else
                sgAdd1ProjectFileNameAndPath = s_ChooseFeedListFileName(lstFeedLists.Text, sgAdd1ProjectFileNameOnly, sgAdd1ProjectPathOnly)
                If sgAdd1ProjectFileNameAndPath <> "" Then
                    optProcessItemLists.Enabled = False
                End If
			End If
			
			' Shows the chosen name without folder or extension, for example "tech" for a full
			' path ending in "tech.dat".
			MsgBox("Selected: " & s_ChopFileNameExtension(s_GetFileNameOfFile(sgAdd1ProjectFileNameAndPath)) & vbCrLf & "Click a second subproject, then click this button to merge them.", MsgBoxStyle.OkOnly, "Selected: " & s_ChopFileNameExtension(s_GetFileNameOfFile(sgAdd1ProjectFileNameAndPath)))
		Else
			'Normal option - save items in the selected projects
			If optProcessItemLists.Checked = True Then 
                ' Second click: list B is resolved the same way but into locals, because it is
                ' needed only for this merge.
                sFileNameAndPathB = s_ChooseItemListFileName(lstSubProjects.Text, sFileNameOnlyB, sPathOnlyB)
                sNewName = sFileNameAndPathB
                sfdSaveFile.InitialDirectory = sgSubprojectFolder
            Else
                sFileNameAndPathB = s_ChooseFeedListFileName(lstFeedLists.Text, sFileNameOnlyB, sPathOnlyB)
                sNewName = sFileNameAndPathB
                sfdSaveFile.InitialDirectory = sgRSSDataFolder & sgActiveProject & "subprojects\feedlists\"
            End If
			' Both modes become selectable again whether or not the merge goes ahead.
			optProcessFeedLists.Enabled = True
			optProcessItemLists.Enabled = True
			
			cmdAdd.Text = "Merge 2 Subprojects"
			If sNewName <> "" Then
				sfdSaveFile.Title = "Enter a new name for the merged subproject."
				' Suggested name drops a four-character extension from each name, so "a.dat" and
				' "b.dat" give "a OR b".
				sfdSaveFile.FileName = sgAdd1ProjectFileNameOnly.Substring(0, Len(sgAdd1ProjectFileNameOnly) - 4) & " OR " & sFileNameOnlyB.Substring(0, Len(sFileNameOnlyB) - 4)
				' A cancelled dialog or empty name writes nothing, but still reaches the reset
				' below, so the first pick is forgotten.
				If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> vbNullString Then
                    Cursor = System.Windows.Forms.Cursors.WaitCursor
                    System.Windows.Forms.Application.DoEvents()
                    sNewProjectNameAndPath = sfdSaveFile.FileName
                    ' Forces a .dat extension; the Load handler lists only *.dat files in the
                    ' subproject folder.
                    GiveNewProjectNameDatExtension(sNewProjectNameAndPath)
                    ' Item lists are read into arrays with upper bound igLastFeedItemIDUsed, and
                    ' feed lists with upper bound igFeedCount, so each loop below covers every
                    ' possible ID once.
                    If optProcessItemLists.Checked = True Then 
                        'item processing - input
                        If b_LoadTextOrDatDataIntoArrays(sgAdd1ProjectFileNameAndPath, "item", igLastFeedItemIDUsed, iArrayA, iCountA) = True Then
                            'is it an item lists (txt or dat)
                            If b_LoadTextOrDatDataIntoArrays(sNewName, "item", igLastFeedItemIDUsed, iArrayB, iCountB) = True Then
                                ' The count pass runs before the file is opened because the count
                                ' is the first value in the file. Example: A flags IDs 2 and 5, B
                                ' flags 5 and 7, max ID 8: the count is 3.
                                For iCount = 1 To igLastFeedItemIDUsed
                                    ' Or works bitwise on the integer flags, and the result counts
                                    ' as true when it is nonzero.
                                    If iArrayA(iCount) Or iArrayB(iCount) Then
                                        iMergedCount = iMergedCount + 1
                                    End If
                                Next iCount

                                'item processing - output
                                If System.IO.File.Exists(sNewProjectNameAndPath) = True Then
                                    ' Any answer other than Yes (No or Cancel) leaves without
                                    ' writing. This Exit Sub also skips the reset of the first
                                    ' pick.
                                    If MsgBox("Are you sure you wish to overwrite the subproject" & sNewProjectNameAndPath & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                                        Exit Sub
                                    Else
                                        ' Opening in binary mode does not truncate an existing
                                        ' file, so it is deleted first; otherwise a longer old
                                        ' file would keep trailing IDs after the new ones.
                                        Kill(sNewProjectNameAndPath)
                                    End If
                                End If

                                ' File number 2 is fixed here and in every other writer on this
                                ' form; each closes it before the next opens. Continuing the
                                ' example, the file holds 3, 2, 5, 7.
                                FileOpen(2, sNewProjectNameAndPath, OpenMode.Binary, OpenAccess.Write)
                                ' The count is stored as a 32-bit Integer, followed by each
                                ' selected ID in ascending order.
                                FilePut(2, iMergedCount)
                                For iCount = 1 To igLastFeedItemIDUsed
                                    If iArrayA(iCount) Or iArrayB(iCount) Then FilePut(2, iCount)
                                Next iCount
                                FileClose(2)

                                ' Makes the merged list the active subproject straight away.
                                modSubProject.LoadSelectedSubprojectItemIDsFromFile(sNewProjectNameAndPath)
                                MsgBox("Subproject " & sgAdd1ProjectFileNameOnly & " and " & sFileNameOnlyB & " added, saved as " & sNewProjectNameAndPath & " and is now loaded.")
                                ' Rerunning Load rebuilds both lists so the new file appears. It
                                ' also resets the date combos to the full range.
                                frmSubProjectSelection_Load(Me, New System.EventArgs())
                            End If
                        End If
                    Else
                        'feed processing - input
                        If b_LoadTextOrDatDataIntoArrays(sgAdd1ProjectFileNameAndPath, "feed", igFeedCount, iArrayA, iCountA) = True Then
                            ' Feed branch: same union, over feed IDs 1 to igFeedCount.
                            If b_LoadTextOrDatDataIntoArrays(sNewName, "feed", igFeedCount, iArrayB, iCountB) = True Then
                                'feed processing - output
                                If System.IO.File.Exists(sNewProjectNameAndPath) = True Then
                                    If MsgBox("Are you sure you wish to overwrite the subproject" & sNewProjectNameAndPath & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                                        Exit Sub
                                    Else
                                        Kill(sNewProjectNameAndPath)
                                    End If
                                End If

                                ' In this branch the count comes after the overwrite prompt; the
                                ' order does not matter because nothing is written before
                                ' FileOpen.
                                For iCount = 1 To igFeedCount
                                    If iArrayA(iCount) Or iArrayB(iCount) Then
                                        iMergedCount = iMergedCount + 1
                                    End If
                                Next iCount

                                FileOpen(2, sNewProjectNameAndPath, OpenMode.Binary, OpenAccess.Write)
                                FilePut(2, iMergedCount)
                                For iCount = 1 To igFeedCount
                                    If iArrayA(iCount) Or iArrayB(iCount) Then FilePut(2, iCount)
                                Next iCount
                                FileClose(2)

                                LoadSelectedSubprojectFeedIDsFromFile(sNewProjectNameAndPath, 0)
                                MsgBox("Subprojects " & sgAdd1ProjectFileNameOnly & " and " & sFileNameOnlyB & " merged, saved as" & vbCrLf & vbCrLf & sNewProjectNameAndPath & vbCrLf & vbCrLf & "and now loaded.")
                                frmSubProjectSelection_Load(Me, New System.EventArgs())
                            End If
                        End If
                    End If
				End If
				' Clears the first pick so the next click starts a new merge. It is reached only
				' when list B resolved to a path; when B is empty the first pick stays stored.
				sgAdd1ProjectFileNameAndPath = ""
			End If
		
			'Restart messes up cursor
			Cursor = System.Windows.Forms.Cursors.WaitCursor
			System.Windows.Forms.Application.DoEvents()
		End If
		
		Exit Sub
		
ErrorHandler:
		' Any runtime error in the steps above ends up here, with the system's error text
		' appended.
		MsgBox("Sorry, could not add the two subprojects  " & sgAdd1ProjectFileNameOnly & " and " & sFileNameOnlyB & ". Perhaps the destination is full or cannot be written to?" & vbCrLf & Err.Description)

	End Sub
	
    ''' <summary>
    ''' Closes without loading anything; the Load handler sets this button's caption based on
    ''' whether a subproject is active.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
	
	''' <summary>
	''' Picks a new subproject folder through the save dialog: the user types any file name in the
	''' wanted folder, and only the folder part is kept.
	''' </summary>
	Public Sub ChangeSubProjectFolder()
        sfdSaveFile.InitialDirectory = sgSubprojectFolder
		sfdSaveFile.Title = "Select a folder and type a dummy file name in where you wish to save or load your subfolders from."
		If sfdSaveFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
		' Takes the last separator of either kind. Example: "C:\data\sub\dummy.txt" has its last
		' "\" at position 12.
		Dim iBackSlashPos As Integer = Math.Max(InStrRev(sfdSaveFile.FileName, "\"), InStrRev(sfdSaveFile.FileName, "/"))
		If iBackSlashPos > 0 Then
			' InStrRev is 1-based, so Substring(0, pos - 1) keeps the text before the separator:
			' "C:\data\sub" in the example.
			sgSubprojectFolder = sfdSaveFile.FileName.Substring(0, iBackSlashPos - 1)
            ' From here on any error is ignored, including MkDir failing because feedlists already
            ' exists.
            On Error Resume Next
            MkDir(sgSubprojectFolder & "\feedlists")
            ' Reload lists the contents of the new folder.
            frmSubProjectSelection_Load(Me, New System.EventArgs())
            MsgBox("Subfolder successfully changed to " & sgSubprojectFolder, MsgBoxStyle.Information)
		Else
			' Reached when the chosen name has no separator at all.
			MsgBox("Sorry, you must select your folder and enter a dummy file name in the folder.", MsgBoxStyle.Critical)
		End If

    End Sub

    Private Sub cmdChangeSubprojectFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangeSubprojectFolder.Click
        ChangeSubProjectFolder()
	End Sub
	
    ''' <summary>
    ''' Turns a feed list into an item-based subproject: loading the feed list first makes its
    ''' selection current, and the items of that selection are then saved and loaded as the new
    ''' active item list.
    ''' </summary>
    Private Sub cmdConvertFeedList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConvertFeedList.Click
        Dim sNewProjectNameAndPath As String

        ' An empty list text means nothing is selected in the feed list.
        If lstFeedLists.Text = "" Then
            MsgBox("Please select a feed list first!")
            Exit Sub
        Else
            LoadSubprojectFeedList(lstFeedLists.Text)
        End If

        sfdSaveFile.InitialDirectory = sgSubprojectFolder
        ' The same name is offered because the result goes to the subproject folder, not the
        ' feedlists subfolder, so it does not replace the source.
        sfdSaveFile.FileName = lstFeedLists.Text
        sfdSaveFile.Title = "Enter a new name for the converted item-based subproject [can be the same]."
        If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso Not sfdSaveFile.FileName = vbNullString Then
            sNewProjectNameAndPath = sfdSaveFile.FileName
            GiveNewProjectNameDatExtension(sNewProjectNameAndPath)

            If Not i_DeleteSubprojectFilesIfAnyExist(sNewProjectNameAndPath) Then Exit Sub
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()

            'Save item lists in item list format
            modSubProject.SaveCurrentlySelectedItemsAsProject(sNewProjectNameAndPath)
            ' Loads the new item list so it becomes the active subproject.
            modSubProject.LoadSelectedSubprojectItemIDsFromFile(sNewProjectNameAndPath)
            frmSubProjectSelection_Load(Me, New System.EventArgs())
            Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub
	
    ''' <summary>
    ''' Turns an item list into a feed list without a dialog: the item list is loaded first, then
    ''' the feeds of its items are written under the same entry name in the feedlists subfolder.
    ''' </summary>
    Private Sub cmdConvertItemList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConvertItemList.Click
        Dim sNewProjectNameAndPath As String

        If lstSubProjects.Text = "" Then
            MsgBox("Please select an item list first!")
            Exit Sub
        Else
            LoadSubprojectItemList(lstSubProjects.Text)
        End If

        'Save item lists in feed list format
        sNewProjectNameAndPath = modRSSData.sgSubprojectFolder & "\feedlists\" & lstSubProjects.Text

        ' A .txt entry gets .dat appended rather than replaced, so "x.txt" becomes "x.txt.dat".
        GiveNewProjectNameDatExtension(sNewProjectNameAndPath)

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        ' Works from the selection that LoadSubprojectItemList has just made current.
        modSubProject.SaveFeedsOfCurrentlySelectedItemsAsFeedList(sNewProjectNameAndPath)
        frmSubProjectSelection_Load(Me, New System.EventArgs())
        Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Item ID list now loaded -NOT feed ID list [NOT FULLY TESTED YET]")

    End Sub

    ''' <summary>
    ''' Copies the selected list, along with its per-day companion files when they exist, to a name
    ''' chosen by the user.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        Dim sFileNameAndPath As String
        Dim sFileNameOnly As String
        Dim sPathOnly As String
        Dim sNewName As String

        Dim sNewProjectNameAndPath As String

        On Error GoTo ErrorHandler
        If optProcessItemLists.Checked = True Then
            sFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sFileNameOnly, sPathOnly)
            sNewName = sFileNameAndPath
            ' Item lists live directly in the subproject folder; feed lists live in its feedlists
            ' subfolder.
            sfdSaveFile.InitialDirectory = sgSubprojectFolder
        Else
            sFileNameAndPath = s_ChooseFeedListFileName(lstFeedLists.Text, sFileNameOnly, sPathOnly)
            sNewName = sFileNameAndPath
            sfdSaveFile.InitialDirectory = sgSubprojectFolder & "\feedlists\"
        End If

        If sNewName <> "" Then
            sfdSaveFile.Title = "Enter a new name for a copy of the subproject."
            If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> vbNullString Then
                sNewProjectNameAndPath = sfdSaveFile.FileName
                ' Keeps the source's four-character extension. Example: source "sports.txt" and
                ' typed "C:\x\copy" give "C:\x\copy.txt".
                GiveNewProjectNameSameExtensionAsOldProjectName(sFileNameOnly, sNewProjectNameAndPath)

                FileCopy(sFileNameAndPath, sNewProjectNameAndPath)
                ' The companions are named by appending a suffix to the full list path, so they
                ' must follow the main file to its new name.
                If System.IO.File.Exists(sFileNameAndPath & ".perday.da1") Then
                    FileCopy(sFileNameAndPath & ".perday.da1", sNewProjectNameAndPath & ".perday.da1")
                End If
                If System.IO.File.Exists(sFileNameAndPath & ".perday.da2") Then
                    FileCopy(sFileNameAndPath & ".perday.da2", sNewProjectNameAndPath & ".perday.da2")
                End If

                MsgBox("Subproject " & sFileNameOnly & " copied to " & sNewProjectNameAndPath & ".")
                frmSubProjectSelection_Load(Me, New System.EventArgs())
            End If
        End If


        Exit Sub

ErrorHandler:
        MsgBox("Sorry, could not create a copy of the subproject " & sFileNameOnly & ". Perhaps the destination is full or cannot be written to?" & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves the part of an item list whose IDs fall within the chosen range of days, using the
    ''' per-day last-item IDs to turn days into an ID range.
    ''' </summary>
    Private Sub cmdDateRestriction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDateRestriction.Click
        Dim sFileNameAndPath As String
        Dim sFileNameOnly As String
        Dim sPathOnly As String

        Dim iArray() As Integer
        Dim iCount, iFirstID, iLastID, iNewSubProjectCount As Integer
        Dim iCountStartDay, iCountEndDay As Integer
        Dim iItemCount As Integer

        Dim sNewProjectNameAndPath As String

        ' The combos hold day names in order, so index 0 is day 1.
        iCountStartDay = cboFirstDate.SelectedIndex + 1
        iCountEndDay = cboLastDate.SelectedIndex + 1


        ' Selecting the whole period would simply reproduce the source list, so it is rejected.
        If iCountEndDay = igOrderedTimeSeriesFileCount And iCountStartDay = 1 Then
            MsgBox("You must select a date range other than the full time period!")
            Exit Sub
        End If

        ' Only item lists carry day-ordered IDs, so feed mode is refused.
        If optProcessItemLists.Checked = True Then
            sFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sFileNameOnly, sPathOnly)
            sfdSaveFile.InitialDirectory = sgSubprojectFolder
        Else
            MsgBox("You must select an item list and check the <process item lists> option")
            Exit Sub
        End If

        If sFileNameAndPath <> "" Then
            sfdSaveFile.Title = "Enter a new name for the inverted subproject."
            ' Default name is the list name without its extension plus the two combo texts, for
            ' example "tech d1-d5" for "tech.dat" with days labelled d1 and d5.
            sfdSaveFile.FileName = sFileNameOnly.Substring(0, Len(sFileNameOnly) - 4) & " " & cboFirstDate.Items(cboFirstDate.SelectedIndex).ToString & "-" & cboLastDate.Items(cboLastDate.SelectedIndex).ToString
            If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> vbNullString Then
                sNewProjectNameAndPath = sfdSaveFile.FileName
                GiveNewProjectNameDatExtension(sNewProjectNameAndPath)

                ' Loads the source as flags indexed by item ID up to igLastFeedItemIDUsed.
                If b_LoadTextOrDatDataIntoArrays(sFileNameAndPath, "item", igLastFeedItemIDUsed, iArray, iItemCount) Then

                    If System.IO.File.Exists(sNewProjectNameAndPath) = True Then
                        If MsgBox("Are you sure you wish to overwrite the subproject" & sNewProjectNameAndPath & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                            Exit Sub
                        Else
                            Kill(sNewProjectNameAndPath)
                        End If
                    End If

                    ' Day 1 starts at ID 1.
                    If iCountStartDay = 1 Then
                        iFirstID = 1
                    Else
                        ' Later days start one past the last ID of the day before. Example: if
                        ' days end at IDs 100, 250 and 400, choosing days 2 to 3 gives IDs 101 to
                        ' 400.
                        iFirstID = igOrderedTimeSeriesLastItemTodayID(iCountStartDay - 1) + 1
                    End If
                    iLastID = igOrderedTimeSeriesLastItemTodayID(iCountEndDay)


                    ' If the first day comes after the last day, iFirstID exceeds iLastID, both
                    ' loops are skipped, and the file holds only a zero count.
                    For iCount = iFirstID To iLastID
                        If iArray(iCount) Then iNewSubProjectCount = iNewSubProjectCount + 1
                    Next iCount

                    ' Same layout as the other writers: count first, then the IDs in ascending
                    ' order.
                    FileOpen(2, sNewProjectNameAndPath, OpenMode.Binary, OpenAccess.Write)
                    FilePut(2, iNewSubProjectCount)
                    For iCount = iFirstID To iLastID
                        If iArray(iCount) Then FilePut(2, iCount)
                    Next iCount
                    FileClose(2)

                    LoadSelectedSubprojectItemIDsFromFile(sNewProjectNameAndPath)
                    MsgBox("Subproject " & sFileNameOnly & " saved as " & sNewProjectNameAndPath & " and is now loaded.")
                    frmSubProjectSelection_Load(Me, New System.EventArgs())
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected list file and any per-day companion files after a confirmation.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim sFileNameAndPath As String
        Dim sFileNameOnly As String
        Dim sPathOnly As String

        On Error GoTo ErrorHandler
        If optProcessItemLists.Checked = True Then
            sFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sFileNameOnly, sPathOnly)
        Else
            sFileNameAndPath = s_ChooseFeedListFileName(lstFeedLists.Text, sFileNameOnly, sPathOnly)
        End If

        If sFileNameAndPath <> "" Then
            ' No and Cancel both leave without deleting.
            If MsgBox("Are you sure you wish to delete the subproject " & sFileNameOnly & "? You will not be able to recover it, once deleted.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            ' The main file goes first; if that fails, the handler runs and the companions are
            ' left in place.
            Kill(sFileNameAndPath)
            If System.IO.File.Exists(sFileNameAndPath & ".perday.da1") Then Kill(sFileNameAndPath & ".perday.da1")
            If System.IO.File.Exists(sFileNameAndPath & ".perday.da2") Then Kill(sFileNameAndPath & ".perday.da2")

            MsgBox("Subproject " & sFileNameOnly & " deleted.")


            frmSubProjectSelection_Load(Me, New System.EventArgs())

        End If

        Exit Sub

ErrorHandler:
        MsgBox("Sorry, could not delete subproject " & sFileNameOnly & ". Perhaps it is stored somewhere that cannot be deleted?" & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads the selected list so it becomes current, then shows what GetSubProjectInfo reports
    ''' about it.
    ''' </summary>
    Private Sub cmdInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInfo.Click

        If optProcessItemLists.Checked = True Then
            LoadSubprojectItemList(lstSubProjects.Text)
        Else
            LoadSubprojectFeedList(lstFeedLists.Text)
        End If

        txtInfo.Visible = True
        Dim sInfo As String
        ' GetSubProjectInfo fills sInfo through ByRef.
        GetSubProjectInfo(sInfo)
        txtInfo.Text = sInfo

    End Sub

    ''' <summary>
    ''' Intersects two lists of the same kind over two clicks, in the same way as the merge button.
    ''' Only IDs flagged in both lists are written, and no file is written when none are shared.
    ''' </summary>
    Private Sub cmdIntersection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIntersection.Click
        ' Static, so the first pick survives to the second click. The second pick is also static,
        ' so the error message can name it.
        Static sgIntersection1ProjectFileNameOnly As String
        Static sgIntersection1ProjectFileNameAndPath As String
        Static sgIntersection1ProjectPathOnly As String
        Static sgIntersection2ProjectFileNameOnly As String
        Static sgIntersection2ProjectFileNameAndPath As String
        Static sgIntersection2ProjectPathOnly As String
        Dim iArrayA() As Integer
        Dim iArrayB() As Integer
        Dim iCountA, iCountB As Integer
        Dim iCount As Integer
        Dim iJointCount As Integer
        Dim sNewProjectNameAndPath As String

        On Error GoTo ErrorHandler
        If sgIntersection1ProjectFileNameAndPath = "" Then
            If optProcessItemLists.Checked = True Then
                sgIntersection1ProjectFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sgIntersection1ProjectFileNameOnly, sgIntersection1ProjectPathOnly)
                If sgIntersection1ProjectFileNameAndPath <> "" Then
                    optProcessFeedLists.Enabled = False
                End If
            Else
                sgIntersection1ProjectFileNameAndPath = s_ChooseFeedListFileName(lstFeedLists.Text, sgIntersection1ProjectFileNameOnly, sgIntersection1ProjectPathOnly)
                If sgIntersection1ProjectFileNameAndPath <> "" Then
                    optProcessItemLists.Enabled = False
                End If
            End If

            ' First click done; the other mode stays disabled until the second click.
            MsgBox("Please choose a second subproject and then click this button again to join them.")
        Else
            If optProcessItemLists.Checked = True Then
                ' Second click: resolve list B in the current mode.
                sgIntersection2ProjectFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sgIntersection2ProjectFileNameOnly, sgIntersection2ProjectPathOnly)
                sfdSaveFile.InitialDirectory = sgSubprojectFolder
            Else
                sgIntersection2ProjectFileNameAndPath = s_ChooseFeedListFileName(lstFeedLists.Text, sgIntersection2ProjectFileNameOnly, sgIntersection2ProjectPathOnly)
                sfdSaveFile.InitialDirectory = sgSubprojectFolder & "\feedlists\"
            End If
            optProcessFeedLists.Enabled = True
            optProcessItemLists.Enabled = True

            If sgIntersection2ProjectFileNameAndPath <> "" Then
                sfdSaveFile.Title = "Enter a new name for the intersected subproject."
                ' Suggested name joins both names without extensions, so "a.dat" and "b.dat" give
                ' "a AND b".
                sfdSaveFile.FileName = sgIntersection1ProjectFileNameOnly.Substring(0, Len(sgIntersection1ProjectFileNameOnly) - 4) & " AND " & sgIntersection2ProjectFileNameOnly.Substring(0, Len(sgIntersection2ProjectFileNameOnly) - 4)
                If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> vbNullString Then
                    Cursor = System.Windows.Forms.Cursors.WaitCursor
                    System.Windows.Forms.Application.DoEvents()
                    sNewProjectNameAndPath = sfdSaveFile.FileName
                    GiveNewProjectNameDatExtension(sNewProjectNameAndPath)

                    If optProcessItemLists.Checked = True Then

                        'item processing - input
                        If b_LoadTextOrDatDataIntoArrays(sgIntersection1ProjectFileNameAndPath, "item", igLastFeedItemIDUsed, iArrayA, iCountA) = True Then
                            If b_LoadTextOrDatDataIntoArrays(sgIntersection2ProjectFileNameAndPath, "item", igLastFeedItemIDUsed, iArrayB, iCountB) = True Then
                                For iCount = 1 To igLastFeedItemIDUsed
                                    ' And works bitwise on the integer flags, and an ID counts as
                                    ' shared when the result is nonzero.
                                    If iArrayA(iCount) And iArrayB(iCount) Then iJointCount = iJointCount + 1
                                Next iCount

                                'item processing - output
                                If iJointCount = 0 Then
                                    ' An empty intersection is reported and nothing is written,
                                    ' and the first pick is still cleared below.
                                    MsgBox("No common items! Result not saved.")
                                Else

                                    If System.IO.File.Exists(sNewProjectNameAndPath) = True Then
                                        If MsgBox("Are you sure you wish to overwrite the subproject" & sNewProjectNameAndPath & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                                            Exit Sub
                                        Else
                                            Kill(sNewProjectNameAndPath)
                                        End If
                                    End If

                                    ' Writes the shared count, then the shared IDs in ascending
                                    ' order.
                                    FileOpen(2, sNewProjectNameAndPath, OpenMode.Binary, OpenAccess.Write)
                                    FilePut(2, iJointCount)
                                    For iCount = 1 To igLastFeedItemIDUsed
                                        If iArrayA(iCount) And iArrayB(iCount) Then FilePut(2, iCount)
                                    Next iCount
                                    FileClose(2)

                                    LoadSelectedSubprojectItemIDsFromFile(sNewProjectNameAndPath)
                                    MsgBox("Subproject " & sgIntersection1ProjectFileNameOnly & " and " & sgIntersection2ProjectFileNameOnly & " intersected, saved as " & sNewProjectNameAndPath & " and is now loaded.")
                                    frmSubProjectSelection_Load(Me, New System.EventArgs())
                                End If
                            End If
                        End If
                    Else

                        'feed processing - input
                        If b_LoadTextOrDatDataIntoArrays(sgIntersection1ProjectFileNameAndPath, "feed", igFeedCount, iArrayA, iCountA) = True Then
                            If b_LoadTextOrDatDataIntoArrays(sgIntersection2ProjectFileNameAndPath, "feed", igFeedCount, iArrayB, iCountB) = True Then
                                For iCount = 1 To igFeedCount
                                    If iArrayA(iCount) And iArrayB(iCount) Then iJointCount = iJointCount + 1
                                Next iCount

                                'feed processing - output
                                If iJointCount = 0 Then
                                    MsgBox("No common feeds! Result not saved.")
                                Else
                                    If System.IO.File.Exists(sNewProjectNameAndPath) = True Then
                                        If MsgBox("Are you sure you wish to overwrite the subproject" & sNewProjectNameAndPath & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                                            Exit Sub
                                        Else
                                            Kill(sNewProjectNameAndPath)
                                        End If
                                    End If

                                    FileOpen(2, sNewProjectNameAndPath, OpenMode.Binary, OpenAccess.Write)
                                    FilePut(2, iJointCount)
                                    For iCount = 1 To igFeedCount
                                        If iArrayA(iCount) And iArrayB(iCount) Then FilePut(2, iCount)
                                    Next iCount
                                    FileClose(2)

                                    LoadSelectedSubprojectFeedIDsFromFile(sNewProjectNameAndPath, 0)
                                    MsgBox("Subproject " & sgIntersection1ProjectFileNameOnly & " and " & sgIntersection2ProjectFileNameOnly & " intersected, saved as " & sNewProjectNameAndPath & " and is now loaded.")
                                    frmSubProjectSelection_Load(Me, New System.EventArgs())
                                End If
                            End If
                        End If
                    End If
                    'Restart messes up cursor
                    Cursor = System.Windows.Forms.Cursors.Default
                End If
            End If

            ' Clears the first pick. An Exit Sub from an overwrite refusal returns before this
            ' line, so the first pick stays stored.
            sgIntersection1ProjectFileNameAndPath = ""
        End If
        Exit Sub

ErrorHandler:
        MsgBox("Sorry, could not intersect the two subprojects  " & sgIntersection1ProjectFileNameOnly & " and " & sgIntersection2ProjectFileNameOnly & ". Perhaps the destination is full or cannot be written to?" & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Writes the complement of the selected list, meaning every ID in range that the list does not
    ''' contain, to a name chosen by the user.
    ''' </summary>
    Private Sub cmdInvert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInvert.Click
        Dim sFileNameAndPath As String
        Dim sFileNameOnly As String
        Dim sPathOnly As String
        Dim sNewProjectNameAndPath As String

        If optProcessItemLists.Checked = True Then
            sFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sFileNameOnly, sPathOnly)
            sfdSaveFile.InitialDirectory = sgSubprojectFolder
        Else
            sFileNameAndPath = s_ChooseFeedListFileName(lstFeedLists.Text, sFileNameOnly, sPathOnly)
            sfdSaveFile.InitialDirectory = sgSubprojectFolder & "\feedlists\"
        End If

        If sFileNameAndPath <> "" Then
            sfdSaveFile.Title = "Enter a new name for the inverted subproject."
            ' Default name puts "not " before the list name without its extension, for example
            ' "not tech".
            sfdSaveFile.FileName = "not " & sFileNameOnly.Substring(0, Len(sFileNameOnly) - 4)
            If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> vbNullString Then
                sNewProjectNameAndPath = sfdSaveFile.FileName
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
                ' The new path is passed ByRef and gets .dat added inside, so the message below
                ' shows the final name.
                InvertSubproject(sFileNameAndPath, sFileNameOnly, sNewProjectNameAndPath)

                MsgBox("Subproject " & sFileNameOnly & " inverted, saved as " & sNewProjectNameAndPath & " and is now loaded.")
                Cursor = System.Windows.Forms.Cursors.Default
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the complement file and loads it. Every parameter is ByRef, so the .dat extension
    ''' added to sNewName reaches the caller.
    ''' </summary>
    Private Sub InvertSubproject(ByRef sFileNameAndPath As String, ByRef sFileNameOnly As String, ByRef sNewName As String)
        Dim iArray() As Integer
        Dim iCount, iCount2, iCount3 As Integer

        ' The extension is fixed before the existence check, so the overwrite prompt tests the
        ' real target name.
        GiveNewProjectNameDatExtension(sNewName)

        If optProcessItemLists.Checked = True Then

            'item processing
            If b_LoadTextOrDatDataIntoArrays(sFileNameAndPath, "item", igLastFeedItemIDUsed, iArray, iCount) Then

                If System.IO.File.Exists(sNewName) = True Then
                    If MsgBox("Are you sure you wish to overwrite the subproject" & sNewName & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                        Exit Sub
                    Else
                        Kill(sNewName)
                    End If
                End If
                FileOpen(2, sNewName, OpenMode.Binary, OpenAccess.Write)
                ' Header count is the ID range minus the loaded count. Example: 10 IDs with 3
                ' selected gives 7.
                FilePut(2, igLastFeedItemIDUsed - iCount)
                For iCount2 = 1 To igLastFeedItemIDUsed
                    If Not iArray(iCount2) Then
                        FilePut(2, iCount2)
                        iCount3 = iCount3 + 1
                    End If
                Next iCount2
                FileClose(2)

                ' Compares the IDs actually written with the header count; a mismatch is only
                ' reported, and the file is kept and loaded.
                If Not (iCount3 = igLastFeedItemIDUsed - iCount) Then
                    MsgBox("Error! iSavedCount <> igLastFeedItemIDUsed - iItemCount")
                End If
                LoadSelectedSubprojectItemIDsFromFile(sNewName)
                frmSubProjectSelection_Load(Me, New System.EventArgs())
            End If

        Else '****** Else do Feeds

            'Feed processing
            If b_LoadTextOrDatDataIntoArrays(sFileNameAndPath, "feed", igFeedCount, iArray, iCount) Then

                If System.IO.File.Exists(sNewName) = True Then
                    If MsgBox("Are you sure you wish to overwrite the subproject" & sNewName & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                        Exit Sub
                    Else
                        Kill(sNewName)
                    End If
                End If
                FileOpen(2, sNewName, OpenMode.Binary, OpenAccess.Write)
                ' Same header rule with the feed count: for example, 50 feeds with 12 listed gives
                ' 38.
                FilePut(2, igFeedCount - iCount)
                For iCount2 = 1 To igFeedCount
                    If Not iArray(iCount2) Then
                        FilePut(2, iCount2)
                        iCount3 = iCount3 + 1
                    End If
                Next iCount2
                FileClose(2)

                If Not (iCount3 = igFeedCount - iCount) Then
                    MsgBox("Error! iSavedCount <> igFeedCount - iFeedCount")
                End If
                LoadSelectedSubprojectFeedIDsFromFile(sNewName, 0)
                frmSubProjectSelection_Load(Me, New System.EventArgs())
            End If

        End If

    End Sub


    ''' <summary>
    ''' Loads the selected feed list so it is current, then writes the URLs of the selected feeds to
    ''' a text file in the project's reports folder.
    ''' </summary>
    Private Sub cmdListFeedURLs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdListFeedURLs.Click
        Dim sFileNameAndPath As String

        If lstFeedLists.Text = "" Then
            MsgBox("Please select a feed list first!")
            Exit Sub
        Else
            LoadSubprojectFeedList(lstFeedLists.Text)
        End If

        sfdSaveFile.InitialDirectory = sgRSSDataFolder & sgActiveProject & "reports"
        ' Replaces the last three characters with "txt", so "tech.dat" becomes "tech.txt".
        sfdSaveFile.FileName = lstFeedLists.Text.Substring(0, Len(lstFeedLists.Text) - 3) & "txt"
        sfdSaveFile.Title = "Enter a new name for the feed URL list [can be the same]."
        If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso Not sfdSaveFile.FileName = vbNullString Then
            sFileNameAndPath = sfdSaveFile.FileName
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            ' Works from the selection made current by the load above.
            modSubProject.SaveURLsOfCurrentlySelectedFeeds(sFileNameAndPath)
            Cursor = System.Windows.Forms.Cursors.Default
        End If


    End Sub

    ''' <summary>
    ''' Loads the entry in the current mode and closes the form; nothing is written to disk.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoad.Click

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        If optProcessItemLists.Checked = True Then
            LoadSubprojectItemList(lstSubProjects.Text)
        Else
            LoadSubprojectFeedList(lstFeedLists.Text)
        End If
        Cursor = System.Windows.Forms.Cursors.Default
		
		Me.Close()
	End Sub
	
    ''' <summary>
    ''' Renames the selected list and any per-day companion files to a name chosen by the user.
    ''' </summary>
    Private Sub cmdRename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRename.Click
        Dim sFileNameAndPath As String
        Dim sFileNameOnly As String
        Dim sPathOnly As String
        Dim sNewName As String

        On Error GoTo ErrorHandler
        If optProcessItemLists.Checked = True Then
            sFileNameAndPath = s_ChooseItemListFileName(lstSubProjects.Text, sFileNameOnly, sPathOnly)
            sNewName = sFileNameAndPath
            sfdSaveFile.InitialDirectory = sgSubprojectFolder
        Else
            sFileNameAndPath = s_ChooseFeedListFileName(lstFeedLists.Text, sFileNameOnly, sPathOnly)
            sNewName = sFileNameAndPath
            sfdSaveFile.InitialDirectory = sgSubprojectFolder & "\feedlists\"
        End If

        If sNewName <> "" Then
            sfdSaveFile.Title = "Enter a new name for the subproject."
            If sfdSaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso sfdSaveFile.FileName <> vbNullString Then
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
                Dim sNewProjectNameAndPath As String = sfdSaveFile.FileName
                ' The new name gets the old file's extension unless it already ends with it.
                GiveNewProjectNameSameExtensionAsOldProjectName(sFileNameOnly, sNewProjectNameAndPath)

                ' The main file is renamed first. If it fails, the handler runs and the companions
                ' keep their old names.
                FileSystem.Rename(sFileNameAndPath, sNewProjectNameAndPath)
                If System.IO.File.Exists(sFileNameAndPath & ".perday.da1") Then
                    FileSystem.Rename(sFileNameAndPath & ".perday.da1", sNewProjectNameAndPath & ".perday.da1")
                End If
                If System.IO.File.Exists(sFileNameAndPath & ".perday.da2") Then
                    FileSystem.Rename(sFileNameAndPath & ".perday.da2", sNewProjectNameAndPath & ".perday.da2")
                End If

                Cursor = System.Windows.Forms.Cursors.Default
                MsgBox("Subproject " & sFileNameOnly & " renamed as " & sNewProjectNameAndPath & ".")
                frmSubProjectSelection_Load(Me, New System.EventArgs())
            End If
        End If

        Exit Sub

ErrorHandler:
        MsgBox("Sorry, could not rename subproject " & sFileNameOnly & ". Perhaps the destination is full or cannot be written to?" & vbCrLf & Err.Description)
    End Sub

	''' <summary>
	''' Fills the date combos and both lists from the current folder state. The other handlers call
	''' it again after any change to the files on disk.
	''' </summary>
	Private Sub frmSubProjectSelection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim sFileName As String
		Dim iNumberOfFiles As Integer
		Dim iCount As Integer
		
        ' Errors are ignored from here on, for example setting SelectedIndex on an empty combo
        ' when there are no days.
        On Error Resume Next

        cboFirstDate.Items.Clear()
        cboLastDate.Items.Clear()

        iNumberOfFiles = igOrderedTimeSeriesFileCount

        ' Both combos get the same day names in the same order, so combo index i stands for day i
        ' + 1 in the date restriction.
        For iCount = 1 To iNumberOfFiles
            cboFirstDate.Items.Add(sgOrderedTimeSeriesFileName(iCount))
            cboLastDate.Items.Add(sgOrderedTimeSeriesFileName(iCount))
        Next iCount

        cboFirstDate.SelectedIndex = 0
        ' Defaults to the full period, which the date restriction refuses until the user narrows
        ' it.
        cboLastDate.SelectedIndex = igOrderedTimeSeriesFileCount - 1

        ' Sets this flag on the search form every time the subproject form loads or refreshes.
        frmSearch.DefInstance.bgParameterChange = True

        lstSubProjects.Items.Clear()
        ' The fixed entries go first, and their exact text is matched in LoadSubprojectItemList
        ' and s_ChooseItemListFileName, so any change must be made in all three places.
        lstSubProjects.Items.Add("[Use all data - ignore all subprojects]")
        lstSubProjects.Items.Add("[Browse for a text-based or different subproject item list file]")

        If System.IO.Directory.Exists(sgSubprojectFolder) Then
            ' Dir with a pattern starts a scan and Dir() with no argument returns the next match.
            ' Each loop finishes before the next scan starts.
            sFileName = Dir(sgSubprojectFolder & "\*.dat")
            While sFileName <> vbNullString
                ' Spam.dat is kept out of the list that users can pick from.
                If sFileName <> "Spam.dat" Then lstSubProjects.Items.Add(sFileName)
                sFileName = Dir()
            End While
        End If

        lstFeedLists.Items.Clear()
        ' The browse entry text must match the Case in LoadSubprojectFeedList and
        ' s_ChooseFeedListFileName.
        lstFeedLists.Items.Add("[Click here to browse for a different feed list file]")

        If System.IO.Directory.Exists(sgSubprojectFolder & "\feedlists") Then
            ' Feed lists may be binary .dat files or text .txt files, so both patterns are listed,
            ' .dat entries first.
            sFileName = Dir(sgSubprojectFolder & "\feedlists\*.dat")
            While sFileName <> vbNullString
                lstFeedLists.Items.Add(sFileName)
                sFileName = Dir()
            End While

            sFileName = Dir(sgSubprojectFolder & "\feedlists\*.txt")
            While sFileName <> vbNullString
                lstFeedLists.Items.Add(sFileName)
                sFileName = Dir()
            End While
        End If

        ' With no active subproject, closing the form means working without one, and the caption
        ' says so.
        If sgSubProjectName = "" Then
            cmdCancel.Text = "Don't use subproject"
        Else
            cmdCancel.Text = "Cancel"
        End If
	End Sub
	
	''' <summary>
	''' With the advanced frame visible, a click only switches to feed mode so the buttons act on
	''' this list; otherwise it loads the list and closes.
	''' </summary>
	Private Sub lstFeedLists_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFeedLists.SelectedIndexChanged

        If fraAdvancedOptions.Visible = True Then
            optProcessFeedLists.Checked = True
        Else
            LoadSubprojectFeedList(lstFeedLists.Text)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loads a feed list by entry text. The browse entry opens a file dialog, and any other entry
    ''' is read from the feedlists subfolder.
    ''' </summary>
    Private Sub LoadSubprojectFeedList(ByRef sName As String)
        Select Case sName
            Case "[Click here to browse for a different feed list file]"
                ofdOpenFile.Title = "Select a file of feed IDs. Can be a pre-created DAT file or a text file listing IDs of selected feeds."
                ofdOpenFile.InitialDirectory = sgRSSDataFolder & sgActiveProject
                If ofdOpenFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso ofdOpenFile.FileName <> vbNullString Then
                    Cursor = System.Windows.Forms.Cursors.WaitCursor
                    System.Windows.Forms.Application.DoEvents()
                    LoadSelectedSubprojectFeedIDsFromFile(ofdOpenFile.FileName, 0)
                End If
            Case Else
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
                ' The path is built from the list box text, not from sName; callers pass that same
                ' text.
                LoadSelectedSubprojectFeedIDsFromFile(sgSubprojectFolder & "\feedlists\" & lstFeedLists.Text, 0)
        End Select

        ' Resets the main window caption to the assembly name after a load.
        mdiMain.DefInstance.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Same switch as the feed list handler, for item lists.
    ''' </summary>
    Private Sub lstSubProjects_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSubProjects.SelectedIndexChanged

        If fraAdvancedOptions.Visible = True Then
            optProcessItemLists.Checked = True
        Else
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            LoadSubprojectItemList(lstSubProjects.Text)
            Cursor = System.Windows.Forms.Cursors.Default
            System.Windows.Forms.Application.DoEvents()
            Me.Close()
        End If


    End Sub

    ''' <summary>
    ''' Loads an item list by entry text, with the two fixed entries handled before the files in the
    ''' subproject folder.
    ''' </summary>
    Private Sub LoadSubprojectItemList(ByRef sName As String)
        Select Case sName
            Case "[Use all data - ignore all subprojects]"
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
                ' The use-all entry passes an empty path instead of a file.
                LoadSelectedSubprojectItemIDsFromFile("")
            Case "[Browse for a text-based or different subproject item list file]"
                ofdOpenFile.Title = "Select a file of Item IDs. Can be a pre-created DAT file or a text file listing IDs of selected items."
                ofdOpenFile.InitialDirectory = sgRSSDataFolder & sgActiveProject
                ' A cancelled dialog loads nothing, but the caption and cursor are still reset
                ' below.
                If ofdOpenFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If ofdOpenFile.FileName <> vbNullString Then
                        Cursor = System.Windows.Forms.Cursors.WaitCursor
                        System.Windows.Forms.Application.DoEvents()
                        LoadSelectedSubprojectItemIDsFromFile(ofdOpenFile.FileName)
                    End If
                End If
            Case Else
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
                LoadSelectedSubprojectItemIDsFromFile(sgSubprojectFolder & "\" & lstSubProjects.Text)
        End Select
        mdiMain.DefInstance.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Resolves a list entry to a full path and fills the name and folder through ByRef. It returns
    ''' an empty string for the use-all entry or a cancelled browse, which every caller checks
    ''' before going on.
    ''' </summary>
    Private Function s_ChooseItemListFileName(ByRef sItemListName As String, ByRef sFileNameOnly As String, ByRef sPathOnly As String) As String
        Select Case sItemListName
            Case "[Use all data - ignore all subprojects]"
                MsgBox("Must chose a file, can't select the [Use all data - ignore all subprojects] option!")
            Case "[Browse for a text-based or different subproject item list file]"
                ofdOpenFile.Title = "Select a file of Item IDs. Can be a pre-created DAT file or a text file listing IDs of selected items."
                ofdOpenFile.InitialDirectory = sgSubprojectFolder
                If ofdOpenFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso ofdOpenFile.FileName <> vbNullString Then
                    sFileNameOnly = s_GetFileNameOfFile(ofdOpenFile.FileName)
                    ' Keeps the folder up to and including the last "\", so "C:\d\a.txt" gives
                    ' "C:\d\".
                    sPathOnly = ofdOpenFile.FileName.Substring(0, InStrRev(ofdOpenFile.FileName, "\"))

                    s_ChooseItemListFileName = ofdOpenFile.FileName
                    Exit Function
                End If
            Case Else
                ' A plain entry is a file in the subproject folder. Example: "tech.dat" gives the
                ' folder, then "\tech.dat".
                sFileNameOnly = sItemListName
                sPathOnly = sgSubprojectFolder & "\"

                s_ChooseItemListFileName = sgSubprojectFolder & "\" & sItemListName
                Exit Function
        End Select

        ' Only reached when no branch returned a path.
        s_ChooseItemListFileName = ""
    End Function

    ''' <summary>
    ''' Same contract as s_ChooseItemListFileName, for files in the feedlists subfolder.
    ''' </summary>
    Private Function s_ChooseFeedListFileName(ByRef sFeedListName As String, ByRef sFileNameOnly As String, ByRef sPathOnly As String) As String
        Select Case sFeedListName
            Case "[Use all data - ignore all subprojects]"
                MsgBox("Must chose a file, can't select the [Use all data - ignore all subprojects] option!")
            Case "[Click here to browse for a different feed list file]"
                ofdOpenFile.Title = "Select a file of Item IDs. Can be a pre-created DAT file or a text file listing IDs of selected feeds."
                ofdOpenFile.InitialDirectory = sgSubprojectFolder & "\feedlists\"
                If ofdOpenFile.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso ofdOpenFile.FileName <> vbNullString Then
                    sFileNameOnly = s_GetFileNameOfFile(ofdOpenFile.FileName)
                    sPathOnly = ofdOpenFile.FileName.Substring(0, InStrRev(ofdOpenFile.FileName, "\"))

                    s_ChooseFeedListFileName = ofdOpenFile.FileName
                    Exit Function
                End If
            Case Else
                sFileNameOnly = sFeedListName
                ' The folder ends with a backslash, the same as on the browse path.
                sPathOnly = sgSubprojectFolder & "\feedlists\"

                s_ChooseFeedListFileName = sgSubprojectFolder & "\feedlists\" & sFeedListName
                Exit Function
        End Select

        s_ChooseFeedListFileName = ""
    End Function

    ''' <summary>
    ''' Appends the old name's last four characters unless the new name already ends with them.
    ''' Example: old "a.txt" and new "b" give "b.txt"; new "b.txt" is kept as it is.
    ''' </summary>
    Private Sub GiveNewProjectNameSameExtensionAsOldProjectName(ByRef sOldProjectName As String, ByRef sNewProjectName As String)

        ' Mid with a start position below 1 raises an error, so names shorter than four characters
        ' get the extension without the comparison.
        If Len(sNewProjectName) < 4 Then
            sNewProjectName = sNewProjectName & Mid(sOldProjectName, Len(sOldProjectName) - 3)
        Else
            If Not Mid(sNewProjectName, Len(sNewProjectName) - 3) = Mid(sOldProjectName, Len(sOldProjectName) - 3) Then
                sNewProjectName = sNewProjectName & Mid(sOldProjectName, Len(sOldProjectName) - 3)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends ".dat" unless the name already ends with it, so "report" becomes "report.dat" and
    ''' "x.dat" is kept as it is.
    ''' </summary>
    Private Sub GiveNewProjectNameDatExtension(ByRef sNewProjectName As String)

        If Len(sNewProjectName) < 4 Then
            sNewProjectName = sNewProjectName & ".dat"
        Else
            If Not Mid(sNewProjectName, Len(sNewProjectName) - 3) = ".dat" Then
                sNewProjectName = sNewProjectName & ".dat"
            End If
        End If

    End Sub


End Class
