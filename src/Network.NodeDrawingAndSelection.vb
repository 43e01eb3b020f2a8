Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.IO

Partial Public Class Network
    Inherits System.Windows.Forms.Form


    'NODE INFO

    'ARROW INFO

    'Others

    ''' <summary>
    ''' Draws every node and label in the current node arrays, widens the drawn and key extents as
    ''' it goes, then draws the key box.
    ''' </summary>
    Public Sub DrawNodes(ByRef g As Drawing.Graphics, Optional ByVal iOffsetX As Int32 = 0, Optional ByVal ioffsetY As Int32 = 0)

        ' Draw nodes in network
        Dim iNode As Int32
        Dim fRadiusDrawn As Single
        Dim sText As String
        Dim sCompoundID As String
        Dim sbpPen As New System.Drawing.Pen(Color.Black)
        Dim sbbBrush As System.Drawing.Brush
        Dim stbTextBrushBackground As Drawing.Brush
        ' The main text is drawn with the URL colour and the compound ID with the name colour.
        Dim stbTextBrushName As New System.Drawing.SolidBrush(cgDefaultNodeNameColour)
        Dim stbTextBrushURL As New System.Drawing.SolidBrush(cgDefaultNodeURLColour)
        Dim sngFont As Drawing.Font

        ' Set up the area for setting key minimum and maximum X and Y
        KeyDimensionsInitialise()

        ' Set minimum X, maximum X, minimum Y, and maximum Y
        If igNodeCount > 0 Then
            ' Extents start from node 1 rather than a sentinel. With no nodes they keep the values
            ' from the previous draw.
            igMinDrawnX = igNodeX(1)
            igMaxDrawnX = igNodeX(1)
            igMinDrawnY = igNodeY(1)
            igMaxDrawnY = igNodeY(1)
        End If

        Dim stsStringSize As New System.Drawing.SizeF
        Dim sParts() As String
        Dim rectf As RectangleF
        Dim rect As Rectangle

        ' Informational nodes (such as key entries) are stored straight after the real nodes, at
        ' indices igNodeCount+1 onward, so every per-node array must hold both. Informational
        ' nodes always reach the text step, whatever the menu settings.
        For iNode = 1 To igNodeCount + igInformationalNodes

            ' NODES: Set up brush
            fRadiusDrawn = f_NodeRadiusDrawn(iNode)
            rectf.X = iOffsetX + igNodeX(iNode) - fRadiusDrawn
            rectf.Width = 2 * fRadiusDrawn
            rectf.Y = ioffsetY + igNodeY(iNode) - fRadiusDrawn
            rectf.Height = rectf.Width

            ' The display of informational nodes
            If (iNode > igNodeCount) Then
                ' Only the fill rectangle of a key entry is shifted 8 pixels left. The extent
                ' tracking below uses the unshifted centre.
                rectf.X = rectf.X - 8
            End If

            'NODES: Draw node 
            If bgNodeSelected(iNode) Then
                ' Selection overrides the node's own fill, so a changed fill colour only shows
                ' once the node is deselected.
                sbbBrush = New System.Drawing.SolidBrush(Color.Lime)
            Else
                sbbBrush = New System.Drawing.SolidBrush(cgNodeFill(iNode))
            End If
            sbpPen.Color = cgNodeBoundary(iNode)
            sbpPen.Width = igNodeBorderWidth(iNode)
            ' Only the exact string "Square" gives a square. Anything else, including an empty
            ' string, draws a circle.
            If sgNodeShape(iNode) = "Square" Then
                ' Square
                rect.X = iOffsetX + igNodeX(iNode) - fRadiusDrawn
                rect.Width = 2 * fRadiusDrawn
                rect.Y = ioffsetY + igNodeY(iNode) - fRadiusDrawn
                rect.Height = rectf.Width
                g.FillRectangle(sbbBrush, rectf)
                g.DrawRectangle(sbpPen, rect)
            Else
                ' Circle
                g.FillEllipse(sbbBrush, rectf)
                g.DrawEllipse(sbpPen, rectf)
            End If
            sbbBrush.Dispose()

            ' NODE: Key Mins and Maxes for node drawn
            If igMinDrawnX > igNodeX(iNode) - fRadiusDrawn Then
                ' Drawn extents are kept in graph coordinates, without iOffsetX or ioffsetY, so
                ' they stay comparable across draws at different offsets.
                igMinDrawnX = igNodeX(iNode) - fRadiusDrawn
            End If
            If igMaxDrawnX < igNodeX(iNode) + fRadiusDrawn Then
                igMaxDrawnX = igNodeX(iNode) + fRadiusDrawn
            End If
            If igMinDrawnY > igNodeY(iNode) - fRadiusDrawn Then
                igMinDrawnY = igNodeY(iNode) - fRadiusDrawn
            End If
            If igMaxDrawnY < igNodeY(iNode) + fRadiusDrawn Then
                igMaxDrawnY = igNodeY(iNode) + fRadiusDrawn
            End If

            ' NODE: Text output
            If (mnuDrawNodeNames.Checked = False AndAlso mnuDrawNodeURLs.Checked = False AndAlso iNode <= igNodeCount) AndAlso Not (mnuLabelSelectedNodesOnly.Checked AndAlso bgNodeSelected(iNode) = True) Then
                ' Nothing to draw
            Else

                ' NODE: Separate compound ID node and name
                If sgNodeName(iNode).IndexOf(vbTab) >= 0 Then
                    ' Only the first two tab-separated parts are used. Part 0 is the main text and
                    ' part 1 is the compound ID.
                    sParts = sgNodeName(iNode).Split(vbTab)
                    sCompoundID = sParts(1)
                    sText = sParts(0)
                Else
                    sCompoundID = ""
                    sText = sgNodeName(iNode)
                End If
                ' The per-node flags apply crosswise. bgShowNodeName clears the compound ID (the
                ' second tab part), and bgShowNodeInfo clears the main text (the first part).
                If bgShowNodeName(iNode) = False Then
                    sCompoundID = ""
                End If
                If bgShowNodeInfo(iNode) = False Then
                    sText = ""
                End If

                ' NODE: Handle node font
                If fngNodeFont(iNode) IsNot Nothing Then
                    sngFont = fngNodeFont(iNode)
                Else
                    sngFont = fntgDefaultFont
                End If

                ' NODE: Output the main text (e.g. name)
                If (mnuDrawNodeURLs.Checked OrElse iNode > igNodeCount OrElse (mnuLabelSelectedNodesOnly.Checked AndAlso bgNodeSelected(iNode))) AndAlso sText <> "" Then

                    ' Set size of the drawn message
                    stsStringSize = g.MeasureString(sText, sngFont)

                    'Set the Key X and Y Max
                    If igMaxDrawnX < igNodeX(iNode) + stsStringSize.Width Then igMaxDrawnX = igNodeX(iNode) + stsStringSize.Width


                    If igMaxDrawnY < igNodeY(iNode) + stsStringSize.Height Then igMaxDrawnY = igNodeY(iNode) + stsStringSize.Height


                    ' NODE: Name: Draw node name background in white
                    If mnuUseWhiteTextBackround.Checked OrElse iNode > igNodeCount Then

                        ' Key entries always get this rectangle, even without a white background,
                        ' because their text extents feed the key box size.
                        rectf.X = iOffsetX + igNodeX(iNode)
                        rectf.Width = stsStringSize.Width
                        rectf.Y = ioffsetY + igNodeY(iNode)
                        rectf.Height = stsStringSize.Height

                        If mnuUseWhiteTextBackround.Checked Then
                            stbTextBrushBackground = New System.Drawing.SolidBrush(Color.White)
                            g.FillRectangle(stbTextBrushBackground, rectf)
                            stbTextBrushBackground.Dispose()
                        End If

                        ' Increase Key X and Y Max dimensions if drawing in the key area 
                        If iNode > igNodeCount Then
                            ' When bgUseTitle is set, the first informational node is the title.
                            ' It is kept out of the key box extents so the box wraps only the key
                            ' entries.
                            If (iNode = igNodeCount + 1) And bgUseTitle Then
                            Else
                                KeyDimensionsRecord(rectf.X, rectf.Y, rectf.X + stsStringSize.Width, rectf.Y + stsStringSize.Height)
                            End If

                        End If
                    End If

                    ' Draw text
                    g.DrawString(sText, sngFont, stbTextBrushURL, igNodeX(iNode) + iOffsetX, igNodeY(iNode) + ioffsetY)
                End If

                ' NODE: Output compound ID
                If sCompoundID <> "" AndAlso ((mnuDrawNodeNames.Checked OrElse iNode > igNodeCount) OrElse (mnuLabelSelectedNodesOnly.Checked AndAlso bgNodeSelected(iNode) = True)) Then

                    ' Set size of the drawn message
                    stsStringSize = g.MeasureString(sCompoundID, sngFont)

                    'Set the Key X and Y Max
                    If igMaxDrawnX < igNodeX(iNode) + stsStringSize.Width Then igMaxDrawnX = igNodeX(iNode) + stsStringSize.Width

                    If igMaxDrawnY < igNodeY(iNode) + stsStringSize.Height Then igMaxDrawnY = igNodeY(iNode) + stsStringSize.Height


                    ' NODE: Name: Draw node name background in white
                    If mnuUseWhiteTextBackround.Checked OrElse iNode > igNodeCount Then

                        rectf.X = iOffsetX + igNodeX(iNode)
                        rectf.Width = stsStringSize.Width
                        rectf.Y = ioffsetY + igNodeY(iNode)
                        rectf.Height = stsStringSize.Height

                        ' Increase Key X and Y Max dimensions if drawing in the key area 
                        If iNode > igNodeCount Then
                            If (iNode = igNodeCount + 1) And bgUseTitle Then
                            Else
                                KeyDimensionsRecord(rectf.X, rectf.Y + (-sngFont.Height - 2), rectf.X + stsStringSize.Width, rectf.Y + (-sngFont.Height - 2) + stsStringSize.Height)
                            End If
                        End If

                        ' Draw string
                        rectf.Y = rectf.Y + (-sngFont.Height - 2)

                        ' The rectangle was built at the node centre and has just been raised to
                        ' the compound ID line, so the white background lies under the raised
                        ' text.
                        If mnuUseWhiteTextBackround.Checked Then
                            stbTextBrushBackground = New System.Drawing.SolidBrush(Color.White)
                            g.FillRectangle(stbTextBrushBackground, rectf)
                            stbTextBrushBackground.Dispose()
                        End If

                    End If

                    ' Draw text
                    If igMinDrawnY > igNodeY(iNode) - sngFont.Height - 2 Then
                        igMinDrawnY = igNodeY(iNode) - sngFont.Height - 2
                    End If
                    ' The compound ID sits one font height plus 2 pixels above the node centre.
                    ' With a 15-pixel font that is 17 pixels up, and the minimum drawn Y is
                    ' widened to match.
                    g.DrawString(sCompoundID, sngFont, stbTextBrushName, igNodeX(iNode) + iOffsetX, igNodeY(iNode) + ioffsetY + (-sngFont.Height - 2))
                End If



            End If

        Next iNode

        ' Release the pen and text brushes
        sbpPen.Dispose()
        stbTextBrushName.Dispose()
        stbTextBrushURL.Dispose()

        ' Draw key box and key text
        DrawKeyBox(g)

    End Sub
    ''' <summary>
    ''' Widens the key bounding box to include the given corners. Single arguments are converted to
    ''' Int32 on the way in.
    ''' </summary>
    Private Sub KeyDimensionsRecord(ByVal x1 As Int32, ByVal y1 As Int32, ByVal x2 As Int32, ByVal y2 As Int32)
        ' Sets min and max for the key

        If x1 < igKeyMinX Then
            igKeyMinX = x1
        End If
        If y1 < igKeyMinY Then
            igKeyMinY = y1
        End If
        If x2 > igKeyMaxX Then
            igKeyMaxX = x2
        End If
        If y2 > igKeyMaxY Then
            igKeyMaxY = y2
        End If

    End Sub
    ''' <summary>
    ''' Sets the key box to an empty state so the first recorded entry replaces every bound. A
    ''' maximum still at -1 after drawing means no key text was recorded.
    ''' </summary>
    Private Sub KeyDimensionsInitialise()
        ' Intialise the key mins and maxes

        igKeyMinX = Network.MAX_NODES
        ' MAX_NODES doubles as a coordinate ceiling here. A key minimum only drops when a
        ' coordinate is below 10000.
        igKeyMinY = Network.MAX_NODES
        igKeyMaxX = -1
        igKeyMaxY = -1

    End Sub
    Private Sub frmNetwork_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        Dim iNearestNode As Int32 ' Identified node which is nearest to mouseclick

        ' Set X and Y for when mouse clicked 
        igMouseDownX = e.X
        igMouseDownY = e.Y

        ' Identify node if node is selected
        iNearestNode = i_GetNearestNode(igMouseDownX, igMouseDownY)

        ' IF node selected THEN unselect all nodes and select node
        If iNearestNode > 0 Then
            ' A hit on a node replaces the whole selection with that one node. Arrow lookup only
            ' happens on a miss.
            UnselectAllNodes()
            bgNodeSelected(iNearestNode) = True
        Else

            ' Get the nearest arrow and display info on it
            igSelectedArrow = i_IdentifyClosestArrow(igMouseDownX, igMouseDownY, 2)
            ' The status bar reports the arrow index even when it is 0 and nothing was found.
            sbpInfo.Text = "Arrow " & igSelectedArrow & " selected"
            If mnuShowInfoOnClickedArrows.Checked Then

                ' IF rightbutton then do nothing
                ' ELSE IF arrow identified then display the arrow info
                If e.Button = Windows.Forms.MouseButtons.Right Then

                Else
                    UnselectAllNodes()
                    ' Any exception while reporting the arrow is ignored so the click still
                    ' completes.
                    Try
                        If igSelectedArrow > 0 Then
                            MsgBox("Arrow " & igSelectedArrow & " clicked " & cgArrowColor(igSelectedArrow).ToString)

                        End If
                    Catch ex As Exception

                    End Try

                End If

            End If
        End If

        ' Set up text on toolbar
        sbpPanelMouseXY.Text = "X=" & e.X.ToString & " Y=" & e.Y.ToString


    End Sub
    Private Sub frmNetwork_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' The method carries out three functions
        ' (a IF node was clicked THEN provide information on the node
        ' (b IF right button used THEN do nothing
        ' (c ELSE a rectangle has been drawn with the left mouse button following a left mouse down and
        ' the nodes in the selected rectangle are highlighted

        Dim iNearestMouseDownNode As Int32
        Dim iAllDegree As Int32
        Dim iOutDegree As Int32
        Dim iInDegree As Int32

        ' Get the X and Y Positions of the mouse click up
        igMouseUpX = e.X
        igMouseUpY = e.Y

        ' Deal with identification of the identified nodes at the clicked co-ordinates
        iNearestMouseDownNode = i_GetNearestNode(igMouseDownX, igMouseDownY)
        ' The node is looked up at the press position, not the release position, so dragging works
        ' even when the release lands far from any node.
        If iNearestMouseDownNode > 0 Then

            ' Move node (set coordinate to coordinate of the mouse up) 
            If igMouseDownX <> 0 AndAlso igMouseDownY <> 0 AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso (e.X <> igMouseDownX OrElse e.Y <> igMouseDownY) Then
                ' A drag moves the node to the release point, while a click leaves it in place
                ' and selected. A node at (100,100) pressed at (101,101) and released at (105,103)
                ' ends at (105,103).
                igNodeX(iNearestMouseDownNode) = e.X
                igNodeY(iNearestMouseDownNode) = e.Y

                ' In any case unselect all devices
                UnselectAllNodes()
                ' The selection made on press is cleared once a left-button release moves the
                ' node.
                Me.Invalidate()
            End If

            ' Deal with and display properties of a clicked node .
            Dim sFont As String ' String version of a font
            Dim sShape As String ' Shape of the node
            If fngNodeFont(iNearestMouseDownNode) Is Nothing Then
                sFont = ""
            Else
                sFont = fngNodeFont(iNearestMouseDownNode).ToString
            End If
            ' An empty shape is reported as "Circle", matching how DrawNodes draws it.
            If sgNodeShape(iNearestMouseDownNode) <> "" Then
                sShape = sgNodeShape(iNearestMouseDownNode)
            Else
                sShape = "Circle"
            End If
            ' NodeDegrees fills in the three degree counts through ByRef arguments.
            Call NodeDegrees(iNearestMouseDownNode, iInDegree, iOutDegree, iAllDegree)

            ' Display properties of node

            ' Make name display better
            Dim sName As String
            ' A name whose tab is at position 0 is shown unchanged, because this test uses > 0
            ' rather than >= 0.
            If sgNodeName(iNearestMouseDownNode).IndexOf(vbTab) > 0 Then
                sName = sgNodeName(iNearestMouseDownNode).Replace(vbTab, vbCrLf)
            Else
                sName = sgNodeName(iNearestMouseDownNode)
            End If

            Dim sLastClickedText As String ' Text that describes last clicked
            sLastClickedText = "About last clicked node #" & Format(iNearestMouseDownNode, "") & vbCrLf & _
                      sName & vbCrLf & _
                       cgNodeFill(iNearestMouseDownNode).ToString & vbCrLf & _
                       cgNodeBoundary(iNearestMouseDownNode).ToString & " (border)" & vbCrLf & _
                      "Size: " & Format(fgNodeSize(iNearestMouseDownNode), "0.00") & vbCrLf & _
                      "Shape: " & sShape & vbCrLf & _
                      "Co-ords: " & igNodeX(iNearestMouseDownNode).ToString & " " & igNodeY(iNearestMouseDownNode).ToString & vbCrLf & _
                      "Indegree: " & iInDegree.ToString & "; outdegree: " & iOutDegree.ToString & vbCrLf & _
                      "Degree: " & iAllDegree.ToString & vbCrLf & _
                      sgNodeInfo(iNearestMouseDownNode) & vbCrLf & _
                      sFont

            txtNodeInfoBox.Text = sLastClickedText

            ' Show the ID of the node
            lblNodeID.Text = iNearestMouseDownNode

            ' Tooltip associated to the node
            SetToolTipForNode(iNearestMouseDownNode)

            ' Add text from name to interface components about clicked node
            If sgNodeName(iNearestMouseDownNode).IndexOf(vbTab) < 0 Then
                ' With no tab, the whole name goes to the URL box and the name box is emptied.
                ' With a tab, part 1 goes to the name box and part 0 to the URL box.
                txtNodeName.Text = ""
                txtNodeURL.Text = sgNodeName(iNearestMouseDownNode)
            Else
                Dim sParts() As String = sgNodeName(iNearestMouseDownNode).Split(vbTab) ' Split into name and URL
                txtNodeName.Text = sParts(1)
                txtNodeURL.Text = sParts(0)
            End If


        Else

            ' Clear node data as the user did not click on a known node
            txtNodeInfo.Text = ""
            ' The info box is hidden whenever a release misses every node.
            txtNodeInfo.Visible = False

            'Following the mouse up, IF the right mouse button was clicked THEN ...
            If e.Button = Windows.Forms.MouseButtons.Right Then

            Else

                ' Select nodes in the area drawn with the left mouse button.
                SelectAllNodesInArea(igMouseDownX, igMouseUpX, igMouseDownY, igMouseUpY, bgNodeSelected)
                ' The area selection replaces the existing selection. Nodes outside the rectangle
                ' are deselected, not left as they were.
                Me.Invalidate()
            End If
        End If

    End Sub
    Public Sub SetToolTipForNode(ByVal iNearestMouseDownNode As Int32)

        ' This method displays the informational data associated to the selected node: the
        ' information on all arrows to or from the node.

        ' Set the textbox to the string
        If mnuShowExtraTextOnNodeClick.Checked Then
            Dim sbBuilder As New StringBuilder(1000)
            Dim sSource As String
            Dim sTarget As String
            Dim iCount As Int32

            ' Add in the associated node/arrow information
            For iCount = 1 To igArrowInfoCount
                ' Lists every info line with the node at either end, so each line for an
                ' undirected pair appears once.
                If (igArrowInfoSource(iCount) = iNearestMouseDownNode) OrElse (igArrowInfoTarget(iCount) = iNearestMouseDownNode) Then
                    sSource = s_NodeNameOnly(igArrowInfoSource(iCount))
                    sTarget = s_NodeNameOnly(igArrowInfoTarget(iCount))
                    sbBuilder.Append(sSource & " - " & sTarget & ": " & sgArrowInfo(iCount) & vbCrLf & vbCrLf)
                End If
            Next iCount

            txtNodeInfo.Text = sbBuilder.ToString
        Else
            txtNodeInfo.Text = ""
        End If

        ' Set the visibility of the tool tip
        If txtNodeInfo.Text <> "" Then
            ' The box is only visible when there is something to show, so turning the menu option
            ' off hides it.
            txtNodeInfo.Visible = True
        Else
            txtNodeInfo.Visible = False
        End If

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' Hiding rather than closing keeps this form and its loaded graph in memory for reuse.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Counts real nodes only. Informational nodes are never included, even when selected.
    ''' </summary>
    Private Function i_CountSelectedNodes() As Int32

        ' Counts the number of selected nodes.

        ' Declare variables
        Dim iDevice As Int32 ' Node number
        Dim iCount As Int32 ' Number of selected nodes

        ' Count number of selected nodes
        For iDevice = 1 To igNodeCount
            If bgNodeSelected(iDevice) = True Then
                iCount = iCount + 1
            End If
        Next iDevice

        ' Return the number of selected nodes
        Return iCount

    End Function
    Private Function i_GetNearestNode(ByVal x As Int32, ByVal y As Int32) As Int32

        ' Returns the node nearest to the given point, including informational nodes,
        ' or 0 if no node is near enough.

        Dim iNode As Int32
        Dim iNearestNode As Int32
        Dim sng_distance As Double ' Distance from the node to mouse click 
        Dim sngMinDistance As Double ' The minimum distance from the node to mouse click

        ' Set up to minimisation of distance
        sngMinDistance = 100000000

        Try

            ' For each node, find out if it is closer to the mouse click and if so note that it is the nearest node
            For iNode = 1 To igNodeCount + igInformationalNodes Step 1

                ' Squared distance in Int32 arithmetic. A gap over 46340 pixels on one axis
                ' overflows, which is why the loop sits in a Try. Nodes checked before the
                ' overflow still count.
                sng_distance = (x - igNodeX(iNode)) * (x - igNodeX(iNode)) + (y - igNodeY(iNode)) * (y - igNodeY(iNode))
                ' A strict less-than means that when two nodes are equally close, the one with the
                ' lower index wins.
                If sng_distance < sngMinDistance Then
                    sngMinDistance = sng_distance
                    iNearestNode = iNode
                End If
            Next iNode

        Catch ex As Exception
            MsgBox("Error finding nearest node! Perhaps the coordinates in a loaded Pajek file were too great?", MsgBoxStyle.OkOnly, ex.Message)
        End Try


        ' The limit is on the squared distance, so a click must land within about 8.9 pixels of a
        ' node centre (sqrt 80). For example, an offset of (6, 6) gives 72 and hits, while (7, 6)
        ' gives 85 and misses.
        If sngMinDistance < 80 Then
            Return iNearestNode
        Else
            Return 0
        End If

    End Function

    Private Sub UnselectAllNodes()

        ' Giving all nodes the "unselected" status.

        ' Declare variable
        Dim iNode As Int32 ' Node ID in this context

        ' Repeat for all nodes
        For iNode = 1 To igNodeCount + igInformationalNodes
            ' Unselect the node
            bgNodeSelected(iNode) = False

        Next iNode

    End Sub

    ''' <summary>
    ''' Covers indices 0 to MAX_NODES regardless of igNodeCount, so the arrays must have at least
    ''' MAX_NODES+1 elements.
    ''' </summary>
    Private Sub ShowNodeInfoAllNodes()
        ' Sets all nodes to have compound ID and node info
        ' Deals with array element 0, 1, ... up to MAX_NODES NodeS
        For iNode = 0 To MAX_NODES
            bgShowNodeName(iNode) = True
            bgShowNodeInfo(iNode) = True
        Next iNode

    End Sub

    ''' <summary>
    ''' Corners may come in any order and are sorted first. Only node centres are tested, and the
    ''' bounds are inclusive.
    ''' </summary>
    Private Sub SelectAllNodesInArea(ByVal x1 As Int32, _
                                           ByVal x2 As Int32, _
                                           ByVal y1 As Int32, _
                                           ByVal y2 As Int32, _
                                           ByRef bNodeSelected() As Boolean)

        'The method identifies all the nodes in the specified area and makes them selected.

        Dim iNode As Int32
        Dim iStore As Int32

        ' Create rectangle with a defined area - an area drawn with the mouse
        ' The actual area needs to be calculated as the mouse may start in the bottom left hand corner 
        ' and end at the top right
        If x1 > x2 Then
            iStore = x1
            x1 = x2
            x2 = iStore
        End If
        If y1 > y2 Then
            iStore = y1
            y1 = y2
            y2 = iStore
        End If


        ' IF node is in the rectangle defined by the two clicks then highlight the node, otherwise do not highlight the node
        For iNode = 1 To igNodeCount + igInformationalNodes
            ' A node counts as inside when its centre lies within the rectangle, including points
            ' on the edges.
            If igNodeX(iNode) >= x1 And _
                    igNodeX(iNode) <= x2 And _
                    igNodeY(iNode) >= y1 And _
                    igNodeY(iNode) <= y2 Then
                    bNodeSelected(iNode) = True
            Else
                bNodeSelected(iNode) = False
            End If
        Next iNode
    End Sub
    ''' <summary>
    ''' iNode must lie within the array bounds. The node may be a real or an informational one.
    ''' </summary>
    Private Sub SelectNode(ByVal iNode As Int32)

        'The method allows an individual node to be selected using the iNode specifier as all nodes are given integer IDs.

        ' Declare variables
        Dim iCount As Int32

        ' Unselect all nodes
        For iCount = 1 To igNodeCount + igInformationalNodes
            bgNodeSelected(iCount) = False
        Next iCount

        ' Select node
        bgNodeSelected(iNode) = True

    End Sub

    Private Sub mnuDrawArrowsOnLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrawArrowsOnLines.Click

        ' Set up for toggle of draw arrows on lines
        mnuDrawArrowsOnLines.Checked = Not (mnuDrawArrowsOnLines.Checked)

        Me.Invalidate()
    End Sub

    Private Sub mnuHideTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHideTab.Click
        ' Hides tab control

        If mnuHideTab.Checked Then
            mnuHideTab.Checked = False
            tctlTabs.Visible = True
        Else
            mnuHideTab.Checked = True
            tctlTabs.Visible = False
        End If

        Me.Invalidate()

    End Sub
    Private Sub mnuLoadSmallNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadSmallNetwork.Click
        LoadSmallNetwork()
        Me.Invalidate()
    End Sub


    Private Sub mnuChangeColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeColour.Click
        ' Change the fill colour of the selected nodes

        ' Bring up the colour dialog
        cdgColor.AnyColor = False
        If cdgColor.ShowDialog = DialogResult.OK Then


            ' Set the colour of the selected nodes
            Dim iNode As Int32
            ' Informational nodes are included, so key entries can be recoloured too.
            For iNode = 1 To igNodeCount + igInformationalNodes
                If bgNodeSelected(iNode) Then
                    cgNodeFill(iNode) = cdgColor.Color
                End If
            Next iNode
            Me.Invalidate()

        End If

    End Sub

    Private Sub mnuDrawNodeNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrawNodeNames.Click
        ' Toggle name/info display

        mnuDrawNodeNames.Checked = Not (mnuDrawNodeNames.Checked)
        Me.Invalidate()
    End Sub

    Private Sub mnuChangeNodeFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeNodeFont.Click
        'Change the font of the selected nodes

        Dim iNode As Int32

        If fdgFont.ShowDialog = DialogResult.OK Then
            For iNode = 1 To igNodeCount + igInformationalNodes
                If bgNodeSelected(iNode) Then
                    fngNodeFont(iNode) = fdgFont.Font
                End If
            Next iNode
            Me.Invalidate()
        End If
    End Sub

    Private Sub mnuChangeDefaultFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeDefaultFont.Click

        'Change the default font to the one selected using the font dialog

        If fdgFont.ShowDialog() = DialogResult.OK Then 'Change font
            ' Only nodes whose own font is Nothing follow the default. Nodes given a font keep it.
            fntgDefaultFont = fdgFont.Font
            Me.Invalidate()
        End If

    End Sub

    Private Sub mnuLoadRandomGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadRandomGraph.Click

        Dim iNodeCountInput As Int32
        Dim iArrowCountInput As Int32

        ' Bring up the input box and ask for the number of nodes
        iNodeCountInput = Val(InputBox("how many nodes?", "Make Random Graph", "50"))
        ' Val reads the leading number, so "12abc" gives 12 and plain text gives 0. Only the upper
        ' limit is checked here.
        If iNodeCountInput > Network.MAX_NODES Then
            MsgBox("Sorry, the maximum number of nodes is:" & Str(MAX_NODES))
            Exit Sub
        End If
        iArrowCountInput = Val(InputBox("how many arrows?", "Make Random Graph", "50"))
        If iArrowCountInput > MAX_ARROWS Then
            MsgBox("Sorry, the maximum number of arrows is:" & Str(MAX_ARROWS))
            Exit Sub
        End If

        ' Clears any key left from a loaded file so it is neither drawn nor hit-tested over the
        ' random graph.
        igInformationalNodes = 0
        bgUseTitle = False

        LoadRandomGraph(iNodeCountInput, iArrowCountInput)
        Me.Invalidate()

    End Sub

    Private Sub mnuUseWhiteTextBackround_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUseWhiteTextBackround.Click
        ' Toggles use of white text background (to hide graph behind node info) 

        If mnuUseWhiteTextBackround.Checked Then
            mnuUseWhiteTextBackround.Checked = False
        Else
            mnuUseWhiteTextBackround.Checked = True
        End If
        Me.Invalidate()

    End Sub


    Private Sub mnuLoadPajekOrWebNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadPajekOrWebNetwork.Click
        ' Load a Pajek or web network

        ' Set up the title
        ofdOpen.Title = "Select Pajek graph or Web network to load"

        ' Bring up OPEN dialog box and get filename
        If ofdOpen.ShowDialog = DialogResult.OK Then

            ' LOAD PAJEK OR OTHER FILE
            LoadPajekOrWebNetworkFromFile(ofdOpen.FileName)

        End If

    End Sub

    Private Sub LoadPajekOrWebNetworkFromFile(ByVal sFileName As String)

        Dim iLowestX As Int32
        Dim iHighestX As Int32
        Dim iLowestY As Int32
        Dim iHighestY As Int32

        ' Get screen dimensions
        GetScreenDimensions(iLowestX, iHighestX, iLowestY, iHighestY, False)


        Cursor = Cursors.WaitCursor

        Dim bDrawArrowsOnLines As Boolean
        Dim bIsUniNet As Boolean

        ' It's a web file
        If sFileName.LastIndexOf(".web") = sFileName.Length - 4 Then bIsUniNet = True

        ' Zero is the marker for no layout. The loader leaves it at 0 when the file has no
        ' coordinates, which triggers a random layout below. A file whose node 1 truly sits at X 0
        ' also gets relaid out.
        igNodeX(1) = 0 ' 0 = no layout
        bgArrowTwinsCalculated = False

        LoadNetworkFromPajekFileF(sFileName, sgNodeName, igNodeX, igNodeY, fgNodeSize, cgNodeFill, cgNodeBoundary, _
              sgNodeShape, igNodeCount, _
              igArrowSource, igArrowTarget, _
              fgArrowWidth, _
                cgArrowColor, igArrowCount, bDrawArrowsOnLines, bgUseTitle, igInformationalNodes, bIsUniNet, True)

        mnuDrawArrowsOnLines.Checked = bDrawArrowsOnLines


        ' Set the graph name
        sgGraphName = sFileName

        ' IF the file had no layout THEN make one
        If igNodeX(1) = 0 Then

            ' Nodes are scattered within the screen bounds read above before any force layout
            ' runs.
            MakeRandomLayout(igNodeX, igNodeY, bgPinNode, igNodeCount, iLowestX, iHighestX, iLowestY, iHighestY)


            ' Run layout 
            ' Automatically start the Fruchterman Reingold Layout
            If igNodeCount < 150 OrElse MsgBox("Automatically layout nodes in network?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Graphs under 150 nodes are laid out without asking. OrElse means the question
                ' only appears for larger graphs.
                FruchtermanReingoldLayoutAndExtraFeatures(mnuFruchtermanReingoldLayoutSelectedNodesOnly.Checked, mnuFRDisconnectedNodesInCorner.Checked, mnuPutNetworkInCircle.Checked, mnuFruchtermanReingoldLayoutMoveParentsOnly.Checked, mnuFRVerbose.Checked, mnuHideChildNodeNameAndInfo.Checked)
            End If

        End If


        ' Set insensitive certain items that cannot be used with existing nodes
        mnuLoadRandomGraph.Enabled = False
        ' Generated and sample graphs cannot be mixed with nodes loaded from a file, so these
        ' options are disabled after a load.
        mnuLoadSmallishNetwork.Enabled = False
        mnuLoadSmallNetwork.Enabled = False

        ' After load Determine node names if they are not there but Node Names look like Web Addresses ...
        If mnuAutoGetNodeNames.Checked AndAlso b_NodeNamesAreWebAddresses() AndAlso b_NoLabelsExist() Then
            ' Only Yes starts the online lookup. No and Cancel both skip it.
            If MsgBox("Do you wish to look check for the names of each web site online (slow process)", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                GetLabelsForNodesFromWebPageTitles(False, False)
            End If
        End If


        ' Load nodeinformation if it exists, after dropping that of the network loaded before
        Array.Clear(sgNodeInfo, 0, sgNodeInfo.Length)
        igArrowInfoCount = 0
        LoadNodeInfo(s_ChopFileNameExtension(sFileName) & ".NodeInfo.txt")

        ' Load arrow information if it exists
        LoadArrowInfo(s_ChopFileNameExtension(sFileName) & ".ArrowInfo.txt", mnuAssumeSymmetricNetworkForArrowColours.Checked)

        ' Show graph info 
        ShowGraphInfo()

        ' Refresh the graph
        Me.Invalidate()

        ' The wait cursor is only restored when the load finishes without throwing.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Only names, sizes, node count and arrow ends, widths and count are wanted. Coordinates,
    ''' colours and shapes are passed as Nothing.
    ''' </summary>
    Public Sub LoadPajekNetworkNodesAndArrowsFromFile(ByRef sPajekFile As String, _
                   ByRef sNodeName() As String, ByRef fNodeSize() As Single, _
                   ByRef iNodeCount As Int32, ByRef iArrowSource() As Int32, _
                   ByRef iArrowTarget() As Int32, ByRef fArrowWidth() As Single, _
                   ByRef iArrowCount As Int32)
        ' This method is designed to read the name and sizes of the nodes

        LoadNetworkFromPajekFileF(sPajekFile, sNodeName, Nothing, Nothing, fNodeSize, Nothing, Nothing, Nothing, _
        iNodeCount, iArrowSource, iArrowTarget, fArrowWidth, Nothing, iArrowCount, True, True, Nothing, True, False)

    End Sub


End Class
