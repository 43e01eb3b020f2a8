Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Network
	Inherits Form

    ''' <summary>
    ''' Shows the graph name, the node and arrow counts and the two densities on the Info tab.
    ''' </summary>
    Private Sub ShowGraphInfo()
        lblAbout.Text = "Network: " & sgGraphName & vbCrLf & _
                        "Nodes: " & igNodeCount.ToString & vbCrLf & _
                        "Arrows: " & igArrowCount.ToString & vbCrLf & _
                        "Density (directed): " & Format(f_DirectedNetworkDensity(), "0.0000") & vbCrLf & _
                        "Density (undirected): " & Format(f_UndirectedNetworkDensity(), "0.0000")
    End Sub

    ''' <summary>
    ''' Places each unpinned node at a random point of the area.
    ''' </summary>
    Private Sub MakeRandomLayout(ByRef iNodeX() As Integer, ByRef iNodeY() As Integer, ByRef bPinNode() As Boolean, ByVal iNodeCount As Integer, ByVal iMinX As Integer, ByVal iMinY As Integer, ByVal iMaxX As Integer, ByVal iMaxY As Integer)
        Dim i As Integer
        Randomize()
        For i = 1 To iNodeCount
            If Not bPinNode(i) Then
                iNodeX(i) = CInt(iMinX + (iMaxX - iMinX) * Rnd())
                iNodeY(i) = CInt(iMinY + (iMaxY - iMinY) * Rnd())
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Places the unpinned nodes, in node order, evenly round the largest circle that fits in the
    ''' area.
    ''' </summary>
    Private Sub MakeCircularLayout(ByRef iNodeX() As Integer, ByRef iNodeY() As Integer, ByRef bPinNode() As Boolean, ByVal iNodeCount As Integer, ByVal iMinX As Integer, ByVal iMinY As Integer, ByVal iMaxX As Integer, ByVal iMaxY As Integer)
        Dim i As Integer
        Dim iPlaced As Integer
        Dim iToPlace As Integer
        Dim fRadius As Double = Math.Min(iMaxX - iMinX, iMaxY - iMinY) / 2

        For i = 1 To iNodeCount
            If Not bPinNode(i) Then iToPlace += 1
        Next i
        For i = 1 To iNodeCount
            If Not bPinNode(i) Then
                iNodeX(i) = CInt((iMinX + iMaxX) / 2 + fRadius * Math.Sin(2 * Math.PI * iPlaced / iToPlace))
                iNodeY(i) = CInt((iMinY + iMaxY) / 2 - fRadius * Math.Cos(2 * Math.PI * iPlaced / iToPlace))
                iPlaced += 1
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Fruchterman and Reingold's force-directed layout. Every node repels every other with force
    ''' k²/d and each arrow pulls its ends together with force d²/k (times its width relative to
    ''' the widest when the arrow widths option is ticked), where k is the square root of the area
    ''' per node times fKModifier. Only nodes marked to move and not pinned move, by at most a
    ''' temperature that cools to nothing, and they stay within the area (or its largest circle).
    ''' </summary>
    Private Sub MakeFruchtermanReingoldLayout(ByRef iNodeX() As Integer, ByRef iNodeY() As Integer, ByRef bPinNode() As Boolean, ByRef bNodeToMove() As Boolean, ByVal iNodeCount As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByVal iArrowCount As Integer, ByVal iMinX As Integer, ByVal iMinY As Integer, ByVal iMaxX As Integer, ByVal iMaxY As Integer, ByVal fKModifier As Double, ByVal bPutNetworkInCircle As Boolean)

        Dim fX(iNodeCount), fY(iNodeCount), fDispX(iNodeCount), fDispY(iNodeCount) As Double
        Dim i, j, iIteration, iIterations As Integer
        Dim fK, fDX, fDY, fD, fForce, fTemperature, fDisp, fMaxWidth, fRadius As Double
        Dim fCentreX As Double = (iMinX + iMaxX) / 2
        Dim fCentreY As Double = (iMinY + iMaxY) / 2

        If iNodeCount < 2 OrElse iMaxX <= iMinX OrElse iMaxY <= iMinY Then Exit Sub
        fK = Math.Sqrt((iMaxX - iMinX) * (iMaxY - iMinY) / iNodeCount) * fKModifier
        If fK <= 0 Then Exit Sub
        fRadius = Math.Min(iMaxX - iMinX, iMaxY - iMinY) / 2

        If chkUseArrowWidthsInFR.Checked Then
            For i = 1 To iArrowCount
                If fArrowWidth(i) > fMaxWidth Then fMaxWidth = fArrowWidth(i)
            Next i
        End If

        Randomize()
        For i = 1 To iNodeCount
            fX(i) = iNodeX(i)
            fY(i) = iNodeY(i)
        Next i

        ' Fewer rounds for large networks, since each round compares every pair of nodes
        iIterations = Math.Max(20, Math.Min(200, CInt(20000000.0 / (CDbl(iNodeCount) * iNodeCount))))
        For iIteration = 1 To iIterations
            fTemperature = (iMaxX - iMinX) / 10 * (1 - (iIteration - 1) / iIterations)

            ' Repulsion between every pair of nodes
            For i = 1 To iNodeCount
                fDispX(i) = 0
                fDispY(i) = 0
            Next i
            For i = 1 To iNodeCount - 1
                For j = i + 1 To iNodeCount
                    fDX = fX(i) - fX(j)
                    fDY = fY(i) - fY(j)
                    fD = Math.Sqrt(fDX * fDX + fDY * fDY)
                    If fD < 0.01 Then
                        ' Nodes on top of each other are pushed apart in a random direction
                        fDX = Rnd() - 0.5
                        fDY = Rnd() - 0.5
                        fD = Math.Sqrt(fDX * fDX + fDY * fDY) + 0.0001
                    End If
                    fForce = fK * fK / fD
                    fDispX(i) += fDX / fD * fForce
                    fDispY(i) += fDY / fD * fForce
                    fDispX(j) -= fDX / fD * fForce
                    fDispY(j) -= fDY / fD * fForce
                Next j
            Next i

            ' Attraction along each arrow
            For i = 1 To iArrowCount
                If iArrowSource(i) <> iArrowTarget(i) Then
                    fDX = fX(iArrowSource(i)) - fX(iArrowTarget(i))
                    fDY = fY(iArrowSource(i)) - fY(iArrowTarget(i))
                    fD = Math.Sqrt(fDX * fDX + fDY * fDY)
                    If fD > 0 Then
                        fForce = fD * fD / fK
                        If fMaxWidth > 0 Then fForce = fForce * fArrowWidth(i) / fMaxWidth
                        fDispX(iArrowSource(i)) -= fDX / fD * fForce
                        fDispY(iArrowSource(i)) -= fDY / fD * fForce
                        fDispX(iArrowTarget(i)) += fDX / fD * fForce
                        fDispY(iArrowTarget(i)) += fDY / fD * fForce
                    End If
                End If
            Next i

            ' Move the free nodes, limited by the temperature, and keep them in the area
            For i = 1 To iNodeCount
                If bNodeToMove(i) AndAlso Not bPinNode(i) Then
                    fDisp = Math.Sqrt(fDispX(i) * fDispX(i) + fDispY(i) * fDispY(i))
                    If fDisp > 0 Then
                        fX(i) += fDispX(i) / fDisp * Math.Min(fDisp, fTemperature)
                        fY(i) += fDispY(i) / fDisp * Math.Min(fDisp, fTemperature)
                    End If
                    If bPutNetworkInCircle Then
                        fDX = fX(i) - fCentreX
                        fDY = fY(i) - fCentreY
                        fD = Math.Sqrt(fDX * fDX + fDY * fDY)
                        If fD > fRadius Then
                            fX(i) = fCentreX + fDX / fD * fRadius
                            fY(i) = fCentreY + fDY / fD * fRadius
                        End If
                    Else
                        fX(i) = Math.Max(iMinX, Math.Min(iMaxX, fX(i)))
                        fY(i) = Math.Max(iMinY, Math.Min(iMaxY, fY(i)))
                    End If
                End If
            Next i
        Next iIteration

        For i = 1 To iNodeCount
            If bNodeToMove(i) AndAlso Not bPinNode(i) Then
                iNodeX(i) = CInt(fX(i))
                iNodeY(i) = CInt(fY(i))
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Starts a new network of iNodeCount unlinked nodes named sNodeName(1..), each with the
    ''' loader's defaults (red circle, black border, size 10, unpinned, unselected).
    ''' </summary>
    Private Sub StartNewTestNetwork(ByVal sGraphName As String, ByVal iNodeCount As Integer, ByVal sNodeName() As String)
        Dim i As Integer
        igInformationalNodes = 0
        bgUseTitle = False
        bgArrowTwinsCalculated = False
        sgGraphName = sGraphName
        igNodeCount = iNodeCount
        igArrowCount = 0
        igArrowInfoCount = 0
        For i = 1 To iNodeCount
            sgNodeName(i) = sNodeName(i)
            sgNodeInfo(i) = ""
            sgNodeShape(i) = "Circle"
            fgNodeSize(i) = 10
            igNodeBorderWidth(i) = 1
            cgNodeFill(i) = Color.Red
            cgNodeBoundary(i) = Color.Black
            fngNodeFont(i) = Nothing
            bgPinNode(i) = False
            bgNodeSelected(i) = False
        Next i
    End Sub

    ''' <summary>
    ''' Adds an arrow of the given width in the default arrow colour.
    ''' </summary>
    Private Sub AddTestArrow(ByVal iSource As Integer, ByVal iTarget As Integer, ByVal fWidth As Single)
        igArrowCount += 1
        igArrowSource(igArrowCount) = iSource
        igArrowTarget(igArrowCount) = iTarget
        fgArrowWidth(igArrowCount) = fWidth
        cgArrowColor(igArrowCount) = cgDefaultArrowColour
        igArrowDisplaceX(igArrowCount) = 0
        igArrowDisplaceY(igArrowCount) = 0
    End Sub

    ''' <summary>
    ''' A square of four nodes with one diagonal, the second pair of them linked both ways.
    ''' </summary>
    Private Sub LoadSmallNetwork()
        Dim iMinX, iMinY, iMaxX, iMaxY As Integer
        StartNewTestNetwork("Small test Network", 4, New String() {"", "A", "B", "C", "D"})
        AddTestArrow(1, 2, 1)
        AddTestArrow(2, 3, 2)
        AddTestArrow(3, 2, 2)
        AddTestArrow(3, 4, 1)
        AddTestArrow(4, 1, 1)
        AddTestArrow(1, 3, 3)
        GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)
        MakeCircularLayout(igNodeX, igNodeY, bgPinNode, igNodeCount, iMinX, iMinY, iMaxX, iMaxY)
        ShowGraphInfo()
    End Sub

    ''' <summary>
    ''' Two rings of six nodes, each ring also linked across, joined by one arrow: a network with
    ''' two clear communities.
    ''' </summary>
    Private Sub LoadMediumNetwork()
        Dim iMinX, iMinY, iMaxX, iMaxY, i As Integer
        StartNewTestNetwork("Smallish test Network", 12, New String() {"", "A1", "A2", "A3", "A4", "A5", "A6", "B1", "B2", "B3", "B4", "B5", "B6"})
        For i = 0 To 6 Step 6
            AddTestArrow(i + 1, i + 2, 1)
            AddTestArrow(i + 2, i + 3, 1)
            AddTestArrow(i + 3, i + 4, 1)
            AddTestArrow(i + 4, i + 5, 1)
            AddTestArrow(i + 5, i + 6, 1)
            AddTestArrow(i + 6, i + 1, 1)
            AddTestArrow(i + 1, i + 4, 1)
            AddTestArrow(i + 2, i + 5, 1)
            AddTestArrow(i + 3, i + 6, 1)
        Next i
        AddTestArrow(1, 7, 1)
        GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)
        MakeCircularLayout(igNodeX, igNodeY, bgPinNode, igNodeCount, iMinX, iMinY, iMaxX, iMaxY)
        ShowGraphInfo()
    End Sub

    ''' <summary>
    ''' A random network of iNodeCount nodes, named by number, and iArrowCount arrows between
    ''' different nodes, laid out at random.
    ''' </summary>
    Private Sub LoadRandomGraph(ByVal iNodeCount As Integer, ByVal iArrowCount As Integer)
        Dim iMinX, iMinY, iMaxX, iMaxY, i, iSource, iTarget As Integer
        Dim sNames(iNodeCount) As String
        For i = 1 To iNodeCount
            sNames(i) = i.ToString
        Next i
        StartNewTestNetwork("Random Network", iNodeCount, sNames)
        Randomize()
        If iNodeCount > 1 Then
            For i = 1 To iArrowCount
                iSource = CInt(Int(Rnd() * iNodeCount)) + 1
                iTarget = CInt(Int(Rnd() * (iNodeCount - 1))) + 1
                If iTarget >= iSource Then iTarget += 1
                AddTestArrow(iSource, iTarget, 1)
            Next i
        End If
        GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)
        MakeRandomLayout(igNodeX, igNodeY, bgPinNode, igNodeCount, iMinX, iMinY, iMaxX, iMaxY)
        ShowGraphInfo()
    End Sub

End Class
