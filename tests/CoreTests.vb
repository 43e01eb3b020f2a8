''' <summary>
''' Tests of the data and index core: indexing a project, the Index and Advanced1 operations, the
''' Various Feed Operations window, merging, loading and saving project files, and the rules they
''' rest on.
''' </summary>
Public Class CoreTests

    ''' <summary>Four posts by two authors over two days, in the on-disk format.</summary>
    Private Shared Function d_TwoDays() As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "apples and bananas" & vbCrLf & "fresh today" & vbCrLf &
                         "<!--itemstart 2 2 30/05/2013 11:00:00--><--Cites 3-->" & vbCrLf & "cherries today" & vbCrLf
        d("2013.5.31") = "<!--itemstart 3 1 31/05/2013 09:00:00-->" & vbCrLf & "durian smells" & vbCrLf &
                         "<!--itemstart 4 2 31/05/2013 12:30:00-->" & vbCrLf & "elderberry wine today" & vbCrLf
        Return d
    End Function

    ''' <summary>Makes a data folder holding a project in the on-disk format; returns the data folder.</summary>
    Private Shared Function s_MakeProject(ByVal dDays As Dictionary(Of String, String), Optional ByVal sProject As String = "p", Optional ByVal sData As String = "") As String
        If sData = "" Then sData = Path.Combine(Path.GetTempPath(), "coretest" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(sData, sProject, "time series"))
        File.WriteAllText(Path.Combine(sData, sProject, "rssindex.txt"),
            "1" & vbTab & "http://twitter.com/alice" & vbTab & "60" & vbTab & "q" & vbTab & "alice" & vbCrLf &
            "2" & vbTab & "http://twitter.com/bob" & vbTab & "60" & vbTab & "q" & vbTab & "bob" & vbCrLf)
        For Each kv In dDays
            File.WriteAllText(Path.Combine(sData, sProject, "time series", kv.Key & ".xml"), kv.Value)
        Next
        Return sData
    End Function

    ''' <summary>Opens a project as frmWizard's OpenSelectedProject does, from a clean state.</summary>
    Private Shared Sub OpenProject(ByVal sData As String, Optional ByVal sProject As String = "p")
        sgRSSDataFolder = sData & "\"
        sgActiveProject = sProject & "\"
        sgTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
        sgTimeSeriesDateSortedDirectory = sgRSSDataFolder & sgActiveProject & "time series date sorted\"
        igOrderedTimeSeriesFileCount = 0
        igLastFeedItemIDUsed = 0
        igFeedOfItem = Nothing
        igFeedIndexItemList = Nothing
        LoadFeedDataFromRssindex()
        LoadRSSIndexingOptionsFile(True, False)
        LoadTimeSeriesGlobalArrays(0)
        LoadTimeSeriesFileListIntoGlobalVariables(0)
        InitialiseVocabulary(sgRSSDataFolder & sgActiveProject & "vocabulary", 10000, False, False)
        If File.Exists(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\ListOfFeedIDsOfAllItems.dat") Then LoadFeedIDsOfAllItemsFromFile()
    End Sub

    ''' <summary>Opens and indexes a project (Index > Build New Index), then reopens it.</summary>
    Private Shared Sub IndexProject(ByVal sData As String, Optional ByVal sProject As String = "p", Optional ByVal bUpToLastDay As Boolean = True)
        OpenProject(sData, sProject)
        bgIndexUpToLastDay = bUpToLastDay
        IndexWholeProject(mdiMain.DefInstance, True)
        OpenProject(sData, sProject)
    End Sub

    ''' <summary>The item IDs matching a query, as the search window asks for them (plurals removed first).</summary>
    Private Shared Function s_Search(ByVal sQuery As String) As String
        Dim iWordID() As Integer, iWordIDCount As Integer, iItemID() As Integer, iItemIDCount As Integer
        If bgBasicStemmingNoPlurals Then RemoveAllPlurals(sQuery)
        GetArrayOfRSSItemsContainingBooleanString(sQuery, iWordID, iWordIDCount, iItemID, iItemIDCount, 0)
        Dim lst As New List(Of Integer)
        For i = 1 To iItemIDCount : lst.Add(iItemID(i)) : Next
        lst.Sort()
        Return String.Join(",", lst)
    End Function

    Private Shared Function s_Read(ByVal sData As String, ByVal sRelative As String) As String
        Return File.ReadAllText(Path.Combine(sData, sRelative.Replace("\", "/")))
    End Function

    <Fact>
    Public Sub IndexingAProjectIndexesEveryPostSoThatSearchFindsIt()
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim sHits As New List(Of String)
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           For Each q In {"apples", "fresh", "cherries", "durian", "wine", "today"}
                               sHits.Add(s_Search(q))
                           Next
                       End Sub)
        Assert.Empty(TestDialogs.Seen)
        Assert.Equal({"1", "1", "2", "3", "4", "1,2,4"}, sHits.ToArray)
        Assert.Contains("elderberry wine today", s_Read(sData, "p\time series plain text\2013.5.31.xml"))
        Assert.Contains("<!--itemstart 4 2 31/05/2013 12:30:00-->", s_Read(sData, "p\time series plain text\2013.5.31.xml"))
        Dim sVocab As String = s_Read(sData, "p\vocabulary.txt")
        For Each w In {"apple", "fresh", "today" & vbTab & "3", "durian", "elderberry"}
            Assert.Contains(w, sVocab)
        Next
        Dim sTimeSeries() As String = File.ReadAllLines(Path.Combine(sData, "p", "TimeSeries.txt"))
        Assert.Equal(3, sTimeSeries.Length)
        Assert.StartsWith("2013.5.30" & vbTab & "-41424.0000" & vbTab & "2" & vbTab, sTimeSeries(1))
        Assert.Equal("4", sTimeSeries(2).Split(vbTab)(4))
        Assert.Equal({0, 1, 2, 1, 2}, igFeedOfItem)
        Assert.True(File.Exists(Path.Combine(sData, "p", "complete index", "index.rev.page0.dat")))
    End Sub

    <Fact>
    Public Sub IndexingLeavesTheNewestDaysForALaterRunUnlessIndexingUpToTheLastDay()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        For i = 1 To 12
            d("2013.6." & i) = "<!--itemstart " & i & " 1 " & Format(i, "00") & "/06/2013 10:00:00-->" & vbCrLf & "day" & Chr(96 + i) & " common" & vbCrLf
        Next
        Dim sData As String = s_MakeProject(d)
        Dim sFirst, sSecond As String
        TestDialogs.Ui(Sub()
                           IndexProject(sData, "p", False)
                           sFirst = igOrderedTimeSeriesFileCount & ":" & s_Search("common")
                           ' Index > Alter max days before and after today: 1 and 0.
                           igDaysBeforeFeedToCollect = 1
                           igDaysAfterFeedToCollect = 0
                           IndexProject(sData, "p", False)
                           sFirst &= " " & igOrderedTimeSeriesFileCount
                           igDaysBeforeFeedToCollect = 8
                           igDaysAfterFeedToCollect = 2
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
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "red apple pie" & vbCrLf &
                         "<!--itemstart 2 2 30/05/2013 11:00:00-->" & vbCrLf & "green apple tart" & vbCrLf &
                         "<!--itemstart 3 1 30/05/2013 12:00:00-->" & vbCrLf & "red cherry pie" & vbCrLf &
                         "<!--itemstart 4 2 30/05/2013 13:00:00-->" & vbCrLf & "blue sky" & vbCrLf
        Dim sData As String = s_MakeProject(d)
        Dim sQueries() As String = {"apple", "tart pie", "red and pie", "apple or sky", "apple -green", "-red",
                                    """apple pie""", "pie -""red cherry""", "(apple or cherry) and red", "apple -(green tart)"}
        Dim sExpected() As String = {"1,2", "1,2,3", "1,3", "1,2,4", "1", "2,4", "1", "1", "1,3", "1"}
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
                           ' Rename all index file extensions, and back
                           RenameVocabularyAndAllIndexFileExtensions("dat", "bin")
                           sAfterRename = File.Exists(sData & "/p/vocabulary.left.bin") & " " &
                               Directory.GetFiles(sData & "/p/complete index", "*.dat").Length & " " &
                               Directory.GetFiles(sData & "/p/daily index/2013.5.31", "*.dat").Length
                           RenameVocabularyAndAllIndexFileExtensions("bin", "dat")
                           ' Delete entire index
                           DeleteVocabularyAndAllIndex()
                           DeleteItemFeedIndex()
                           bDeleted = Not File.Exists(sData & "/p/vocabulary.txt") AndAlso Not File.Exists(sData & "/p/TimeSeries.txt") AndAlso
                               Directory.GetFiles(sData & "/p", "*.dat", SearchOption.AllDirectories).Length = 0
                           ' The next start indexes the project again.
                           IndexProject(sData)
                           sAfterRebuild = s_Search("durian") & " " & s_Search("today")
                       End Sub)
        Assert.Equal("0,1,3,2,4", sList)
        Assert.Equal("0,2,4", sEnds)
        Assert.Equal("True 0 0", sAfterRename)
        Assert.True(bDeleted)
        Assert.Equal("3 1,2,4", sAfterRebuild)
    End Sub

    <Fact>
    Public Sub FilteringTimeSeriesFilesForNonAsciiRemovesThoseCharactersBeforeIndexing()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "café naïve plain" & vbCrLf
        Dim sData As String = s_MakeProject(d)
        Dim sHits As String
        TestDialogs.Ui(Sub()
                           bgFilterNonASCIIFromTimeSeriesFile = True
                           Try
                               IndexProject(sData)
                           Finally
                               bgFilterNonASCIIFromTimeSeriesFile = False
                           End Try
                           sHits = s_Search("caf") & " " & s_Search("nave") & " " & s_Search("plain")
                       End Sub)
        Assert.Contains("caf nave plain", s_Read(sData, "p\time series plain text\2013.5.30.xml"))
        Assert.Equal("1 1 1", sHits)
    End Sub

    <Fact>
    Public Sub MakingDailyFeedsJoinsEachAuthorsPostsOfADayAndUpdatesLater()
        TestDialogs.Reset()
        Dim d As New Dictionary(Of String, String)
        d("2013.5.30") = "<!--itemstart 1 1 30/05/2013 10:00:00-->" & vbCrLf & "apples" & vbCrLf &
                         "<!--itemstart 2 2 30/05/2013 11:00:00-->" & vbCrLf & "cherries" & vbCrLf &
                         "<!--itemstart 3 1 30/05/2013 12:00:00-->" & vbCrLf & "figs" & vbCrLf
        d("2013.5.31") = "<!--itemstart 4 1 31/05/2013 09:00:00-->" & vbCrLf & "durian" & vbCrLf &
                         "<!--itemstart 5 2 31/05/2013 12:00:00-->" & vbCrLf & "wine" & vbCrLf
        Dim sData As String = s_MakeProject(d)
        Dim sWhole As String = sData & "/p.Whole Feeds/time series plain text/"
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ConvertAllNewIndividualFeedsToAggregatedDailyFeeds()
                       End Sub)
        ' One record for each author: alice's two posts of the day are joined.
        Dim sRecords() As String = File.ReadAllText(sWhole & "2013.5.30.xml").Split({"<!--itemstart "}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(2, sRecords.Length)
        Assert.Matches("^1 1 30/05/2013(.|\n)*apples(.|\n)*figs", sRecords(0).Replace(vbCr, ""))
        Assert.Matches("^2 2 30/05/2013(.|\n)*cherries", sRecords(1).Replace(vbCr, ""))
        Assert.StartsWith("<!--itemstart 3 1 31/05/2013", File.ReadAllText(sWhole & "2013.5.31.xml"))
        ' A new day is collected, indexed and added to the whole-feed project.
        File.WriteAllText(sData & "/p/time series/2013.6.1.xml", "<!--itemstart 1 2 01/06/2013 09:00:00-->" & vbCrLf & "grapes" & vbCrLf)
        TestDialogs.Answer("Yes", "No")
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           ConvertAllNewIndividualFeedsToAggregatedDailyFeeds()
                       End Sub)
        Assert.StartsWith("<!--itemstart 5 2 01/06/2013", File.ReadAllText(sWhole & "2013.6.1.xml"))
        Assert.Contains("to [2013.6.1]", File.ReadAllText(sData & "/p.Whole Feeds/about.txt"))
    End Sub

    ''' <summary>Writes a word-to-items page file as indexing does, one (word, item) pair per array slot.</summary>
    Private Shared Sub SaveIndexPages(ByVal sBase As String, ByVal iWords() As Integer, ByVal iItems() As Integer)
        Dim iX(iWords.Length) As Integer, iY(iWords.Length) As Integer
        For i = 1 To iWords.Length
            iX(i) = iWords(i - 1) : iY(i) = iItems(i - 1)
        Next
        Directory.CreateDirectory(Path.GetDirectoryName(sBase.Replace("\", "/")))
        SaveArrayAsBinaryFilesInPages(sBase, iX, iY, iWords.Length, ARRAY_SAVE_UNIQUE_TARGET_LIST_FORMAT, 0, 0, 0, -1)
    End Sub

    ''' <summary>The pages of a paged file as "word:items" groups.</summary>
    Private Shared Function s_Pages(ByVal sFile As String) As String
        Dim pf As New PagedFile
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
                           CombineTwoBinaryPagedFiles32(sDir & "\main.page11.dat", sDir & "\daily\b\index.rev.page11.dat")
                       End Sub)
        Assert.Empty(TestDialogs.Seen)
        Assert.Equal("3:1,2", s_Pages(sDir & "/daily/a/index.rev.page11.dat"))
        Assert.Equal("3:1,2,5", s_Pages(sDir & "/complete/index.rev.page11.dat"))
        Assert.Equal("4:1,6", s_Pages(sDir & "/complete/index.rev.page14.dat"))
        Assert.Equal("40:2", s_Pages(sDir & "/complete/index.rev.page37.dat"))
        Assert.Equal("3:1,2,5", s_Pages(sDir & "/main.page11.dat"))
        ' Advanced1 > Test page file loading prints the pages.
        Dim pf As New PagedFile
        pf.b_LoadAllPageFileData(sDir & "/complete/index.rev.page11.dat")
        Using sw As New StreamWriter(sDir & "/pages.txt")
            pf.PrintPages(sw)
        End Using
        Assert.Contains("1 [3,3:1,2,5,]", File.ReadAllText(sDir & "/pages.txt"))
    End Sub

    <Fact>
    Public Sub LoadingSentimentStrengthsGivesEachPostItsScores()
        TestDialogs.Reset()
        Dim sData As String = s_MakeProject(d_TwoDays())
        Dim sScores As String
        TestDialogs.Ui(Sub()
                           IndexProject(sData)
                           File.WriteAllText(sData & "/p/Item and Feed IDs/sentiment.txt", "Item" & vbTab & "PosEmo" & vbTab & "NegEmo" & vbCrLf &
                                             "1" & vbTab & "3" & vbTab & "-1" & vbCrLf & "4" & vbTab & "1" & vbTab & "-4" & vbCrLf)
                           bgEmoLoaded = False
                           LoadSentimentStrengths(sgRSSDataFolder & sgActiveProject & "Item and Feed IDs\sentiment.txt")
                           sScores = bgEmoLoaded & " " & String.Join(",", igItemPosEmo) & " " & String.Join(",", igItemNegEmo)
                       End Sub)
        Assert.Equal("True 0,3,0,0,1 0,-1,0,0,-4", sScores)
    End Sub

End Class
