''' <summary>
''' The program's shared settings and Twitter members, used across the program as twitter.X.
''' </summary>
Module twitter

    ' ---- Shared members: variant flags, data source, caption nouns, helpers ----

    ''' <summary>
    ''' The address to call for a web service's root: the real one, or, when the setting
    ''' WebStandInAddress holds an address, the same host and path under that address.
    ''' </summary>
    Public Function s_WebRoot(ByVal sRealRoot As String) As String
        Dim sStandIn As String = My.Settings.WebStandInAddress
        If sStandIn = "" Then Return sRealRoot
        Return sStandIn & sRealRoot.Substring(sRealRoot.IndexOf("//") + 2)
    End Function

    ''' <summary>Set when a debugger is attached at the start: shows the utilities.</summary>
    Public bgDebugMode As Boolean = False
    ''' <summary>The academic research variant of the program (marked on the start window).</summary>
    Public bgAcademicResearchVersion As Boolean = False
    ''' <summary>Logs each text's sentiment result to SentiStrengthResultsLog.txt.</summary>
    Public bgLogResults As Boolean = False
    ''' <summary>The variant that always anonymises usernames.</summary>
    Public bgCompulsoryAnonymityVersion As Boolean = False

    ''' <summary>
    ''' Where the open project's data came from, such as "Twitter", "YouTube", "TikTok", "TikTok
    ''' videos" or "TripAdvisor"; "" when not known. Never Nothing.
    ''' </summary>
    Public sgDataSource As String = ""

    ''' <summary>What the data source calls the reposts of a post (a column heading and search label).</summary>
    Public sgRetweetsName As String = "Retweets"
    ''' <summary>What the data source calls an author, before the author's number.</summary>
    Public sgAuthorTypeName As String = "Tweeter "
    ''' <summary>What the data source calls a post, before the post's number.</summary>
    Public sgItemNameHash As String = "Tweet #"
    ''' <summary>What the data source calls a post.</summary>
    Public sgItemName As String = "tweet"

    ''' <summary>The web root of the program's pages: gender name lists, installation help.</summary>
    Public ReadOnly Property sgMozdehUrl As String
        Get
            Return s_WebRoot("https://mozdeh.example/")
        End Get
    End Property

    ''' <summary>The web root under which SentStrength_Data/ holds the sentiment lexicons.</summary>
    Public ReadOnly Property sgSentiStrengthUrl As String
        Get
            Return s_WebRoot("https://sentistrength.example/")
        End Get
    End Property

    ''' <summary>
    ''' Chi-square of the 2x2 table iAo iBo / iCo iDo (first row, second row). Expected counts are
    ''' row total × column total / N; 10, 20, 30, 40 give 12, 18, 28, 42 and about 0.794.
    ''' bUseYatesCorrection subtracts 0.5 from each |observed − expected|;
    ''' bYatesIfAnyExpectedUnder5 does so only when an expected count is under 5 (as
    ''' Stats.f_ChiSq1). An empty row or column gives 0.
    ''' </summary>
    Public Function f_ChiSq(ByVal iAo As Double, ByVal iBo As Double, ByVal iCo As Double, ByVal iDo As Double, ByVal bYatesIfAnyExpectedUnder5 As Boolean, ByVal bUseYatesCorrection As Boolean) As Double
        Dim N As Double = iAo + iBo + iCo + iDo
        If N <= 0 Then Return 0
        Dim Ae As Double = (iAo + iBo) * (iAo + iCo) / N
        Dim Be As Double = (iAo + iBo) * (iBo + iDo) / N
        Dim Ce As Double = (iCo + iDo) * (iAo + iCo) / N
        Dim De As Double = (iCo + iDo) * (iBo + iDo) / N
        If Ae = 0 OrElse Be = 0 OrElse Ce = 0 OrElse De = 0 Then Return 0

        Dim fCorrection As Double = 0
        If bUseYatesCorrection Then fCorrection = 0.5
        If bYatesIfAnyExpectedUnder5 AndAlso Math.Min(Math.Min(Ae, Be), Math.Min(Ce, De)) < 5 Then fCorrection = 0.5

        Return (Math.Abs(iAo - Ae) - fCorrection) ^ 2 / Ae +
               (Math.Abs(iBo - Be) - fCorrection) ^ 2 / Be +
               (Math.Abs(iCo - Ce) - fCorrection) ^ 2 / Ce +
               (Math.Abs(iDo - De) - fCorrection) ^ 2 / De
    End Function

    ''' <summary>
    ''' Turns each tab, carriage return and line feed in sText into a space, so that the text fits
    ''' in one column of a tab-delimited line.
    ''' </summary>
    Public Sub CleanTextFromTabCrLf(ByRef sText As String)
        If sText Is Nothing Then Exit Sub
        sText = s_StripLfCrTab(sText)
    End Sub

    ' ---- Twitter API ----

    ' ---- Networks and gender split of raw tweet files ----

    ''' <summary>
    ''' Builds two user networks from a raw tweets file (a header line, then one tweet a line, tab
    ''' separated, with 1-based iTextCol and iUserCol): sNetFile has an arrow from a tweeter to each
    ''' @user that the tweet mentions, and sCoNetFile a line between two @users mentioned in the same
    ''' tweet. The nodes of the first are chosen by iSelectionType (as in mdiMain.s_NameNetwork: 1
    ''' largest minimum of posts from and to, 2 most from + to, 3 most to, 4 most from, 5 the users
    ''' listed in sTweetersFile, 6 all users), at most iMaxNodes of them; the co-network takes the
    ''' users most often mentioned (the listed users for 5). sResFile lists every user with the
    ''' posts from and to them.
    ''' </summary>
    Public Sub TwitterCreateNetworkFromAtUserTweets(ByVal sRawTweetsFile As String, ByVal sTweetersFile As String, ByVal iTextCol As Integer, ByVal iUserCol As Integer, ByVal iMaxNodes As Integer, ByVal iSelectionType As Integer, ByVal bScaledNumbers As Boolean, ByVal sResFile As String, ByVal sNetFile As String, ByVal sCoNetFile As String, ByRef frmForm As Form)
        Dim sUser(1000) As String, iUserLessPtr(1000) As Integer, iUserMorePtr(1000) As Integer
        Dim iPostsFrom(1000) As Integer, iPostsTo(1000) As Integer
        Dim iUserCount As Integer
        Dim sTweeter As String = "", sAtUsers() As String = Nothing
        Dim i, j, iPos As Integer

        'Pass 1: posts from and to each user
        frmForm.Text = "Counting @users in " & sRawTweetsFile
        Application.DoEvents()
        Dim srTweets As New IO.StreamReader(sRawTweetsFile)
        Dim sLine As String = srTweets.ReadLine 'header
        If sLine IsNot Nothing Then sLine = srTweets.ReadLine
        Do Until sLine Is Nothing
            If b_GetTweeterAndAtUsers(sLine, iTextCol - 1, iUserCol - 1, sTweeter, sAtUsers) Then
                iPos = i_AddNetworkUser(sTweeter, sUser, iUserLessPtr, iUserMorePtr, iPostsFrom, iPostsTo, iUserCount)
                iPostsFrom(iPos) += 1
                For i = 0 To UBound(sAtUsers)
                    iPos = i_AddNetworkUser(sAtUsers(i), sUser, iUserLessPtr, iUserMorePtr, iPostsFrom, iPostsTo, iUserCount)
                    iPostsTo(iPos) += 1
                Next i
            End If
            sLine = srTweets.ReadLine
        Loop
        srTweets.Close()

        Dim iListed(iUserCount) As Integer
        If iSelectionType = 5 Then
            'the listed users, one a line, with or without @
            Dim srList As New IO.StreamReader(sTweetersFile)
            sLine = srList.ReadLine
            Do Until sLine Is Nothing
                sLine = s_TwitterUserName(sLine)
                If sLine <> "" Then
                    iPos = Trie.i_GetTriePositionForString(sLine, sUser, iUserLessPtr, iUserMorePtr, iUserCount, True)
                    If iPos > 0 Then iListed(iPos) = 1
                End If
                sLine = srList.ReadLine
            Loop
            srList.Close()
        End If

        'Scores for choosing the nodes
        Dim iScore(iUserCount) As Integer, iCoScore(iUserCount) As Integer
        For i = 1 To iUserCount
            Select Case iSelectionType
                Case 1 : iScore(i) = Math.Min(iPostsFrom(i), iPostsTo(i))
                Case 3 : iScore(i) = iPostsTo(i)
                Case 4 : iScore(i) = iPostsFrom(i)
                Case 5 : iScore(i) = iListed(i) * (iPostsFrom(i) + iPostsTo(i))
                Case Else : iScore(i) = iPostsFrom(i) + iPostsTo(i)
            End Select
            iCoScore(i) = iPostsTo(i)
            If iSelectionType = 5 Then iCoScore(i) *= iListed(i)
        Next i

        Dim sNodeName() As String = Nothing, iNodeOfUser() As Integer = Nothing, iNodes As Integer
        Dim sCoNodeName() As String = Nothing, iCoNodeOfUser() As Integer = Nothing, iCoNodes As Integer
        Dim iIndex() As Integer = i_SelectNetworkNodes(iScore, iUserCount, iMaxNodes, sUser, sNodeName, iNodeOfUser, iNodes)
        i_SelectNetworkNodes(iCoScore, iUserCount, iMaxNodes, sUser, sCoNodeName, iCoNodeOfUser, iCoNodes)

        'Pass 2: the links between the chosen users
        frmForm.Text = "Making networks of " & iNodes & " and " & iCoNodes & " users"
        Application.DoEvents()
        Dim iMatrix(iNodes, iNodes) As Integer, iCoMatrix(iCoNodes, iCoNodes) As Integer
        Dim iFrom, iTo, iAt() As Integer
        srTweets = New IO.StreamReader(sRawTweetsFile)
        sLine = srTweets.ReadLine
        If sLine IsNot Nothing Then sLine = srTweets.ReadLine
        Do Until sLine Is Nothing
            If b_GetTweeterAndAtUsers(sLine, iTextCol - 1, iUserCol - 1, sTweeter, sAtUsers) Then
                iFrom = iNodeOfUser(Trie.i_GetTriePositionForString(sTweeter, sUser, iUserLessPtr, iUserMorePtr, iUserCount, True))
                ReDim iAt(UBound(sAtUsers))
                For i = 0 To UBound(sAtUsers)
                    iAt(i) = Trie.i_GetTriePositionForString(sAtUsers(i), sUser, iUserLessPtr, iUserMorePtr, iUserCount, True)
                    If iFrom > 0 AndAlso iNodeOfUser(iAt(i)) > 0 Then iMatrix(iFrom, iNodeOfUser(iAt(i))) += 1
                Next i
                For i = 0 To UBound(iAt)
                    For j = i + 1 To UBound(iAt)
                        iTo = Math.Min(iCoNodeOfUser(iAt(i)), iCoNodeOfUser(iAt(j)))
                        If iTo > 0 Then iCoMatrix(iTo, Math.Max(iCoNodeOfUser(iAt(i)), iCoNodeOfUser(iAt(j)))) += 1
                    Next j
                Next i
            End If
            sLine = srTweets.ReadLine
        Loop
        srTweets.Close()

        'Node sizes: posts sent and received, scaled to the largest
        Dim fNodeSize(iNodes) As Single, fCoNodeSize(iCoNodes) As Single
        SetNetworkNodeSizes(sNodeName, iNodes, sUser, iUserLessPtr, iUserMorePtr, iUserCount, iPostsFrom, iPostsTo, True, fNodeSize)
        SetNetworkNodeSizes(sCoNodeName, iCoNodes, sUser, iUserLessPtr, iUserMorePtr, iUserCount, iPostsFrom, iPostsTo, False, fCoNodeSize)
        Matrices.SaveMatrixToPajekFileGenericWithNodeInfo(True, sNodeName, fNodeSize, Nothing, iNodes, iMatrix, sNetFile, Not bScaledNumbers)
        Matrices.SaveMatrixToPajekFileGenericWithNodeInfo(False, sCoNodeName, fCoNodeSize, Nothing, iCoNodes, iCoMatrix, sCoNetFile, Not bScaledNumbers)

        'Results: every user, in the order used to choose the nodes
        Dim swRes As New IO.StreamWriter(sResFile)
        swRes.WriteLine("User" & vbTab & "Posts from user mentioning @users" & vbTab & "Posts mentioning @user" & vbTab & "In network" & vbTab & "In co-network")
        For i = 1 To iUserCount
            iPos = iIndex(i)
            swRes.WriteLine(sUser(iPos) & vbTab & iPostsFrom(iPos) & vbTab & iPostsTo(iPos) & vbTab & (iNodeOfUser(iPos) > 0) & vbTab & (iCoNodeOfUser(iPos) > 0))
        Next i
        swRes.Close()

    End Sub

    ''' <summary>
    ''' Writes the files that the Network window reads beside a network made by
    ''' TwitterCreateNetworkFromAtUserTweets: (network).NodeInfo.txt, node name tab posts, and
    ''' (network).ArrowInfo.txt, node tab node tab post, one line for each post behind a link.
    ''' bFromToNetwork: the links are tweeter -> @user and a node's posts are those it sent;
    ''' otherwise the links join @users mentioned together and a node's posts are those mentioning it.
    ''' </summary>
    Public Sub MakeNetworkInfoFilesForTwitter(ByVal sNetFile As String, ByVal sRawTweetsFile As String, ByVal iUserCol As Integer, ByVal iTextCol As Integer, ByVal bFromToNetwork As Boolean)
        Dim sNode(1000) As String, iNodeLessPtr(1000) As Integer, iNodeMorePtr(1000) As Integer
        Dim iNodeCount As Integer
        Dim sLine As String, iPos As Integer

        'node names from the *Vertices part of the Pajek file: 1 "name" ...
        Dim srNet As New IO.StreamReader(sNetFile)
        sLine = srNet.ReadLine
        If sLine IsNot Nothing Then sLine = srNet.ReadLine
        Do Until sLine Is Nothing OrElse sLine.StartsWith("*")
            iPos = sLine.IndexOf("""")
            If iPos >= 0 Then
                If iNodeCount + 1 >= UBound(sNode) Then
                    ReDim Preserve sNode(2 * UBound(sNode))
                    ReDim Preserve iNodeLessPtr(UBound(sNode))
                    ReDim Preserve iNodeMorePtr(UBound(sNode))
                End If
                Trie.i_GetTriePositionForString(sLine.Substring(iPos + 1, sLine.IndexOf("""", iPos + 1) - iPos - 1), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount)
            End If
            sLine = srNet.ReadLine
        Loop
        srNet.Close()
        Dim sNodeInfo(iNodeCount) As String

        Dim sTweeter As String = "", sAtUsers() As String = Nothing, sText As String
        Dim i, j, iA As Integer
        Dim swArrows As New IO.StreamWriter(s_ChopFileNameExtension(sNetFile) & ".ArrowInfo.txt")
        Dim srTweets As New IO.StreamReader(sRawTweetsFile)
        sLine = srTweets.ReadLine
        If sLine IsNot Nothing Then sLine = srTweets.ReadLine
        Do Until sLine Is Nothing
            If b_GetTweeterAndAtUsers(sLine, iTextCol - 1, iUserCol - 1, sTweeter, sAtUsers) Then
                sText = sLine.Split(vbTab)(iTextCol - 1)
                If bFromToNetwork Then
                    iA = Trie.i_StringIsInTrie(sTweeter, sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount)
                    If iA > 0 Then
                        sNodeInfo(iA) &= sText & " | "
                        For i = 0 To UBound(sAtUsers)
                            If Trie.i_StringIsInTrie(sAtUsers(i), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount) > 0 Then swArrows.WriteLine(sTweeter & vbTab & sAtUsers(i) & vbTab & sText)
                        Next i
                    End If
                Else
                    For i = 0 To UBound(sAtUsers)
                        iA = Trie.i_StringIsInTrie(sAtUsers(i), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount)
                        If iA > 0 Then
                            sNodeInfo(iA) &= sText & " | "
                            For j = i + 1 To UBound(sAtUsers)
                                If Trie.i_StringIsInTrie(sAtUsers(j), sNode, iNodeLessPtr, iNodeMorePtr, iNodeCount) > 0 Then swArrows.WriteLine(sAtUsers(i) & vbTab & sAtUsers(j) & vbTab & sText)
                            Next j
                        End If
                    Next i
                End If
            End If
            sLine = srTweets.ReadLine
        Loop
        srTweets.Close()
        swArrows.Close()

        Dim swNodes As New IO.StreamWriter(s_ChopFileNameExtension(sNetFile) & ".NodeInfo.txt")
        For i = 1 To iNodeCount
            If sNodeInfo(i) <> "" Then swNodes.WriteLine(sNode(i) & vbTab & sNodeInfo(i).Substring(0, sNodeInfo(i).Length - 3))
        Next i
        swNodes.Close()
    End Sub

    ''' <summary>
    ''' Splits a raw tweets file (header line first) into (file)_Male.txt and (file)_Female.txt by
    ''' the gender inferred from the first name of each tweet's author (the "Author" column, else
    ''' column 8) with the project's male and female name lists. Both files start with the header.
    ''' </summary>
    Public Sub SplitRawDataFolderByGender(ByVal sRawTweetsFile As String)
        Dim sMaleFile As String = sgRSSDataFolder & "\Male Names.txt"
        Dim sFemaleFile As String = sgRSSDataFolder & "\Female Names.txt"
        If Not IO.File.Exists(sMaleFile) Then sMaleFile = sgGenderFolder & "Male Names.txt"
        If Not IO.File.Exists(sFemaleFile) Then sFemaleFile = sgGenderFolder & "Female Names.txt"

        Dim srTweets As New IO.StreamReader(sRawTweetsFile)
        Dim sLine As String = srTweets.ReadLine
        If sLine Is Nothing Then srTweets.Close() : Exit Sub
        Dim iAuthorCol As Integer = Array.IndexOf(sLine.Split(vbTab), "Author")
        If iAuthorCol < 0 Then iAuthorCol = 7
        Dim swMale As New IO.StreamWriter(s_ChopFileNameExtension(sRawTweetsFile) & "_Male.txt")
        Dim swFemale As New IO.StreamWriter(s_ChopFileNameExtension(sRawTweetsFile) & "_Female.txt")
        swMale.WriteLine(sLine)
        swFemale.WriteLine(sLine)
        Dim sFields() As String
        sLine = srTweets.ReadLine
        Do Until sLine Is Nothing
            sFields = sLine.Split(vbTab)
            If UBound(sFields) >= iAuthorCol AndAlso sFields(iAuthorCol) <> "" Then
                Select Case i_InferGenderFromName(sFields(iAuthorCol), sMaleFile, sFemaleFile)
                    Case MALE : swMale.WriteLine(sLine)
                    Case FEMALE : swFemale.WriteLine(sLine)
                End Select
            End If
            sLine = srTweets.ReadLine
        Loop
        srTweets.Close()
        swMale.Close()
        swFemale.Close()
    End Sub

    ''' <summary>
    ''' A tweeter or @user as a node name: lower case, with no leading @ and no address before the
    ''' last / (so "https://twitter.com/Ann_B" and "@ann_b" both give "ann_b").
    ''' </summary>
    Private Function s_TwitterUserName(ByVal sUser As String) As String
        sUser = sUser.Trim.ToLower.TrimEnd("/"c)
        Return sUser.Substring(sUser.LastIndexOf("/") + 1).TrimStart("@"c)
    End Function

    ''' <summary>
    ''' The tweeter of a raw data line and the different @users that its text mentions, other than
    ''' the tweeter. False when the line is too short or mentions nobody.
    ''' </summary>
    Private Function b_GetTweeterAndAtUsers(ByRef sLine As String, ByVal iTextCol As Integer, ByVal iUserCol As Integer, ByRef sTweeter As String, ByRef sAtUsers() As String) As Boolean
        Dim sFields() As String = sLine.Split(vbTab)
        If UBound(sFields) < Math.Max(iTextCol, iUserCol) Then Return False
        sTweeter = s_TwitterUserName(sFields(iUserCol))
        If sTweeter = "" Then Return False
        Dim sText As String = sFields(iTextCol)
        Dim sFound As String = "|", sAt As String
        Dim iEnd As Integer
        Dim iPos As Integer = sText.IndexOf("@")
        Do While iPos >= 0
            iEnd = iPos + 1
            Do While iEnd < sText.Length AndAlso (Char.IsLetterOrDigit(sText(iEnd)) OrElse sText(iEnd) = "_"c)
                iEnd += 1
            Loop
            sAt = sText.Substring(iPos + 1, iEnd - iPos - 1).ToLower
            If sAt <> "" AndAlso sAt <> sTweeter AndAlso sFound.IndexOf("|" & sAt & "|") < 0 Then sFound &= sAt & "|"
            iPos = sText.IndexOf("@", iEnd)
        Loop
        If sFound = "|" Then Return False
        sAtUsers = sFound.Trim("|"c).Split("|"c)
        Return True
    End Function

    ''' <summary>
    ''' The trie position of a user, added with zero counts when new; the arrays double when full.
    ''' </summary>
    Private Function i_AddNetworkUser(ByVal sName As String, ByRef sUser() As String, ByRef iLessPtr() As Integer, ByRef iMorePtr() As Integer, ByRef iPostsFrom() As Integer, ByRef iPostsTo() As Integer, ByRef iUserCount As Integer) As Integer
        If iUserCount + 1 >= UBound(sUser) Then
            Dim iNewSize As Integer = 2 * UBound(sUser)
            ReDim Preserve sUser(iNewSize)
            ReDim Preserve iLessPtr(iNewSize)
            ReDim Preserve iMorePtr(iNewSize)
            ReDim Preserve iPostsFrom(iNewSize)
            ReDim Preserve iPostsTo(iNewSize)
        End If
        Return Trie.i_GetTriePositionForString(sName, sUser, iLessPtr, iMorePtr, iUserCount)
    End Function

    ''' <summary>
    ''' Numbers the users with a score above 0 as nodes 1, 2... in decreasing order of score, at
    ''' most iMaxNodes of them. Returns all the users (1-based) in that order.
    ''' </summary>
    Private Function i_SelectNetworkNodes(ByRef iScore() As Integer, ByVal iUserCount As Integer, ByVal iMaxNodes As Integer, ByRef sUser() As String, ByRef sNodeName() As String, ByRef iNodeOfUser() As Integer, ByRef iNodes As Integer) As Integer()
        Dim iIndex(iUserCount) As Integer
        Dim i As Integer
        For i = 1 To iUserCount
            iIndex(i) = i
        Next i
        If iUserCount > 1 Then Sort.QuickSortNumbersDescendingViaIndex(iScore, iIndex, 1, iUserCount)
        ReDim iNodeOfUser(iUserCount)
        ReDim sNodeName(Math.Min(iUserCount, iMaxNodes))
        iNodes = 0
        For i = 1 To iUserCount
            If iNodes >= iMaxNodes OrElse iScore(iIndex(i)) <= 0 Then Exit For
            iNodes += 1
            iNodeOfUser(iIndex(i)) = iNodes
            sNodeName(iNodes) = sUser(iIndex(i))
        Next i
        Return iIndex
    End Function

    ''' <summary>
    ''' Node sizes from the posts of each node's user (sent and received for a from->to network,
    ''' received for a co-network), scaled so that the largest is igMaxPajekVertexSize.
    ''' </summary>
    Private Sub SetNetworkNodeSizes(ByRef sNodeName() As String, ByVal iNodes As Integer, ByRef sUser() As String, ByRef iLessPtr() As Integer, ByRef iMorePtr() As Integer, ByVal iUserCount As Integer, ByRef iPostsFrom() As Integer, ByRef iPostsTo() As Integer, ByVal bFromToNetwork As Boolean, ByRef fNodeSize() As Single)
        Dim i, iPos As Integer
        Dim fMax As Single
        For i = 1 To iNodes
            iPos = Trie.i_GetTriePositionForString(sNodeName(i), sUser, iLessPtr, iMorePtr, iUserCount, True)
            fNodeSize(i) = iPostsTo(iPos)
            If bFromToNetwork Then fNodeSize(i) += iPostsFrom(iPos)
            If fNodeSize(i) > fMax Then fMax = fNodeSize(i)
        Next i
        If fMax > 0 Then
            For i = 1 To iNodes
                fNodeSize(i) = fNodeSize(i) / fMax * Matrices.igMaxPajekVertexSize
            Next i
        End If
    End Sub

End Module
