Imports System.Reflection

''' <summary>
''' Tests of the search window and the word analyses: each job run through frmSearch's own
''' handlers on a small indexed project, then the rules they rest on (query parsing, filters,
''' chi-square ranking, spam marking, co-word counting).
''' </summary>
Public Class SearchTests

    Private Shared sData As String

    ''' <summary>
    ''' Fifteen posts by three authors (two female, one male; two labels; two countries) over three
    ''' days, indexed once for the class; posts 7, 8 and 15 are the same text, so 8 and 15 are
    ''' left blank by the index.
    ''' </summary>
    Private Shared Sub MakeAndIndexProject()
        If sData IsNot Nothing Then Return
        sData = Path.Combine(Path.GetTempPath(), "searchtest" & Guid.NewGuid.ToString("N"))
        Dim sProject As String = Path.Combine(sData, "p")
        Directory.CreateDirectory(Path.Combine(sProject, "time series"))
        File.WriteAllText(Path.Combine(sProject, "rssindex.txt"),
            "1" & vbTab & "alice" & vbTab & "60" & vbTab & "fruit" & vbTab & "Alice Smith" & vbTab & "UK" & vbCrLf &
            "2" & vbTab & "bob" & vbTab & "60" & vbTab & "veg" & vbTab & "Bob Jones" & vbTab & "US" & vbCrLf &
            "3" & vbTab & "carol" & vbTab & "60" & vbTab & "fruit" & vbTab & "Carol White" & vbTab & "UK" & vbCrLf)
        Dim sDays() As String = {"2013.5.30", "2013.5.31", "2013.6.1"}
        Dim sPosts()() As String = {
            New String() {"1 1 30/05/2013 10:00:00--><--Cites 3", "red apple pie is lovely", "2 2 30/05/2013 11:00:00", "green apple tart is awful",
                          "3 3 30/05/2013 12:00:00--><--Cites 10", "red cherry pie for tea", "4 1 30/05/2013 13:00:00", "blue sky today",
                          "5 2 30/05/2013 14:00:00", "carrots and peas for tea"},
            New String() {"6 3 31/05/2013 09:00:00", "apple juice with breakfast", "7 2 31/05/2013 10:00:00--><--Cites 1", "buy cheap pills now",
                          "8 2 31/05/2013 10:30:00", "buy cheap pills now", "9 1 31/05/2013 12:30:00", "apple crumble and custard for tea",
                          "10 3 31/05/2013 15:00:00", "rain again today"},
            New String() {"11 1 01/06/2013 09:00:00", "sunny day for apple picking", "12 2 01/06/2013 10:00:00--><--Cites 5", "peas and beans in the garden",
                          "13 3 01/06/2013 11:00:00", "cherry blossom in the park", "14 1 01/06/2013 16:00:00", "apple pie again for tea",
                          "15 2 01/06/2013 17:00:00", "buy cheap pills now"}}
        For iDay = 0 To 2
            Dim sb As New Text.StringBuilder
            For i = 0 To sPosts(iDay).Length - 1 Step 2
                sb.Append("<!--itemstart " & sPosts(iDay)(i) & "-->" & vbCrLf & sPosts(iDay)(i + 1) & vbCrLf)
            Next
            File.WriteAllText(Path.Combine(sProject, "time series", sDays(iDay) & ".xml"), sb.ToString)
        Next
        File.WriteAllText(Path.Combine(sData, "Female Names.txt"), "alice" & vbCrLf & "carol" & vbCrLf)
        File.WriteAllText(Path.Combine(sData, "Male Names.txt"), "bob" & vbCrLf)
        OpenProject()
        bgIndexUpToLastDay = True
        IndexWholeProject(mdiMain.DefInstance, True)
    End Sub

    ''' <summary>Opens the project as frmWizard's OpenSelectedProject does, from a clean state.</summary>
    Private Shared Sub OpenProject()
        sgRSSDataFolder = sData & "\"
        sgActiveProject = "p\"
        sgTimeSeriesDirectory = sgRSSDataFolder & sgActiveProject & "time series\"
        sgTimeSeriesDateSortedDirectory = sgRSSDataFolder & sgActiveProject & "time series date sorted\"
        sgReportsFolder = sgRSSDataFolder & sgActiveProject & "reports"
        sgSubprojectFolder = sgRSSDataFolder & sgActiveProject & "subprojects"
        sgItemAndFeedIDFolder = sgRSSDataFolder & sgActiveProject & "Item and Feed IDs"
        sgGenderFolder = sgRSSDataFolder & "_gender\"
        twitter.sgDataSource = "Twitter"
        igOrderedTimeSeriesFileCount = 0
        igLastFeedItemIDUsed = 0
        igFeedOfItem = Nothing
        igFeedIndexItemList = Nothing
        igVocabItemCount = Nothing
        igVocabInComparisonCorpusCount = Nothing
        bgItemIsSpam = Nothing
        bgSubProjectSelected = False
        sgSubProjectName = ""
        bgFeedGenderLoaded = False
        bgEmoLoaded = False
        bgItemLengthsLoaded = False
        igFeedItemCitations = Nothing
        igMaxCitations = 0
        LoadFeedDataFromRssindex()
        LoadRSSIndexingOptionsFile(True, False)
        LoadTimeSeriesGlobalArrays(0)
        LoadTimeSeriesFileListIntoGlobalVariables(0)
        InitialiseVocabulary(sgRSSDataFolder & sgActiveProject & "vocabulary", 10000, False, False)
        If File.Exists(sgItemAndFeedIDFolder & "\ListOfFeedIDsOfAllItems.dat") Then LoadFeedIDsOfAllItemsFromFile()
        LoadGlobalCitationFile()
    End Sub

    ''' <summary>Indexes the project if need be, opens it and gives a fresh search window on it.</summary>
    Private Shared Function frm_OpenSearch() As frmSearch
        TestDialogs.Reset()
        Dim frm As frmSearch = Nothing
        TestDialogs.Ui(Sub()
                           MakeAndIndexProject()
                           OpenProject()
                           frmSearch.DefInstance.Dispose()
                           frm = frmSearch.DefInstance
                           frm.InitialiseDateControlFromIndex()
                           frm.txtNumberOfResultsToShow.Text = "3"
                       End Sub)
        Return frm
    End Function

    ''' <summary>Calls one of the window's own (private) event handlers.</summary>
    Private Shared Sub Handle(ByVal frm As frmSearch, ByVal sHandler As String, Optional ByVal e As EventArgs = Nothing, Optional ByVal oSender As Object = Nothing)
        Dim m As MethodInfo = GetType(frmSearch).GetMethod(sHandler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Try
            m.Invoke(frm, {oSender, If(e, EventArgs.Empty)})
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Sub

    ''' <summary>Types a query and presses Enter in the query box; returns the matching item IDs, sorted.</summary>
    Private Shared Function s_Search(ByVal frm As frmSearch, ByVal sQuery As String) As String
        frm.txtSearch.Text = sQuery
        Handle(frm, "txtSearch_KeyPress", New KeyPressEventArgs(ChrW(13)))
        Dim lst As New List(Of Integer)
        For i = 1 To frm.igMatchingItemIDCount : lst.Add(frm.igMatchingItemID(i)) : Next
        lst.Sort()
        Return String.Join(",", lst)
    End Function

    Private Shared Function s_Report(ByVal sName As String) As String
        Return File.ReadAllText(Path.Combine(sData, "p", "reports", sName))
    End Function

    <Fact>
    Public Sub SearchListsMatchesPageByPageWithChartsAndSummary()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim sRows As New List(Of String)
        Dim sIds As String = ""
        TestDialogs.Ui(Sub()
                           sIds = s_Search(frm, "apple")
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                           Handle(frm, "cmdNext_Click")
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                           Handle(frm, "cmdPrevious_Click")
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                           frm.cboSortBy.SelectedItem = "Date (descending)"
                           sRows.Add(String.Join("|", frm.lstFeedItems.Items.Cast(Of Object).Skip(1).Select(Function(o) CStr(o).Substring(0, 6))))
                       End Sub)
        Assert.Equal("1,2,6,9,11,14", sIds)
        Assert.StartsWith("6 matches out of 15", frm.Text)
        Assert.Equal({"000001|000002|000006", "000009|000011|000014", "000001|000002|000006", "000014|000011|000009"}, sRows.ToArray)
        ' The time series chart has one point per day with matches: 2, 2 and 2.
        Assert.Equal({2.0, 2.0, 2.0}, frm.chtRetweets.Series(0).Points.Select(Function(p) p.YValues(0)).ToArray)
    End Sub

    <Fact>
    Public Sub ClickingAResultShowsThePostAndItsAuthor()
        Dim frm As frmSearch = frm_OpenSearch()
        TestDialogs.Ui(Sub()
                           s_Search(frm, "custard")
                           frm.lstFeedItems.SelectedIndex = 1
                       End Sub)
        Assert.Contains("Tweeter 1 Info", frm.txtSnippet.Text)
        Assert.Contains("Alice Smith From: UK", frm.txtSnippet.Text)
        Assert.Contains("Tweet #9", frm.txtSnippet.Text)
        Assert.Contains("apple crumble and custard for tea", frm.txtSnippet.Text)
    End Sub

    <Fact>
    Public Sub QueriesTakeWordsPhrasesBracketsExclusionsWildcardsAndDays()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim sQueries() As String = {"apple -pie", "red and pie", """apple pie""", "(apple or cherry) and red", "tea -pie -custard", "apple [2-3]", "cher*"}
        Dim sHits As New List(Of String)
        TestDialogs.Ui(Sub()
                           For Each q In sQueries
                               sHits.Add(s_Search(frm, q))
                           Next
                       End Sub)
        Assert.Equal({"2,6,9,11", "1,3", "1,14", "1,3", "5", "6,9,11,14", "3,13"}, sHits.ToArray)
        ' The wildcard is offered for expansion, and the query box shows the words it stands for.
        Assert.Contains(TestDialogs.Seen, Function(s) s.Contains("Replace cher* with 1 words"))
        Assert.Equal("cherry", frm.txtSearch.Text.Trim)
    End Sub

    <Fact>
    Public Sub EachFilterNarrowsTheMatchesAndRunsTheSearchAgain()
        Dim frm As frmSearch = frm_OpenSearch()
        Dim sHits As New List(Of String)
        Dim bCancel As Boolean
        TestDialogs.Ui(Sub()
                           ReDim igItemPosEmo(15) : ReDim igItemNegEmo(15)
                           For i = 1 To 15 : igItemPosEmo(i) = 1 : igItemNegEmo(i) = 1 : Next
                           igItemPosEmo(1) = 3 : igItemNegEmo(2) = 4
                           bgEmoLoaded = True
                           igFeedItemCitations = {0, 3, 0, 10, 0, 0, 0, 1, 0, 0, 0, 0, 5, 0, 0, 0}
                           igMaxCitations = 10
                           sHits.Add(s_Search(frm, ""))
                           Dim aFilters() As Action = {
                               Sub() frm.cboFeedTypeName.Text = "veg",
                               Sub() frm.cboGender.Text = "Female",
                               Sub() frm.cboUserCountry.Text = "US",
                               Sub() frm.txtMinCitations.Text = "3",
                               Sub() frm.txtURLPart.Text = "carol",
                               Sub() frm.txtMinNeg.Text = "3",
                               Sub() frm.txtMinPos.Text = "2",
                               Sub() frm.chkFilterOutDuplicates.Checked = True}
                           For Each a In aFilters
                               frm.ResetSearchParameters()
                               s_Search(frm, "")
                               a()
                               sHits.Add(s_Search(frm, ""))
                           Next
                           ' Sentiment strengths run from 1 to 5.
                           frm.txtMaxPos.Text = "7"
                           Dim e As New ComponentModel.CancelEventArgs
                           Handle(frm, "txtSentiment_Validating", e, frm.txtMaxPos)
                           bCancel = e.Cancel
                       End Sub)
        Assert.Equal({"1,2,3,4,5,6,7,8,9,10,11,12,13,14,15", "2,5,7,8,12,15", "1,3,4,6,9,10,11,13,14", "2,5,7,8,12,15", "1,3,12", "3,6,10,13", "2", "1", "1,2,3,4,5,6,7,8,9,10,11,12,13,14"}, sHits.ToArray)
        Assert.True(bCancel)
    End Sub

End Class
