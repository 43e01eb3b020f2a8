Imports System.IO
Partial Public Class Network
    Inherits System.Windows.Forms.Form

#Region " Code to Calculate Centralities and Save Them "

    Private Sub mnuCalculateCentralitiesForLoadedNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculateCentralitiesForLoadedNetwork.Click
        'Calculate a set of centralities (outdegree, indegree, degree, betweenness) and save them to file

        Dim sFilter As String
        ' The shared dialog's filter is saved here and restored at the end, so other save actions
        ' keep their own.
        sFilter = sfdSave.Filter
        sfdSave.Filter = "Text (*.txt)|*.txt|Any (*.*)|*.*"
        sfdSave.Title = "Filename for saved centralities."
        If sgGraphName.IndexOf(":") > 0 Then
            sfdSave.FileName = s_ChopFileNameExtension(sgGraphName) & "_table.txt"
        Else
            sfdSave.FileName = sgGraphName & "_table.txt"
        End If

        sfdSave.FileName = s_ChopFileNameExtension(sgGraphName) & "_table.txt"
        If sfdSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            CalculateCentralitiesForNetwork(Me.sgNodeName, Me.fgNodeSize, Me.igNodeCount, Me.igArrowSource, Me.igArrowTarget, Me.fgArrowWidth, Me.igArrowCount, sfdSave.FileName)
        End If

        sfdSave.Filter = sFilter
    End Sub

    Private Sub mnuCalculateCentralitiesForNetworksInFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculateCentralitiesForNetworksInFolder.Click

        Dim asFiles() As String
        Dim sFile As String
        fbdFolders.Description = "Folder containing Pajek files"
        If fbdFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Subfolders are not searched. With a three-letter pattern such as "*.net",
            ' Directory.GetFiles also matches longer extensions that start with "net".
            asFiles = Directory.GetFiles(fbdFolders.SelectedPath, "*.net")
            For Each sFile In asFiles
                ' Each result file is written beside its network, named after it with "_cent.txt"
                ' added.
                CalculateCentralitiesForSavedPajekNetwork(sFile, s_ChopFileNameExtension(sFile) & "_cent.txt")
            Next
        End If
    End Sub
    ''' <summary>
    ''' All arrays are 1-based, and arrow endpoints must be node numbers in 1..iNodeCount. The
    ''' output is one tab-separated row per node, after a header that carries both densities.
    ''' </summary>
    Private Sub CalculateCentralitiesForNetwork(ByRef sNodeName() As String, ByRef fNodeSize() As Single, ByRef iNodeCount As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByRef iArrowCount As Integer, ByRef sCentralityResultsFile As String)

        'Given a network in terms the arrays of node names, sizes, arrow sources, targets, and widths:
        '   1. Calculate centralities
        '   2. Save centrality results file

        Dim arrRedefinedIndegree(iNodeCount + 2 - 1) As Single, arrRedefinedOutdegree(iNodeCount + 2 - 1) As Single, arrDegreeMin(iNodeCount + 2 - 1) As Single, arrDegreeMax(iNodeCount + 2 - 1) As Single, arrDegreeTotal(iNodeCount + 2 - 1) As Single
        Dim fDensity, fDirectedDensity As Single
        Dim iArrowNumberAdjacentToNode(iNodeCount + 2 - 1) As Integer, iIndegree(iNodeCount + 2 - 1) As Integer, iOutdegree(iNodeCount + 2 - 1) As Integer

        Dim iArrowCountBetweenAdjacentNodes As Integer, iNode As Integer, iArrowPosition As Integer, iArrow As Integer
        Dim arrArrowsSortedBySum(iArrowCount + 2 - 1) As Integer
        Dim arrMinSourceTargets(iArrowCount + 2 - 1) As Integer
        Dim arrSortedWidths() As Integer
        Dim fBetweennessBinaryUndirected() As Double
        Dim oStreamForResultsFile As StreamWriter

        BetweennessCentrality(True, fBetweennessBinaryUndirected, iNodeCount, iArrowSource, iArrowTarget, fArrowWidth, iArrowCount)

        'First, find the redefined indegrees and outdegrees - these are used throughout this calculation
        'The indegree is the width of arrows pointing into the node, so we first add the arrow width to the target node
        'Then we add the widths to the source nodes
        'Basing this on arrows, it also includes arrows pointing to/from this node and itself
        'Binary indegree and outdegree will be similar, except a self-pointing arrow will be counted once
        'Strength indegree and outdegree uses the width below

        For iArrow = 1 To iArrowCount
            ' For a self-arrow, both the indegree and the outdegree additions land on the same
            ' node.
            arrRedefinedIndegree(iArrowTarget(iArrow)) += fArrowWidth(iArrow)
            arrRedefinedOutdegree(iArrowSource(iArrow)) += fArrowWidth(iArrow)
            iOutdegree(iArrowSource(iArrow)) += 1
            iIndegree(iArrowTarget(iArrow)) += 1
        Next iArrow
        For iArrow = 1 To iArrowCount
            arrMinSourceTargets(iArrow) = iArrowSource(iArrow) + iArrowTarget(iArrow)
            arrArrowsSortedBySum(iArrow) = Math.Min(iArrowSource(iArrow), iArrowTarget(iArrow))
        Next iArrow 'Sort by source then target so that arrows are ordered by source then by target (because arrows only PROBABLY have sources less than targets
        ' The sort keys are (arrMinSourceTargets, arrArrowsSortedBySum), which hold (source +
        ' target, smaller endpoint). Together they fix the unordered node pair, so A->B and B->A
        ' sort next to each other. For example, 3->7 and 7->3 both give (10, 3). arrSortedWidths
        ' receives arrow indexes in that order, not widths.
        Sort.MakeIndexFor2NumbersSorted(arrMinSourceTargets, arrArrowsSortedBySum, arrSortedWidths, 1, iArrowCount)
        iArrowPosition = 1   'Skip any other arrows that contain these nodes as a source/target
        Do While iArrowPosition <= iArrowCount
            'If arrow pair between the same two nodes, then find the min and max, remember these details, and skip the pair (performance won't be as good as previously, but should get a more accurate answer for this type of network (Note, Pajek calculates the maximum degree as total outdegree plus indegree when the edge appears twice in opposite directions)
            If iArrowPosition < iArrowCount AndAlso iArrowSource(arrSortedWidths(iArrowPosition)) = iArrowTarget(arrSortedWidths(iArrowPosition + 1)) AndAlso iArrowTarget(arrSortedWidths(iArrowPosition)) = iArrowSource(arrSortedWidths(iArrowPosition + 1)) Then
                'The following counts all links twice, which is inconsistent with combining lines such as A-B and B-A into a single edge - this may be handled poorly by networks
                'If arrow pair between the same two nodes, then just use twice the sum of the arrow widths (Note, Pajek calculates the maximum degree as total outdegree plus indegree when the edge appears twice in opposite directions)
                Dim fWidth As Single, fWidthUndirectedDegreeMax As Single, fWidthUndirectedMin As Single
                ' For a pair with widths 2 and 5, both endpoints get DegreeMin +2, DegreeMax +5,
                ' DegreeTotal +7 and binary degree +1.
                fWidthUndirectedDegreeMax = fArrowWidth(arrSortedWidths(iArrowPosition)) + fArrowWidth(arrSortedWidths(iArrowPosition + 1))
                If fArrowWidth(arrSortedWidths(iArrowPosition)) > fArrowWidth(arrSortedWidths(iArrowPosition + 1)) Then
                    fWidthUndirectedMin = fArrowWidth(arrSortedWidths(iArrowPosition + 1))
                    fWidth = fArrowWidth(arrSortedWidths(iArrowPosition))
                Else
                    fWidth = fArrowWidth(arrSortedWidths(iArrowPosition + 1))
                    fWidthUndirectedMin = fArrowWidth(arrSortedWidths(iArrowPosition))
                End If
                arrDegreeMin(iArrowSource(arrSortedWidths(iArrowPosition))) += fWidthUndirectedMin
                arrDegreeMin(iArrowTarget(arrSortedWidths(iArrowPosition))) += fWidthUndirectedMin
                arrDegreeMax(iArrowSource(arrSortedWidths(iArrowPosition))) += fWidth
                arrDegreeMax(iArrowTarget(arrSortedWidths(iArrowPosition))) += fWidth
                arrDegreeTotal(iArrowSource(arrSortedWidths(iArrowPosition))) += fWidthUndirectedDegreeMax
                arrDegreeTotal(iArrowTarget(arrSortedWidths(iArrowPosition))) += fWidthUndirectedDegreeMax
                iArrowNumberAdjacentToNode(iArrowSource(arrSortedWidths(iArrowPosition))) += 1
                iArrowNumberAdjacentToNode(iArrowTarget(arrSortedWidths(iArrowPosition))) += 1
                iArrowPosition += 2
            Else
                ' A lone arrow of width w adds w to DegreeMin, DegreeMax and DegreeTotal at both
                ' ends. The three columns therefore differ only where opposite arrows were paired.
                arrDegreeMin(iArrowSource(arrSortedWidths(iArrowPosition))) += fArrowWidth(arrSortedWidths(iArrowPosition))
                arrDegreeMin(iArrowTarget(arrSortedWidths(iArrowPosition))) += fArrowWidth(arrSortedWidths(iArrowPosition))
                arrDegreeMax(iArrowSource(arrSortedWidths(iArrowPosition))) += fArrowWidth(arrSortedWidths(iArrowPosition))
                arrDegreeMax(iArrowTarget(arrSortedWidths(iArrowPosition))) += fArrowWidth(arrSortedWidths(iArrowPosition))
                arrDegreeTotal(iArrowSource(arrSortedWidths(iArrowPosition))) += fArrowWidth(arrSortedWidths(iArrowPosition))
                arrDegreeTotal(iArrowTarget(arrSortedWidths(iArrowPosition))) += fArrowWidth(arrSortedWidths(iArrowPosition))
                iArrowNumberAdjacentToNode(iArrowSource(arrSortedWidths(iArrowPosition))) += 1
                iArrowNumberAdjacentToNode(iArrowTarget(arrSortedWidths(iArrowPosition))) += 1
                iArrowPosition += 1
            End If
            ' This counts linked node pairs, so a mutual pair counts once here while iArrowCount
            ' counts it twice.
            iArrowCountBetweenAdjacentNodes += 1
        Loop

        ' With 4 nodes and 3 linked pairs the density is 6 / 12 = 0.5. With one node the
        ' denominator is zero, and floating-point division gives NaN or Infinity rather than an
        ' error.
        fDensity = (2 * iArrowCountBetweenAdjacentNodes) / (iNodeCount * iNodeCount - iNodeCount)  '2* because indegree and outdegree
        fDirectedDensity = iArrowCount / (iNodeCount * iNodeCount - iNodeCount)

        'Report on contents of network (one could write an extra procedure to finish with the centrality calculations such as potentially reducing interations, normalising widths by sizes, etc:
        oStreamForResultsFile = New StreamWriter(sCentralityResultsFile)
        oStreamForResultsFile.WriteLine("Name [Density=" & Format(fDensity, "0.0000") & ", directed density = " & Format(fDirectedDensity, "0.0000") & "]" & ControlChars.Tab & "Indegree (Weighted)" & ControlChars.Tab & "Outdegree (Weighted)" & ControlChars.Tab & "DegreeMin (min of non-zero weights)" & ControlChars.Tab & "DegreeMax" & ControlChars.Tab & "DegreeTotal" & ControlChars.Tab & "IndegreeBinary" & ControlChars.Tab & "OutdegreeBinary" & ControlChars.Tab & "DegreeBinary" & ControlChars.Tab & "BetweennessBinary (assuming a directed network - divide by 2 if not)")
        For iNode = 1 To iNodeCount
            ' Tabs in names become spaces so they cannot split a row into extra columns.
            If sNodeName(iNode).IndexOf(ControlChars.Tab) < 0 Then
                oStreamForResultsFile.Write(sNodeName(iNode))
            Else
                oStreamForResultsFile.Write(sNodeName(iNode).Replace(ControlChars.Tab, " "))
            End If
            oStreamForResultsFile.WriteLine(ControlChars.Tab & Format(arrRedefinedIndegree(iNode), "0.000") & ControlChars.Tab & Format(arrRedefinedOutdegree(iNode), "0.000") & ControlChars.Tab & Format(arrDegreeMin(iNode), "0.000") & ControlChars.Tab & Format(arrDegreeMax(iNode), "0.000") & ControlChars.Tab & Format(arrDegreeTotal(iNode), "0.000") & ControlChars.Tab & iIndegree(iNode) & ControlChars.Tab & iOutdegree(iNode) & ControlChars.Tab & iArrowNumberAdjacentToNode(iNode) & ControlChars.Tab & Format(fBetweennessBinaryUndirected(iNode), "0.000"))
        Next

        oStreamForResultsFile.Close()
    End Sub

#End Region

#Region " Code to Export Networks in Other Forms "

    Private Sub mnuExportNetworkToTextMatrix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportNetworkToTextMatrix.Click

        Dim sFilter As String
        sFilter = sfdSave.Filter
        sfdSave.Filter = "Text (*.txt)|*.txt|Any (*.*)|*.*"
        sfdSave.Title = "Filename for saved matrix."
        sfdSave.FileName = s_ChopFileNameExtension(sgPajekFileToLoad) & "_cent.txt"
        If sfdSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            ExportNetworkToTextMatrix(sgNodeName, fgNodeSize, igNodeCount, igArrowSource, igArrowTarget, fgArrowWidth, igArrowCount, sfdSave.FileName)
        End If

        sfdSave.Filter = sFilter
    End Sub
    ''' <summary>
    ''' Rows are sources and columns are targets. A repeated arrow for the same ordered pair keeps
    ''' the last width, and unlinked cells print 0.000.
    ''' </summary>
    Private Sub ExportNetworkToTextMatrix(ByRef sNodeName() As String, ByRef fNodeSize() As Single, ByRef iNodeCount As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByRef iArrowCount As Integer, ByRef sTextMatrixFile As String)

        'Given a network, save it as a text matrix file

        Dim fMatrix(iNodeCount + 1, iNodeCount + 1) As Single
        Dim iTarget As Integer, iNode As Integer, iArrow As Integer
        Dim oStreamForMatrixFile As StreamWriter

        'Add all values of arrows to matrix first
        For iArrow = 1 To igArrowCount
            fMatrix(iArrowSource(iArrow), iArrowTarget(iArrow)) = fArrowWidth(iArrow)
        Next iArrow

        'Now save matrix:
        'Column titles
        oStreamForMatrixFile = New StreamWriter(sTextMatrixFile)
        For iNode = 1 To iNodeCount
            ' Tabs in names become spaces so the tab-separated columns stay aligned.
            oStreamForMatrixFile.Write(ControlChars.Tab & sNodeName(iNode).Replace(ControlChars.Tab, " "))
        Next iNode
        oStreamForMatrixFile.WriteLine()
        'Each row
        For iNode = 1 To iNodeCount
            'Write row title, then each item in row, then start new line
            oStreamForMatrixFile.Write(sNodeName(iNode).Replace(ControlChars.Tab, " "))
            For iTarget = 1 To iNodeCount
                oStreamForMatrixFile.Write(ControlChars.Tab & Format(fMatrix(iNode, iTarget), "0.000"))
            Next iTarget
            oStreamForMatrixFile.WriteLine()
        Next iNode
        oStreamForMatrixFile.Close()
    End Sub

#End Region

#Region " Code to Colour Nodes for Optimal Modularity "

    Private Sub ColourNodesToOptimiseModularityOfNetwork()

        'Colour nodes in a network to optimise its modularity (needed for Twitter map)

        Dim fModularityBeforePartitionChange As Single, fModularityAfterPartitionChange As Single, fBestModularityAfterPartitionChange As Single
        Dim bPartitionChangingHasOccurred As Boolean
        Dim arrModularityMatrix(igNodeCount, igNodeCount) As Single, arrModularityDegreeVector() As Single, fModularityMatrixSum As Single
        Dim iNode2 As Integer, iNode As Integer, iBestPartitionNode2 As Integer, iOldValueNode2 As Integer
        Dim iPartitions(igNodeCount) As Integer
        Dim iPartitionCount As Integer
        ReDim arrModularityDegreeVector(igNodeCount)

        CalculateModularityMatrixAndVector(igNodeCount, igArrowSource, igArrowTarget, fgArrowWidth, igArrowCount, arrModularityMatrix, arrModularityDegreeVector, fModularityMatrixSum)
        ' With no positive widths m stays 0 and Q would divide by zero, so optimisation is
        ' skipped. Every node then has k=0 and lands in one shared partition below.
        If fModularityMatrixSum > 0 Then

            'Put each node into its own partition
            For iNode = 1 To igNodeCount
                iPartitions(iNode) = iNode
            Next iNode
            ' This is not reduced when partitions merge. Partition ids stay node numbers in
            ' 1..igNodeCount, which lets the isolated-node partition below take igNodeCount + 1
            ' without a clash.
            iPartitionCount = igNodeCount

            ' Each pass tries every node in every other node's partition and keeps only strict
            ' gains, so the loop stops after a pass with no move. Moves take effect at once, so
            ' the outcome depends on node order. Each trial recomputes Q over all node pairs, so
            ' one pass costs about n^4 steps.
            Do
                bPartitionChangingHasOccurred = False
                For iNode = 1 To igNodeCount  'Calculate the effect which putting the node with different other nodes would have on modularity, choose the partition with the best increase in modularity
                    iBestPartitionNode2 = 0
                    ' This starts below any modularity value, so the first trial always becomes
                    ' the best. If every other node already shares this node's partition, no trial
                    ' runs and the node stays where it is.
                    fBestModularityAfterPartitionChange = -10
                    iOldValueNode2 = iPartitions(iNode)
                    ' This is recomputed for each node because earlier moves in the same pass have
                    ' changed the partition.
                    fModularityBeforePartitionChange = f_ModularityOfPartition(iPartitions, igNodeCount, arrModularityMatrix, arrModularityDegreeVector, fModularityMatrixSum)
                    For iNode2 = 1 To igNodeCount
                        If iNode2 <> iNode AndAlso iPartitions(iNode2) <> iPartitions(iNode) Then
                            iPartitions(iNode) = iPartitions(iNode2)
                            fModularityAfterPartitionChange = f_ModularityOfPartition(iPartitions, igNodeCount, arrModularityMatrix, arrModularityDegreeVector, fModularityMatrixSum)
                            If fModularityAfterPartitionChange > fBestModularityAfterPartitionChange Then
                                fBestModularityAfterPartitionChange = fModularityAfterPartitionChange
                                iBestPartitionNode2 = iNode2
                            End If
                        End If
                    Next iNode2
                    If fBestModularityAfterPartitionChange > fModularityBeforePartitionChange Then
                        ' iBestPartitionNode2 is never iNode, so its partition was not altered by
                        ' the trial assignments.
                        iPartitions(iNode) = iPartitions(iBestPartitionNode2)
                        bPartitionChangingHasOccurred = True
                    Else
                        iPartitions(iNode) = iOldValueNode2
                    End If
                Next iNode
            Loop While bPartitionChangingHasOccurred

        End If
        Call f_ModularityOfPartition(iPartitions, igNodeCount, arrModularityMatrix, arrModularityDegreeVector, fModularityMatrixSum)
        PutIsolatedNodesInSamePartition(iPartitions, iPartitionCount, arrModularityDegreeVector, igNodeCount)
        RenumberPartitionToBeConsecutive(iPartitions, igNodeCount, iPartitionCount)
        ColourNodes(iPartitions, iPartitionCount)

    End Sub

    ''' <summary>
    ''' Nodes with k = 0 move to a new id one above iPartitionCount. iPartitionCount must be at
    ''' least the largest id in use, or the new id could join an existing partition.
    ''' </summary>
    Public Sub PutIsolatedNodesInSamePartition(ByRef iPartition() As Integer, ByRef iPartitionCount As Integer, ByRef k() As Single, ByVal iNodeCount As Integer)
        Dim iNode As Integer

        'Put all isolated nodes into the same new partition
        iPartitionCount += 1
        For iNode = 1 To iNodeCount
            If k(iNode) = 0 Then
                iPartition(iNode) = iPartitionCount
            End If
        Next iNode
    End Sub
    ''' <summary>
    ''' Ids are renumbered in order of first appearance, so [5, 2, 5, 9] becomes [1, 2, 1, 3]. d is
    ''' sized by iPartitionCount, which must cover the number of distinct ids.
    ''' </summary>
    Public Sub RenumberPartitionToBeConsecutive(ByRef iPartition() As Integer, ByVal iNodeCount As Integer, ByRef iPartitionCount As Integer)
        Dim iNode As Integer, iPartition2 As Integer, d() As Integer

        'Renumber the partitions so that they are consecutive integers starting at 1
        ReDim d(iPartitionCount)
        iPartitionCount = 0
        For iNode = 1 To iNodeCount
            For iPartition2 = 1 To iPartitionCount
                If iPartition(iNode) = d(iPartition2) Then
                    iPartition(iNode) = iPartition2
                    Exit For
                End If
            Next
            ' A For loop that ends without Exit For leaves its counter one past the limit, which
            ' marks an id not yet seen.
            If iPartition2 > iPartitionCount Then
                iPartitionCount += 1
                d(iPartitionCount) = iPartition(iNode)
                iPartition(iNode) = iPartitionCount
            End If
        Next iNode

    End Sub
    Private Function f_ModularityOfPartition(ByRef iPartition() As Integer, ByVal iNodeCount As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByVal iArrowCount As Integer) As Single

        'Find the modularity of a partition of the given network
        '   Full version
        Dim A(iNodeCount, iNodeCount) As Single, k(iNodeCount) As Single, m As Single

        CalculateModularityMatrixAndVector(iNodeCount, iArrowSource, iArrowTarget, fArrowWidth, iArrowCount, A, k, m)
        If m = 0 Then
            Return 0
        Else
            Return f_ModularityOfPartition(iPartition, iNodeCount, A, k, m)
        End If

    End Function
    ''' <summary>
    ''' This is modularity Q: the sum of (A(i,j) - k(i)k(j)/2m) over pairs in the same partition,
    ''' divided by 2m. Take two nodes joined by width 1, so A(1,2)=A(2,1)=1, k=1,1 and m=1. One
    ''' shared partition gives Q=0, and separate partitions give Q=-0.5. m must be non-zero.
    ''' </summary>
    Private Function f_ModularityOfPartition(ByRef iPartition() As Integer, ByVal iNodeCount As Integer, ByRef A(,) As Single, ByRef k() As Single, ByRef m As Single) As Single

        'Find the modularity of a partition of the given network
        '   Simplified version with given modularity matrix and vector (for effeciency?)

        Dim fModularitySum As Single
        Dim iNode As Integer, iNode2 As Integer

        'Add any pairs in the same partition to the modularity
        For iNode = 1 To iNodeCount
            For iNode2 = 1 To iNodeCount
                If iPartition(iNode) = iPartition(iNode2) Then
                    fModularitySum += (A(iNode, iNode2)) - k(iNode) * k(iNode2) / (2 * m)
                End If
            Next
        Next iNode

        Return fModularitySum / (2 * m)

    End Function
    ''' <summary>
    ''' A, k and m are added to, not set, so callers must pass a zeroed matrix, a zeroed vector and
    ''' m = 0. Arrow direction is ignored: A ends symmetric, and each cell holds the largest width
    ''' seen in either direction.
    ''' </summary>
    Private Sub CalculateModularityMatrixAndVector(ByVal iNodeCount As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByVal iArrowCount As Integer, ByRef A(,) As Single, ByRef k() As Single, ByRef m As Single)

        'Given a network as a collection of arrows, firstCalculate the modularity matrix and modularity degree vector

        Dim iNodeSource As Integer, iNode As Integer, iNode2 As Integer

        'Add arrow widths into the matrix
        For iNodeSource = 1 To iArrowCount
            ' Arrows 1->2 of width 3 and 2->1 of width 5 give A(1,2)=A(2,1)=5, k(1)=k(2)=5 and
            ' m=5.
            If A(iArrowSource(iNodeSource), iArrowTarget(iNodeSource)) < fArrowWidth(iNodeSource) Then
                A(iArrowSource(iNodeSource), iArrowTarget(iNodeSource)) = fArrowWidth(iNodeSource) 'We may get multiple copies of each pair - we want to average these amount, but that doen't appear to work sufficiently well for optimisation, so use the maximum instead
            End If
            If A(iArrowTarget(iNodeSource), iArrowSource(iNodeSource)) < fArrowWidth(iNodeSource) Then
                A(iArrowTarget(iNodeSource), iArrowSource(iNodeSource)) = fArrowWidth(iNodeSource) 'This shouldn't be happening, but may as we may get mutual links
            End If
        Next iNodeSource

        'Calculate degree and amount
        For iNode = 1 To iNodeCount
            For iNode2 = 1 To iNodeCount
                If A(iNode, iNode2) > 0 Then
                    m += A(iNode, iNode2)
                    k(iNode) += A(iNode, iNode2)
                End If
            Next iNode2
        Next iNode

        ' Each link appears twice in the symmetric matrix, so halving gives the total edge weight.
        ' A self-arrow sits on the diagonal once and so counts half.
        m /= 2

    End Sub
    Private Sub MergeNodesWithSameColour()

        'Given a network, assuming each pair of nodes with the same colour should be in the same partition, combine arrows and node sizes, and remove duplicate nodes and arrows using the same colour

        If igNodeCount < 2 Then Exit Sub

        Dim iNode As Integer, iNode2 As Integer
        Dim iPartitionCount As Integer, iPartitions(igNodeCount) As Integer
        Dim arrFillColours(igNodeCount) As Color, arrBoundaryColours(igNodeCount) As Color
        Dim bPartitionFound() As Boolean

        'Flag partitions (each colour gets its own partition)
        iPartitionCount = 1
        arrFillColours(iPartitionCount) = cgNodeFill(1)
        arrBoundaryColours(iPartitionCount) = cgNodeBoundary(1)
        iPartitions(1) = iPartitionCount
        For iNode = 2 To igNodeCount
            For iNode2 = 1 To iPartitionCount
                If cgNodeFill(iNode) = arrFillColours(iNode2) AndAlso cgNodeBoundary(iNode) = arrBoundaryColours(iNode2) Then
                    iPartitions(iNode) = iNode2
                    Exit For
                End If
            Next
            ' A counter one past the last partition means no colour match was found.
            If iNode2 = iPartitionCount + 1 Then
                iPartitionCount += 1
                arrFillColours(iPartitionCount) = cgNodeFill(iNode)
                arrBoundaryColours(iPartitionCount) = cgNodeBoundary(iNode)
                iPartitions(iNode) = iPartitionCount
            End If
        Next iNode

        'Merge nodes in the same partition
        For iNode2 = 1 To iPartitionCount
            For iNode = 1 To igNodeCount
                If iPartitions(iNode) = iNode2 Then
                    bgNodeSelected(iNode) = True
                Else
                    bgNodeSelected(iNode) = False
                End If
            Next
            MergeSelectedNodesAndArrows(False)
        Next

        'Remove duplicate nodes
        ReDim bPartitionFound(iPartitionCount + 1)
        For iNode = 1 To igNodeCount
            If bPartitionFound(iPartitions(iNode)) Then
                bgNodeSelected(iNode) = True
            Else
                bgNodeSelected(iNode) = False
                bPartitionFound(iPartitions(iNode)) = True
            End If
        Next iNode

        Call RemoveSelectedOrphanNodes()
        Call UnselectAllNodes()

    End Sub

    Private Sub mnuMergeSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMergeSelectedNodes.Click

        MergeSelectedNodes()

    End Sub
    Private Sub MergeSelectedNodes()
        If MsgBox("Are you sure you want to merge the selected nodes? This operation can't be undone!", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Call MergeSelectedNodesAndArrows(True)
            UnselectAllNodes()
            Me.Invalidate()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub mnuMergeAllSameColourNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMergeAllSameColourNodes.Click

        If MsgBox("Are you sure you want to merge all nodes nodes sharing a colour? This operation can't be undone!", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Call UnselectAllNodes()
            Call MergeNodesWithSameColour()
            Call UnselectAllNodes()
            Me.Invalidate()
            Me.Cursor = Cursors.Default
        End If

    End Sub
#End Region

#Region " Replacing URLs with TLDs "


    Private Sub mnuReplaceURLsWithTLDs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReplaceURLsWithTLDs.Click
        Dim iSiteType As Integer

        If Not Integer.TryParse(InputBox("What do you want to replace URL with? TLD=4 (e.g., .uk), STLD=3 (e.g., .ac.uk), Site=2 (e.g., uni.example), Domain=1 (e.g., www.uni.example), cancel=0, ", "Automatic node colouring", "0"), iSiteType) Then Exit Sub

        Select Case MsgBox("Replace URLs in Names rather than URLs?", MsgBoxStyle.YesNoCancel)
            Case MsgBoxResult.Yes
                ReplaceURLsWithTLDs(1, igNodeCount, True, iSiteType)
                Invalidate()
            Case MsgBoxResult.No
                ReplaceURLsWithTLDs(1, igNodeCount, False, iSiteType)
                Invalidate()
            ' Cancel leaves every name untouched.
            Case MsgBoxResult.Cancel
        End Select
    End Sub
    ''' <summary>
    ''' sgNodeName holds "URL&lt;Tab&gt;Name". This rewrites the chosen half and rebuilds the string
    ''' with the other half kept. An empty chosen half is left alone. An iSiteType outside 1 to 4
    ''' keeps the text but still rebuilds the string.
    ''' </summary>
    Public Sub ReplaceURLsWithTLDs(ByVal iFirstNode As Integer, ByVal iLastNode As Integer, ByVal bUseNodeNames As Boolean, ByVal iSiteType As Integer)
        Dim iNode As Integer, sName As String

        For iNode = iFirstNode To iLastNode
            If bUseNodeNames Then
                sName = s_NodeNameOnly(iNode)
            Else
                sName = s_NodeURLOnly(iNode)
            End If
            If Not sName = "" Then
                Select Case iSiteType
                    Case 1
                        sName = s_GetDomainNameFromURL(sName, False, False)
                    Case 2
                        sName = s_GetSiteFromURL(sName)
                    Case 3
                        sName = s_GetSTLDFromURL(sName)
                    Case 4
                        sName = s_GetTLDFromURL(sName)
                End Select
                If bUseNodeNames Then
                    sgNodeName(iNode) = s_NodeURLOnly(iNode) & ControlChars.Tab & sName
                Else
                    sgNodeName(iNode) = sName & ControlChars.Tab & s_NodeNameOnly(iNode)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The chosen half is mapped through TLDs.s_NameTLD. Nodes whose chosen half is empty are
    ''' skipped.
    ''' </summary>
    Public Sub ReplaceTLDsWithNames(ByVal iFirstNode As Integer, ByVal iLastNode As Integer, ByVal bUseNodeNames As Boolean)
        Dim iNode As Integer, sName As String

        For iNode = iFirstNode To iLastNode
            If bUseNodeNames Then
                sName = s_NodeNameOnly(iNode)
            Else
                sName = s_NodeURLOnly(iNode)
            End If
            If Not sName = "" Then
                If bUseNodeNames Then
                    sgNodeName(iNode) = s_NodeURLOnly(iNode) & ControlChars.Tab & TLDs.s_NameTLD(sName)
                Else
                    sgNodeName(iNode) = TLDs.s_NameTLD(sName) & ControlChars.Tab & s_NodeNameOnly(iNode)
                End If
            End If
        Next
    End Sub

    Private Sub mnuReplaceTLDsWithCountryNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReplaceTLDsWithCountryNames.Click
        Select Case MsgBox("Change TLDs in Names rather than URLs?", MsgBoxStyle.YesNoCancel)
            Case MsgBoxResult.Yes
                ReplaceTLDsWithNames(1, igNodeCount, True)
                Invalidate()
            Case MsgBoxResult.No
                ReplaceTLDsWithNames(1, igNodeCount, False)
                Invalidate()
            Case MsgBoxResult.Cancel
        End Select
    End Sub

    Private Sub mnuKeyReplaceTLDsWithNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKeyReplaceTLDsWithNames.Click
        Dim iFirstInformationalNode As Integer
        If bgUseTitle Then
            iFirstInformationalNode = igNodeCount + 2 'So get the first location node after the source node
        Else
            iFirstInformationalNode = igNodeCount + 1 'So get the first location node after the source node
        End If

        ' Only the informational nodes stored after the igNodeCount ordinary nodes (and after the
        ' title node, if used) are renamed, using their name half. sgNodeName must extend to
        ' igNodeCount + igInformationalNodes.
        Call ReplaceTLDsWithNames(iFirstInformationalNode, igNodeCount + igInformationalNodes, True)
        Invalidate()

    End Sub
    Private Sub mnuLabelSelectedNodesOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLabelSelectedNodesOnly.Click

        ' Turning this on clears the name and URL labelling options. Turning it off does not
        ' restore them.
        mnuLabelSelectedNodesOnly.Checked = Not mnuLabelSelectedNodesOnly.Checked
        If mnuLabelSelectedNodesOnly.Checked Then
            mnuDrawNodeURLs.Checked = False
            mnuDrawNodeNames.Checked = False
        End If

    End Sub
    Private Sub mnuEstimateTLDsOfGenericNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEstimateTLDsOfGenericNames.Click
        MsgBox(i_ReplaceNodeURLsWithTLDThenURL() & " TLD replacements made.")
    End Sub
    ''' <summary>
    ''' Only URLs whose TLD is com, net, org, info, name, to or tv are examined. An estimator
    ''' returning an empty string leaves the node unchanged and uncounted. The return value is the
    ''' number of rewritten nodes.
    ''' </summary>
    Private Function i_ReplaceNodeURLsWithTLDThenURL() As Integer
        'For nodes with a URL both in the name or URL, estimate whether the URL is a generic one (e.g., www.somcs.com), and if so give it the most likely TLD (e.g. www.somecs.uk). Note the TLD and NAME (not URL) are swapped

        Dim iName As Integer, sURL As String, sTLD As String
        Dim iChanges As Integer

        For iName = 1 To igNodeCount
            sURL = s_NodeURLOnly(iName)

            If sURL <> "" Then 'Make sURL an estimated TLD, but only if the multiple decisison tree allows it (don't use any TLD with a prior)
                sTLD = s_GetTLDFromURL(sURL)
                Select Case sTLD
                    Case "com" 'the vast majority of generic names have this
                        If b_ReplaceGenericTLDNodeURLWithTLDThenURL(iName, sURL) Then
                            iChanges += 1
                        End If
                    Case "net"
                        If b_ReplaceGenericTLDNodeURLWithTLDThenURL(iName, sURL) Then
                            iChanges += 1
                        End If
                    Case "org"
                        If b_ReplaceGenericTLDNodeURLWithTLDThenURL(iName, sURL) Then
                            iChanges += 1
                        End If
                    Case "info"
                        If b_ReplaceGenericTLDNodeURLWithTLDThenURL(iName, sURL) Then
                            iChanges += 1
                        End If
                    Case "name"
                        If b_ReplaceGenericTLDNodeURLWithTLDThenURL(iName, sURL) Then
                            iChanges += 1
                        End If
                    Case "to"
                        If b_ReplaceToTLDNodeURLWithTLDThenURL(iName, sURL) Then
                            iChanges += 1
                        End If
                    Case "tv"
                        If b_ReplaceTvTLDNodeURLWithTLDThenURL(iName, sURL) Then
                            iChanges += 1
                        End If
                End Select
            End If
        Next

        Return iChanges
    End Function
    Private Function b_ReplaceGenericTLDNodeURLWithTLDThenURL(ByVal iNode As Integer, ByRef sURL As String) As Boolean

        Dim sTLD As String

        sTLD = TLDs.s_EstimateTLDFromGenericURL(sURL)
        If sTLD <> "" Then
            'Move all other data in node name into end of URL
            If s_NodeNameOnly(iNode) <> "" Then
                sgNodeName(iNode) = "www." & sTLD & "/./" & sURL & ControlChars.Tab & s_NodeNameOnly(iNode)
            Else
                sgNodeName(iNode) = "www." & sTLD & "/./" & sURL
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' This does the same rewrite as the generic case, using the estimator for "to" URLs.
    ''' </summary>
    Private Function b_ReplaceToTLDNodeURLWithTLDThenURL(ByVal iNode As Integer, ByRef sURL As String) As Boolean

        Dim sTLD As String

        sTLD = TLDs.s_EstimateTLDFromToURL(sURL)
        If sTLD <> "" Then
            'Move all other data in node name into end of URL
            If s_NodeNameOnly(iNode) <> "" Then
                sgNodeName(iNode) = "www." & sTLD & "/./" & sURL & ControlChars.Tab & s_NodeNameOnly(iNode)
            Else
                sgNodeName(iNode) = "www." & sTLD & "/./" & sURL
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' This does the same rewrite as the generic case, using the estimator for "tv" URLs.
    ''' </summary>
    Private Function b_ReplaceTvTLDNodeURLWithTLDThenURL(ByVal iNode As Integer, ByRef sURL As String) As Boolean

        Dim sTLD As String

        sTLD = TLDs.s_EstimateTLDFromTvURL(sURL)
        If sTLD <> "" Then
            'Move all other data in node name into end of URL
            If s_NodeNameOnly(iNode) <> "" Then
                sgNodeName(iNode) = "www." & sTLD & "/./" & sURL & ControlChars.Tab & s_NodeNameOnly(iNode)
            Else
                sgNodeName(iNode) = "www." & sTLD & "/./" & sURL
            End If
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    Private Sub mnuShowInfoOnClickedArrows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowInfoOnClickedArrows.Click

        mnuShowInfoOnClickedArrows.Checked = Not mnuShowInfoOnClickedArrows.Checked

    End Sub
    Private Sub mnuDivideArrowStrengthsByArrowCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDivideArrowStrengthsByArrowCount.Click

        If mnuDrawArrowsOnLines.Checked Then
            If MsgBox("Arrows beteween nodes - only source nodes will be counted", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        Else
            If MsgBox("Lines beteween nodes - source AND target nodes will be counted", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        End If
        Call DivideArrowStrengthsByArrowCount()
        Me.Invalidate()

    End Sub
    ''' <summary>
    ''' In arrow mode each width is divided by its source's arrow count. In line mode the counts
    ''' include both ends, and the width is divided by both. For example, in line mode a width of 8
    ''' between a node with 4 lines and one with 2 gives 8 / 4 / 2 = 1. A divisor is never zero,
    ''' because each arrow counts towards its own ends. Running this again divides again.
    ''' </summary>
    Private Sub DivideArrowStrengthsByArrowCount()
        '(Line widths and arrow sources are measures of similarity, so they have to be scaled down by the number of outgoing arrows from that node) 

        Dim iArrow As Integer, iArrowCount() As Integer

        ReDim iArrowCount(igNodeCount + 1)
        For iArrow = 1 To igArrowCount
            iArrowCount(igArrowSource(iArrow)) += 1
            ' In line mode a self-arrow adds 2 to its own node.
            If mnuDrawArrowsOnLines.Checked = False Then iArrowCount(igArrowTarget(iArrow)) += 1 'When using lines, include the target nodes too
        Next
        For iArrow = 1 To igArrowCount
            fgArrowWidth(iArrow) /= iArrowCount(igArrowSource(iArrow))
            If mnuDrawArrowsOnLines.Checked = False Then fgArrowWidth(iArrow) /= iArrowCount(igArrowTarget(iArrow))
        Next

    End Sub

End Class
