' Lets the user pick one ordered time-series file, loads its feed items into shared global arrays
' and lists one header row per item; selecting a row shows that item's text, its raw entry from
' the XML file and its saved word array rendered through the vocabulary. The combo handler stores
' igSelectedTimeSeries, and the list handler later reuses it to rebuild file paths, so a date must
' be chosen before items are selected. ShowCurrentGlobalFeedHeaders records
' igDisplayedFeedItemListOffset, which maps list rows back to array indices. A separate routine
' rewrites every ordered time-series file to renumber its item markers.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.Math

Friend Class frmOneDayOfFeedsSummary
	Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmOneDayOfFeedsSummary
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Creates the shared instance on first use and again after the previous one is disposed;
    ''' m_InitializingDefInstance is true only while that constructor runs.
    ''' </summary>
    Public Shared Property DefInstance() As frmOneDayOfFeedsSummary
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmOneDayOfFeedsSummary()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmOneDayOfFeedsSummary)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private igSelectedTimeSeries As Integer
    Private igDisplayedFeedItemListOffset As Integer

    Private Sub cboDateList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDateList.SelectedIndexChanged

        ' Combo indexes start at 0 while the file-name arrays start at 1, so entry 0 selects file
        ' 1.
        igSelectedTimeSeries = cboDateList.SelectedIndex + 1
        ' Refills the global item arrays and igSingleFeedItemCount, which the title and the list
        ' below read.
        Call modSingleFeedAnalysis.LoadItemsIntoGlobalArrays(sgRSSDataFolder & sgActiveProject & "time series\" & sgOrderedTimeSeriesFileName(igSelectedTimeSeries) & ".xml", 0, 0, 0)
        Me.Text = Format(igSingleFeedItemCount) & " Feed Items"
        Call ShowCurrentGlobalFeedHeaders()

    End Sub

    Private Sub cmdCreateVocabulary_Click()

        Call InitialiseVocabulary(sgRSSDataFolder & sgActiveProject & "vocabulary", 10000, True, False)

    End Sub

    Private Sub frmOneDayOfFeedsSummary_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'fill combo cboDateList with dates from OrderedTimeSeries
        Dim i As Integer
        'now add names for the user to see on the combo
        cboDateList.Items.Clear()
        For i = 1 To igOrderedTimeSeriesFileCount
            ' Str puts a leading space before a non-negative number, which separates the file name
            ' from its date.
            cboDateList.Items.Add(sgOrderedTimeSeriesFileName(i) & Str(fgOrderedTimeSeriesFileDate(i)))
        Next i

    End Sub

    Private Sub ShowCurrentGlobalFeedHeaders()
        'show the item ID, date, feed ID and the first 120 characters of the item text on lstFeedItems

        Dim i As Integer
        Dim loop_start As Integer = 1

        ' Reset each time so an earlier truncated listing cannot shift the row-to-item mapping.
        igDisplayedFeedItemListOffset = 0

        'only show the last 1000 items if there are more than 1000
        If igSingleFeedItemCount > 1000 Then
            If MsgBox("This feed has more than 1000 items. Do you want to show just the last 1000?",
                      MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' With 1500 items, loop_start is 501 and the offset is 500, so items 501 to 1500
                ' fill exactly 1000 rows.
                loop_start = igSingleFeedItemCount - 999
                igDisplayedFeedItemListOffset = loop_start - 1

            End If
        End If

        'add the column headers
        lstFeedItems.Items.Clear()
        ' The header takes list index 0, so row k shows array item k plus the offset; with no
        ' offset, row 1 is item 1.
        lstFeedItems.Items.Add("Item:ID:FeedID:Date:Text")
        For i = loop_start To igSingleFeedItemCount
            ' Substring(0, 120) would throw on shorter text, so only longer items are cut.
            If Len(sgFeedItemText(i)) > 120 Then
                lstFeedItems.Items.Add(Format(i) & ":" & Format(igFeedItemID(i)) & ":" & Format(igFeedItemFeedID(i)) & ":" & Format(dgFeedItemDate(i)) & ":" & sgFeedItemText(i).Substring(0, 120))
            Else
                lstFeedItems.Items.Add(Format(i) & ":" & Format(igFeedItemID(i)) & ":" & Format(igFeedItemFeedID(i)) & ":" & Format(dgFeedItemDate(i)) & ":" & sgFeedItemText(i))
            End If
        Next i

    End Sub

    Private Sub lstFeedItems_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFeedItems.SelectedIndexChanged

        ' Row 0 is the column header and -1 means no selection; neither is a feed item.
        If lstFeedItems.SelectedIndex < 1 Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim i As Integer

        ' For example, with offset 500, row 1 maps to item 501.
        Dim iDisplayedItem As Integer = lstFeedItems.SelectedIndex + igDisplayedFeedItemListOffset
        'show text in text box
        txtFeedItem.Text = sgFeedItemText(iDisplayedItem)
        ' The raw item is read again from the selected XML file by its position.
        txtItemHTML.Text = s_GetFeedItem(sgRSSDataFolder & sgActiveProject & "time series\" & sgOrderedTimeSeriesFileName(igSelectedTimeSeries) & ".xml", iDisplayedItem)

        Dim wordcount As Integer
        Dim wordarray() As Integer
        Dim sBaseFileNameAndPath As String
        'get the saved feed item
        sBaseFileNameAndPath = sgRSSDataFolder & sgActiveProject & "daily index\" & sgOrderedTimeSeriesFileName(igSelectedTimeSeries) & "\raw"
        ' Word IDs are looked up by the item's feed ID, not by its list position, in the raw pages
        ' of the date's daily index.
        Call LoadYValuesFromBinaryFilesInPages(sBaseFileNameAndPath, wordarray, wordcount, i, 3, igFeedItemID(iDisplayedItem), 0, 0)
        txtSavedFeed.Text = s_ConvertArrayToStringUsingVocabulary(wordarray, 1, wordcount, 1000, 0, 0)

        If txtSavedFeed.Text = "" Then txtSavedFeed.Text = "Item empty or not available yet"

        wordcount = 0
        MsgBox("System incomplete: daily index changed")
        txtSavedFeedSummary.Text = s_ConvertArrayToStringUsingVocabulary(wordarray, 1, wordcount, 1000, 0, 0)

        If txtSavedFeedSummary.Text = "" Then txtSavedFeedSummary.Text = "Item empty or not available yet"

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Renumbers the itemstart markers in every ordered time series file. iItemNumber is never reset,
    ''' so numbering runs on across all files.
    ''' </summary>
    Public Sub InsertConsecutiveFeedNumbers()

        Dim iItemNumber As Integer

        On Error GoTo ErrorHandler

        Dim timeseries As Integer
        Dim currentline As String

        For timeseries = 1 To igOrderedTimeSeriesFileCount

            ' The original is renamed to temp so it can be read while a new file is written under
            ' the original name.
            Rename(sgTimeSeriesDirectory & sgOrderedTimeSeriesFileName(timeseries) & ".xml", sgTimeSeriesDirectory & "temp")
            FileOpen(1, sgTimeSeriesDirectory & "temp", OpenMode.Input)
            FileOpen(2, sgTimeSeriesDirectory & sgOrderedTimeSeriesFileName(timeseries) & ".xml", OpenMode.Output)

            Do Until EOF(1)
                currentline = LineInput(1)

                ' The rewritten line is the marker, the running number with Str's leading space,
                ' then the old line from character 14 on, which assumes the marker starts the
                ' line.
                If InStr(currentline, "<!--itemstart ") > 0 Then
                    iItemNumber = iItemNumber + 1
                    PrintLine(2, "<!--itemstart" & Str(iItemNumber) & Mid(currentline, 14))
                Else
                    PrintLine(2, currentline)
                End If

            Loop
            FileClose(1)
            FileClose(2)
            ' Temp is deleted only after both files are closed.
            Kill(sgTimeSeriesDirectory & "temp")
            ' Lets the form repaint and handle input between files.
            Application.DoEvents()

        Next timeseries

        Exit Sub

ErrorHandler:
        ' Any file error jumps here and skips the files not yet processed.
        MsgBox("File error! Probably a temp file found in " & sgTimeSeriesDirectory & vbCrLf & Err.Description)

    End Sub

End Class
