Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Text

Module modSingleFeedAnalysis
    'THIS MODULE CONTAINS FUNCTIONS USED BY Mozdeh TO ANALYZE ITEMS IN TIME SERIES

    Public bgNeverFilterFeedsByDate As Boolean = False
    ''' <summary>
    ''' When set, parsed dates keep their hour and target file names gain ".HH.mm", instead of every
    ''' time being cut to midnight.
    ''' </summary>
    Public bgSplitDataByHour As Boolean = False
    ''' <summary>
    ''' Month and year splitting set the day (and, for years, the month) to 1 in parsed dates and
    ''' file names. Year splitting takes precedence in file names.
    ''' </summary>
    Public bgSplitByMonth As Boolean = False
    Public bgSplitByYear As Boolean = False
    Public bgIndexUpToLastDay As Boolean = False
    Public bgFilterOutDuplicateItems As Boolean = True
    Public bgFilterOutDuplicateItemsWithTheSameAuthor As Boolean = False
    ''' <summary>
    ''' When set, CopyRSSItemsInFileToFilesWithCorrectDate copies every item regardless of the date
    ''' window.
    ''' </summary>
    Public bgIndexAllTweets As Boolean = True
    ''' <summary>
    ''' Lets LoadItemsIntoGlobalArrays keep a final item whose date is the zero date.
    ''' </summary>
    Public bgIndexTweetEvenIfDateUnknown As Boolean = False
    ''' <summary>
    ''' Apostrophes are turned into spaces as items are loaded.
    ''' </summary>
    Public bgSplitWordsAtApostrophes As Boolean = False

    ''' <summary>
    ''' Starting capacity of the global item arrays. RecordFeedItemInGlobalArrays doubles it when
    ''' full.
    ''' </summary>
    Private Const INITIAL_MAX_FEED_ITEMS As Integer = 200000
    Private igMaxItemsInOneFeed As Integer

    Public igSingleFeedItemCount As Integer
    ''' <summary>
    ''' These are parallel arrays indexed from 1 to igSingleFeedItemCount, and slot 0 is not used.
    ''' </summary>
    Public sgFeedItemText() As String
    Public dgFeedItemDate() As Date
    Public igFeedItemID() As Integer
    ''' <summary>
    ''' Citation counts indexed by item ID, as Citations.txt holds them (-1 when unknown).
    ''' </summary>
    Public igFeedItemCitations() As Integer
    Public igMaxCitations As Integer
    Public igFeedItemFeedID() As Integer

    Public bgFilterNonASCIIFromTimeSeriesFile As Boolean
    Public igSplitDataByMinutes As Integer '0 no splitting by minutes; 1 split rounding down to nearest minute; >1 split into this number of minutes each


    ''' <summary>
    ''' Blanks all but one copy of each item text. Array slots and igSingleFeedItemCount are
    ''' unchanged, so dates, IDs and feed IDs stay aligned with their index.
    ''' </summary>
    Public Sub SetToEmptyDuplicateItemsInGlobalArray()
        Dim lngOrder(igSingleFeedItemCount) As Integer
        Dim lngI As Integer

        'Put the feeditems into a temporary sort array which tells us, in order, which item we access...
        For lngI = 1 To igSingleFeedItemCount
            lngOrder(lngI) = lngI
        Next lngI
        ' The loop below needs equal texts to sit next to each other in lngOrder order.
        Call Sort.QuickSortStringsViaIndex(sgFeedItemText, lngOrder, 1, igSingleFeedItemCount)
        For lngI = 2 To igSingleFeedItemCount
            'This is 0 if = so empty: comparison here
            If sgFeedItemText(lngOrder(lngI)) = sgFeedItemText(lngOrder(lngI - 1)) Then
                ' The earlier of each equal pair is blanked. Its text has not yet been changed at
                ' this step, so a run of three equal texts keeps only the last.
                sgFeedItemText(lngOrder(lngI - 1)) = ""
            End If
        Next lngI

    End Sub

    ''' <summary>
    ''' Loads every item of one file into the global arrays from index 1, replacing what was counted
    ''' before. Item text leaves out the header line and joins non-empty lines, each with a leading
    ''' space, so stored text starts with a space. iPreviousItemID is ByRef and ends as the last
    ''' item ID read. A missing file leaves the count at 0 and igLastFeedItemIDUsed unchanged.
    ''' </summary>
    Public Sub LoadItemsIntoGlobalArrays(ByRef sItemListFileNameAndPath As String, Optional ByRef iStripTags As Integer = 0,
                                         Optional ByRef iItemsMustBeConsecutive As Integer = 0, Optional ByRef iPreviousItemID As Integer = 0)
        'Given the nameAndPath to an items list file, loads it into the
        'Available range - puts the items in global arrays - sgFeedItemText(), dgFeedItemDate() etc.

        'sItemListFileNameAndPath  - full nameAndPath of the file to take items from
        'iStripTags - whether to store with or without tags
        'iItemsMustBeConsecutive - if true, and if items not consecutive, asks user to rectify and carries on
        'iPreviousItemID - the item that must presede this line (optional) - otherwise just makes sure that the id
        '       is one higher than the last one added

        Dim sLine As String
        Dim sTempLine As String
        Dim sFirstAndLastItemText As String
        Dim sExtraInfo As String

        Dim dNextItemDate As Date
        Dim iCurrentItemID As Integer
        Dim iFeedID As Integer
        Dim iCitations As Integer

        Dim iCharacterPosition As Integer

        sFirstAndLastItemText = ""
        igSingleFeedItemCount = 0

        ' The arrays are created once at INITIAL_MAX_FEED_ITEMS and never shrunk. Entries above
        ' igSingleFeedItemCount may still hold data from an earlier load.
        If igMaxItemsInOneFeed = 0 Then
            igMaxItemsInOneFeed = INITIAL_MAX_FEED_ITEMS
            ReDim sgFeedItemText(igMaxItemsInOneFeed)
            ReDim dgFeedItemDate(igMaxItemsInOneFeed)
            ReDim igFeedItemID(igMaxItemsInOneFeed)
            ReDim igFeedItemFeedID(igMaxItemsInOneFeed)
        End If
        ' Counts already loaded by item ID are kept.
        If igFeedItemCitations Is Nothing Then ReDim igFeedItemCitations(igMaxItemsInOneFeed)

        If Not File.Exists(sItemListFileNameAndPath) Then
            'Whatever next?
        Else

            Dim fs As New StreamReader(sItemListFileNameAndPath)
            sLine = fs.ReadLine

            Do Until sLine Is Nothing

                ' A header is a line longer than 14 characters that starts with "<!--itemstart ".
                ' Anything else, including a line of exactly those 14 characters, is item text.
                If VB.Len(sLine) > 14 AndAlso VB.Left(sLine, 14) = "<!--itemstart " Then
                    'The next line is a header line so deal with the last feed item if any
                    If sFirstAndLastItemText <> "" Then
                        ' An item is recorded only when the next header arrives, because its text
                        ' lines follow its header.
                        Call RecordFeedItemInGlobalArrays(iFeedID, iStripTags, sFirstAndLastItemText, dNextItemDate, iCitations, iCurrentItemID)
                    End If

                    sFirstAndLastItemText = ""

                    'Start extracting the header line;
                    Call ExtractDataFromFeedItemHeading(sLine, dNextItemDate, iCurrentItemID, iFeedID, iCitations, False, sExtraInfo)

                    'Make sure the items are arranged in order
                    If iCurrentItemID <> iPreviousItemID + 1 Then
                        If iPreviousItemID > 0 Then
                            If iCurrentItemID <= iPreviousItemID Or iItemsMustBeConsecutive Then
                                iCurrentItemID = Val(InputBox("Error! Item IDs not in order:" & Str(iCurrentItemID) & " after" & Str(iPreviousItemID) & ". Enter new value!", "Was: " & sLine, Format(iPreviousItemID + 1, "")))
                            End If
                        End If
                    End If
                    iPreviousItemID = iCurrentItemID
                Else
                    If sLine <> "" Then
                        ' iCitations is -1 when the header had no count. Once a count is taken
                        ' from text it is no longer -1, so only the first matching line of an item
                        ' is used.
                        If iCitations = -1 AndAlso iStripTags = 0 Then
                            'Some files just have the number of citations encoded in the actual item text with an 'Mozdeh-' at the front
                            'as the first item in each feed; if so, strip out the number and make this item's citation count equal to it
                            If sLine.Length > 16 AndAlso sLine.Substring(0, 14) = "http://Mozdeh-" Then
                                iCharacterPosition = sLine.IndexOf(" ")
                                If iCharacterPosition > 0 Then
                                    ' A first space before position 14 makes Substring throw. The
                                    ' catch leaves both the line and the count unchanged.
                                    Try
                                        sTempLine = sLine.Substring(14, iCharacterPosition - 14)
                                        iCitations = Val(sTempLine)
                                        sLine = sLine.Substring(iCharacterPosition + 1)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        End If
                        sFirstAndLastItemText = sFirstAndLastItemText & " " & sLine
                    End If
                End If

                sLine = fs.ReadLine

            Loop

            fs.Close()

            'Takes care of the last feed item
            If (dNextItemDate <> Date.FromOADate(0) Or bgIndexTweetEvenIfDateUnknown) And sFirstAndLastItemText <> "" Then
                Call RecordFeedItemInGlobalArrays(iFeedID, iStripTags, sFirstAndLastItemText, dNextItemDate, iCitations, iCurrentItemID)
            End If

            ' Holds the ID of the last header read, including a user-corrected one.
            igLastFeedItemIDUsed = iCurrentItemID

        End If

    End Sub

    ''' <summary>
    ''' Appends one item at igSingleFeedItemCount + 1. Items of banned feeds are dropped without
    ''' using a slot.
    ''' </summary>
    Private Sub RecordFeedItemInGlobalArrays(ByVal iFeedID As Integer, ByVal iStripTags As Integer, ByRef sItem As String,
                                             ByVal dItemDate As Date, ByVal iCitations As Integer, ByVal iItemID As Integer)
        ' Capacity doubles when full, for example from 200000 to 400000. The arrays run from 0 to
        ' igMaxItemsInOneFeed, so that top index is usable. This check runs before the ban test,
        ' so growth can happen even when the item is then dropped.
        If igSingleFeedItemCount = igMaxItemsInOneFeed Then
            igMaxItemsInOneFeed *= 2
            ReDim Preserve sgFeedItemText(igMaxItemsInOneFeed)
            ReDim Preserve dgFeedItemDate(igMaxItemsInOneFeed)
            ReDim Preserve igFeedItemID(igMaxItemsInOneFeed)
            ReDim Preserve igFeedItemFeedID(igMaxItemsInOneFeed)
        End If

        If Not bgFeedBanned(iFeedID) Then
            igSingleFeedItemCount = igSingleFeedItemCount + 1
            If iStripTags Then
                sgFeedItemText(igSingleFeedItemCount) = s_StripTagsFromFeedItem(sItem)
            Else
                sgFeedItemText(igSingleFeedItemCount) = sItem
            End If
            ' Both the straight apostrophe and the right single quote become spaces, so "don't"
            ' becomes "don t" and its parts count as separate words.
            If bgSplitWordsAtApostrophes AndAlso sgFeedItemText(igSingleFeedItemCount).Length > 0 Then
                If sgFeedItemText(igSingleFeedItemCount).IndexOf("'") >= 0 Then sgFeedItemText(igSingleFeedItemCount) = sgFeedItemText(igSingleFeedItemCount).Replace("'", " ")
                If sgFeedItemText(igSingleFeedItemCount).IndexOf("’") >= 0 Then sgFeedItemText(igSingleFeedItemCount) = sgFeedItemText(igSingleFeedItemCount).Replace("’", " ")
            End If
            dgFeedItemDate(igSingleFeedItemCount) = dItemDate
            igFeedItemID(igSingleFeedItemCount) = iItemID
            igFeedItemFeedID(igSingleFeedItemCount) = iFeedID
            ' Kept by item ID, the way every reader and Citations.txt use it.
            If iItemID > UBound(igFeedItemCitations) Then ReDim Preserve igFeedItemCitations(iItemID + igMaxItemsInOneFeed)
            igFeedItemCitations(iItemID) = iCitations
        End If

    End Sub

    Private Function s_FilterItemOrListOfItems(ByRef sItemNotListOfItems As String, ByRef iFeedID As Integer) As String
        'Some feeds consist of a list of many RSS items (eg, "the best of the blogs")
        'This function identifies if an item is such a huge list and if it is,
        'returns only that subset of that list which is rrelevant; in this case,
        'the actual item added by the feed author; this is normally difficult to identify,
        'but may be possible for specific feeds with constant formats
        'If the item passed is not a huge list, return the item unchanged
        'If the item passed is a huge list, and the relevant part cannot be extracted, then
        'return ""

        Dim iStartOfRelevantStuff As Integer
        Dim iEndOfRelevantStuff As Integer

        ' An item without this phrase gives an empty string. Only items containing it reach the
        ' feed-specific extraction below.
        If InStr(sItemNotListOfItems, "event that the link above") < 1 Then Return ""

        Select Case iFeedID
            ' For these feeds, the text between "<description>" and "</description>" is returned;
            ' 13 is the length of the opening tag. Without both tags the item falls through and is
            ' returned whole.
            Case 11775, 15221, 15377 'These are all huge blog lists
                iStartOfRelevantStuff = InStr(sItemNotListOfItems, "<description>")
                iEndOfRelevantStuff = InStr(sItemNotListOfItems, "</description>")
                If iStartOfRelevantStuff > 0 And iEndOfRelevantStuff > iStartOfRelevantStuff Then
                    Return Mid(sItemNotListOfItems, iStartOfRelevantStuff + 13, iEndOfRelevantStuff - iStartOfRelevantStuff - 13)
                End If
        End Select

        Select Case iFeedID
            Case 6790
                ' Returns the text after the first " writes " (8 characters).
                iStartOfRelevantStuff = InStr(sItemNotListOfItems, " writes ") 'This leaves the originial post's author at the start of the item
                If iStartOfRelevantStuff > 0 Then Return Mid(sItemNotListOfItems, iStartOfRelevantStuff + 8)
        End Select

        Return sItemNotListOfItems

    End Function

    ''' <summary>
    ''' iStart is the 1-based position of "&lt;". For example, "&lt; /item &gt;" gives "/item" and
    ''' "&lt;dc:date&gt;" gives "dc:date". A name that runs to the end of the string, or has no
    ''' "&gt;" after it, gives "".
    ''' </summary>
    Public Function s_RSSTagName(ByRef iStart As Integer, ByRef sHTML As String) As String
        'Given a position in the string sHTML where there is the < of a tag,
        'return the tag name, without the opening < and any spaces after it, where iSTart is the position of the < in the string sHTML

        Dim iI As Integer
        Dim iTagEnd As Integer
        Dim sCharacter As String

        For iI = iStart + 1 To VB.Len(sHTML) - 1
            sCharacter = VB.Mid(sHTML, iI, 1)
            Select Case sCharacter
                Case " ", vbCrLf, vbCr, vbLf

                Case Else
                    Exit For
            End Select
        Next iI
        For iTagEnd = iI To VB.Len(sHTML)
            sCharacter = VB.Mid(sHTML, iTagEnd, 1)
            Select Case sCharacter
                Case "a" To "z", "A" To "Z", "-", "_", "0" To "9", "/"
                    'The usual legal characters which could be in a tag name
                    'Continue on
                Case ":"
                    'The : as a tag-part separator
                    'Continue on
                Case Else
                    If InStr(iTagEnd, sHTML, ">") > iI Then
                        Return VB.Mid(sHTML, iI, iTagEnd - iI)
                    Else
                        Return ""
                    End If
            End Select
        Next iTagEnd
        Return ""

    End Function

    ''' <summary>
    ''' The item number is the first number in a header. The file is read from the start on every
    ''' call. The result is the header line plus the item's lines joined by spaces, or "" when the
    ''' file or item is not found.
    ''' </summary>
    Public Function s_GetFeedItem(ByRef sFeedFileNameAndPath As String, ByRef iItemNumber As Integer) As String
        'Given a file containing RSS items, returns the item with the given number.
        'Optimized for a single random access. Does not use global variables

        If Not File.Exists(sFeedFileNameAndPath) Then Return ""
        Dim sLine As String
        Dim sFeedItemText As String
        Dim iHeaderLinesCounted As Integer

        Dim fs As New StreamReader(sFeedFileNameAndPath)
        sLine = fs.ReadLine

        Do Until sLine Is Nothing

            If VB.Len(sLine) > 14 Then
                If VB.Left(sLine, 14) = "<!--itemstart " Then

                    ' Reaching the next header after the wanted item ends the search, so only the
                    ' first item with that number is returned.
                    If iHeaderLinesCounted = iItemNumber Then
                        fs.Close()
                        Return sFeedItemText
                    End If
                    'The next line is a header line so deal with the next feed item
                    iHeaderLinesCounted = Val(VB.Mid(sLine, 15, InStr(16, sLine, " ") - 15))

                    'The next line is a header line so deal with the last feed item
                    If iHeaderLinesCounted = iItemNumber Then
                        sFeedItemText = sLine
                    End If
                Else
                    'The next line is not a header line and is therefore part of the current feed item
                    If iHeaderLinesCounted = iItemNumber Then
                        sFeedItemText = sFeedItemText & " " & sLine
                    End If
                End If
            Else
                'The next line is not a header line and is therefore part of the current feed item
                If iHeaderLinesCounted = iItemNumber Then
                    sFeedItemText = sFeedItemText & " " & sLine
                End If
            End If
            sLine = fs.ReadLine
        Loop
        fs.Close()

        If iItemNumber = iHeaderLinesCounted Then
            Return sFeedItemText
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' This state is shared by every call of s_GetFeedItemFastSequentialForwardAccess. It holds one
    ''' open file, the last line read but not yet used, and the number of the item being read.
    ''' Alternating between two files reopens each file on every call.
    ''' </summary>
    Private sgLastFastFeedGotten As String
    Private sgLastFastFeedReaderLine As String
    Private igLastFastFeedLastSegReadItemNo As Integer
    Private dgLastFastFeedLastSegReadItemDate As Date
    Private igLastFastFeedLastSegReadItemFeedID As Integer
    Private igLastFastFeedLastSegReadItemCitations As Integer
    Private sgLastFastFeedLastSegReadItemFeedHeader As String
    Private fsgLastFastFeedStream As System.IO.StreamReader
    ''' <summary>
    ''' Continues from where the last call stopped. Asking for item numbers in increasing order
    ''' reads the file only once. Asking for a number at or below the last one reopens the file from
    ''' the top.
    ''' </summary>
    Public Function s_GetFeedItemFastSequentialForwardAccess(ByRef sFeedFileNameAndPath As String, ByRef iItemNumber As Integer,
                                                       Optional ByRef bUseCRLF As Boolean = False, Optional ByRef iFeedIndex() As Integer = Nothing) As String
        'Given a file containing RSS items, returns the item with the given number.
        'Optimized for many sequential forward access calls.
        'sFeedFileNameAndPath is the file to read from
        'iItemNumber is the item to return
        'bUseCRLF is an optional boolean, default false, which says whether to use CRLF as the separator between
        '   item lines (default false is space)
        'ifeedIndex provides an index to convert a feed id into order of reading (1 highest, 2 next highest..)
        '   particularly useful for date ordered data

        Dim sFeedItemText As String
        Dim sSeparator As String

        If bUseCRLF Then
            sSeparator = vbCrLf
        Else
            sSeparator = " "
        End If

        If sgLastFastFeedGotten <> sFeedFileNameAndPath Then
            'The details for the current file have not been set, so start again for this file if the file is avaliable
            If sgLastFastFeedGotten <> "" Then
                'First close the previous file down
                fsgLastFastFeedStream.Close()
            End If
            'Then open the new file
            If Not File.Exists(sFeedFileNameAndPath) Then
                sgLastFastFeedGotten = ""
                Return ""
            Else
                fsgLastFastFeedStream = New StreamReader(sFeedFileNameAndPath)
                sgLastFastFeedGotten = sFeedFileNameAndPath
                ' -999 means the stream was just opened and no line has been read yet.
                igLastFastFeedLastSegReadItemNo = -999
            End If
            'Some sFeedFileNameAndPath <> sgLastFastFeedGotten, file avaliable
        Else
            'Some sFeedFileNameAndPath = sgLastFastFeedGotten, file avaliable
            'so sFeedFileNameAndPath = sgLastFastFeedGotten already
            If igLastFastFeedLastSegReadItemNo >= iItemNumber Then
                'We are beneath the current item, so we must reset and start again
                'rather than just returning the same item
                'Close and reopen the file so that the stream returns to the beginning
                fsgLastFastFeedStream.Close()
                fsgLastFastFeedStream = New StreamReader(sFeedFileNameAndPath)
                igLastFastFeedLastSegReadItemNo = -999
            End If
        End If

        ' Otherwise sgLastFastFeedReaderLine still holds the header that ended the previous item,
        ' so it is the first line examined.
        If igLastFastFeedLastSegReadItemNo = -999 Then
            sgLastFastFeedReaderLine = fsgLastFastFeedStream.ReadLine
        End If


        Do Until sgLastFastFeedReaderLine Is Nothing

            If VB.Len(sgLastFastFeedReaderLine) > 14 Then
                If VB.Left(sgLastFastFeedReaderLine, 14) = "<!--itemstart " Then

                    ' The next header is left in sgLastFastFeedReaderLine for the following call.
                    If igLastFastFeedLastSegReadItemNo = iItemNumber Then
                        'This is the stop, return the item found this time
                        Return sFeedItemText
                    End If
                    'The next line is a header line so deal with the next feed item
                    igLastFastFeedLastSegReadItemNo = Val(VB.Mid(sgLastFastFeedReaderLine, 15, InStr(16, sgLastFastFeedReaderLine, " ") - 15))

                    'The next line is a header line so deal with the last feed item
                    If igLastFastFeedLastSegReadItemNo = iItemNumber Then
                        ' With iFeedIndex the header is rebuilt: feed ID f becomes iFeedIndex(f),
                        ' and s_MozdehDateTime rewrites the date. Parsing the header here can
                        ' raise the feed-count prompts of ExtractDataFromFeedItemHeading.
                        If iFeedIndex Is Nothing Then
                            sFeedItemText = sgLastFastFeedReaderLine
                        Else
                            'We must change the feed ID from the original as a date order to a new number as a descending feed number
                            Call ExtractDataFromFeedItemHeading(sgLastFastFeedReaderLine, dgLastFastFeedLastSegReadItemDate, igLastFastFeedLastSegReadItemNo, igLastFastFeedLastSegReadItemFeedID, igLastFastFeedLastSegReadItemCitations, False, sgLastFastFeedLastSegReadItemFeedHeader)
                            sFeedItemText = s_MakeFeedItemHeading(dgLastFastFeedLastSegReadItemDate, igLastFastFeedLastSegReadItemNo, iFeedIndex(igLastFastFeedLastSegReadItemFeedID), igLastFastFeedLastSegReadItemCitations, sgLastFastFeedLastSegReadItemFeedHeader)
                        End If
                    End If
                Else
                    'The next line is not a header line and is therefore part of the current feed item
                    If igLastFastFeedLastSegReadItemNo = iItemNumber Then
                        sFeedItemText = sFeedItemText & sSeparator & sgLastFastFeedReaderLine
                    End If
                End If
            Else
                'The next line is not a header line and is therefore part of the current feed item
                If igLastFastFeedLastSegReadItemNo = iItemNumber Then
                    sFeedItemText = sFeedItemText & sSeparator & sgLastFastFeedReaderLine
                End If
            End If
            sgLastFastFeedReaderLine = fsgLastFastFeedStream.ReadLine
        Loop

        ' The wanted item was the last in the file. The stream stays open, so a later call for a
        ' higher number finds nothing and closes it.
        If iItemNumber = igLastFastFeedLastSegReadItemNo Then
            'Here if the only remaining part of the file is part of the item to be gotten. We have already gotten
            'the start of that item, but there may be more. The lIne will be nothing.
            If InStr(sgLastFastFeedReaderLine, "<!--itemstart ") > 0 Then
                'Here we are dealing with a header line at the end of the file which is really the end of the file as it has no items.
                Return sFeedItemText
            ElseIf sgLastFastFeedReaderLine Is Nothing Then
                'Here we are dealing with the last line of the file which is actually text, and it has already been processed (sFeedItemText)
                Return sFeedItemText
            Else
                'Here we are dealing with the last line of the file which is actually text, and has not yet been processed
                Return sFeedItemText & sSeparator & sgLastFastFeedReaderLine
            End If
        Else
            If VB.Len(sgLastFastFeedReaderLine) > 14 Then
                'Now check the last line in the file if necessary - there is a possibility
                'that the last line in the file is the header of the last item. THis will not be picked up by the main function
                'because it ends at the end of the file before it finds another header
                If VB.Left(sgLastFastFeedReaderLine, 14) = "<!--itemstart " Then
                    igLastFastFeedLastSegReadItemNo = Val(VB.Mid(sgLastFastFeedReaderLine, 15, InStr(16, sgLastFastFeedReaderLine, " ") - 15))
                    'Have we come to the end of the file without finding the header in the item extraction section
                    If igLastFastFeedLastSegReadItemNo = iItemNumber Then
                        Return sgLastFastFeedReaderLine
                    End If
                End If
            End If
        End If
        'Reaching here means the end of the file has been reached without the item being found
        fsgLastFastFeedStream.Close()
        sgLastFastFeedGotten = ""
        Return ""

    End Function

    Public Sub WriteDataToFeedItemHeading(ByRef swOutput As StreamWriter, ByRef dDate As Date, ByRef iItemID As Integer,
                                          ByRef iFeedID As Integer, iCitations As Integer, ByRef sExtraInfo As String)
        swOutput.WriteLine(s_MakeFeedItemHeading(dDate, iItemID, iFeedID, iCitations, sExtraInfo))
    End Sub

    ''' <summary>
    ''' For example, date 31/05/2013 00:49:02, item 31057, feed 700, 56 citations and no info give
    ''' "&lt;!--itemstart 31057 700 31/05/2013 00:49:02--&gt;&lt;--Cites 56--&gt;". A negative
    ''' citation count leaves out the Cites part, and an empty sExtraInfo leaves out the Info part.
    ''' ExtractDataFromFeedItemHeading parses exactly this layout.
    ''' </summary>
    Public Function s_MakeFeedItemHeading(ByRef dDate As Date, ByRef iItemID As Integer,
                                          ByRef iFeedID As Integer, ByVal iCitations As Integer, ByRef sExtraInfo As String,
                                          Optional ByRef sItemTextDate As String = "") As String
        'Given a date dDate, item ID and code iItemID, a field ID iFeedID the number of
        'citations iCitations, and the extra infomjation sExtraInfo, returns a string with
        'the data put into the correct format for an item heading.
        'iExtraInfo, iCitations may be set to their default values which are used to optimize processing,
        'and will be used to set the correct string
        'sItemTextDate if set is used instead of dData as the date in the item heading, which should already be formatted as a date string
        Dim sDate As String

        ' sItemTextDate is copied as given, keeping the source's own date text.
        If sItemTextDate <> "" Then
            sDate = sItemTextDate
        Else
            sDate = s_MozdehDateTime(dDate)
        End If

        If sExtraInfo <> "" Then
            If iCitations >= 0 Then
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & sDate & "--><--Cites " & iCitations & "--><!--Info " & sExtraInfo & "-->"
            Else
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & sDate & "--><!--Info " & sExtraInfo & "-->"
            End If
        Else
            If iCitations >= 0 Then
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & sDate & "--><--Cites " & iCitations & "-->"
            Else
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & sDate & "-->"
            End If
        End If

    End Function


    ''' <summary>
    ''' Always day/month/year, with two-digit day, month, 24-hour hour, minute and second, so the
    ''' text does not depend on regional settings. For example, 3 Feb 2007 17:05:09 gives
    ''' "03/02/2007 17:05:09". The year is not padded.
    ''' </summary>
    Public Function s_MozdehDateTime(ByVal dDate As DateTime) As String
        'Given a Date value (which has some heavy overheads), prints out consistent format dd/MM/yyyy hh:mm:ss
        'This is the only way that dates may be formatted now internally in all Mozdeh files!! - Because of the problem
        'of converting variant date time values into text with different regional settings DD/MM/YYYY could come out as MM/DD/YYYY
        'which would cause catastrophic problems. This avoided this problem

        Return Format(dDate.Day, "00") & "/" & Format(dDate.Month, "00") & "/" & dDate.Year & " " &
               Format(dDate.Hour, "00") & ":" & Format(dDate.Minute, "00") & ":" & Format(dDate.Second, "00")
    End Function
    ''' <summary>
    ''' Same layout as s_MakeFeedItemHeading, but FormatDateTime writes the date in the current
    ''' culture's general format.
    ''' </summary>
    Public Function s_MakeFeedItemHeading_old(ByRef dDate As Date, ByRef iItemID As Integer,
                                          ByRef iFeedID As Integer, ByVal iCitations As Integer, ByRef sExtraInfo As String) As String
        'Given a date dDate, item ID and code iItemID, a field ID iFeedID the number of
        'citations iCitations, and the extra infomjation sExtraInfo, returns a string with
        'the data put into the correct format for an item heading.
        'iExtraInfo, iCitations may be set to their default values which are used to optimize processing,
        'and will be used to set the correct string

        If sExtraInfo <> "" Then
            If iCitations >= 0 Then
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & FormatDateTime(dDate, DateFormat.GeneralDate) & "--><--Cites " & iCitations & "--><!--Info " & sExtraInfo & "-->"
            Else
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & FormatDateTime(dDate, DateFormat.GeneralDate) & "--><!--Info " & sExtraInfo & "-->"
            End If
        Else
            If iCitations >= 0 Then
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & FormatDateTime(dDate, DateFormat.GeneralDate) & "--><--Cites " & iCitations & "-->"
            Else
                Return "<!--itemstart " & Format(iItemID, "") & " " & Format(iFeedID, "") & " " & FormatDateTime(dDate, DateFormat.GeneralDate) & "-->"
            End If
        End If

    End Function


    Public Sub ExtractDataFromFeedItemHeading(ByRef sHeaderLine As String, ByRef dDate As Date, ByRef iItemID As Integer,
                                              ByRef iFeedID As Integer, ByRef iCitations As Integer, ByRef bNoFeedCountWarnings As Boolean,
                                              ByRef sExtraInfo As String, Optional ByRef sItemDateText As String = "")
        'Given a feed item header line which contains item date and item ID, feed ID and optionally also extra information
        'extracts and returns the information individually.

        'sHeaderLine: The full header line containing the data in the form:
        '<!--itemstart 31057 700 31/05/2013 00:49:02-->(56 citations%) (item ID 31057, feed ID 700)
        'Optionally with extra information: <!--itemstart 2 96 14/12/2010 01:43:19--><!--Info 1.0 GBP-->
        'Optionally with number of citations: <!--itemstart 2 96 14/12/2010 01:43:19--><--Cites 50--><!--Info 1.0 GBP-->
        'dDate: The date of the heading
        'iItemID: The ID of the item
        'iFeedID: The ID of the feed from which the item was taken (usually an RSS feed)
        'iCitations: How many times the item was listed apparently; if the value is negative, it indicates that the number is unknown (more or less)
        'bNoFeedCountWarnings: a boolean that indicates whether or not to shut up warnings about feed IDs being too large - just ignores them
        'sExtraInfo: Anything else that may be stored in the heading
        'sItemDateText: as dDate but as text (optional)

        Dim iDateStartPosition As Integer
        Dim iDateEndPosition As Integer
        Dim iHeaderEndPosition As Integer
        Dim iTempIDPosition As Integer
        Dim iCitesStartPosition As Integer
        Dim iCitesEndPosition As Integer
        Dim iInfoStartPosition As Integer

        sItemDateText = ""
        ' Reset for every header so that a missing marker always reads as unknown.
        ' LoadItemsIntoGlobalArrays relies on -1 to look for a count inside the item text.
        iCitations = -1

        ' The date is found from the first "/" (or else ".") at or after position 8, stepped back
        ' two characters to the start of a two-digit day. In "<!--itemstart 31057 700 31/05/2013
        ' 00:49:02-->" the "/" is at 27, so the date starts at 25. With no "/" or "." the position
        ' is negative and the date becomes the current time.
        iDateStartPosition = InStr(8, sHeaderLine, "/") - 2
        If iDateStartPosition < 0 Then
            iDateStartPosition = InStr(8, sHeaderLine, ".") - 2
        End If

        If iDateStartPosition < 0 Then
            dDate = Now
        Else
            ' A one-digit day such as "1/05/2013" puts the step-back on the space before it, so
            ' move one place right.
            If Mid(sHeaderLine, iDateStartPosition, 1) = " " Then iDateStartPosition = iDateStartPosition + 1
            iDateEndPosition = InStr(iDateStartPosition, sHeaderLine, "-->")
            If iDateEndPosition < 1 Then
                iDateEndPosition = InStr(iDateStartPosition, sHeaderLine, "-")
                If iDateEndPosition < 1 Then
                    ' Any answer other than Yes ends the whole program.
                    If MsgBox("Date error in " & sHeaderLine & " Continue?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then End
                End If
            End If

            sItemDateText = Mid(sHeaderLine, iDateStartPosition, iDateEndPosition - iDateStartPosition)
            Try
                ' The current time is the expected date, so an ambiguous day/month order is
                ' settled in favour of the reading nearer to now.
                dDate = d_ConvertDateFieldToDate(sItemDateText, Now)
            Catch ex As Exception
                If MsgBox("ExtractDataFromFeedItemHeading: Item header format error!" & vbCrLf &
                          sHeaderLine & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Give up?", MsgBoxStyle.YesNo, "Valid eg <!--itemstart 2 96 12/02/2021 00:00:00--><--Cites 0-->") = MsgBoxResult.Yes Then End
                sItemDateText = InputBox("Enter new correct date string - IT MUST BE EXACT", sHeaderLine, sItemDateText)
                ' This assignment converts the typed text in the current culture's date order,
                ' unlike the fixed order written by s_MozdehDateTime.
                dDate = sItemDateText
            End Try

            'Now process the definite item and source feed ID data
        End If

        ' A date straight after "<!--itemstart " means the header has no IDs, so both are 0.
        If iDateStartPosition = 15 Then
            iItemID = 0
            iFeedID = 0
        Else
            iTempIDPosition = InStr(15, sHeaderLine, " ")
            If iTempIDPosition > iDateStartPosition Then
                'Here if the feedID is not listed after the item ID - just one number
                iItemID = Val(Mid(sHeaderLine, 15, iTempIDPosition - 1))
                iFeedID = 0
            Else
                ' The item ID runs from position 15 to the first space, and the feed ID runs from
                ' after that space to the date. In the example above the space is at 20. That
                ' gives "31057" and a 4-character "700 ", which Val reads as 700.
                iItemID = Val(Mid(sHeaderLine, 15, iTempIDPosition - 14 - 1))
                iFeedID = Val(Mid(sHeaderLine, iTempIDPosition + 1, iDateStartPosition - iTempIDPosition - 1))
            End If
        End If

        ' Feed IDs above igFeedCount prompt the user unless bNoFeedCountWarnings is set. Yes ends
        ' the whole program, and a cancelled input box gives 0 through Val.
        If iFeedID > igFeedCount Then
            If Not bNoFeedCountWarnings Then
                If MsgBox("Feed ID " & iFeedID & " extracted from header line is larger than maximum " & igFeedCount & "!!" & vbCrLf & sHeaderLine & vbCrLf & vbCrLf & "Give up?", MsgBoxStyle.YesNo, "Valid eg <!--itemstart 2 96 12/02/2021 00:00:00--><--Cites 0-->") = MsgBoxResult.Yes Then End
                iFeedID = Val(InputBox("Enter correct FEED ID", sHeaderLine, Format(iFeedID, "")))
                iItemID = Val(InputBox("Enter correct ITEM ID", sHeaderLine, Format(iItemID, "")))
            End If

        End If

        ' A header with only one number uses it as both item ID and feed ID.
        If iFeedID = 0 Then iFeedID = iItemID

        'Extract the number of citations if any
        iCitesStartPosition = sHeaderLine.IndexOf("--><--Cites ")
        If iCitesStartPosition > 0 Then
            iCitesEndPosition = sHeaderLine.IndexOf("-->", iCitesStartPosition + 11)
            iCitesStartPosition += 12
            If iCitesEndPosition > iCitesStartPosition Then iCitations = Val(sHeaderLine.Substring(iCitesStartPosition, iCitesEndPosition - iCitesStartPosition))
        End If

        'Extract the info if any
        iInfoStartPosition = sHeaderLine.IndexOf("<!--Info ")
        If iInfoStartPosition > 0 Then
            iInfoStartPosition += 9
            iHeaderEndPosition = sHeaderLine.IndexOf("-->", iInfoStartPosition)
            If iHeaderEndPosition > 0 Then
                sExtraInfo = sHeaderLine.Substring(iInfoStartPosition, iHeaderEndPosition - iInfoStartPosition).Trim
            Else
                sExtraInfo = ""
            End If
        Else
            If sExtraInfo <> "" Then sExtraInfo = ""
        End If

    End Sub

    ''' <summary>
    ''' Scans one file for items of feeds not yet banned that contain "event that the link above".
    ''' If such an item also contains "come with a satisfaction guarantee", its feed ID goes to
    ''' "extra feeds to ban.txt" and its text to "banned feeds.txt". Otherwise its text alone goes
    ''' to "accidentally banned feeds.txt". The three files are in the active project folder and are
    ''' opened, appended to and closed for each write. bgFeedBanned itself is not changed here.
    ''' </summary>
    Public Sub IdentifySpamFeeds(ByRef sFeedFileNameAndPath As String)
        'This looks through a file and tries to automatically ban appropriate feeds
        'To do this it must look for huge lists of feeds posted by a single aggregator
        'It must be able to:
        '1. Identify when a huge list appears in the aggregator's feed
        '2. If so, identify the URL/feedID
        'Simple method:
        '1. Identify any huge blog as the one with the term 'event that the link above' in the field
        '2. Discover which part of the field heading is a comparison index
        '   / ie. larger than 0?
        '3. Get the rest of the field data here unique or else look for unique part
        '4. Ban the found feed here, then ban the aggregator feed itself
        '5. Ban any other feed found which is not part of the normal part or has the comparison index different

        igSingleFeedItemCount = 0
        Dim sBlogText As String
        Dim sLine As String
        Dim sExtraInfo As String
        Dim iFeedID As Integer
        Dim dItemDate As Date
        Dim iItemID As Integer
        Dim iCitations As Integer

        If Not File.Exists(sFeedFileNameAndPath) Then Exit Sub

        Dim fs As New StreamReader(sFeedFileNameAndPath)
        sLine = fs.ReadLine

        Dim sw As StreamWriter
        Do Until sLine Is Nothing

            If VB.Len(sLine) > 14 Then
                If VB.Left(sLine, 14) = "<!--itemstart " Then

                    ' Each item is examined when the next header arrives. Before the first header
                    ' the text and date are both empty, so nothing is checked.
                    If sBlogText <> "" Or dItemDate <> Nothing Then
                        If Not bgFeedBanned(iFeedID) Then
                            If InStr(sBlogText, "event that the link above") > 0 Then
                                If InStr(sBlogText, "come with a satisfaction guarantee") > 0 Then
                                    sw = New StreamWriter(sgRSSDataFolder & sgActiveProject & "extra feeds to ban.txt", True, System.Text.Encoding.UTF8)
                                    sw.WriteLine(Format(iFeedID, ""))
                                    sw.Close()
                                    sw = New StreamWriter(sgRSSDataFolder & sgActiveProject & "banned feeds.txt", True, System.Text.Encoding.UTF8)
                                    sw.WriteLine(sBlogText)
                                    sw.Close()
                                Else
                                    sw = New StreamWriter(sgRSSDataFolder & sgActiveProject & "accidentally banned feeds.txt", True, System.Text.Encoding.UTF8)
                                    sw.WriteLine(sBlogText)
                                    sw.Close()
                                End If
                            End If
                        End If
                    End If
                    ' The header line starts the item text, so the phrases are searched for in it
                    ' as well.
                    sBlogText = sLine
                    ExtractDataFromFeedItemHeading(sLine, dItemDate, iItemID, iFeedID, iCitations, False, sExtraInfo)
                Else
                    sBlogText = sBlogText & " " & sLine
                End If
            Else
                sBlogText = sBlogText & " " & sLine
            End If
            sLine = fs.ReadLine
        Loop
        fs.Close()

    End Sub


    ''' <summary>
    ''' Copies each source .xml file to the target folder with tags stripped, renumbering items
    ''' consecutively from igLastFeedItemIDUsed + 1. Items of 100000 characters or more and items of
    ''' banned feeds are dropped and only logged to the debug output. The newest
    ''' iNumberOfMostRecentFilesToIgnore source files are left out.
    ''' </summary>
    Public Sub MakeTagFreeFeedSeriesAndRemoveNonAscii(ByRef sSourceFeedDirectory As String, ByRef sTargetFeedDirectory As String, iNumberOfMostRecentFilesToIgnore As Integer)
        'Goes through the Twitter timeseries folder and creates an equivalent version with no tag headings

        Dim sLine As String
        Dim sItem As String
        Dim sHeaderLine As String
        Dim iFeedID As Integer
        Dim dItemDate As Date
        Dim iItemID As Integer
        Dim iCitations As Integer
        Dim sExtraInfo As String
        Dim sItemDateText As String

        Dim sItemFileNames() As String
        Dim iFileCount As Integer

        Dim iTargetFileCount As Integer
        Dim sTargetItemFileNames() As String
        Dim iLastFileInTargetProcessed As Integer

        If Directory.GetFiles(sSourceFeedDirectory, "*.xml").Length = 0 Then Exit Sub

        If Not Directory.Exists(zPARSEURL.s_Chop(sTargetFeedDirectory)) Then Directory.CreateDirectory(zPARSEURL.s_Chop(sTargetFeedDirectory))

        'Load the item files into a 2 dimensional array but ordered by the path used for generating the order along one dimension
        LoadTimeSeriesFilesIntoOrderedList(sSourceFeedDirectory, sItemFileNames, Nothing, iFileCount)
        'Load the target files but don't order them; also find the last file processed
        LoadTimeSeriesFilesIntoOrderedList(sTargetFeedDirectory, sTargetItemFileNames, Nothing, iTargetFileCount)

        'When we have already processed some files, find the last ones we did.
        'This allows us to start off where we left off
        If iTargetFileCount > 0 Then
            'If we have previously processed some files, find the last item ID loaded...
            SetMostRecentFeedItemID(iTargetFileCount, 0)
        Else
            'No previously processed files found so start by setting the last file processed to 0
            igLastFeedItemIDUsed = 0
        End If

        'Now actually go through and process the remaining files
        Dim iFileIndex As Integer
        ' Each source file without a target file of the same name is processed, so the source
        ' folder may hold only the days not yet processed.
        For iFileIndex = 1 To iFileCount - iNumberOfMostRecentFilesToIgnore
            If File.Exists(sTargetFeedDirectory & sItemFileNames(iFileIndex) & ".xml") Then Continue For
            mdiMain.DefInstance.Text = Format(iFileIndex, "") & "/" & Format(iFileCount, "") & " filtering out unwanted chars"
            Application.DoEvents()
            ' This counts the headers seen in this file. Text before the first header is collected
            ' but discarded when that header arrives.
            iLastFileInTargetProcessed = 0
            If bgFilterNonASCIIFromTimeSeriesFile Then
                FilterNonAsciiOutOfFile(sSourceFeedDirectory & sItemFileNames(iFileIndex) & ".xml", TextProcessing.bgIndexWordsContainingNonUKASCIICharacters)
            End If
            mdiMain.DefInstance.Text = Format(iFileIndex, "") & "/" & Format(iFileCount, "") & " preparing de-tagged text"
            Application.DoEvents()
            Dim fs As New StreamReader(sSourceFeedDirectory & sItemFileNames(iFileIndex) & ".xml")
            ' The target file is overwritten, not appended to. It is written without a byte order
            ' mark, so that readers using FileOpen and LineInput see the first header as it is.
            Dim sw As New StreamWriter(sTargetFeedDirectory & sItemFileNames(iFileIndex) & ".xml", False, New System.Text.UTF8Encoding(False))
            sLine = fs.ReadLine

            Do Until sLine Is Nothing

                If VB.Len(sLine) > 14 Then
                    If VB.Left(sLine, 14) = "<!--itemstart " Then

                        If iLastFileInTargetProcessed > 0 Then
                            'We have processed the first item so process the next header line and results of the last item
                            ExtractDataFromFeedItemHeading(sHeaderLine, dItemDate, iItemID, iFeedID, iCitations, False, sExtraInfo, sItemDateText)
                            If VB.Len(sItem) < 100000 And Not bgFeedBanned(iFeedID) Then
                                ' Items whose text contains this phrase are dropped.
                                If InStr(sItem, "time for the best of the Weblogs") < 1 Then
                                    igLastFeedItemIDUsed += 1
                                    ' The header's original date text is kept rather than
                                    ' reformatted.
                                    sw.WriteLine(s_MakeFeedItemHeading(dItemDate, igLastFeedItemIDUsed, iFeedID, iCitations, sExtraInfo, sItemDateText))
                                    sw.WriteLine(s_StripTagsFromFeedItem(sItem))
                                End If
                            Else
                                Debug.WriteLine(sHeaderLine & Str(VB.Len(sItem)))
                            End If
                        End If
                        iLastFileInTargetProcessed += 1
                        sHeaderLine = sLine
                        sItem = ""
                    Else
                        If sLine <> "" Then
                            sItem = sItem & " " & sLine
                        End If
                    End If
                Else
                    If sLine <> "" Then
                        sItem = sItem & " " & sLine
                    End If
                End If
                sLine = fs.ReadLine
            Loop
            'Deal with final (or only) item
            If iLastFileInTargetProcessed > 0 And (sHeaderLine <> "") Then
                'We have processed the first item so process the next header line and results of the last item
                ExtractDataFromFeedItemHeading(sHeaderLine, dItemDate, iItemID, iFeedID, iCitations, False, sExtraInfo, sItemDateText)
                If VB.Len(sItem) < 100000 And Not bgFeedBanned(iFeedID) Then
                    igLastFeedItemIDUsed += 1
                    ' As for the other items, the header's original date text is kept.
                    sw.WriteLine(s_MakeFeedItemHeading(dItemDate, igLastFeedItemIDUsed, iFeedID, iCitations, sExtraInfo, sItemDateText))
                    sw.WriteLine(s_StripTagsFromFeedItem(sItem))
                Else
                    Debug.WriteLine(sHeaderLine & Str(VB.Len(sItem)))
                End If
            End If

            fs.Close()
            sw.Close()

        Next iFileIndex

    End Sub


    ''' <summary>
    ''' dExpectedDate picks between the day-first and month-first readings. The zero date means the
    ''' field was not found or could not be read.
    ''' </summary>
    Public Function d_DateOfItem(ByRef sItem As String, ByRef dExpectedDate As Date) As Date
        'Given an item in which the item date is contained, extracts the item date and returns it
        'dExpectedDate helps to decide between the US style mm/dd/yyyy and the UK dd/mm/yyyy
        'It tells the function which is more likely.
        Return d_ConvertDateFieldToDate(s_GetDateFieldOfItem(sItem), dExpectedDate)
    End Function

    ''' <summary>
    ''' The expected strings assume a culture whose general date format is dd/MM/yyyy and which
    ''' omits the time at midnight. Results go only to the debug output.
    ''' </summary>
    Public Sub TestConvertDateFieldToDateFunction()
        'Test fuction forr d_ConvertDateFieldToDate

        Dim sDateFormat1 As String = "2007-02-03"
        Dim sDateFormat2 As String = "03/02/2007"

        TestDateFormatFunction(sDateFormat1, sDateFormat2)

        sDateFormat2 = "2007-02-03T17:34-4"
        sDateFormat1 = "03/02/2007"
        TestDateFormatFunction(sDateFormat2, sDateFormat1)

        sDateFormat1 = "Sat, 22 Apr 2006 20:49:43 GMT"
        sDateFormat2 = "22/04/2006"
        TestDateFormatFunction(sDateFormat1, sDateFormat2)

        sDateFormat2 = "Mon, 05 Feb 2007 19:41:09 +0000"
        sDateFormat1 = "05/02/2007"
        TestDateFormatFunction(sDateFormat2, sDateFormat1)

        sDateFormat1 = "Wed 7 Feb 2007"
        sDateFormat2 = "07/02/2007"
        TestDateFormatFunction(sDateFormat1, sDateFormat2)

        sDateFormat2 = "16/02/2007"
        sDateFormat1 = "16/02/2007"
        TestDateFormatFunction(sDateFormat2, sDateFormat1)

        sDateFormat1 = "02-20-2007"
        sDateFormat2 = "20/02/2007"
        TestDateFormatFunction(sDateFormat1, sDateFormat2)

        sDateFormat2 = "2007.02.19"
        sDateFormat1 = "19/02/2007"
        TestDateFormatFunction(sDateFormat2, sDateFormat1)

    End Sub

    Private Sub TestDateFormatFunction(ByRef sInputDate As String, ByRef sFormattedDate As String)
        ' The zero expected date makes the conversion prefer the day-first reading.
        Dim dDate As Date = d_ConvertDateFieldToDate(sInputDate, Date.FromOADate(0))
        Dim sDDMMYYYY As String = Format(dDate, "General date")

        If sDDMMYYYY <> sFormattedDate Then
            Debug.WriteLine("Error! Input: " & sInputDate & " output: " & sDDMMYYYY & " but should have been: " & sFormattedDate)
        Else
            Debug.WriteLine("Fine: " & sInputDate)
        End If
    End Sub

    ''' <summary>
    ''' The zero OLE date (30/12/1899) is the failure value, and the callers here test for it with
    ''' Date.FromOADate(0). Years must be above 1995 and no later than the bound set below. Unless
    ''' bgSplitDataByHour or igSplitDataByMinutes is set, any time in the text is dropped and the
    ''' result is at midnight.
    ''' </summary>
    Public Function d_ConvertDateFieldToDate(ByVal sDateField As String, ByVal dExpectedDate As Date) As Date
        'Given a date string, returns a date value
        'sDateField: the date string
        'dExpectedDate is a date (ignored if 0) that determines whether US or UK orders of months and days are predicted
        'dExpectedDate is normally the date of the document that the date was taken from, or the date the date file added to the system
        'can, optionally,  include a time; if this is not available or date includes no time it is given time 00:00:00
        'It tells the function which is more likely.
        'If one of the 2 components cannot be established, month or day, then that test will fail use whatever else seems likeliest
        'Return 0 if cannot get date from string - no date element expected - dates must start with
        ' a number between 1990 and next year

        Dim iI As Integer
        Dim iFormat As Integer
        Dim iFirstDashPosition As Integer
        Dim iSecondDashPosition As Integer
        Dim iDay As Integer
        Dim iMonth As Integer
        Dim iYear As Integer
        Dim iHour As Integer
        Dim iMinutes As Integer
        Dim iCharacterPosition As Integer
        Dim dAmericanDate As Date = Date.FromOADate(0)
        Dim dBritishDate As Date = Date.FromOADate(0)
        Dim iNextYear As Integer

        Dim sItemDateText As String
        Dim sMonth As String

        ' The upper bound for years is 2050, or next year once the current year passes 2050.
        iNextYear = 2050
        If Now.Year > iNextYear Then iNextYear = Now.Year + 1

        d_ConvertDateFieldToDate = Date.FromOADate(0) 'This is an error value

        'Replace carriage returns and linefeeds with spaces
        If InStr(sDateField, vbCrLf) > 0 Then sDateField = Replace(sDateField, vbCrLf, " ")
        If InStr(sDateField, vbCr) > 0 Then sDateField = Replace(sDateField, vbCr, " ")
        If InStr(sDateField, vbLf) > 0 Then sDateField = Replace(sDateField, vbLf, " ")
        If InStr(sDateField, vbTab) > 0 Then sDateField = Replace(sDateField, vbTab, " ")
        If InStr(sDateField, "    ") > 0 Then sDateField = Replace(sDateField, "    ", " ")
        If InStr(sDateField, "   ") > 0 Then sDateField = Replace(sDateField, "   ", " ")
        If InStr(sDateField, "  ") > 0 Then sDateField = Replace(sDateField, "  ", " ")

        ' Strings under 9 characters after whitespace clean-up return the zero date.
        If VB.Len(sDateField) < 9 Then
            Exit Function
        End If

        If VB.Left(sDateField, 1) = " " Then sDateField = VB.Mid(sDateField, 2)

        ' Dots and slashes become dashes, so "03/02/2007" and "2007.02.19" both reach the
        ' dash-based parsing below.
        If InStr(sDateField, ".") > 0 Then sDateField = Replace(sDateField, ".", "-")
        If InStr(sDateField, "/") > 0 Then sDateField = Replace(sDateField, "/", "-")

        'Strip minutes by the hour if required
        sItemDateText = sDateField
        If bgSplitDataByHour OrElse igSplitDataByMinutes > 0 Then
            ' The hour is the two characters before the first ":" and the minutes are the two
            ' after it. With igSplitDataByMinutes = 15, "17:34" becomes 17:30; with
            ' bgSplitDataByHour alone it becomes 17:00. Seconds are always dropped.
            iCharacterPosition = sItemDateText.IndexOf(":")
            If iCharacterPosition > 2 Then
                sItemDateText = sItemDateText.Substring(iCharacterPosition - 2)
                If sItemDateText.Length > 5 Then
                    iHour = Val(sItemDateText.Substring(0, 2))
                    If igSplitDataByMinutes > 0 Then
                        iMinutes = Val(sItemDateText.Substring(3, 2))
                        If igSplitDataByMinutes > 1 Then
                            iMinutes = iMinutes - (iMinutes Mod igSplitDataByMinutes)
                        End If
                    End If
                End If
            End If
        End If
        ' A time of exactly 00:00 adds no time text, which gives the same midnight result.
        If iHour > 0 Or iMinutes > 0 Then
            sItemDateText = " " & Format(iHour, "00") & ":" & Format(iMinutes, "00") & ":00"
        Else
            sItemDateText = ""
        End If

        'Now convert the text into an american or british date - whatever is likeliest
        If InStr(sDateField, ", ") = 4 Then
            'This format if something like Mon, 05 Feb 2007 19:41:09 +0000 or Sat, 22 Apr 2006 20:49:43 GMT
            'The only way to handle this is to get the position of the next space and extract 11 chars terminating in it
            iI = InStr(15, sDateField, " ")
            If iI > 0 Then
                sDateField = VB.Mid(sDateField, iI - 11, 11)
            Else
                sDateField = VB.Right(sDateField, 11)
            End If
            iFormat = 1
        ElseIf InStr(sDateField, " ") = 4 Then
            'This format is something like Mon Feb 12 2007 12:43:12 GMT+0100 or perh,aps Mon Feb 12 2007
            Select Case VB.Left(sDateField, 3)
                Case "Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun"
                    iI = InStr(15, sDateField, " ")
                    If iI > 0 Then
                        sDateField = VB.Mid(sDateField, iI - 11, 11)
                    Else
                        sDateField = VB.Right(sDateField, 11)
                    End If

                    iFormat = 1
            End Select
        End If

        If iFormat = 0 Then
            'Now look for yyyy-mm-dd format
            If InStr(sDateField, "-") = 5 Then
                If VB.Mid(sDateField, 8, 1) = "-" Then iFormat = 2
            End If
        End If

        If iFormat = 0 Then
            'Now look for dd-mmm-yyyy  format
            If InStr(sDateField, "-") = 3 Then
                If VB.Mid(sDateField, 6, 1) = "-" Then iFormat = 3
            End If
        End If

        Select Case iFormat
            Case 1
                'This format if in this form:
                'Tue, 11 Nov 2008 08:52:00 GMT-08:00

                'Extract relevant data
                iDay = Val(VB.Mid(sDateField, 1, 2))
                sMonth = LCase(VB.Mid(sDateField, 4, 3))
                iYear = Val(VB.Mid(sDateField, 8, 4))
                ' Day, month name and year are read at offsets 1, 4 and 8 of the window. An
                ' unknown month name, or a day or year out of range, leaves sMonth empty. This
                ' format then falls through to the final checks with month 0 and returns the zero
                ' date.
                If iYear > 1995 And iYear <= iNextYear And iDay >= 1 And iDay <= 31 Then
                    'Now convert the month to a month number in a string - must test earlier date and revert
                    Select Case sMonth
                        Case "jan"
                            sMonth = "1"
                        Case "feb"
                            sMonth = "2"
                        Case "mar"
                            sMonth = "3"
                        Case "apr"
                            sMonth = "4"
                        Case "may"
                            sMonth = "5"
                        Case "jun"
                            sMonth = "6"
                        Case "jul"
                            sMonth = "7"
                        Case "aug"
                            sMonth = "8"
                        Case "sep"
                            sMonth = "9"
                        Case "oct"
                            sMonth = "10"
                        Case "nov"
                            sMonth = "11"
                        Case "dec"
                            sMonth = "12"
                        Case Else
                            sMonth = ""
                    End Select
                Else
                    'Force the month to be invalid
                    sMonth = ""
                End If
                ' Year and month splitting force the day (and, for years, the month) to 1 before
                ' the date is built, so every item of a month or year maps to the same date.
                If bgSplitByYear Then
                    sMonth = "1"
                    iDay = 1
                End If
                If bgSplitByMonth Then
                    iDay = 1
                End If

                If sMonth <> "" Then
                    Try
                        ' CDate reads this day/month/year text in the current culture's order. A
                        ' conversion failure is swallowed and leaves the zero date.
                        d_ConvertDateFieldToDate = CDate(Format(iDay, "") & "/" & sMonth & "/" & Format(iYear, "") & sItemDateText)
                    Catch
                    End Try
                    Exit Function
                End If
            Case Else
                '2:  see if it is of the form  '2007-02-12T17:34:04Z' yyyy-mm-ddThh:nn:ss
                '3:  see if it is of the form  '12-Feb-2012 18:02:50'
                iFirstDashPosition = sDateField.IndexOf("-")
                ' Substring throws when the text is too short. The catch keeps whichever fields
                ' were already set, and a zero field then fails the range checks below.
                Try
                    If iFirstDashPosition > 0 Then
                        iSecondDashPosition = sDateField.IndexOf("-", iFirstDashPosition + 1)
                        If iSecondDashPosition > 0 Then
                            iMonth = Val(sDateField.Substring(iFirstDashPosition + 1, iSecondDashPosition - iFirstDashPosition - 1))
                            ' A month name, as in "12-Feb-2012", gives Val 0 and is looked up instead.
                            If iMonth = 0 Then iMonth = twitterMonitor.i_ConvertMonthNameToNumber(VB.Left(sDateField.Substring(iFirstDashPosition + 1, iSecondDashPosition - iFirstDashPosition - 1), 3))
                            If iFirstDashPosition = 4 Then
                                iYear = Val(sDateField.Substring(0, iFirstDashPosition))
                                iDay = Val(VB.Mid(sDateField, iSecondDashPosition + 2, 2))
                            Else
                                iDay = Val(sDateField.Substring(0, iFirstDashPosition))
                                iYear = Val(sDateField.Substring(iSecondDashPosition + 1, 4))
                            End If
                        Else
                            'This is not the wanted date format - no second dash
                        End If
                    Else
                        'This is not the wanted date format - no firsdt dash
                    End If
                    If bgSplitByYear Then
                        iMonth = 1
                        iDay = 1
                    End If
                    If bgSplitByMonth Then
                        iDay = 1
                    End If
                Catch ex As Exception
                End Try
        End Select

        Try
            ' Both readings are tried, and the second swaps the roles of the two fields. So
            ' "02-20-2007" (day 2, month 20) fails the first check and passes only the second.
            ' Both strings go through CDate under the current culture.
            If iYear > 1995 And iYear <= iNextYear And iDay >= 1 And iDay <= 31 And iMonth >= 1 And iMonth <= 12 Then
                dBritishDate = CDate(Format(iDay, "") & "/" & Format(iMonth, "") & "/" & Format(iYear, "") & sItemDateText)
            End If
            If iYear > 1995 And iYear <= iNextYear And iMonth >= 1 And iMonth <= 31 And iDay >= 1 And iDay <= 12 Then
                dAmericanDate = CDate(Format(iMonth, "") & "/" & Format(iDay, "") & "/" & Format(iYear, "") & sItemDateText)
            End If
        Catch

        End Try

        ' With no expected date, the first reading wins whenever it is valid. Otherwise the
        ' reading nearer the expected date wins, with ties going to the first. A failed reading is
        ' the 1899 zero date, so it loses to any valid date after 1995.
        If dExpectedDate = Date.FromOADate(0) Then
            If dBritishDate <> Date.FromOADate(0) Then
                d_ConvertDateFieldToDate = dBritishDate
            Else
                d_ConvertDateFieldToDate = dAmericanDate
            End If
        Else
            If Math.Abs(dBritishDate.ToOADate - dExpectedDate.ToOADate) <= Math.Abs(dAmericanDate.ToOADate - dExpectedDate.ToOADate) Then
                d_ConvertDateFieldToDate = dBritishDate
            Else
                d_ConvertDateFieldToDate = dAmericanDate
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the raw date text of the first source found, tried in this order: item header,
    ''' pubDate, dc:date, posted_date, creationDate, datePosted, updated, created, issued,
    ''' published. Returns "" when none is found.
    ''' </summary>
    Private Function s_GetDateFieldOfItem(ByRef sItem As String) As String
        'Given an item in which the item date is contained, extracts the item date and returns it

        Dim iStart As Integer
        Dim iEnd As Integer

        iStart = InStr(sItem, "<!--itemstart ")
        If iStart > 0 Then
            ' The search mixes 1-based InStr positions with 0-based IndexOf indexes. Skipping the
            ' item ID and feed ID this way leaves the returned text starting with the space before
            ' the date. For example, "<!--itemstart 31057 700 31/05/2013 00:49:02-->" gives "
            ' 31/05/2013 00:49:02". d_ConvertDateFieldToDate drops that one leading space.
            iStart = sItem.IndexOf(" ", iStart + 14)
            If iStart > 0 Then
                iStart = sItem.IndexOf(" ", iStart + 1)
                If iStart > 0 Then
                    iEnd = InStr(iStart + 1, sItem, "-->")
                    If iEnd > 0 Then
                        Return Mid(sItem, iStart + 1, iEnd - iStart - 1)
                    End If
                End If
            End If
        End If

        iStart = InStr(sItem, "<pubDate>")
        If iStart > 0 Then
            iEnd = InStr(iStart + 9, sItem, "</pubDate>")
            If iEnd > 0 Then
                Return Mid(sItem, iStart + 9, iEnd - iStart - 9)
            End If
        End If

        iStart = InStr(sItem, "<dc:date>")
        If iStart > 0 Then
            If iStart + 26 < Len(sItem) Then
                iEnd = InStr(iStart + 9, sItem, "</dc:date>")
                If iEnd > 0 Then
                    Return Mid(sItem, iStart + 9, iEnd - iStart - 9)
                End If
            End If
        End If
        iStart = InStr(sItem, "posted_date>")
        If iStart > 0 Then
            If iStart + 22 < Len(sItem) Then
                iEnd = InStr(iStart + 12, sItem, "</")
                If iEnd > 0 Then
                    Return Mid(sItem, iStart + 12, iEnd - iStart - 12)
                End If
            End If
        End If
        iStart = InStr(sItem, "creationDate>")
        If iStart > 0 Then
            If iStart + 24 < Len(sItem) Then
                iEnd = InStr(iStart + 13, sItem, "</")
                If iEnd > 0 Then
                    Return Mid(sItem, iStart + 13, iEnd - iStart - 12)
                End If
            End If
        End If
        iStart = InStr(sItem, "<datePosted>")
        If iStart > 0 Then
            If iStart + 30 < Len(sItem) Then
                iEnd = InStr(iStart + 13, sItem, "</datePosted>")
                If iEnd > 0 Then
                    Return Mid(sItem, iStart + 12, iEnd - iStart - 12)
                End If
            End If
        End If
        ' The updated tag may carry attributes, so its text starts after the tag's first ">".
        ' Values of 4 characters or fewer are skipped here and for created, issued and published.
        iStart = InStr(sItem, "<updated ")
        If iStart = 0 Then iStart = InStr(sItem, "<updated>")
        If iStart > 0 Then
            iStart = InStr(iStart + 8, sItem, ">")
            If iStart > 0 Then
                iEnd = InStr(iStart + 8, sItem, "</updated>")
                If iEnd - iStart - 1 > 4 Then
                    If iEnd > 0 Then
                        Return Mid(sItem, iStart + 1, iEnd - iStart - 1)
                    End If
                End If
            End If
        End If

        iStart = InStr(sItem, "<created>")
        If iStart > 0 Then
            iEnd = InStr(iStart + 9, sItem, "</created>")
            If iEnd > 0 Then
                If iEnd - iStart - 9 > 4 Then
                    Return Mid(sItem, iStart + 9, iEnd - iStart - 9)
                End If
            End If
        End If
        iStart = InStr(sItem, "<issued>")
        If iStart > 0 Then
            iEnd = InStr(iStart + 8, sItem, "</issued>")
            If iEnd > 0 Then
                If iEnd - iStart - 8 > 4 Then
                    Return Mid(sItem, iStart + 8, iEnd - iStart - 8)
                End If
            End If
        End If
        iStart = InStr(sItem, "<published>")
        If iStart > 0 Then
            If iStart + 29 < Len(sItem) Then
                iEnd = InStr(iStart + 12, sItem, "</published>")
                If iEnd > 0 Then
                    If iEnd - iStart - 11 > 4 Then
                        Return Mid(sItem, iStart + 11, iEnd - iStart - 11)
                    End If
                End If
            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Writes one date distribution report for each .xml file in sgTimeSeriesDirectory to the
    ''' project's reports folder. Each report is named after its source file with ".datedistr.txt"
    ''' added after ".xml". The name array holds up to 2000 files.
    ''' </summary>
    Public Sub CalculateDistributionOfFeedsForEachDay()
        Dim asItemFileNames(2000) As String
        Dim sItemFilename As String
        Dim iFileIndex As Integer
        Dim iFileCount As Integer

        sItemFilename = Dir(sgTimeSeriesDirectory & "*.xml")
        ' Dir with a pattern starts the listing, and Dir() with no argument continues it until it
        ' returns "".
        Do Until sItemFilename = ""
            iFileCount += 1
            asItemFileNames(iFileCount) = sItemFilename
            sItemFilename = Dir()
        Loop

        For iFileIndex = 1 To iFileCount
            mdiMain.DefInstance.Text = "Checking item dates " & Str(iFileIndex) & "/" & Format(iFileCount, "") &
                           ": " & asItemFileNames(iFileIndex)
            Application.DoEvents()
            CheckDatesOfAllItemsInFeed(sgTimeSeriesDirectory & asItemFileNames(iFileIndex),
                                       sgRSSDataFolder & sgActiveProject & "reports\" & asItemFileNames(iFileIndex) & ".datedistr.txt")
        Next iFileIndex

    End Sub

    ''' <summary>
    ''' Keeps the answer to the undated-item prompt for the rest of the session. Once the answer is
    ''' Cancel, the prompt is not shown again.
    ''' </summary>
    Private bgDateNotGotLookUp As Integer
    ''' <summary>
    ''' Writes a tab-separated report: a header line, the count of items with no readable date, then
    ''' one line per distinct date with its item count.
    ''' </summary>
    Public Sub CheckDatesOfAllItemsInFeed(ByRef sFeedFileName As String, ByRef sTargetFileName As String)
        '1. Scans through a feed file and identifies the distribution of item dates; for each unique date, counts how many items come
        'from that date
        '2. Creates a file that shows how many feeds come from which date

        Dim asDateDistribution(50000) As String
        Dim aiDateCount(50000) As Integer
        Dim aiSecondDateCount(50000) As Integer
        Dim aiDateLineIndex(50000) As Integer
        Dim sTextItemDate As String
        Dim iI As Integer
        Dim iNullDateCount As Integer
        Dim iDateVariableCount As Integer
        Dim sItem As String
        Dim dActualDateOfItem As Date
        Dim dExpectedDate As Date = d_GetDateFromFileName(sFeedFileName)
        Dim swOutput As StreamWriter

        ' Headers are left out of the returned items, so dates come from tags inside the item text
        ' rather than from the header. The file name's date settles the day/month order.
        sItem = s_GetNextFeedItem(sFeedFileName, False, True)
        Do Until sItem = ""
            dActualDateOfItem = d_DateOfItem(sItem, dExpectedDate)
            If dActualDateOfItem = Date.FromOADate(0) Then
                'Here we could not find the date - presumably because there is no date in the item - count these specially
                iNullDateCount += 1
                'Stop everyu time there is an undate-able time
                If bgDateNotGotLookUp <> MsgBoxResult.Cancel Then
                    ' Only undated items containing "2007" raise the prompt. Yes ends the scan
                    ' without writing the report.
                    If InStr(sItem, "2007") > 0 Then
                        bgDateNotGotLookUp = MsgBox("Could not find date of item below. Finish operation? (Yes aborts; Cancel continues without messages)" & vbCrLf & vbCrLf & sItem, MsgBoxStyle.YesNoCancel)
                        If bgDateNotGotLookUp = MsgBoxResult.Yes Then Exit Sub
                    End If
                End If
            Else
                'Here the item date was gotten
                'What we want to do is:
                '1. Record newly encountered dates in a list of possible dates
                '2. Count these and add the count to a count enumeration of the found date (an integer array)
                If iDateVariableCount < 50000 Then
                    'Get the position in the Trie of this date, RTH,
                    'And record the first instance and increment the counter, whatever
                    sTextItemDate = Format(dActualDateOfItem, "yyyy.M.d")
                    ' Dates are keyed as yyyy.M.d text, such as 2007.2.3, so all items of a day
                    ' share one entry whatever their time. Lookups happen only while
                    ' iDateVariableCount is below 50000, the size of the arrays.
                    Call Trie.i_GetTriePositionForStringAndRecordCount(sTextItemDate, 1, asDateDistribution, aiDateCount, aiSecondDateCount, aiDateLineIndex, iDateVariableCount)
                End If
            End If
            sItem = s_GetNextFeedItem(sFeedFileName, False, True)
        Loop

        swOutput = New StreamWriter(sTargetFileName, False, System.Text.Encoding.UTF8)
        swOutput.WriteLine("Date" & vbTab & "#Items")
        swOutput.WriteLine("Unknown" & vbTab & Format(iNullDateCount, ""))

        For iI = 1 To iDateVariableCount
            swOutput.WriteLine(asDateDistribution(iI) & vbTab & Format(aiDateCount(iI), ""))
        Next iI

        swOutput.Close()

        If iDateVariableCount >= 49999 Then
            MsgBox("Too many different dates! Over 50000!")
        End If

    End Sub

    Dim swgCopyFileWriter As StreamWriter
    ''' <summary>
    ''' Each source file is moved or deleted right after its items are copied, so a later run does
    ''' not read it again. A failed move or delete asks the user, and Cancel ends the program.
    ''' sFolderToMoveProcessedFilesTo is joined directly to the file name, so it needs a trailing
    ''' separator.
    ''' </summary>
    Public Sub CopyAllRSSItemsInFolderToNewFolderWithFilesWithCorrectDateAndDeleteOriginals(ByRef sSourceTimeSeriesFolder As String,
                                                                                ByRef sTargetTimeSeriesFolder As String, ByRef iDaysBeforeFileToInclude As Integer,
                                                                                ByRef iDaysAfterFileToInclude As Integer,
                                                                                Optional ByRef sFolderToMoveProcessedFilesTo As String = "")
        'Scans through all the files in a timeseries directory, and reposits each item to a file named by the item's date
        'If some files already exist in the target directory, it adds new items to the correct existing files wherever possible
        'Original files are then moved to sFolderToMoveProcessedFilesTo or deleted

        Dim sSourceFeedFile As String
        Dim sSourceFileName As String
        Dim iFileProcessed As Integer

        ' A missing source folder is created, which then yields no files.
        If Not Directory.Exists(sSourceTimeSeriesFolder) Then Directory.CreateDirectory(sSourceTimeSeriesFolder)

        Dim sFeedFilenames() As String = Directory.GetFiles(sSourceTimeSeriesFolder, "*.xml")
        For Each sSourceFeedFile In sFeedFilenames
            iFileProcessed += 1
            'Work out the file name out of the full path and name
            sSourceFileName = s_GetFileNameOfFile(sSourceFeedFile)
            mdiMain.DefInstance.Text = "Date sorting" & Str(iFileProcessed) & "/" & Format(sFeedFilenames.Length, "") & ": " & sSourceFileName
            Application.DoEvents()
            CopyRSSItemsInFileToFilesWithCorrectDate(sSourceFeedFile, sTargetTimeSeriesFolder, iDaysBeforeFileToInclude, iDaysAfterFileToInclude)
            Try
                If sFolderToMoveProcessedFilesTo <> "" Then
                    Rename(sSourceFeedFile, sFolderToMoveProcessedFilesTo & sSourceFileName)
                Else
                    File.Delete(sSourceFeedFile)
                End If
            Catch ex As Exception
                If MsgBox("Error moving/deleting " & sSourceFileName & " from/to " & sSourceTimeSeriesFolder & vbCrLf & sFolderToMoveProcessedFilesTo & vbCrLf & ex.Message,
                          MsgBoxStyle.OkCancel, "CopyAllRSSItemsInFolderToFilesWithCorrectDate") = MsgBoxResult.Cancel Then
                    End
                End If
            End Try
        Next sSourceFeedFile

    End Sub

    ''' <summary>
    ''' Items are appended, so existing date files keep their content. File names come from the item
    ''' date without zero padding: 2001.5.3.xml by day, 2001.5.1.xml with bgSplitByMonth and
    ''' 2001.1.1.xml with bgSplitByYear. Each item is written as read: its header line, then its
    ''' text lines, which is the layout MakeTagFreeFeedSeriesAndRemoveNonAscii reads.
    ''' </summary>
    Public Sub CopyRSSItemsInFileToFilesWithCorrectDate(ByRef sSourceTimeSeriesFile As String, ByRef sTargetTimeSeriesFolder As String, ByRef iDaysBeforeFileToInclude As Integer, ByRef iDaysAfterFileToInclude As Integer)
        'Passed a single time series file, puts the items in the right place by date
        'So all items having the same date go into a single (new if necessary) file with that date as the file name; so
        'there is never more than 1 file containing the feed for the same day, see also CopyAllRSSItemsInFolderToFilesWithCorrectDate
        'The file name is the date as yyyy.mm.dd
        'iDaysBeforeFileToInclude is the number of days before the file in the number of which to include items from it in the proper date file:
        'Normal value is 1. For example, if the source file number is 1997.02.01, items after 00:00h 1996.02.01 will be included in that file; the
        'precise hour of the day is not relevant.
        'iDaysAfterFileToInclude has the same function for items after the date of the file. For the time being, this is always set to 0.

        Dim sItem As String
        Dim dExpectedDate As Date
        Dim dActualDateOfItem As Date
        Dim dDateOfPreviousItem As Date
        Dim sFileDate As String

        dExpectedDate = d_GetDateFromFileName(sSourceTimeSeriesFile)

        sItem = s_GetNextFeedItem(sSourceTimeSeriesFile, True)
        Do Until sItem = ""
            dActualDateOfItem = d_DateOfItem(sItem, dExpectedDate)
            ' An item with no readable date is filed under the source file's date. With
            ' bgIndexAllTweets every item is then copied. Otherwise only items from
            ' iDaysBeforeFileToInclude days before to iDaysAfterFileToInclude days after the file
            ' date are copied.
            If dActualDateOfItem = Date.FromOADate(0) Then
                'Here the date could not be obtained in a conventional way, so we assume it originated from the same file
                'and is therefore around the right date. We stick it in the right file rather than lose it
                dActualDateOfItem = dExpectedDate
            End If
            'Now check the date is within range - copy only the appropriate day items here - immediate after item for a simple day sort -
            ' a couple of days or a week or so for a checking operation that would flag up any incorrectly out of sequence items
            If bgIndexAllTweets OrElse (dActualDateOfItem <= Date.FromOADate(dExpectedDate.ToOADate + iDaysAfterFileToInclude) AndAlso dActualDateOfItem >= Date.FromOADate(dExpectedDate.ToOADate - iDaysBeforeFileToInclude)) Then
                'Here we should copy the item into the correct file
                '...did we last copy it into the same file date - if so don't open a new file if big performance cost
                'So start by working out the correct file date
                If dActualDateOfItem <> dDateOfPreviousItem Then
                    'Here we are starting or continuing a new source file and target file date so we need to close the old and open the new stream writer target
                    'file for this operation
                    'Close the old file if there is one
                    If dDateOfPreviousItem <> Nothing Then
                        FileClose(2)
                    End If

                    'Then open a new one with the correct date
                    If bgSplitByYear Then
                        sFileDate = Format(dActualDateOfItem, "yyyy") & ".1.1" 'This stops splitting by month and insists on yyyy.1.1
                    Else
                        If bgSplitByMonth Then
                            sFileDate = Format(dActualDateOfItem, "yyyy.M") & ".1" 'This stops splitting by the day of the month and insists on e.g. 2001.5.1
                        Else
                            sFileDate = Format(dActualDateOfItem, "yyyy.M.d")
                        End If
                    End If
                    ' Hour splitting adds the item's time, as in 2001.5.3.17.30.xml. Without hour
                    ' or minute splitting, d_ConvertDateFieldToDate leaves every time at midnight.
                    If bgSplitDataByHour Then sFileDate = sFileDate & "." & Format(dActualDateOfItem, "HH.mm")
                    ' The writer is module-level and may still be open from an earlier call, so it
                    ' is closed before the next file is opened.
                    If swgCopyFileWriter IsNot Nothing Then
                        'If the file is already open, close it
                        swgCopyFileWriter.Close()
                        Application.DoEvents()
                    End If
                    'Then open the new one with the correct date
                    swgCopyFileWriter = New StreamWriter(sTargetTimeSeriesFolder & "\" & sFileDate & ".xml", True, System.Text.Encoding.UTF8)
                    ' The writer is switched only when an item's date and time differ from the
                    ' previous item's, so consecutive items of one date share one open file.
                    dDateOfPreviousItem = dActualDateOfItem
                End If
                'Now add the item into the file
                swgCopyFileWriter.WriteLine(sItem)
            End If
            sItem = s_GetNextFeedItem(sSourceTimeSeriesFile, True)
        Loop


        If dDateOfPreviousItem <> Nothing Then
            If swgCopyFileWriter IsNot Nothing Then
                swgCopyFileWriter.Close()
                swgCopyFileWriter = Nothing
            End If
        End If
        Exit Sub
CopyAllRSSItemsToFileWithCorrectDateR_error:
        MsgBox("Error in copying files to correct date!" & vbCrLf & vbCrLf & Err.Description, , "CopyAllRSSItemsToFileWithCorrectDate")
        Resume Next

    End Sub

    ''' <summary>
    ''' "2007.08.03.xml" becomes "2007/08/03" before CDate, and "2007.2.3.17.30.xml" becomes
    ''' "2007/2/3 17:30". The name must end in a four-character extension such as ".xml". An
    ''' unreadable name shows a message and gives the current time.
    ''' </summary>
    Public Function d_GetDateFromFileName(ByRef sFileName As String) As Date
        'Given a item list file name, this will return a date which is correct for the last item in that list
        'Good file name example: feed 2214/2007.08.03.xml - returns 03/08/2007
        'It can also add the time after the zero date if appropriate:  2010.04.12 08/29.xml should work

        Dim iTimeStartPosition As Integer
        Dim sTimeText As String
        Dim sFileNameNoDirectoryPath As String

        sFileNameNoDirectoryPath = s_GetFileNameOfFile(sFileName)
        sFileNameNoDirectoryPath = VB.Left(sFileNameNoDirectoryPath, Len(sFileNameNoDirectoryPath) - 4)
        sFileNameNoDirectoryPath = VB.Replace(sFileNameNoDirectoryPath, ".", "/")

        If sFileNameNoDirectoryPath.Length > 7 Then
            ' A "/" at index 8 or later starts the time, and any further "/" become ":". In
            ' "2007/08/03/17/30" the slash at index 10 gives "2007/08/03 17:30". A plain
            ' "2007/2/3" has no slash from index 8 on, so it gets no time.
            iTimeStartPosition = sFileNameNoDirectoryPath.IndexOf("/", 8)
            If iTimeStartPosition > 0 Then
                sTimeText = sFileNameNoDirectoryPath.Substring(iTimeStartPosition + 1)
                sFileNameNoDirectoryPath = sFileNameNoDirectoryPath.Substring(0, iTimeStartPosition) & " " & sTimeText.Replace("/", ":")
            End If
        End If

        Try
            d_GetDateFromFileName = CDate(sFileNameNoDirectoryPath)
        Catch ex As Exception
            MsgBox("Cannot work out date of file" & vbCrLf & sFileName & vbCrLf & vbCrLf & "Assuming that the date is today instead. If this is wrong, close Mozdeh and try again after renaming or deleting this file.",
                   MsgBoxStyle.OkOnly, "Mozdeh internal file processing error.")
            d_GetDateFromFileName = Now
        End Try

    End Function

    ''' <summary>
    ''' This state belongs to s_GetNextFeedItem and is kept apart from the sequential-access reader.
    ''' It holds one open file and the header line that ended the last item returned.
    ''' </summary>
    Private sgLastFastFeedGottenFile As String
    Private sgLastFastFeedGottenLine As String
    Private fsgNextFeedItemStream As System.IO.StreamReader
    ''' <summary>
    ''' The first line of the file is taken as the first item's header. With bIgnoreHeader, headers
    ''' are left out of the returned text. Once the last item has been returned, the next call
    ''' returns "" and closes the file, and a call after that starts the same file again from the
    ''' top. Passing "" (or any missing file) closes the current file and clears the state. An error
    ''' shows a message and returns Nothing.
    ''' </summary>
    Public Function s_GetNextFeedItem(ByRef sFeedFileNameAndPath As String, Optional ByRef bUseCRLF As Boolean = False, Optional ByRef bIgnoreHeader As Boolean = False) As String
        'Given a file containing RSS items, returns the next item.
        'Set the file name at least once, then passing "" as the file name is allowed given other rules
        'used to clear the storage; or a different file can be used successively to crete a new one
        'or to convert items on the fly
        'sFeedFileNameAndPath: the file to read from
        'bUseCRLF:  used to set how the separator between item lines is dealt with; normally false which means that items are read on one line with a space - the default
        '   -if true they are read on mutiple lines with CRLF end of line characters
        'bIgnoreHeader: used to set how the header line(s) are dealt with; if bIgnoreHeader is true, ignore the headers
        Dim sCRLFOrSpace As String
        Dim sSingleLine As String

        On Error GoTo L0

        If bUseCRLF Then
            sCRLFOrSpace = vbCrLf
        Else
            sCRLFOrSpace = " "
        End If

        If sgLastFastFeedGottenFile <> sFeedFileNameAndPath Then
            'If we are dealing with a new file
            If sgLastFastFeedGottenFile <> "" Then
                'Close the currently open file unless it's a null file opening
                fsgNextFeedItemStream.Close()
            End If

            If Not File.Exists(sFeedFileNameAndPath) Then
                'The intention is to open a file, but this one does not exist
                'so no action is taken
                sgLastFastFeedGottenFile = ""
                Return ""
            Else
                'The file exists
                fsgNextFeedItemStream = New StreamReader(sFeedFileNameAndPath)
                sgLastFastFeedGottenFile = sFeedFileNameAndPath
                'Get the first header line and if bIgnoreHeader is set ignore it
                sSingleLine = fsgNextFeedItemStream.ReadLine
                If sSingleLine IsNot Nothing Then
                    'So the file is not empty and is therefore in the correct format
                    If bIgnoreHeader Then
                        ' The header is replaced by a space, so the first item's text begins with
                        ' that space.
                        sSingleLine = " "
                    End If
                Else
                    'The file is empty; not much point in continuing so just close the file down and return nothing
                    'Puts the variables into a state where reading from the file next time will return "" by default
                    fsgNextFeedItemStream.Close()
                    sgLastFastFeedGottenFile = ""
                    Return ""
                End If
            End If 'if no previosuly opened file, or a previously opened file, and a new file is ready to be used
        Else
            'If there is a feed line already in memory, return it instead of the first item
            If Not bIgnoreHeader Then
                ' The header held from the last call begins this item. With bIgnoreHeader it is
                ' dropped.
                sSingleLine = sgLastFastFeedGottenLine
            End If
            'Else the first header line read from the file has already been ignored
        End If
        'If we arrive here, we are ready to read the next line. We obviously have a file which is active

        'Get the next line from the disk which we expect to read from the file next time for the next line of the item
        sgLastFastFeedGottenLine = fsgNextFeedItemStream.ReadLine
        'If we are not at the end of the active file
        Do Until sgLastFastFeedGottenLine Is Nothing
            If VB.Len(sgLastFastFeedGottenLine) > 14 Then
                If VB.Left(sgLastFastFeedGottenLine, 14) = "<!--itemstart " Then
                    'If the line is a header line,
                    'We must be at the beginning of the next item
                    Return sSingleLine
                Else
                    'The next line is not (supposed to be) a header line and is therefore part of the current feed item
                    sSingleLine = sSingleLine & sCRLFOrSpace & sgLastFastFeedGottenLine
                End If
            Else
                'The next line is not a header line and is therefore part of the current feed item
                sSingleLine = sSingleLine & sCRLFOrSpace & sgLastFastFeedGottenLine
            End If
            'Read the next line
            sgLastFastFeedGottenLine = fsgNextFeedItemStream.ReadLine
        Loop

        'If we arrive here we could not obtain another valid line.
        'If feed item was being read meantime, keep it for a while but make sure it isn't added again and again
        'just in case by CLEARING THE VALUE OF sgLastFastFeedGottenLine
        sgLastFastFeedGottenLine = ""
        'If we got something, return it now as the next line; next time we will return nothing
        If sSingleLine IsNot Nothing Then
            ' The held line was cleared above, so the call after this one finds no text, closes
            ' the file and returns "".
            If sSingleLine.Length > 0 Then Return sSingleLine
        End If
        'If we reach here, we have not got an item right until the end of the file
        'eg because the final item has no header; or is badly formatted. The file is active in all cases
        'however and needs closed down to allow further access to the same file by other scripts
        fsgNextFeedItemStream.Close()
        sgLastFastFeedGottenFile = ""
        Return ""
L0:
        MsgBox("Error reading " & sFeedFileNameAndPath & "! Please close program and start again!" & vbCrLf & vbCrLf & Err.Description, , "modSingleFeedAnalysis.sFeedFileNameAndPath")
    End Function

    ''' <summary>
    ''' With iOutOf &gt; 0, the title shows the count and percentage and the progress bar is set;
    ''' for example, 3 of 8 gives "3/8 37.5%". A value outside 0 to iOutOf makes the bar assignment
    ''' throw, which is ignored. Otherwise only sText is shown.
    ''' </summary>
    Public Sub LookBusyAgain(ByRef sText As String, ByRef frmSearchMain As frmSearch, Optional ByVal iNumber As Integer = 0, Optional ByVal iOutOf As Integer = 0)
        'iOutOf set as 0 as default means just put the text in the title bar.
        'iNumber means that the text is generated form the number, the previous text ignored
        'if iOutOf > 0 then = how many things the each group has

        If iOutOf > 0 Then
            Try
                frmSearchMain.Text = iNumber & "/" & iOutOf & " " & Format((iNumber / iOutOf), "0.0%")
            Catch
                frmSearchMain.Text = iNumber & "/" & iOutOf
            End Try
        Else
            frmSearchMain.Text = sText
        End If

        If iOutOf > 0 Then
            Try
                If Not frmSearchMain.pbProgressBar.Visible Then frmSearchMain.pbProgressBar.Visible = True
                frmSearchMain.pbProgressBar.Maximum = iOutOf
                frmSearchMain.pbProgressBar.Value = iNumber
            Catch

            End Try

        End If
        ' DoEvents lets the form repaint and respond during long loops.
        Application.DoEvents()

    End Sub

End Module
