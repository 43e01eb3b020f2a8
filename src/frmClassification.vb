' Sorts RSS feeds and exports per-feed statistics, working on the feed and classification arrays
' shared across the program (sgFeedURL, sgFeedName, igFeedCount, igClassified*). One button splits
' feeds into two text files by matching known-blog substrings. Another loads a FeedID-to-class
' file into the shared classification arrays. A third writes an ARFF file: SaveArffHeadings writes
' the attribute lines and fills the extension, domain and class lookup arrays, and
' SaveBlogStatistics then reads those arrays to build one data row per feed, so the headings must
' be written before any row. Validating handlers keep the feed ID range within 1 to igFeedCount
' and require an "other" entry in the list boxes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Friend Class frmClassification
    Inherits System.Windows.Forms.Form


    Private Sub cmdListFeedURLsMatchingKnownBlogs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdListFeedURLsMatchingKnownBlogs.Click
        Dim i As Integer
        Dim j As Integer
        Dim iKnownBlogs As Integer
        Dim sKnownBlogs() As String
        Dim bFoundMatch As Boolean
        bFoundMatch = False
        sfdSaveFile.Title = "Enter a NEW filename for the classification results."
        sfdSaveFile.InitialDirectory = sgSubprojectFolder & "\feedlists"
        sfdSaveFile.FileName = "blogs.txt"
        'if user hits cancel then end
        If sfdSaveFile.ShowDialog() = DialogResult.Cancel OrElse sfdSaveFile.FileName = "" Then
            Exit Sub
        Else
            If System.IO.File.Exists(sfdSaveFile.FileName) Then
                ' Only Yes continues; No and Cancel both abort without touching the existing file.
                If MsgBox("Error! File already exists! Do you wish to replace this file with a new one??", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If
        End If
        Me.Text = "Starting classification"
        Me.Cursor = Cursors.WaitCursor
        cmdListFeedURLsMatchingKnownBlogs.Enabled = False
        Application.DoEvents()
        sKnownBlogs = Split(txtKnownBlogs.Text, vbCrLf)
        iKnownBlogs = UBound(sKnownBlogs)
        ' Drops trailing empty lines left by a final CRLF so the scan stops at the last real
        ' entry; index 0 is never dropped, even when empty.
        Do While iKnownBlogs > 0 And sKnownBlogs(iKnownBlogs) = ""
            iKnownBlogs = iKnownBlogs - 1
        Loop

        ' File numbers 2 and 3 are fixed and stay open until the FileClose after the loop.
        FileOpen(2, sfdSaveFile.FileName, OpenMode.Output)
        FileOpen(3, sfdSaveFile.FileName & ".not.txt", OpenMode.Output)
        For i = 1 To igFeedCount
            For j = 0 To iKnownBlogs
                ' Empty entries are skipped because InStr with an empty search string returns a
                ' positive position, which would make every feed match. The URL is tested before
                ' the name, and the first matching entry ends the scan.
                If sKnownBlogs(j) <> "" AndAlso InStr(sgFeedURL(i), sKnownBlogs(j)) > 0 Then
                    PrintLine(2, Format(i, "") & vbTab & sgFeedURL(i))
                    bFoundMatch = True
                    Exit For
                Else
                    If sKnownBlogs(j) <> "" AndAlso InStr(sgFeedName(i), sKnownBlogs(j)) > 0 Then
                        PrintLine(2, Format(i, "") & vbTab & sgFeedURL(i))
                        bFoundMatch = True
                        Exit For
                    End If
                End If
            Next
            If bFoundMatch = False Then
                'add to not file
                PrintLine(3, Format(i, "") & vbTab & sgFeedURL(i))
            Else
                ' Resets the flag so the next feed starts as unmatched.
                bFoundMatch = False
            End If
        Next i
        FileClose(2, 3)
        Me.Text = "Finished classification"
        cmdListFeedURLsMatchingKnownBlogs.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Passes the shared classification arrays and counts to LoadClassification, then enables the
    ''' controls that depend on loaded classes.
    ''' </summary>
    Private Sub cmdLoadFeedClassification_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadFeedClassification.Click
        ofdOpenFile.Title = "Select a file of classifications. Must be of the form FeedID tab classification."
        ofdOpenFile.InitialDirectory = sgRSSDataFolder & sgActiveProject
        ofdOpenFile.Filter = "Text (*.txt)|*.txt"
        'if user hits cancel then skip loading
        If ofdOpenFile.ShowDialog() <> DialogResult.Cancel AndAlso ofdOpenFile.FileName <> "" Then
            Me.Cursor = Cursors.WaitCursor
            cmdLoadFeedClassification.Enabled = False
            Call LoadClassification(ofdOpenFile.FileName, igClassifiedObject, igClassifiedObjectClass, igClassifiedObjectCount, sgClassificationName, igClassificationCount)
            cmdClassifyRemainingFeeds.Enabled = True
            chkLoadedFeedClassifications.Enabled = True
            cmdLoadFeedClassification.Enabled = True
            Me.Cursor = Cursors.Default
        End If
        ' Runs even when the dialog was cancelled, so it reports whatever counts are currently
        ' held.
        Call MsgBox(Format(igClassifiedObjectCount, "") & " classifications loaded in" & Str(igClassificationCount) & " different classes.")
    End Sub

    Private Sub cmdSaveBlogStatistics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveBlogStatistics.Click
        sfdSaveFile.Title = "Enter a file name to save the results."
        sfdSaveFile.InitialDirectory = sgRSSDataFolder & sgActiveProject & "reports"
        sfdSaveFile.DefaultExt = "arff"
        sfdSaveFile.Filter = "arff (*.arff)|*.arff"

        'if the user hits cancel then end
        If sfdSaveFile.ShowDialog() = DialogResult.Cancel OrElse sfdSaveFile.FileName = "" Then
            Exit Sub
        End If
        ' Only Yes overwrites; No or Cancel leaves the file alone.
        If System.IO.File.Exists(sfdSaveFile.FileName) Then
            If MsgBox("Are you sure you wish to overwrite the file " & sfdSaveFile.FileName & "?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        cmdSaveBlogStatistics.Enabled = False
        Call SaveBlogStatistics(sfdSaveFile.FileName)
        cmdSaveBlogStatistics.Enabled = True
        Me.Cursor = Cursors.Default
        Call MsgBox("Finished! Results saved to: " & sfdSaveFile.FileName)
    End Sub
    ''' <summary>
    ''' Builds the ARFF body for feeds txtFromFeedID to txtToFeedID, read with Val. Each row is the
    ''' checked columns joined as "value, ", with missing values written as the ARFF "?" marker.
    ''' </summary>
    Private Sub SaveBlogStatistics(ByRef sSaveFileName As String)
        'This saves an arff file of blog statistics
        Dim i As Integer
        Dim j As Integer
        Dim iLastFeed As Integer
        Dim iFirstFeed As Integer
        Dim iArffFileHandle As Integer
        Dim sLine As String
        Dim sTitle As String
        Dim sExtension As String
        Dim sDomain As String
        Dim dPostsPerDay As Double
        Dim dPostLength() As Double
        Dim dPostLengthStdDeviation() As Double
        Dim sDomainNameList() As String
        Dim iLastDomainName As Integer
        Dim iLastExtension As Integer
        Dim sExtensions() As String
        Dim iLastClass As Integer
        Dim sClasses() As String

        iFirstFeed = Val(txtFromFeedID.Text)
        iLastFeed = Val(txtToFeedID.Text)

        iArffFileHandle = 2
        Call LoadAllItemFeedIndexes()

        FileOpen(iArffFileHandle, sSaveFileName, OpenMode.Output)
        ' Must run first: besides writing the header, it fills sExtensions, sDomainNameList and
        ' sClasses and their last indexes, which the row loop below reads.
        Call SaveArffHeadings(iArffFileHandle, sExtensions, iLastExtension, sDomainNameList, iLastDomainName, sClasses, iLastClass)

        ' Post-length statistics are computed only when a column needs them; both arrays are then
        ' indexed by feed ID.
        If chkPostLength.Checked = True Or chkPostLengthStdDeviation.Checked = True Then
            Call GetFeedStats(dPostLength, dPostLengthStdDeviation)
        End If

        For i = iFirstFeed To iLastFeed
            If chkRSSID.Checked = True Then
                sLine = sLine & Format(i, "") & ", "
            End If
            If chkRSSFeedURL.Checked = True Then
                sLine = sLine & ChrW(34) & sgFeedURL(i) & ChrW(34) & ", "
            End If
            If chkRSSFeedTitle.Checked = True Then
                ' Double quotes become apostrophes and backslashes become pipes, so the title
                ' cannot break out of its surrounding quotes.
                sTitle = Replace(sgFeedName(i), ChrW(34), "'")
                sTitle = Replace(sTitle, "\", "|")
                sLine = sLine & ChrW(34) & sTitle & ChrW(34) & ", "
            End If
            If chkRSSFeedURLLength.Checked = True Then
                sLine = sLine & Format(Len(sgFeedURL(i)), "") & ", "
            End If
            If chkFileNameExtension.Checked = True Then
                'remove domain and protocol
                sExtension = s_FileNameExtension(sgFeedURL(i))
                'check whether it is one of the ones we are looking for
                For j = 0 To iLastExtension
                    ' Exact comparison. When the loop ends without Exit For, j is left at
                    ' iLastExtension + 1, and the check after the loop writes "other". For
                    ' example, with the list xml, rss, other (last index 2), a "php" extension
                    ' leaves j = 3.
                    If sExtension = sExtensions(j) Then
                        'match found so add to string
                        sLine = sLine & sExtension & ", "
                        Exit For
                    End If
                Next j
                'check whether none matched 
                If j = iLastExtension + 1 Then
                    'no match found so add "other" to string
                    sLine = sLine & "other, "
                End If
            End If
            If chkPostsPerDay.Checked = True Then
                dPostsPerDay = f_PostsPerDay(i)
                ' A rate of zero is written as missing rather than as 0.00.
                If dPostsPerDay = 0 Then
                    sLine = sLine & "?, "
                Else
                    sLine = sLine & Format(dPostsPerDay, "0.00") & ", "
                End If
            End If 'chkPostsPerDay.Checked = True
            If chkPostLength.Checked = True Then
                ' Zero length is treated as no data.
                If dPostLength(i) = 0 Then
                    sLine = sLine & "?, "
                Else
                    sLine = sLine & Format(dPostLength(i), "0.0") & ", "
                End If
            End If
            If chkPostLengthStdDeviation.Checked = True Then
                ' Only negative values mean missing here; a deviation of exactly zero is written
                ' as a number.
                If dPostLengthStdDeviation(i) < 0 Then
                    sLine = sLine & "?, "
                Else
                    sLine = sLine & Format(dPostLengthStdDeviation(i), "0.00") & ", "
                End If
            End If
            If chkDomainNameInList.Checked = True Then
                'remove domain and protocol
                sDomain = sGetDomain(sgFeedURL(i))
                'check whether it is one of the ones we are looking for
                For j = 0 To iLastDomainName
                    ' Substring match in list order, so the first entry contained in the domain
                    ' wins. For example, domain "x.blogspot.com" with the list blogspot, other
                    ' writes "blogspot".
                    If InStr(sDomain, sDomainNameList(j)) > 0 Then
                        'match found so add to string
                        sLine = sLine & ChrW(34) & sDomainNameList(j) & ChrW(34) & ", "
                        Exit For
                    End If
                Next j
                'check whether none matched 
                If j = iLastDomainName + 1 Then
                    'no match found so add "other" to string
                    sLine = sLine & ChrW(34) & "other" & ChrW(34) & ", "
                End If
            End If 'chkDomainNameInList.Checked = True
            If chkLoadedFeedClassifications.Checked = True Then
                ' Looks the feed ID up in igClassifiedObject over positions 1 to
                ' igClassifiedObjectCount. A positive position selects the class index, whose
                ' label comes from sClasses as built in SaveArffHeadings; anything else writes
                ' "?".
                j = i_FindNumberPositionInSortedArray(i, igClassifiedObject, 1, igClassifiedObjectCount)
                If j > 0 Then
                    sLine = sLine & ChrW(34) & sClasses(igClassifiedObjectClass(j)) & ChrW(34) & ", "
                Else
                    sLine = sLine & "?, "
                End If
            End If 'chkLoadedFeedClassifications.Checked = True
            ' Strips the final ", ". This needs at least one checked column: with none, sLine is
            ' empty and Substring gets a negative length and throws.
            PrintLine(iArffFileHandle, sLine.Substring(0, Len(sLine) - 2))
            ' Clears the buffer so the next feed starts a fresh row.
            sLine = ""
        Next i
        FileClose(iArffFileHandle)
    End Sub

    Private Sub SaveArffHeadings(ByRef iArffFileHandle As Integer, ByRef sExtensions() As String, ByRef iLastExtension As Integer, ByRef sDomains() As String, ByRef iLastDomain As Integer, ByRef sClasses() As String, ByRef iLastClass As Integer)
        Dim sList As String
        Dim i As Integer
        Dim j As Integer
        PrintLine(iArffFileHandle, "% Arff file for feeds " & txtFromFeedID.Text & " to " & txtToFeedID.Text)
        PrintLine(iArffFileHandle, "% Project: " & sgActiveProject)
        PrintLine(iArffFileHandle, "% date: " & Format(Now(), "General date"))
        PrintLine(iArffFileHandle, "@relation RSS_Feed_Stats")
        If chkRSSID.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute FeedID numeric")
        End If
        If chkRSSFeedURL.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute FeedURL string")
        End If
        If chkRSSFeedTitle.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute FeedTitle string")
        End If
        If chkRSSFeedURLLength.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute FeedURLLength numeric")
        End If
        If chkFileNameExtension.Checked = True Then
            ' Fills sExtensions and iLastExtension from the text box lines, and sList for the
            ' nominal value set.
            Call CreateCommaSeparatedListFromTextBoxList(txtFileNameExtension, sExtensions, iLastExtension, sList)
            PrintLine(iArffFileHandle, "@attribute FileNameExtension { " & sList & " }")
        End If
        If chkPostsPerDay.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute PostsPerDay real")
        End If
        If chkDomain.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute Domain { own, shared }")
        End If
        If chkPostLength.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute PostLength real")
        End If
        If chkPostLengthStdDeviation.Checked = True Then
            PrintLine(iArffFileHandle, "@attribute PostLengthStdDeviation real")
        End If
        If chkDomainNameInList.Checked = True Then
            Call CreateCommaSeparatedListFromTextBoxList(txtDomainNameList, sDomains, iLastDomain, sList)
            PrintLine(iArffFileHandle, "@attribute DomainNameList { " & sList & " }")
        End If
        If chkLoadedFeedClassifications.Checked = True Then
            ' sClasses gets slots 0 to igClassificationCount; slot 0 is the class label for index
            ' 0.
            iLastClass = igClassificationCount
            ReDim sClasses(iLastClass)
            ' j is used as a flag and becomes -1 once any class has a name.
            j = 0 'general purpose
            sList = ""
            For i = 1 To igClassificationCount
                If sgClassificationName(i) <> "" Then
                    sList = sList & ", " & ChrW(34) & sgClassificationName(i) & ChrW(34)
                    j = -1
                    sClasses(i) = sgClassificationName(i)
                Else
                    sList = sList & ", " & Format(i, "")
                    sClasses(i) = Format(i, "")
                End If
            Next i
            ' With names "" and "spam" for classes 1 and 2, the list becomes "Unknown", 1, "spam".
            ' With no names at all, it becomes 0, 1, 2.
            If j <> 0 Then
                'at least one class had a name
                sList = ChrW(34) & "Unknown" & ChrW(34) & sList
                sClasses(0) = "Unknown"
            Else
                sList = "0" & sList
                sClasses(0) = "0"
            End If
            PrintLine(iArffFileHandle, "@attribute Classification { " & sList & " }")
        End If
        PrintLine(iArffFileHandle, "@data")
    End Sub

    ''' <summary>
    ''' Splits the box into lines, drops at most one trailing empty line and joins the rest with ",
    ''' ". For example, "xml\r\nrss\r\nother\r\n" gives items xml, rss, other with last index 2 and
    ''' the list "xml, rss, other". An empty box gives one empty item with last index 0.
    ''' </summary>
    Sub CreateCommaSeparatedListFromTextBoxList(ByRef txtTextBox As TextBox, ByRef sItems() As String, ByRef iLastItem As Integer, ByRef sItemList As String)
        Dim i As Integer
        sItems = Split(txtTextBox.Text, vbCrLf)
        iLastItem = UBound(sItems)
        If iLastItem > 0 Then
            If sItems(iLastItem) = "" Then
                iLastItem = iLastItem - 1
            End If
        End If
        sItemList = sItems(0)
        For i = 1 To iLastItem
            sItemList = sItemList & ", " & sItems(i)
        Next i
    End Sub

    Private Sub frmClassification_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Defaults the upper bound of the export range to the last feed.
        txtToFeedID.Text = Format(igFeedCount, "")
    End Sub
    Private Sub frmClassification_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Re-checked on every repaint, so the option becomes available as soon as classifications
        ' exist, even if they were loaded elsewhere.
        If igClassifiedObjectCount > 0 Then
            chkLoadedFeedClassifications.Enabled = True
        End If

    End Sub

    Private Sub txtDomainNameList_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtDomainNameList.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Strips trailing CRLFs so that splitting the box later yields no trailing empty entries.
        Do While txtDomainNameList.Text.EndsWith(vbCrLf, StringComparison.Ordinal)
            txtDomainNameList.Text = txtDomainNameList.Text.Substring(0, txtDomainNameList.Text.Length - 2)
        Loop
        ' A substring test, so any line containing "other" satisfies it; Cancel keeps focus in the
        ' box.
        If InStr(txtDomainNameList.Text, "other") < 1 Then
            Call MsgBox("One of the choices in the extension box must be ""other""!")
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub txtFileNameExtension_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtFileNameExtension.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Do While txtFileNameExtension.Text.EndsWith(vbCrLf, StringComparison.Ordinal)
            txtFileNameExtension.Text = txtFileNameExtension.Text.Substring(0, txtFileNameExtension.Text.Length - 2)
        Loop
        If InStr(txtFileNameExtension.Text, "other") < 1 Then
            Call MsgBox("One of the choices in the extension box must be ""other""!")
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub
    Private Sub RemoveBlankLinesFromTextBox(ByRef txtTextBox As TextBox)
        Do While InStrRev(txtTextBox.Text, vbCrLf) = Len(txtTextBox.Text) - 2
            txtTextBox.Text = txtTextBox.Text.Substring(0, txtTextBox.Text.Length - 2)
        Loop
    End Sub

    Private Sub txtFromFeedID_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtFromFeedID.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Val turns non-numeric text into 0, so "abc" falls into the lower branch and is reset to
        ' 1. Out-of-range values are reset to the nearest bound, and focus is held.
        If Val(txtFromFeedID.Text) > igFeedCount Then
            Call MsgBox("Error! The largest feed ID allowed is:" & Str(igFeedCount))
            txtFromFeedID.Text = Format(igFeedCount, "")
            Cancel = True
        ElseIf Val(txtFromFeedID.Text) < 1 Then
            Call MsgBox("Error! The smallest miniumum feed ID allowed is: 1")
            txtFromFeedID.Text = "1"
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub txtToFeedID_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtToFeedID.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Same clamping as the From box. Nothing here compares From with To; a From above To makes
        ' the export loop run zero times, leaving only the headings.
        If Val(txtToFeedID.Text) > igFeedCount Then
            Call MsgBox("Error! The largest feed ID allowed is:" & Str(igFeedCount))
            txtToFeedID.Text = Format(igFeedCount, "")
            Cancel = True
        ElseIf Val(txtToFeedID.Text) < 1 Then
            Call MsgBox("Error! The smallest maxiumum feed ID allowed is: 1")
            txtToFeedID.Text = "1"
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub
#Region "Upgrade Support "
	''' <summary>
	''' Shared default instance, created on first access and recreated once the previous one has
	''' been disposed.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmClassification
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmClassification
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' Tells the constructor it is being built as the default instance, so it registers
				' itself there.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmClassification()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmClassification)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
    ''' <summary>
    ''' Records itself as the default instance when built through DefInstance, or when it is the
    ''' entry-point type; a reflection failure is ignored. It then becomes an MDI child of mdiMain's
    ''' default instance and shows both forms, so constructing the form also displays it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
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
		Me.MdiParent = mdiMain.DefInstance
		mdiMain.DefInstance.Show()
		Me.Show()
	End Sub
End Class
