Imports MozdehAbstractDataClasses
Imports MozdehVOSPrivateClasses
Imports System.IO

Partial Public Class Network
    Inherits System.Windows.Forms.Form

    'Drawing on screen...


    '***************************************
    'ARROW/REMOVE MENU
    Private Sub mnuSetAllArrowStrengthsConstant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetAllArrowStrengthsConstant.Click
        Dim fNewStrength As Single 'new arrow strength
        Try
            ' CSng throws for cancelled (empty) or non-numeric input, so no width is changed.
            fNewStrength = CSng(InputBox("Enter constant value for all arrows", , "2"))
        Catch exError As Exception
            MsgBox("A valid number is needed" & vbCrLf & exError.Message)
            Exit Sub
        End Try

        SetAllArrowStrengthsConstant(fNewStrength)
        Invalidate()
    End Sub

    Public Sub SetAllArrowStrengthsConstant(ByVal fConstant As Single)
        'set all arrow strengths to a constant value
        Dim iArrowCounter As Integer

        For iArrowCounter = 1 To igArrowCount
            fgArrowWidth(iArrowCounter) = fConstant
        Next

    End Sub

    Private Sub mnuRemoveSelfLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveSelfLinks.Click
        RemoveArrowSelfLinks()
    End Sub

    Private Sub mnuSelectNodesMatchingLinesInFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectNodesMatchingLinesInFile.Click
        'select nodes with names matching lines of text in a text file
        Dim sOldFilter As String

        ofdOpen.Title = "File with node names, one per line"
        sOldFilter = ofdOpen.Filter
        ofdOpen.Filter = "Text (*.txt)|*.txt|" & "All files (*.*)|*.*"

        If ofdOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SelectNodesMatchingLinesInFile(ofdOpen.FileName)
            Invalidate()
        End If
        ' Restores the shared dialog's filter for other commands that use it.
        ofdOpen.Filter = sOldFilter
    End Sub

    Private Sub SelectNodesMatchingLinesInFile(ByRef sFileName As String)
        'select nodes with names matching lines of text in a text file

        Dim sFromFile As String
        Dim iNodeCounter As Integer
        Dim oFile As StreamReader

        ' Clears the selection first, so afterwards only nodes matched by the file are selected.
        For iNodeCounter = 1 To igNodeCount 'initialise
            bgNodeSelected(iNodeCounter) = False
        Next
        oFile = New StreamReader(sFileName)
        sFromFile = oFile.ReadLine
        Do Until sFromFile Is Nothing
            ' A blank line would match every name, because IndexOf("") returns 0.
            If sFromFile <> "" Then
                For iNodeCounter = 1 To igNodeCount
                    ' Matching is by case-sensitive substring, so one line can select many nodes.
                    If sgNodeName(iNodeCounter).IndexOf(sFromFile) >= 0 Then
                        bgNodeSelected(iNodeCounter) = True
                    End If
                Next iNodeCounter
            End If
            sFromFile = oFile.ReadLine()
        Loop
        oFile.Close()
    End Sub

    Private Sub mnuChangeWidthOfArrowsBetweenSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeWidthOfArrowsBetweenSelectedNodes.Click
        'change all arrow widths between selected nodes
        ' make thinner/thicker by a constant multiplier
        Dim fWidthChange As Single
        fWidthChange = Val(InputBox("Enter multiplier - e.g., 0.1 for 10% of current widths", , "0.1"))
        ' Cancel or non-numeric input also arrives here as 0, so it gets the confirmation prompt.
        If fWidthChange = 0 Then
            'suggest we might want to remove the arrow width
            If Not MsgBox("Are you sure you want to change widths to 0?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then Exit Sub
        End If

        ' Negative widths are rejected.
        If fWidthChange < 0 Then Exit Sub
        ChangeWidthOfArrowsBetweenSelectedNodes(fWidthChange)
    End Sub

    Private Sub ChangeWidthOfArrowsBetweenSelectedNodes(ByVal fWidthChange As Single)
        Dim iArrowCounter As Integer

        For iArrowCounter = 1 To igArrowCount
            ' Only arrows with both ends selected change.
            If bgNodeSelected(igArrowSource(iArrowCounter)) AndAlso bgNodeSelected(igArrowTarget(iArrowCounter)) Then
                fgArrowWidth(iArrowCounter) *= fWidthChange
            End If
        Next
    End Sub

    Private Sub mnuArrangeKeyInTwoColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuArrangeKeyInTwoColumns.Click
        'Re-arrange the key to be in two columns

        Try
            ' Val returns 0 for empty or non-numeric input, and the result is rounded to an
            ' Integer. Any exception raised while arranging is reported as a bad column count.
            igKeyCols = Val(InputBox("Number of columns for key?", , "2"))
            ArrangeKeyIntoColumns()
            Invalidate()
        Catch exError As Exception
            MsgBox("Key columns must be an integer!")
        End Try
        ' This clamp runs after the arrangement, so it affects only later uses of igKeyCols.
        If igKeyCols < 1 Then igKeyCols = 1
    End Sub

    Private Sub ArrangeKeyIntoColumns()
        'Rearrange the key vertically in columns

        Dim iFirstKeyNode As Integer 'first node in the key
        Dim iLastKeyNode As Integer 'last node in the key
        Dim iNodeCounter As Integer 'counter for nodes in information...
        Dim iNodeInInfo As Integer '... and a count of the nodes
        Dim iColCounter As Integer 'column counter
        Dim iRowCounter As Integer 'row counter
        Dim iKeyRowHeight As Integer
        Dim iKeyColWidth As Integer

        ' Key and title nodes are stored after the network nodes in the same arrays, and they run
        ' through iLastKeyNode.
        iFirstKeyNode = igNodeCount + 1
        iLastKeyNode = igNodeCount + igInformationalNodes
        If bgUseTitle Then iFirstKeyNode += 1 'miss the first which is the title
        Dim iTotalKeyNodes = iLastKeyNode + 1 - iFirstKeyNode
        ' With fewer than 4 entries the key is left as it is.
        If iTotalKeyNodes < 4 Then Exit Sub 'only one column of existing nodes in any case

        ' Row spacing is taken from the first two key nodes, so the key must already be laid out
        ' with even row heights.
        iKeyRowHeight = igNodeY(iFirstKeyNode + 1) - igNodeY(iFirstKeyNode) 'row height must be the same
        iKeyColWidth = igKeyMaxX - igKeyMinX + 10 'col width can be just enough to avoid overlap
        ' With 8 key nodes in 2 columns there are 4 per column, and key node 5 lands in row 1,
        ' column 1. The count is rounded up, so 7 key nodes in 2 columns also give 4 per column.
        Dim iKeyNodesPerCol As Integer = Math.Ceiling(iTotalKeyNodes / igKeyCols)

        For iNodeCounter = iFirstKeyNode To iLastKeyNode
            iNodeInInfo = iNodeCounter - iFirstKeyNode
            iRowCounter = iNodeInInfo Mod iKeyNodesPerCol
            iColCounter = Int(iNodeInInfo / iKeyNodesPerCol)
            igNodeY(iNodeCounter) = igKeyMinY + (iRowCounter * iKeyRowHeight)
            igNodeX(iNodeCounter) = igKeyMinX + (iColCounter * iKeyColWidth)
        Next

    End Sub

    Private Sub mnuPutUnconnectedNodesInCorners_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPutUnconnectedNodesInCorners.Click
        'place unconnected nodes in the corners of the network
        PutUnconnectedNodesInCorners()
        Invalidate()
    End Sub

    Public Sub MoveDisconnectedNodesToNetworkMiddle()
        'move such disconnected nodes to the first node found that is connected
        Dim bDisconnectedNode(igNodeCount + 1) As Boolean 'false for connected nodes
        Dim iNodeCounter As Integer
        Dim iXCenter As Integer
        Dim iYCenter As Integer

        SelectAllDisconnectedNodes(bDisconnectedNode)
        For iNodeCounter = 1 To igNodeCount
            If bDisconnectedNode(iNodeCounter) = False Then
                iXCenter = igNodeX(iNodeCounter)
                iYCenter = igNodeY(iNodeCounter)
                Exit For
            End If
        Next
        ' A connected node with x = 0 is taken as a sign that none was found, so the centre of the
        ' drawn area is used instead. Bounds 0 to 800 give x = 400.
        If iXCenter = 0 Then 'no nodes are connected. Move to middle of screen
            iXCenter = Int((igMinDrawnX + igMaxDrawnX) / 2)
            iYCenter = Int((igMinDrawnY + igMaxDrawnY) / 2)
        End If

        'now move the disconnected nodes
        For iNodeCounter = 1 To igNodeCount
            If bDisconnectedNode(iNodeCounter) = True Then
                igNodeX(iNodeCounter) = iXCenter
                igNodeY(iNodeCounter) = iYCenter
            End If
        Next

    End Sub

    Private Sub PutUnconnectedNodesInCorners()
        'plot disconnected nodes in corners of the network
        Dim iNodeCounter As Integer
        Dim iDisconnectedNodes As Integer 'number of such nodes
        Dim iDisplacement As Integer
        Dim iRadius As Integer
        Dim iRowCounter As Integer 'rows of nodes
        Dim iColCounter As Integer 'columns of nodes
        Dim iSquareColumns As Integer 'to arrange nodes in a square overall
        Dim iCornerNodeCount As Integer

        SelectAllDisconnectedNodes()

        'count the disconnected nodes
        For iNodeCounter = 1 To igNodeCount
            If bgNodeSelected(iNodeCounter) = True Then iDisconnectedNodes += 1
        Next iNodeCounter

        ' Rounds a quarter of the disconnected nodes up, then takes the square root, so each
        ' corner's block is roughly square. For 10 nodes, Int(2.5 + 0.9) = 3 and CInt(Sqrt(3.99))
        ' = 2 columns. With no disconnected nodes the result is CInt(Sqrt(0.99)) = 1, so the
        ' division below never divides by zero.
        iSquareColumns = CInt(Math.Sqrt(Int(iDisconnectedNodes / 4 + 0.9) + 0.99))

        For iNodeCounter = 1 To igNodeCount
            If bgNodeSelected(iNodeCounter) = True Then
                iCornerNodeCount += 1
                ' Nodes are dealt to the corners in turn by their running count. Counts 1, 2 and 3
                ' go to top right, bottom left and bottom right; count 4 starts top left.
                iRadius = iCornerNodeCount Mod 4

                'first arrange nodes horizontally from the centre
                iRowCounter = Int(iCornerNodeCount / 4)
                ' Rows fill across iSquareColumns slots, then step down. With 2 columns, count 9
                ' gives row 2, displacement 1, column 0: top right, second line.
                iDisplacement = Int(iRowCounter / iSquareColumns)
                iColCounter = iRowCounter - (iDisplacement * iSquareColumns)
                Select Case iRadius
                    Case 0 : 'top left
                        ' Nodes are spaced 20 pixels apart and inset 5 pixels from the drawn
                        ' bounds. Right and bottom corners grow inwards from the maximum edge.
                        igNodeX(iNodeCounter) = igMinDrawnX + (iColCounter * 20) + 5
                        igNodeY(iNodeCounter) = igMinDrawnY + (iDisplacement * 20) + 5
                    Case 1 : 'top right
                        igNodeX(iNodeCounter) = igMaxDrawnX - (iColCounter * 20) - 5
                        igNodeY(iNodeCounter) = igMinDrawnY + (iDisplacement * 20) + 5
                    Case 2 : 'bottom left
                        igNodeX(iNodeCounter) = igMinDrawnX + (iColCounter * 20) + 5
                        igNodeY(iNodeCounter) = igMaxDrawnY - (iDisplacement * 20) - 5
                    Case 3 : 'bottom right
                        igNodeX(iNodeCounter) = igMaxDrawnX - (iColCounter * 20) - 5
                        igNodeY(iNodeCounter) = igMaxDrawnY - (iDisplacement * 20) - 5
                End Select
            End If
        Next iNodeCounter
    End Sub

    Private Sub mnuFruchtermanReingoldLayoutSelectedNodesOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFruchtermanReingoldLayoutSelectedNodesOnly.Click
        'for this iteration of the algorithm, move only the selected nodes
        mnuFruchtermanReingoldLayoutSelectedNodesOnly.Checked = Not mnuFruchtermanReingoldLayoutSelectedNodesOnly.Checked
    End Sub

    Private Sub mnuFruchtermanReingoldLayoutDisconnectedNodesInCorner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFRDisconnectedNodesInCorner.Click
        'at the end of the iteration, place all disconnected nodes in the corners of the screen
        mnuFRDisconnectedNodesInCorner.Checked = Not mnuFRDisconnectedNodesInCorner.Checked
    End Sub

    Private Sub mnuCalculateNetworkStress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculateNetworkStress.Click
        'calculate the network stress - how far from the optimum the network is currently
        MsgBox("Network stress (extent to which arrows are not the correct length) is " & Format(f_CalculateNetworkStress(), "0.000") & vbCrLf & "This is unreliable because the network gets stretched to fit the screen after the FR algorithm is applied")

    End Sub

    Private Function f_CalculateMinimumNetworkStress(ByRef iBestOptimalLength As Integer) As Double
        'find the minimum network stress for a range of different "optimum arrow length" FR parameters
        'reliable as long as arrowhead width is not considered

        Dim iNodeCounter As Integer
        Dim iMin As Integer 'iteration min value
        Dim iMax As Integer 'iteration max value
        Dim iStep As Integer 'iteration step value
        Dim fLengthCounter As Double
        Dim fStress As Double
        Dim fBestStress As Double
        Dim bUseNode(igNodeCount + 1) As Boolean 'whether to insert the node in the calculation

        For iNodeCounter = 1 To igNodeCount
            bUseNode(iNodeCounter) = True
        Next

        Dim fTestLength As Double
        ' Larger networks scan a shorter range with coarser steps to limit work. Each stress call
        ' loops over every arrow, and the tiers make 59, 39 and 15 calls. Length 5 is scored first
        ' as the starting best.
        If igNodeCount < 25 Then
            fTestLength = 5
            fBestStress = f_CalculateNetworkStress(bUseNode, fTestLength, chkUseArrowWidthsInFR.Checked)
            iBestOptimalLength = 5
            iMin = 10
            iMax = 300
            iStep = 5
        ElseIf igNodeCount < 50 Then
            fTestLength = 5
            fBestStress = f_CalculateNetworkStress(bUseNode, fTestLength, chkUseArrowWidthsInFR.Checked)
            iBestOptimalLength = 5
            iMin = 10
            iMax = 200
            iStep = 5
        Else
            fTestLength = 5
            fBestStress = f_CalculateNetworkStress(bUseNode, fTestLength, chkUseArrowWidthsInFR.Checked)
            iBestOptimalLength = 5
            iMin = 10
            iMax = 150
            iStep = 10
        End If

        For fLengthCounter = iMin To iMax Step iStep
            fStress = f_CalculateNetworkStress(bUseNode, fLengthCounter, chkUseArrowWidthsInFR.Checked)
            ' The strict comparison keeps the shorter length when stresses tie.
            If fStress < fBestStress Then
                fBestStress = fStress
                iBestOptimalLength = fLengthCounter
            End If
        Next

        Return fBestStress

    End Function

    Private Function f_CalculateNetworkStress() As Double
        ' calculate the "network stress" - the extent to which the lengths of
        ' lines are not proportional to the weights of the arrows

        Dim bUseNode(igNodeCount + 1) As Boolean 'whether to insert the node in the calculation
        Dim fOptimalArrowLen As Double
        Dim iNodeCounter As Integer

        fOptimalArrowLen = i_OptimalFRArrowLength()

        For iNodeCounter = 1 To igNodeCount
            bUseNode(iNodeCounter) = True
        Next

        Return f_CalculateNetworkStress(bUseNode, fOptimalArrowLen, chkUseArrowWidthsInFR.Checked)

    End Function

    Private Function f_CalculateNetworkStress(ByRef bUseNode() As Boolean, ByRef fOptimalArrowLen As Double, ByVal bUseArrowWidths As Boolean) As Double
        'version of the above which allows different sets of nodes, can specify the optimal arrow length, and can specify whether to use arrowwidths

        Dim iArrowCounter As Integer
        Dim iSource As Integer
        Dim iTarget As Integer
        Dim iDeltaX As Integer
        Dim iDeltaY As Integer
        Dim iArrowCount As Integer = igArrowCount
        Dim fMaxArrowWidth As Double
        Dim fLength As Double
        Dim fStress As Double

        If bUseArrowWidths = True Then
            For iArrowCounter = 1 To iArrowCount
                If fgArrowWidth(iArrowCounter) > fMaxArrowWidth Then
                    fMaxArrowWidth = fgArrowWidth(iArrowCounter)
                End If
            Next

        End If

        For iArrowCounter = 1 To iArrowCount
            iSource = igArrowSource(iArrowCounter)
            iTarget = igArrowTarget(iArrowCounter)
            ' Only arrows with both ends included contribute.
            If bUseNode(iTarget) = True AndAlso bUseNode(iSource) = True Then
                iDeltaX = igNodeX(iSource) - igNodeX(iTarget)
                iDeltaY = igNodeY(iSource) - igNodeY(iTarget)
                ' Stress is the sum of absolute differences from the target length. With a target
                ' of 50, arrows of 30 and 80 add 20 + 30 = 50.
                fLength = Math.Sqrt((iDeltaX * iDeltaX) + (iDeltaY * iDeltaY))
                If bUseArrowWidths = True Then
                    Try
                        ' The target length scales inversely with width. The widest arrow aims for
                        ' fOptimalArrowLen, and an arrow half as wide aims for twice that.
                        fStress += Math.Abs(fLength - (fOptimalArrowLen * fMaxArrowWidth / fgArrowWidth(iArrowCounter)))
                    Catch exError As Exception
                    End Try
                Else
                    fStress += Math.Abs(fLength - fOptimalArrowLen)
                End If
            End If
        Next

        Return fStress
    End Function

    Private Sub txtFRvalue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFRvalue.TextChanged
        'FR value parameter change - use this to display the corresponding optimal arrow length
        If igNodeCount > 1 Then
            lblDistApart.Text = CStr(i_OptimalFRArrowLength()) & "= opt. arrow length"
        Else
            lblDistApart.Text = ""
        End If

    End Sub

    Private Function i_OptimalFRArrowLength() As Integer
        'the optimal arrow length is a function of the space available and the number of nodes

        Dim iMinX As Integer
        Dim iMinY As Integer
        Dim iMaxX As Integer
        Dim iMaxY As Integer
        Dim iArea As Integer

        If igNodeCount > 1 Then
            GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY, False)
            iArea = (iMaxX - iMinX) * (iMaxY - iMinY)
            ' Square root of the drawing area per node, scaled by the FR text box value. 800 x 600
            ' with 48 nodes gives Sqrt(10000) = 100, and 100 x 0.5 = 50. Val gives 0 for
            ' non-numeric text, and the Integer return rounds the result.
            Return Math.Sqrt(iArea / igNodeCount) * Val(txtFRvalue.Text)
        Else
            Return 0
        End If
    End Function

    Private Sub mnuPutNetworkInCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPutNetworkInCircle.Click
        mnuPutNetworkInCircle.Checked = Not mnuPutNetworkInCircle.Checked
    End Sub

    Private Sub mnuCalculateMinimumNetworkStress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculateMinimumNetworkStress.Click
        'calculate the minimum network stress - at the optimum distance apart

        Dim iOptimalDistanceApart As Integer
        Dim dMinNetworkStress As Double
        dMinNetworkStress = f_CalculateMinimumNetworkStress(iOptimalDistanceApart)

        MsgBox("Minimum network stress (extent to which arrows are not the correct length) is approx. " & Format(dMinNetworkStress, "#,###") & vbCrLf & "at base arrow length: " & iOptimalDistanceApart)

    End Sub

    Private Sub mnuShrinkLinesConnectingOthewiseIsolatedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShrinkLinesConnectingOthewiseIsolatedNodes.Click
        'shrink lines connecting otherwise isolated nodes to a small length

        Dim fMult As Single

        'ask for the multiplier value
        Try
            ' Called with length mode on, so the entry is the gap in pixels between node edges,
            ' not a multiplier. CSng throws for a cancelled (empty) entry or for text that is not
            ' a number.
            fMult = CSng(InputBox("How would you like to shrink the lines? e.g., 0: down to zero; 10: to 10 pixels", , "30"))
            ShrinkLinesConnectingOtherwiseIsolatedNodes(fMult, True, mnuFRVerbose.Checked)
            Invalidate()
        Catch exError As Exception
            MsgBox("Operation cancelled. No change made.")
        End Try

    End Sub

    Private Sub ShrinkLinesConnectingOtherwiseIsolatedNodes(ByVal fShrinkAmount As Single, ByVal bMultiplierIsLength As Boolean, ByVal bVerbose As Boolean)
        'isolated nodes are always offset from big nodes by more than 2 nodes
        Dim bSelectedNodes(igNodeCount + 1) As Boolean

        'first select all nodes joined to only one other
        SelectNodesWithExactlyOneNodeAttached(bSelectedNodes, igNodeCount)
        If bVerbose Then
            'show a prompt saying what has been done
            UnselectAllNodes()
            Dim iNodeCounter As Integer
            For iNodeCounter = 1 To igNodeCount
                bgNodeSelected(iNodeCounter) = bSelectedNodes(iNodeCounter)
            Next
            ' Invalidate only queues a repaint. The modal message box processes messages, so the
            ' temporary selection is drawn while the box is open. The selection is then cleared,
            ' so any earlier selection is lost in verbose mode.
            Invalidate()
            MsgBox("Nodes with exactly one arrow attached selected", , "Shrink Lines Connecting Otherwise Isolated Nodes")
            UnselectAllNodes()
        End If

        StretchAllArrowsAttachedToAnySelectedNode(bSelectedNodes, igNodeCount, fShrinkAmount, bMultiplierIsLength)
    End Sub

    Private Sub SelectNodesWithExactlyOneNodeAttached(ByRef bSelectNode() As Boolean, ByVal iNodeCount As Integer)
        'select all nodes to which exactly one other node is attached - ignores duplicate arrows

        Dim iArrowCounter As Integer
        Dim iNodeCounter As Integer
        ' 0 means no neighbour yet, a positive value is the single neighbour's index, and -1 means
        ' several. Node indices start at 1, so 0 is never a real neighbour.
        Dim iStartingNode(iNodeCount + 1) As Integer 'attached node is 0 if no other node is attached, -1 if more than one is attached
        For iArrowCounter = 1 To igArrowCount
            If igArrowSource(iArrowCounter) <> igArrowTarget(iArrowCounter) Then
                ' Direction is ignored, and a repeated arrow to the same neighbour leaves the
                ' entry unchanged. Arrows 1-2, 2-1 and 2-3 select nodes 1 and 3 but not 2.
                If iStartingNode(igArrowSource(iArrowCounter)) = 0 Then
                    iStartingNode(igArrowSource(iArrowCounter)) = igArrowTarget(iArrowCounter)
                ElseIf iStartingNode(igArrowSource(iArrowCounter)) <> igArrowTarget(iArrowCounter) Then
                    iStartingNode(igArrowSource(iArrowCounter)) = -1
                End If
                If iStartingNode(igArrowTarget(iArrowCounter)) = 0 Then
                    iStartingNode(igArrowTarget(iArrowCounter)) = igArrowSource(iArrowCounter)
                ElseIf iStartingNode(igArrowTarget(iArrowCounter)) <> igArrowSource(iArrowCounter) Then
                    iStartingNode(igArrowTarget(iArrowCounter)) = -1
                End If
            End If
        Next

        For iNodeCounter = 1 To iNodeCount
            If iStartingNode(iNodeCounter) > 0 Then
                bSelectNode(iNodeCounter) = True
            Else
                bSelectNode(iNodeCounter) = False
            End If
        Next
        Return
    End Sub

    Private Sub SelectNodesWithExactlyOneArrowAttached1(ByRef bSelectNode() As Boolean, ByVal iNodeCount As Integer)
        'select all nodes to which exactly one arrow is attached - DOES NOT IGNORE DUPLICATE ARROWS

        Dim iArrowCounter As Integer
        Dim iNodeCounter As Integer
        Dim iStartingNode(iNodeCount + 1) As Integer 'number of arrows attached to each node

        'initialise
        For iArrowCounter = 1 To igArrowCount
            ' Counts arrow ends rather than neighbours. A self-link adds 2 to its node, and a
            ' duplicated arrow is counted twice.
            iStartingNode(igArrowSource(iArrowCounter)) += 1 'initialised to zero
            iStartingNode(igArrowTarget(iArrowCounter)) += 1
        Next

        For iNodeCounter = 1 To iNodeCount
            If iStartingNode(iNodeCounter) = 1 Then
                bSelectNode(iNodeCounter) = True
            Else
                bSelectNode(iNodeCounter) = False
            End If
        Next
        Return
    End Sub

    Private Sub SelectAllParentNodesAndRandomNodeFromNodePairs(ByRef bSelectNode() As Boolean, ByVal iNodeCount As Integer, Optional ByVal bSelectRandomNodesFromNodePairs As Boolean = True)
        'select all nodes through which an arrow is directed
        'additionally selects all nodes to which another is directed and to which no other is directed
        'e.g. 1-2-3 will select 2-3, otherwise both would be selected 
        Dim iArrowCounter As Integer
        Dim iNodeCounter As Integer
        Dim iStartingNode(iNodeCount + 1) As Integer 'start node is 0 if no arrow starts from a node

        'initialise
        For iNodeCounter = 1 To iNodeCount
            bSelectNode(iNodeCounter) = False
        Next

        ' Same neighbour tracking as in SelectNodesWithExactlyOneNodeAttached, but self-links are
        ' not skipped. A node is selected as soon as a second, different neighbour is seen.
        For iArrowCounter = 1 To igArrowCount
            If iStartingNode(igArrowSource(iArrowCounter)) = 0 Then
                iStartingNode(igArrowSource(iArrowCounter)) = igArrowTarget(iArrowCounter)
            ElseIf iStartingNode(igArrowSource(iArrowCounter)) <> igArrowTarget(iArrowCounter) Then
                bSelectNode(igArrowSource(iArrowCounter)) = True
            End If
            If iStartingNode(igArrowTarget(iArrowCounter)) = 0 Then
                iStartingNode(igArrowTarget(iArrowCounter)) = igArrowSource(iArrowCounter)
            ElseIf iStartingNode(igArrowTarget(iArrowCounter)) <> igArrowSource(iArrowCounter) Then
                bSelectNode(igArrowTarget(iArrowCounter)) = True
            End If
        Next

        If bSelectRandomNodesFromNodePairs Then
            For iNodeCounter = 1 To iNodeCount
                ' Picks a node that is still unselected, has exactly one neighbour, and whose
                ' neighbour is also unselected. For arrows 1-2 and 2-3, node 2 is selected in the
                ' first pass, so neither 1 nor 3 is added here.
                If bSelectNode(iNodeCounter) = False AndAlso iStartingNode(iNodeCounter) > 0 AndAlso bSelectNode(iStartingNode(iNodeCounter)) = False Then
                    'not already selected, with a node attached, the attached node is not selected
                    bSelectNode(iNodeCounter) = True
                    ' Clearing the partner's entry stops it from also qualifying later in this
                    ' loop. Only the lower-numbered node of an isolated pair is selected, so the
                    ' choice is not actually random.
                    iStartingNode(iStartingNode(iNodeCounter)) = 0 'special
                End If
            Next
        End If
        Return
    End Sub

    Private Sub StretchAllArrowsAttachedToAnySelectedNode(ByRef bSelectNodeToMove() As Boolean, ByVal iNodeCount As Integer, ByVal fMultiplier As Single, ByVal bMultiplierIsLength As Boolean)
        'for all selected nodes, multiply the length of each arrow by <multiplier>
        Dim iArrowCounter As Integer

        For iArrowCounter = 1 To igArrowCount
            ' When both ends are selected, only the source node moves. A node with several arrows
            ' is moved once per arrow, each time from its already updated position.
            If bSelectNodeToMove(igArrowSource(iArrowCounter)) = True Then
                MoveNodesCloserTogetherIfPossible(igArrowTarget(iArrowCounter), igArrowSource(iArrowCounter), fMultiplier, bMultiplierIsLength)
            ElseIf bSelectNodeToMove(igArrowTarget(iArrowCounter)) = True Then
                MoveNodesCloserTogetherIfPossible(igArrowSource(iArrowCounter), igArrowTarget(iArrowCounter), fMultiplier, bMultiplierIsLength)
            End If
        Next
    End Sub

    Private Sub SelectAllArrowsAttachedToAnySelectedNode(ByRef bSelectNode() As Boolean, ByVal iNodeCount As Integer, ByRef bSelectArrow() As Boolean, ByVal iArrowCount As Integer)
        'select all arrows which attach into or out of a selected node
        Dim iArrowCounter As Integer

        For iArrowCounter = 1 To iArrowCount
            If bSelectNode(igArrowSource(iArrowCounter)) = True OrElse bSelectNode(igArrowTarget(iArrowCounter)) = True Then
                bSelectArrow(iArrowCounter) = True
            Else
                bSelectArrow(iArrowCounter) = False
            End If
        Next
        Return
    End Sub

    Private Sub SelectAllArrowsAttachedToExactlyOneSelectedNode(ByRef bSelectNode() As Boolean, ByVal iNodeCount As Integer, ByRef bSelectArrow() As Boolean, ByVal iArrowCount As Integer)
        'select all arrows for which exactly one node is attached to a selected node
        Dim iArrowCounter As Integer

        For iArrowCounter = 1 To iArrowCount
            ' True when exactly one end is selected; arrows with both ends or neither end selected
            ' are excluded.
            If (bSelectNode(igArrowSource(iArrowCounter)) And Not bSelectNode(igArrowTarget(iArrowCounter))) _
            OrElse (bSelectNode(igArrowTarget(iArrowCounter)) And Not bSelectNode(igArrowSource(iArrowCounter))) Then
                bSelectArrow(iArrowCounter) = True
            Else
                bSelectArrow(iArrowCounter) = False
            End If
        Next
        Return
    End Sub

    Private Sub StretchSelectedArrows(ByRef bSelectArrow() As Boolean, ByVal iArrowCount As Integer, ByVal fMultiplier As Single, ByVal bMultiplierIsLength As Boolean)
        'multiply the length of selected arrows by a multiplier
        Dim iArrowCounter As Integer

        For iArrowCounter = 1 To iArrowCount
            If bSelectArrow(iArrowCounter) = True Then
                MoveNodesCloserTogetherIfPossible(igArrowSource(iArrowCounter), igArrowTarget(iArrowCounter), fMultiplier, bMultiplierIsLength)
            End If
        Next
        Return
    End Sub

    Private Sub MoveSmallerNodeCloserToLargerNodeIfPossibleMove(ByVal iNode1 As Integer, ByVal iNode2 As Integer, ByVal fMultiplier As Single, ByVal bMultiplierIsLength As Boolean)
        'move two nodes closer together by a multiplier
        Dim fCurrent_length As Single
        Dim fNew_length As Single
        Dim fMinNewLength As Single
        Dim iStaticNode As Integer 'the smaller node, which moves
        Dim iMovingNode As Integer 'the larger node, which stays

        If iNode1 = iNode2 Then Exit Sub

        fCurrent_length = CSng(Math.Sqrt((igNodeX(iNode1) - igNodeX(iNode2)) ^ 2 + (igNodeY(iNode1) - igNodeY(iNode2)) ^ 2))
        If fCurrent_length = 0 Then Exit Sub

        fNew_length = fCurrent_length * fMultiplier 'new length, given a multiplier

        fMinNewLength = f_NodeRadiusDrawn(iNode1) + f_NodeRadiusDrawn(iNode2) 'double radius
        If fNew_length < fMinNewLength Then fNew_length = fMinNewLength

        If bMultiplierIsLength Then fNew_length = fMinNewLength + fMultiplier

        If fCurrent_length = fNew_length Then Exit Sub '-- move the nodes if a better place has been found --

        ' The node with the smaller drawn radius is the one repositioned; on a tie, iNode1 is.
        If f_NodeRadiusDrawn(iNode1) < f_NodeRadiusDrawn(iNode2) Then
            iStaticNode = iNode1
            iMovingNode = iNode2
        Else
            iStaticNode = iNode2
            iMovingNode = iNode1
        End If

        igNodeX(iStaticNode) += ((igNodeX(iMovingNode) - igNodeX(iStaticNode)) * (fCurrent_length - fNew_length) / fCurrent_length)
        igNodeY(iStaticNode) += ((igNodeY(iMovingNode) - igNodeY(iStaticNode)) * (fCurrent_length - fNew_length) / fCurrent_length)

    End Sub

    Private Sub MoveNodesCloserTogetherIfPossible(ByVal iNodeToStay As Integer, ByVal iNodeToMove As Integer, ByVal fMultiplier As Single, ByVal bMultiplierIsLength As Boolean)
        'move two nodes closer together by a certain multiplier

        Dim fCurrent_length As Single
        Dim fNew_length As Single
        Dim fMinNewLength As Single

        If iNodeToStay = iNodeToMove Then Exit Sub

        fCurrent_length = CSng(Math.Sqrt((igNodeX(iNodeToStay) - igNodeX(iNodeToMove)) ^ 2 + (igNodeY(iNodeToStay) - igNodeY(iNodeToMove)) ^ 2))
        ' Coincident nodes have no direction to move in and would divide by zero below.
        If fCurrent_length = 0 Then Exit Sub

        fNew_length = fCurrent_length * fMultiplier 'new length, given a multiplier

        fMinNewLength = f_NodeRadiusDrawn(iNodeToStay) + f_NodeRadiusDrawn(iNodeToMove) 'double radius
        ' Prevents the two drawn nodes from overlapping when shrinking.
        If fNew_length < fMinNewLength Then fNew_length = fMinNewLength

        ' In length mode the entered value is added to the two drawn radii, overriding the
        ' multiplied length. It is then the gap between node edges: radii 6 and 4 with 30 entered
        ' give 40 pixels between centres.
        If bMultiplierIsLength Then fNew_length = fMinNewLength + fMultiplier

        If fCurrent_length = fNew_length Then Exit Sub '-- move the nodes if a better place has been found --

        ' Moves along the joining line by the fraction (current - new) / current. A node at
        ' (100,0) staying with (0,0), current 100, new 40, moves by -60 to (40,0). If the new
        ' length is longer, the fraction is negative and the nodes move apart.
        igNodeX(iNodeToMove) += ((igNodeX(iNodeToStay) - igNodeX(iNodeToMove)) * (fCurrent_length - fNew_length) / fCurrent_length)
        igNodeY(iNodeToMove) += ((igNodeY(iNodeToStay) - igNodeY(iNodeToMove)) * (fCurrent_length - fNew_length) / fCurrent_length)

    End Sub

    Private Sub mnuColourURLsByNameSiteOrTLD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColourURLsByNameSiteOrTLD.Click
        'colour nodes which have URL names by Domain name (www...), site, STLD (.ac.uk) or TLD (.uk) 

        Dim iExtractionType As Integer 'type of URL extraction - 1, 2, 3 or 4 (TLD) or 0 to not use extraction
        Dim iNodeCounter As Integer 'conting through the nodes
        Dim iFirstKeyNode As Integer 'first node after the title
        Dim iColour() As Integer 'the colour to assign in terms of the list number in the ADMs
        Dim sNodeURLOnly As String 'gets a node URL - but ONLY if it has one, else ""
        Dim sColourName() As String 'the colour to use for this node name
        Dim iLoadedNodesStart() As Integer 'when the nodes start to be loaded
        Dim iLoadedNodesEnd() As Integer 'when nodes stop loading
        Dim iUniqueItems As Integer 'number of unique items in an ADM - 0 is passed initially

        ' The default 0 and a cancelled box both mean nothing is done.
        iExtractionType = CInt(Val(InputBox("What do you want to colour by? TLD=4 (e.g., .uk), STLD=3 (e.g., .ac.uk), Site=2 (e.g., site.example), Domain=1 (e.g., www.site.example), cancel=0, ", "Automatic node colouring", "0")))
        If iExtractionType > 0 Then
            ReDim iColour(igNodeCount)
            ReDim sColourName(igNodeCount)
            ReDim iLoadedNodesStart(igNodeCount)
            ReDim iLoadedNodesEnd(igNodeCount)

            If bgUseTitle Then
                iFirstKeyNode = igNodeCount + 2
            Else
                iFirstKeyNode = igNodeCount + 1
            End If

            For iNodeCounter = 1 To igNodeCount
                sNodeURLOnly = s_NodeURLOnly(iNodeCounter)
                ' Nodes without a URL keep colour index 0. Others get the position of their
                ' extracted part in the trie, so nodes sharing a domain, site, STLD or TLD share a
                ' colour.
                If sNodeURLOnly <> "" Then
                    Select Case iExtractionType
                        Case 1
                            iColour(iNodeCounter) = Trie.i_GetTriePositionForString(modSiteNameExtractionAndSiteADMs.s_GetDomainNameFromURL(sNodeURLOnly, False, False), sColourName, iLoadedNodesStart, iLoadedNodesEnd, iUniqueItems, False)
                        Case 2
                            iColour(iNodeCounter) = Trie.i_GetTriePositionForString(modSiteNameExtractionAndSiteADMs.s_GetSiteFromURL(sNodeURLOnly), sColourName, iLoadedNodesStart, iLoadedNodesEnd, iUniqueItems, False)
                        Case 3
                            iColour(iNodeCounter) = Trie.i_GetTriePositionForString(modSiteNameExtractionAndSiteADMs.s_GetSTLDFromURL(sNodeURLOnly), sColourName, iLoadedNodesStart, iLoadedNodesEnd, iUniqueItems, False)
                        Case 4
                            iColour(iNodeCounter) = Trie.i_GetTriePositionForString(modSiteNameExtractionAndSiteADMs.s_GetTLDFromURL(sNodeURLOnly), sColourName, iLoadedNodesStart, iLoadedNodesEnd, iUniqueItems, False)
                    End Select
                End If
            Next

            ColourNodes(iColour, iUniqueItems)
            If iExtractionType = 4 Then
                'add a colour key?
                If MsgBox("Do you want to add a TLD key? This will override any existing key.", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    ' Resetting the count to just the title, or to nothing, drops the old key
                    ' entries from the informational range before AddKey rebuilds it.
                    If bgUseTitle Then
                        igInformationalNodes = 1
                    Else
                        igInformationalNodes = 0
                    End If
                    AddKey(True)
                End If
            End If

            Invalidate()

        End If

    End Sub

    Private Sub mnuMultiplyNodeWidths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMultiplyNodeWidths.Click
        'change the width of all nodes by a multiplier
        Dim fMultiplier As Single
        Dim iNodeCounter As Integer

        Dim sInput As String = InputBox("Enter node size multiplier (<1 to reduce size, 1 for no change)", , "0.1")
        ' Single.TryParse uses the current culture, so the decimal separator typed must match it.
        ' A cancelled box gives an empty string and nothing changes.
        If Not Single.TryParse(sInput, fMultiplier) Then Exit Sub
        ' Zero or negative would collapse or invert sizes, and 1 would change nothing, so these
        ' skip the redraw.
        If fMultiplier > 0 AndAlso fMultiplier <> 1 Then
            For iNodeCounter = 1 To igNodeCount
                fgNodeSize(iNodeCounter) *= fMultiplier
            Next
            Invalidate()
        End If
    End Sub

    Private Sub mnuMultiplyArrowWidths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMultiplyArrowWidths.Click
        'change the width of all arrows by a multiplier
        Dim fMultiplier As Single
        Dim iArrowCounter As Integer

        Dim sInput As String = InputBox("Enter arrow width multiplier (<1 to reduce width, 1 for no change)", , "0.1")
        If Not Single.TryParse(sInput, fMultiplier) Then Exit Sub
        If fMultiplier > 0 AndAlso fMultiplier <> 1 Then
            For iArrowCounter = 1 To igArrowCount
                fgArrowWidth(iArrowCounter) *= fMultiplier
            Next
            Invalidate()
        End If
    End Sub

    Private Sub mnuFruchtermanReingoldLayoutMoveParentsOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFruchtermanReingoldLayoutMoveParentsOnly.Click
        'apply FR layout only to parent nodes from which arrows emerge
        mnuFruchtermanReingoldLayoutMoveParentsOnly.Checked = Not mnuFruchtermanReingoldLayoutMoveParentsOnly.Checked
    End Sub

    Private Sub mnuSelectNoNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectNoNodes.Click
        'unselect all nodes
        UnselectAllNodes()
        Invalidate()
    End Sub

    Private Sub mnuSelectAllParentNodesAndRandomNodeFromNodePairs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAllParentNodesAndRandomNodeFromNodePairs.Click
        'select all nodes through which at least one arrow emerges, as well as randomly one node of a node pair
        ' e.g 1-2 will return 1
        SelectAllParentNodesAndRandomNodeFromNodePairs(bgNodeSelected, igNodeCount, True)
        Invalidate()
    End Sub

    Private Sub mnuSelectUnselectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectUnselectedNodes.Click
        'select all nodes not currently selected
        SelectUnselectedNodes()
        Invalidate()
    End Sub

    Private Sub SelectUnselectedNodes()
        'select all nodes which are not currently selected
        Dim iNodeCounter As Integer

        ' Inverts the selection rather than adding to it.
        For iNodeCounter = 1 To igNodeCount
            bgNodeSelected(iNodeCounter) = Not bgNodeSelected(iNodeCounter)
        Next
    End Sub

    Private Sub mnuRenameAllNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameAllNodes.Click
        'rename all nodes - find/replace - case sensitive, for now...
        'eg find Journal, replace with J
        Dim sFind As String
        Dim sReplace As String

        sFind = InputBox("Text to find", "Find/replace", "Journal ")
        If sFind = "" Then Exit Sub
        sReplace = InputBox("Text to replace " & sFind & " with.", "Find/replace", "J ")

        RenameAllNodes(sFind, sReplace)
        Invalidate()
    End Sub

    Private Sub RenameAllNodes(ByRef sFind As String, ByRef sReplace As String)
        'rename all nodes containing text <sFind>, replacing with text <sReplace>
        Dim iNodeCounter As Integer
        For iNodeCounter = 1 To igNodeCount
            ' Replace changes every occurrence, case-sensitively; names without the text are left
            ' untouched.
            If sgNodeName(iNodeCounter).IndexOf(sFind) >= 0 Then
                sgNodeName(iNodeCounter) = sgNodeName(iNodeCounter).Replace(sFind, sReplace)
            End If
        Next
    End Sub

    Private Sub mnuShortenAcademicJournalNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShortenAcademicJournalNames.Click
        'rename all then shorten the names of academic journals

        Dim iNodeCounter As Integer 'node counter runs from 1 to igNodeCount
        Dim sFind As String 'named node - find this...
        Dim sReplace As String '... replace with this

        'Usually:  J=Journal, Int=International, & = and
        'We change all names to these standard comparison strings

        sFind = "Journal "
        ' Order matters: this runs before " of " is removed, so "Journal of Physics" becomes " J
        ' of Physics" and later " J Physics".
        sReplace = " J "
        RenameAllNodes(sFind, sReplace)

        'second pass: shorten " Journal" where it ends the name
        For iNodeCounter = 1 To igNodeCount
            ' Catches " Journal" left at or near the end after the first pass removed every
            ' "Journal " followed by a space. "Physics Journal" has length 15 and the word at 7,
            ' and 7 >= 5, so it becomes "Physics J". Names under 10 characters also pass this test
            ' even without the word, but Replace then has nothing to change.
            If sgNodeName(iNodeCounter).LastIndexOf(" Journal") >= sgNodeName(iNodeCounter).Length - 10 Then
                sgNodeName(iNodeCounter) = sgNodeName(iNodeCounter).Replace(" Journal", " J")
            End If
        Next

        sFind = "International "
        sReplace = "Int "
        RenameAllNodes(sFind, sReplace)

        sFind = " and "
        sReplace = " & "
        RenameAllNodes(sFind, sReplace)

        sFind = " of "
        sReplace = " "
        RenameAllNodes(sFind, sReplace)

        Invalidate()

    End Sub

End Class
