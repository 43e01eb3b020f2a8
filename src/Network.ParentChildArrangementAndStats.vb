' Lays out and analyses the node-and-arrow network held in the form's shared arrays (igNodeX,
' igNodeY, igArrowSource, igArrowTarget, fgArrowWidth, cgNodeFill and the like), which the
' routines here read or rewrite in place. To arrange children, the code marks parent nodes,
' gathers each parent's neighbours into one list grouped by parent, and then rotates the
' non-parent neighbours onto equal angular steps around each parent while keeping their distances.
' Menu handlers also load two fixed six-node test graphs, show or hide names and info for selected
' nodes, select parent or child nodes, and write statistics for a folder of Pajek files.
' Betweenness centrality first runs a Dijkstra search from every node to fill matrices of shortest
' path lengths and path counts, then combines those counts; modularity first turns node fill
' colours into numbered groups.
Imports System.IO, System.Math

Partial Public Class Network
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks parents, builds the grouped neighbour list, then arranges each parent's group in turn.
    ''' bVerbose is passed ByVal, so answering No in the dialog silences the messages for the rest
    ''' of this run only, not the menu setting.
    ''' </summary>
    Private Sub ArrangeChildNodesEquallyAroundParentNodes(ByVal bVerbose As Boolean)
        Dim i As Integer
        Dim iParentCount As Integer '*the number of parent nodes.
        ' Node numbers start at 1, so the arrays are sized one past igNodeCount.
        Dim bParentNode(igNodeCount + 1) As Boolean '*the array containing whether a node is a parent, index same as node number
        ' Each arrow adds at most two entries to the neighbour list (one for each end that is a
        ' parent), so twice the arrow count plus a margin bounds every list array here.
        Dim bConnectedNodeListMemberIsChild(2 * igArrowCount + 2) As Boolean '*whether ConnectedNodeList element belongs to child or parent of ConnectedNodeListParent
        Dim iConnectedNodeList(), iConnectedNodeListStart(), iConnectedNodeListEnd(), iConnectedNodeListParent() As Integer
        ' Must run before IdentifyParentAndConnectedNodes, which decides which arrow ends count as
        ' parents purely from bParentNode.
        SelectAllParentNodesAndRandomNodeFromNodePairs(bParentNode, igNodeCount, False) '*take arbitrary node from one-connection node pairs
        ReDim iConnectedNodeList(2 * igArrowCount + 2)
        ReDim iConnectedNodeListStart(2 * igArrowCount + 2)
        ReDim iConnectedNodeListEnd(2 * igArrowCount + 2)
        ReDim iConnectedNodeListParent(2 * igArrowCount + 2)
        ' Fills the list so that parent number i owns the slice iConnectedNodeListStart(i) to
        ' iConnectedNodeListEnd(i), and sets iParentCount to the number of such slices.
        IdentifyParentAndConnectedNodes(bParentNode, iConnectedNodeList, iConnectedNodeListStart, iConnectedNodeListEnd, iConnectedNodeListParent, bConnectedNodeListMemberIsChild, iParentCount)
        For i = 1 To iParentCount
            If bVerbose Then
                ' Highlights the neighbours of the parent about to be arranged so the user can see
                ' which nodes will move before the dialog appears.
                UnselectAllNodes()
                Dim iConnectedNodeListStartA, iConnectedNodeListEndA As Integer
                iConnectedNodeListStartA = iConnectedNodeListStart(i)
                iConnectedNodeListEndA = iConnectedNodeListEnd(i)
                Dim j As Integer
                For j = iConnectedNodeListStartA To iConnectedNodeListEndA
                    bgNodeSelected(iConnectedNodeList(j)) = True
                Next
                Invalidate()
                ' The count shown is the full slice length, so it includes neighbours that are
                ' themselves parents and will not be moved.
                If MsgBox("Parent/random node from pair """ & sgNodeName(iConnectedNodeListParent(i)) & """, Children/connected: " & iConnectedNodeListEnd(i) - iConnectedNodeListStart(i) + 1 & vbCrLf & "Show this message again?", MsgBoxStyle.YesNo, "Arranging Child Nodes Equally Around Parent Nodes") = vbNo Then bVerbose = False
            End If
            ' The whole shared list is passed with this parent's slice bounds; the child flags are
            ' indexed by the same positions as the list.
            ArrangeChildNodesEquallyAroundParentNode(iConnectedNodeListParent(i), iConnectedNodeList, iConnectedNodeListStart(i), iConnectedNodeListEnd(i), bConnectedNodeListMemberIsChild)
        Next
    End Sub
    ''' <summary>
    ''' For every arrow, an end that is a parent yields one (parent, other end) entry, so an arrow
    ''' joining two parents yields two entries, one under each. Entries are then sorted, duplicates
    ''' are pushed to the end and cut off, and the remaining run of entries for each parent becomes
    ''' one slice.
    ''' </summary>
    Private Sub IdentifyParentAndConnectedNodes(ByRef bParentNode() As Boolean, ByRef iConnectedNodeList() As Integer, ByRef iConnectedNodeListStart() As Integer, ByRef iConnectedNodeListEnd() As Integer, ByRef iConnectedNodeListParent() As Integer, ByRef bConnectedNodeListMemberIsChild() As Boolean, ByRef iParentCount As Integer)
        '*This subroutine creates a list of parent nodes and their connected nodes
        Dim i, j As Integer
        Dim iConnectedNode As Integer '*the node joined with node_i
        Dim iParentNode As Integer '*the node whose parent is queried
        Dim iConnectedNodeCount As Integer '*the number of nodes joined with node_i
        ' Index 0 is never written and stays 0, so at position 1 the parent always differs from
        ' the one before it and the first group is opened.
        Dim iConnectedNodeListParent2(2 * igArrowCount + 2) As Integer
        For i = 1 To igArrowCount
            If bParentNode(igArrowSource(i)) Then
                iConnectedNode = igArrowTarget(i)
                iParentNode = igArrowSource(i)
                ' Arrow ends numbered 0 are not recorded as neighbours.
                If iConnectedNode > 0 Then
                    iConnectedNodeCount = iConnectedNodeCount + 1
                    iConnectedNodeList(iConnectedNodeCount) = iConnectedNode
                    iConnectedNode = 0
                    iConnectedNodeListParent2(iConnectedNodeCount) = iParentNode
                End If
            End If
            If bParentNode(igArrowTarget(i)) Then
                iConnectedNode = igArrowSource(i)
                iParentNode = igArrowTarget(i)
                If iConnectedNode > 0 Then
                    iConnectedNodeCount = iConnectedNodeCount + 1
                    iConnectedNodeList(iConnectedNodeCount) = iConnectedNode
                    iConnectedNode = 0
                    iConnectedNodeListParent2(iConnectedNodeCount) = iParentNode
                End If
            End If
        Next i
        ' The grouping loop below relies on this sort leaving all entries of the same parent next
        ' to each other.
        QuickSortNumbersWithNumbers(iConnectedNodeListParent2, iConnectedNodeList, 1, iConnectedNodeCount) '*iConnectedNodeList is the array order
        For j = 2 To iConnectedNodeCount
            ' A repeated (parent, neighbour) pair, such as from two opposite arrows between the
            ' same nodes, gets a parent value of igNodeCount + 2, larger than any real node. With
            ' igNodeCount = 6, two entries (1, 2) become (8, 2) and (1, 2), and the next sort
            ' moves the 8 to the end.
            If iConnectedNodeList(j - 1) = iConnectedNodeList(j) AndAlso iConnectedNodeListParent2(j - 1) = iConnectedNodeListParent2(j) Then iConnectedNodeListParent2(j - 1) = igNodeCount + 2
        Next
        ' Re-sorts so every entry marked as a duplicate now sits after all real entries.
        QuickSortNumbersWithNumbers(iConnectedNodeListParent2, iConnectedNodeList, 1, iConnectedNodeCount) '*iConnectedNodeList is the array order
        iParentCount = 0
        For j = 1 To iConnectedNodeCount
            ' The first marked duplicate ends the real data, so nothing after it is grouped.
            If iConnectedNodeListParent2(j) = igNodeCount + 2 Then Exit For
            ' A neighbour that is itself a parent is flagged as not a child, so its position stays
            ' fixed when the group is arranged.
            bConnectedNodeListMemberIsChild(j) = Not bParentNode(iConnectedNodeList(j))
            ' A change of parent value closes the previous slice at j - 1 and opens a new one at
            ' j; on the first pass this writes a harmless 0 into slot 0 of the end array.
            If iConnectedNodeListParent2(j) <> iConnectedNodeListParent2(j - 1) Then
                iConnectedNodeListEnd(iParentCount) = j - 1
                iParentCount = iParentCount + 1
                iConnectedNodeListStart(iParentCount) = j
                iConnectedNodeListParent(iParentCount) = iConnectedNodeListParent2(j)
            End If
        Next
        ' After an early exit j points at the first duplicate, and after a full loop it is one
        ' past the count, so j - 1 is the number of real entries either way; with no entries it is
        ' 0.
        iConnectedNodeCount = j - 1
        ' Closes the last slice; if no entries were found iParentCount is 0 and only slot 0 is
        ' written.
        iConnectedNodeListEnd(iParentCount) = iConnectedNodeCount
    End Sub
    ''' <summary>
    ''' Divides the full circle into one equal step per neighbour in the slice. Neighbours that are
    ''' parents keep their angles; each child is placed on the next step, starting one step after a
    ''' parent's angle and skipping steps within one step of any parent angle. Children keep their
    ''' distance from the parent.
    ''' </summary>
    Private Sub ArrangeChildNodesEquallyAroundParentNode(ByVal iParentNode As Integer, ByRef iConnectedNodeList() As Integer, ByVal iConnectedNodeListStart As Integer, ByVal iConnectedNodeListEnd As Integer, ByRef bConnectedNodeListIsChild() As Boolean)
        '*Takes an array of nodes connected to a parent node and their status as a child node
        Dim i As Integer
        Dim iNodeArrangementCount As Integer '*the number of other nodes connected to the parent node.
        iNodeArrangementCount = iConnectedNodeListEnd - iConnectedNodeListStart + 1
        Dim iChildCount, iParentCount, j As Integer '*mark the node itself as a child because you don't change its angle
        Dim fAngleOfNode(iNodeArrangementCount + 1) As Single
        Dim fAngleStart As Single
        Dim fAngleNext As Single '*the angle to place the next child node.
        Dim bUnique As Boolean
        For i = iConnectedNodeListStart To iConnectedNodeListEnd
            If Not bConnectedNodeListIsChild(i) Then
                iParentCount = iParentCount + 1
                fAngleOfNode(iParentCount) = f_AngleOfNode2FromNode1(iParentNode, iConnectedNodeList(i))
                ' The first parent's angle becomes the starting point; a parent at exactly angle 0
                ' leaves the start at 0, so a later parent's angle is used instead.
                If fAngleStart = 0 Then fAngleStart = fAngleOfNode(iParentCount)
            Else
                iChildCount = iChildCount + 1
            End If
        Next
        ' With no children there is nothing to move.
        If iChildCount = 0 Then Exit Sub
        ' One step per neighbour, parents included: 3 children and 1 parent give 2 * PI / 4 = PI /
        ' 2.
        fAngleNext = 2 * PI / iNodeArrangementCount
        ' A non-zero Single converts to True. With no parent neighbours the start stays 0, so the
        ' first child goes straight above the parent.
        If fAngleStart Then
            fAngleStart = fAngleStart + fAngleNext
        End If
        For i = iConnectedNodeListStart To iConnectedNodeListEnd
            If bConnectedNodeListIsChild(i) Then
                bUnique = False
                ' Moves the start on by one step while it lies within one step of any fixed parent
                ' angle, measured round the circle, so a start past PI also meets a parent near
                ' -PI. The 6 * PI cap ends the search even if no free slot is found.
                Do While Not bUnique And fAngleStart < 6 * PI
                    bUnique = True
                    For j = 1 To iParentCount
                        ' Worked case: one parent at PI / 2 (to the right) and three children,
                        ' step PI / 2. The start is PI and the gap to the parent is exactly one
                        ' step; the test is strict, so PI is free and the children land at PI, 3 *
                        ' PI / 2 and 2 * PI (below, left and above).
                        If Abs(IEEERemainder(fAngleOfNode(j) - fAngleStart, 2 * PI)) < fAngleNext Then
                            fAngleStart += fAngleNext
                            bUnique = False
                        End If
                    Next
                Loop
                ' The angle is passed as text; RotateNode2AroundNode1 converts it back with CDbl.
                RotateNode2AroundNode1(iParentNode, iConnectedNodeList(i), CStr(fAngleStart))
                ' The next child is tried one step further round, and the parent check is repeated
                ' for it.
                fAngleStart += fAngleNext
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps the straight-line distance between the nodes and puts node 2 at the given angle,
    ''' measured clockwise from straight up. Screen Y grows downwards, so the cosine term is
    ''' subtracted. Example: node 1 at (100, 100), node 2 at (100, 50), distance 50; angle PI / 2
    ''' moves node 2 to (150, 100). Results are rounded to whole pixels by CInt.
    ''' </summary>
    Private Sub RotateNode2AroundNode1(ByVal iNode1 As Integer, ByVal iNode2 As Integer, ByVal fNewAngleClockwise As String)
        '*fNewAngleClockwise in radians, clockwise from 0 = 12 noon
        Dim fDistanceNode1Node2 As Single
        fDistanceNode1Node2 = CSng(Sqrt((igNodeX(iNode2) - igNodeX(iNode1)) ^ 2 + (igNodeY(iNode2) - igNodeY(iNode1)) ^ 2))
        igNodeX(iNode2) = CInt(igNodeX(iNode1) + fDistanceNode1Node2 * Sin(CDbl(fNewAngleClockwise)))
        igNodeY(iNode2) = CInt(igNodeY(iNode1) - fDistanceNode1Node2 * Cos(CDbl(fNewAngleClockwise)))
    End Sub
    Private Function f_AngleOfNode2FromNode1(ByVal iNode1 As Integer, ByVal iNode2 As Integer) As Single
        'returns the clockwise angle of node2 around node1, from the point directly above node1
        Dim fAngle As Single
        If igNodeY(iNode1) = igNodeY(iNode2) Then
            fAngle = 0
        Else
            ' Atan2 of the x offset and the upward offset gives a clockwise angle from straight up
            ' in the range -PI to PI. Node 2 directly below node 1, e.g. (100, 150) from (100,
            ' 100), gives Atan2(0, -50) = PI.
            fAngle = CSng(Atan2((igNodeX(iNode2) - igNodeX(iNode1)), (-igNodeY(iNode2) + igNodeY(iNode1))))
        End If
        Return fAngle
    End Function
    Private Sub mnuArrangeChildNodesEquallyAroundParentNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuArrangeChildNodesEquallyAroundParentNodes.Click
        ' The Verbose menu item's check state decides whether a dialog appears for each parent.
        ArrangeChildNodesEquallyAroundParentNodes(mnuFRVerbose.Checked)
        Invalidate()
    End Sub

    Private Sub mnuStarGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStarGraph.Click
        LoadStarGraph()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Overwrites the current graph with a fixed star: six nodes, and five arrows all leaving node
    ''' 1. Only the fields listed here are set, so other per-node settings keep their earlier
    ''' values, and the shared arrays must already hold at least six nodes and five arrows.
    ''' </summary>
    Private Sub LoadStarGraph()
        igInformationalNodes = 0
        bgUseTitle = False
        sgGraphName = "Star test Network"
        igNodeCount = 6
        igNodeX(1) = 50
        igNodeY(1) = 30
        igNodeBorderWidth(1) = 1
        fgNodeSize(1) = 10
        cgNodeFill(1) = Color.Blue
        cgNodeBoundary(1) = Color.Black
        sgNodeName(1) = "research.example" & vbTab & "Research Group"
        igNodeX(2) = 250
        igNodeY(2) = 150
        igNodeBorderWidth(2) = 1
        fgNodeSize(2) = 55
        cgNodeFill(2) = Color.Red
        cgNodeBoundary(2) = Color.Black
        sgNodeName(2) = "analyst.example" & vbTab & "Webometric Analyst"
        igNodeX(3) = 100
        igNodeY(3) = 370
        igNodeBorderWidth(3) = 1
        fgNodeSize(3) = 30
        cgNodeFill(3) = Color.DeepPink
        cgNodeBoundary(3) = Color.Black
        sgNodeName(3) = "crawler.example" & vbTab & "SocSciBot"
        igNodeX(4) = 140
        igNodeY(4) = 40
        igNodeBorderWidth(4) = 1
        fgNodeSize(4) = 10
        cgNodeFill(4) = Color.Blue
        cgNodeBoundary(4) = Color.Pink
        sgNodeName(4) = "textanalysis.example" & vbTab & "Mozdeh"
        igNodeX(5) = 450
        igNodeY(5) = 150
        igNodeBorderWidth(5) = 1
        fgNodeSize(5) = 35
        cgNodeFill(5) = Color.Red
        cgNodeBoundary(5) = Color.Blue
        sgNodeName(5) = "www.university.example" & vbTab & "Example University"
        igNodeX(6) = 500
        igNodeY(6) = 370
        igNodeBorderWidth(6) = 1
        fgNodeSize(6) = 20
        cgNodeFill(6) = Color.DeepPink
        cgNodeBoundary(6) = Color.White
        sgNodeName(6) = "www.engineering.university.example" & vbTab & "Engineering Faculty"

        igArrowCount = 5
        igArrowSource(1) = 1
        igArrowTarget(1) = 2
        fgArrowWidth(1) = 3
        cgArrowColor(1) = Color.BlueViolet
        igArrowSource(2) = 1
        igArrowTarget(2) = 3
        fgArrowWidth(2) = 5
        cgArrowColor(2) = Color.RosyBrown
        igArrowSource(3) = 1
        igArrowTarget(3) = 4
        fgArrowWidth(3) = 7
        cgArrowColor(3) = Color.DarkOliveGreen
        igArrowSource(4) = 1
        igArrowTarget(4) = 5
        fgArrowWidth(4) = 2
        cgArrowColor(4) = Color.Black
        igArrowSource(5) = 1
        igArrowTarget(5) = 6
        fgArrowWidth(5) = 2
        cgArrowColor(5) = Color.DarkRed
    End Sub
    ''' <summary>
    ''' Same six nodes as LoadStarGraph, but arrow 5 runs from node 2 to node 6 instead of from node
    ''' 1, so node 2 has two connections and the graph is no longer a pure star.
    ''' </summary>
    Private Sub LoadStarGraphExtra()
        igInformationalNodes = 0
        bgUseTitle = False
        sgGraphName = "Star+ test Network"
        igNodeCount = 6
        igNodeX(1) = 50
        igNodeY(1) = 30
        igNodeBorderWidth(1) = 1
        fgNodeSize(1) = 10
        cgNodeFill(1) = Color.Blue
        cgNodeBoundary(1) = Color.Black
        sgNodeName(1) = "research.example" & vbTab & "Research Group"
        igNodeX(2) = 250
        igNodeY(2) = 150
        igNodeBorderWidth(2) = 1
        fgNodeSize(2) = 55
        cgNodeFill(2) = Color.Red
        cgNodeBoundary(2) = Color.Black
        sgNodeName(2) = "analyst.example" & vbTab & "Webometric Analyst"
        igNodeX(3) = 100
        igNodeY(3) = 370
        igNodeBorderWidth(3) = 1
        fgNodeSize(3) = 30
        cgNodeFill(3) = Color.DeepPink
        cgNodeBoundary(3) = Color.Black
        sgNodeName(3) = "crawler.example" & vbTab & "SocSciBot"
        igNodeX(4) = 140
        igNodeY(4) = 40
        igNodeBorderWidth(4) = 1
        fgNodeSize(4) = 10
        cgNodeFill(4) = Color.Blue
        cgNodeBoundary(4) = Color.Pink
        sgNodeName(4) = "textanalysis.example" & vbTab & "Mozdeh"
        igNodeX(5) = 450
        igNodeY(5) = 150
        igNodeBorderWidth(5) = 1
        fgNodeSize(5) = 35
        cgNodeFill(5) = Color.Red
        cgNodeBoundary(5) = Color.Blue
        sgNodeName(5) = "www.university.example" & vbTab & "Example University"
        igNodeX(6) = 500
        igNodeY(6) = 370
        igNodeBorderWidth(6) = 1
        fgNodeSize(6) = 20
        cgNodeFill(6) = Color.DeepPink
        cgNodeBoundary(6) = Color.White
        sgNodeName(6) = "www.engineering.university.example" & vbTab & "Engineering Faculty"

        igArrowCount = 5
        igArrowSource(1) = 1
        igArrowTarget(1) = 2
        fgArrowWidth(1) = 3
        cgArrowColor(1) = Color.BlueViolet
        igArrowSource(2) = 1
        igArrowTarget(2) = 3
        fgArrowWidth(2) = 5
        cgArrowColor(2) = Color.RosyBrown
        igArrowSource(3) = 1
        igArrowTarget(3) = 4
        fgArrowWidth(3) = 7
        cgArrowColor(3) = Color.DarkOliveGreen
        igArrowSource(4) = 1
        igArrowTarget(4) = 5
        fgArrowWidth(4) = 2
        cgArrowColor(4) = Color.Black
        igArrowSource(5) = 2
        igArrowTarget(5) = 6
        fgArrowWidth(5) = 2
        cgArrowColor(5) = Color.DarkRed
    End Sub
    Private Sub mnuFRVerbose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFRVerbose.Click
        ' Flips the flag that ArrangeChildNodesEquallyAroundParentNodes reads to decide whether to
        ' show a dialog for each parent.
        mnuFRVerbose.Checked = Not mnuFRVerbose.Checked
    End Sub
    Private Sub mnuLoadStarGraphExtra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadStarGraphExtra.Click
        LoadStarGraphExtra()
        Invalidate()
    End Sub
    Private Sub mnuSelectNodesConnectedToOneOther_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectNodesConnectedToOneOther.Click
        ' Clears the selection first, because the marking call only needs to set flags for the
        ' matching nodes.
        UnselectAllNodes()
        SelectNodesWithExactlyOneNodeAttached(bgNodeSelected, igNodeCount)
    End Sub
    Private Sub mnuHideSelectedNodeNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHideSelectedNodeNames.Click
        HideSelectedNodeNames(bgNodeSelected)
        Invalidate()
    End Sub
    ''' <summary>
    ''' Clears the name flag of each selected node; unselected nodes keep their current setting.
    ''' </summary>
    Private Sub HideSelectedNodeNames(ByRef bNodeSelected() As Boolean)
        'hides the name associated with the title of each selected node
        Dim iNode As Integer
        For iNode = 1 To igNodeCount
            If bNodeSelected(iNode) Then bgShowNodeName(iNode) = False
        Next
    End Sub
    Private Sub mnuShowSelectedNodeNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowSelectedNodeNames.Click
        ShowSelectedNodeNames(bgNodeSelected)
        Invalidate()
    End Sub
    ''' <summary>
    ''' Sets the name flag of each selected node back on; unselected nodes are left as they are.
    ''' </summary>
    Private Sub ShowSelectedNodeNames(ByRef bNodeSelected() As Boolean)
        Dim iNode As Integer
        For iNode = 1 To igNodeCount
            If bNodeSelected(iNode) Then bgShowNodeName(iNode) = True
        Next
    End Sub
    Private Sub mnuHideSelectedNodeURLs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHideSelectedNodeURLs.Click
        HideSelectedNodeInfo(bgNodeSelected)
        Invalidate()
    End Sub
    ''' <summary>
    ''' Clears the info-display flag of each selected node; ShowSelectedNodeInfo undoes this.
    ''' </summary>
    Private Sub HideSelectedNodeInfo(ByRef bNodeSelected() As Boolean)
        'hides the name associated with the info of each selected node
        Dim iNode As Integer
        For iNode = 1 To igNodeCount
            If bNodeSelected(iNode) Then bgShowNodeInfo(iNode) = False
        Next
    End Sub
    Private Sub mnuShowSelectedNodeURLs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowSelectedNodeURLs.Click
        ShowSelectedNodeInfo(bgNodeSelected)
        Invalidate()
    End Sub
    Private Sub ShowSelectedNodeInfo(ByRef bNodeSelected() As Boolean)
        Dim iNode As Integer
        For iNode = 1 To igNodeCount
            If bNodeSelected(iNode) Then bgShowNodeInfo(iNode) = True
        Next
    End Sub
    Private Sub mnuHideChildNodeNameAndInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHideChildNodeNameAndInfo.Click
        ' Only flips the menu check mark here.
        mnuHideChildNodeNameAndInfo.Checked = Not mnuHideChildNodeNameAndInfo.Checked
    End Sub
    Private Sub mnuSelectChildNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectChildNodes.Click
        UnselectAllNodes()
        ' SelectChildNodes only sets flags to True, so the selection is cleared first.
        SelectChildNodes(bgNodeSelected)
        Invalidate()
    End Sub
    ''' <summary>
    ''' A child is a node with exactly one neighbour whose arrow joins it to a node in the parent
    ''' set. Both sets are built in temporary arrays and combined through the arrows, so bChildNodes
    ''' only gains True values and is never cleared here.
    ''' </summary>
    Private Sub SelectChildNodes(ByRef bChildNodes() As Boolean)
        'selects all nodes with exactly one connection that are connected to a parent node
        Dim bNodeWithOneNode(igNodeCount + 1), bParentNode(igNodeCount + 1) As Boolean
        SelectNodesWithExactlyOneNodeAttached(bNodeWithOneNode, igNodeCount)
        SelectAllParentNodesAndRandomNodeFromNodePairs(bParentNode, igNodeCount, False)
        SelectAllNodesInSet1ConnectedToNodesInSet2(bNodeWithOneNode, bParentNode, bChildNodes)
    End Sub
    Private Sub mnuSelectParentNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectParentNodes.Click
        SelectParentNodes()
        Invalidate()
    End Sub
    Private Sub SelectParentNodes()
        UnselectAllNodes()
        ' Clears the selection, then the parent set is written straight into the shared selection
        ' array.
        SelectAllParentNodesAndRandomNodeFromNodePairs(bgNodeSelected, igNodeCount, False)
    End Sub
    ''' <summary>
    ''' Each arrow is checked in both directions, so arrow direction is ignored. Arrays are
    ''' reference types, so although bSelectedNodes is ByVal, the flags set here reach the caller's
    ''' array.
    ''' </summary>
    Private Sub SelectAllNodesInSet1ConnectedToNodesInSet2(ByVal bNodeSet1() As Boolean, ByVal bNodeSet2() As Boolean, ByVal bSelectedNodes() As Boolean)
        Dim i As Integer
        For i = 1 To igArrowCount
            If bNodeSet1(igArrowSource(i)) AndAlso bNodeSet2(igArrowTarget(i)) Then bSelectedNodes(igArrowSource(i)) = True
            If bNodeSet1(igArrowTarget(i)) AndAlso bNodeSet2(igArrowSource(i)) Then bSelectedNodes(igArrowTarget(i)) = True
        Next
    End Sub
    ''' <summary>
    ''' For every .net file in the chosen folder (subfolders are not searched), appends one
    ''' tab-separated row of statistics to the results file. The form title shows progress, and
    ''' DoEvents lets the window repaint between files.
    ''' </summary>
    Private Sub mnuCalculateNetworkStatsForAllNetworksInFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculateNetworkStatsForAllNetworksInFolder.Click
        Dim sFileName, sFiles() As String
        Dim iFileNumber, iLastFileNumber As Integer

        ' Preset starting folder for the folder dialog; the user can choose another.
        fbdFolders.SelectedPath = "F:\data\youtube\TED\commenter networks"
        fbdFolders.Description = "Folder containing Pajek files"
        If fbdFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            sfdSave.Title = "Enter Name for results file"
            sfdSave.FileName = "network stats.txt"
            If sfdSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim fileWriter As StreamWriter
                fileWriter = New StreamWriter(sfdSave.FileName)
                ' Header row; each data row is written by
                ' CalculateNetworkStatisticsForSavedPajekNetwork in this column order.
                fileWriter.WriteLine("Filename" & vbTab & "Nodes" & vbTab & "Arrows" & vbTab & "Directed density" & vbTab & "Undirected density")
                Me.Cursor = Cursors.WaitCursor
                sFiles = Directory.GetFiles(fbdFolders.SelectedPath, "*.net")
                ' UBound is one less than the file count, so adding 1 gives the count; an empty
                ' folder gives 0.
                iLastFileNumber = 1 + UBound(sFiles)
                For Each sFileName In sFiles
                    iFileNumber = iFileNumber + 1
                    Text = iFileNumber & "/" & iLastFileNumber & " " & sFileName
                    Application.DoEvents()
                    CalculateNetworkStatisticsForSavedPajekNetwork(sFileName, fileWriter)
                Next
                ' The writer is closed only after every file has been handled, and the title and
                ' cursor are then restored.
                fileWriter.Close()
                Text = Application.ProductName
                Me.Cursor = Cursors.Default
                MsgBox("Finished! Stats of " & iLastFileNumber & " networks in " & sfdSave.FileName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' For each node k, sums over ordered pairs (i, j), none equal to k or each other, the share of
    ''' shortest i-to-j paths that pass through k: paths(i, k) * paths(k, j) / paths(i, j). Square
    ''' example 1-2-3-4-1 with arrows both ways and binary weights: two shortest paths join 1 and 3,
    ''' one through 2, so the pair (1, 3) adds 1 * 1 / 2 = 0.5 to node 2, and (3, 1) adds another
    ''' 0.5.
    ''' </summary>
    Private Sub BetweennessCentrality(ByVal bBinaryWeights As Boolean, ByRef fBetweenness() As Double, ByVal iNodes As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByVal iArrows As Integer)
        ' Marks unreachable nodes; a weighted path total at or above this value is never recorded
        ' as a shortest path.
        Dim fInfinity As Double = 100000
        ' ReDim gives a fresh zeroed array, so results never build on an earlier call.
        ReDim fBetweenness(iNodes + 1)
        Dim fShortestPathLength(,) As Double
        Dim iShortestPathCount(,) As Integer
        Dim i, j, k As Integer
        FindAndCountAllShortestPathLengths(bBinaryWeights, fInfinity, fShortestPathLength, iShortestPathCount, iNodes, iArrowSource, iArrowTarget, fArrowWidth, iArrows)
        For k = 1 To iNodes
            For i = 1 To iNodes
                For j = 1 To iNodes
                    If i <> k AndAlso j <> k AndAlso i <> j Then
                        ' Unreachable pairs have a zero count and are skipped, which also avoids
                        ' dividing by zero.
                        If iShortestPathCount(i, j) > 0 Then
                            ' k lies on a shortest i-to-j path when going through it is no longer
                            ' than the best length. Unreachable entries stay 0 in the length
                            ' matrix, but their zero path counts make the added term zero.
                            If fShortestPathLength(i, j) >= fShortestPathLength(i, k) + fShortestPathLength(k, j) Then
                                fBetweenness(k) += iShortestPathCount(i, k) * iShortestPathCount(k, j) / iShortestPathCount(i, j)
                            End If
                        End If
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Runs Dijkstra's search from every node in turn, following arrows only from source to target,
    ''' and counts how many shortest paths reach each node. Results go into two (iNodes + 1) by
    ''' (iNodes + 1) matrices indexed by root and target; unreachable entries stay 0. Every arrow is
    ''' scanned for each settled node.
    ''' </summary>
    Private Sub FindAndCountAllShortestPathLengths(ByVal bBinaryWeights As Boolean, ByRef fInfinity As Double, ByRef fShortestPathLength(,) As Double, ByRef iShortestPathCount(,) As Integer, ByVal iNodes As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByVal iArrows As Integer)
        '*this finds the shortest path, so that you can calculate the betweenness centrality of each node in the network
        '*the shortest path calculation is from http://en.wikipedia.org/wiki/Dijkstra's_algorithm
        Dim fMinPathLength(iNodes + 1), fPathLength As Double 'fPathLength is the length of the shortest path from RootNode to Node_i
        Dim iMinPathCount(iNodes + 1), iRootNode, iNodeCount, iCandidateNode, iRootNodeConnectionCount As Integer '*the node from which the path lengths are calculated
        Dim bNodeProcessed(iNodes + 1) As Boolean
        ReDim fShortestPathLength(iNodes + 1, iNodes + 1) 'contains the length of the shortest path between node_i and node_j
        ReDim iShortestPathCount(iNodes + 1, iNodes + 1)
        For iRootNode = 1 To iNodes 'iRootNode can be a parent or a child
            For iNodeCount = 1 To iNodes
                bNodeProcessed(iNodeCount) = False
                fMinPathLength(iNodeCount) = fInfinity '*this is the shortest path that has been found from RootNode to NodeCount
                iMinPathCount(iNodeCount) = 0 '*the number of paths of the shortest length found
            Next
            ' The root is at distance 0 with exactly one path (the empty one), which seeds the
            ' path counts of its neighbours.
            fMinPathLength(iRootNode) = 0 '*set the shortest path from RootNode to itself as zero
            iMinPathCount(iRootNode) = 1
            iCandidateNode = iRootNode
            ' The selection step below sets the candidate to -1 once no unsettled node has a
            ' finite distance, which ends the search for this root.
            Do While iCandidateNode > 0 '*while there are nodes for which the shortest path hasn't been found
                bNodeProcessed(iCandidateNode) = True '*when you chose a node you've answered the question for that node
                ' Every arrow is scanned for each settled node, so the whole run costs about
                ' iNodes squared times (iNodes + iArrows).
                For iRootNodeConnectionCount = 1 To iArrows
                    ' Only arrows leaving the node just settled and reaching an unsettled node can
                    ' improve a distance.
                    If iArrowSource(iRootNodeConnectionCount) = iCandidateNode AndAlso Not bNodeProcessed(iArrowTarget(iRootNodeConnectionCount)) Then
                        If (bBinaryWeights) Then
                            fPathLength = fMinPathLength(iCandidateNode) + 1 '*"+1" because each step is the same length
                        Else
                            ' In weighted mode the arrow width is used as the arrow's length, so
                            ' wider arrows make longer paths.
                            fPathLength = fMinPathLength(iCandidateNode) + fArrowWidth(iRootNodeConnectionCount)
                        End If
                        ' A strictly shorter path replaces the count with the settled node's
                        ' count; an equal one adds it. Example with arrows 1-2, 1-3, 2-4, 3-4 from
                        ' root 1: node 4 gets count 1 through node 2, then 1 more through node 3,
                        ' giving 2.
                        If fPathLength < fMinPathLength(iArrowTarget(iRootNodeConnectionCount)) Then
                            fMinPathLength(iArrowTarget(iRootNodeConnectionCount)) = fPathLength
                            iMinPathCount(iArrowTarget(iRootNodeConnectionCount)) = iMinPathCount(iCandidateNode)
                        ElseIf fPathLength = fMinPathLength(iArrowTarget(iRootNodeConnectionCount)) Then
                            iMinPathCount(iArrowTarget(iRootNodeConnectionCount)) += iMinPathCount(iCandidateNode)
                        End If
                    End If
                    'choose next unprocessed node, i.e. one for which MinimumPathLength is NOT yet established and the MinimumPathLength is lowest
                Next iRootNodeConnectionCount
                ' Picks the unsettled node with the smallest finite distance; the strict
                ' comparison gives ties to the lowest-numbered node.
                iCandidateNode = -1
                fPathLength = fInfinity
                For iNodeCount = 1 To iNodes
                    'choose and check vertex U as Dist != +infinity and Known[U] == false (not already known as the shortest length).
                    If Not bNodeProcessed(iNodeCount) AndAlso fMinPathLength(iNodeCount) < fPathLength Then
                        iCandidateNode = iNodeCount
                        fPathLength = fMinPathLength(iNodeCount)
                    End If
                Next iNodeCount
                'this looks for the shortest total pathway length from the root node to the target node
            Loop
            ' Only nodes reached from the root (count above 0) are stored; the others keep the
            ' zeros set by the ReDim above.
            For iNodeCount = 1 To iNodes
                If iMinPathCount(iNodeCount) > 0 Then
                    fShortestPathLength(iRootNode, iNodeCount) = fMinPathLength(iNodeCount)
                    iShortestPathCount(iRootNode, iNodeCount) = iMinPathCount(iNodeCount)
                End If
            Next iNodeCount
        Next iRootNode
    End Sub
    Private Sub mnuCalculateNetworkModularity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculateNetworkModularity.Click
        ' Shows the modularity value to three decimals.
        MsgBox("Weighted link modularity is " & Format(f_CalculateLoadedNetworkModularity(), "0.000") & vbCrLf & _
          "In the range -0.5 to +1, higher values indicate connections more likely to be within groups." & vbCrLf & _
          "From Mark Newman, 'The modularity is, up to a multiplicative constant, the number of edges falling within groups minus the expected number in an equivalent network with edges placed at random.'")
    End Sub
    ''' <summary>
    ''' Groups are taken from node fill colours, so nodes of the same colour count as one group. The
    ''' modularity is then computed over the network's arrows and their widths.
    ''' </summary>
    Private Function f_CalculateLoadedNetworkModularity() As Double
        'calculates the modularity of the fraction of within-group arrows (summed weights) minus e_ii the fraction of total arrows in that group if arrows were randomly assigned.
        Dim iCategory(igNodeCount) As Integer '*the group membership of each node
        Dim cColourList(igNodeCount) As Color '*the colours indicating the group membership of each node
        Dim iColourCount As Integer '*the number of different node colours (as a surrogate for group membership)
        CalculateNodePartitionFromFillColours(iCategory, cColourList, iColourCount)
        Return f_ModularityOfPartition(iCategory, igNodeCount, igArrowSource, igArrowTarget, fgArrowWidth, igArrowCount)
    End Function
    ''' <summary>
    ''' Numbers colours in the order first seen: fills Blue, Red, Blue give categories 1, 2, 1 and a
    ''' colour count of 2.
    ''' </summary>
    Private Sub CalculateNodePartitionFromFillColours(ByRef iCategory() As Integer, ByRef fColourList() As Color, ByRef iColourCount As Integer)
        'takes the colour each node (circle) is filled with and classifies it into a numerical category
        Dim i, j As Integer
        iColourCount = 0
        For j = 1 To igNodeCount
            For i = 1 To iColourCount
                If cgNodeFill(j) = fColourList(i) Then
                    iCategory(j) = i
                    Exit For
                End If
            Next
            ' The inner loop leaves i at iColourCount + 1 only when no colour matched, so a new
            ' colour is added; for the first node the loop does not run and i is 1.
            If i = iColourCount + 1 Then
                iColourCount += 1
                fColourList(iColourCount) = cgNodeFill(j)
                iCategory(j) = i
            End If
        Next
    End Sub
    Private Sub mnuColourNodesToOptimiseModularityOfNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColourNodesToOptimiseModularityOfNetwork.Click
        ' Recolours nodes, then repaints the form.
        ColourNodesToOptimiseModularityOfNetwork()
        Invalidate()
    End Sub
    Private Sub mnuShowAllNodeNamesAndInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowAllNodeNamesAndInfo.Click
        ' Turns both name and info display on for every node, whatever is selected.
        For i As Integer = 1 To igNodeCount
            bgShowNodeName(i) = True
            bgShowNodeInfo(i) = True
        Next i
    End Sub

End Class
