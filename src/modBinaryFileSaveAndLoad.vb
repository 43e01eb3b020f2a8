''' <summary>
''' Stores integer X–Y pairs on disk as binary files split into pages, reads them back, and provides
''' array, set and file helpers around that format. Saving sorts pairs by X, except in the
''' same-order format. It picks a page for each X either by integer division by the page size or by
''' a scaled natural log. Each page goes to base.pageN.dat, either as flat X,Y pairs or as list
''' records of X, a count and that many Ys, and the loaders compute the same page number and scan
''' that one file. The merge routines combine two list-format files ordered by X, and the
''' PagedFile-based routines merge many loaded page files into one. Most file work uses VB file
''' numbers 1 to 3, while the forward-reading loader keeps number 126 open between calls until told
''' to close it.
''' </summary>
Module modBinaryFileSaveAndLoad
    Public sgTweeterUsernameFile As String = ""
    ''' <summary>
    ''' Scales the natural log of X into a page number in index mode, so X = 100 gives 10 × 4.605 =
    ''' 46.05, rounded to page 46. It is a public variable rather than a constant, so it must hold
    ''' the same value when pages are loaded as when they were saved, or the loaders look in the
    ''' wrong file.
    ''' </summary>
    Public INDEX_LOG_MULTIPLIER As Short = 10
    ''' <summary>
    ''' Starting upper bound given to the caller's arrays when they pass a maximum size of 0; the
    ''' loaders then double it whenever more room is needed.
    ''' </summary>
    Private Const DEFAULT_INITIAL_ARRAY_SIZE As Short = 1000
    ''' <summary>
    ''' Page width used when the caller passes a page size of 0: X values 0 to 499 go to page 0, 500
    ''' to 999 to page 1, and so on.
    ''' </summary>
    Public Const DEFAULT_SAVE_PAGE_SIZE As Short = 500
    ''' <summary>
    ''' List layout (X, count, that many Ys) written in the array's own order: the save routines
    ''' skip the sort for this type and always open page files for appending.
    ''' </summary>
    Public Const ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT As Short = -1
    ''' <summary>
    ''' Flat layout: every X,Y pair is written as two 4-byte integers, in X-sorted order.
    ''' </summary>
    Public Const ARRAY_SAVE_ALL_ITEMS As Short = 0
    ''' <summary>
    ''' Flat layout in which a pair equal to the element just before it in the sorted array is not
    ''' written again.
    ''' </summary>
    Public Const ARRAY_SAVE_ALL_UNIQUE_ITEMS As Short = 1
    ''' <summary>
    ''' List layout after sorting: each run of equal X becomes one record of X, the run length, then
    ''' the run's Y values.
    ''' </summary>
    Public Const ARRAY_SAVE_TARGET_LIST_FORMAT As Short = 2
    ''' <summary>
    ''' List layout after sorting in which a Y equal to the previous Y in the same run is dropped,
    ''' and the count covers only the Ys written.
    ''' </summary>
    Public Const ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT As Short = 3

    ''' <summary>
    ''' Appends to iY every Y stored for iXToGet, reading only the page file that X belongs to.
    ''' iCurrentArrayCount is the last used slot (slot 0 stays unused) and is advanced in place, so
    ''' several calls can build up one result. An iArrayMaxSize of 0 makes it allocate the array;
    ''' otherwise the caller's array and bound are kept and doubled as needed.
    ''' </summary>
    Public Sub LoadYValuesFromBinaryFilesInPages(ByRef sBaseFileNameAndPath As String, ByRef iY() As Integer, ByRef iCurrentArrayCount As Integer, ByRef iArrayMaxSize As Integer, ByRef iArrayType As Integer, ByRef iXToGet As Integer, Optional ByRef iPageSize As Integer = 0, Optional ByRef iIsIndex As Integer = 0)
        'This procedure loads all Y values for a particular X.

        Dim iPageToGet As Integer
        Dim iMultipliers As Integer
        Dim iCurrentMultiplier As Integer
        Dim iY_Value As Integer
        Dim iNextX As Integer

        On Error GoTo ProcError

        ' A page size of 0 is also replaced in the caller's variable, since the parameter is
        ' ByRef.
        If iPageSize = 0 Then iPageSize = DEFAULT_SAVE_PAGE_SIZE
        If iArrayMaxSize = 0 Then
            iArrayMaxSize = DEFAULT_INITIAL_ARRAY_SIZE
            ReDim iY(iArrayMaxSize)
        End If

        ' Index mode needs a positive X: the log of 0 has no finite value, so X = 0 returns with
        ' nothing loaded.
        If iIsIndex <> 0 Then
            If iXToGet = 0 Then
                Exit Sub
            Else
                iPageToGet = INDEX_LOG_MULTIPLIER * Math.Log(iXToGet)
            End If
        Else 'normal paging
            ' Integer division picks the page: X = 1234 with page size 500 gives page 2, file
            ' base.page2.dat.
            iPageToGet = iXToGet \ iPageSize
        End If

        ' A missing page file means no Ys are stored for this X; the arrays and count are left as
        ' they are.
        If Not My.Computer.FileSystem.FileExists(sBaseFileNameAndPath & ".page" & Format(iPageToGet) & ".dat") Then Exit Sub

        ' File number 1 is used by most routines in this module, and opening a number that is
        ' already open raises an error, so this must not run while another of them holds number 1.
        FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPageToGet) & ".dat", OpenMode.Binary, OpenAccess.Read)

        Select Case iArrayType
            Case ARRAY_SAVE_ALL_ITEMS, ARRAY_SAVE_ALL_UNIQUE_ITEMS
                ' Flat pages have no index, so the whole file is read. Each Y is read into the
                ' next slot, and the slot is given back when its X is not the one wanted, to be
                ' overwritten by the next pair.
                Do Until EOF(1)
                    iCurrentArrayCount = iCurrentArrayCount + 1
                    ' Grows by doubling before the write: a count of 1001 on a 1000-slot array
                    ' makes the bound 2000 while keeping the values already loaded.
                    If iCurrentArrayCount > iArrayMaxSize Then
                        iArrayMaxSize = iArrayMaxSize * 2
                        ReDim Preserve iY(iArrayMaxSize)
                    End If
                    FileGet(1, iNextX)
                    FileGet(1, iY(iCurrentArrayCount))
                    If iNextX <> iXToGet Then iCurrentArrayCount = iCurrentArrayCount - 1
                Loop
            Case ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT, ARRAY_SAVE_TARGET_LIST_FORMAT, ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT
                ' List pages are walked record by record: read the X and its count, then either
                ' take that many Ys or read past them to reach the next record header.
                Do Until EOF(1)
                    FileGet(1, iNextX)
                    FileGet(1, iMultipliers)
                    If iXToGet = iNextX Then
                        'load all subarrays if memory array smaller than required
                        Do Until iCurrentArrayCount + iMultipliers <= iArrayMaxSize
                            iArrayMaxSize = iArrayMaxSize * 2
                            ReDim Preserve iY(iArrayMaxSize)
                        Loop
                        'load in all the items
                        For iCurrentMultiplier = 1 To iMultipliers
                            iCurrentArrayCount = iCurrentArrayCount + 1
                            FileGet(1, iY(iCurrentArrayCount))
                        Next

                        ' The first record with the wanted X is taken and the search stops there,
                        ' so at most one record per X is returned from a page.
                        FileClose(1)
                        Exit Sub
                    Else
                        'Don't need this one; skip through the items
                        For iCurrentMultiplier = 1 To iMultipliers
                            FileGet(1, iY_Value)
                        Next
                    End If
                Loop
        End Select


' The flat-page path and the error path both end here, so number 1 is closed after either.
ProcExit:
        FileClose(1)
        Exit Sub

' Any runtime error asks the user whether to quit. Yes ends the whole program with End; No closes
' the file and returns with whatever was loaded so far.
ProcError:
        If MsgBox("Some kind of error in  LoadYValuesFromBinaryFilesInPages" & vbNewLine & Err.Description & vbNewLine & vbNewLine & "Quit now?", vbYesNo) = vbYes Then
            End
        End If
        GoTo ProcExit

    End Sub
    ''' <summary>
    ''' Performs the same lookup as LoadYValuesFromBinaryFilesInPages, but for callers that ask for
    ''' X values in rising order: the page file stays open on number 126 between calls, and reading
    ''' resumes where the last call stopped. The Static variables carry that open file, its page,
    ''' its base name and the last X header read from one call to the next. Call with
    ''' bCloseFilesAndDoNothing, as CloseAllOpenFilesInThisModule does, to release the number when
    ''' finished.
    ''' </summary>
    Public Sub LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen(ByRef sBaseFileNameAndPath As String, ByRef iY() As Integer, ByRef iCurrentArrayCount As Integer, ByRef iCurrentArrayMaxSize As Integer, ByRef iArrayType As Integer, ByRef iXToGet As Integer, Optional ByRef iPageSize As Integer = 0, Optional ByRef iAllowMissingValues As Integer = 0, Optional ByRef bIsIndex As Boolean = False, Optional ByVal bCloseFilesAndDoNothing As Boolean = False)
        'This procedure loads all Y values for a particular X.

        Static bFileOpen As Boolean
        Static iCurrentFilePage As Integer
        Static iLastXInPage As Integer
        Static sCurrentBaseFileNameAndPath As String

        Dim iPageToGet As Integer
        Dim iMultipliers As Integer
        Dim iCurrentMultiplier As Integer
        Dim iNextX As Integer

        On Error GoTo ProcError

        ' Close-only mode ignores the other arguments; clearing the stored name makes the next
        ' call open its file afresh.
        If bCloseFilesAndDoNothing Then
            If bFileOpen Then
                FileClose(126)
                sCurrentBaseFileNameAndPath = ""
                bFileOpen = False
            End If
            Exit Sub
        End If

        If iPageSize = 0 Then iPageSize = DEFAULT_SAVE_PAGE_SIZE
        If iCurrentArrayMaxSize = 0 Then
            iCurrentArrayMaxSize = DEFAULT_INITIAL_ARRAY_SIZE
            ReDim iY(iCurrentArrayMaxSize)
        End If

        If bIsIndex Then
            ' The page number is computed exactly as in the save routine, so the same file is
            ' found.
            iPageToGet = INDEX_LOG_MULTIPLIER * Math.Log(iXToGet)
        Else 'normal paging
            iPageToGet = iXToGet \ iPageSize
        End If

        ' The open file is reused only for the same base name and page; otherwise it is closed and
        ' the right one is opened below.
        If (iPageToGet <> iCurrentFilePage Or sCurrentBaseFileNameAndPath <> sBaseFileNameAndPath) And bFileOpen Then
            FileClose(126)
            bFileOpen = False
        ElseIf bFileOpen And iXToGet <= iLastXInPage Then
            FileClose(126) 'this X must be in already read file
            bFileOpen = False
        End If


        If bFileOpen = False Then
            ' With no file for the page, the call returns with bFileOpen still False, so the next
            ' call tries again.
            If Not My.Computer.FileSystem.FileExists(sBaseFileNameAndPath & ".page" & Format(iPageToGet) & ".dat") Then Exit Sub
            FileOpen(126, sBaseFileNameAndPath & ".page" & Format(iPageToGet) & ".dat", OpenMode.Binary, OpenAccess.Read)
            bFileOpen = True
            ' Remembering the page and base name lets the next call tell whether this open file is
            ' still the right one.
            iCurrentFilePage = iPageToGet
            sCurrentBaseFileNameAndPath = sBaseFileNameAndPath
        End If


        Select Case iArrayType
            Case ARRAY_SAVE_ALL_ITEMS, ARRAY_SAVE_ALL_UNIQUE_ITEMS
                MsgBox("Error! ARRAY_SAVE_ALL_ITEMS, ARRAY_SAVE_ALL_UNIQUE_ITEMS not checked yet!")
                ' For flat pages the whole file is scanned and then closed, so no position is kept
                ' for the next call.
                Do Until EOF(126)
                    iCurrentArrayCount = iCurrentArrayCount + 1
                    If iCurrentArrayCount > iCurrentArrayMaxSize Then
                        iCurrentArrayMaxSize = iCurrentArrayMaxSize * 2
                        ReDim Preserve iY(iCurrentArrayMaxSize)
                    End If
                    FileGet(126, iNextX)
                    FileGet(126, iY(iCurrentArrayCount))
                    If iNextX <> iXToGet Then iCurrentArrayCount = iCurrentArrayCount - 1
                Loop
                FileClose(126)
                bFileOpen = False
            Case ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT, ARRAY_SAVE_TARGET_LIST_FORMAT, ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT
                Do Until EOF(126)
                    ' The header X is read straight into the Static iLastXInPage, so after this
                    ' call it holds the last X read; the next call compares against it to decide
                    ' whether it can continue forward.
                    FileGet(126, iLastXInPage)
                    FileGet(126, iMultipliers)
                    If iXToGet = iLastXInPage Then
                        'load all subarrays if memory array smaller than required
                        Do Until iCurrentArrayCount + iMultipliers < iCurrentArrayMaxSize
                            iCurrentArrayMaxSize = iCurrentArrayMaxSize * 2
                            ReDim Preserve iY(iCurrentArrayMaxSize)
                        Loop
                        'load in all the items
                        For iCurrentMultiplier = 1 To iMultipliers
                            iCurrentArrayCount = iCurrentArrayCount + 1
                            FileGet(126, iY(iCurrentArrayCount))
                        Next
                        ' Returns with the file still open and positioned at the next record
                        ' header, ready for a following, larger X.
                        Exit Sub
                    Else
                        'Don't need this one; skip through the items
                        For iCurrentMultiplier = 1 To iMultipliers
                            FileGet(126, iNextX)
                        Next
                    End If
                Loop
                ' Reaching the end without a match closes the file; a later call for the same page
                ' reopens it.
                FileClose(126)
                bFileOpen = False
        End Select

        Exit Sub

' Errors only show a message, and the Static state is left as it was.
ProcError:
        MsgBox("System error! [LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen]" & vbNewLine & Err.Description)

    End Sub

    ''' <summary>
    ''' Works like LoadYValuesFromBinaryFilesInPages but also fills a parallel iX array, so each
    ''' loaded slot i holds the pair iX(i), iY(i). Both arrays are grown together and share
    ''' iCurrentArrayCount. There is no error handler, so a failure passes straight to the caller.
    ''' </summary>
    Public Sub LoadXAndYValuesFromBinaryFilesInPages(ByRef sBaseFileNameAndPath As String, ByRef iX() As Integer, ByRef iY() As Integer, ByRef iCurrentArrayCount As Integer, ByRef iArrayMaxSize As Integer, ByRef iArrayType As Integer, ByRef iXToGet As Integer, Optional ByRef iPageSize As Integer = 0, Optional ByRef iIsIndex As Integer = 0)
        'This procedure loads all X and Y values for a particular X.

        Dim iPageToGet As Integer
        Dim iMultipliers As Integer
        Dim iCurrentMultiplier As Integer
        Dim iLookupX As Integer, iLookupY As Integer

        ' A page size or array bound of 0 is replaced in the caller's variables, as in the Y-only
        ' loader.
        If iPageSize = 0 Then iPageSize = DEFAULT_SAVE_PAGE_SIZE
        If iArrayMaxSize = 0 Then
            iArrayMaxSize = DEFAULT_INITIAL_ARRAY_SIZE
            ReDim iX(iArrayMaxSize)
            ReDim iY(iArrayMaxSize)
        End If

        If iIsIndex <> 0 Then
            iPageToGet = INDEX_LOG_MULTIPLIER * Math.Log(iXToGet)
        Else 'normal paging
            iPageToGet = iXToGet \ iPageSize
        End If

        If Not IO.File.Exists(sBaseFileNameAndPath & ".page" & Format(iPageToGet) & ".dat") Then Exit Sub

        FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPageToGet) & ".dat", OpenMode.Binary, OpenAccess.Read)

        Select Case iArrayType
            Case ARRAY_SAVE_ALL_ITEMS, ARRAY_SAVE_ALL_UNIQUE_ITEMS
                ' For flat pages the X is read directly into iX at the next slot; a pair with
                ' another X is dropped by stepping the count back, so that slot is reused.
                Do Until EOF(1)
                    iCurrentArrayCount = iCurrentArrayCount + 1
                    If iCurrentArrayCount > iArrayMaxSize Then
                        iArrayMaxSize = iArrayMaxSize * 2
                        ReDim Preserve iX(iArrayMaxSize)
                        ReDim Preserve iY(iArrayMaxSize)
                    End If
                    FileGet(1, iX(iCurrentArrayCount))
                    FileGet(1, iY(iCurrentArrayCount))
                    If iX(iCurrentArrayCount) <> iXToGet Then iCurrentArrayCount = iCurrentArrayCount - 1
                Loop
            Case ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT, ARRAY_SAVE_TARGET_LIST_FORMAT, ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT
                Do Until EOF(1)
                    FileGet(1, iLookupX)
                    FileGet(1, iMultipliers)
                    If iXToGet = iLookupX Then
                        'load all subarrays if memory array smaller than required
                        Do Until iCurrentArrayCount + iMultipliers < iArrayMaxSize
                            iArrayMaxSize = iArrayMaxSize * 2
                            ReDim Preserve iX(iArrayMaxSize)
                            ReDim Preserve iY(iArrayMaxSize)
                        Loop
                        'load in all the items
                        For iCurrentMultiplier = 1 To iMultipliers
                            iCurrentArrayCount = iCurrentArrayCount + 1
                            iX(iCurrentArrayCount) = iLookupX
                            FileGet(1, iY(iCurrentArrayCount))
                        Next

                        FileClose(1)
                        Exit Sub
                    Else
                        'Don't need this one; skip through the items
                        For iCurrentMultiplier = 1 To iMultipliers
                            ' Skipped Ys are read into a scratch variable only to move the file
                            ' position to the next header.
                            FileGet(1, iLookupY)
                        Next
                    End If
                Loop
        End Select


        FileClose(1)


    End Sub
    ''' <summary>
    ''' Loads every record of one page file, chosen by its page number rather than by an X, and
    ''' appends the pairs to iX and iY after iCurrentArrayCount. There is no page-size argument
    ''' because the page number is given directly.
    ''' </summary>
    Public Sub LoadPageFromBinaryFilesInPages(ByRef sBaseFileNameAndPath As String, ByRef iX() As Integer, ByRef iY() As Integer, ByRef iCurrentArrayCount As Integer, ByRef iArrayMaxSize As Integer, ByRef iArrayType As Integer, ByRef iPageID As Integer)
        'This procedure loads all X and Y values for a particular page.

        Dim i As Integer
        Dim iMultipliers As Integer
        Dim iLookupX As Integer


        If iArrayMaxSize = 0 Then
            iArrayMaxSize = DEFAULT_INITIAL_ARRAY_SIZE
            ReDim iX(iArrayMaxSize)
            ReDim iY(iArrayMaxSize)
        End If


        If Not IO.File.Exists(sBaseFileNameAndPath & ".page" & Format(iPageID) & ".dat") Then Exit Sub

        FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPageID) & ".dat", OpenMode.Binary, OpenAccess.Read)

        Select Case iArrayType
            Case ARRAY_SAVE_ALL_ITEMS, ARRAY_SAVE_ALL_UNIQUE_ITEMS
                ' There is no X filter here: every flat pair in the page is kept.
                Do Until EOF(1)
                    iCurrentArrayCount = iCurrentArrayCount + 1
                    If iCurrentArrayCount > iArrayMaxSize Then
                        iArrayMaxSize = iArrayMaxSize * 2
                        ReDim Preserve iX(iArrayMaxSize)
                        ReDim Preserve iY(iArrayMaxSize)
                    End If
                    FileGet(1, iX(iCurrentArrayCount))
                    FileGet(1, iY(iCurrentArrayCount))
                Loop
            Case ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT, ARRAY_SAVE_TARGET_LIST_FORMAT, ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT
                ' Every list record is expanded into pairs, with its header X repeated beside each
                ' of its Ys.
                Do Until EOF(1)
                    FileGet(1, iLookupX)
                    FileGet(1, iMultipliers)
                    'load all subarrays if memory array smaller than required
                    Do Until iCurrentArrayCount + iMultipliers < iArrayMaxSize
                        iArrayMaxSize = iArrayMaxSize * 2
                        ReDim Preserve iX(iArrayMaxSize)
                        ReDim Preserve iY(iArrayMaxSize)
                    Loop
                    'load in all the items
                    For i = 1 To iMultipliers
                        iCurrentArrayCount = iCurrentArrayCount + 1
                        iX(iCurrentArrayCount) = iLookupX
                        FileGet(1, iY(iCurrentArrayCount))
                    Next
                Loop
        End Select


        FileClose(1)


    End Sub

    ''' <summary>
    ''' Writes the pairs iX(1..iArrayCount), iY(1..iArrayCount) into page files base.pageN.dat, in
    ''' the layout chosen by iArrayType. Sorting by X first means page numbers only rise as the
    ''' array is walked, so each page file is opened once and filled in one go, with number 1
    ''' holding the current page. With iAppendIfFileExists nonzero, records go after the existing
    ''' file contents; otherwise all of the base's page files are deleted first. In the target-list
    ''' and same-order formats, iTotalUniqueWordsSaved is increased by the number of Ys written.
    ''' </summary>
    Public Sub SaveArrayAsBinaryFilesInPages(ByRef sBaseFileNameAndPath As String, ByRef iX() As Integer, ByRef iY() As Integer, ByRef iArrayCount As Integer, ByRef iArrayType As Integer, Optional ByRef iPageSize As Integer = 0, Optional ByRef iAppendIfFileExists As Integer = 0, Optional ByRef iTotalUniqueWordsSaved As Integer = 0, Optional ByRef iIsIndex As Integer = 0)
        'Save the array as pages!

        Dim i As Integer, j As Integer, k As Integer
        Dim iPage As Integer
        Dim iPreviousX As Integer
        Dim iArrayEndFlag As Integer
        Dim iNewLoadFlag As Integer
        Dim iNewLoadFlag2 As Integer

        If iPageSize = 0 Then iPageSize = DEFAULT_SAVE_PAGE_SIZE

        If iArrayCount > 0 Then
            If iIsIndex Then
                iPreviousX = CInt(CInt(INDEX_LOG_MULTIPLIER * Math.Log(iX(1))) - 1)
            Else
                iPreviousX = (iX(1) \ iPageSize) - 1
            End If
        End If
        ' The same-order list format skips the sort, so runs of equal X are taken as they stand in
        ' the array.
        If iArrayType <> ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT Then QuickSortNumbersWithNumbers(iX, iY, 1, iArrayCount)
        ' Using -1 as the previous page makes the first record always open a file for any page
        ' number other than -1.
        iPreviousX = -1

        ' Dir with a wildcard tests whether any page file of this base exists, and Kill with the
        ' same pattern removes all of them. This way a save that produces fewer pages leaves no
        ' stale higher-numbered pages behind.
        If iAppendIfFileExists = 0 And Dir(sBaseFileNameAndPath & ".page*.dat", FileAttribute.Normal) <> "" Then
            'eliminate the old file if it is there (otherwise it will be added to the back of the existing pages and mrss up later output!)
            Kill(sBaseFileNameAndPath & ".page*.dat")
        End If

        Select Case iArrayType
            Case ARRAY_SAVE_ALL_ITEMS
                ' Every pair is written, and a new page file is opened whenever the page number
                ' changes.
                For i = 1 To iArrayCount
                    If iIsIndex Then
                        iPage = CInt(INDEX_LOG_MULTIPLIER * Math.Log(iX(i)))
                    Else
                        iPage = iX(i) \ iPageSize
                    End If
                    ' A new page number means a new file: the previous page is closed and the next
                    ' one opened. iNewLoadFlag becomes -1 (True) once the first file is open, so
                    ' the first pass closes nothing.
                    If iPage <> iPreviousX Then
                        If iNewLoadFlag Then
                            FileClose(1)
                        Else
                            iNewLoadFlag = -1
                        End If
                        ' Append mode opens the file read/write and reads the existing integers up
                        ' to the end, so FilePut continues after them.
                        If iAppendIfFileExists Then
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary)
                            ReadToTheEndOfCurrentFileOfLong(1)
                        Else
                            ' Without append, the old page file is deleted first, so the new one
                            ' starts empty instead of keeping old bytes beyond the new end.
                            If IO.File.Exists(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat") Then Kill(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat")
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary, OpenAccess.Write)
                        End If
                        iPreviousX = iPage
                    End If
                    FilePut(1, iX(i))
                    FilePut(1, iY(i))
                Next i
            Case ARRAY_SAVE_ALL_UNIQUE_ITEMS
                For i = 1 To iArrayCount
                    If iIsIndex Then
                        iPage = CInt(INDEX_LOG_MULTIPLIER * Math.Log(iX(i)))
                    Else
                        iPage = iX(i) \ iPageSize
                    End If
                    If iPage <> iPreviousX Then
                        If iNewLoadFlag Then
                            FileClose(1)
                        Else
                            iNewLoadFlag = -1
                        End If
                        If iAppendIfFileExists Then
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary)
                            ReadToTheEndOfCurrentFileOfLong(1)
                        Else
                            If IO.File.Exists(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat") Then Kill(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat")
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary, OpenAccess.Write)
                        End If
                        iPreviousX = iPage
                    End If
                    ' A pair is written only if it differs from the previous array element, so
                    ' repeats are dropped only where they sit next to each other.
                    If iX(i) <> iX(i - 1) Or iY(i) <> iY(i - 1) Then
                        FilePut(1, iX(i))
                        FilePut(1, iY(i))
                    End If
                Next i
            Case ARRAY_SAVE_TARGET_LIST_FORMAT, ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT
                ' Each pass of the outer loop handles one run of equal X: iArrayEndFlag marks
                ' where the run starts, i is advanced to its last element, and k counts its
                ' length.
                i = 1
                Do While i <= iArrayCount
                    iArrayEndFlag = i
                    j = iX(iArrayEndFlag)
                    iNewLoadFlag = 0
                    k = 1
                    ' The inner loop stops when the next element has another X or the array ends;
                    ' iNewLoadFlag is reused here as the stop flag. For example, X = 5, 5, 5, 7
                    ' stops at i = 3 with k = 3.
                    Do
                        If i + 1 <= iArrayCount Then
                            If iX(i + 1) <> j Then
                                iNewLoadFlag = -1
                            Else
                                i = i + 1
                                k = k + 1
                            End If
                        Else
                            iNewLoadFlag = -1
                        End If
                    Loop While iNewLoadFlag = 0

                    ' The page comes from the run's X, which every element of the run shares, so a
                    ' whole run always lands in one page file.
                    If iIsIndex Then
                        iPage = CInt(INDEX_LOG_MULTIPLIER * Math.Log(iX(i)))
                    Else
                        iPage = iX(i) \ iPageSize
                    End If
                    If iPage <> iPreviousX Then
                        If iNewLoadFlag2 Then
                            FileClose(1)
                        Else
                            iNewLoadFlag2 = -1
                        End If
                        ' The same-order format always appends, because without sorting a page can
                        ' be visited more than once, and recreating the file on a later visit
                        ' would erase records written earlier in this save.
                        If iAppendIfFileExists Or iArrayType = ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT Then
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary)
                            ReadToTheEndOfCurrentFileOfLong(1)
                        Else
                            If IO.File.Exists(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat") Then Kill(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat")
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary, OpenAccess.Write)
                        End If
                        iPreviousX = iPage
                    End If
                    ' Writes the record header: X, then the run length k.
                    FilePut(1, j)
                    FilePut(1, k)
                    ' The upper bound i is fixed when the loop starts, so this writes the run from
                    ' its start to its end, and on exit i is one past the end, where the next run
                    ' begins. For X = 5, 5, 5, 7 with Ys a, b, c, d, the record is 5, 3, a, b, c
                    ' and i becomes 4.
                    For i = iArrayEndFlag To i
                        FilePut(1, iY(i))
                    Next
                    iTotalUniqueWordsSaved = iTotalUniqueWordsSaved + k
                Loop
            Case ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT
                i = 1
                Do While i <= iArrayCount
                    iArrayEndFlag = i
                    j = iX(iArrayEndFlag)
                    iNewLoadFlag = 0
                    k = 1
                    Do
                        If i + 1 <= iArrayCount Then
                            If iX(i + 1) <> j Then
                                iNewLoadFlag = -1
                            Else
                                'Added IF for unique value only
                                i = i + 1
                                ' Within a run, k grows only when Y changes from its neighbour: Ys
                                ' 2, 2, 3 give k = 2.
                                If iY(i) <> iY(i - 1) Then k = k + 1
                            End If
                        Else
                            iNewLoadFlag = -1
                        End If
                    Loop While iNewLoadFlag = 0
                    If iIsIndex Then
                        iPage = CInt(INDEX_LOG_MULTIPLIER * Math.Log(iX(i)))
                    Else
                        iPage = iX(i) \ iPageSize
                    End If
                    If iPage <> iPreviousX Then
                        If iNewLoadFlag2 Then
                            FileClose(1)
                        Else
                            iNewLoadFlag2 = -1
                        End If
                        ' This format appends only when asked, like the flat formats, since its
                        ' input is sorted.
                        If iAppendIfFileExists Then
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary)
                            ReadToTheEndOfCurrentFileOfLong(1)
                        Else
                            If IO.File.Exists(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat") Then Kill(sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat")
                            FileOpen(1, sBaseFileNameAndPath & ".page" & Format(iPage) & ".dat", OpenMode.Binary, OpenAccess.Write)
                        End If
                        iPreviousX = iPage
                    End If
                    FilePut(1, j)
                    FilePut(1, k)
                    ' The first Y of the run is always written, then the loop writes each Y that
                    ' differs from the one before it, matching the k counted above. For a
                    ' one-element run the loop body does not run, but i is still set to its start
                    ' value, one past the run.
                    FilePut(1, iY(iArrayEndFlag))
                    For i = iArrayEndFlag + 1 To i
                        If iY(i - 1) <> iY(i) Then FilePut(1, iY(i))
                    Next
                Loop
        End Select
        ' Closes the last page opened; the earlier ones were closed when the page changed.
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Writes the same four layouts as SaveArrayAsBinaryFilesInPages into a single file with no
    ''' page split, always replacing any existing file. The run grouping and the repeat checks work
    ''' the same way as in the paged save.
    ''' </summary>
    Public Sub SaveArrayAsBinaryFile(ByRef sFileNameAndPath As String, ByRef iX() As Integer, ByRef iY() As Integer, ByRef iArrayCount As Integer, ByRef iArrayType As Integer)
        'Save the array as a binary file. Do not organize the array into pages (use another
        ' procedure for that).

        Dim i As Integer, j As Integer, k As Integer
        Dim iArrayEndFlag As Integer
        Dim iNewLoadFlag As Integer

        ' Sorted by X except for the same-order list format, as in the paged save.
        If iArrayType <> ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT Then QuickSortNumbersWithNumbers(iX, iY, 1, iArrayCount)


        If IO.File.Exists(sFileNameAndPath) Then Kill(sFileNameAndPath)

        FileOpen(1, sFileNameAndPath, OpenMode.Binary, OpenAccess.Write)

        Select Case iArrayType
            Case ARRAY_SAVE_ALL_ITEMS
                For i = 1 To iArrayCount
                    FilePut(1, iX(i))
                    FilePut(1, iY(i))
                Next i
            Case ARRAY_SAVE_ALL_UNIQUE_ITEMS
                For i = 1 To iArrayCount
                    ' Drops a pair only when it equals the element before it in the array.
                    If iX(i) <> iX(i - 1) Or iY(i) <> iY(i - 1) Then
                        FilePut(1, iX(i))
                        FilePut(1, iY(i))
                    End If
                Next i
            Case ARRAY_SAVE_TARGET_LIST_FORMAT, ARRAY_SAVE_TARGETS_IN_SAME_ORDER_LIST_FORMAT
                i = 1
                Do While i <= iArrayCount
                    iArrayEndFlag = i
                    j = iX(iArrayEndFlag)
                    iNewLoadFlag = 0
                    k = 1
                    Do
                        If i + 1 <= iArrayCount Then
                            If iX(i + 1) <> j Then
                                iNewLoadFlag = -1
                            Else
                                i = i + 1
                                k = k + 1
                            End If
                        Else
                            iNewLoadFlag = -1
                        End If
                    Loop While iNewLoadFlag = 0
                    FilePut(1, j)
                    FilePut(1, k)
                    For i = iArrayEndFlag To i
                        FilePut(1, iY(i))
                    Next
                Loop
            Case ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT
                i = 1
                Do While i <= iArrayCount
                    iArrayEndFlag = i
                    j = iX(iArrayEndFlag)
                    iNewLoadFlag = 0
                    k = 1
                    Do
                        If i + 1 <= iArrayCount Then
                            If iX(i + 1) <> j Then
                                iNewLoadFlag = -1
                            Else
                                i = i + 1
                                If iY(i) <> iY(i - 1) Then k = k + 1
                            End If
                        Else
                            iNewLoadFlag = -1
                        End If
                    Loop While iNewLoadFlag = 0
                    FilePut(1, j)
                    FilePut(1, k)
                    FilePut(1, iY(iArrayEndFlag))
                    For i = iArrayEndFlag + 1 To i
                        If iY(i - 1) <> iY(i) Then FilePut(1, iY(i))
                    Next
                Loop
        End Select
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Removes the file if it is present, so callers need no existence check of their own.
    ''' </summary>
    Public Sub DeleteIfExists(ByRef sFileName As String)
        If IO.File.Exists(sFileName) Then
            Kill(sFileName)
        End If
    End Sub

    ''' <summary>
    ''' Merges the list-format records (X, count, then count Ys, all 32-bit) of a second file into
    ''' the main file. Both files must list X in ascending order; the output keeps that order, joins
    ''' records with the same X into one, and copies the others across. The main file is renamed to
    ''' .temp, read from there and rewritten at its own path, and .temp is deleted only after a full
    ''' merge. On error, CloseMergeFilesAndRestoreMainFile puts the original back.
    ''' </summary>
    Public Sub CombineTwoBinaryPagedFiles32(ByRef sMainFileNameAndPath As String, ByRef sSecondFileNameAndPath As String, Optional ByRef bDeleteSecondFile As Boolean = False)
        'Add the second file onto an existing file, modifying the file. DOESN'T preserve the order of the target array BUT otherwise
        ' modified with fix compatible with Unicode, April 2014

        Dim mFS1 As System.IO.FileStream = Nothing, mFS2 As System.IO.FileStream = Nothing, mFS As System.IO.FileStream = Nothing

        Dim i As Integer, j As Integer, k As Integer
        Dim iX1 As Integer, iX2 As Integer
        Dim iY1 As Integer, iY2 As Integer
        Dim z As Integer

        On Error GoTo ErrorHandlerExit

        ' With no main file, the result is simply the second file: moved into place if it may be
        ' deleted, copied otherwise. With neither file, nothing happens.
        If My.Computer.FileSystem.FileExists(sMainFileNameAndPath) = False Then
            If My.Computer.FileSystem.FileExists(sSecondFileNameAndPath) = True Then
                If bDeleteSecondFile Then
                    My.Computer.FileSystem.MoveFile(sSecondFileNameAndPath, sMainFileNameAndPath)
                Else
                    My.Computer.FileSystem.CopyFile(sSecondFileNameAndPath, sMainFileNameAndPath)
                End If
            End If
            Exit Sub
        Else
            If My.Computer.FileSystem.FileExists(sSecondFileNameAndPath) = False Then Exit Sub

            ' A .temp file left over from an earlier failed run is deleted, so the rename below
            ' can succeed.
            If My.Computer.FileSystem.FileExists(sMainFileNameAndPath & ".temp") Then
                My.Computer.FileSystem.DeleteFile(sMainFileNameAndPath & ".temp")
            End If
            My.Computer.FileSystem.MoveFile(sMainFileNameAndPath, sMainFileNameAndPath & ".temp")
            mFS1 = New System.IO.FileStream(sMainFileNameAndPath & ".temp", IO.FileMode.Open, IO.FileAccess.Read)
            Dim mBinRead1 As New IO.BinaryReader(mFS1)
            mFS2 = New System.IO.FileStream(sSecondFileNameAndPath, IO.FileMode.Open, IO.FileAccess.Read)
            Dim mBinRead2 As New IO.BinaryReader(mFS2)
            ' CreateNew fails if a file already exists at the main path, which the rename above
            ' has just cleared.
            mFS = New System.IO.FileStream(sMainFileNameAndPath, IO.FileMode.CreateNew, IO.FileAccess.Write)
            Dim mBinWrt As New IO.BinaryWriter(mFS)

            ' The loop runs while either input still has unread bytes.
            Do While mBinRead1.BaseStream.Position < mBinRead1.BaseStream.Length Or mBinRead2.BaseStream.Position < mBinRead2.BaseStream.Length
                ' iX1 and iX2 hold the pending record header from each file, with 0 meaning none
                ' is pending, and a new header is read only after the previous record has been
                ' written out. X values in these files must therefore be nonzero.
                If mBinRead1.BaseStream.Position < mBinRead1.BaseStream.Length And iX1 = 0 Then
                    iX1 = mBinRead1.ReadInt32
                    iY1 = mBinRead1.ReadInt32
                End If
                If mBinRead2.BaseStream.Position < mBinRead2.BaseStream.Length And iX2 = 0 Then
                    iX2 = mBinRead2.ReadInt32
                    iY2 = mBinRead2.ReadInt32
                End If
                ' The second file has no pending record, so the main file's record is copied
                ' unchanged.
                If iX2 = 0 Then
                    If iX1 <> 0 Then
                        mBinWrt.Write(iX1)
                        mBinWrt.Write(iY1)
                        For z = 1 To iY1
                            j = mBinRead1.ReadInt32
                            mBinWrt.Write(j)
                        Next z
                        iX1 = 0
                    End If
                Else
                    ' The main file has no pending record, so the second file's record is copied
                    ' unchanged.
                    If iX1 = 0 Then
                        mBinWrt.Write(iX2)
                        mBinWrt.Write(iY2)
                        For z = 1 To iY2
                            k = mBinRead2.ReadInt32
                            mBinWrt.Write(k)
                        Next z
                        iX2 = 0
                    Else
                        If iX1 = iX2 Then
                            'Add in numbers from both X
                            mBinWrt.Write(iX1)
                            ' The header count is the sum of both lists and is written before
                            ' merging: every value of both lists is written, so it matches.
                            mBinWrt.Write(iY1 + iY2)
                            j = mBinRead1.ReadInt32
                            k = mBinRead2.ReadInt32
                            i = 1
                            z = 1
                            ' Each side's Y values must be ascending. When a side runs out its
                            ' value becomes Integer.MaxValue, so the loop ends when both are
                            ' exhausted. A Y that both lists hold is written from each, as the
                            ' other page merge keeps duplicates.
                            Do While j <> Integer.MaxValue Or k <> Integer.MaxValue
                                ' Ties write the second file's value first. For example, main 5,
                                ' 2, [1, 4] and second 5, 2, [2, 4] give 5, 4, [1, 2, 4, 4].
                                If j < k Then
                                    'add in x1
                                    mBinWrt.Write(j)
                                    If i < iY1 Then
                                        j = mBinRead1.ReadInt32
                                        i = i + 1
                                    Else
                                        ' A real Y equal to Integer.MaxValue would look like an
                                        ' exhausted side, so stored values must stay below it.
                                        j = Integer.MaxValue
                                    End If
                                Else
                                    'Add in j
                                    mBinWrt.Write(k)
                                    If z < iY2 Then
                                        k = mBinRead2.ReadInt32
                                        z = z + 1
                                    Else
                                        k = Integer.MaxValue
                                    End If
                                End If
                            Loop
                            ' After a full merge, i and z equal the two counts; anything else is
                            ' reported with the X and both counts.
                            If i <> iY1 Or z <> iY2 Then
                                MsgBox("Fatal system error merging files CombineTwoBinaryPagedFiles: " & vbNewLine & sMainFileNameAndPath & vbNewLine & sSecondFileNameAndPath & vbNewLine & "which should have different Y values throughout! Are two Ys the same?" & vbNewLine & "X value causing problem is" & Str(iX1) & " with Y counts" & Str(iY1) & " and" & Str(iY2))
                            End If
                            iX1 = 0
                            iX2 = 0
                        Else
                            ' For different X values, the smaller record is written whole and the
                            ' other header stays pending, which keeps the X order. Main 3, 7 and
                            ' second 5 come out as 3, 5, 7.
                            If iX1 < iX2 Then
                                'only X1 has an X value missing from X2; start eliminating it and locate the next X2
                                mBinWrt.Write(iX1)
                                mBinWrt.Write(iY1)
                                For j = 1 To iY1
                                    k = mBinRead1.ReadInt32
                                    mBinWrt.Write(k)
                                Next j
                                iX1 = 0
                            Else
                                mBinWrt.Write(iX2)
                                mBinWrt.Write(iY2)
                                For j = 1 To iY2
                                    k = mBinRead2.ReadInt32
                                    mBinWrt.Write(k)
                                Next j
                                iX2 = 0
                            End If
                        End If
                    End If
                End If
            Loop
            ' The temp copy and, if asked, the second file are deleted only after all three
            ' streams are closed.
            mBinRead1.Close()
            mBinRead2.Close()
            mBinWrt.Close()
            My.Computer.FileSystem.DeleteFile(sMainFileNameAndPath & ".temp")
            If bDeleteSecondFile Then
                My.Computer.FileSystem.DeleteFile(sSecondFileNameAndPath)
            End If

        End If
        Exit Sub

ErrorHandlerExit:
        CloseMergeFilesAndRestoreMainFile(mFS1, mFS2, mFS, sMainFileNameAndPath)
        MsgBox("Error in CombineTwoBinaryPagedFiles" & vbNewLine & Err.Description)

    End Sub

    ''' <summary>
    ''' Performs the same merge as CombineTwoBinaryPagedFiles32 for files whose headers, counts and
    ''' values are all 64-bit integers. Long.MaxValue replaces Integer.MaxValue as the end marker
    ''' for each side while two Y lists are merged.
    ''' </summary>
    Public Sub CombineTwoBinaryPagedFiles64(ByRef sMainFileNameAndPath As String, ByRef sSecondFileNameAndPath As String, Optional ByRef bDeleteSecondFile As Boolean = False)
        'Add the second file onto an existing file, modifying the file. DOESN'T preserve the order of the target array BUT otherwise
        ' modified with fix compatible with Unicode, April 2014

        Dim mFS1 As System.IO.FileStream = Nothing, mFS2 As System.IO.FileStream = Nothing, mFS As System.IO.FileStream = Nothing

        Dim i As Integer, j As Long, k As Long
        Dim iX1 As Long, iX2 As Long
        Dim iY1 As Long, iY2 As Long
        Dim z As Integer

        On Error GoTo ErrorHandlerExit

        If My.Computer.FileSystem.FileExists(sMainFileNameAndPath) = False Then
            If My.Computer.FileSystem.FileExists(sSecondFileNameAndPath) = True Then
                If bDeleteSecondFile Then
                    My.Computer.FileSystem.MoveFile(sSecondFileNameAndPath, sMainFileNameAndPath)
                Else
                    My.Computer.FileSystem.CopyFile(sSecondFileNameAndPath, sMainFileNameAndPath)
                End If
            End If
            Exit Sub
        Else
            If My.Computer.FileSystem.FileExists(sSecondFileNameAndPath) = False Then Exit Sub

            If My.Computer.FileSystem.FileExists(sMainFileNameAndPath & ".temp") Then
                My.Computer.FileSystem.DeleteFile(sMainFileNameAndPath & ".temp")
            End If
            My.Computer.FileSystem.MoveFile(sMainFileNameAndPath, sMainFileNameAndPath & ".temp")
            mFS1 = New System.IO.FileStream(sMainFileNameAndPath & ".temp", IO.FileMode.Open, IO.FileAccess.Read)
            Dim mBinRead1 As New IO.BinaryReader(mFS1)
            mFS2 = New System.IO.FileStream(sSecondFileNameAndPath, IO.FileMode.Open, IO.FileAccess.Read)
            Dim mBinRead2 As New IO.BinaryReader(mFS2)
            mFS = New System.IO.FileStream(sMainFileNameAndPath, IO.FileMode.CreateNew, IO.FileAccess.Write)
            Dim mBinWrt As New IO.BinaryWriter(mFS)

            Do While mBinRead1.BaseStream.Position < mBinRead1.BaseStream.Length Or mBinRead2.BaseStream.Position < mBinRead2.BaseStream.Length
                If mBinRead1.BaseStream.Position < mBinRead1.BaseStream.Length And iX1 = 0 Then
                    iX1 = mBinRead1.ReadInt64
                    iY1 = mBinRead1.ReadInt64
                End If
                If mBinRead2.BaseStream.Position < mBinRead2.BaseStream.Length And iX2 = 0 Then
                    iX2 = mBinRead2.ReadInt64
                    iY2 = mBinRead2.ReadInt64
                End If
                If iX2 = 0 Then
                    If iX1 <> 0 Then
                        mBinWrt.Write(iX1)
                        mBinWrt.Write(iY1)
                        For z = 1 To iY1
                            j = mBinRead1.ReadInt64
                            mBinWrt.Write(j)
                        Next z
                        iX1 = 0
                    End If
                Else
                    If iX1 = 0 Then
                        mBinWrt.Write(iX2)
                        mBinWrt.Write(iY2)
                        For z = 1 To iY2
                            k = mBinRead2.ReadInt64
                            mBinWrt.Write(k)
                        Next z
                        iX2 = 0
                    Else
                        If iX1 = iX2 Then
                            'Add in numbers from both X
                            mBinWrt.Write(iX1)
                            ' The summed count is written as a 64-bit value, like the counts read.
                            mBinWrt.Write(iY1 + iY2)
                            j = mBinRead1.ReadInt64
                            k = mBinRead2.ReadInt64
                            i = 1
                            z = 1
                            ' As in the 32-bit merge, a side that runs out is set to
                            ' Long.MaxValue, so only the other side's values are written until
                            ' both are spent. Stored values must therefore stay below
                            ' Long.MaxValue.
                            Do While j <> Long.MaxValue Or k <> Long.MaxValue
                                If j < k Then
                                    'add in x1
                                    mBinWrt.Write(j)
                                    If i < iY1 Then
                                        j = mBinRead1.ReadInt64
                                        i = i + 1
                                    Else
                                        j = Long.MaxValue
                                    End If
                                Else
                                    'Add in j
                                    mBinWrt.Write(k)
                                    If z < iY2 Then
                                        k = mBinRead2.ReadInt64
                                        z = z + 1
                                    Else
                                        k = Long.MaxValue
                                    End If
                                End If
                            Loop
                            If i <> iY1 Or z <> iY2 Then
                                MsgBox("Fatal system error merging files CombineTwoBinaryPagedFiles: " & vbNewLine & sMainFileNameAndPath & vbNewLine & sSecondFileNameAndPath & vbNewLine & "which should have different Y values throughout! Are two Ys the same?" & vbNewLine & "X value causing problem is" & Str(iX1) & " with Y counts" & Str(iY1) & " and" & Str(iY2))
                            End If
                            iX1 = 0
                            iX2 = 0
                        Else
                            If iX1 < iX2 Then
                                'only X1 has an X value missing from X2; start eliminating it and locate the next X2
                                mBinWrt.Write(iX1)
                                mBinWrt.Write(iY1)
                                For j = 1 To iY1
                                    k = mBinRead1.ReadInt64
                                    mBinWrt.Write(k)
                                Next j
                                iX1 = 0
                            Else
                                mBinWrt.Write(iX2)
                                mBinWrt.Write(iY2)
                                For j = 1 To iY2
                                    k = mBinRead2.ReadInt64
                                    mBinWrt.Write(k)
                                Next j
                                iX2 = 0
                            End If
                        End If
                    End If
                End If
            Loop
            mBinRead1.Close()
            mBinRead2.Close()
            mBinWrt.Close()
            My.Computer.FileSystem.DeleteFile(sMainFileNameAndPath & ".temp")
            If bDeleteSecondFile Then
                My.Computer.FileSystem.DeleteFile(sSecondFileNameAndPath)
            End If

        End If
        Exit Sub

ErrorHandlerExit:
        ' Recovers the same way as the 32-bit version: the streams are closed, and the main file
        ' is restored from .temp when the move had been done.
        CloseMergeFilesAndRestoreMainFile(mFS1, mFS2, mFS, sMainFileNameAndPath)
        MsgBox("Error in CombineTwoBinaryPagedFiles" & vbNewLine & Err.Description)

    End Sub

    ''' <summary>
    ''' After a failed merge, closes whichever of the three streams were opened and, when the
    ''' main file had been moved to .temp, puts it back in place of the half-written file.
    ''' </summary>
    Private Sub CloseMergeFilesAndRestoreMainFile(ByVal mFS1 As System.IO.FileStream, ByVal mFS2 As System.IO.FileStream, ByVal mFS As System.IO.FileStream, ByVal sMainFileNameAndPath As String)
        ' Each stream is closed only if it was created before the error.
        If mFS1 IsNot Nothing Then mFS1.Close()
        If mFS2 IsNot Nothing Then mFS2.Close()
        If mFS IsNot Nothing Then mFS.Close()
        ' mFS1 is set only after the main file was moved to .temp, so its presence shows that
        ' .temp holds the original. Any partly written output at the main path is deleted and the
        ' original is moved back.
        If mFS1 IsNot Nothing AndAlso My.Computer.FileSystem.FileExists(sMainFileNameAndPath & ".temp") Then
            If My.Computer.FileSystem.FileExists(sMainFileNameAndPath) Then My.Computer.FileSystem.DeleteFile(sMainFileNameAndPath)
            My.Computer.FileSystem.MoveFile(sMainFileNameAndPath & ".temp", sMainFileNameAndPath)
        End If
    End Sub

    ''' <summary>
    ''' Performs the same merge through VB file numbers: 1 reads the main file from .temp, 2 reads
    ''' the second file and 3 writes the output, all with FileGet and FilePut of 32-bit integers. On
    ''' error it only shows a message, and numbers 1 to 3 can afterwards be released with
    ''' CloseFileHandlesInThisModuleJustInCase.
    ''' </summary>
    Public Sub CombineTwoBinaryPagedFiles_B4_March2010(ByRef sMainFileNameAndPath As String, ByRef sSecondFileNameAndPath As String, Optional ByRef bDeleteSecondFile As Boolean = False)
        'Add the second file onto an existing file, modifying the file. DOESN'T preserve the order of the target array.

        Dim i As Integer, j As Integer, k As Integer
        Dim iX1 As Integer, iX2 As Integer
        Dim iY1 As Integer, iY2 As Integer
        Dim z As Integer

        On Error GoTo ErrorHandlerExit

        If My.Computer.FileSystem.FileExists(sMainFileNameAndPath) = False Then
            If My.Computer.FileSystem.FileExists(sSecondFileNameAndPath) = True Then
                If bDeleteSecondFile Then
                    My.Computer.FileSystem.MoveFile(sSecondFileNameAndPath, sMainFileNameAndPath)
                Else
                    My.Computer.FileSystem.CopyFile(sSecondFileNameAndPath, sMainFileNameAndPath)
                End If
            End If
            Exit Sub
        Else
            If My.Computer.FileSystem.FileExists(sSecondFileNameAndPath) = False Then Exit Sub

            If My.Computer.FileSystem.FileExists(sMainFileNameAndPath & ".temp") Then
                Kill(sMainFileNameAndPath & ".temp")
            End If
            My.Computer.FileSystem.MoveFile(sMainFileNameAndPath, sMainFileNameAndPath & ".temp")
            FileOpen(1, sMainFileNameAndPath & ".temp", OpenMode.Binary, OpenAccess.Read)
            FileOpen(2, sSecondFileNameAndPath, OpenMode.Binary, OpenAccess.Read)
            ' The rename has just freed the main path, so number 3 writes a new file from the
            ' start.
            FileOpen(3, sMainFileNameAndPath, OpenMode.Binary, OpenAccess.Write)

            ' Runs until both inputs are at their end; pending headers are handled as in the
            ' stream-based merges, with 0 meaning none.
            Do Until EOF(1) And EOF(2)
                If EOF(1) = False And iX1 = 0 Then
                    FileGet(1, iX1)
                    FileGet(1, iY1)
                End If
                If EOF(2) = False And iX2 = 0 Then
                    FileGet(2, iX2)
                    FileGet(2, iY2)
                End If
                If iX2 = 0 Then
                    If iX1 <> 0 Then
                        FilePut(3, iX1)
                        FilePut(3, iY1)
                        For z = 1 To iY1
                            FileGet(1, j)
                            FilePut(3, j)
                        Next z
                        iX1 = 0
                    End If
                Else
                    If iX1 = 0 Then
                        FilePut(3, iX2)
                        FilePut(3, iY2)
                        For z = 1 To iY2
                            FileGet(2, k)
                            FilePut(3, k)
                        Next z
                        iX2 = 0
                    Else
                        If iX1 = iX2 Then
                            'Add in numbers from both X
                            FilePut(3, iX1)
                            FilePut(3, iY1 + iY2)
                            FileGet(1, j)
                            FileGet(2, k)
                            i = 1
                            z = 1
                            Do While j <> Integer.MaxValue Or k <> Integer.MaxValue
                                If j < k Then
                                    'add in x1
                                    FilePut(3, j)
                                    If i < iY1 Then
                                        FileGet(1, j)
                                        i = i + 1
                                    Else
                                        j = Integer.MaxValue
                                    End If
                                Else
                                    'Add in j
                                    FilePut(3, k)
                                    If z < iY2 Then
                                        FileGet(2, k)
                                        z = z + 1
                                    Else
                                        k = Integer.MaxValue
                                    End If
                                End If
                            Loop
                            If i <> iY1 Or z <> iY2 Then
                                MsgBox("Fatal system error merging files CombineTwoBinaryPagedFiles: " & vbNewLine & sMainFileNameAndPath & vbNewLine & sSecondFileNameAndPath & vbNewLine & "which should have different Y values throughout! Are two Ys the same?" & vbNewLine & "X value causing problem is" & Str(iX1) & " with Y counts" & Str(iY1) & " and" & Str(iY2))
                            End If
                            iX1 = 0
                            iX2 = 0
                        Else
                            If iX1 < iX2 Then
                                'only X1 has an X value missing from X2; start eliminating it and locate the next X2
                                FilePut(3, iX1)
                                FilePut(3, iY1)
                                For j = 1 To iY1
                                    FileGet(1, k)
                                    FilePut(3, k)
                                Next j
                                iX1 = 0
                            Else
                                FilePut(3, iX2)
                                FilePut(3, iY2)
                                For j = 1 To iY2
                                    FileGet(2, k)
                                    FilePut(3, k)
                                Next j
                                iX2 = 0
                            End If
                        End If
                    End If
                End If
            Loop
            FileClose(1, 2, 3)
            Kill(sMainFileNameAndPath & ".temp")
            If bDeleteSecondFile Then
                Kill(sSecondFileNameAndPath)
            End If

        End If
        Exit Sub

ErrorHandlerExit:
        MsgBox("Error in CombineTwoBinaryPagedFiles" & vbNewLine & Err.Description)

    End Sub

    ''' <summary>
    ''' Reads 4-byte integers until EOF, so the file position ends at the end of the file and the
    ''' next FilePut appends; the paged save uses it in append mode. Its cost grows with the file's
    ''' size.
    ''' </summary>
    Public Sub ReadToTheEndOfCurrentFileOfLong(ByRef iFileHandle As Integer)
        'Read to the end of the file so you can write to the end of it expending/appending it!
        Dim j As Integer
        Do Until EOF(iFileHandle)
            FileGet(iFileHandle, j)
        Loop
    End Sub
    ''' <summary>
    ''' Adds to iMainArray each value of iSecondArray that is not already in it, then sorts the
    ''' result. Both arrays are read as ascending from slot 1. j walks the original main values
    ''' while new values are appended after the old count, and the final sort puts everything in
    ''' order.
    ''' </summary>
    Public Sub AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(ByRef iMainArray() As Integer, ByRef iMainArrayCount As Integer, ByRef iSecondArray() As Integer, ByRef iSecondArrayCount As Integer)
        'iSecondArray is ordered; total the two writing to iMainArray so that say Twords iMainArray as you go along
        Dim iSecondCounter As Integer
        Dim iMainCounter As Integer
        Dim j As Integer, k As Integer


        'ReDim last member, maybe more than what's needed due to double member overlay
        ReDim Preserve iMainArray(iMainArrayCount + iSecondArrayCount + 1)

        iSecondCounter = 0
        iMainCounter = iMainArrayCount
        j = 1

        Do While iSecondCounter < iSecondArrayCount
            iSecondCounter = iSecondCounter + 1
            ' With an empty main array every second value is appended, and OrElse stops
            ' iMainArray(1) from being read in that case.
            If iMainArrayCount = 0 OrElse iSecondArray(iSecondCounter) <> iMainArray(j) Then
                If iMainArrayCount = 0 OrElse iSecondArray(iSecondCounter) < iMainArray(j) Then
                    'New number; add it in
                    iMainCounter = iMainCounter + 1
                    iMainArray(iMainCounter) = iSecondArray(iSecondCounter)
                Else
                    'iMain is smaller than iSecond; so step on in iMain until it matches or it's the same as or bigger than
                    Do While iSecondArray(iSecondCounter) > iMainArray(j) And j <= iMainArrayCount
                        If j = iMainArrayCount Then
                            'already up at the end of iMain; just add the rest of iMain
                            For k = iSecondCounter To iSecondArrayCount
                                'New number; add it in
                                iMainCounter = iMainCounter + 1
                                iMainArray(iMainCounter) = iSecondArray(k)
                            Next k
                            iSecondCounter = iSecondArrayCount
                            j = iMainArrayCount + 1
                        Else
                            j = j + 1
                        End If
                    Loop

                    ' A value is appended only if the search stopped on a larger main value; j =
                    ' old count + 1 means the tail was already appended above.
                    If iSecondArray(iSecondCounter) <> iMainArray(j) Then
                        If j <> iMainArrayCount + 1 Then
                            'new number (that's found by going through iMain in order); add it in
                            iMainCounter = iMainCounter + 1
                            iMainArray(iMainCounter) = iSecondArray(iSecondCounter)
                        End If
                    End If
                End If
            Else
                'Same number found again so just keep looking
            End If
        Loop
        ' For example, main [2, 5] and second [1, 5, 9] append 1 and 9 after 2, 5, giving [2, 5,
        ' 1, 9] with count 4, which the sort turns into [1, 2, 5, 9].
        iMainArrayCount = iMainCounter

        'Now finally re-sort iMainArray as it's out of order!
        QuickSortNumbers(iMainArray, 1, iMainArrayCount)
    End Sub

    ''' <summary>
    ''' Removes from iMainArray each value found in iSecondArray by zeroing the matched slots and
    ''' then pruning, keeping the order of what remains. The lookup uses
    ''' i_FindNumberPositionInSortedArray over slots 1 to iMainArrayCount, and a result above 0 is
    ''' taken as found.
    ''' </summary>
    Public Sub SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder(ByRef iMainArray() As Integer, ByRef iMainArrayCount As Integer, ByRef iSecondArray() As Integer, ByRef iSecondArrayCount As Integer)
        'Subtract words in the second words array from the target array
        Dim i As Integer, j As Integer
        Dim iZeroedArrayMembersToTakeOut() As Integer
        Dim iZeroCount As Integer

        ' At most one slot is marked per second value, so iSecondArrayCount entries are enough.
        ReDim iZeroedArrayMembersToTakeOut(iSecondArrayCount)
        iZeroCount = 0

        For i = 1 To iSecondArrayCount
            j = modFind.i_FindNumberPositionInSortedArray(iSecondArray(i), iMainArray, 1, iMainArrayCount)
            If j > 0 Then
                iZeroCount = iZeroCount + 1
                iZeroedArrayMembersToTakeOut(iZeroCount) = j
            End If
        Next i

        ' Zeroing waits until every lookup is done, so each search runs over the unchanged array.
        For i = 1 To iZeroCount
            iMainArray(iZeroedArrayMembersToTakeOut(i)) = 0
        Next i

        modRSSItemsIndex.PruneZeroElementsOutOfArray(iMainArray, iMainArrayCount, False)

    End Sub

    ''' <summary>
    ''' Puts into iResultArray the values of iMainArray that are not in iSecondArray, leaving
    ''' iMainArray untouched. The main values are copied to slots 1..count, and the copy is passed
    ''' to SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder.
    ''' </summary>
    Public Sub SetDifference(ByRef iMainArray() As Integer, ByRef iMainArrayCount As Integer, ByRef iSecondArray() As Integer, ByRef iSecondArrayCount As Integer, ByRef iResultArray() As Integer, ByRef iResultArrayCount As Integer)
        'If the number in first array is not in the second array then it's in the third array
        Dim i As Integer
        ' An empty main array gives an empty result without touching the result array.
        If iMainArrayCount < 1 Then
            iResultArrayCount = 0
            Exit Sub
        End If

        ' The result array is reused when it already has a slot at index iMainArrayCount;
        ' otherwise it is reallocated with one slot to spare.
        If iResultArray Is Nothing OrElse Not (UBound(iResultArray) + 1 > iMainArrayCount) Then
            ReDim iResultArray(iMainArrayCount + 1)
        End If

        For i = 1 To iMainArrayCount
            iResultArray(i) = iMainArray(i)
        Next i
        iResultArrayCount = iMainArrayCount

        SubtractSecondArrayFromFirstArrayPreservingFirstArrayOrder(iResultArray, iResultArrayCount, iSecondArray, iSecondArrayCount)

    End Sub

    ''' <summary>
    ''' Keeps in iFirstArray(0..iFirstArrayEnd) only the values also found in
    ''' iSecondArray(0..iSecondArrayEnd), sorted ascending, and lowers iFirstArrayEnd to match. The
    ''' ranges here are 0-based and inclusive, unlike the 1-based routines above. The second array
    ''' is sorted first so it can be searched.
    ''' </summary>
    Public Sub SetIntersection(ByRef iFirstArray() As Integer, ByRef iFirstArrayEnd As Integer, ByRef iSecondArray() As Integer, ByRef iSecondArrayEnd As Integer)
        Dim i As Integer, iFind As Integer

        QuickSortNumbers(iSecondArray, 0, iSecondArrayEnd)
        For i = 0 To iFirstArrayEnd
            iFind = iFirstArray(i)
            ' Missing values are overwritten with Integer.MaxValue so the sort below moves them to
            ' the end; any result other than -1 counts as found.
            If modFind.i_FindNumberPositionInSortedArray(iFind, iSecondArray, 0, iSecondArrayEnd) = -1 Then
                ' oops, not in iSecondArray
                iFirstArray(i) = Integer.MaxValue
            End If
        Next i
        QuickSortNumbers(iFirstArray, 0, iFirstArrayEnd)

        ' Scans back from the end to the last value that is not a marker. For example, [3, 8, 5]
        ' with second [5, 3] becomes [3, 5, Max], and End goes from 2 to 1; if nothing matches,
        ' End ends at -1.
        For i = iFirstArrayEnd To 0 Step -1
            If iFirstArray(i) <> Integer.MaxValue Then
                iFirstArrayEnd = i
                Exit For
            End If
            iFirstArrayEnd = i - 1
        Next i

    End Sub

    ''' <summary>
    ''' Rewrites a file in place, keeping only carriage returns, line feeds and bytes 32 to 126,
    ''' plus byte 161 and bytes 191 to 255 when iAllowNonUKASCII is nonzero. The original is renamed
    ''' to .temp, read in blocks of up to 1,000,000 bytes and filtered byte by byte into a new file
    ''' at the original name, and then .temp is deleted.
    ''' </summary>
    Public Sub FilterNonAsciiOutOfFile(ByRef sFileName As String, Optional ByRef iAllowNonUKASCII As Integer = 0)
        'Take out the non-Ascii characters in a file (used to tidy up cookbooks before setting up a language model)

        Dim iArrayMaxSize As Integer
        Dim i As Integer, k As Integer, j As Integer
        Dim iADM As Integer
        Dim sStore() As Byte
        Dim iStoreSize As Integer
        Dim bGoodToKeep As Boolean

        'ASCII Range extended- see http://en.wikipedia.org/wiki/ASCII (but with 127, other control characters, no)
        Const LOW_LIMIT_UK_ASCII As Integer = 32
        Const HIGH_LIMIT_UK_ASCII As Integer = 126
        Const LOW_LIMIT_EXTENDED_ASCII As Integer = 161
        Const HIGH_LIMIT_EXTENDED_ASCII As Integer = 255
        Const CARRIAGE_RETURN As Integer = 13
        Const LINEFEED As Integer = 10

        If iAllowNonUKASCII <> 0 Then
            iArrayMaxSize = HIGH_LIMIT_UK_ASCII
        Else
            iArrayMaxSize = HIGH_LIMIT_UK_ASCII
        End If

        Rename(sFileName, sFileName & ".temp")
        FileOpen(1, sFileName & ".temp", OpenMode.Binary, OpenAccess.Read)
        k = LOF(1)
        FileOpen(2, sFileName, OpenMode.Binary, OpenAccess.Write)
        ' i counts the bytes already consumed and k is the file length from LOF.
        Do While i < k
            ' Block sizes: a 2,500,000-byte file is read as 1,000,000, then 1,000,000, then
            ' 500,000 bytes.
            If i + 1000000 < k Then
                j = 1000000
            Else
                j = k - i
            End If
            i = i + j
            If j <> iStoreSize Then
                'The final store may be a different size of the 1st ones
                ReDim sStore(j - 1)
                iStoreSize = j
            End If
            ' FileGet fills the whole byte array, so the array is re-dimensioned only when the
            ' block size changes, which happens at the first block and at a shorter last one.
            FileGet(1, sStore)
            For iADM = 0 To j - 1
                Select Case sStore(iADM)
                    'Include a number of exceptions incl carriage returns etc: in the 0 to 31 zone
                    Case CARRIAGE_RETURN, LINEFEED
                        bGoodToKeep = True
                    Case Else
                        ' Bytes outside 32 to 126, other than CR and LF, go on to the optional
                        ' second check.
                        bGoodToKeep = (sStore(iADM) >= LOW_LIMIT_UK_ASCII And sStore(iADM) <= HIGH_LIMIT_UK_ASCII)
                End Select
                If bGoodToKeep Then
                    'always allow carraige returns and line feeds 
                    FilePut(2, sStore(iADM))
                ElseIf iAllowNonUKASCII Then
                    ' Non-UK mode adds byte 161 and bytes 191 to 255; bytes 127 to 160 and 162 to
                    ' 190 are still dropped.
                    Select Case sStore(iADM)
                        Case LOW_LIMIT_EXTENDED_ASCII
                            bGoodToKeep = True
                        Case Is >= 191
                            bGoodToKeep = (sStore(iADM) <= HIGH_LIMIT_EXTENDED_ASCII)
                        Case Else
                            bGoodToKeep = False
                    End Select

                    If bGoodToKeep Then FilePut(2, sStore(iADM))
                End If
            Next iADM
        Loop
        FileClose(2, 1)
        IO.File.Delete(sFileName & ".temp")


    End Sub


    ''' <summary>
    ''' Fills iIDCount(X) with the count from each list record (X, count, Ys) in every file matching
    ''' base*.dat, after clearing slots 1 to iArrayDimension. Counts are assigned, not added, so
    ''' when the same X appears in more than one file, the last one read wins. Dir yields names
    ''' only, so sFirstPart, the text up to the last backslash, is put back in front to open each
    ''' file.
    ''' </summary>
    Public Sub ReadMatchingBinaryFilesAndLoadIDCounts(ByRef sPathAndBaseFileName As String, ByRef iIDCount() As Integer, ByRef iArrayDimension As Integer, Optional ByRef iSetArrayToZeroFirst As Integer = 0)
        'Read in all the data that goes with the given path and base file name into the iIdCount
        ' where the page files go with the second part of the file name after the base file name
        ' and are formatted in the way specified by FormatFileNameExt

        Dim i As Integer, j As Integer, k As Integer, sDatFileName As String
        Dim sFirstPart As String
        Dim iKey As Integer

        sFirstPart = Left(sPathAndBaseFileName, InStrRev(sPathAndBaseFileName, "\"))

        ' Only slots 1 to iArrayDimension are cleared; slot 0 is left alone.
        For j = 1 To iArrayDimension
            iIDCount(j) = 0
        Next j

        sDatFileName = Dir(sPathAndBaseFileName & "*.dat")
        Do While sDatFileName <> ""
            FileOpen(1, sFirstPart & sDatFileName, OpenMode.Binary, OpenAccess.Read)
            Do While Not EOF(1)
                'Read in the next glyph ID in the file
                FileGet(1, j) : FileGet(1, k)
                ' An X beyond the array bound stops the whole scan after a message, leaving the
                ' counts filled so far.
                If j > iArrayDimension Then
                    ' uh-oh, fatal error
                    MsgBox("Fatal error! Vocabulary word ID" & Str(j) & " too big in " & sDatFileName)
                    FileClose(1)
                    Exit Sub
                Else
                    iIDCount(j) = k
                End If
                'Read j (glyph ID) k times, that many identical times in this file
                For i = 1 To k : FileGet(1, iKey) : Next
            Loop
            FileClose(1)
            ' Dir with no arguments continues the same listing; a Dir call with a pattern inside
            ' this loop would restart it.
            sDatFileName = Dir()
        Loop

    End Sub


    ''' <summary>
    ''' Counts lines by reading each one with LineInput on number 1 and discarding it. On any error
    ''' it closes number 1, shows a message and returns i, which is never assigned and so is 0.
    ''' </summary>
    Public Function i_CountLinesInFile2(ByRef sFileName As String) As Integer

        'Count the number of Lines in the file (unbuffered version for quality control check for out of memory errors)


        Dim iCurrentLine As Integer, i As Integer
        Dim sTemp As String

        On Error GoTo LocalErrorHandler

        FileOpen(1, sFileName, OpenMode.Input)
        Do While Not EOF(1)
            sTemp = LineInput(1)
            iCurrentLine = iCurrentLine + 1
        Loop
        FileClose(1)
        Return iCurrentLine


LocalErrorHandler:
        FileClose(1)
        MsgBox("i_CountLinesInFile File not found! " & sFileName)
        Return i
    End Function

    ''' <summary>
    ''' Counts the positions where the one-character substring equals sChar, so a longer sChar never
    ''' matches. Nothing or empty input gives 0.
    ''' </summary>
    Public Function i_CountCharsInString(ByRef sString As String, ByRef sChar As String) As Integer
        Dim i As Integer
        Dim iCount As Integer
        If sString Is Nothing OrElse sString = "" Then
            Return 0
        Else
            For i = 0 To sString.Length - 1
                If sString.Substring(i, 1) = sChar Then iCount = iCount + 1
            Next i
            Return iCount
        End If
    End Function


    ''' <summary>
    ''' Writes iRows and iCols, then every element row by row. Both are inclusive upper indexes, so
    ''' (iRows + 1) × (iCols + 1) values follow, for example 3 × 4 = 12 for iRows = 2, iCols = 3.
    ''' Load2DLongArrayFromBinaryFile reads this layout back.
    ''' </summary>
    Public Sub Save2DLongArrayAsBinaryFile(ByRef iArray(,) As Integer, ByRef iRows As Integer, ByRef iCols As Integer, ByRef sSaveFileName As String)
        'Just save the Long Array as a binary file
        Dim i As Integer, j As Integer


        If IO.File.Exists(sSaveFileName) Then Kill(sSaveFileName)
        FileOpen(1, sSaveFileName, OpenMode.Binary, OpenAccess.Write)
        FilePut(1, iRows)
        FilePut(1, iCols)
        For i = 0 To iRows
            For j = 0 To iCols
                FilePut(1, iArray(i, j))
            Next j
        Next i
        FileClose(1)

    End Sub
    ''' <summary>
    ''' Reads the header written by Save2DLongArrayAsBinaryFile, re-dimensions iArray to those upper
    ''' bounds and reads the values in the same row-by-row order. A failed size check shows a
    ''' message and returns with iArray unchanged.
    ''' </summary>
    Public Sub Load2DLongArrayFromBinaryFile(ByRef sLoadFileName As String, ByRef iArray(,) As Integer, ByRef iRows As Integer, ByRef iCols As Integer)
        'Just load a Long Array from a binary file
        Dim i As Integer, j As Integer
        Dim k As Integer


        FileOpen(1, sLoadFileName, OpenMode.Binary, OpenAccess.Read)
        k = LOF(1)
        If k < 2 Then
            MsgBox("Load2DLongArrayFromBinaryFile: System error 1 trying to load matrix from " & sLoadFileName)
            FileClose(1)
            Exit Sub
        Else
            FileGet(1, iRows)
            FileGet(1, iCols)
            If k < (iRows * iCols) + 2 Then
                MsgBox("Load2DLongArrayFromBinaryFile: System error 2 trying to load matrix from " & sLoadFileName)
                FileClose(1)
                Exit Sub
            Else
                ' ReDim without Preserve replaces whatever iArray held before.
                ReDim iArray(iRows, iCols)
                For i = 0 To iRows
                    For j = 0 To iCols
                        FileGet(1, iArray(i, j))
                    Next j
                Next i
            End If
        End If
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Writes iRows as a 4-byte integer, then elements 0 to iRows as 8-byte doubles, iRows + 1
    ''' values in all; LoadDoubleVectorFromBinaryFile reads it back.
    ''' </summary>
    Public Sub SaveDoubleVectorAsBinaryFile(ByRef fArray() As Double, ByRef iRows As Integer, ByRef sSaveFileName As String)
        'Just save the double array as a binary file
        Dim i As Integer


        If IO.File.Exists(sSaveFileName) Then Kill(sSaveFileName)
        FileOpen(1, sSaveFileName, OpenMode.Binary, OpenAccess.Write)
        FilePut(1, iRows)
        For i = 0 To iRows
            FilePut(1, fArray(i))
        Next i
        FileClose(1)

    End Sub
    ''' <summary>
    ''' Reads the count written by SaveDoubleVectorAsBinaryFile, re-dimensions fArray to that upper
    ''' bound and reads elements 0 to iRows. A failed check shows a message and leaves fArray as it
    ''' was.
    ''' </summary>
    Public Sub LoadDoubleVectorFromBinaryFile(ByRef sLoadFileName As String, ByRef fArray() As Double, ByRef iRows As Integer)
        'Just load a double vector from a binary file
        Dim i As Integer
        Dim k As Integer


        FileOpen(1, sLoadFileName, OpenMode.Binary, OpenAccess.Read)
        k = LOF(1)
        If k < 1 Then
            MsgBox("LoadDoubleVectorFromBinaryFile: System error 1 trying to load matrix from " & sLoadFileName)
            FileClose(1)
            Exit Sub
        Else
            FileGet(1, iRows)
            If k < (iRows + 1) Then
                MsgBox("LoadDoubleVectorFromBinaryFile: System error 2 trying to load matrix from " & sLoadFileName)
                FileClose(1)
                Exit Sub
            Else
                ReDim fArray(iRows)
                For i = 0 To iRows
                    FileGet(1, fArray(i))
                Next i
            End If
        End If
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Creates the folder, dropping a trailing backslash first. On Error Resume Next swallows any
    ''' failure, such as the folder already existing, and an empty name does nothing.
    ''' </summary>
    Public Sub SafeMakeFolder(ByRef sFolder As String)
        On Error Resume Next
        If sFolder <> "" Then
            If Right(sFolder, 1) = "\" Then
                MkDir(Left(sFolder, Len(sFolder) - 1))
            Else
                MkDir(sFolder)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the text after the last dot if it is shorter than 5 characters. Otherwise it drops a
    ''' query part from '?' on, and returns an empty string if a '/' remains. Examples: 'feed.rss'
    ''' gives 'rss', 'feed.php?id=3' gives 'php', and 'a.b/feed' gives ''.
    ''' </summary>
    Public Function s_FileNameExtension(ByRef sFeedURL As String) As String
        'Find a file name extension to use based on the feed URL extension

        Dim i As Integer, sExtension As String

        i = InStrRev(sFeedURL, ".")
        If i > 0 Then
            sExtension = Mid(sFeedURL, i + 1)
            If Len(sExtension) < 5 Then Return sExtension
            'If some addresses to the file then it's a random file;
            ' ensure that it's not.
            i = InStr(sExtension, "?")
            If i > 0 Then sExtension = Left(sExtension, i - 1)
            If InStr(sExtension, "/") > 0 Then sExtension = ""
            If Len(sExtension) < 5 Then Return sExtension

        End If
        Return ""
    End Function
    ''' <summary>
    ''' Strips a final '.' plus 3 or 4 characters: 'notes.txt' gives 'notes' and 'page.html' gives
    ''' 'page'. Names under 5 characters, or with longer extensions, come back unchanged.
    ''' </summary>
    Public Function s_ChopFileNameExtension_old(ByRef sFileName As String) As String
        'Chop off the file name extension if it is 3 or 4 characters. Don't handle the big ones as they may be something like .photoshop
        If Len(sFileName) < 5 Then
            Return sFileName
        Else
            If Mid(sFileName, Len(sFileName) - 3, 1) = "." Then
                Return Left(sFileName, Len(sFileName) - 4)
            Else
                If Mid(sFileName, Len(sFileName) - 4, 1) = "." Then
                    Return Left(sFileName, Len(sFileName) - 5)
                Else
                    Return sFileName
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Releases only number 126, held by the forward-reading loader; the other arguments are not
    ''' used in close mode.
    ''' </summary>
    Public Sub CloseAllOpenFilesInThisModule()
        Call LoadYValuesFromBinaryFilesInPagesForwardSequentialAccessLeaveFileOpen("", Nothing, 1, 1, 1, 1, , , Nothing, True)
    End Sub

    ''' <summary>
    ''' Each close sits in its own Try, so a failure on one number does not stop the others; numbers
    ''' 1 to 3 are the ones the other routines here open.
    ''' </summary>
    Public Sub CloseFileHandlesInThisModuleJustInCase()
        'Ensure that abort doesn't leave us with file handles still open!
        'This is not done very often so it just does some generic file handle checking
        Try
            FileClose(1)
        Catch ex As Exception
        End Try
        Try
            FileClose(2)
        Catch ex As Exception
        End Try
        Try
            FileClose(3)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' For each distinct file name found in the subfolders of sSourceFolder, merges the copies of
    ''' that name from every subfolder with b_MergeAndSavePageFiles into sTargetFolder under the
    ''' same name. sTargetFolder is joined to the name directly, so it needs its trailing separator.
    ''' Progress goes to the form title, and also to the splash screen label when there are more
    ''' than 10 names.
    ''' </summary>
    Public Sub MergeAllFilesWithSameNameInSourceSubfolders(sSourceFolder As String, sTargetFolder As String, ByRef frmForm As System.Windows.Forms.Form)
        'Used to merge together filename files in source subfolders and send them to a target folder
        ' e.g. used for categorisation extra ex post so we can re-classify the same tweets
        Dim sFolders() As String
        Dim sFileNames() As String
        Dim iFileNameCount As Integer
        Dim i As Integer, j As Integer
        Dim sFilesList() As String
        ListAllFileNamesAndFolders(sSourceFolder, sFolders, sFileNames, iFileNameCount)
        ' sFilesList is 1-based: slot j + 1 holds the path in subfolder j, matching the loop in
        ' b_MergeAndSavePageFiles.
        ReDim sFilesList(UBound(sFolders) + 1)
        For i = 1 To iFileNameCount
            If iFileNameCount > 10 Then WaitSplashScreen.lblTechnical.Text = "Merging file " & i & "/" & iFileNameCount
            For j = 0 To UBound(sFolders)
                sFilesList(j + 1) = sFolders(j) & "\" & sFileNames(i)
            Next j
            frmForm.Text = i & "/" & iFileNameCount & ": " & sFileNames(i)
            ' The subfolder count is passed as the number of source files, so a path is given for
            ' this name in every subfolder.
            b_MergeAndSavePageFiles(sFilesList, UBound(sFolders) + 1, sTargetFolder & sFileNames(i))
        Next i

    End Sub
    ''' <summary>
    ''' Returns the direct subfolders of sSourceFolder and the names, without path, of the files
    ''' inside them; files sitting directly in sSourceFolder are not read. Each name goes to
    ''' i_GetTriePositionForString together with the three parallel arrays, which are doubled
    ''' together (for example, 1000 to 2000) when iFileNameCount reaches the current size.
    ''' iFileNameCount is not reset here, so callers pass it in at 0.
    ''' </summary>
    Public Sub ListAllFileNamesAndFolders(sSourceFolder As String, ByRef sSubFolders() As String, ByRef sFileNameOnly() As String, ByRef iFileNameCount As Integer)
        'Get a list of all the file names (excluding path but also with extension; not a problem) in the source folder
        ' and also if there are any subfolders then return all those filenames too
        Dim s As String
        Dim sF As String
        Dim sFiles() As String
        Dim iMax As Integer
        iMax = 1000
        ReDim sFileNameOnly(iMax)
        Dim iFileNamePosTried() As Integer
        Dim iFileNameNextPos() As Integer
        ReDim iFileNamePosTried(iMax)
        ReDim iFileNameNextPos(iMax)
        sSubFolders = System.IO.Directory.GetDirectories(sSourceFolder)
        For Each s In sSubFolders
            sFiles = System.IO.Directory.GetFiles(s)
            For Each sF In sFiles
                If iFileNameCount = iMax Then
                    iMax = iMax * 2
                    ReDim Preserve sFileNameOnly(iMax), iFileNamePosTried(iMax), iFileNameNextPos(iMax)
                End If
                ' Keep only the name after the last separator, so the same name in different
                ' subfolders is collected together.
                sF = s_GetFileNameOfFile(sF)
                i_GetTriePositionForString(sF, sFileNameOnly, iFileNamePosTried, iFileNameNextPos, iFileNameCount, False)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Loads each path from the 1-based list into its own PagedFile, with path i going to object i
    ''' − 1. It then passes them all to b_MergeAndSaveLoadedPageFiles, whose last-index argument is
    ''' the count minus one.
    ''' </summary>
    Public Function b_MergeAndSavePageFiles(ByRef sSourcePagedFiles() As String, iSourcePagedFileCount As Integer, ByRef sTargetPagedFile As String) As Boolean
        'Merge together the source paged word files into the target paged word file
        Dim i As Integer
        Dim pagedWordFiles() As PagedFile
        ReDim pagedWordFiles(iSourcePagedFileCount - 1)
        For i = 1 To iSourcePagedFileCount
            pagedWordFiles(i - 1) = New PagedFile
            pagedWordFiles(i - 1).b_LoadAllPageFileData(sSourcePagedFiles(i), False)
        Next i
        b_MergeAndSaveLoadedPageFiles(pagedWordFiles, iSourcePagedFileCount - 1, sTargetPagedFile)
    End Function

    ''' <summary>
    ''' Writes one list record (Y value, count, merged X values) per distinct Y across all loaded
    ''' PagedFile objects, in ascending Y order. MakeSortedCombinedListOfYValuesFromAllPages builds
    ''' a Y-sorted index of every page. Each MakeSortedCombinedListOfXValuesFromAllPages call then
    ''' gathers the X values of all pages sharing the next Y, sorts them and moves iYMember past
    ''' that group, which is what advances the loop.
    ''' </summary>
    Public Function b_MergeAndSaveLoadedPageFiles(ByRef pagedFile() As PagedFile, iLastPagedFile As Integer, ByRef sSaveFile As String) As Boolean
        'Merge together the already-loaded input paged files and save them in the target file name specified
        Dim iCurrentYMember As Integer
        Dim iYValue() As Integer
        Dim iPagedFileID() As Integer
        Dim iYPageInFile() As Integer
        Dim iYMember As Integer
        Dim iXCurrentPageMemberCount As Integer
        Dim iPageYMembersCount As Integer

        ' The Static buffer and its size persist across calls, so the buffer is grown once and
        ' then reused; the X-merge routine re-dimensions it through its ByRef arguments.
        Static iCurrentArraySize As Integer = 10000
        Static iXPageMembersStatic(iCurrentArraySize) As Integer

        'Do the complicated processing to find the blocks of pages that are being used for input
        MakeSortedCombinedListOfYValuesFromAllPages(pagedFile, iLastPagedFile, iYValue, iPagedFileID, iYPageInFile, iPageYMembersCount)
        ' Any old target is removed first, so with no Y values there is no output file at all and
        ' the function returns True.
        If IO.File.Exists(sSaveFile) Then
            IO.File.Delete(sSaveFile)
            System.Windows.Forms.Application.DoEvents()
        End If
        If iPageYMembersCount = 0 Then
            Return True
        End If
        FileOpen(1, sSaveFile, OpenMode.Binary, OpenAccess.Write)

        ' The loop ends once the X-merge has moved iYMember to the last index entry.
        Do While iYMember < iPageYMembersCount
            'LOAD all the num members in each Y page
            MakeSortedCombinedListOfXValuesFromAllPages(pagedFile, iLastPagedFile, iYValue, iPagedFileID, iYPageInFile, iPageYMembersCount, iYMember, iCurrentArraySize, iXPageMembersStatic, iXCurrentPageMemberCount)
            'load succesful; save it
            FilePut(1, iYValue(iYMember))
            FilePut(1, iXCurrentPageMemberCount)
            For iCurrentYMember = 1 To iXCurrentPageMemberCount
                FilePut(1, iXPageMembersStatic(iCurrentYMember))
            Next
        Loop

        FileClose(1)
        Return True
    End Function

    ''' <summary>
    ''' Starting just after iLastYPageProcessed, takes the run of index entries with the same Y and
    ''' gathers every X value of those pages into iPageXMembers(1..count). It then sorts them and
    ''' sets iLastYPageProcessed to the run's last entry. Duplicates across pages are kept.
    ''' </summary>
    Public Sub MakeSortedCombinedListOfXValuesFromAllPages(ByRef pagedFile() As PagedFile, iLastPagedFile As Integer, ByRef iYValue() As Integer, ByRef iPagedFileID() As Integer, ByRef iYPageInFile() As Integer, ByRef iYPagesCount As Integer, ByRef iLastYPageProcessed As Integer, ByRef iMaxPageSize As Integer, ByRef iPageXMembers() As Integer, ByRef iPageXMembersCount As Integer)
        'Merge together all the X values for a stated Y value gap 
        Dim iYValueCurrent As Integer
        Dim iPagesMatchingYCount As Integer
        Dim i As Integer
        Dim iYPageMember As Integer
        Dim L As Integer
        Dim M As Integer

        iYPageMember = iLastYPageProcessed + 1
        ' The index is 1-based, so the first call, with iLastYPageProcessed at 0, starts at entry
        ' 1.
        iYValueCurrent = iYValue(iYPageMember)
        iPageXMembersCount = 0

        'Find the number of Y values present
        Do While iYPageMember <= iYPagesCount AndAlso iYValueCurrent = iYValue(iYPageMember)
            iPageXMembersCount = iPageXMembersCount + pagedFile(iPagedFileID(iYPageMember)).i_XValuesCount(iYPageInFile(iYPageMember))
            iYPageMember = iYPageMember + 1
        Loop
        ' iPagesMatchingYCount holds the index of the run's last entry, not a count of pages, and
        ' serves as the upper bound below.
        iPagesMatchingYCount = iYPageMember - 1

        'Make sure that there is enough array space present we can increase it susbstantially if needed
        If iPageXMembersCount > iMaxPageSize Then
            If iPageXMembersCount > 2 * iMaxPageSize Then
                iMaxPageSize = iPageXMembersCount + 1
            Else
                iMaxPageSize = iMaxPageSize * 2
            End If
            ReDim iPageXMembers(iMaxPageSize)
        End If


        iPageXMembersCount = 0

        For iYPageMember = iLastYPageProcessed + 1 To iPagesMatchingYCount
            ' Each page's X values lie in igXValues between its start and end indexes.
            L = pagedFile(iPagedFileID(iYPageMember)).igXValuesStart(iYPageInFile(iYPageMember))
            M = pagedFile(iPagedFileID(iYPageMember)).igXValuesEnd(iYPageInFile(iYPageMember))
            For i = L To M
                iPageXMembersCount = iPageXMembersCount + 1
                iPageXMembers(iPageXMembersCount) = pagedFile(iPagedFileID(iYPageMember)).igXValues(i)
            Next i
        Next iYPageMember

        QuickSortNumbers(iPageXMembers, 1, iPageXMembersCount)

        iLastYPageProcessed = iPagesMatchingYCount
    End Sub


    Public Sub MakeSortedCombinedListOfYValuesFromAllPages(ByRef pagedFile() As PagedFile, iLastPagedFile As Integer, ByRef iYValue() As Integer, ByRef iPageFileID() As Integer, ByRef iYPageInFile() As Integer, ByRef iYPageCount As Integer)
        'In the already loaded pageFiles, make a sorted pointer array of all the page members
        ' iYValue(1 to iYPageCount) showing a unique sorted array of all the Y values in all the pages loaded.
        ' iPageFileID(1 to iYPageCount) showing which PageFile object each given y page value is loaded into.
        ' iYPageInFile(1 to iYPageCount) is the key listing which page out of the page count the Y value is stored in, to access the X values later.

        'NB Don't add any more pages once the pointer array has been created!!

        Dim i As Integer
        Dim j As Integer

        ' The first pass only counts pages to size the three arrays; with none it returns before
        ' re-dimensioning, leaving iYPageCount at 0.
        iYPageCount = 0
        For i = 0 To iLastPagedFile
            iYPageCount = iYPageCount + pagedFile(i).igYPagesCount
        Next i
        If iYPageCount = 0 Then Exit Sub
        ReDim iYValue(iYPageCount)
        ReDim iPageFileID(iYPageCount)
        ReDim iYPageInFile(iYPageCount)

        ' The second pass fills the three arrays in step: the Y value, the index of the PagedFile
        ' object and the page number within it.
        iYPageCount = 0
        For i = 0 To iLastPagedFile
            For j = 1 To pagedFile(i).igYPagesCount
                iYPageCount = iYPageCount + 1
                iYValue(iYPageCount) = pagedFile(i).igYValues(j)
                iPageFileID(iYPageCount) = i
                iYPageInFile(iYPageCount) = j
            Next j
        Next i
        ' Sorting the three arrays together by Y puts entries with equal Y from different files
        ' next to each other, which the X-merge relies on to find each run.
        QuickSortNumbersWithNumbers(iYValue, iPageFileID, iYPageInFile, 1, iYPageCount)

    End Sub

    ''' <summary>
    ''' Replaces the file's contents with sText through a StreamWriter on the path; any failure is
    ''' shown in a message box instead of being raised.
    ''' </summary>
    Public Sub SaveTextToFile_old(ByRef sFileName As String, ByRef sText As String)
        Try
            'Load the text into the file specified, overwriting what was there before
            ' Open the file to read from.
            Dim sw As New System.IO.StreamWriter(sFileName)
            sw.Write(sText)
            sw.Close()
        Catch e As Exception
            MsgBox("Can't write text to file" & vbNewLine & sFileName & vbNewLine & e.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Downloads the page as text, trying up to five times. A failure whose message contains 404,
    ''' 400 or 403 returns an empty string at once. Any other failure sleeps 10 × i seconds (10, 20,
    ''' 30, 40, then 50 after the last try, 150 in all) and, if sFormTitle was given, writes the
    ''' attempt number, address and error into it.
    ''' </summary>
    Public Function s_GetPageWaitAndTryAgainIfCantGet_old(ByVal sURL As String, Optional ByRef sFormTitle As String = Nothing) As String
        'Wait between 10 and 50 seconds if need be if we can't get any page in order to allow for internet delays and lack of availability out of our control
        Dim i As Integer
        Dim strResult As String
        Dim objWebReq As System.Net.WebRequest
        Dim objResp As System.Net.WebResponse

        For i = 1 To 5
            Try
                ' Create a new 'HttpWebRequest' object to the mentioned URL.
                objWebReq = System.Net.WebRequest.Create(sURL)
                ' Get the response handle.
                objResp = objWebReq.GetResponse()

                ' The whole response body is read as one string.
                Dim sr As New System.IO.StreamReader(objResp.GetResponseStream())
                strResult = sr.ReadToEnd()
                sr.Close()
                Return strResult
            Catch ex As Exception
                ' The match is made on the error message text, so any message containing those
                ' digits counts.
                If ex.Message.IndexOf("404") >= 0 OrElse ex.Message.IndexOf("400") >= 0 OrElse ex.Message.IndexOf("403") >= 0 Then
                    'Deliberately don't handle these errors at all to speed things up
                    strResult = ""
                    GoTo ExitForNextTryAgainOnHTTPPageError
                Else
                    'Give it longer and longer each time
                    System.Threading.Thread.Sleep(1000 * i * 10)
                    If IsNothing(sFormTitle) = False Then sFormTitle = "s_GetPageWaitIfCantGet " & i.ToString & "@" & sURL & " " & ex.Message
                    System.Windows.Forms.Application.DoEvents() 'don't stop TP from updating 
                End If

            End Try
        Next i
        ' After five failed tries the result is an empty string.
        strResult = ""

ExitForNextTryAgainOnHTTPPageError:
        Return strResult

    End Function

End Module
