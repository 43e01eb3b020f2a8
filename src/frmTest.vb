' Windows Forms test form whose buttons run other routines on typed-in or hard-coded input and
' show what comes back. One button walks a range of word IDs through
' GetArrayOfRSSItemsContainingWord and lists the IDs with no matches. Another merges two fixed
' ordered arrays and shows them before and after. A third dumps integers from a binary file, and a
' fourth splits every .xml feed in a folder into items with ParseFeedForItems, which fills the
' form's sgFeed2Item and igFeed2Count fields. Long loops call DoEvents and write progress to the
' title bar.
Option Strict Off
Option Explicit On
Friend Class frmTest
    Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmTest
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Returns the shared form, building a new one when none exists or the last one was disposed,
    ''' so a closed form is replaced rather than reused. The initializing flag is true only while
    ''' that constructor runs.
    ''' </summary>
    Public Shared Property DefInstance() As frmTest
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTest()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmTest)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    'FORUM
    Private Sub cmdTestIndex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTestIndex.Click
        Dim iTestSearchWordID As Integer
        Dim iMinId As Integer, iMaxId As Integer
        Dim iForumPostIds() As Integer
        Dim iForumPostCount As Integer, iStart As Integer

        Me.Cursor = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Text1.Text = ""
        ' Val gives 0 for text that does not start with a number, so two blank boxes test only ID
        ' 0.
        iMinId = Val(txtMin.Text)
        iMaxId = Val(txtMax.Text)

        For iTestSearchWordID = iMinId To iMaxId
            iForumPostCount = 0

            Call GetArrayOfRSSItemsContainingWord(iTestSearchWordID, iForumPostIds, iForumPostCount, iStart)

            ' Str puts a leading space before non-negative numbers, so ID 5 with no matches adds "
            ' Err 5" to the text box.
            If iForumPostCount = 0 Then
                Me.Text = Format(iForumPostCount) & " matches found! (ID=" & Format(iTestSearchWordID) & ")"
                System.Windows.Forms.Application.DoEvents()
                Text1.Text = Text1.Text & " Err" & Str(iTestSearchWordID)
            Else
                If chkShowAllResults.Checked = True Then Text1.Text = Text1.Text & "WordID: " & Str(iTestSearchWordID) & " matches:" & Str(iForumPostCount) & vbCrLf
            End If
            System.Windows.Forms.Application.DoEvents()
            ' The title shows every hundredth ID, such as 300, as progress through the range.
            If iTestSearchWordID Mod 100 = 0 Then
                Me.Text = Str(iTestSearchWordID)
            End If

        Next iTestSearchWordID
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Elements are used from index 1, and index 0 stays unused. The counts of 7 and 6 match
        ' the filled slots.
        Dim iFirstArray(100) As Integer
        Dim iSecondArray(100) As Integer
        Dim iFirstCount As Integer
        Dim iSecondCount As Integer
        Dim i As Integer
        Dim sMsg As String
        iFirstCount = 7
        iSecondCount = 6


        iFirstArray(1) = 1
        iFirstArray(2) = 4
        iFirstArray(3) = 6
        iFirstArray(4) = 10
        iFirstArray(5) = 11
        iFirstArray(6) = 12
        iFirstArray(7) = 13

        iSecondArray(1) = 1
        iSecondArray(2) = 5
        iSecondArray(3) = 6
        iSecondArray(4) = 7
        iSecondArray(5) = 10
        iSecondArray(6) = 11

        For i = 1 To iFirstCount
            sMsg = sMsg & Str(iFirstArray(i))
        Next i
        sMsg = sMsg & vbCrLf
        For i = 1 To iSecondCount
            sMsg = sMsg & Str(iSecondArray(i))
        Next i

        Call AddSecondOrderedArrayToFirstOrderedArrayInOrderIgnoreDuplicates(iFirstArray, iFirstCount, iSecondArray, iSecondCount)

        sMsg = sMsg & vbCrLf & vbCrLf

        ' Only the first iFirstCount elements are printed after the call, so the message shows the
        ' merged result only as far as the call updates that count.
        For i = 1 To iFirstCount
            sMsg = sMsg & Str(iFirstArray(i))
        Next i
        MsgBox(sMsg)
    End Sub

    Private Sub cmdShowBinaryFileContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowBinaryFileContents.Click
        Text1.Text = ""
        ' File number 1 is fixed. The open sits outside the Try, so a failed open leaves nothing
        ' to close.
        FileOpen(1, txtBinFileName.Text, OpenMode.Binary, OpenAccess.Read)
        Dim icount As Integer, iValue As Integer
        Try
            ' Each FileGet reads one 4-byte Integer, so a count of 10 shows at most the first 40
            ' bytes. Reading also stops at end of file.
            Do While Not EOF(1) And icount < Val(txtCount.Text)
                FileGet(1, iValue)
                Text1.Text &= Str(iValue)
                icount = icount + 1
            Loop
        Finally
            FileClose(1)
        End Try
    End Sub

    Private Sub cmdParseDownloadedRSSFeeds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdParseDownloadedRSSFeeds.Click
        ' InputBox returns an empty string on Cancel, which ends the handler.
        Dim sFolder As String = InputBox("Folder of downloaded files?",, "C:\latest feed samples")
        If sFolder = "" OrElse Not IO.Directory.Exists(sFolder) Then Exit Sub
        Dim sFile As String
        Dim sContent As String = ""
        ' Only .xml files directly in the folder are taken, and subfolders are not searched.
        Dim aFiles() As String = IO.Directory.GetFiles(sFolder, "*.xml")
        Dim sr As IO.StreamReader
        Dim count As Integer

        For Each sFile In aFiles
            ParseFeedForItems(sContent, sgFeed2Item, 10000, igFeed2Count, Now.Date)
            Try
                sr = New IO.StreamReader(sFile)
                sContent = sr.ReadToEnd
                ' Each parse re-creates sgFeed2Item, so after the loop it holds only the last
                ' file's items. Items are filtered against today's date.
                ParseFeedForItems(sContent, sgFeed2Item, 10000, igFeed2Count, Now.Date)
                sr.Close()
                count += 1
                Me.Text = count & "/" & (UBound(aFiles) + 1)
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                If sr IsNot Nothing Then sr.Close()
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The items of the last feed parsed by ParseFeedForItems, from 1 to igFeed2Count.
    ''' </summary>
    Private sgFeed2Item() As String
    Private igFeed2Count As Integer

    ''' <summary>
    ''' Splits an RSS or Atom feed into its items: the text of each &lt;item&gt; or &lt;entry&gt;
    ''' element, tags included, stored from index 1. At most iMaxItems are kept. An item dated more
    ''' than igDaysBeforeFeedToCollect days before dToday, or more than igDaysAfterFeedToCollect
    ''' days after it, is ignored; an item with no readable date is kept.
    ''' </summary>
    Private Sub ParseFeedForItems(ByRef sFeed As String, ByRef sItems() As String, ByVal iMaxItems As Integer, ByRef iCount As Integer, ByVal dToday As Date)
        Dim iStart, iEnd As Integer
        Dim sTag, sItem As String
        Dim dItemDate As Date

        iCount = 0
        ' ReDim discards earlier items and gives iMaxItems + 1 slots, because slot 0 is unused.
        ReDim sItems(iMaxItems)
        iStart = InStr(sFeed, "<")
        Do While iStart > 0 And iCount < iMaxItems
            ' Lowercasing lets "Item" or "ENTRY" match.
            sTag = s_RSSTagName(iStart, sFeed).ToLower
            If sTag = "item" Or sTag = "entry" Then
                ' The item runs to the end of its closing tag; an unclosed item ends the parse.
                iEnd = InStr(iStart, sFeed, "</" & sTag, CompareMethod.Text)
                If iEnd = 0 Then Exit Do
                iEnd = InStr(iEnd, sFeed, ">")
                If iEnd = 0 Then Exit Do
                ' For "<item>a</item>" starting at 1, the closing "</item" is found at 8 and its
                ' ">" at 14, so Mid takes 14 characters, both tags included.
                sItem = Mid(sFeed, iStart, iEnd - iStart + 1)
                dItemDate = d_DateOfItem(sItem, dToday)
                ' A date equal to Date.FromOADate(0) counts as undated and is kept. Adding 1 makes
                ' the end of the window exclusive at the day after the last allowed day. With
                ' dToday at midnight, 2 days before and 0 after, items from midnight two days
                ' earlier through the end of dToday pass.
                If dItemDate = Date.FromOADate(0) OrElse (dItemDate >= dToday.AddDays(-igDaysBeforeFeedToCollect) And dItemDate < dToday.AddDays(igDaysAfterFeedToCollect + 1)) Then
                    iCount += 1
                    sItems(iCount) = sItem
                End If
                ' Searching on from the closing ">" skips any tags inside the item, whether or not
                ' it was kept.
                iStart = InStr(iEnd, sFeed, "<")
            Else
                ' Any other tag is passed over by moving one character beyond its "<".
                iStart = InStr(iStart + 1, sFeed, "<")
            End If
        Loop
    End Sub
End Class
