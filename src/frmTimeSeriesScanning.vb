Imports System.Math
Imports System.Text
Imports System.IO

Partial Friend Class frmTimeSeriesScanning
    Inherits System.Windows.Forms.Form
    'This code is designed to detect sudden rises in the frequency time series of a word,
    'indicating an important "event". Two tests are implemented: thresholding the rate of
    'increase, or comparing word frequencies to the total frequency - e.g. chi-square.

#Region "Upgrade Support "
    ''' <summary>
    ''' This is a lazily created default instance. A disposed form is replaced by a new one on the
    ''' next access.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmTimeSeriesScanning
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmTimeSeriesScanning
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' This tells the constructor it is being built for DefInstance, so it registers
                ' itself.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTimeSeriesScanning()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmTimeSeriesScanning)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' These are column positions in the scan results file, matching the header written by
    ''' TimeSeriesFileForAllWordsMatchingConditions: ID is column 0, Max absolute spike column 4 and
    ''' Peak day column 6. Columns 0 to LAST_NON_NUMBER_COL are copied unchanged when rows are
    ''' rewritten.
    ''' </summary>
    Const ID_COL As Short = 0
    Const ABS_SPIKE_COL As Short = 4
    Const PEAK_DAY As Short = 6
    Const WORD_COL As Short = 8
    Const LAST_NON_NUMBER_COL As Short = 7
    ''' <summary>
    ''' These are columns of the .clusters.log rows: word ID at 2 and peak day number at 3, as
    ''' printed by SelectTheTopResultsInFileAndClusterByItemMembership.
    ''' </summary>
    Const CLUSTER_FILE_WORDID_COL As Short = 2
    Const CLUSTER_FILE_DAY_COL As Short = 3

    ''' <summary>
    ''' Index 0 is unused. Entries 1 to 38 must stay in alphabetical order because they are searched
    ''' as a sorted array. Adding a word means raising this bound, TOTAL_TIME_WORDS and the 38 in
    ''' i_WordIsTimeDescriptor together.
    ''' </summary>
    Dim sgTimeWord(38) As String
    Private Const TOTAL_TIME_WORDS As Short = 38

    'Form for finding bursts and spikes in count time series.

    Public Sub New()
        MyBase.New()
        ' The first instance becomes the default only when built through DefInstance or when this
        ' form is the entry point's type. A missing entry point throws inside the Try and is
        ' ignored.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly().EntryPoint.DeclaringType Is Me.GetType() Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Constructing the form also shows it inside the main MDI window.
        Me.MdiParent = mdiMain.DefInstance
        mdiMain.DefInstance.Show()
        MyBase.Show()
    End Sub

    Private Sub cboFirstDate_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cboFirstDate.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        txtFirstDayToConsider.Text = Format(cboFirstDate.SelectedIndex + 1)
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub cboLastDate_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cboLastDate.Validating

    End Sub

    Private Sub chkDoSpikeTest_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDoSpikeTest.CheckStateChanged
        ' Hiding the frame is what turns testing off, because TimeSeriesScanning selects No Test
        ' whenever this frame is hidden.
        If chkDoSpikeTest.Checked Then
            fraSpikeTest.Visible = True
        Else
            fraSpikeTest.Visible = False
        End If

    End Sub

    Private Sub chkMakeTopStoriesReport_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMakeTopStoriesReport.CheckStateChanged
        ' Visibility here is display only; the report is driven by
        ' chkMakeTopStoriesReport.Checked.
        If Me.chkMakeTopStoriesReport.Checked Then
            Me.fraTopStoriesReport.Visible = True
        Else
            Me.fraTopStoriesReport.Visible = False
        End If
    End Sub

    Private Sub chkUseMovingAverage_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseMovingAverage.CheckStateChanged
        If chkUseMovingAverage.Checked Then
            ' Resetting CheckState raises this event again and takes the Else branch, which
            ' disables the days box.
            If optChiTest.Checked Then
                MsgBox("Sorry, you can't use moving average with Chi Square")
                chkUseMovingAverage.CheckState = System.Windows.Forms.CheckState.Unchecked
            Else
                txtDays.Enabled = True
                lblDays.Enabled = True
            End If
        Else
            txtDays.Enabled = False
            lblDays.Enabled = False
        End If

    End Sub

    Private Sub cmdEditTimeSeriesFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditTimeSeriesFile.Click
        Dim iDaysToJoinTogether As Integer
        Dim iFirstDayToUse As Integer
        Dim sTargetFileName As String

        With mdiMain.DefInstance
            .sfdSaveReports.Title = "Enter the file name of the time series file."
            If .sfdSaveReports.ShowDialog() <> System.Windows.Forms.DialogResult.OK OrElse .sfdSaveReports.FileName = "" Then
                MsgBox("Please enter a file name and try again!")
            Else
                iDaysToJoinTogether = Val(txtDaysToJoinTogether.Text)
                iFirstDayToUse = Val(txtFirstDayToConsider.Text)
                Cursor = Cursors.WaitCursor
                Windows.Forms.Application.DoEvents()
                ' This replaces the last three characters, e.g. data.txt becomes data.merged.txt,
                ' so the name needs a three-letter extension.
                sTargetFileName = .sfdSaveReports.FileName.Substring(0, .sfdSaveReports.FileName.Length - 3) & "merged.txt"
                EditTimeSeriesFile(.sfdSaveReports.FileName, sTargetFileName, iDaysToJoinTogether, iFirstDayToUse)
                MsgBox("Finished! New time series file name is " & sTargetFileName)
                Cursor = Cursors.Default
                Beep()
            End If
        End With
    End Sub

    ''' <summary>
    ''' This writes the rows with the iMaxWordsToSave largest Max absolute spike values, largest
    ''' first, skipping time words. It returns their IDs and peak days in the same order.
    ''' iMaxWordsToSave is ByRef and can shrink, and the caller goes on using the reduced count. It
    ''' uses file numbers 1 and 2.
    ''' </summary>
    Private Sub SaveTimeSeriesFileSortedInDecendingOrderOfAbsoluteStepSize(ByRef sSourceFileName As String, ByRef sTargetFileName As String, ByRef iFirstDayToUse As Integer, ByRef iMaxWordsToSave As Integer, ByRef iTotalWordsInFile As Integer, ByRef iChosenWordID() As Integer, ByRef iChosenWordPeakDay() As Integer)
        'Save iMaxWords words in decending order of maximum absolute spike size (iThisPostCount-iPreviousPostCount)
        'We assume that the file name points to a file of the same format as that written by SaveTimeSeriesFileForAllWordsMatchingConditions.
        'But, we simply copy all the header lines into the new file - so we don't
        'need to know how many lines of header, or which ones - but we do assume that the first
        'line of the text after the header lines contains column headers
        'We assume that iMaxWords is less than the number of words in the time series file!
        'iMaxWords is the number of *interesting* words to use, not necessarily all the words we save.

        Dim iWord As Integer
        Dim iID() As Integer
        Dim iWordPosInTimeSeriesFileIfItWereReSorted() As Integer
        Dim iOrigWordPos() As Integer
        Dim fZSpikeSize() As Single
        Dim iIDAtPosn() As Integer
        Dim iPosn As Integer
        Dim iCount As Integer
        Dim saVals() As String
        Dim iNumbers As Integer
        Dim sLine As String

        ReDim fZSpikeSize(iTotalWordsInFile)
        ReDim iWordPosInTimeSeriesFileIfItWereReSorted(iTotalWordsInFile)
        ReDim iID(iTotalWordsInFile)
        If iTotalWordsInFile < iMaxWordsToSave Then iMaxWordsToSave = iTotalWordsInFile
        ReDim iOrigWordPos(iMaxWordsToSave)
        ReDim iIDAtPosn(iMaxWordsToSave)
        Try
            ' A failed open offers to end the program. Answering No retries once, and a second
            ' failure goes to the caller's error handler.
            FileOpen(1, sSourceFileName, OpenMode.Input)
        Catch exc As Exception
            If MsgBox("[SaveTimeSeriesFileSortedInDecendingOrderOfAbsoluteStepSize:1]Error opening files! Do you wish to stop the program?" & vbCrLf & Err.Description & vbCrLf & "From: " & sSourceFileName & vbCrLf & "To: " & sTargetFileName, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
            FileOpen(1, sSourceFileName, OpenMode.Input)
        End Try

        Try
            FileOpen(2, sTargetFileName, OpenMode.Output)
        Catch exc As Exception
            If MsgBox("[SaveTimeSeriesFileSortedInDecendingOrderOfAbsoluteStepSize:2]Error opening files! Do you wish to stop the program?" & vbCrLf & Err.Description & vbCrLf & "From: " & sSourceFileName & vbCrLf & "To: " & sTargetFileName, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
            FileOpen(2, sTargetFileName, OpenMode.Output)
        End Try

        'Skip past header lines, quitting if we get to the end of the file
        sLine = LineInput(1)
        ' InStr = 1 means the line starts with ID and a tab, which is the column header row. Every
        ' line before it is copied unchanged.
        Do While Not (EOF(1) Or InStr(sLine, "ID" & vbTab) = 1)
            PrintLine(2, sLine)
            sLine = LineInput(1)
        Loop

        ' With no header row, or with the header as the last line, the target gets only the copied
        ' preamble.
        If EOF(1) Or sLine = "" Then
            FileClose(1, 2)
            Exit Sub
        End If

        'Write out the start of the column headers.
        saVals = Split(sLine, vbTab)
        ' UBound gives the index of the last field, not the field count.
        iNumbers = UBound(saVals)
        Dim I As Integer
        For I = 0 To LAST_NON_NUMBER_COL
            Print(2, saVals(I) & vbTab)
        Next I

        'Ignore all dates up till the first day that we consider
        For I = LAST_NON_NUMBER_COL + iFirstDayToUse To iNumbers - 1
            Print(2, saVals(I) & vbTab)
        Next I

        'Write out the last value and append a vbCrLf
        PrintLine(2, saVals(iNumbers))

        'Now read in the whole file, storing the absolute spike size and
        'word ids for every word.
        Do While Not EOF(1)
            sLine = LineInput(1)
            If sLine <> "" Then
                ' iWord counts non-empty rows and must not pass iTotalWordsInFile, the arrays'
                ' bound. The caller passes the number of rows it printed.
                iWord = iWord + 1
                saVals = Split(sLine, vbTab)
                iNumbers = UBound(saVals)
                ' Rows with too few columns keep a score of 0 and an ID of 0.
                If iNumbers > ABS_SPIKE_COL Then
                    fZSpikeSize(iWord) = Val(saVals(ABS_SPIKE_COL))
                    iID(iWord) = Val(saVals(ID_COL))
                End If
            End If
        Loop
        FileClose(1)
        System.Windows.Forms.Application.DoEvents()

        'Sort the spike sizes, maintaining the original array position
        For iWord = 1 To iTotalWordsInFile
            iWordPosInTimeSeriesFileIfItWereReSorted(iWord) = iWord
        Next iWord
        ' After this sort the extraction walks the index from the top end, taking the largest
        ' scores first.
        Sort.QuickSortSingleViaIndex(fZSpikeSize, iWordPosInTimeSeriesFileIfItWereReSorted, 1, iTotalWordsInFile)

        'Extract the first iMaxWordsToSave word ID's and original positions
        'Do NOT return any time description words now!
        'Chuck away and replace any words which are time descriptions
        Dim iNumTimeWords As Integer
        iWord = 0
        ' Time words are skipped but counted in iNumTimeWords, so iWord - iNumTimeWords is the
        ' number kept. E.g. wanting 3 words from may, storm, flood, june and rain keeps storm,
        ' flood and rain and stops at iWord 5.
        Do While (iWord - iNumTimeWords) < iMaxWordsToSave And iWord < iTotalWordsInFile
            iWord = iWord + 1
            If i_WordIsTimeDescriptor(sgVocab(iID(iWordPosInTimeSeriesFileIfItWereReSorted(iTotalWordsInFile + 1 - iWord)))) Then
                'Don't count this word - it is a time descriptor
                iNumTimeWords = iNumTimeWords + 1
            Else
                iIDAtPosn(iWord - iNumTimeWords) = iID(iWordPosInTimeSeriesFileIfItWereReSorted(iTotalWordsInFile + 1 - iWord))
                ' iOrigWordPos records the rank, so each row can be put back in spike order after
                ' the sort by ID.
                iOrigWordPos(iWord - iNumTimeWords) = iWord - iNumTimeWords
            End If
        Loop
        ' If the words run out, only the non-time words found are saved, e.g. 10 rows with 2 time
        ' words give 8.
        If iWord = iTotalWordsInFile Then iMaxWordsToSave = (iTotalWordsInFile - iNumTimeWords)

        'Sort the iWID values along with their original array positions so we can pick out corresponding
        'rows of data when we look back through the input file.
        Sort.QuickSortNumbersWithNumbers(iIDAtPosn, iOrigWordPos, 1, iMaxWordsToSave)

        'Go back through the input file, looking for our words
        Try
            FileOpen(1, sSourceFileName, OpenMode.Input)
        Catch exc As Exception
            If MsgBox("[SaveTimeSeriesFileSortedInDecendingOrderOfAbsoluteStepSize:3]Error opening files! Do you wish to stop the program?" & vbCrLf & Err.Description & vbCrLf & "From: " & sSourceFileName & vbCrLf & "To: " & sTargetFileName, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
            FileOpen(1, sSourceFileName, OpenMode.Input)
        End Try
        'Skip past header lines
        sLine = LineInput(1)
        Do While Not (EOF(1) Or InStr(sLine, "ID" & vbTab) = 1)
            sLine = LineInput(1)
        Loop

        Dim sOutput() As String
        ReDim sOutput(iMaxWordsToSave)
        ' Reading stops as soon as every chosen word has been found.
        Do While Not EOF(1) And iCount < iMaxWordsToSave
            sLine = LineInput(1)
            If sLine <> "" Then
                saVals = Split(sLine, vbTab)
                iNumbers = UBound(saVals)	  'number of numbers should be at least 0. Ignore lines without numbers.
                If iNumbers > ID_COL Then
                    iWord = Val(saVals(ID_COL))
                    iPosn = i_FindNumberPositionInSortedArray(iWord, iIDAtPosn, 1, iMaxWordsToSave)
                    If iPosn > 0 Then
                        'We found it
                        sOutput(iOrigWordPos(iPosn)) = sLine
                        iCount = iCount + 1
                    End If
                End If
            End If
        Loop
        FileClose(1)

        If iCount <> iMaxWordsToSave Then MsgBox("SaveTimeSeriesFileSortedInDecendingOrderOfAbsoluteStepSize possible error or just very few results!" & vbCrLf & "iWordCount <> iMaxWordsToSave" & Str(iCount) & " <>" & Str(iMaxWordsToSave))

        'Now write out the iMaxWords words so that the first has distinct ID value and so on in the same order in the input file
        ReDim iChosenWordID(iMaxWordsToSave)
        ReDim iChosenWordPeakDay(iMaxWordsToSave)
        For iPosn = 1 To iMaxWordsToSave
            saVals = Split(sOutput(iPosn), vbTab)
            iNumbers = UBound(saVals)
            iChosenWordID(iPosn) = CInt(saVals(ID_COL))
            ' PEAK_DAY holds a day number of the full series, which later indexes
            ' sgOrderedTimeSeriesFileName.
            iChosenWordPeakDay(iPosn) = CInt(saVals(PEAK_DAY))
            For I = 0 To LAST_NON_NUMBER_COL
                Print(2, saVals(I) & vbTab)
            Next I
            'Skip past columns from start to first day to consider first
            For I = LAST_NON_NUMBER_COL + iFirstDayToUse To iNumbers - 1
                Print(2, saVals(I) & vbTab)
            Next I
            'Write out last field followed by vbCrLf
            PrintLine(2, saVals(iNumbers))
        Next iPosn
        FileClose(2)
    End Sub

    ''' <summary>
    ''' Each output column is the average, not the sum, of iDaysToJoinTogether consecutive input
    ''' columns, e.g. 2, 4 and 6 joined by 3 give 4.000000. Date columns before LAST_NON_NUMBER_COL
    ''' + iFirstDayToUse are dropped.
    ''' </summary>
    Private Sub EditTimeSeriesFile(ByRef sSourceFileName As String, ByRef sTargetFileName As String, ByRef iDaysToJoinTogether As Integer, ByRef iFirstDayToUse As Integer)
        'This creates a new time series file with daily counts added together to create a longer time interval.
        'We assume that the file name points to a file of the same format as that written by SaveTimeSeriesFileForAllWordsMatchingConditions.
        'But, we simply copy all the header lines into the new file - so we don't
        'need to know how many lines of header, or which ones - but we do assume that the first
        'line of the text after the header lines contains column headers
        'iFirstDayToUse gives the column (or word count day) at which to start the data.
        'e.g. if you are interested in scanning the time series from day 100 (i.e. from column 100!), enter 100
        'for iFirstDayToUse (higher than start of time series),
        'or if you are interested only in days after 100, enter 101 for iFirstDayToUse

        On Error GoTo CopyError
        Dim I As Integer
        Dim sLine As String
        Dim iColumn As Integer
        Dim sDayData() As String
        Dim iNumbers As Integer
        Dim fSum As Double
        Dim J As Integer

        FileOpen(1, sSourceFileName, OpenMode.Input)
        FileOpen(2, sTargetFileName, OpenMode.Output)

        'Skip past header lines, quitting if we get to the end of the file
        sLine = LineInput(1)
        Do While Not (EOF(1) Or InStr(sLine, "ID" & vbTab) = 1)
            PrintLine(2, sLine)
            sLine = LineInput(1)
        Loop

        If EOF(1) Or sLine = "" Then
            FileClose(1, 2)
            Exit Sub
        End If

        'Write out the start of the column headers.
        sDayData = Split(sLine, vbTab)
        iNumbers = UBound(sDayData)
        For I = 0 To LAST_NON_NUMBER_COL
            Print(2, sDayData(I) & vbTab)
        Next I

        ' The loops always leave at least one column for the last-column step. From day 1, at
        ' column 8, with last index 14 and 3 days, groups 8-10 and 11-13 are written and column 14
        ' is copied alone. With last index 15, columns 14 and 15 are averaged over 2.
        iColumn = LAST_NON_NUMBER_COL + iFirstDayToUse

        'Write out the column headers - each day being the sum of daysToJoinTogether days.
        Do While iColumn + iDaysToJoinTogether <= iNumbers

            If iDaysToJoinTogether = 1 Then
                Print(2, sDayData(iColumn) & vbTab)
                iColumn = iColumn + 1
            Else
                Print(2, sDayData(iColumn) & "-" & sDayData(iColumn + iDaysToJoinTogether - 1) & vbTab)
                iColumn = iColumn + iDaysToJoinTogether
            End If
        Loop

        'Handle last column head specially!
        If iDaysToJoinTogether = 1 Then
            PrintLine(2, sDayData(iNumbers))
        Else
            If iColumn = iNumbers Then
                PrintLine(2, sDayData(iColumn))
            Else
                PrintLine(2, sDayData(iColumn) & "-" & sDayData(iNumbers))
            End If
        End If

        'Now read in the word data line by line, store the word id
        'and outputting the data day by day.
        Do While Not EOF(1)
            sLine = LineInput(1)
            If sLine <> "" Then
                sDayData = Split(sLine, vbTab)
                iNumbers = UBound(sDayData)
                J = 0
                Do While J <= LAST_NON_NUMBER_COL
                    Print(2, sDayData(J) & vbTab)
                    J = J + 1
                Loop

                'Remember to start counting from iFirstDay
                iColumn = LAST_NON_NUMBER_COL + iFirstDayToUse
                Do While iColumn + iDaysToJoinTogether <= iNumbers
                    If iDaysToJoinTogether = 1 Then
                        Print(2, sDayData(iColumn) & vbTab)
                        iColumn = iColumn + 1
                    Else
                        fSum = Val(sDayData(iColumn))
                        For I = 1 To iDaysToJoinTogether - 1
                            fSum = fSum + Val(sDayData(iColumn + I))
                        Next I
                        Print(2, Format(fSum / iDaysToJoinTogether, "0.000000") & vbTab)
                        iColumn = iColumn + iDaysToJoinTogether
                    End If
                Loop

                'Handle last column specially!
                If iDaysToJoinTogether = 1 Then
                    PrintLine(2, sDayData(iNumbers))
                Else
                    If iColumn = iNumbers Then
                        PrintLine(2, sDayData(iColumn))
                    Else
                        fSum = Val(sDayData(iColumn))
                        For I = iColumn + 1 To iNumbers
                            fSum = fSum + Val(sDayData(I))
                        Next I
                        ' A short final group is averaged over its own length.
                        PrintLine(2, Format((fSum / (iNumbers - iColumn + 1)), "0.000000"))
                    End If
                End If
            End If
        Loop
        FileClose(2, 1)
        Exit Sub

CopyError:
        ' After No, Resume Next carries on from the statement after the error.
        If MsgBox("[EditTimeSeriesFile]Error! Do you wish to stop the program?" & vbCrLf & Err.Description, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
        Resume Next

    End Sub

    ''' <summary>
    ''' This builds the search-conditions header written at the top of every output file, then runs
    ''' the scan.
    ''' </summary>
    Public Sub TimeSeriesScanning(ByVal sResultsFile As String)

        Dim sbTimeSeriesInfo As New System.Text.StringBuilder(1000)

        ' Setting optNoTest here also changes the form, since its CheckedChanged handler clears
        ' the moving average box.
        If fraSpikeTest.Visible = False Then optNoTest.Checked = True

        sbTimeSeriesInfo.Append("Date this file was created: " & Format(Now, "General Date") & vbCrLf)
        sbTimeSeriesInfo.Append("Data Folder: " & sgRSSDataFolder & " Project: " & sgActiveProject & vbCrLf)
        sbTimeSeriesInfo.Append("MinWordFrequency:" & txtMinWordFrequency.Text & " MaxWordFrequency:" & txtMaxWordFrequency.Text & vbCrLf)

        ' Combo indexes are 0-based and days are 1-based, hence the +1.
        sbTimeSeriesInfo.Append("FirstDayToConsider:" & sgOrderedTimeSeriesFileName(cboFirstDate.SelectedIndex + 1) & vbTab & "LastDayToConsider:" & sgOrderedTimeSeriesFileName(cboLastDate.SelectedIndex + 1))
        If bgSubProjectSelected Then sbTimeSeriesInfo.Append(vbTab & "Subproject:" & sgSubProjectName)
        If Not optNoTest.Checked Then
            If chkUseMovingAverage.Checked Then
                sbTimeSeriesInfo.Append(vbCrLf & "Moving Average Days:" & txtDays.Text)
            Else
                sbTimeSeriesInfo.Append(vbCrLf & "Using cumulative frequency, not moving average")
            End If
        End If

        If Not optNoTest.Checked Then
            sbTimeSeriesInfo.Append(vbCrLf & "MinSpikeSize:" & txtMinSpikeSize.Text & " SpikeSizeOverAverageSize:" & txtSpikeSizeOverAverageSize.Text & " MinChiSquare:" & txtMinChiSquare.Text)
        End If
        If chkCalculatePerFeed.Checked Then
            sbTimeSeriesInfo.Append(vbTab & "frequencies are per feed")
        Else
            sbTimeSeriesInfo.Append(vbTab & "frequencies are per item [post]")
        End If
        sbTimeSeriesInfo.Append(vbCrLf & "EarliestWordIDToConsider:" & txtEarliestWordIDToConsider.Text & " LastWordIDToConsider:" & txtLastWordIDToConsider.Text)
        If optChiTest.Checked Or optSpikeTest.Checked Then
            sbTimeSeriesInfo.Append(" MinPostsToCount:" & txtMinPostsToCount.Text)
        End If
        If optBurstTest.Checked Then
            sbTimeSeriesInfo.Append(vbCrLf & "Burst test. Min burst duration (days):" & txtBurstDays.Text)
        End If
        If optSpikeTest.Checked Then
            sbTimeSeriesInfo.Append(vbCrLf & "Spike test")
        End If
        If optChiTest.Checked Then
            sbTimeSeriesInfo.Append(vbCrLf & "Chi-square test")
        End If
        If optPositiveSpikeTest.Checked Then sbTimeSeriesInfo.Append(vbCrLf & "Positive sentiment strength data")
        If optNegativeSpikeTest.Checked Then sbTimeSeriesInfo.Append(vbCrLf & "Negative sentiment strength data")
        If optSubjectivitySpikeTest.Checked Then sbTimeSeriesInfo.Append(vbCrLf & "Subjectivity data")


        TimeSeriesFileForAllWordsMatchingConditions(sResultsFile, sbTimeSeriesInfo)

        CloseAllOpenFilesInThisModule()
    End Sub

    Private Sub cmdTimeSeriesFileForAllWordsMatchingConditions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTimeSeriesFileForAllWordsMatchingConditions.Click
        Dim dStartTime As Date
        Dim sPrefix As String
        dStartTime = Now
        sPrefix = "" 'posting volume
        If optPositiveSpikeTest.Checked Then sPrefix = "Pos "
        If optNegativeSpikeTest.Checked Then sPrefix = "Neg "
        If optSubjectivitySpikeTest.Checked Then sPrefix = "Subj "
        With mdiMain.DefInstance
            .sfdSaveReports.Title = "Enter a file name in which to save results from " & s_Chop(sgActiveProject)
            .sfdSaveReports.Filter = "Text (*.txt)|*.txt"
            .sfdSaveReports.FileName = sPrefix & "Time series scanning results" & txtMinItemsToStartScanning.Text & ".txt"
            ' Cancel or an empty name ends here before anything is written.
            If .sfdSaveReports.ShowDialog <> System.Windows.Forms.DialogResult.OK OrElse .sfdSaveReports.FileName = "" Then
                MsgBox("Please enter a file name and try again!")
                Exit Sub
            End If
        End With

        Cursor = Cursors.WaitCursor
        Text = "Scanning..."
        System.Windows.Forms.Application.DoEvents()
        ' DoEvents during the scan would otherwise let a second click start a nested scan.
        cmdTimeSeriesFileForAllWordsMatchingConditions.Enabled = False
        System.Windows.Forms.Application.DoEvents()

        TimeSeriesScanning(mdiMain.DefInstance.sfdSaveReports.FileName)

        Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Cursor = Cursors.Default
        Beep()
        cmdTimeSeriesFileForAllWordsMatchingConditions.Enabled = True
        MsgBox("Finished time series scanning!" & vbCrLf & vbCrLf & "The results are saved in the reports folder - names starting with " & mdiMain.DefInstance.sfdSaveReports.FileName & vbCrLf & vbCrLf & "The main file has name ending in clusters+time.txt and should be loaded into a spreadsheet to view.",, "Started " & Format(dStartTime, "General Date") & " finished " & Format(Now, "General Date"))
        ViewReports()
    End Sub

    ''' <summary>
    ''' This fills 1-based daily totals and running totals, from subproject or whole-project counts,
    ''' per feed or per item. Index 0 stays 0 so day 1 can read I-1. E.g. daily 5, 3, 0 and 7 give
    ''' running totals 5, 8, 8 and 15.
    ''' </summary>
    Private Sub CalculateCumulativeAndTotalItemsOrFeeds(ByRef iCumulativeTotalItems() As Integer, ByRef iTotalItems() As Integer, ByRef sCountingUnit As String)
        'Get cumulative total counts of number of posts per day
        Dim I As Integer

        ReDim iCumulativeTotalItems(igOrderedTimeSeriesFileCount)
        ReDim iTotalItems(igOrderedTimeSeriesFileCount)

        If chkCalculatePerFeed.Checked Then
            sCountingUnit = "Feeds"
            If bgSubProjectSelected Then
                For I = 1 To igOrderedTimeSeriesFileCount
                    iTotalItems(I) = igSubProjectDailyFeedCount(I)
                    iCumulativeTotalItems(I) = iTotalItems(I) + iCumulativeTotalItems(I - 1)
                Next I
            Else
                For I = 1 To igOrderedTimeSeriesFileCount
                    iTotalItems(I) = igOrderedTimeSeriesActiveFeedCount(I)
                    iCumulativeTotalItems(I) = iTotalItems(I) + iCumulativeTotalItems(I - 1)
                Next I
            End If
        Else
            sCountingUnit = "Items"
            If bgSubProjectSelected Then
                For I = 1 To igOrderedTimeSeriesFileCount
                    iTotalItems(I) = igSubProjectDailyItemCount(I)
                    iCumulativeTotalItems(I) = iTotalItems(I) + iCumulativeTotalItems(I - 1)
                Next I
            Else
                For I = 1 To igOrderedTimeSeriesFileCount
                    iTotalItems(I) = igOrderedTimeSeriesItemCount(I)
                    iCumulativeTotalItems(I) = iTotalItems(I) + iCumulativeTotalItems(I - 1)
                Next I
            End If
        End If

        ' A zero grand total leaves every chi-square at 0. This only warns and carries on.
        If iCumulativeTotalItems(igOrderedTimeSeriesFileCount) = 0 Then MsgBox("Error in calculating active " & sCountingUnit & " per day - the cumulative total of all " & CStr(igOrderedTimeSeriesFileCount) & " days is zero! Is any data selected? Scanning with Chi-Square will not work.", , "CalculateCumulativeAndTotalItemsOrFeeds")

    End Sub

    ''' <summary>
    ''' This scans every word ID in range that passes both frequency filters and writes one row per
    ''' word passing the chosen test. It then optionally builds the top stories report from that
    ''' file.
    ''' </summary>
    Private Sub TimeSeriesFileForAllWordsMatchingConditions(ByRef sRootFileName As String, ByRef sbInfo As StringBuilder)
        'Chosen tests are performed on the frequency distribution of all words in the
        'word index controlled by minimum number of posts containing each word
        '(and first and last WID), saved in DecendingPeaks.txt file

        'STARTS CALCULATIONS FROM DAY iStartCheckingDay and proceeds for each following day through the end day.
        'sbInfo contains the search conditions.
        'This print out all words and the daily frequency time series  with the requested transformation
        'Decending order of maximum relative step.

        Static bgFirstError As Boolean = True
        Dim iWordDailyItemCount() As Integer
        Dim fWordPerItemOrFeedDaily() As Single
        Dim iTotalItemsOrFeedsPerDay() As Integer
        Dim iCumulativeTotalItems() As Integer
        Dim iStartCheckingDay As Integer
        Dim iEndCheckingDay As Integer
        Dim fMaxRelativeSpikeSize As Single
        Dim fMaxAbsoluteSpikeSize As Single
        Dim fMaxChiSquare As Single
        Dim iMinPostsToCount As Integer
        Dim iMovingAverage As Integer
        Dim iDayOfPeakAbsSpikeValue As Integer
        Dim iStartWord As Integer
        Dim iEndWord As Integer
        Dim I As Integer
        Dim iWordID As Integer
        Dim iMinVocabWordFrequency As Integer
        Dim iMaxVocabWordFrequency As Integer
        Dim iBurstDuration As Integer
        Dim fMinZSpike As Single
        Dim fMinAbsSpikeSize As Single
        Dim fMinChiSquare As Single
        Dim bPassedSpikeBurstOrTest As Boolean
        Dim iMatchingWordCount As Integer
        Dim sCountingUnit As String
        Dim sTestComment As String
        Dim iClustersToPresent As Integer
        Dim iMatchingItemID() As Integer
        Dim iMatchingItemIDCount As Integer
        Dim iItemIDArraySize As Integer
        Dim sScanFileRoot As String
        'Get the first and final words to be considered, the min and max frequencies from the form

        On Error GoTo TimeSeriesFileError

        ' Starting date and ending date considered
        bPassedSpikeBurstOrTest = True
        iStartCheckingDay = cboFirstDate.SelectedIndex + 1
        iEndCheckingDay = cboLastDate.SelectedIndex + 1

        iMinPostsToCount = Val(txtMinPostsToCount.Text)

        ReDim iWordDailyItemCount(igOrderedTimeSeriesFileCount)
        ReDim fWordPerItemOrFeedDaily(igOrderedTimeSeriesFileCount)
        iMinVocabWordFrequency = CInt(Val(txtMinWordFrequency.Text))  'on each date
        iMaxVocabWordFrequency = CInt(Val(txtMaxWordFrequency.Text))  'on each date
        fMinChiSquare = Val(txtMinChiSquare.Text)

        iStartWord = Val(txtEarliestWordIDToConsider.Text)
        If iStartWord < 1 Then iStartWord = 1
        iEndWord = Val(txtLastWordIDToConsider.Text)
        ' A value of 0 (Val of text such as Max) or one past the vocabulary means the last word.
        If iEndWord = 0 Or iEndWord > igVocabTotalWords Then iEndWord = igVocabTotalWords

        ' iMovingAverage stays 0 unless the box is checked, and 0 selects the cumulative baseline.
        If chkUseMovingAverage.Checked Then iMovingAverage = Val(txtDays.Text)

        iBurstDuration = Val(txtBurstDays.Text)

        ' fMinZSpike takes the minimum absolute step and fMinAbsSpikeSize the minimum ratio to the
        ' average. Below, they are compared with the absolute and relative maxima respectively.
        fMinZSpike = Val(txtMinSpikeSize.Text)
        fMinAbsSpikeSize = Val(txtSpikeSizeOverAverageSize.Text)

        If optChiTest.Checked Then
            sTestComment = "Chi-square"
        Else
            sTestComment = "unused"
        End If

        'Open output file and print out headers
        CalculateCumulativeAndTotalItemsOrFeeds(iCumulativeTotalItems, iTotalItemsOrFeedsPerDay, sCountingUnit)

        ' The top stories report below reads back the same file, so its name is kept.
        If optReportProportionOfFeedsPerDayContainingEachWord.Checked Then
            sScanFileRoot = s_ChopFileNameExtension(sRootFileName) & ".proportion of " & sCountingUnit & " containing word"
        Else
            sScanFileRoot = s_ChopFileNameExtension(sRootFileName) & ".total " & sCountingUnit & " containing word"
        End If
        FileOpen(10, sScanFileRoot & ".txt", OpenMode.Output)

        'Print out details of search conditions at the top!
        PrintLine(10, sbInfo.ToString)
        ' These are columns 0 to 7, the layout ID_COL, ABS_SPIKE_COL and PEAK_DAY index; the date
        ' columns follow.
        Print(10, "ID" & vbTab & "Freq" & vbTab & sCountingUnit & vbTab & "Max relative spike" & vbTab & "Max absolute spike" & vbTab & sTestComment & vbTab & "Peak day" & vbTab & "Word")
        For I = iStartCheckingDay To iEndCheckingDay
            Print(10, vbTab & sgOrderedTimeSeriesFileName(I))
        Next I
        PrintLine(10)

        If chkReportGapsBetweenWords.Checked Then
            ' ReportGapsBetweenWords writes to file number 11.
            FileOpen(11, s_ChopFileNameExtension(sRootFileName) & ".gaps.txt", OpenMode.Output)
            PrintLine(11, sbInfo.ToString)
        End If

        'Now for the main loop to get stats for each word
        For iWordID = iStartWord To iEndWord
            ' This cheap filter on the whole-corpus count comes before item lists are fetched. The
            ' later range check filters again on the subproject count after the per-feed
            ' reduction.
            If igVocabCount(iWordID) >= iMinVocabWordFrequency Then
                iMatchingItemIDCount = 0

                If iWordID Mod 100 = 0 Then
                    Me.Text = Format(iStartWord) & "-" & Format(iWordID) & "-" & Format(iEndWord)
                    System.Windows.Forms.Application.DoEvents()
                End If
                'Read all the data file which has each day as a separate tab-delimited column
                GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iWordID, iMatchingItemID, iMatchingItemIDCount, iItemIDArraySize, 0)

                'iMatchingItemID returns the list of posting IDs of all items in the subproject containing the word with this ID
                If chkCalculatePerFeed.Checked Then AllowOnlyOneItemPerFeedPerDay(iMatchingItemID, iMatchingItemIDCount)

                If iMatchingItemIDCount >= iMinVocabWordFrequency And iMatchingItemIDCount <= iMaxVocabWordFrequency Then
                    'Convert this to a word count daily time series
                    CalculateWordFrequencyTimeSeries(iMatchingItemID, iMatchingItemIDCount, iTotalItemsOrFeedsPerDay, iWordDailyItemCount, fWordPerItemOrFeedDaily)

                    If optSpikeTest.Checked Then
                        'Called once to calculate z(t) [standardized counts] for all words and
                        'return the maximum spike size for each word, and the day on which it occurs.
                        'This calculation is started on iStartCheckingDay+1, but the z(t) zero day can be earlier
                        'iWordID is the zID or word number in the whole corpus
                        CalculateMaxSpikeSizes(iWordDailyItemCount, fWordPerItemOrFeedDaily, iStartCheckingDay, iEndCheckingDay, iMinPostsToCount, fMaxRelativeSpikeSize, fMaxAbsoluteSpikeSize, iDayOfPeakAbsSpikeValue, iMovingAverage, optNoSentimentTests.Checked, Val(txtMinItemsToStartScanning.Text))
                        If fMaxRelativeSpikeSize > fMinAbsSpikeSize And fMaxAbsoluteSpikeSize > fMinZSpike Then
                            bPassedSpikeBurstOrTest = True
                        Else
                            bPassedSpikeBurstOrTest = False
                        End If
                    Else
                        If optBurstTest.Checked Then
                            ' Burst scans run to the last day of the whole series, not to the
                            ' chosen last date.
                            CalculateMaxBurstSizes(iWordDailyItemCount, fWordPerItemOrFeedDaily, iStartCheckingDay, igOrderedTimeSeriesFileCount, fMaxRelativeSpikeSize, fMaxAbsoluteSpikeSize, iBurstDuration, iDayOfPeakAbsSpikeValue, iMovingAverage, optNoSentimentTests.Checked, Val(txtMinItemsToStartScanning.Text))
                            If fMaxRelativeSpikeSize > fMinAbsSpikeSize And fMaxAbsoluteSpikeSize > fMinZSpike Then
                                bPassedSpikeBurstOrTest = True
                            Else
                                bPassedSpikeBurstOrTest = False
                            End If
                        Else
                            If optChiTest.Checked Then 'it's chi-square
                                ' The daily count array is passed twice, as the count checked
                                ' against min posts and as the chi-square counts.
                                CalculateMaxChiSquareSizes(iWordDailyItemCount, fWordPerItemOrFeedDaily, iWordDailyItemCount, iStartCheckingDay, iEndCheckingDay, iMinPostsToCount, iTotalItemsOrFeedsPerDay, iCumulativeTotalItems, fMaxRelativeSpikeSize, fMaxAbsoluteSpikeSize, fMaxChiSquare, iDayOfPeakAbsSpikeValue, optNoSentimentTests.Checked, Val(txtMinItemsToStartScanning.Text))
                                If fMaxChiSquare > fMinChiSquare Then
                                    bPassedSpikeBurstOrTest = True
                                Else
                                    bPassedSpikeBurstOrTest = False
                                End If
                            End If
                        End If
                    End If

                    ' With No Test, every word in the frequency range is written and the spike and
                    ' chi-square columns stay 0.
                    If bPassedSpikeBurstOrTest Or optNoTest.Checked Then
                        iMatchingWordCount = iMatchingWordCount + 1
                        Print(10, Format(iWordID) & vbTab & Format(igVocabCount(iWordID)) & vbTab & Format(iMatchingItemIDCount) & vbTab & Format(fMaxRelativeSpikeSize, "0.0") & vbTab & Format(fMaxAbsoluteSpikeSize, "0.000000") & vbTab & Format(fMaxChiSquare, "0.000") & vbTab & Format(iDayOfPeakAbsSpikeValue) & vbTab & sgVocab(iWordID))
                        For I = iStartCheckingDay To iEndCheckingDay
                            ' In sentiment mode this array holds average daily sentiment, not a
                            ' proportion.
                            If optReportProportionOfFeedsPerDayContainingEachWord.Checked Then
                                Print(10, vbTab & Format(fWordPerItemOrFeedDaily(I), "0.000000"))
                            Else
                                Print(10, vbTab & Format(iWordDailyItemCount(I)))
                            End If
                        Next I
                        PrintLine(10)
                        If chkReportGapsBetweenWords.Checked Then
                            ReportGapsBetweenWords(iWordDailyItemCount, iWordID, 11)
                        End If

                    End If

                End If
            End If

        Next iWordID

        FileClose(10) 'the time series scanning results file
        If chkReportGapsBetweenWords.Checked Then FileClose(11) 'the gaps between successive words file

        Me.Text = "Finished checking" & Str(igVocabTotalWords) & " words"
        'Select the top words and cluster them
        If iMatchingWordCount = 0 Then
            Me.Text = "No matches found! Relax the conditions, e.g. decrease the min spike or step size."
            Exit Sub
        End If

        'Output most significant words and top stories display
        If chkMakeTopStoriesReport.Checked Then
            sbInfo.Append(vbCrLf & "NumberOfWordsForTopStoriesReport: " & txtNumberOfWordsForTopStoriesReport.Text &
                    vbCrLf & "MaxWordDistance: " & txtMaxWordDistance.Text &
                    vbCrLf & "NumberOfWordsForTopStoriesReport: " & txtNumberOfWordsForTopStoriesReport.Text &
                    vbCrLf & "ClusterProportion: " & txtClusterProportion.Text)
            Me.Text = "Clustering results"
            System.Windows.Forms.Application.DoEvents()
            iClustersToPresent = CInt(Val(txtNumberOfWordsForTopStoriesReport.Text))
            'if fewer words found than this number then use total words found
            If iClustersToPresent > iMatchingWordCount Then iClustersToPresent = iMatchingWordCount
            SelectTheTopResultsInFileAndClusterByItemMembership(sScanFileRoot, iClustersToPresent, iStartCheckingDay, iEndCheckingDay, iMatchingWordCount,
            CInt(Val(txtMaxWordDistance.Text)), Val(txtClusterProportion.Text), chkIncludeSnippets.Checked, sbInfo.ToString)
        End If
        Exit Sub

TimeSeriesFileError:
        If bgFirstError Then
            Select Case MsgBox("[TimeSeriesFileForAllWordsMatchingConditions] Possibly fatal error!" & vbCrLf & Err.Description & vbCrLf & "Show this message again? Click cancel to quit completely.", MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.No
                    bgFirstError = False
                Case MsgBoxResult.Cancel
                    If MsgBox("Are you sure you want to quit?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
            End Select
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' This fills the daily counts of matching items and, alongside them, either the daily
    ''' proportion of all items or feeds or the average sentiment of matching items. iDailySentiment
    ''' is Static and sized on the first call, so igOrderedTimeSeriesFileCount must not grow while
    ''' this form instance lives.
    ''' </summary>
    Private Sub CalculateWordFrequencyTimeSeries(ByRef iMatchingItemID() As Integer, ByRef iMatchingItemIDCount As Integer, ByRef iTotalItemsOrFeeds() As Integer, ByRef iWordMatchingItemOrFeedCount() As Integer, ByRef fPerItemOrFeedDaily() As Single)
        Static iDailySentiment(igOrderedTimeSeriesFileCount) As Integer
        Dim I As Integer
        Dim iDay As Integer

        'Returns only one instance of any post for a single day. Only returns posts if they have the right number of matching items
        'Get a daily time series of word counts or sentiment from the item count list
        'Ignore any day with no items.
        For iDay = 1 To igOrderedTimeSeriesFileCount
            iWordMatchingItemOrFeedCount(iDay) = 0
        Next iDay
        If Not optNoSentimentTests.Checked Then
            For iDay = 1 To igOrderedTimeSeriesFileCount
                iDailySentiment(iDay) = 0
            Next iDay
        End If

        'Return the number of posts containing the word
        'If any post is not included in this time series, ignore.
        'If any post is not included in the subproject then it has already been removed from iMatchingItemID by GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen

        'Sort data so that I ignore posts from the same feed credited on the same day
        'More than one post from the same person on the same day is a spam attempt or at least
        'is double counting. Although this is (slightly) unfair if the double post is accidental,
        'I ignore the second post to avoid coming to the wrong result due to deliberate spamming

        'Note that Even if the feed has moved on to many days of data for later sentiment or timeseries analysis, 
        'the multiple posts per feed per day will have been accumulated into one feed credit per day, allocated to one day
        If optNoSentimentTests.Checked Then
            For I = 1 To iMatchingItemIDCount
                iDay = i_DayOfItem(iMatchingItemID(I))
                iWordMatchingItemOrFeedCount(iDay) += 1
            Next I
        Else
            'We need the sentiment score
            If optPositiveSpikeTest.Checked Then
                For I = 1 To iMatchingItemIDCount
                    iDay = i_DayOfItem(iMatchingItemID(I))
                    iDailySentiment(iDay) += igItemPosEmo(iMatchingItemID(I))
                    iWordMatchingItemOrFeedCount(iDay) += 1
                Next I
            Else
                If optNegativeSpikeTest.Checked Then
                    For I = 1 To iMatchingItemIDCount
                        iDay = i_DayOfItem(iMatchingItemID(I))
                        iDailySentiment(iDay) += igItemNegEmo(iMatchingItemID(I))
                        iWordMatchingItemOrFeedCount(iDay) += 1
                    Next I
                Else
                    If optSubjectivitySpikeTest.Checked Then
                        For I = 1 To iMatchingItemIDCount
                            iDay = i_DayOfItem(iMatchingItemID(I))
                            ' Subjectivity counts items with strength above 1 on either scale, so
                            ' the daily value is the share of such items, e.g. 1 of 4 gives 0.25.
                            If igItemPosEmo(iMatchingItemID(I)) > 1 OrElse igItemNegEmo(iMatchingItemID(I)) > 1 Then iDailySentiment(iDay) += 1
                            iWordMatchingItemOrFeedCount(iDay) += 1
                        Next I
                    End If
                End If
            End If
        End If

        'Either list the count of items containing the word as a proportion of the total items per day
        If optNoSentimentTests.Checked Then
            For iDay = 1 To igOrderedTimeSeriesFileCount
                If iTotalItemsOrFeeds(iDay) > 0 Then
                    ' E.g. 3 of 120 items gives 0.025. Days with no items get 0 instead of a
                    ' division by zero.
                    fPerItemOrFeedDaily(iDay) = iWordMatchingItemOrFeedCount(iDay) / iTotalItemsOrFeeds(iDay)
                Else
                    fPerItemOrFeedDaily(iDay) = 0
                End If
            Next iDay
        Else
            'Or list the average daily sentiment score of items with the word
            For iDay = 1 To igOrderedTimeSeriesFileCount
                If iWordMatchingItemOrFeedCount(iDay) > 0 Then
                    ' E.g. two items with scores 2 and 4 give 3.
                    fPerItemOrFeedDaily(iDay) = iDailySentiment(iDay) / iWordMatchingItemOrFeedCount(iDay)
                Else
                    fPerItemOrFeedDaily(iDay) = 0
                End If
            Next iDay

        End If

    End Sub

    ''' <summary>
    ''' This writes the word, then the gaps in days between successive days on which it occurs, e.g.
    ''' days 3, 4 and 9 give 1 and 5. The word and the line end go to file 11 whatever iFileNum is,
    ''' so callers pass 11. A word seen only on the last day, or never, gets no gaps.
    ''' </summary>
    Private Sub ReportGapsBetweenWords(ByRef iWordDailyItemOrFeedCount() As Integer, ByVal iWordID As Integer, ByVal iFileNum As Integer)
        Dim iDay As Integer
        Dim iLastPresentAtDay As Integer
        Dim I As Integer
        Print(11, sgVocab(iWordID))
        For I = 1 To igOrderedTimeSeriesFileCount
            If iWordDailyItemOrFeedCount(I) > 0 Then
                iDay = I
                Exit For
            End If
        Next I
        If iDay > 0 And iDay < igOrderedTimeSeriesFileCount Then
            iLastPresentAtDay = iDay
            For I = iDay + 1 To igOrderedTimeSeriesFileCount
                If iWordDailyItemOrFeedCount(I) > 0 Then
                    Print(iFileNum, vbTab & Format(I - iLastPresentAtDay))
                    iLastPresentAtDay = I
                End If
            Next I
        End If
        PrintLine(11)
    End Sub

    ''' <summary>
    ''' This runs the top stories steps in order: sorted top words, clustering, cluster log, then
    ''' the combined file. iTopWordsCount is ByRef and may be reduced by the first step, and later
    ''' steps use the reduced value. sTimeSeriesFileName has no extension; each output adds its own
    ''' suffix.
    ''' </summary>
    Private Sub SelectTheTopResultsInFileAndClusterByItemMembership(ByRef sTimeSeriesFileName As String, ByRef iTopWordsCount As Integer, ByRef iFirstDayToConsider As Integer, ByRef iLastDayToConsider As Integer, ByRef iTotalWordsInFile As Integer, ByRef iMaxWordDistance As Integer, ByRef fProportionOfMatchesToCluster As Double, ByRef bIncludeSnippets As Boolean, ByRef sInfo As String)
        'we assume that mdiMain.sbclsBayesWordCounts already contains the Bayes counts for the subset of items.

        Dim I As Integer
        Dim sTimeSeriesResultsFile As String
        Dim iChosenIDs() As Integer
        Dim iChosenWordDay() As Integer
        Dim iClust() As Integer

        On Error GoTo ScanTopWordsError

        'Log the info on to file for this run
        FileOpen(2, sTimeSeriesFileName & ".info.log", OpenMode.Output)
        PrintLine(2, sInfo)
        FileClose(2)

        'parse only the words matching the conditions into a top word list file in decending order of the step size
        Me.Text = "Cluster part 1/6"
        System.Windows.Forms.Application.DoEvents()
        sTimeSeriesResultsFile = sTimeSeriesFileName & ".txt"
        SaveTimeSeriesFileSortedInDecendingOrderOfAbsoluteStepSize(sTimeSeriesFileName & ".txt", sTimeSeriesFileName & ".sorted.log", iFirstDayToConsider, iTopWordsCount, iTotalWordsInFile, iChosenIDs, iChosenWordDay)
        'now make a clusters file based on item and theme by cluster membership , with group score
        Me.Text = "Cluster part 2/6 [ClusterWordsByItemMembership]"
        System.Windows.Forms.Application.DoEvents()
        ' iClust(I) holds a word ID, which the cluster log prints through sgVocab.
        ClusterWordsByItemMembership(iChosenIDs, iChosenWordDay, iClust, iTopWordsCount, iMaxWordDistance, fProportionOfMatchesToCluster, sInfo)

        'At this point we have a file of cluster words and possible members of each cluster. Now output to file.
        Me.Text = "Cluster part 3/6"
        System.Windows.Forms.Application.DoEvents()
        FileOpen(2, sTimeSeriesFileName & ".clusters.log", OpenMode.Output)
        ' The word ID lands in column 2 and the peak day number in column 3, where
        ' CLUSTER_FILE_WORDID_COL and CLUSTER_FILE_DAY_COL read them back.
        PrintLine(2, "Order" & vbTab & "Word" & vbTab & "iWordID" & vbTab & "WordPeakDayID" & vbTab & "WordPeakDay" & vbTab & "ClusterMembership" & vbTab & "ClusterMembership")
        For I = 1 To iTopWordsCount
            PrintLine(2, Format(I) & vbTab & sgVocab(iChosenIDs(I)) & vbTab & Format(iChosenIDs(I)) & vbTab & Format(iChosenWordDay(I)) & vbTab & sgOrderedTimeSeriesFileName(iChosenWordDay(I)) & vbTab & Format(iClust(I)) & vbTab & sgVocab(iClust(I)))
        Next I
        FileClose(2)

        Me.Text = "Cluster part 4/6"
        System.Windows.Forms.Application.DoEvents()
        'We now make a combined file with the clusters file plus the time series output, optionally including snippets
        CombineClusterFileWithTimeSeriesFile(sTimeSeriesFileName & ".clusters.log", sTimeSeriesFileName & ".txt", iTopWordsCount, bIncludeSnippets, sTimeSeriesFileName & ".clusters+time.txt")

        Exit Sub

ScanTopWordsError:
        If MsgBox("[SelectTheTopResultsInFileAndClusterByItemMembership]Error! Do you wish to stop the program?" & vbCrLf & Err.Description, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
        Resume Next

    End Sub

    ''' <summary>
    ''' This joins each cluster row, plus an optional snippet, to its row in the scan results file,
    ''' and writes the rows in descending Max absolute spike order.
    ''' </summary>
    Private Sub CombineClusterFileWithTimeSeriesFile(ByRef sClustersFile As String, ByRef sTimeSeriesFile As String, ByRef iTotalClusterWords As Integer, ByRef bIncludeSnippets As Boolean, ByRef sCombinedFile As String)
        'Read in id's and counts from cluster file in order. Then sort clusters file into ID order
        'look back through time series file, outputting if id is present.

        Dim I As Integer
        Dim sClusterRootColumns As String
        Dim sByItemID() As String
        Dim iByItemID() As Integer
        Dim iClusterCount As Integer
        Dim sByTimeSeriesID() As String
        Dim saVals() As String
        Dim sInLine As String
        Dim sTimeSeriesRootColumns As String
        Dim iPosn As Integer
        Dim iID As Integer
        Dim fClusterScore() As Single
        Dim iClusterScorePosn() As Integer
        Dim iDayID As Integer
        Dim iItemArrayPos As Integer
        Dim ipArray() As Integer
        Dim iDataSize As Integer
        Dim sItemText As String = ""

        On Error GoTo CombineError

        ReDim sByItemID(iTotalClusterWords)
        ReDim sByTimeSeriesID(iTotalClusterWords)
        ReDim iByItemID(iTotalClusterWords)

        'Read in input file for daily counts
        Me.Text = "Cluster part 5/6"
        System.Windows.Forms.Application.DoEvents()

        FileOpen(11, sClustersFile, OpenMode.Input)
        sInLine = LineInput(11)
        sClusterRootColumns = sInLine

        ' At most iTotalClusterWords rows are read, and lines without a tab are skipped.
        Do While iClusterCount < iTotalClusterWords And Not EOF(11)
            sInLine = LineInput(11)
            If InStr(sInLine, vbTab) > 0 Then
                'Not an empty line. Record it along with the extra columns we want to add
                saVals = Split(sInLine, vbTab)
                iClusterCount = iClusterCount + 1
                iByItemID(iClusterCount) = CInt(Val(saVals(CLUSTER_FILE_WORDID_COL)))
                sByItemID(iClusterCount) = sInLine

                'Now add the snippet
                If bIncludeSnippets Then
                    'This reads in all posts on THAT DAY containing the word and finds the best snippet
                    iDayID = CInt(Val(saVals(CLUSTER_FILE_DAY_COL)))
                    iItemArrayPos = 0
                    GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iByItemID(iClusterCount), ipArray, iItemArrayPos, iDataSize, 0)
                    iID = i_GetIDOfFirstItemOnOrBeforeDay(ipArray, iItemArrayPos, iDayID)
                    sItemText = ""
                    GetRSSItemFromID(ipArray(iID), sItemText, 50, iByItemID(iClusterCount), 0)
                End If
                ' The tab is added even without snippets so every row has the Snippet column named
                ' in the header.
                sByItemID(iClusterCount) = sByItemID(iClusterCount) & vbTab & sItemText
            End If
        Loop
        FileClose(11)  'the cluster file

        'Sort the cluster file by word id number
        Sort.QuickSortNumbersWithStrings(sByItemID, iByItemID, 1, iClusterCount)

        'Now go through the time series file and find the corresponding row of data
        'Note that the word counts come first and increase daily as you go across the file
        'So you can decide the largest easily, but need to sort into descending order and then
        'reprint.
        Me.Text = "Cluster part 6/6"
        System.Windows.Forms.Application.DoEvents()

        FileOpen(1, sTimeSeriesFile, OpenMode.Input)
        sTimeSeriesRootColumns = LineInput(1)
        ' A file without a header row starting with ID ends the program.
        Do While Not InStr(sTimeSeriesRootColumns, "ID" & vbTab) = 1
            sTimeSeriesRootColumns = LineInput(1)
            If EOF(1) Then
                MsgBox("Error in CombineClusterFileWithTimeSeriesFile! Header row starting with ""ID"" not found in file " & sTimeSeriesFile)
                FileClose(1)
                End
            End If
        Loop
        'Now reading data rows
        Do While Not EOF(1)
            sInLine = LineInput(1)
            If InStr(sInLine, vbTab) > 0 Then
                'We seek the first field in this row as the id of the word
                iID = CInt(Val(sInLine.Substring(0, InStr(sInLine, vbTab))))
                iPosn = i_FindNumberPositionInReverseSortedArray(iID, iByItemID, 1, iClusterCount)
                If iPosn > 0 Then
                    sByTimeSeriesID(iPosn) = sInLine
                End If
            End If
        Loop
        FileClose(1)

        'Sort the clusters file into descending score order
        ReDim fClusterScore(iClusterCount)
        ReDim iClusterScorePosn(iClusterCount)
        For I = 1 To iClusterCount
            iClusterScorePosn(I) = I
            saVals = sByTimeSeriesID(I).Split(CChar(vbTab))
            fClusterScore(I) = CSng(Val(saVals(ABS_SPIKE_COL)))
        Next I
        Sort.QuickSortSingleViaIndex(fClusterScore, iClusterScorePosn, 1, iClusterCount)

        'Now write out clusters+timeseries for all files
        FileOpen(2, sCombinedFile, OpenMode.Output)
        PrintLine(2, sClusterRootColumns & vbTab & "Snippet" & vbTab & sTimeSeriesRootColumns)
        ' Walking the sorted index from the top end writes the largest score first.
        For iPosn = iClusterCount To 1 Step -1
            PrintLine(2, sByItemID(iClusterScorePosn(iPosn)) & vbTab & sByTimeSeriesID(iClusterScorePosn(iPosn)))
        Next iPosn
        FileClose(2)
        Exit Sub

CombineError:
        If MsgBox("[CombineClusterFileWithTimeSeriesFile]Error! Do you wish to stop the program?" & vbCrLf & Err.Description, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
        Resume Next
    End Sub

    ''' <summary>
    ''' Throughout the form, combo index i is day i+1.
    ''' </summary>
    Private Sub frmTimeSeriesScanning_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iDay As Integer

        cboFirstDate.Items.Clear()
        cboLastDate.Items.Clear()
        For iDay = 1 To igOrderedTimeSeriesFileCount
            cboFirstDate.Items.Add(sgOrderedTimeSeriesFileName(iDay))
            cboLastDate.Items.Add(sgOrderedTimeSeriesFileName(iDay))
        Next iDay
        ' The hidden box gives the default first day when it holds a valid day number; otherwise
        ' the first day is selected.
        If Val(txtFirstDayToConsider.Text) >= 1 And Val(txtFirstDayToConsider.Text) <= igOrderedTimeSeriesFileCount Then
            cboFirstDate.SelectedIndex = CInt(Val(txtFirstDayToConsider.Text) - 1)
        Else
            If igOrderedTimeSeriesFileCount > 0 Then
                cboFirstDate.SelectedIndex = 0
            End If
        End If
        ' With no days this sets -1, meaning no selection.
        cboLastDate.SelectedIndex = igOrderedTimeSeriesFileCount - 1
        txtLastWordIDToConsider.Text = Format(igVocabTotalWords)
        If Val(txtNumberOfWordsForTopStoriesReport.Text) > igVocabTotalWords Then txtNumberOfWordsForTopStoriesReport.Text = Format(igVocabTotalWords)

        ' Sentiment options are enabled only when sentiment data is loaded.
        If bgEmoLoaded Then
            gpEmoOptions.Enabled = True
        End If

    End Sub

    Private Sub optChiTest_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optChiTest.CheckedChanged
        ' CheckedChanged also fires for the button losing its check, so only the newly checked one
        ' reapplies the options. eventSender is an Object, so .Checked is bound late.
        If eventSender.Checked Then SetTimeSeriesScanningOptions()
    End Sub

    Private Sub optNoTest_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optNoTest.CheckedChanged
        If eventSender.Checked Then SetTimeSeriesScanningOptions()
    End Sub

    Private Sub optSpikeTest_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSpikeTest.CheckedChanged
        If eventSender.Checked Then SetTimeSeriesScanningOptions()
    End Sub

    Private Sub optBurstTest_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optBurstTest.CheckedChanged
        If eventSender.Checked Then SetTimeSeriesScanningOptions()
    End Sub

    ''' <summary>
    ''' This enables only the inputs the chosen test reads. The blocks run in order, and the
    ''' min-posts block overrides the burst block's setting of txtMinPostsToCount.
    ''' </summary>
    Private Sub SetTimeSeriesScanningOptions()
        If optBurstTest.Checked Then
            lblStepDays.Enabled = True
            txtBurstDays.Enabled = True
            txtMinPostsToCount.Enabled = False
        Else
            lblStepDays.Enabled = False
            txtBurstDays.Enabled = False
            txtMinPostsToCount.Enabled = True
        End If
        If optSpikeTest.Checked Or optBurstTest.Checked Then
            'Min z spike does not apply if chi-square test is used
            txtSpikeSizeOverAverageSize.Enabled = True
            txtMinSpikeSize.Enabled = True
            lblSpikeSizeOverAverageSize.Enabled = True
            lblMinSpikeSize.Enabled = True
        Else
            'Min z does not apply if chi-square test is used.
            txtSpikeSizeOverAverageSize.Enabled = False
            txtMinSpikeSize.Enabled = False
            lblSpikeSizeOverAverageSize.Enabled = False
            lblMinSpikeSize.Enabled = False
        End If
        If optChiTest.Checked Then
            'Min chi square only applies if chi-square test is used.
            lblMinChiSquare.Enabled = True
            txtMinChiSquare.Enabled = True
        Else
            lblMinChiSquare.Enabled = False
            txtMinChiSquare.Enabled = False
        End If
        If optChiTest.Checked Or optSpikeTest.Checked Then
            'Min posts to count refers only to chi-square and spikes.
            txtMinPostsToCount.Enabled = True
            lblMinPostsToCount.Enabled = True
        Else
            txtMinPostsToCount.Enabled = False
            lblMinPostsToCount.Enabled = False
        End If
        If optChiTest.Checked Or optNoTest.Checked Then
            'Can't use moving average with Chi-square - time series never smooth enough!
            chkUseMovingAverage.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkUseMovingAverage.Enabled = False
        Else
            chkUseMovingAverage.Enabled = True
        End If
    End Sub

    Private Sub txtDaysToJoinTogether_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtDaysToJoinTogether.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Val reads the leading number. 0.5 is rejected, and 1.5 passes and becomes 2 when stored
        ' as an Integer.
        If Val(txtDaysToJoinTogether.Text) < 1 Then
            MsgBox("Sorry, the number of days to join together must be at least 1 (i.e. keeping the data the same)")
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub txtEarliestWordIDToConsider_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtEarliestWordIDToConsider.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        If Val(txtEarliestWordIDToConsider.Text) < 1 Then
            MsgBox("The first word ID must be a whole number greater than zero!")
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub txtFirstDayToConsider_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtFirstDayToConsider.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        If Val(txtFirstDayToConsider.Text) < 1 Then
            MsgBox("The first day to consider must be at least day 1!")
            Cancel = True
        End If
        If Val(txtFirstDayToConsider.Text) > igOrderedTimeSeriesFileCount Then
            If MsgBox("The first day to consider must be less than the total number of days, which was" & Str(igOrderedTimeSeriesFileCount) & " last time I counted, but you have entered" & Str(Val(txtFirstDayToConsider.Text)) & ". Are you sure you mean this value?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub


    Private Sub txtMinSpikeSize_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtMinSpikeSize.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' The value is a proportion of items per day, so it must be from 0 to 1.
        If Val(txtMinSpikeSize.Text) < 0 Or Val(txtMinSpikeSize.Text) > 1 Then
            MsgBox("The Min Spike/Step size must be a decimal number between 0 and 1.")
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Public Sub GetItemFrequencyListForWordID(ByRef iWordID As Integer, ByRef iItemFrequencyCount() As Integer, ByRef iMaxItemArraySize As Integer, ByRef iMinItemFrequency As Integer, ByRef iMaxItemFrequency As Integer)
        'Returns the daily time series file of counts of posts per day containing the word with this id
        'on subset of items defined by iMatchingItemID (array of n item ids in subset in order)
        'If iMatchingItemCount is 0 then counts ALL items. 
        Dim iDay As Integer
        Dim I As Integer
        Dim iSubSetItemID(iMaxItemArraySize) As Integer  'array of item ids IN CORPUS whose posts are chosen
        Dim iMatchingItemIDCount As Integer

        GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(iWordID, iSubSetItemID, iMatchingItemIDCount, iMaxItemArraySize, 0)
        ' An iMaxItemFrequency of 0 means no upper limit. Outside the range the array is neither
        ' resized nor cleared.
        If iMatchingItemIDCount >= iMinItemFrequency And (iMatchingItemIDCount <= iMaxItemFrequency Or iMaxItemFrequency = 0) Then
            ' The array is sized 0 to igOrderedTimeSeriesFileCount, as days are 1-based. An
            ' existing larger array is kept and cleared from index 1.
            If UBound(iItemFrequencyCount) < igOrderedTimeSeriesFileCount Then
                ReDim iItemFrequencyCount(igOrderedTimeSeriesFileCount)
            Else
                'Blank out counters
                For I = 1 To igOrderedTimeSeriesFileCount
                    iItemFrequencyCount(I) = 0
                Next I
            End If
            For I = 1 To iMatchingItemIDCount
                iDay = i_DayOfItem(iSubSetItemID(I))   'Note only returns day if feed/or feed is allowed on that day!
                iItemFrequencyCount(iDay) += 1
            Next
        End If

    End Sub

    Public Sub GetItemFrequencyListForWord(ByRef sWord As String, ByRef iItemFrequencyCount() As Integer, ByRef iMaxItemArraySize As Integer, ByRef iMinItemFrequency As Integer, ByRef iMaxItemFrequency As Integer)
        Dim I As Integer
        Dim iWID As Integer

        iWID = i_FindWordInVocabularyOrAddIt(sWord, 0)
        ' Word IDs of 0 or below get an all-zero series.
        If iWID > 0 Then
            GetItemFrequencyListForWordID(iWID, iItemFrequencyCount, iMaxItemArraySize, iMinItemFrequency, iMaxItemFrequency)
        Else
            'Blank out counters
            If UBound(iItemFrequencyCount) < igOrderedTimeSeriesFileCount Then
                ReDim iItemFrequencyCount(igOrderedTimeSeriesFileCount)
            Else
                For I = 1 To igOrderedTimeSeriesFileCount
                    iItemFrequencyCount(I) = 0
                Next I
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each tested day is compared with all earlier days from day 1, both as a chi-square and as
    ''' relative and absolute spikes, as in CalculateMaxSpikeSizes. iStartCheckingDay is ByVal, so
    ''' moving it here leaves the caller's day unchanged.
    ''' </summary>
    Public Sub CalculateMaxChiSquareSizes(ByRef iWordDailyItemOrFeedCount() As Integer, ByRef fTimeSeries() As Single, ByRef iRawItemFrequency() As Integer, ByVal iStartCheckingDay As Integer, ByVal iEndCheckingDay As Integer, ByRef iMinPostsInSpike As Integer, ByRef iTotalItems() As Integer, ByRef iCumulativeTotalItems() As Integer, ByRef fMaxRelativeSpikeSize As Single, ByRef fMaxAbsoluteSpikeSize As Single, ByRef fMaxChiSquare As Single, ByRef iDayOfPeakValue As Integer, Optional ByVal bIncludeZeroDays As Boolean = True, Optional ByVal iMinItemsToStartScanning As Int32 = 0)
        'CalculateMaxSpikeLevel and CalculateMaxSpikeSize
        'This calculate a local kind of chi-square analysis.
        'This does not take into account different numbers of posts per day,
        'except it does take into account different numbers of posts per day relative
        ' to the matching word counts - So that if "time" is part of a larger string
        'like "long time ago" and for some reason these were in proportion a, b, c then
        'it will still find a significant step increase
        ' So the test word must rise in terms of its relative proportion to the test word+compare word counts
        'As usual we assume Fisher's distribution of the means.

        'This proceeds over the period iStartCheckingDay+1 to EndCheckingDay, but assumes a zero-condition before
        'iStartCheckingDay

        Dim I As Integer
        Dim iNonZeroDaysToDate As Integer
        Dim iMatchingWordsToDate As Integer
        Dim fTotalMatchingWordsToDate As Single
        Dim fChiSquareTest As Single
        Dim fAbsoluteSpikeTest As Single
        Dim fRelativeSpikeTest As Single
        Dim fPeakValue As Single

        fMaxRelativeSpikeSize = 0
        fMaxAbsoluteSpikeSize = 0
        fMaxChiSquare = 0

        If iMinItemsToStartScanning > 0 Then SetFirstCheckingDay(iWordDailyItemOrFeedCount, iMinItemsToStartScanning, iEndCheckingDay, iStartCheckingDay)
        ' When too few items exist, this exit leaves all maxima at 0 and iDayOfPeakValue as the
        ' caller had it.
        If iStartCheckingDay > iEndCheckingDay Then Exit Sub

        iDayOfPeakValue = iStartCheckingDay
        fPeakValue = fTimeSeries(iStartCheckingDay)
        ' Day 1 can only serve as baseline, since every test needs at least one earlier day.
        If iStartCheckingDay < 2 Then iStartCheckingDay = 2
        fTotalMatchingWordsToDate = fTimeSeries(1)
        iMatchingWordsToDate = iRawItemFrequency(1)

        If Not bIncludeZeroDays Then
            If iWordDailyItemOrFeedCount(1) = 0 Then iNonZeroDaysToDate = 1
        End If

        For I = 2 To iEndCheckingDay
            ' The day must be strictly after the start day, so the start day itself only feeds the
            ' baselines.
            If I > iStartCheckingDay Then
                If iWordDailyItemOrFeedCount(I) >= iMinPostsInSpike Then
                    ' The table passed to f_ChiSq is: the word's items today, today's other items,
                    ' the word's items on days 1 to I-1, and other items on those days taken from
                    ' the running totals.
                    fChiSquareTest = f_ChiSq(iRawItemFrequency(I), iTotalItems(I) - iRawItemFrequency(I), iMatchingWordsToDate, iCumulativeTotalItems(I - 1) - iMatchingWordsToDate)
                    If fChiSquareTest > fMaxChiSquare Then
                        fMaxChiSquare = fChiSquareTest
                    End If
                    If fTotalMatchingWordsToDate > 0 Then
                        fRelativeSpikeTest = fTimeSeries(I) / (fTotalMatchingWordsToDate / (I - iNonZeroDaysToDate - 1))
                    Else
                        If fTimeSeries(I) > 0 Then
                            fRelativeSpikeTest = 999999
                        Else
                            fRelativeSpikeTest = 0
                        End If
                    End If
                    If fRelativeSpikeTest > fMaxRelativeSpikeSize Then fMaxRelativeSpikeSize = fRelativeSpikeTest
                    fAbsoluteSpikeTest = fTimeSeries(I) - fTotalMatchingWordsToDate / (I - iNonZeroDaysToDate - 1)
                    If fAbsoluteSpikeTest > fMaxAbsoluteSpikeSize Then fMaxAbsoluteSpikeSize = fAbsoluteSpikeTest
                    If fPeakValue < fTimeSeries(I) Then
                        fPeakValue = fTimeSeries(I)
                        iDayOfPeakValue = I
                    End If
                End If
            End If
            ' Today's figures join the baselines only after today is tested.
            fTotalMatchingWordsToDate = fTotalMatchingWordsToDate + fTimeSeries(I)
            iMatchingWordsToDate = iMatchingWordsToDate + iRawItemFrequency(I)
            If Not bIncludeZeroDays Then
                If iWordDailyItemOrFeedCount(I) = 0 Then iNonZeroDaysToDate += 1
            End If
        Next I

    End Sub

    ''' <summary>
    ''' This moves iStartCheckingDay to the first day on which the word's running item count reaches
    ''' iMinItemsToStartScanning, never earlier than it already was. E.g. daily counts 40, 30 and 50
    ''' with a minimum of 100 give day 3. If the minimum is never reached, the start becomes
    ''' iEndCheckingDay+1, which every caller treats as nothing to scan.
    ''' </summary>
    Public Sub SetFirstCheckingDay(ByRef iWordDailyItemOrFeedCount() As Integer, ByVal iMinItemsToStartScanning As Integer, ByRef iEndCheckingDay As Integer, ByRef iStartCheckingDay As Integer)
        Dim I As Integer
        Dim iCumulativeItems As Integer = 0

        For I = 1 To iEndCheckingDay
            iCumulativeItems += iWordDailyItemOrFeedCount(I)
            If iCumulativeItems >= iMinItemsToStartScanning Then
                If I > iStartCheckingDay Then iStartCheckingDay = I
                Exit Sub
            End If
        Next I

        ' if we get this far, not enough days yet
        iStartCheckingDay = iEndCheckingDay + 1

    End Sub

    ''' <summary>
    ''' A day's spike size compares its value with a baseline average. The baseline is every earlier
    ''' day from day 1 when iMovingAverage is 0, otherwise the iMovingAverage days just before it.
    ''' Relative size is value / average and absolute size is value - average. Both maxima cover
    ''' only days with at least iMinPostsInSpike items.
    ''' </summary>
    Public Sub CalculateMaxSpikeSizes(ByRef iWordDailyItemOrFeedCount() As Integer, ByRef fTimeSeries() As Single, ByVal iStartCheckingDay As Integer, ByVal iEndCheckingDay As Integer, ByRef iMinPostsInSpike As Integer, ByRef fMaxRelativeSpikeSize As Single, ByRef fMaxAbsoluteSpikeSize As Single, ByRef iDayOfPeakValue As Integer, Optional ByRef iMovingAverage As Integer = 0, Optional ByVal bIncludeZeroDays As Boolean = True, Optional ByVal iMinItemsToStartScanning As Int32 = 0)
        'If there's no moving average then we gather data
        'from iStartCheckingDay to iEndCheckingDay, leaving some lead-time days before as zero.
        'If there is a moving average then we gather data
        'from iStartCheckingDay to iEndCheckingDay

        Dim fTotalMatchingWordsToDate As Single
        Dim fAbsoluteSpikeTest As Single
        Dim fRelativeSpikeTest As Single
        Dim fPeakValue As Single
        Dim I As Integer
        Dim iNonZeroDaysToDate As Integer

        fMaxRelativeSpikeSize = 0
        fMaxAbsoluteSpikeSize = 0

        If iMinItemsToStartScanning > 0 Then SetFirstCheckingDay(iWordDailyItemOrFeedCount, iMinItemsToStartScanning, iEndCheckingDay, iStartCheckingDay)
        ' When too few items exist, this exit leaves both maxima at 0 and iDayOfPeakValue as the
        ' caller had it.
        If iStartCheckingDay > iEndCheckingDay Then Exit Sub
        ' The peak day is the day with the highest series value among tested days, not necessarily
        ' the day of the largest spike. It starts at the start day, which may have been moved.
        iDayOfPeakValue = iStartCheckingDay
        fPeakValue = fTimeSeries(iStartCheckingDay)

        If iMovingAverage = 0 Then
            ' Day 1 can only serve as baseline, since a spike needs at least one earlier day.
            If iStartCheckingDay < 2 Then iStartCheckingDay = 2
            ' iNonZeroDaysToDate is increased on days with a zero count, so I - iNonZeroDaysToDate
            ' - 1 is the number of earlier days that had items. E.g. at day 5, with one empty day
            ' among days 1 to 4, the divisor is 3. The caller excludes empty days only for
            ' sentiment series, whose 0 on an empty day is not a score.
            If Not bIncludeZeroDays Then
                If iWordDailyItemOrFeedCount(1) = 0 Then iNonZeroDaysToDate = 1
            End If
            fTotalMatchingWordsToDate = fTimeSeries(1)
            For I = 2 To iEndCheckingDay
                If I >= iStartCheckingDay Then
                    If iWordDailyItemOrFeedCount(I) >= iMinPostsInSpike Then
                        If fTotalMatchingWordsToDate > 0 Then
                            ' E.g. today's 0.02 against an earlier sum of 0.03 over 3 days
                            ' (average 0.01) gives 2. A word that appears after a zero baseline
                            ' gets 999999, so it passes any ratio threshold.
                            fRelativeSpikeTest = fTimeSeries(I) / (fTotalMatchingWordsToDate / (I - iNonZeroDaysToDate - 1))
                        Else
                            If fTimeSeries(I) > 0 Then
                                fRelativeSpikeTest = 999999
                            Else
                                fRelativeSpikeTest = 0
                            End If
                        End If
                        If fRelativeSpikeTest > fMaxRelativeSpikeSize Then fMaxRelativeSpikeSize = fRelativeSpikeTest
                        ' With the same numbers, 0.02 - 0.01 gives 0.01.
                        fAbsoluteSpikeTest = fTimeSeries(I) - fTotalMatchingWordsToDate / (I - iNonZeroDaysToDate - 1)
                        If fAbsoluteSpikeTest > fMaxAbsoluteSpikeSize Then fMaxAbsoluteSpikeSize = fAbsoluteSpikeTest
                        If fPeakValue < fTimeSeries(I) Then
                            fPeakValue = fTimeSeries(I)
                            iDayOfPeakValue = I
                        End If
                    End If
                End If
                If Not bIncludeZeroDays Then
                    If iWordDailyItemOrFeedCount(I) = 0 Then iNonZeroDaysToDate += 1
                End If
                ' The day is added after it is tested, so the baseline excludes the day being
                ' scored.
                fTotalMatchingWordsToDate += fTimeSeries(I)
            Next I
        Else
            ' This pushes the start forward so a full window of iMovingAverage earlier days exists
            ' before the first tested day.
            If iStartCheckingDay <= iMovingAverage Then iStartCheckingDay = iMovingAverage + 1
            If iStartCheckingDay - iMovingAverage < 1 Then Exit Sub
            'Initialise moving average
            For I = iStartCheckingDay - iMovingAverage To iStartCheckingDay - 1
                fTotalMatchingWordsToDate += fTimeSeries(I)
            Next I
            For I = iStartCheckingDay To iEndCheckingDay
                If iWordDailyItemOrFeedCount(I) >= iMinPostsInSpike Then
                    If fTotalMatchingWordsToDate > 0 Then
                        ' This mode always divides by iMovingAverage, so bIncludeZeroDays has no
                        ' effect here.
                        fRelativeSpikeTest = fTimeSeries(I) / (fTotalMatchingWordsToDate / iMovingAverage)
                    Else
                        If fTimeSeries(I) > 0 Then
                            fRelativeSpikeTest = 999999
                        Else
                            fRelativeSpikeTest = 0
                        End If
                    End If
                    If fRelativeSpikeTest > fMaxRelativeSpikeSize Then fMaxRelativeSpikeSize = fRelativeSpikeTest
                    fAbsoluteSpikeTest = fTimeSeries(I) - fTotalMatchingWordsToDate / iMovingAverage
                    If fAbsoluteSpikeTest > fMaxAbsoluteSpikeSize Then fMaxAbsoluteSpikeSize = fAbsoluteSpikeTest
                    If fPeakValue < fTimeSeries(I) Then
                        fPeakValue = fTimeSeries(I)
                        iDayOfPeakValue = I
                    End If
                End If
                fTotalMatchingWordsToDate = fTotalMatchingWordsToDate + fTimeSeries(I) - fTimeSeries(I - iMovingAverage)
            Next I
        End If
    End Sub


    Public Sub CalculateMaxBurstSizes(ByRef iWordDailyItemOrFeedCount() As Integer, ByRef fTimeSeries() As Single, ByVal iStartCheckingDay As Integer, ByVal iEndCheckingDay As Integer, ByRef fMaxRelativeBurstSize As Single, ByRef fMaxAbsoluteBurstSize As Single, ByRef iBurstDuration As Integer, ByRef iDayOfPeakAbsBurstValue As Integer, Optional ByRef iMovingAverage As Integer = 0, Optional ByVal bIncludeZeroDays As Boolean = True, Optional ByVal iMinItemsToStartScanning As Int32 = 0)
        'CalculateMaxBurstLevel
        'A burst can persist over several days, moving from moderate to higher level and dying down.
        'Here we are interested in the largest *sustained* raise in *average* word frequency,
        'calculating the size as a burst of iBurstDuration days is the minimum rise in average frequency sustained over the whole period.
        'This algorith searches for the maximum size burst, whenever it starts.
        'The lead-up period from which we average the early part of the burst can be specified as iMovingAverage.
        'If iMovingAverage=0 then we start the lead-up period on day 0

        Dim iNonZeroDaysToDate As Integer
        Dim fCumulativeWordsFirstHalfBurst As Single
        Dim fCumulativeWordsHalfBurstToDate As Single
        Dim fMinDailyFirstHalfBurstRelativeFreq As Single
        Dim fMinDailySecondHalfBurstRelativeFreq As Single
        Dim fAbsoluteBurstTest As Single
        Dim fRelativeBurstTest As Single
        Dim I As Integer
        Dim J As Integer
        Dim fTotalMatchingWordsToDate As Single
        Dim iEndCheckingForPeakDay As Integer

        fMaxRelativeBurstSize = 0
        fMaxAbsoluteBurstSize = 0
        If iMinItemsToStartScanning > 0 Then SetFirstCheckingDay(iWordDailyItemOrFeedCount, iMinItemsToStartScanning, iEndCheckingDay, iStartCheckingDay)
        ' When too few items exist, this exit leaves both maxima at 0 and iDayOfPeakAbsBurstValue
        ' as the caller had it.
        If iStartCheckingDay > iEndCheckingDay Then Exit Sub

        iDayOfPeakAbsBurstValue = iStartCheckingDay
        fCumulativeWordsFirstHalfBurst = fTimeSeries(iStartCheckingDay)

        If iMovingAverage = 0 Then

            'Set the lead up state cumulative total at the 1st day
            If iStartCheckingDay < 2 Then iStartCheckingDay = 2
            fTotalMatchingWordsToDate = fTimeSeries(1)
            If Not bIncludeZeroDays Then
                If iWordDailyItemOrFeedCount(1) = 0 Then iNonZeroDaysToDate = 1
            End If
            ' This is the last start day whose whole window fits, e.g. end day 30 and duration 3
            ' give 28 (days 28 to 30).
            iEndCheckingForPeakDay = iEndCheckingDay - iBurstDuration + 1
            For I = 2 To iEndCheckingForPeakDay
                ' The day must be strictly after the start day, so the start day itself only feeds
                ' the baseline.
                If I > iStartCheckingDay Then

                    'Find the day in the range I+1 to I+iBurstDuration-1 with the minimum state height
                    J = 0
                    fMinDailyFirstHalfBurstRelativeFreq = 999999
                    Do
                        If fTotalMatchingWordsToDate > 0 Then 'step test - part 2
                            fRelativeBurstTest = fTimeSeries(I + J) / (fTotalMatchingWordsToDate / (I - iNonZeroDaysToDate - 1))
                        Else
                            If fTimeSeries(I + J) > 0 Then
                                fRelativeBurstTest = 999999
                            Else
                                fRelativeBurstTest = 0
                            End If
                        End If
                        If fRelativeBurstTest < fMinDailyFirstHalfBurstRelativeFreq Then fMinDailyFirstHalfBurstRelativeFreq = fRelativeBurstTest
                        J = J + 1
                    Loop While fMinDailyFirstHalfBurstRelativeFreq >= fMaxRelativeBurstSize And J < iBurstDuration

                    'Find any higher minimum state during the next iBurstDuration values
                    'We are now asking if the average of the next iBurstDuration days is higher than the average before the burst starts
                    If fMinDailyFirstHalfBurstRelativeFreq > fMaxRelativeBurstSize Then fMaxRelativeBurstSize = fMinDailyFirstHalfBurstRelativeFreq

                    J = 0
                    'First find the day after the main peak on which the absolute step is maximised
                    fMinDailySecondHalfBurstRelativeFreq = 999999
                    ' This has the same early exit for the absolute size. Only this test moves
                    ' iDayOfPeakAbsBurstValue, which is the start day of the best window.
                    Do
                        fAbsoluteBurstTest = fTimeSeries(I + J) - fTotalMatchingWordsToDate / (I - iNonZeroDaysToDate - 1)
                        If fAbsoluteBurstTest < fMinDailySecondHalfBurstRelativeFreq Then fMinDailySecondHalfBurstRelativeFreq = fAbsoluteBurstTest
                        J = J + 1
                    Loop While fMinDailySecondHalfBurstRelativeFreq >= fMaxAbsoluteBurstSize And J < iBurstDuration
                    If fMinDailySecondHalfBurstRelativeFreq > fMaxAbsoluteBurstSize Then
                        fMaxAbsoluteBurstSize = fMinDailySecondHalfBurstRelativeFreq
                        iDayOfPeakAbsBurstValue = I
                    End If

                    If fCumulativeWordsFirstHalfBurst < fTimeSeries(I) Then fCumulativeWordsFirstHalfBurst = fTimeSeries(I)
                End If

                If Not bIncludeZeroDays Then
                    If iWordDailyItemOrFeedCount(I) = 0 Then iNonZeroDaysToDate = iNonZeroDaysToDate + 1
                End If
                fTotalMatchingWordsToDate = fTotalMatchingWordsToDate + fTimeSeries(I)
            Next I
        Else
            ' This pushes the start forward so a full window of iMovingAverage earlier days
            ' exists. E.g. a 4-day average starts at day 5 at the earliest.
            If iStartCheckingDay <= iMovingAverage Then iStartCheckingDay = iMovingAverage + 1
            If iStartCheckingDay - iMovingAverage < 1 Then Exit Sub

            'Initialise moving average
            For I = iStartCheckingDay - iMovingAverage To iStartCheckingDay - 1
                fCumulativeWordsHalfBurstToDate = fCumulativeWordsHalfBurstToDate + fTimeSeries(I)
            Next I

            iEndCheckingForPeakDay = iEndCheckingDay - iBurstDuration + 1
            For I = iStartCheckingDay To iEndCheckingForPeakDay

                'Find the day in the range I+1 to I+iBurstDuration-1 with the minimum state height
                J = 0
                fMinDailyFirstHalfBurstRelativeFreq = 999999
                Do
                    If fCumulativeWordsHalfBurstToDate > 0 Then 'step test - part 2
                        fRelativeBurstTest = fTimeSeries(I + J) / (fCumulativeWordsHalfBurstToDate / iMovingAverage)
                    Else
                        If fTimeSeries(I + J) > 0 Then
                            fRelativeBurstTest = 999999
                        Else
                            fRelativeBurstTest = 0
                        End If

                    End If
                    If fRelativeBurstTest < fMinDailyFirstHalfBurstRelativeFreq Then fMinDailyFirstHalfBurstRelativeFreq = fRelativeBurstTest
                    J = J + 1
                Loop While fMinDailyFirstHalfBurstRelativeFreq >= fMaxRelativeBurstSize And J < iBurstDuration

                'Find any higher minimum state during the next iBurstDuration values
                If fMinDailyFirstHalfBurstRelativeFreq > fMaxRelativeBurstSize Then fMaxRelativeBurstSize = fMinDailyFirstHalfBurstRelativeFreq

                J = 0

                'First find the day after the main peak on which the absolute step is maximised
                fMinDailySecondHalfBurstRelativeFreq = 999999
                Do
                    fAbsoluteBurstTest = fTimeSeries(I + J) - fCumulativeWordsHalfBurstToDate / iMovingAverage

                    If fAbsoluteBurstTest < fMinDailySecondHalfBurstRelativeFreq Then fMinDailySecondHalfBurstRelativeFreq = fAbsoluteBurstTest
                    J = J + 1
                Loop While fMinDailySecondHalfBurstRelativeFreq >= fMaxAbsoluteBurstSize And J < iBurstDuration

                'This version: record highest minimum step size over any iBurstDuration days
                If fMinDailySecondHalfBurstRelativeFreq > fMaxAbsoluteBurstSize Then
                    fMaxAbsoluteBurstSize = fMinDailySecondHalfBurstRelativeFreq
                    iDayOfPeakAbsBurstValue = I
                End If

                If fCumulativeWordsFirstHalfBurst < fTimeSeries(I) Then fCumulativeWordsFirstHalfBurst = fTimeSeries(I)


                fCumulativeWordsHalfBurstToDate = fCumulativeWordsHalfBurstToDate + fTimeSeries(I) - fTimeSeries(I - iMovingAverage)
            Next I
        End If
    End Sub


    ''' <summary>
    ''' Chi-square for a 2x2 table. iAo is today's items with the word and iBo is today's items
    ''' without it. iCo is earlier items with the word and iDo is earlier items without it. The
    ''' terms are squared, so a word that falls below its earlier rate scores as high as one that
    ''' rises.
    ''' </summary>
    Public Function f_ChiSq(ByRef iAo As Integer, ByRef iBo As Integer, ByRef iCo As Integer, ByRef iDo As Integer) As Single
        Dim fUnder5 As Single
        Dim fExpectedC As Single
        Dim iTotal As Integer
        Dim fExpectedD As Single
        Dim fExpectedA As Single
        Dim fExpectedB As Single

        ' This is an Integer sum, so counts totalling more than Integer.MaxValue raise an overflow
        ' error here.
        iTotal = iAo + iBo + iCo + iDo
        If iTotal = 0 Then
            f_ChiSq = 0
        Else
            ' fExpectedA, fExpectedB, fExpectedC and fExpectedD are the expected counts for iAo,
            ' iBo, iCo and iDo: row total times column total over the grand total. E.g. 10, 90, 20
            ' and 880 give a total of 1000 and expected counts 3, 97, 27 and 873.
            fExpectedA = (iAo + iBo) / iTotal * (iAo + iCo)
            fExpectedB = (iAo + iBo) / iTotal * (iBo + iDo)
            fExpectedC = (iCo + iDo) / iTotal * (iAo + iCo)
            fExpectedD = (iCo + iDo) / iTotal * (iBo + iDo)
            ' A zero expected count means the word never occurs or one row is empty. Returning 0
            ' avoids dividing by zero, and such days never pass a chi-square threshold.
            If fExpectedA = 0 Then
                f_ChiSq = 0
            Else
                If fExpectedB = 0 Then
                    f_ChiSq = 0
                Else
                    If fExpectedC = 0 Then
                        f_ChiSq = 0
                    Else
                        If fExpectedD = 0 Then
                            f_ChiSq = 0
                        Else
                            ' If any expected count is under 5, all four terms get the 0.5
                            ' continuity correction. In the example above 3 is under 5, so the
                            ' score is 42.25/3 + 42.25/97 + 42.25/27 + 42.25/873, about 16.1.
                            If fExpectedA < 5 Then
                                fUnder5 = 0.5
                            Else
                                If fExpectedB < 5 Then
                                    fUnder5 = 0.5
                                Else
                                    If fExpectedC < 5 Then
                                        fUnder5 = 0.5
                                    Else
                                        If fExpectedD < 5 Then
                                            fUnder5 = 0.5
                                        End If
                                    End If
                                End If
                            End If
                            If fUnder5 > 0 Then
                                'correct for discreteness of values
                                f_ChiSq = (Abs(fExpectedA - iAo) - 0.5) ^ 2 / fExpectedA + (Abs(fExpectedB - iBo) - 0.5) ^ 2 / fExpectedB + (Abs(fExpectedC - iCo) - 0.5) ^ 2 / fExpectedC + (Abs(fExpectedD - iDo) - 0.5) ^ 2 / fExpectedD
                            Else
                                f_ChiSq = (fExpectedA - iAo) ^ 2 / fExpectedA + (fExpectedB - iBo) ^ 2 / fExpectedB + (fExpectedC - iCo) ^ 2 / fExpectedC + (fExpectedD - iDo) ^ 2 / fExpectedD
                            End If

                        End If
                    End If
                End If
            End If
        End If

    End Function

    Public Sub SetUpTimeWordsArray()
        'Add words here to avoid wasting lots of example time with any of these words appearing in the lists.

        If sgTimeWord(1) <> "" Then Exit Sub
        sgTimeWord(1) = "apr"
        sgTimeWord(2) = "april"
        sgTimeWord(3) = "aug"
        sgTimeWord(4) = "august"
        sgTimeWord(5) = "dec"
        sgTimeWord(6) = "december"
        sgTimeWord(7) = "feb"
        sgTimeWord(8) = "february"
        sgTimeWord(9) = "fri"
        sgTimeWord(10) = "friday"
        sgTimeWord(11) = "gmt"
        sgTimeWord(12) = "jan"
        sgTimeWord(13) = "january"
        sgTimeWord(14) = "jul"
        sgTimeWord(15) = "july"
        sgTimeWord(16) = "jun"
        sgTimeWord(17) = "june"
        sgTimeWord(18) = "mar"
        sgTimeWord(19) = "march"
        sgTimeWord(20) = "may"
        sgTimeWord(21) = "mon"
        sgTimeWord(22) = "monday"
        sgTimeWord(23) = "nov"
        sgTimeWord(24) = "november"
        sgTimeWord(25) = "oct"
        sgTimeWord(26) = "october"
        sgTimeWord(27) = "sat"
        sgTimeWord(28) = "saturday"
        sgTimeWord(29) = "sep"
        sgTimeWord(30) = "september"
        sgTimeWord(31) = "sun"
        sgTimeWord(32) = "sunday"
        sgTimeWord(33) = "thu"
        sgTimeWord(34) = "thursday"
        sgTimeWord(35) = "tue"
        sgTimeWord(36) = "tuesday"
        sgTimeWord(37) = "wed"
        sgTimeWord(38) = "wednesday"

    End Sub

    Public Function i_WordIsTimeDescriptor(ByRef sWord As String) As Integer
        'Check if sWord matches any word in the time list.
        SetUpTimeWordsArray()
        ' This returns -1 (True) when the word is found and 0 otherwise, and callers use it as a
        ' Boolean.
        If i_FindStringPositionInSortedArray(sWord, sgTimeWord, 1, 38) > 0 Then i_WordIsTimeDescriptor = True    ' we're checking for existence only
    End Function
    ''' <summary>
    ''' This handler is shared by the four sentiment options. It also fires for the button losing
    ''' its check, which does no harm since the current state is read.
    ''' </summary>
    Private Sub optPositiveSpikeTest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPositiveSpikeTest.CheckedChanged, optNegativeSpikeTest.CheckedChanged, optSubjectivitySpikeTest.CheckedChanged, optNoSentimentTests.CheckedChanged
        SetDefaultTimeSeriesWait()
    End Sub

    Private Sub SetDefaultTimeSeriesWait()
        ' Sentiment tests force per-item counting and default to 100 items before scanning starts,
        ' replacing any value typed in.
        If optNoSentimentTests.Checked Then
            txtMinItemsToStartScanning.Text = "0"
        Else
            chkCalculatePerFeed.Checked = False
            txtMinItemsToStartScanning.Text = "100"
        End If

    End Sub
End Class
