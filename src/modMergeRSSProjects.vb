''' <summary>
''' Builds a new RSS project by copying the active project and then appending each project picked in
''' a selection dialog, shifting the added feed numbers past those already present. MergeRSSProjects
''' gathers the choices, calls b_CreateNewProjectCopyOfCurrentProject to create the folders and copy
''' the active project, and then calls MergeProjects once for each selected project against the new
''' project. A separate public function copies the active project while dropping banned feeds and
''' renumbering the rest. The selection count and names are read after the dialog closes, and VB
''' file numbers 1 and 2 are used throughout.
''' </summary>
Module modMergeRSSProjects
    Public igSelectedProjectCount As Integer
    Public sgSelectedProjects(100) As String
    Public sgNewProjectName As String
    Sub MergeRSSProjects()
        On Error GoTo DiaErr1
        Dim bWithFeedData As Boolean
        'get project names to merge
        frmProjectSelection.DefInstance.ShowDialog()
        Application.DoEvents()

        ' igSelectedProjectCount and sgSelectedProjects(1 to count) are read only after the dialog
        ' closes; the array holds at most 100 names above index 0.
        If igSelectedProjectCount = 0 Then
            MsgBox("No projects selected: nothing done.")
            Exit Sub
        End If

        If MsgBox("Do you want to merge the time series feed data from the two projects? YES normally.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            bWithFeedData = True
        End If

        Dim u As Integer
        ' sgActiveProject ends in a separator character, as the paths built from it elsewhere
        ' show, so dropping its last character gives the bare name; with active "News\" and
        ' selected "Blogs" the suggested name is "News + Blogs".
        sgNewProjectName = Left(sgActiveProject, Len(sgActiveProject) - 1)
        For u = 1 To igSelectedProjectCount
            sgNewProjectName = sgNewProjectName & " + " & sgSelectedProjects(u)
        Next u

        sgNewProjectName = InputBox("Choose a name for the new combined project", "New Project Name", sgNewProjectName)
        If sgNewProjectName = "" Then
            MsgBox("No project name given: nothing done.")
            Exit Sub
        End If
        Dim sWhichSubFolder As String
        ' The folder is placed between the project path and each file name, so it needs a leading
        ' and a trailing backslash, as in the default.
        sWhichSubFolder = InputBox("Which folder contains the RSS feed data to be merged?", "e.g., \time series\ if not processed", "\time series plain text\")
        If sWhichSubFolder = "" Then
            MsgBox("No folder given: nothing done.")
            Exit Sub
        End If

        mdiMain.DefInstance.Text = "Creating copy of current project"
        Application.DoEvents()
        'I'll create the new project folder by making a copy of the original.
        If b_CreateNewProjectCopyOfCurrentProject(sgNewProjectName, sWhichSubFolder, bWithFeedData) = False Then
            MsgBox("Could not create new project." & sgNewProjectName)
            Exit Sub
        End If


        ' Each added project is offset by the feed count found in the merged index at that moment,
        ' so the projects are numbered one after another in selection order.
        For u = 1 To igSelectedProjectCount
            mdiMain.DefInstance.Text = "Merging data from additional project" & Str(u)
            Application.DoEvents()
            ' First do merge of rssindex: easy
            MergeProjects(sgNewProjectName, sgSelectedProjects(u), sWhichSubFolder, bWithFeedData)
        Next u
        mdiMain.DefInstance.Text = "Finished!"
        Application.DoEvents()

        Exit Sub
DiaErr1:
        ' Errors raised inside MergeProjects, which has no handler of its own, arrive here; file
        ' numbers 1 and 2 are closed so later calls can reopen them, and the new project stays as
        ' far as the merge got.
        FileClose(1, 2)
        MsgBox("Error in MergeRSSProjects. Cancelling operation")
        Exit Sub

    End Sub
    ''' <summary>
    ''' Appends one project's index, latest feed files, banned list, optional time series files and
    ''' about text to the base project, in that order, adding the base project's last feed number to
    ''' every feed number taken from the added project.
    ''' </summary>
    Private Sub MergeProjects(ByRef sBasicProject As String, ByRef sProjectToAdd As String, ByRef sTextFolderToMerge As String, ByVal bWithFeedData As Boolean)
        'To merge the indexes I can just add one to the other, after first updating the ids to take of the existing number of feeds in the new project
        Dim iTotalLinesInMergedProject As Integer
        Dim iInStr As Integer
        Dim sLine As String
        Dim iCurrentFeed As Integer
        Dim sNextFeedToMerge As String
        Dim sNextMergedFeed As String

        mdiMain.DefInstance.Text = "Making joint RSS file"
        Application.DoEvents()
        ' Only the last line is kept, and the number before its first tab is taken as the existing
        ' feed count, so that line must contain a tab; a last line "250<tab>..." gives an offset
        ' of 250.
        FileOpen(1, modRSSData.sgRSSDataFolder & sBasicProject & "\rssindex.txt", OpenMode.Input)
        While Not EOF(1)
            sLine = LineInput(1)
        End While
        FileClose(1)
        iTotalLinesInMergedProject = Val(Left(sLine, InStr(sLine, Chr(9)) - 1))

        FileOpen(1, modRSSData.sgRSSDataFolder & sProjectToAdd & "\rssindex.txt", OpenMode.Input)
        FileOpen(2, modRSSData.sgRSSDataFolder & sBasicProject & "\rssindex.txt", OpenMode.Append)
        iCurrentFeed = 0
        While Not EOF(1)
            sLine = LineInput(1)
            iInStr = InStr(sLine, Chr(9))
            iCurrentFeed = iCurrentFeed + 1
            PrintLine(2, Format(iCurrentFeed + iTotalLinesInMergedProject, "") & Mid(sLine, iInStr))
            sNextFeedToMerge = modRSSData.sgRSSDataFolder & sProjectToAdd & "\latest feed\" & iCurrentFeed & ".xml"
            sNextMergedFeed = modRSSData.sgRSSDataFolder & sBasicProject & "\latest feed\" & Format(iCurrentFeed + iTotalLinesInMergedProject, "") & ".xml"
            ' Feed files are found by that same position; File.Copy does not overwrite, so an
            ' existing target raises an error that ends the merge in the caller's handler.
            If System.IO.File.Exists(sNextFeedToMerge) = True Then
                System.IO.File.Copy(sNextFeedToMerge, sNextMergedFeed)
            End If
        End While
        FileClose(1, 2)
        If System.IO.File.Exists(modRSSData.sgRSSDataFolder & sProjectToAdd & "\Banned TimeSeries.txt") = True Then
            FileOpen(1, modRSSData.sgRSSDataFolder & sProjectToAdd & "\Banned TimeSeries.txt", OpenMode.Input)
            FileOpen(2, modRSSData.sgRSSDataFolder & sBasicProject & "\Banned TimeSeries.txt", OpenMode.Append)
            Dim iFeedID As Integer
            While Not EOF(1)
                sLine = LineInput(1)
                ' Only lines whose leading number is positive are carried over, each shifted by
                ' the offset.
                iFeedID = Val(sLine)
                If iFeedID > 0 Then
                    PrintLine(2, Format(iFeedID + iTotalLinesInMergedProject, ""))
                End If
            End While
            FileClose(1, 2)
        End If

        If bWithFeedData = True Then
            'Add all the feed files into the new project.
            Dim sWhichFile As String
            Dim iStartTokenNumber As Integer
            Dim iEndTokenNumber As Integer
            Dim dFeedDate As Date
            Dim iTotalItems As Integer

            ' Dir with a pattern starts the listing and Dir() with no argument continues it, so
            ' nothing inside this loop may start another Dir listing.
            sWhichFile = Dir(modRSSData.sgRSSDataFolder & sProjectToAdd & sTextFolderToMerge & "*.*", FileAttribute.Normal)
            Do While sWhichFile <> ""   ' Start the loop.
                mdiMain.DefInstance.Text = "Adding " & sWhichFile & " from " & sProjectToAdd & " to " & sBasicProject
                Application.DoEvents()
                FileOpen(1, modRSSData.sgRSSDataFolder & sProjectToAdd & sTextFolderToMerge & sWhichFile, OpenMode.Input)
                ' Append mode creates the target when the new project lacks that file; otherwise
                ' the incoming lines go after the ones already copied.
                FileOpen(2, modRSSData.sgRSSDataFolder & sBasicProject & sTextFolderToMerge & sWhichFile, OpenMode.Append)

                While Not EOF(1)
                    sLine = LineInput(1)
                    ' Only lines longer than the 14-character marker are examined; every other
                    ' line is written through unchanged.
                    If Len(sLine) > 14 Then
                        If Left(sLine, 14) = "<!--itemstart " Then
                            Dim bFeedVariablesOK As Boolean
                            Dim sFeedURL As String
                            Dim sItemDateText As String = ""
                            bFeedVariablesOK = True
                            ' The heading is parsed into its fields and rebuilt, with only the
                            ' value returned in iEndTokenNumber shifted by the offset and the
                            ' other fields written back as read.
                            modSingleFeedAnalysis.ExtractDataFromFeedItemHeading(sLine, dFeedDate, iStartTokenNumber, iEndTokenNumber, iTotalItems, bFeedVariablesOK, sFeedURL, sItemDateText)
                            iEndTokenNumber = iEndTokenNumber + iTotalLinesInMergedProject
                            ' The heading keeps its own date text, time included.
                            PrintLine(2, modSingleFeedAnalysis.s_MakeFeedItemHeading(dFeedDate, iStartTokenNumber, iEndTokenNumber, iTotalItems, sFeedURL, sItemDateText))
                        Else
                            PrintLine(2, sLine)
                        End If
                    Else
                        PrintLine(2, sLine)
                    End If
                End While
                FileClose(1, 2)
                sWhichFile = Dir()   ' Get next entry.
            Loop
        End If

        'Update 22 Dec 2015
        FileOpen(2, modRSSData.sgRSSDataFolder & sBasicProject & "\about.txt", OpenMode.Append)
        ' about.txt is opened for append before the added project is checked, so the base project
        ' gets the file even if it lacked one, and the note names the added project either way.
        If System.IO.File.Exists(modRSSData.sgRSSDataFolder & sProjectToAdd & "\about.txt") = True Then
            FileOpen(1, modRSSData.sgRSSDataFolder & sProjectToAdd & "\about.txt", OpenMode.Input)
            PrintLine(2)
            PrintLine(2, "About the following project which was combined with the above project(s): " & sProjectToAdd)
            While Not EOF(1)
                sLine = LineInput(1)
                PrintLine(2, sLine)
            End While
            FileClose(1)
        Else
            PrintLine(2)
            PrintLine(2, "The following project was combined with the above project(s): " & sProjectToAdd)
        End If
        FileClose(2)
    End Sub

    ''' <summary>
    ''' Returns True only after every copy succeeds; an existing folder returns False at once, and
    ''' any copy error goes to CantCopy, which leaves the result False.
    ''' </summary>
    Private Function b_CreateNewProjectCopyOfCurrentProject(ByRef sNewProjectName As String, ByRef sTextFolderToMerge As String, ByRef bWithFeedData As Boolean) As Boolean
        If b_CreateNewProjectFolders(modRSSData.sgRSSDataFolder & sNewProjectName) = False Then
            b_CreateNewProjectCopyOfCurrentProject = False
            Exit Function
        End If

        On Error GoTo CantCopy
        ' Active project paths join file names with no separator, while the new project gets one.
        ' rssindex.txt is the one file copied without an existence check, so its absence goes
        ' straight to CantCopy.
        FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "rssindex.txt", modRSSData.sgRSSDataFolder & sNewProjectName & "\rssindex.txt")
        If System.IO.File.Exists(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "indexing options.txt") = True Then
            FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "indexing options.txt", modRSSData.sgRSSDataFolder & sNewProjectName & "\indexing options.txt")
        End If
        If System.IO.File.Exists(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "Banned TimeSeries.txt") = True Then
            FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "Banned TimeSeries.txt", modRSSData.sgRSSDataFolder & sNewProjectName & "\Banned TimeSeries.txt")
        End If
        If System.IO.File.Exists(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "About.txt") = True Then
            ' An existing About.txt is copied as about.txt; otherwise a one-line about.txt is
            ' written naming the source project.
            FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "About.txt", modRSSData.sgRSSDataFolder & sNewProjectName & "\about.txt")
        Else
            FileOpen(2, modRSSData.sgRSSDataFolder & sNewProjectName & "\about.txt", OpenMode.Output)
            PrintLine(2, "This project includes a copy of the project <" & zPARSEURL.s_Chop(sgActiveProject) & ">.")
            FileClose(2)
        End If
        'need to create a warning file "ids not consecutive" since this new project will be inconsistent with the time series files and it would be awkward to change them all
        FileOpen(2, modRSSData.sgRSSDataFolder & sNewProjectName & "\item ids not consecutive.txt", OpenMode.Output)
        PrintLine(2, "the item ids are not consecutive in this project. This will be rectified and this file deleted when the project is indexed.")
        FileClose(2)

        'Now I need to copy all the feeds over
        Dim sWhichFile As String
        ' Time series files are copied only when feed data is merged, into the same subfolder
        ' name, which must be one that b_CreateNewProjectFolders makes or FileCopy fails into
        ' CantCopy.
        If bWithFeedData = True Then
            'Copy all the feed files into the new project.
            sWhichFile = Dir(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & sTextFolderToMerge & "*.*", FileAttribute.Normal)
            Do While sWhichFile <> ""   ' Start the loop.
                FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & sTextFolderToMerge & sWhichFile, modRSSData.sgRSSDataFolder & sNewProjectName & sTextFolderToMerge & sWhichFile)
                sWhichFile = Dir()  ' Get next entry.
            Loop
        End If
        ' The latest feed files are always copied under their own names, before MergeProjects adds
        ' files with shifted numbers.
        sWhichFile = Dir(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "latest feed\*.*", FileAttribute.Normal)
        Do While sWhichFile <> ""   ' Start the loop.
            FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "latest feed\" & sWhichFile, modRSSData.sgRSSDataFolder & sNewProjectName & "\latest feed\" & sWhichFile)
            sWhichFile = Dir()  ' Get next entry.
        Loop
        b_CreateNewProjectCopyOfCurrentProject = True
        Exit Function
CantCopy:
        MsgBox("Can't copy files when creating new project " & sNewProjectName & " Perhaps run out of disk space? " & Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Makes a new project holding only the unbanned feeds of the active project, renumbered
    ''' consecutively, with their latest feed files; no time series data or banned list is copied,
    ''' and the result is True only when the whole copy completes.
    ''' </summary>
    Public Function b_CreateNewProjectCopyOfCurrentProjectWithoutBannedFeedsWithoutTimeSeriesData(ByRef sNewProjectName As String) As Boolean
        'if not analysing time series should copy all other data but not Time series and time series data.
        If b_CreateNewProjectFolders(modRSSData.sgRSSDataFolder & sNewProjectName) = False Then
            b_CreateNewProjectCopyOfCurrentProjectWithoutBannedFeedsWithoutTimeSeriesData = False
            Exit Function
        End If

        On Error GoTo CantCopy
        If System.IO.File.Exists(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "indexing options.txt") = True Then
            FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "indexing options.txt", modRSSData.sgRSSDataFolder & sNewProjectName & "\indexing options.txt")
        End If
        If System.IO.File.Exists(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "About.txt") = True Then
            FileCopy(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "About.txt", modRSSData.sgRSSDataFolder & sNewProjectName & "\About.txt")
        End If
        Dim oSW As System.IO.StreamWriter
        ' The writer appends, so when About.txt was just copied the note follows its text, since
        ' Windows paths ignore case; otherwise about.txt holds only the note.
        oSW = New System.IO.StreamWriter(modRSSData.sgRSSDataFolder & sNewProjectName & "\about.txt", True)
        oSW.WriteLine("This project is a copy of the feeds in the project <" & zPARSEURL.s_Chop(sgActiveProject) & "> without the banned feeds.")
        oSW.Close()

        'I can't just copy everything over. Need to assess whether each feed is banned as it goes over.
        modRSSTimeSeries.RegisterFeedsAsBanned()
        If bgSomeFeedsBanned = False Then
            MsgBox("Warning - there are no banned feeds!")
        End If
        'Now I need to copy all the feeds over apart from the banned feeds
        Dim sLine As String
        Dim skeepFeedIDs As Integer
        Dim iOldFeedID As Integer
        Dim sOldFeed As String
        Dim sNewFeed As String
        Dim oReader As System.IO.StreamReader
        Dim oWriter As System.IO.StreamWriter

        oReader = New System.IO.StreamReader(modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "rssindex.txt")
        oWriter = New System.IO.StreamWriter(modRSSData.sgRSSDataFolder & sNewProjectName & "\rssindex.txt")
        sLine = oReader.ReadLine()
        Do While Not sLine Is Nothing
            If sLine <> "" Then
                ' Old feed numbers come from the position of each non-empty line, and only
                ' unbanned feeds advance the new number: with feeds 1, 2 and 3 and feed 2 banned,
                ' feed 3 becomes 2 and its 3.xml is copied as 2.xml.
                iOldFeedID = iOldFeedID + 1
                If bgFeedBanned(iOldFeedID) = False Then
                    skeepFeedIDs = skeepFeedIDs + 1
                    ' Everything from the first tab on is kept after the new number; a non-empty
                    ' line without a tab makes Substring raise, which goes to CantCopy.
                    oWriter.WriteLine(skeepFeedIDs & sLine.Substring(sLine.IndexOf(Chr(9))))
                    sOldFeed = modRSSData.sgRSSDataFolder & modRSSData.sgActiveProject & "\latest feed\" & iOldFeedID & ".xml"
                    sNewFeed = modRSSData.sgRSSDataFolder & sNewProjectName & "\latest feed\" & skeepFeedIDs & ".xml"
                    If System.IO.File.Exists(sOldFeed) = True Then
                        System.IO.File.Copy(sOldFeed, sNewFeed)
                    End If
                End If
            End If
            sLine = oReader.ReadLine()
        Loop
        oReader.Close()
        oWriter.Close()
        MsgBox(skeepFeedIDs & " feed IDs copied out of " & iOldFeedID)
        b_CreateNewProjectCopyOfCurrentProjectWithoutBannedFeedsWithoutTimeSeriesData = True
        Exit Function
CantCopy:
        ' Either stream may still be Nothing if the error came before it was opened, so each is
        ' closed only if it exists.
        If Not oReader Is Nothing Then oReader.Close()
        If Not oWriter Is Nothing Then oWriter.Close()
        MsgBox("Can't copy files when creating new project " & sNewProjectName & " Perhaps run out of disk space? " & Err.Description)
        Exit Function
    End Function


    ''' <summary>
    ''' Refuses an existing project folder, then creates the project root and its six standard
    ''' subfolders; any creation error shows a message and returns False.
    ''' </summary>
    Private Function b_CreateNewProjectFolders(ByRef sNewProjectNameAndPath As String) As Boolean
        If System.IO.Directory.Exists(sNewProjectNameAndPath) = True Then
            MsgBox("Can't create new project " & sNewProjectNameAndPath & ". A project with this name already exists.")
            Return False
        End If
        Try
            System.IO.Directory.CreateDirectory(sNewProjectNameAndPath)
            System.IO.Directory.CreateDirectory(sNewProjectNameAndPath & "\time series")
            System.IO.Directory.CreateDirectory(sNewProjectNameAndPath & "\time series plain text")
            System.IO.Directory.CreateDirectory(sNewProjectNameAndPath & "\time series date sorted")
            System.IO.Directory.CreateDirectory(sNewProjectNameAndPath & "\latest feed")
            System.IO.Directory.CreateDirectory(sNewProjectNameAndPath & "\reports")
            System.IO.Directory.CreateDirectory(sNewProjectNameAndPath & "\subprojects")
            '20 Dec 2015
        Catch ex As Exception
            ' The third MsgBox argument is the title, so the exception message appears there.
            MsgBox("Can't create new project " & sNewProjectNameAndPath & " or subfolders. Perhaps a project with this name already exists?", , ex.Message)
            Return False
        End Try
        Return True
    End Function
End Module
