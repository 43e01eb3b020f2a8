Partial Public Class Network
    Inherits System.Windows.Forms.Form

#Region " Objects, Variables, and Properties "

    'Information about Nodes

    'Information about Arrows

    'For printing and screen dumps

#End Region

#Region " Calculations related to nodes, arcs and dimensions "

    Public Shared Function s_ConvertNumberToString(ByVal fNumber As Single, ByVal iDP As Integer) As String
        'Converts a number with a decimal point to a string with exactly iDP presented decimal places
        'Rounds fNumber to iDP decimal places

        Dim j As Integer
        Dim s_temp As String

        ' Int rounds down toward negative infinity, so adding 0.5 first rounds halves up. Example:
        ' 3.14159 with iDP 2 gives 314.659, then 314, then "3.14"; -0.05 gives -4.5, then -5, then
        ' "-0.05". A scaled value beyond the Integer range throws OverflowException on assignment
        ' to j.
        j = Int(fNumber * 10 ^ iDP + 0.5)
        s_temp = j.ToString

        ' With iDP 0 the rounded whole number is returned with no point.
        If iDP < 1 Then
            Return s_temp
        Else
            If s_temp.Substring(0, 1) = "-" Then
                s_temp = s_temp.Substring(1)
                ' Padding to iDP + 1 digits leaves at least one digit before the point. Example: 5
                ' with iDP 2 becomes "005" and then "0.05".
                Do While s_temp.Length < iDP + 1
                    s_temp = "0" & s_temp
                Loop
                s_temp = "-" & s_temp
            Else
                Do While s_temp.Length < iDP + 1
                    s_temp = "0" & s_temp
                Loop
            End If

            Return s_temp.Substring(0, s_temp.Length - iDP) & "." & s_temp.Substring(s_temp.Length - iDP)
        End If

    End Function

#End Region

#Region " Node selection and arcs selection "
    Private Sub mnuPinNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPinNode.Click
        'Pin all selected nodes
        Dim I As Integer

        ' The label ends up naming only the last node pinned.
        For I = 1 To igNodeCount
            If bgNodeSelected(I) Then
                'If they are already pinned then don't pin them
                If Not bgPinNode(I) Then
                    bgPinNode(I) = True
                    lblLastAction.Text = "Node pinned: " & sgNodeName(I)
                End If
            End If
        Next I
    End Sub

#End Region

#Region " Identification of the communities from the nodes and arcs "

    Private Sub mnuRemoveLinesNarrowerThanNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveLinesNarrowerThanNumber.Click
        'Ask the user for a number W and use this to remove narrow arcs
        Dim fMean As Single
        Dim fMax As Single
        Dim fMinArcWidth As Double

        CalculateArrowStatistics(fMean, fMax)

        ' Cancelling the prompt gives an empty string, which Val turns into 0, so no arrow of
        ' non-negative width is removed. Val reads only the leading number, so "2.5x" gives 2.5.
        fMinArcWidth = Val(InputBox("Enter the minimum width of the arrows to draw." & vbNewLine & _
                                    "The mean is " & Format(fMean, "0.00") & " and the max is " & Format(fMax, "0.00") & _
                                    " out of " & igArrowCount, "", "1"))
        RemoveLinesNarrowerThanNumber(fMinArcWidth)

        ShowGraphInfo()
        Invalidate()
    End Sub

    Private Sub RemoveLinesNarrowerThanNumber(ByVal fMinArcWidth As Double)
        'Remove lines narrower than W. W can be calculated using CalculateArrowStatistics
        Dim bDelArrow() As Boolean
        Dim iCountSelected As Integer
        Dim I As Integer

        ReDim bDelArrow(igArrowCount)

        For I = 1 To igArrowCount
            ' Strictly narrower, so an arrow exactly at the threshold is kept.
            If fgArrowWidth(I) < fMinArcWidth Then
                bDelArrow(I) = True
                iCountSelected += 1
            End If
        Next I

        ' Only Yes deletes; No and Cancel both leave the arrows as they were.
        If MsgBox("Are you sure you want to delete these " & iCountSelected.ToString & " out of " & igArrowCount.ToString & " arrows?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            RemoveSelectedArrows(bDelArrow)
        End If
    End Sub

    Private Sub CalculateArrowStatistics(ByRef fMean As Single, ByRef fMax As Single)
        'Calculates the arrow statistics but does not display them
        Dim I As Integer
        Dim fSum As Single

        ' With no arrows, or only zero widths, both the mean and the max come out as 0.
        fMax = 0
        For I = 1 To igArrowCount
            fSum += fgArrowWidth(I)
            If fgArrowWidth(I) > fMax Then fMax = fgArrowWidth(I)
        Next I

        If igArrowCount > 0 Then
            fMean = fSum / igArrowCount
        Else
            fMean = 0
        End If
    End Sub

    Private Sub SortArrowsBySourceNodeIfNecessary()
        'Used to identify the actual communities
        If Not Sort.b_ListIsSortedAscending(igArrowSource, 1, igArrowCount) Then
            ' Arrows are re-sorted only when the sources are not already ascending. The width list
            ' goes along so each arrow keeps its width, and any arrow index held from before may
            ' then refer to a different arrow.
            Sort.QuickSortNumbersWith2NumbersAscending(igArrowSource, igArrowTarget, fgArrowWidth, 1, igArrowCount)
        End If
    End Sub

    Private Sub RemoveSelectedArrows(ByRef bDelArrow() As Boolean)
        'Delete the arrows selected for deletion
        Dim I As Integer
        Dim iCountDeleted As Integer
        Dim iNextArrowNew As Integer

        iNextArrowNew = 0
        For I = 1 To igArrowCount
            If Not bDelArrow(I) Then
                iNextArrowNew += 1
                ' Survivors are copied down in their original order. The write index never passes
                ' I, so no unread entry is overwritten. The arrays keep their size, and slots
                ' beyond the new count hold stale values.
                igArrowSource(iNextArrowNew) = igArrowSource(I)
                igArrowTarget(iNextArrowNew) = igArrowTarget(I)
                fgArrowWidth(iNextArrowNew) = fgArrowWidth(I)
                cgArrowColor(iNextArrowNew) = cgArrowColor(I)
            Else
                iCountDeleted += 1
            End If
        Next I
        igArrowCount -= iCountDeleted

        ShowGraphInfo()
    End Sub

    Private Sub RemoveSelectedNodesAndArrows()
        'Removes the selected nodes and arrows (those connected to or from the nodes) from the network
        Dim I As Integer
        Dim J As Integer
        Dim bDelArrow() As Boolean
        Dim iCountSelected As Integer

        ReDim bDelArrow(igArrowCount)

        For I = 1 To igNodeCount
            If bgNodeSelected(I) Then
                'Unpin node ready to delete
                If bgPinNode(I) Then
                    bgPinNode(I) = False
                    lblLastAction.Text = "Node unpinned: " & sgNodeName(I)
                End If
                iCountSelected += 1
            End If
        Next I

        ' With nothing selected, neither arrows nor nodes are touched and the info display is not
        ' refreshed.
        If iCountSelected = 0 Then Exit Sub

        'Section 1: Find arrows connected to the node being deleted and delete them
        For J = 1 To igArrowCount
            'Find arrows and delete them
            If bgNodeSelected(igArrowSource(J)) OrElse bgNodeSelected(igArrowTarget(J)) Then
                bDelArrow(J) = True
            End If
        Next J
        ' Arrows must go before the nodes. RemoveSelectedOrphanNodes only renumbers ends that
        ' point at kept nodes, so an arrow left on a deleted node would keep an index that now
        ' belongs to another node, or to none.
        RemoveSelectedArrows(bDelArrow)

        'Section 2: Remove the selected nodes
        RemoveSelectedOrphanNodes()
    End Sub

    ''' <summary>
    ''' The first selected node is unselected before rewiring, which keeps it out of the rewiring
    ''' and out of RemoveSelectedOrphanNodes. It therefore survives and receives every arrow of the
    ''' other selected nodes.
    ''' </summary>
    Private Sub MergeSelectedNodesAndArrows(Optional ByVal bDeleteNodesAfterMerging As Boolean = True)
        'Merges the selected nodes and arrows (those connected to or from the nodes). All arrows go to the first node in the collection
        Dim I As Integer
        Dim J As Integer
        Dim iCountSelected As Integer
        Dim iFirstSelectedNode As Integer

        For I = 1 To igNodeCount
            If bgNodeSelected(I) Then
                'Unpin node ready to delete
                If bgPinNode(I) Then
                    bgPinNode(I) = False
                    lblLastAction.Text = "Node unpinned: " & sgNodeName(I)
                End If
                iCountSelected += 1
                If iCountSelected = 1 Then
                    iFirstSelectedNode = I
                Else
                    ' The sizes of all merged nodes add up in the surviving node.
                    fgNodeSize(iFirstSelectedNode) += fgNodeSize(I)
                End If
            End If
        Next I
        ' With a single selected node, that node has already been unpinned at this point even
        ' though nothing is merged.
        If iCountSelected < 2 Then Exit Sub

        'Unselect first node so arrows are retained to it.
        bgNodeSelected(iFirstSelectedNode) = False

        'Section 1: Find all arrows connected to the nodes and rewire them to first node. Arrows might result in self-links and duplicates arrows at this stage - never mind
        For J = 1 To igArrowCount
            'Find arrows and change their end-points to the first selected node
            If bgNodeSelected(igArrowSource(J)) Then igArrowSource(J) = iFirstSelectedNode
            ' Rewiring can create duplicate arrows between the same pair, and self-links from
            ' arrows that joined two merged nodes. These are combined and dropped after the node
            ' renumbering below.
            If bgNodeSelected(igArrowTarget(J)) Then igArrowTarget(J) = iFirstSelectedNode
        Next J

        'Section 2: Remove the other selected nodes (if that option is selected)
        If bDeleteNodesAfterMerging Then
            ' When nodes are kept, the other selected nodes remain, still selected, with no arrows
            ' left.
            RemoveSelectedOrphanNodes()
        End If
        'AND Remove self links and duplicates
        MergeIdenticalArrows(True)
        RemoveArrowSelfLinks()
    End Sub

    Private Sub MergeIdenticalArrows(ByVal bAddArrowWeights As Boolean)
        'Merges identical arrows and marks self-links for deletion
        Dim I As Integer
        Dim bDelArrow() As Boolean
        Dim iArrowIndex() As Integer

        ReDim bDelArrow(igArrowCount)

        'Section 1: Sort arrows by source and target
        ReDim iArrowIndex(igArrowCount + 1)
        For I = 1 To igArrowCount
            iArrowIndex(I) = I
        Next I
        ' Only the index list is reordered and the arrow arrays stay in place, so widths and
        ' deletion flags are addressed through iArrowIndex. Comparing each arrow with the one
        ' before it finds every duplicate only if equal source and target pairs end up next to
        ' each other.
        Sort.QuickSort2NumbersViaIndex(igArrowSource, igArrowTarget, iArrowIndex, 1, igArrowCount)

        'Section 2: Sum duplicate arrows
        If igArrowSource(iArrowIndex(1)) = igArrowTarget(iArrowIndex(1)) Then
            bDelArrow(iArrowIndex(1)) = True
        End If
        For I = 2 To igArrowCount
            If igArrowSource(iArrowIndex(I)) = igArrowTarget(iArrowIndex(I)) Then
                bDelArrow(iArrowIndex(I)) = True
            Else
                'Remove duplicate arrows
                If igArrowSource(iArrowIndex(I)) = igArrowSource(iArrowIndex(I - 1)) AndAlso _
                    igArrowTarget(iArrowIndex(I)) = igArrowTarget(iArrowIndex(I - 1)) Then
                    ' Within a run of equal source and target, each width is added into the next
                    ' arrow and the earlier one is deleted, so the last arrow of the run carries
                    ' the total. Example: widths 1, 2 and 3 become 3 and then 6, leaving one arrow
                    ' of width 6.
                    fgArrowWidth(iArrowIndex(I)) += fgArrowWidth(iArrowIndex(I - 1))
                    bDelArrow(iArrowIndex(I - 1)) = True
                End If
            End If
        Next I

        'Delete selected arrows now
        RemoveSelectedArrows(bDelArrow)
    End Sub

    Private Sub RemoveArrowSelfLinks()
        'Finds self-links and deletes them
        Dim I As Integer
        Dim bDelArrow() As Boolean
        ReDim bDelArrow(igArrowCount + 1)

        For I = 1 To igArrowCount
            If igArrowSource(I) = igArrowTarget(I) Then
                bDelArrow(I) = True
            End If
        Next I

        'Delete selected arrows now
        RemoveSelectedArrows(bDelArrow)
    End Sub

    ''' <summary>
    ''' bgNodeSelected is not shifted with the other node arrays, so after this call the flags no
    ''' longer line up with the nodes until they are cleared. Arrows that still end at a removed
    ''' node are not renumbered, so callers must drop those arrows first.
    ''' </summary>
    Private Sub RemoveSelectedOrphanNodes()
        'Removes the selected nodes and renumbers the remaining nodes and the arrow ends
        Dim I As Integer
        Dim J As Integer
        Dim iCountSelected As Integer
        Dim iNextNodeNew As Integer

        iNextNodeNew = 0
        ' Informational nodes are stored after the igNodeCount regular ones, so this loop runs
        ' over both and shifts them down together. Only igNodeCount is reduced by the number
        ' removed.
        For I = 1 To igNodeCount + igInformationalNodes
            If Not bgNodeSelected(I) Then       'Not selected, so keep it
                iNextNodeNew += 1
                ' Nodes before the first removed one keep their index, so they need no copying and
                ' no arrow scan.
                If iNextNodeNew <> I Then
                    igNodeX(iNextNodeNew) = igNodeX(I)
                    igNodeY(iNextNodeNew) = igNodeY(I)
                    fgNodeSize(iNextNodeNew) = fgNodeSize(I)
                    cgNodeFill(iNextNodeNew) = cgNodeFill(I)
                    cgNodeBoundary(iNextNodeNew) = cgNodeBoundary(I)
                    sgNodeName(iNextNodeNew) = sgNodeName(I)
                    sgNodeInfo(iNextNodeNew) = sgNodeInfo(I)
                    bgShowNodeName(iNextNodeNew) = bgShowNodeName(I)
                    bgShowNodeInfo(iNextNodeNew) = bgShowNodeInfo(I)
                    bgPinNode(iNextNodeNew) = bgPinNode(I)
                    sgNodeShape(iNextNodeNew) = sgNodeShape(I)
                    fngNodeFont(iNextNodeNew) = fngNodeFont(I)
                    igNodeBorderWidth(iNextNodeNew) = igNodeBorderWidth(I)

                    For J = 1 To igArrowCount
                        If igArrowSource(J) = I Then igArrowSource(J) = iNextNodeNew
                        If igArrowTarget(J) = I Then igArrowTarget(J) = iNextNodeNew
                    Next J
                End If
            Else
                iCountSelected += 1
            End If
        Next I
        igNodeCount -= iCountSelected

        ShowGraphInfo()
    End Sub

    Private Sub hsbKModifier_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbKModifier.Scroll
        ' Example: a scroll value of 2500 shows as 0.25.
        txtFRvalue.Text = e.NewValue / 10000
    End Sub

#End Region

#Region " Moving information about - not for analyst "

    ''' <summary>
    ''' Val of a cancelled prompt is 0, so cancelling resets the offset to 0. Fractions are rounded
    ''' to a whole pixel when stored.
    ''' </summary>
    Private Sub mnuSetPrintingOffsets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetPrintingOffsets.Click
        'Allows the printing offsets to be set
        igPrinterOffsetX = Val(InputBox("Enter a printing offset for X-coordinates - distance from left printing margin. Can be negative.", "", igPrinterOffsetX.ToString))
        igPrinterOffsetY = Val(InputBox("Enter a printing offset for Y-coordinates - distance from top printing margin. Can be negative.", "", igPrinterOffsetY.ToString))
    End Sub

    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        'Move the map right by the number of pixels entered
        If optMoveNodes.Checked Then
            'Move by deltaX pixels
            MoveAllNodesOrSelectedNodes(Val(txtPixelsToMove.Text), 0)
        Else
            'Stretch by deltaX pixels
            StretchAllNodes(Val(txtPixelsToMove.Text), 0)
        End If
        Invalidate()
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        'Move the map left by the number of pixels entered
        If optMoveNodes.Checked Then
            'Move by deltaX pixels
            MoveAllNodesOrSelectedNodes(-Val(txtPixelsToMove.Text), 0)
        Else
            'Stretch by deltaX pixels
            StretchAllNodes(-Val(txtPixelsToMove.Text), 0)
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Y grows downward, so moving up uses a negative amount.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        'Move the map up by the number of pixels entered
        If optMoveNodes.Checked Then
            'Move by deltaY pixels
            MoveAllNodesOrSelectedNodes(0, -Val(txtPixelsToMove.Text))
        Else
            'Stretch by deltaY pixels
            StretchAllNodes(0, -Val(txtPixelsToMove.Text))
        End If
        Invalidate()
    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        'Move the map down by the number of pixels entered
        If optMoveNodes.Checked Then
            'Move by deltaY pixels
            MoveAllNodesOrSelectedNodes(0, Val(txtPixelsToMove.Text))
        Else
            'Stretch by deltaY pixels
            StretchAllNodes(0, Val(txtPixelsToMove.Text))
        End If
        Invalidate()
    End Sub

    Private Sub MoveAllNodesOrSelectedNodes(ByVal iAmountX As Integer, ByVal iAmountY As Integer, Optional ByVal bAllNodes As Boolean = False)
        'Move all nodes (or if any nodes selected - all selected nodes) by iAmountX pixels right and by iAmountY pixels down
        Dim I As Integer

        ' Selected nodes are moved when there are any, otherwise all nodes. Pinned nodes move like
        ' any other, and informational nodes never move.
        If Not bAllNodes AndAlso i_NodesSelected() > 0 Then
            For I = 1 To igNodeCount
                If bgNodeSelected(I) Then
                    igNodeX(I) += iAmountX
                    igNodeY(I) += iAmountY
                End If
            Next I
        Else
            For I = 1 To igNodeCount
                igNodeX(I) += iAmountX
                igNodeY(I) += iAmountY
            Next I
        End If
    End Sub

    Private Sub MoveSelectedNodes(ByVal iAmountX As Integer, ByVal iAmountY As Integer, ByVal bInvalidate As Boolean)
        'Move all selected nodes by iAmount pixels
        Dim I As Integer

        For I = 1 To igNodeCount
            If bgNodeSelected(I) Then
                igNodeX(I) += iAmountX
                igNodeY(I) += iAmountY
            End If
        Next I
        If bInvalidate Then Invalidate()
    End Sub

    Private Sub StretchAllNodes(ByVal fAmountX As Double, ByVal fAmountY As Double)
        'Stretch all nodes by fAmountX pixels right and by fAmountY pixels down
        Dim I As Integer
        Dim iMinX As Integer
        Dim iMinY As Integer
        Dim iMaxX As Integer
        Dim iMaxY As Integer
        Dim iNetworkWidth As Integer
        Dim iNetworkHeight As Integer

        GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY, True)
        iNetworkWidth = iMaxX - iMinX
        iNetworkHeight = iMaxY - iMinY

        For I = 1 To igNodeCount
            ' Each node moves in proportion to its distance from the minimum, so a node at the
            ' minimum stays put and one at the maximum moves the full amount. Example: minimum
            ' 100, maximum 500 and fAmountX 40 move a node at 300 by 40 / 400 * 200 = 20 pixels,
            ' to 320. Results are rounded to whole pixels.
            igNodeX(I) += fAmountX / iNetworkWidth * (igNodeX(I) - iMinX)
            igNodeY(I) += fAmountY / iNetworkHeight * (igNodeY(I) - iMinY)
        Next I
    End Sub

    Private Sub StretchAllNodesAbsolute(ByVal fAmountX As Double, ByVal fAmountY As Double)
        'Stretch all nodes to a fAmountX and a fAmountY *scaling* factor - not by an absolute number of pixels
        Dim I As Integer
        Dim iMinX As Integer
        Dim iMinY As Integer
        Dim iMaxX As Integer
        Dim iMaxY As Integer

        GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY, True)

        For I = 1 To igNodeCount
            ' Positions are replaced, not adjusted, so a node at the minimum goes to 0. Example:
            ' minimum 50 and factor 2 send a node at 80 to 60.
            igNodeX(I) = fAmountX * (igNodeX(I) - iMinX)
            igNodeY(I) = fAmountY * (igNodeY(I) - iMinY)
        Next I
    End Sub

    Private Sub GetNetworkDimensionsRelativeToScreen(ByRef iMinRelativeX As Integer, ByRef iMinRelativeY As Integer, ByRef iMaxRelativeX As Integer, ByRef iMaxRelativeY As Integer, ByRef iTextOffset As Integer)
        'Gets the dimensions of all the nodes, relative to the screen
        NetworkDimensions(False, iMinRelativeX, iMinRelativeY, iMaxRelativeX, iMaxRelativeY, iTextOffset)
    End Sub

    ''' <summary>
    ''' The ByRef optionals default to 0, so pass variables to get the results back. iTextOffset is
    ''' how far the right edge including labels reaches beyond the right edge of the node boxes
    ''' alone, after iMaxX has been shifted by the screen's left edge.
    ''' </summary>
    Private Sub NetworkDimensions(Optional ByVal bShowMessage As Boolean = True, Optional ByRef iMinX As Integer = Nothing, Optional ByRef iMinY As Integer = Nothing, Optional ByRef iMaxX As Integer = Nothing, Optional ByRef iMaxY As Integer = Nothing, Optional ByRef iTextOffset As Integer = Nothing)
        'Shows the dimensions of all the nodes - relative to the top-left of the screen. Horizontal is positive values to the right. Vertical is positive values as you move *down* the screen.

        Dim I As Integer
        Dim J As Integer
        Dim iNodeWidth As Integer
        Dim iNodeRadius As Integer
        Dim iTextHeight As Integer
        Dim grf As Graphics
        Dim fntDimensions As SizeF
        Dim iMaxDrawnXandText As Integer

        Dim iMinDrawnXandText As Integer
        Dim iMinDrawnYandText As Integer
        Dim iMaxScreenX As Integer
        Dim iMaxDrawnYandText As Integer

        fntDimensions = New SizeF()

        'First get dimensions of screen, relative to top-left corner of screen
        GetScreenDimensions(iMinDrawnXandText, iMinDrawnYandText, iMaxScreenX, iMaxDrawnYandText, False)

        grf = CreateGraphics()

        ' Text height comes from node 1's name only and gets a 25% margin. Node 1 must exist, and
        ' it also seeds the minimum and maximum below.
        fntDimensions = grf.MeasureString(sgNodeName(1), fntgDefaultFont)
        iTextHeight = fntDimensions.Height * 1.25

        iMinX = igNodeX(1)
        iMaxX = igNodeX(1)
        iMinY = igNodeY(1)
        iMaxY = igNodeY(1)

        For I = 1 To igNodeCount
            iNodeRadius = f_NodeRadiusDrawn(I)
            ' Each node is allowed at least 10 pixels plus one text line, or its full diameter if
            ' that is larger. This width is added to the right and bottom edges.
            iNodeWidth = 10 + iTextHeight
            If iNodeWidth < 2 * iNodeRadius Then
                iNodeWidth = 2 * iNodeRadius
            End If

            If igNodeX(I) - iNodeRadius < iMinX Then iMinX = igNodeX(I) - iNodeRadius
            If igNodeY(I) - iNodeRadius < iMinY Then iMinY = igNodeY(I) - iNodeRadius
            If igNodeX(I) + iNodeWidth > iMaxX Then iMaxX = igNodeX(I) + iNodeWidth
            If igNodeX(I) + iNodeWidth > iMaxDrawnXandText Then iMaxDrawnXandText = igNodeX(I) + iNodeWidth
            If igNodeY(I) + iNodeWidth > iMaxY Then iMaxY = igNodeY(I) + iNodeWidth

            If mnuDrawNodeNames.Checked Then
                fntDimensions = grf.MeasureString(s_NodeNameOnly(I), fntgDefaultFont)
                J = igNodeX(I) + iNodeRadius / 2 + fntDimensions.Width * 1.25
                If J > iMaxX Then
                    iMaxX = J
                End If
            End If

            If mnuDrawNodeURLs.Checked Then
                fntDimensions = grf.MeasureString(s_NodeURLOnly(I), fntgDefaultFont)
                J = igNodeX(I) + iNodeRadius / 2 + fntDimensions.Width * 1.25
                If J > iMaxX Then
                    iMaxX = J
                End If
            End If
        Next I

        ' Only X is made relative to the screen's left edge; Y values are left as they are.
        iMinX -= iMinDrawnXandText
        iMaxX -= iMinDrawnXandText

        If bShowMessage Then MsgBox("Dots per inch horizontal (X) " & grf.DpiX & vbNewLine & _
                                    "Form Width (dots) " & Me.Width & ", Form Width (inches) = " & Me.Width / grf.DpiX & vbNewLine & _
                                    "Dots per inch vertical (y) " & grf.DpiY & vbNewLine & _
                                    "Form Height (dots) " & Me.Height & ", Form Height (inches) = " & Me.Height / grf.DpiY & vbNewLine & vbNewLine & _
                                    "Min x (dots) " & iMinX & ", Min x (inches) = " & iMinX / grf.DpiX & vbNewLine & _
                                    "Max x (dots) " & iMaxX & ", Max x (inches) = " & iMaxX / grf.DpiX & vbNewLine & _
                                    "Min y (dots) " & iMinY & ", Min y (inches) = " & iMinY / grf.DpiY & vbNewLine & _
                                    "Max y (dots) " & iMaxY & ", Max y (inches) = " & iMaxY / grf.DpiY & vbNewLine & vbNewLine & _
                                    "Actual min and max drawn on screen:" & vbNewLine & _
                                    "x: " & igMinDrawnX.ToString & "-" & igMaxDrawnX.ToString & " pix (" & (igMaxDrawnX - igMinDrawnX).ToString & ")" & vbNewLine & _
                                    "y: " & igMinDrawnY.ToString & "-" & igMaxDrawnY.ToString & " pix (" & (igMaxDrawnY - igMinDrawnY).ToString & ")" & vbNewLine & _
                                    "x: " & (igMinDrawnX / grf.DpiX).ToString & "-" & (igMaxDrawnX / grf.DpiX).ToString & " in (" & ((igMaxDrawnX - igMinDrawnX) / grf.DpiX).ToString & " wide)" & vbNewLine & _
                                    "y: " & (igMinDrawnY / grf.DpiY).ToString & "-" & (igMaxDrawnY / grf.DpiY).ToString & " in (" & ((igMaxDrawnY - igMinDrawnY) / grf.DpiY).ToString & " high)")
        ' Disposed only after the message, which reads DpiX and DpiY from it.
        grf.Dispose()

        'Send out results
        iTextOffset = iMaxX - iMaxDrawnXandText
    End Sub

    ''' <summary>
    ''' A name of Nothing also compares equal to "" in Visual Basic, so it too returns "".
    ''' </summary>
    Private Function s_NodeNameOnly(ByVal iNodeID As Integer) As String
        'Returns the part of the node name after the tab character, if there is one
        'If there's no tab character then the complete string is returned
        If sgNodeName(iNodeID) = "" Then Return ""

        If sgNodeName(iNodeID).IndexOf(vbTab) >= 0 Then
            Dim sgTemp() As String
            sgTemp = sgNodeName(iNodeID).Split(New Char() {ControlChars.Tab})
            ' With more than one tab, only the text between the first and second tab is returned.
            Return sgTemp(1)
        Else
            Return sgNodeName(iNodeID)
        End If
    End Function

    Private Function s_NodeURLOnly(ByVal iNodeID As Integer) As String
        'Returns the part of the node name before the tab character, if there is one
        'If there's no tab character then the complete string is returned
        If sgNodeName(iNodeID) = "" Then Return ""

        If sgNodeName(iNodeID).IndexOf(vbTab) >= 0 Then
            Dim sgTemp() As String
            sgTemp = sgNodeName(iNodeID).Split(New Char() {ControlChars.Tab})
            Return sgTemp(0)
        Else
            Return sgNodeName(iNodeID)
        End If
    End Function

    ''' <summary>
    ''' Places the leftmost and topmost drawn pixel at 1, using the extent recorded on the last
    ''' paint. With a selection, only the selected nodes shift.
    ''' </summary>
    Private Sub mnuMoveNetworkToTopLeftCorner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveNetworkToTopLeftCorner.Click
        'Simply move the network to the top left corner
        MoveAllNodesOrSelectedNodes(1 - igMinDrawnX, 1 - igMinDrawnY)
        Invalidate()
    End Sub

    Private Sub mnuStretchNetworkToFillScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStretchNetworkToFillScreen.Click
        'Stretch the network to fill the whole kit and caboodle
        StretchNetworkToFillScreen()
    End Sub

    Public Sub StretchNetworkToFillScreen(Optional ByVal iExtraX As Integer = 0, Optional ByVal iExtraY As Integer = 0)
        'Stretches the network horizontally and vertically so as to fill the screen

        Dim iMinRelativeX As Integer
        Dim iMinRelativeY As Integer
        Dim iMaxRelativeX As Integer
        Dim iMaxRelativeY As Integer
        Dim iTextOffset As Integer
        Dim fXFactor As Double
        Dim fYFactor As Double
        Dim iMinX As Integer
        Dim iMinY As Integer
        Dim iMaxX As Integer
        Dim iMaxY As Integer

        'Get the screen dimensions
        GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY, False)

        'First move the current structure to the top-left hand corner
        GetNetworkDimensionsRelativeToScreen(iMinRelativeX, iMinRelativeY, iMaxRelativeX, iMaxRelativeY, iTextOffset)
        ' This move and the final one shift every node, like the stretch, whatever is selected.
        MoveAllNodesOrSelectedNodes(2 - iMinRelativeX, 2 - iMinRelativeY, True)

        'Expand the network dimensions relative to the screen
        GetNetworkDimensionsRelativeToScreen(iMinRelativeX, iMinRelativeY, iMaxRelativeX, iMaxRelativeY, iTextOffset)
        sbpInfo.Text = "(" & iMinRelativeX & ", " & iMinRelativeY & ") to (" & iMaxRelativeX & ", " & iMaxRelativeY & ") "

        'Now stretch the network to fill the screen - watch out for divide by 0 bugs! - only leaves 10 pixels for the information
        fXFactor = iMaxX - iTextOffset - iMinX - iExtraX
        ' The text offset is taken off so labels still fit to the right of the stretched nodes,
        ' and 10 more pixels are kept spare. Example: screen X from 0 to 1000, a text offset of
        ' 150 and no extra give 850 - 10 = 840; a network span of 420 then gives a factor of 2. A
        ' zero or negative span would divide by zero or flip the network, so the factor falls back
        ' to 1.
        If iMaxRelativeX - iTextOffset > iMinRelativeX Then
            fXFactor = (fXFactor - 10) / (iMaxRelativeX - iTextOffset - iMinRelativeX)
        Else
            fXFactor = 1
        End If
        fYFactor = iMaxY - iMinY - iExtraY
        If iMaxRelativeY <> iMinRelativeY Then
            fYFactor /= iMaxRelativeY - iMinRelativeY
        Else
            fYFactor = 1
        End If
        StretchAllNodesAbsolute(fXFactor, fYFactor)

        'Recalculate new network dimensions
        GetNetworkDimensionsRelativeToScreen(iMinRelativeX, iMinRelativeY, iMaxRelativeX, iMaxRelativeY, iTextOffset)
        sbpInfo.Text = sbpInfo.Text & "stretched (" & Format(fXFactor, "0.00") & "," & Format(fYFactor, "0.00") & ") ->(" & iMinRelativeX & ", " & iMinRelativeY & ") to (" & iMaxRelativeX & ", " & iMaxRelativeY & ") "
        sbpInfo.Text = sbpInfo.Text & " screen= (" & iMinX & ", " & iMinY & ") to (" & iMaxX & ", " & iMaxY & ") "

        'Move the network back into the screen - and allow 1 pixel margin
        Invalidate()
        ' DoEvents lets the queued repaint run first, so igMinDrawnX and igMinDrawnY describe the
        ' stretched layout rather than the previous one when the final move uses them.
        Application.DoEvents()
        MoveAllNodesOrSelectedNodes(1 - igMinDrawnX, 1 - igMinDrawnY, True)

        Invalidate()
    End Sub

    Private Sub mnuUnpinNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnpinNodes.Click
        'Unpin all selected nodes ready to move
        Dim I As Integer

        For I = 1 To igNodeCount
            If bgNodeSelected(I) Then
                'If they are pinned then unpin them
                If bgPinNode(I) Then
                    bgPinNode(I) = False
                    lblLastAction.Text = "Node unpinned: " & sgNodeName(I)
                End If
            End If
        Next I
    End Sub

    Private Sub mnu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteSelectedNodes.Click
        'Delete all selected nodes
        DeleteSelectedNodes()
    End Sub

    Private Sub DeleteSelectedNodes()
        'Delete all selected nodes

        'Make sure the user really did mean to delete the selected nodes since the nodes can't be undeleted
        If MsgBox("Are you sure you want to delete the selected nodes? This operation can't be undone!", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor
            RemoveSelectedNodesAndArrows()
            ' Needed because the selection flags are not shifted when nodes are removed. Left set,
            ' they would mark whichever nodes moved into the freed indices.
            UnselectAllNodes()
            Invalidate()
            Cursor = Cursors.Default
        End If
    End Sub

#End Region

#Region " Community identification "

    Private Sub mnuSelectCommunityOfSelectedNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectCommunityOfSelectedNode.Click
        'Seed a starting node and build a community from it
        Dim iCommunityMembers() As Integer
        Dim I As Integer
        Dim iCommunityID As Integer

        ReDim iCommunityMembers(igNodeCount)

        If i_NodesSelected() <> 1 Then
            MsgBox("Sorry, exactly 1 node must be selected for this to work.")
        Else
            Dim iK As Integer
            ' A cancelled or non-numeric entry gives K = 0. The value is not checked against the K
            ' > 0 the prompt asks for.
            iK = Val(InputBox("Enter a value of K > 0 for the algorthm (larger K => larger community)", "Community identification parameters", "2", -1, -1))
            ' The arrow lists are put in source order before they are passed on, which reorders
            ' the form's own arrays.
            SortArrowsBySourceNodeIfNecessary()
            Me.GSAE.IdentifyCommunityFromSeed(i_SelectedNode(), igArrowSource, igArrowTarget, igArrowCount, igNodeCount, iK, iCommunityMembers, iCommunityID)
            ' Members are added to the current selection, which already holds the seed; nothing is
            ' unselected.
            For I = 1 To iCommunityID
                bgNodeSelected(iCommunityMembers(I)) = True
            Next I
            MsgBox(Str(iCommunityID) & " selected")
            Invalidate()
        End If
    End Sub

    Private Function i_NodesSelected() As Integer
        'Observe how many nodes are selected
        Dim I As Integer
        Dim iNumberSelected As Integer

        For I = 1 To igNodeCount
            If bgNodeSelected(I) Then iNumberSelected += 1
        Next I

        Return iNumberSelected
    End Function

    Private Function i_SelectedNode() As Integer
        'Return the first node ID that is selected
        Dim I As Integer

        For I = 1 To igNodeCount
            If bgNodeSelected(I) Then Return I
        Next I

        ' -1 means no node is selected; callers first check that exactly one is.
        Return -1
    End Function

    Private Sub mnuSelectAllReachableNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAllReachableNodes.Click
        'Select all nodes reachable from the current node by tracing paths from it
        Dim iCommunityMembers() As Integer
        Dim I As Integer
        Dim iCommunityID As Integer

        ReDim iCommunityMembers(igNodeCount)

        If i_NodesSelected() <> 1 Then
            MsgBox("Sorry, exactly 1 node must be selected for this to work.")
        Else
            SortArrowsBySourceNodeIfNecessary()
            ' K is the node count plus the arrow count rather than a value from the user, so the
            ' result is reported as every node reachable from the seed.
            Me.GSAE.IdentifyCommunityFromSeed(i_SelectedNode(), igArrowSource, igArrowTarget, igArrowCount, igNodeCount, igNodeCount + igArrowCount, iCommunityMembers, iCommunityID)
            For I = 1 To iCommunityID
                bgNodeSelected(iCommunityMembers(I)) = True
            Next I
            MsgBox(Str(iCommunityID) & " reachable (including start node)")
            Invalidate()
        End If
    End Sub

    Private Sub mnuSelectCommunityOfSelectedNodeSymmetric_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectCommunityOfSelectedNodeSymmetric.Click
        'Seed a starting node and build a community from it, treating the arrows as symmetric
        Dim iSourceArrowsSym() As Integer
        Dim iTargetArrowsSym() As Integer
        Dim iNumArrowsSym As Integer
        Dim iCommunityMembers() As Integer
        Dim I As Integer
        Dim iCommunityID As Integer

        ' The copies are sized for twice the arrow count. Only these copies are passed, not the
        ' form's own arrow lists, and no sort is done first.
        ReDim iSourceArrowsSym(igArrowCount * 2 + 1)
        ReDim iTargetArrowsSym(igArrowCount * 2 + 1)
        ReDim iCommunityMembers(igNodeCount)

        If i_NodesSelected() <> 1 Then
            MsgBox("Sorry, exactly 1 node must be selected for this to work.")
        Else
            Dim iK As Integer
            Dim J As Integer
            iK = Val(InputBox("Enter a value of K > 0 for the algorthm (larger K => larger community)", "Community identification parameters", "2", -1, -1))
            For I = 1 To igArrowCount
                iSourceArrowsSym(I) = igArrowSource(I)
                iTargetArrowsSym(I) = igArrowTarget(I)
            Next I
            iNumArrowsSym = igArrowCount
            Me.GSAE.IdentifyCommunityFromSeedSymmetric(i_SelectedNode(), iSourceArrowsSym, iTargetArrowsSym, iNumArrowsSym, igNodeCount, iK, iCommunityMembers, iCommunityID)
            For J = 1 To iCommunityID
                bgNodeSelected(iCommunityMembers(J)) = True
            Next J
            MsgBox(Str(iCommunityID) & " selected")
            Invalidate()
        End If
    End Sub

#End Region

End Class
