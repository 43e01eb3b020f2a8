''' <summary>
''' Test helper shared by the test classes: the web stand-in, started on a free port with the
''' program pointed at it, and the item IDs a query finds in the open project.
''' </summary>
Public Module TestWebStandIn
    ''' <summary>The stand-in's sample data in the repository, found from the test build's folder.</summary>
    Public ReadOnly sStandInSampleData As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestDialogs).Assembly.Location), "..", "..", "..", "..", "stubs", "WebStandIn", "data"))

    ''' <summary>Starts a stand-in that serves sDataFolder and sets the program's WebStandInAddress to it.</summary>
    Public Function StartWebStandIn(ByVal sDataFolder As String) As WebStandIn.WebStandInServer
        Dim iPort As Integer = WebStandIn.WebStandInServer.i_FreePort()
        Dim server As New WebStandIn.WebStandInServer(iPort, sDataFolder)
        server.Start()
        MozdehTwitterTimeSeriesAnalysis.My.MySettings.Default("WebStandInAddress") = "http://127.0.0.1:" & iPort & "/"
        Return server
    End Function

    ''' <summary>The item IDs matching a query, as the search window asks for them (plurals removed first).</summary>
    Public Function s_Search(ByVal sQuery As String) As String
        Dim iWordID() As Integer, iWordIDCount As Integer, iItemID() As Integer, iItemIDCount As Integer
        If bgBasicStemmingNoPlurals Then RemoveAllPlurals(sQuery)
        GetArrayOfRSSItemsContainingBooleanString(sQuery, iWordID, iWordIDCount, iItemID, iItemIDCount, 0)
        Dim lst As New List(Of Integer)
        For i = 1 To iItemIDCount : lst.Add(iItemID(i)) : Next
        lst.Sort()
        Return String.Join(",", lst)
    End Function
End Module
