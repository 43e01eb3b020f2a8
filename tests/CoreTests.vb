''' <summary>
''' Tests of the data and index core: indexing a project, the Index and Advanced1 operations, the
''' Various Feed Operations window, merging, loading and saving project files, and the rules they
''' rest on.
''' </summary>
Public Class CoreTests

    ''' <summary>Four posts by two authors over two days, in the on-disk format.</summary>
    Private Shared Function d_TwoDays() As Dictionary(Of String, String)
        ' Each heading gives item ID, feed ID and time. Items run 1 to 4 across both days and
        ' feeds alternate, so items 1 and 3 belong to feed 1 and items 2 and 4 to feed 2. Item 2
        ' also carries a citation count of 3, which the project-file test reads back. Later
        ' asserts on feed-of-item arrays and hit lists rest on this numbering.
        Dim d As New Dictionary(Of String, String)
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "apples and bananas" & vbCrLf & "fresh today" & vbCrLf &
                         "<!--itemstart 2 2 30/05/2013 11:00:00--><--Cites 3-->" & vbCrLf & "cherries today" & vbCrLf
        d("2013.5.31") = "<!--itemstart 3 1 31/05/2013 09:00:00-->" & vbCrLf & "durian smells" & vbCrLf &
                         "<!--itemstart 4 2 31/05/2013 12:30:00-->" & vbCrLf & "elderberry wine today" & vbCrLf
        Return d
    End Function

    ''' <summary>Makes a data folder holding a project in the on-disk format; returns the data folder.</summary>
    Private Shared Function s_MakeProject(ByVal dDays As Dictionary(Of String, String), Optional ByVal sProject As String = "p", Optional ByVal sData As String = "") As String
        ' A GUID-named folder under the temp path keeps each test's files apart. Passing sData
        ' instead puts a second project beside the first in the same data folder, as the merge
        ' test does.
        If sData = "" Then sData = Path.Combine(Path.GetTempPath(), "coretest" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(sData, sProject, "time series"))
        ' Each tab-separated row starts with the feed ID that the headings' second number refers
        ' to. The last field is the feed's name, which later asserts read back.
        File.WriteAllText(Path.Combine(sData, sProject, "rssindex.txt"),
            "1" & vbTab & "http://twitter.com/alice" & vbTab & "60" & vbTab & "q" & vbTab & "alice" & vbCrLf &
            "2" & vbTab & "http://twitter.com/bob" & vbTab & "60" & vbTab & "q" & vbTab & "bob" & vbCrLf)
        For Each kv In dDays
            ' Each dictionary key becomes a day file name in the dotted year.month.day form, which
            ' day-file date parsing reads.
            File.WriteAllText(Path.Combine(sData, sProject, "time series", kv.Key & ".xml"), kv.Value)
        Next
        Return sData
    End Function

    ''' <summary>Opens a project as frmWizard's OpenSelectedProject does, from a clean state.</summary>
    Private Shared Sub OpenProject(ByVal sData As String, Optional ByVal sProject As String = "p")
        ' The folder globals are joined by plain concatenation, so each must end with a backslash.
        sgRSSDataFolder = sData & "\"
        sgActiveProject = sProject & "\"
        sgTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
        sgTimeSeriesDateSortedDirectory = sgRSSDataFolder & sgActiveProject & "time series date sorted\"
        ' These are module-level globals that outlive a test. They are cleared before loading so
        ' that item IDs, feed arrays and flags from an earlier test cannot mix into this project.
        igOrderedTimeSeriesFileCount = 0
        igLastFeedItemIDUsed = 0
        igFeedOfItem = Nothing
        igFeedIndexItemList = Nothing
        igFeedItemCitations = Nothing
        bgFeedGenderLoaded = False
        bgSubProjectSelected = False
        ' Feeds load first, then indexing options, then the time series arrays and day file list,
        ' then the vocabulary. The saved feed-of-item file is loaded only when an earlier indexing
        ' run wrote it, so a fresh project opens without it.
        LoadFeedDataFromRssindex()
        LoadRSSIndexingOptionsFile(True, False)
        LoadTimeSeriesGlobalArrays(0)
        LoadTimeSeriesFileListIntoGlobalVariables(0)
        InitialiseVocabulary(sgRSSDataFolder & sgActiveProject & "vocabulary", 10000, False, False)
        If File.Exists(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\ListOfFeedIDsOfAllItems.dat") Then LoadFeedIDsOfAllItemsFromFile()
    End Sub

    ''' <summary>Opens and indexes a project (Index > Build New Index), then reopens it.</summary>
    Private Shared Sub IndexProject(ByVal sData As String, Optional ByVal sProject As String = "p", Optional ByVal bUpToLastDay As Boolean = True)
        ' Opening first sets the folders and feed data that indexing reads. Reopening afterwards
        ' reloads every global from the files the run wrote, so assertions see what a later start
        ' of the program would see.
        OpenProject(sData, sProject)
        ' False holds the newest days back for a later run, as the held-back-days test shows.
        bgIndexUpToLastDay = bUpToLastDay
        IndexWholeProject(mdiMain.DefInstance, True)
        OpenProject(sData, sProject)
    End Sub

    Private Shared Function s_Read(ByVal sData As String, ByVal sRelative As String) As String
        ' Callers write relative paths with backslashes, as the program does. Turning them into
        ' forward slashes lets Path.Combine find the file on a Unix file system too.
        Return File.ReadAllText(Path.Combine(sData, sRelative.Replace("\", "/")))
    End Function

    <Fact>
    Public Sub IndexingAProjectIndexesEveryPostSoThatSearchFindsIt()
        ' Clears the messages recorded and the answers queued by earlier tests.
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim sHits As New List(Of String)
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ' Each query's hits compare as a comma-joined list of item IDs. "today"
                           ' is in items 1, 2 and 4, and "fresh" is only on the second line of
                           ' item 1, so a hit shows that every line of a post is indexed under its
                           ' heading.
                           For Each q In {"apples", "fresh", "cherries", "durian", "wine", "today"}
                               sHits.Add(s_Search(q))
                           Next
                       End Sub)
        ' No message box came up during indexing or searching.
        Assert.Empty(TestDialogs.Seen)
        Assert.Equal({"1", "1", "2", "3", "4", "1,2,4"}, sHits.ToArray)
        ' The plain-text copy of a day keeps both the post text and its heading.
        Assert.Contains("elderberry wine today", s_Read(sData, "p\time series plain text\2013.5.31.xml"))
        Assert.Contains("<!--itemstart 4 2 31/05/2013 12:30:00-->", s_Read(sData, "p\time series plain text\2013.5.31.xml"))
        Dim sVocab As String = s_Read(sData, "p\vocabulary.txt")
        ' The vocabulary holds "apple" for "apples", and "today" with a count of 3, one for each
        ' post that contains it.
        For Each w In {"apple", "fresh", "today" & vbTab & "3", "durian", "elderberry"}
            Assert.Contains(w, sVocab)
        Next
        Dim sTimeSeries() As String = File.ReadAllLines(Path.Combine(sData, "p", "TimeSeries.txt"))
        ' A header line, then one line per day file.
        Assert.Equal(3, sTimeSeries.Length)
        ' A day line starts with the file name, then the day's date as a negated date serial, then
        ' its post count of 2.
        Assert.StartsWith("2013.5.30" & vbTab & "-41424.0000" & vbTab & "2" & vbTab, sTimeSeries(1))
        ' Field 4 of a day line is the last item ID of that day: 4 for the second day.
        Assert.Equal("4", sTimeSeries(2).Split(vbTab)(4))
        ' Indexed by item ID with slot 0 unused: items 1 and 3 map to feed 1, items 2 and 4 to
        ' feed 2.
        Assert.Equal({0, 1, 2, 1, 2}, igFeedOfItem)
        ' The complete index is written as page files named by page number.
        Assert.True(File.Exists(Path.Combine(sData, "p", "complete index", "index.rev.page0.dat")))
    End Sub

    <Fact>
    Public Sub IndexingLeavesTheNewestDaysForALaterRunUnlessIndexingUpToTheLastDay()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        For i = 1 To 12
            ' Twelve days with one post each from feed 1. Item ID i equals the day number, and
            ' Chr(96 + i) gives each day its own word, "daya" to "dayl", so a hit shows exactly
            ' which day was indexed.
            d("2013.6." & i) = "<!--itemstart " & i & " 1 " & Format(i, "00") & "/06/2013 10:00:00-->" & vbCrLf & "day" & Chr(96 + i) & " common" & vbCrLf
        Next
        Dim sData As String = s_MakeProject(d)
        Dim sFirst, sSecond As String
        TestDialogs.Ui(Sub()
                           IndexProject(sData, "p", False)
                           ' Holding back the default 8 days before and 2 after leaves 2 of the 12
                           ' days indexed. The count is 2, and "common" finds items 1 and 2.
                           sFirst = igOrderedTimeSeriesFileCount & ":" & s_Search("common")
                           ' Index > Alter max days before and after today: 1 and 0.
                           igDaysBeforeFeedToCollect = 1
                           igDaysAfterFeedToCollect = 0
                           IndexProject(sData, "p", False)
                           sFirst &= " " & igOrderedTimeSeriesFileCount
                           ' These globals outlive the test, so they go back to the defaults of 8
                           ' and 2 before the final run. Other tests index with those values.
                           igDaysBeforeFeedToCollect = 8
                           igDaysAfterFeedToCollect = 2
                           ' Indexing up to the last day takes all 12 days, and "dayl" finds item
                           ' 12, the newest post.
                           IndexProject(sData, "p", True)
                           sSecond = igOrderedTimeSeriesFileCount & ":" & s_Search("common") & ":" & s_Search("dayl")
                       End Sub)
        ' The default 8 days before and 2 after are held back for a later run.
        Assert.Equal("2:1,2 11", sFirst)
        Assert.Equal("12:1,2,3,4,5,6,7,8,9,10,11,12:12", sSecond)
    End Sub

    <Fact>
    Public Sub BooleanQueriesCombineWordsPhrasesAndExclusions()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        ' "apple" is in items 1 and 2, "pie" and "red" in 1 and 3, "tart" only in 2 and "sky" only
        ' in 4.
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "red apple pie" & vbCrLf &
                         "<!--itemstart 2 2 30/05/2013 11:00:00-->" & vbCrLf & "green apple tart" & vbCrLf &
                         "<!--itemstart 3 1 30/05/2013 12:00:00-->" & vbCrLf & "red cherry pie" & vbCrLf &
                         "<!--itemstart 4 2 30/05/2013 13:00:00-->" & vbCrLf & "blue sky" & vbCrLf
        Dim sData As String = s_MakeProject(d)
        Dim sQueries() As String = {"apple", "tart pie", "red and pie", "apple or sky", "apple -green", "-red",
                                    """apple pie""", "pie -""red cherry""", "(apple or cherry) and red", "apple -(green tart)", "red and tart -pie"}
        ' Traced against the posts: words separated by a space are or'd ("tart pie" gives 2 plus 1
        ' and 3), and "and" intersects. A lone leading minus keeps every post without the word
        ' ("-red" gives 2 and 4). A quoted phrase needs its words together, and only item 1 has
        ' "apple pie". "red and tart -pie" matches nothing and gives an empty string.
        Dim sExpected() As String = {"1,2", "1,2,3", "1,3", "1,2,4", "1", "2,4", "1", "1", "1,3", "1", ""}
        Dim sHits As New List(Of String)
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           For Each q In sQueries
                               sHits.Add(s_Search(q))
                           Next
                       End Sub)
        Assert.Equal(sExpected, sHits.ToArray)
    End Sub

    <Fact>
    Public Sub IndexMenuLoadsRenamesDeletesAndRebuildsTheIndex()
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim sList, sEnds, sAfterRename, sAfterRebuild As String
        Dim bDeleted As Boolean
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ' Load feed index for items
                           LoadAllItemFeedIndexes()
                           sList = String.Join(",", igFeedIndexItemList)
                           sEnds = String.Join(",", igFeedIndexEndPosOfFeedItemIDs.Take(3))
                           ' Check saved feed index, cancelled at a feed/item mismatch, twice. Its
                           ' listing C:\feedcheck.txt is, under Mono, in a folder "C:" of the current one.
                           Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "C:"))
                           ' Pointing item 1 at feed 2 makes the saved index disagree with the
                           ' feed-of-item array, so the check stops at the mismatch. Running it
                           ' twice and finding no "already open" message shows that the listing
                           ' file is released after Cancel.
                           igFeedOfItem(1) = 2
                           TestDialogs.Answer("Cancel", "Cancel")
                           CheckSavedIndex()
                           CheckSavedIndex()
                           ' Restored so the later steps see the real mapping.
                           igFeedOfItem(1) = 1
                           ' The plain text check, stopped at an item ID above the last one, twice.
                           igLastFeedItemIDUsed = 3
                           ' With the last ID lowered to 3, item 4 in the plain text lies above
                           ' it. Two runs in a row again show the check leaves nothing open.
                           CheckSavedFeedIDsForItemIDsInPlainTextFile()
                           CheckSavedFeedIDsForItemIDsInPlainTextFile()
                           ' Restored to the real last item ID before renaming and rebuilding.
                           igLastFeedItemIDUsed = 4
                           ' Rename all index file extensions, and back
                           RenameVocabularyAndAllIndexFileExtensions("dat", "bin")
                           ' After renaming to "bin", the vocabulary file carries the new
                           ' extension, and neither the complete index nor a daily index folder
                           ' keeps any .dat file.
                           sAfterRename = File.Exists(sData & "/p/vocabulary.left.bin") & " " &
                               Directory.GetFiles(sData & "/p/complete index", "*.dat").Length & " " &
                               Directory.GetFiles(sData & "/p/daily index/2013.5.31", "*.dat").Length
                           ' Renamed back so that deletion below finds the usual names.
                           RenameVocabularyAndAllIndexFileExtensions("bin", "dat")
                           ' Delete entire index
                           DeleteVocabularyAndAllIndex()
                           DeleteItemFeedIndex()
                           ' Declining to build the missing index loads nothing.
                           igFeedOfItem = Nothing : igFeedIndexItemList = Nothing
                           ' "No" answers the offer to build the missing index.
                           TestDialogs.Answer("No")
                           LoadAllItemFeedIndexes()
                           ' Deletion leaves no vocabulary, no TimeSeries.txt and no .dat file
                           ' anywhere under the project.
                           bDeleted = Not File.Exists(sData & "/p/vocabulary.txt") AndAlso Not File.Exists(sData & "/p/TimeSeries.txt") AndAlso
                               Directory.GetFiles(sData & "/p", "*.dat", SearchOption.AllDirectories).Length = 0
                           ' The next start indexes the project again.
                           IndexProject(sData)
                           sAfterRebuild = s_Search("durian") & " " & s_Search("today")
                       End Sub)
        ' After the unused slot 0 come feed 1's items 1 and 3, then feed 2's items 2 and 4. Feed
        ' 1's group ends at position 2 and feed 2's at 4.
        Assert.Equal("0,1,3,2,4", sList)
        Assert.Equal("0,2,4", sEnds)
        Assert.DoesNotContain(TestDialogs.Seen, Function(m) m.Contains("already open"))
        Assert.Equal("True 0 0", sAfterRename)
        Assert.True(bDeleted)
        Assert.Equal("3 1,2,4", sAfterRebuild)
    End Sub

    <Fact>
    Public Sub FilteringTimeSeriesFilesForNonAsciiRemovesThoseCharactersBeforeIndexing()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        ' The accents make "café" and "naïve" non-ASCII, while "plain" is pure ASCII.
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "café naïve plain" & vbCrLf
        Dim sData As String = s_MakeProject(d)
        Dim sHits As String
        TestDialogs.Ui(Sub()
                           bgFilterNonASCIIFromTimeSeriesFile = True
                           ' The filter flag is global, so Finally resets it even if indexing
                           ' throws. Later tests then index unfiltered.
                           Try
                               IndexProject(sData)
                           Finally
                               bgFilterNonASCIIFromTimeSeriesFile = False
                           End Try
                           sHits = s_Search("caf") & " " & s_Search("nave") & " " & s_Search("plain")
                       End Sub)
        ' Non-ASCII characters are dropped, not replaced: "café" becomes "caf" and "naïve" becomes
        ' "nave", and these are the words indexed.
        Assert.Contains("caf nave plain", s_Read(sData, "p\time series plain text\2013.5.30.xml"))
        Assert.Equal("1 1 1", sHits)
    End Sub

    <Fact>
    Public Sub MakingDailyFeedsJoinsEachAuthorsPostsOfADayAndUpdatesLater()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        ' Feed 1 posts twice on the first day, items 1 and 3, so aggregation has two posts to
        ' join.
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "apples" & vbCrLf &
                         "<!--itemstart 2 2 30/05/2013 11:00:00-->" & vbCrLf & "cherries" & vbCrLf &
                         "<!--itemstart 3 1 30/05/2013 12:00:00-->" & vbCrLf & "figs" & vbCrLf
        d("2013.5.31") = "<!--itemstart 4 1 31/05/2013 09:00:00-->" & vbCrLf & "durian" & vbCrLf &
                         "<!--itemstart 5 2 31/05/2013 12:00:00-->" & vbCrLf & "wine" & vbCrLf
        Dim sData As String = s_MakeProject(d)
        ' The aggregated project is a sibling folder whose name has ".Whole Feeds" added.
        Dim sWhole As String = sData & "/p.Whole Feeds/time series plain text/"
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ConvertAllNewIndividualFeedsToAggregatedDailyFeeds()
                       End Sub)
        ' One record for each author: alice's two posts of the day are joined.
        Dim sRecords() As String = File.ReadAllText(sWhole & "2013.5.30.xml").Split({"<!--itemstart "}, StringSplitOptions.RemoveEmptyEntries)
        ' Three posts on the first day become two records, one for each feed.
        Assert.Equal(2, sRecords.Length)
        ' Feed 1's record keeps its first post's item ID and holds both texts in order. Carriage
        ' returns are removed so the pattern can match across lines.
        Assert.Matches("^1 1 30/05/2013(.|\n)*apples(.|\n)*figs", sRecords(0).Replace(vbCr, ""))
        Assert.Matches("^2 2 30/05/2013(.|\n)*cherries", sRecords(1).Replace(vbCr, ""))
        ' Record IDs run on across days: the first day used 1 and 2, so the second day starts at
        ' 3.
        Assert.StartsWith("<!--itemstart 3 1 31/05/2013", File.ReadAllText(sWhole & "2013.5.31.xml"))
        ' A new day is collected, indexed and added to the whole-feed project.
        File.WriteAllText(sData & "/p/time series/2013.6.1.xml", "<!--itemstart 1 2 01/06/2013 09:00:00-->" & vbCrLf & "grapes" & vbCrLf)
        ' Queued answers for the dialogs that this second run raises.
        TestDialogs.Answer("Yes", "No")
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ConvertAllNewIndividualFeedsToAggregatedDailyFeeds()
                       End Sub)
        Assert.StartsWith("<!--itemstart 5 2 01/06/2013", File.ReadAllText(sWhole & "2013.6.1.xml"))
        ' about.txt records the new last day of the whole-feed range.
        Assert.Contains("to [2013.6.1]", File.ReadAllText(sData & "/p.Whole Feeds/about.txt"))
    End Sub

    ''' <summary>Writes a word-to-items page file as indexing does, one (word, item) pair per array slot.</summary>
    Private Shared Sub SaveIndexPages(ByVal sBase As String, ByVal iWords() As Integer, ByVal iItems() As Integer)
        ' The arrays are one slot longer and filled from index 1, leaving slot 0 unused as the
        ' 1-based saving routine expects. Pair i holds (iWords(i - 1), iItems(i - 1)).
        Dim iX(iWords.Length) As Integer, iY(iWords.Length) As Integer
        For i = 1 To iWords.Length
            iX(i) = iWords(i - 1) : iY(i) = iItems(i - 1)
        Next
        ' Page files are written beside sBase, so its folder must exist first.
        Directory.CreateDirectory(Path.GetDirectoryName(sBase.Replace("\", "/")))
        SaveArrayAsBinaryFilesInPages(sBase, iX, iY, iWords.Length, ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT, 0, 0, 0, -1)
    End Sub

    ''' <summary>The pages of a paged file as "word:items" groups.</summary>
    Private Shared Function s_Pages(ByVal sFile As String) As String
        Dim pf As New PagedFile
        ' In the loaded pages, each Y value is a word. Its items are the run of X values that
        ' starts at igXValuesStart(iY) and has i_XValuesCount(iY) entries. These are printed as
        ' "word:item,item" groups separated by spaces.
        pf.b_LoadAllPageFileData(sFile)
        Dim sb As New List(Of String)
        For iY = 1 To pf.igYPagesCount
            sb.Add(pf.igYValues(iY) & ":" & String.Join(",", pf.igXValues.Skip(pf.igXValuesStart(iY)).Take(pf.i_XValuesCount(iY))))
        Next
        Return String.Join(" ", sb)
    End Function

    <Fact>
    Public Sub PagedIndexFilesSaveMergeAndLoadByPage()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "coretest" & Guid.NewGuid.ToString("N"))
        TestDialogs.Reset()
        TestDialogs.Ui(Sub()
                           ' Word w goes to page CInt(10 ln w): 3 to page 11, 4 to 14 and 40 to 37.
                           SaveIndexPages(sDir & "\daily\a\index.rev", {3, 40, 3, 4}, {1, 2, 2, 1})
                           SaveIndexPages(sDir & "\daily\b\index.rev", {3, 4}, {5, 6})
                           Directory.CreateDirectory(sDir & "/complete")
                           ' Advanced1 > Test index merging
                           MergeAllFilesWithSameNameInSourceSubfolders(sDir & "\daily\", sDir & "\complete\", mdiMain.DefInstance)
                           ' The fast merged index adds one day's pages to the main ones.
                           File.Copy(sDir & "/daily/a/index.rev.page11.dat", sDir & "/main.page11.dat")
                           ' The second file's items are added to the first file in place.
                           CombineTwoBinaryPagedFiles32(sDir & "\main.page11.dat", sDir & "\daily\b\index.rev.page11.dat")
                           ' Word 1000, on page 69, is stored in bytes that form no text character.
                           SaveIndexPages(sDir & "\main1000", {1000}, {7})
                           SaveIndexPages(sDir & "\day1000", {1000}, {8})
                           CombineTwoBinaryPagedFiles32(sDir & "\main1000.page69.dat", sDir & "\day1000.page69.dat")
                           ' Both hold item 8 for word 1000: every item is kept and word 1001 still follows.
                           SaveIndexPages(sDir & "\mainS", {1000, 1000}, {7, 8})
                           SaveIndexPages(sDir & "\dayS", {1000, 1000, 1001}, {8, 9, 3})
                           CombineTwoBinaryPagedFiles32(sDir & "\mainS.page69.dat", sDir & "\dayS.page69.dat")
                           SaveIndexPages(sDir & "\mainB", {1000, 1000}, {7, 8})
                           SaveIndexPages(sDir & "\dayB", {1000, 1000, 1001}, {8, 9, 3})
                           ' The older combine routine runs on the same input and must give the
                           ' same pages.
                           CombineTwoBinaryPagedFiles_B4_March2010(sDir & "\mainB.page69.dat", sDir & "\dayB.page69.dat")
                           ' The 64-bit layout: X, count, then the Ys, each a Long.
                           File.WriteAllBytes(sDir & "/main64.dat", {1000L, 2L, 7L, 8L}.SelectMany(AddressOf BitConverter.GetBytes).ToArray)
                           ' The day file holds word 1000 with items 8 and 9, then word 1001 with
                           ' item 3.
                           File.WriteAllBytes(sDir & "/day64.dat", {1000L, 2L, 8L, 9L, 1001L, 1L, 3L}.SelectMany(AddressOf BitConverter.GetBytes).ToArray)
                           CombineTwoBinaryPagedFiles64(sDir & "\main64.dat", sDir & "\day64.dat")
                       End Sub)
        Assert.Empty(TestDialogs.Seen)
        ' Day a's own page is left untouched by the merge.
        Assert.Equal("3:1,2", s_Pages(sDir & "/daily/a/index.rev.page11.dat"))
        Assert.Equal("3:1,2,5", s_Pages(sDir & "/complete/index.rev.page11.dat"))
        Assert.Equal("4:1,6", s_Pages(sDir & "/complete/index.rev.page14.dat"))
        Assert.Equal("40:2", s_Pages(sDir & "/complete/index.rev.page37.dat"))
        Assert.Equal("3:1,2,5", s_Pages(sDir & "/main.page11.dat"))
        Assert.Equal("1000:7,8", s_Pages(sDir & "/main1000.page69.dat"))
        Assert.Equal("1000:7,8,8,9 1001:3", s_Pages(sDir & "/mainS.page69.dat"))
        Assert.Equal("1000:7,8,8,9 1001:3", s_Pages(sDir & "/mainB.page69.dat"))
        ' The 64-bit merge rewrites word 1000's count as 4 and its items as 7, 8, 8 and 9, then
        ' appends word 1001's group.
        Assert.Equal({1000L, 4L, 7L, 8L, 8L, 9L, 1001L, 1L, 3L}, Enumerable.Range(0, 9).Select(Function(i) BitConverter.ToInt64(File.ReadAllBytes(sDir & "/main64.dat"), i * 8)))
        ' Advanced1 > Test page file loading prints the pages in the reports folder.
        sgReportsFolder = sDir
        TestDialogs.Answer(sDir & "/complete/index.rev.page11.dat")
        TestDialogs.Ui(Sub() mdiMain.DefInstance.mnuTestPageFileLoading.PerformClick())
        Assert.Contains("1 [3,3:1,2,5,]", File.ReadAllText(sDir & "/del page file.txt"))
    End Sub

    <Fact>
    Public Sub LoadingSentimentStrengthsGivesEachPostItsScores()
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim sScores As String
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ' A tab-separated file with a header line and one row per scored item:
                           ' item 1 gets 3 and -1, item 4 gets 1 and -4.
                           File.WriteAllText(sData & "/p/Item and Feed IDs/sentiment.txt", "Item" & vbTab & "PosEmo" & vbTab & "NegEmo" & vbCrLf &
                                             "1" & vbTab & "3" & vbTab & "-1" & vbCrLf & "4" & vbTab & "1" & vbTab & "-4" & vbCrLf)
                           ' Cleared so the assertion shows that this call set the loaded flag.
                           bgEmoLoaded = False
                           LoadSentimentStrengths(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\sentiment.txt")
                           sScores = bgEmoLoaded & " " & String.Join(",", igItemPosEmo) & " " & String.Join(",", igItemNegEmo)
                       End Sub)
        ' Both score arrays are indexed by item ID with slot 0 unused. Items with no row keep 0.
        Assert.Equal("True 0,3,0,0,1 0,-1,0,0,-4", sScores)
    End Sub


    <Fact>
    Public Sub VariousFeedOperationsWindowButtonsMakeTheirFilesAndProjects()
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim sOut As String = sData & "/out"
        Directory.CreateDirectory(sOut & "/ts")
        ' A feed list naming only feed 2.
        File.WriteAllText(sOut & "/feeds.txt", "2" & vbCrLf)
        File.WriteAllText(sOut & "/words.txt", "n" & vbTab & "word" & vbCrLf & "1" & vbTab & "apple" & vbCrLf & "2" & vbTab & "wine" & vbCrLf)
        File.WriteAllText(sOut & "/page.html", "<html><head><title>apple</title></head><body><p>Apples and Wine, apple pie</p></body></html>")
        ' A fragment with no closing tags that ends in a listed word.
        File.WriteAllText(sOut & "/tail.html", "<body>wine with apple")
        Dim sLastIDs As String
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ' Each window's save and open dialogs are used once.
                           Dim f As New frmVariousFeedOperations
                           ' The answer is the save name. The assertion shows ".txt" is added to
                           ' it.
                           TestDialogs.Answer(sData & "/p/Item and Feed IDs/item word counts")
                           f.cmdMeasureWordsPerItem.PerformClick()
                           ' Posts need at least 3 words to go into the new project.
                           f.txtMinWordsNeeded.Text = "3"
                           TestDialogs.Answer("p.noblank")
                           f.cmdMakeNewProjectWithoutBlankItems.PerformClick()
                           TestDialogs.Answer("Yes", sOut & "/feeds.txt")
                           f.cmdProduceNewProjectFromFeedList.PerformClick()
                           ' A named new project, then the same name again, which exists.
                           CreateNewProjectFromSelectedFeeds(sOut & "/feeds.txt", 0, 0, "p.bob")
                           CreateNewProjectFromSelectedFeeds(sOut & "/feeds.txt", 0, 0, "p.bob")
                           ' Consolidated, leaving out the feeds listed: bob's posts become 1 and 2.
                           File.WriteAllText(sOut & "/alice.txt", "1" & vbCrLf)
                           ' With feed 1 left out, the heading asserted for p.bob2 shows that item
                           ' 4 is renumbered 2 and feed 2 renumbered 1.
                           CreateNewProjectFromSelectedFeeds(sOut & "/alice.txt", -1, -1, "p.bob2")
                           ' Zeroing the first day's last item ID gives the fix something to
                           ' repair. It comes back as 2.
                           igOrderedTimeSeriesLastItemTodayID(2) = 0
                           f.cmdFixBadItemIDsInTimeSeriesFile.PerformClick()
                           sLastIDs = String.Join(",", igOrderedTimeSeriesLastItemTodayID.Take(3))
                           ' A new window starts each operation from the controls' default values.
                           f = New frmVariousFeedOperations
                           TestDialogs.Answer("Yes", sOut & "/counts")
                           f.cmdCountItemsByFeed.PerformClick()
                           f = New frmVariousFeedOperations
                           ' "today" is in items 1, 2 and 4, and "wine" is in 4, so this finds
                           ' items 1 and 2.
                           f.txtSearch.Text = "today -wine"
                           f.chkSaveToFile.Checked = True
                           ' Genders known, so that saving the texts asks for no name lists.
                           ReDim igFeedGender(igFeedCount + 1)
                           bgFeedGenderLoaded = True
                           TestDialogs.Answer(sOut & "/found")
                           f.cmdSearch.PerformClick()
                           f = New frmVariousFeedOperations
                           f.txtSearch.Text = "today -wine"
                           f.chkMakeTimeSeriesFilesFromItems.Checked = True
                           TestDialogs.Answer(sOut & "/ts/index")
                           f.cmdSearch.PerformClick()
                           ' Each call writes a .annotated.html and a .annotated.txt file beside
                           ' the page.
                           f.AnnotateWordsInWebPage(sOut & "/words.txt", 1, sOut & "/page.html")
                           f.AnnotateWordsInWebPage(sOut & "/words.txt", 1, sOut & "/tail.html")
                       End Sub)
        ' Measure words per item
        Assert.Equal({"5", "2", "2", "3"}, File.ReadAllLines(sData & "/p/Item and Feed IDs/item word counts.txt"))
        ' New project without blank items: posts of 3 words or more
        Dim sNoBlank As String = File.ReadAllText(sData & "/p.noblank/time series plain text/2013.5.30.xml") & File.ReadAllText(sData & "/p.noblank/time series plain text/2013.5.31.xml")
        ' Items 2 and 3 have 2 words each, under the minimum of 3.
        Assert.Contains("apples and bananas fresh today", sNoBlank)
        Assert.Contains("elderberry wine today", sNoBlank)
        Assert.DoesNotContain("cherries", sNoBlank)
        ' New project from a feed list: bob's posts
        Dim sBob As String = File.ReadAllText(sData & "/1/time series plain text/2013.5.30.xml") & File.ReadAllText(sData & "/1/time series plain text/2013.5.31.xml")
        Assert.Contains("cherries today", sBob)
        Assert.Contains("elderberry wine today", sBob)
        Assert.DoesNotContain("apples", sBob)
        Assert.Contains("Fatal error! Can't create a new project folder!", TestDialogs.Seen)
        Assert.StartsWith("<!--itemstart 2 1 31/05/2013 12:30:00", File.ReadAllText(sData & "/p.bob2/time series plain text/2013.5.31.xml"))
        ' Fix bad item IDs
        Assert.Equal("0,2,4", sLastIDs)
        ' Count items by feed
        Assert.Equal("1" & vbTab & "http://twitter.com/alice" & vbTab & "alice" & vbTab & "2", File.ReadAllLines(sOut & "/counts.overall feed totals.txt")(1))
        Assert.Equal({"Total Items" & vbTab & "Day", "2" & vbTab & "2013.5.30", "2" & vbTab & "2013.5.31"}, File.ReadAllLines(sOut & "/counts.items per day.txt"))
        ' Search and save: today -wine finds posts 1 and 2
        Dim sFound As String = File.ReadAllText(sOut & "/found.txt")
        ' Found items appear as item IDs padded to six digits.
        Assert.Contains("000001", sFound)
        Assert.Contains("000002", sFound)
        Assert.DoesNotContain("000004", sFound)
        Assert.Equal(3, File.ReadAllLines(sOut & "/foundfeeds.txt").Length)
        Dim sTs As String = File.ReadAllText(sOut & "/ts/2013.5.30.xml")
        Assert.Contains("apples and bananas fresh today", sTs)
        Assert.Contains("cherries today", sTs)
        ' No day file is made for the second day, because neither found post is from it.
        Assert.False(File.Exists(sOut & "/ts/2013.5.31.xml"))
        ' Annotate words in a web page: words in the body, plurals included
        Dim sAnnotated As String = File.ReadAllText(sOut & "/page.html.annotated.html")
        ' The title is left as it was; only words in the body are wrapped.
        Assert.Contains("<title>apple</title>", sAnnotated)
        Assert.Contains(">Apples</span>", sAnnotated)
        Assert.Contains(">Wine</span>", sAnnotated)
        Assert.Contains(">apple</span> pie", sAnnotated)
        ' "apple" is counted twice because "Apples" matches as a plural.
        Assert.Equal({"Word" & vbTab & "Times found in page", "apple" & vbTab & "2", "wine" & vbTab & "1"}, File.ReadAllLines(sOut & "/page.html.annotated.txt"))
        ' A page that ends in a word keeps that word.
        Assert.EndsWith(">wine</span> with apple", File.ReadAllText(sOut & "/tail.html.annotated.html"))
    End Sub

    <Fact>
    Public Sub MergingProjectsMakesANewProjectWithBothProjectsPosts()
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim d As New Dictionary(Of String, String)
        ' q's first day overlaps p's second day, and its second day is new to both.
        d("2013.5.31") = "<!--itemstart 1 2 31/05/2013 15:00:00-->" & vbCrLf & "grapes from q" & vbCrLf
        d("2013.6.1") = "<!--itemstart 2 1 01/06/2013 08:00:00-->" & vbCrLf & "honeydew from q" & vbCrLf
        s_MakeProject(d, "q", sData)
        Dim sHits As String, sFeeds As String
        TestDialogs.Ui(Sub()
                           IndexProject(sData, "q")
                           IndexProject(sData, "p")
                           ' The handler answers the project selection window by choosing q and
                           ' pressing OK.
                           TestDialogs.ModalFormHandler = Sub(frm As Form)
                                                              Dim fs As frmProjectSelection = CType(frm, frmProjectSelection)
                                                              fs.cboChoices.SelectedItem = "q"
                                                              fs.cmdOK.PerformClick()
                                                          End Sub
                           ' The defaults: Yes to the posts, the name "p + q" and the folder of posts.
                           MergeRSSProjects()
                           ' Opening the new project indexes it.
                           IndexProject(sData, "p + q")
                           sHits = s_Search("today") & " " & s_Search("grapes") & " " & s_Search("honeydew") & " " & s_Search("durian")
                           sFeeds = igFeedCount & " " & sgFeedName(3) & " " & igFeedOfItem(igLastFeedItemIDUsed)
                       End Sub)
        ' p's posts keep IDs 1 to 4, and q's two posts become 5 and 6 after them.
        Assert.Equal("1,2,4 5 6 3", sHits)
        ' q's authors follow p's: q's bob is feed 4 and its alice feed 3.
        Assert.Equal("4 alice 3", sFeeds)
        Assert.Contains("combined with the above project(s): q", File.ReadAllText(sData & "/p + q/about.txt"))
        ' Added posts keep their time of day.
        Assert.Contains("31/05/2013 15:00:00", File.ReadAllText(sData & "/p + q/time series plain text/2013.5.31.xml"))
        ' Merging again under an existing project's name, or with no folder given, changes nothing.
        Dim sBefore As String = File.ReadAllText(sData & "/p + q/time series plain text/2013.6.1.xml")
        TestDialogs.Ui(Sub()
                           OpenProject(sData)
                           ' "Yes", then the existing name "p + q" for the new project.
                           TestDialogs.Answer("Yes", "p + q")
                           MergeRSSProjects()
                           ' This time a new name, but an empty answer for the folder of posts.
                           TestDialogs.Answer("Yes", "p + r", "")
                           MergeRSSProjects()
                       End Sub)
        ' Neither merge touched the existing project or created a new folder.
        Assert.Equal(sBefore, File.ReadAllText(sData & "/p + q/time series plain text/2013.6.1.xml"))
        Assert.False(Directory.Exists(sData & "/p + r"))
    End Sub

    <Fact>
    Public Sub ProjectFilesSaveAndLoadBackTheSameValues()
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim sReloaded As String, sOptions As String, sSubproject As String
        ' The stemming flags are globals. Their values are kept here and put back after reading,
        ' so later tests index as before.
        Dim bPorter As Boolean = bgPorterWordStemming, bPlurals As Boolean = bgBasicStemmingNoPlurals
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ' rssindex.txt, with a backup
                           sgFeedName(2) = "robert"
                           SaveFeedDataToFileAndBackup()
                           ' genderinfo.txt
                           ReDim igFeedGender(igFeedCount + 1)
                           igFeedGender(1) = FEMALE : igFeedGender(2) = MALE
                           SaveGenderInformationToFile(sgRSSDataFolder & sgActiveProject & "genderinfo.txt")
                           ' indexing options.txt
                           bgPorterWordStemming = True : bgBasicStemmingNoPlurals = False
                           ' The options are saved as True and False, then flipped in memory.
                           ' Reading back "True False" therefore proves they came from the file.
                           SaveRSSIndexingOptionsFile()
                           bgPorterWordStemming = False : bgBasicStemmingNoPlurals = True
                           ' Reopen the project as the program does.
                           OpenProject(sData)
                           ' Item 2's heading carries "Cites 3"; items with no count read back as
                           ' -1.
                           LoadGlobalCitationFile()
                           bgFeedGenderLoaded = False
                           LoadGenderInformation(False)
                           sOptions = bgPorterWordStemming & " " & bgBasicStemmingNoPlurals
                           bgPorterWordStemming = bPorter : bgBasicStemmingNoPlurals = bPlurals
                           ' In order: the renamed feed, the two genders, the post counts 2 and 2
                           ' of the two days, the second day's negated date serial -41425, and the
                           ' citations of items 1 to 4.
                           sReloaded = sgFeedName(2) & " " & igFeedGender(1) & "," & igFeedGender(2) & " " &
                               String.Join(",", igOrderedTimeSeriesItemCount.Skip(1).Take(2)) & " " & fgOrderedTimeSeriesFileDate(2) & " " &
                               String.Join(",", igFeedItemCitations.Skip(1).Take(4))
                           ' A subproject .dat file of posts 1 and 4
                           sgSubprojectFolder = sgRSSDataFolder & sgActiveProject & "subprojects"
                           ' Item IDs in a 1-based array with slot 0 unused, two of them: items 1
                           ' and 4.
                           SaveSelectedSubprojectItemIDsToFile({0, 1, 4}, 2, sgSubprojectFolder & "\sub.dat", True)
                           bgSubProjectSelected = False
                           LoadSelectedSubprojectItemIDsFromFile(sgSubprojectFolder & "\sub.dat")
                           ' Loading marks items 1 and 4 with -1 in the selection array and counts
                           ' one selected item on each day. The name is the file name without its
                           ' extension.
                           sSubproject = bgSubProjectSelected & " " & sgSubProjectName & " " & String.Join(",", igSubProjectItemSelected.Take(5)) & " " & String.Join(",", igSubProjectDailyItemCount.Skip(1).Take(2))
                           ' Cleared so later tests do not run on a subproject.
                           bgSubProjectSelected = False
                       End Sub)
        Assert.Empty(TestDialogs.Seen)
        Assert.True(File.Exists(sData & "/p/rssindex.txt.bak"))
        Assert.Equal("True False", sOptions)
        Assert.Equal("robert -1,1 2,2 -41425 -1,3,-1,-1", sReloaded)
        Assert.Equal("True sub 0,-1,0,0,-1 1,1", sSubproject)
        ' TimeSeries.txt with its last item IDs lost: the automatic fix takes them from the day files and saves them.
        Dim sTimeSeries As String = sData & "/p/TimeSeries.txt"
        ' Every line but the header has field 4, the day's last item ID, set to 0.
        File.WriteAllLines(sTimeSeries, File.ReadAllLines(sTimeSeries).Select(Function(l, i) If(i = 0, l, String.Join(vbTab, l.Split(CChar(vbTab)).Select(Function(f, c) If(c = 4, "0", f))))))
        ' "Yes" accepts the automatic fix offered while opening.
        TestDialogs.Answer("Yes")
        TestDialogs.Ui(Sub() OpenProject(sData))
        Assert.Equal(4, igLastFeedItemIDUsed)
        ' The fix also writes the restored ID back to the second day's line.
        Assert.Equal("4", File.ReadAllLines(sTimeSeries)(2).Split(CChar(vbTab))(4))
    End Sub

    <Fact>
    Public Sub PorterStemmingReducesWordsToTheirStems()
        Dim sWords() As String = {"caresses", "ponies", "agreed", "hopping", "filing", "happy", "relational", "rational", "hopeful", "goodness", "adjustment", "adoption", "generalization", "controlling"}
        Dim sStems() As String = {"caress", "poni", "agre", "hop", "file", "happi", "relat", "ration", "hope", "good", "adjust", "adopt", "gener", "control"}
        ' Standard examples of the Porter algorithm's steps, such as plurals, -ed and -ing
        ' endings, and -ational and -ness suffixes.
        Assert.Equal(sStems, sWords.Select(Function(w) s_PorterAlgorithm(w)).ToArray)
        Dim sPhrase As String = "running dogs"
        ' Stems each word of the string in place, so the variable itself changes.
        PorterAlgorithmWordList(sPhrase)
        Assert.Equal("run dog", sPhrase)
    End Sub

    <Fact>
    Public Sub ChiSquareOfATwoByTwoTableWithAndWithoutYatesCorrection()
        ' Expected counts 12, 18, 28, 42 and every difference 2.
        Assert.Equal(0.7937, twitter.f_ChiSq(10, 20, 30, 40, False, False), 4)
        ' With Yates's correction each |O − E| of 2 becomes 1.5, so 2.25 times the sum of 1 / E
        ' gives 0.4464.
        Assert.Equal(0.4464, twitter.f_ChiSq(10, 20, 30, 40, False, True), 4)
        ' An expected count under 5 switches the correction on only when asked to.
        Assert.Equal(twitter.f_ChiSq(2, 8, 8, 82, False, True), twitter.f_ChiSq(2, 8, 8, 82, True, False), 6)
        Assert.NotEqual(twitter.f_ChiSq(2, 8, 8, 82, False, True), twitter.f_ChiSq(2, 8, 8, 82, False, False), 6)
        ' An empty row gives 0.
        Assert.Equal(0.0, twitter.f_ChiSq(0, 0, 5, 7, False, False))
        ' The smallest frequency that can be significant at p = 0.05.
        Dim iMin As Integer = i_ChisquaredMinimumFrequencyForPotentiallySignificantResult(200, 20, False)
        ' 3.841 is the chi-square critical value for one degree of freedom at p = 0.05. iMin is
        ' the least cell count, with 20 in its column and 200 overall, that exceeds it; one less
        ' does not.
        Assert.True(twitter.f_ChiSq(iMin, 0, 20 - iMin, 180, False, False) > 3.841)
        Assert.False(twitter.f_ChiSq(iMin - 1, 0, 21 - iMin, 180, False, False) > 3.841)
    End Sub

    <Fact>
    Public Sub TrieStoresEachStringOnceAndSortsKeepPairsTogether()
        Dim sKeys(10) As String, iLess(10) As Integer, iMore(10) As Integer, iCount As Integer
        Dim iPositions As New List(Of Integer)
        For Each s In {"pear", "apple", "plum", "apple", "fig"}
            ' Each new string gets the next position, and the repeat of "apple" returns its first
            ' position, 2.
            iPositions.Add(i_GetTriePositionForString(s, sKeys, iLess, iMore, iCount))
        Next
        Assert.Equal({1, 2, 3, 2, 4}, iPositions.ToArray)
        Assert.Equal(3, i_StringIsInTrie("plum", sKeys, iLess, iMore, iCount))
        Assert.Equal(0, i_StringIsInTrie("kiwi", sKeys, iLess, iMore, iCount))
        ' With the last argument True, an absent string returns -1 and is not added, so the count
        ' stays at 4.
        Assert.Equal(-1, i_GetTriePositionForString("kiwi", sKeys, iLess, iMore, iCount, True))
        Assert.Equal(4, iCount)
        ' Sorting strings carries their numbers; sorting numbers carries their strings.
        Dim sWords() As String = {"", "pear", "apple", "plum", "fig"}
        Dim iNumbers() As Integer = {0, 1, 2, 3, 4}
        ' The arrays are 1-based, and slot 0 lies outside the sorted range 1 to 4.
        QuickSortStringsWithNumbers(sWords, iNumbers, 1, 4)
        Assert.Equal({"apple", "fig", "pear", "plum"}, sWords.Skip(1).ToArray)
        Assert.Equal({2, 4, 1, 3}, iNumbers.Skip(1).ToArray)
        ' Day files are listed in date order from their negated dates: 30 May, 31 May, 1 June.
        Dim fDates() As Double = {0, -41425, -41426, -41424}
        Dim sDays() As String = {"", "2013.5.31", "2013.6.1", "2013.5.30"}
        ' The result puts -41424 first and -41426 last, so the days come out from the first to the
        ' third.
        QuickSortNumbersWithStrings(sDays, fDates, 1, 3)
        Assert.Equal({"2013.5.30", "2013.5.31", "2013.6.1"}, sDays.Skip(1).ToArray)
        Dim iMain() As Integer = {0, 5, 3, 9, 3}, iSecond() As Integer = {0, 50, 30, 90, 31}
        ' Sorted ascending by the main array, with each second value carried along.
        QuickSortNumbersWithNumbers(iMain, iSecond, 1, 4)
        Assert.Equal({3, 3, 5, 9}, iMain.Skip(1).ToArray)
        ' The two 3s may end up in either order, so only the second values of 5 and 9 are checked.
        Assert.Equal({50, 90}, iSecond.Skip(3).ToArray)
    End Sub

    <Fact>
    Public Sub ItemHeadersAndDayFileNamesGiveTheirDatesAndIDs()
        Dim dDate As Date, iItem, iFeed, iCites As Integer, sInfo As String = "", sDateText As String = ""
        ' The parts read back are item 31057, feed 700, 56 citations, the info text and the date
        ' text as written.
        ExtractDataFromFeedItemHeading("<!--itemstart 31057 700 31/05/2013 00:49:02--><--Cites 56--><!--Info 1.0 GBP-->", dDate, iItem, iFeed, iCites, True, sInfo, sDateText)
        Assert.Equal({31057, 700, 56}, {iItem, iFeed, iCites})
        Assert.Equal("1.0 GBP", sInfo)
        Assert.Equal("31/05/2013 00:49:02", sDateText)
        ' dDate holds only the day; the time stays in the date text.
        Assert.Equal(New Date(2013, 5, 31), dDate)
        ' A one-digit day, no citations and no feed ID: the item is its own feed.
        ExtractDataFromFeedItemHeading("<!--itemstart 8 1/06/2013 10:00:00-->", dDate, iItem, iFeed, iCites, True, sInfo, sDateText)
        ' With one number before the date, the item ID doubles as the feed ID, and a missing
        ' citation count reads as -1.
        Assert.Equal({8, 8, -1}, {iItem, iFeed, iCites})
        Assert.Equal(New Date(2013, 6, 1), dDate)
        Assert.Equal("", sInfo)
        ' A year-month-day date without a time.
        Assert.Equal(New Date(2013, 5, 31), d_ConvertDateFieldToDate("2013-05-31", Date.FromOADate(0)))
        ' A one-digit day followed by a time: the day is not read on into the hour.
        Assert.Equal(New Date(2013, 5, 3), d_ConvertDateFieldToDate("2013-5-3 10:00:00", Date.FromOADate(0)))
        ' A day-monthname-year date.
        Assert.Equal(New Date(2012, 2, 12), d_ConvertDateFieldToDate("12-Feb-2012", Date.FromOADate(0)))
        ' The heading written back reads the same.
        Assert.Equal("<!--itemstart 31057 700 31/05/2013 00:49:02--><--Cites 56--><!--Info 1.0 GBP-->",
                     s_MakeFeedItemHeading(New Date(2013, 5, 31, 0, 49, 2), 31057, 700, 56, "1.0 GBP"))
        ' Day file names, with either folder separator and with a time.
        Assert.Equal(New Date(2013, 5, 31), d_GetDateFromFileName("/data/p/time series/2013.5.31.xml"))
        Assert.Equal(New Date(2013, 5, 31), d_GetDateFromFileName("C:\data\p\time series\2013.5.31.xml"))
        ' Dotted fields after the day are read as hour and minute.
        Assert.Equal(New Date(2007, 2, 3, 17, 30, 0), d_GetDateFromFileName("C:\data\2007.2.3.17.30.xml"))
    End Sub

    <Fact>
    Public Sub PostsCollectedAfterOpeningTheSearchWindowAreIndexedLater()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        For i = 1 To 3
            d("2013.6." & i) = "<!--itemstart " & i & " 1 " & Format(i, "00") & "/06/2013 10:00:00-->" & vbCrLf & "day" & Chr(96 + i) & " common" & vbCrLf
        Next
        Dim sData As String = s_MakeProject(d)
        Dim sHits As String
        TestDialogs.Ui(Sub()
                           ' The newest day is held back, and the search window tidies the date-sorted folder.
                           igDaysBeforeFeedToCollect = 1 : igDaysAfterFeedToCollect = 0
                           IndexProject(sData, "p", False)
                           igDaysBeforeFeedToCollect = 8 : igDaysAfterFeedToCollect = 2
                           ' The private method is called by reflection on the window's default
                           ' instance.
                           GetType(frmSearch).GetMethod("EmptyUnusedFoldersIfNecessary", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSearch.DefInstance, Nothing)
                           ' New posts arrive and the project is indexed again.
                           File.WriteAllText(sData & "/p/time series/2013.6.4.xml", "<!--itemstart 1 2 04/06/2013 09:00:00-->" & vbCrLf & "dayd common" & vbCrLf)
                           IndexProject(sData, "p", True)
                           sHits = s_Search("common") & " " & s_Search("dayc") & " " & s_Search("dayd")
                       End Sub)
        ' The held-back third day is indexed on the later run ("dayc" gives 3), and the new post
        ' follows as item 4.
        Assert.Equal("1,2,3,4 3 4", sHits)
    End Sub

End Class
