' Handles the form's menu commands that edit and restyle the drawn network: making arrows two-way,
' colouring and shaping nodes from integer group IDs, Newman community partitioning, saving, and
' adding, renaming, resizing or removing nodes and arrows. All of them work directly on the form's
' shared 1-based parallel arrays, where node i's name, position, size, fill, border and shape sit
' at index i in separate arrays, and arrow k is igArrowSource(k) to igArrowTarget(k). Regular
' nodes occupy 1 to igNodeCount and informational nodes follow them, so some commands also loop
' over that tail. Each edit ends with Me.Invalidate() so the next paint redraws the changed
' arrays.
Imports System.IO

Partial Public Class Network
    Inherits System.Windows.Forms.Form

    'GRAPH-DRAWING

    'main node data

    'main arrow/link data

    Private Sub mnuMakeSymmetricNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMakeSymmetricNetwork.Click

        Dim i As Integer
        Dim j As Integer
        Dim s As Integer
        Dim t As Integer
        Dim WasInList() As Boolean
        Dim AddedArrows As Integer
        Dim ReversedFound As Boolean

        ' Any answer other than Yes, including Cancel, leaves the network untouched.
        ReDim WasInList(igArrowCount)
        If MsgBox("This will make the network symmetric by adding arrows in the opposite direction to all existing arrows, where none exist. Is this OK?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        Call SortArrowsBySourceNodeIfNecessary()

        ' Each original arrow can add at most one reverse, so index 2 * igArrowCount is the
        ' highest slot needed; the arrays are grown to that size first so the appends below stay
        ' in range.
        If UBound(igArrowSource) <= igArrowCount * 2 Then
            ReDim Preserve igArrowSource(igArrowCount * 2)
        End If
        If UBound(igArrowTarget) <= igArrowCount * 2 Then
            ReDim Preserve igArrowTarget(igArrowCount * 2)
        End If
        If UBound(fgArrowWidth) <= igArrowCount * 2 Then
            ReDim Preserve fgArrowWidth(igArrowCount * 2)
        End If

        ' Only the original arrows, 1 to AddedArrows, are searched for a reverse, not the ones
        ' appended in this loop. A self-loop s to s finds itself and gets no copy, while an arrow
        ' a to b listed twice with no b to a gets two b to a copies.
        AddedArrows = igArrowCount
        For i = 1 To igArrowCount
            t = igArrowTarget(i)
            s = igArrowSource(i)
            ReversedFound = False
            For j = 1 To AddedArrows
                If t = igArrowSource(j) AndAlso s = igArrowTarget(j) Then
                    ReversedFound = True
                    Exit For
                End If
            Next j
            If Not ReversedFound Then
                igArrowCount += 1
                igArrowSource(igArrowCount) = t
                igArrowTarget(igArrowCount) = s
                ' The new reverse arrow takes the width of the arrow it mirrors.
                fgArrowWidth(igArrowCount) = fgArrowWidth(i)
            End If
        Next i
        ' The reverse arrows were appended at the end in scan order, so the list is passed to the
        ' sort again.
        Call SortArrowsBySourceNodeIfNecessary()

        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Maps each regular node's group ID, read from index 1 to igNodeCount, to one of 40 fixed
    ''' border colours for IDs 0 to 39. Any other ID, including a negative one, falls to black, so
    ''' the warning is shown once per call whenever the count passed exceeds 39.
    ''' </summary>
    Private Sub ColourNodeBoundaries(ByRef iColourID() As Integer, ByVal iColourCount As Integer)

        Dim i As Integer

        If iColourCount > 39 Then
            MsgBox("Sorry, too many colours! Some colours will be switched to black")
        End If

        For i = 1 To igNodeCount
            Select Case iColourID(i)
                Case 0 : cgNodeBoundary(i) = Color.Black
                Case 1 : cgNodeBoundary(i) = Color.Blue
                Case 2 : cgNodeBoundary(i) = Color.Red
                Case 3 : cgNodeBoundary(i) = Color.Yellow
                Case 4 : cgNodeBoundary(i) = Color.Green
                Case 5 : cgNodeBoundary(i) = Color.Orange
                Case 6 : cgNodeBoundary(i) = Color.Indigo
                Case 7 : cgNodeBoundary(i) = Color.Violet
                Case 8 : cgNodeBoundary(i) = Color.White
                Case 9 : cgNodeBoundary(i) = Color.LightGray
                Case 10 : cgNodeBoundary(i) = Color.Brown
                Case 11 : cgNodeBoundary(i) = Color.Aquamarine
                Case 12 : cgNodeBoundary(i) = Color.Pink
                Case 13 : cgNodeBoundary(i) = Color.Tan
                Case 14 : cgNodeBoundary(i) = Color.Crimson
                Case 15 : cgNodeBoundary(i) = Color.DarkGray
                Case 16 : cgNodeBoundary(i) = Color.DarkOrchid
                Case 17 : cgNodeBoundary(i) = Color.DarkTurquoise
                Case 18 : cgNodeBoundary(i) = Color.DarkViolet
                Case 19 : cgNodeBoundary(i) = Color.DeepPink
                Case 20 : cgNodeBoundary(i) = Color.DarkSlateBlue
                Case 21 : cgNodeBoundary(i) = Color.DarkRed
                Case 22 : cgNodeBoundary(i) = Color.DarkMagenta
                Case 23 : cgNodeBoundary(i) = Color.DarkSalmon
                Case 24 : cgNodeBoundary(i) = Color.DarkSeaGreen
                Case 25 : cgNodeBoundary(i) = Color.Lavender
                Case 26 : cgNodeBoundary(i) = Color.LightBlue
                Case 27 : cgNodeBoundary(i) = Color.LightCoral
                Case 28 : cgNodeBoundary(i) = Color.LightCyan
                Case 29 : cgNodeBoundary(i) = Color.LightGoldenrodYellow
                Case 30 : cgNodeBoundary(i) = Color.Beige
                Case 31 : cgNodeBoundary(i) = Color.LightGreen
                Case 32 : cgNodeBoundary(i) = Color.LightPink
                Case 33 : cgNodeBoundary(i) = Color.LightSalmon
                Case 34 : cgNodeBoundary(i) = Color.LightSeaGreen
                Case 35 : cgNodeBoundary(i) = Color.LightSkyBlue
                Case 36 : cgNodeBoundary(i) = Color.LightSlateGray
                Case 37 : cgNodeBoundary(i) = Color.LightSteelBlue
                Case 38 : cgNodeBoundary(i) = Color.LightYellow
                Case 39 : cgNodeBoundary(i) = Color.BurlyWood
                Case Else
                    cgNodeBoundary(i) = Color.Black
            End Select
        Next i

    End Sub

    ''' <summary>
    ''' Like ColourNodeBoundaries but colours the fill, and uses the border to extend the range to
    ''' three bands of 39: IDs 1 to 39 get a black border, 40 to 78 red, and 79 to 117 blue, with
    ''' the band offset removed before the fill is picked. For example ID 45 gives a red border and
    ''' fill 6 (Indigo), ID 80 a blue border and fill 2 (Red), and ID 0 black on black. IDs above
    ''' 117 still have a value over 39 after subtracting 78, so they get a blue border and black
    ''' fill.
    ''' </summary>
    Private Sub ColourNodes(ByRef iColourID() As Integer, ByVal iColourCount As Integer)

        Dim i As Integer
        Dim iID As Integer

        If iColourCount > 39 Then
            MsgBox("Sorry, too many colours! Some colours will be switched to black")
        End If

        For i = 1 To igNodeCount

            iID = iColourID(i)
            If iID > 78 Then
                cgNodeBoundary(i) = Color.Blue
                iID -= 78
            ElseIf iID > 39 Then
                cgNodeBoundary(i) = Color.Red
                iID -= 39
            Else
                cgNodeBoundary(i) = Color.Black
            End If

            Select Case iID
                Case 0 : cgNodeFill(i) = Color.Black
                Case 1 : cgNodeFill(i) = Color.Blue
                Case 2 : cgNodeFill(i) = Color.Red
                Case 3 : cgNodeFill(i) = Color.Yellow
                Case 4 : cgNodeFill(i) = Color.Green
                Case 5 : cgNodeFill(i) = Color.Orange
                Case 6 : cgNodeFill(i) = Color.Indigo
                Case 7 : cgNodeFill(i) = Color.Violet
                Case 8 : cgNodeFill(i) = Color.White
                Case 9 : cgNodeFill(i) = Color.LightGray
                Case 10 : cgNodeFill(i) = Color.Brown
                Case 11 : cgNodeFill(i) = Color.Aquamarine
                Case 12 : cgNodeFill(i) = Color.Pink
                Case 13 : cgNodeFill(i) = Color.Tan
                Case 14 : cgNodeFill(i) = Color.Crimson
                Case 15 : cgNodeFill(i) = Color.DarkGray
                Case 16 : cgNodeFill(i) = Color.DarkOrchid
                Case 17 : cgNodeFill(i) = Color.DarkTurquoise
                Case 18 : cgNodeFill(i) = Color.DarkViolet
                Case 19 : cgNodeFill(i) = Color.DeepPink
                Case 20 : cgNodeFill(i) = Color.DarkSlateBlue
                Case 21 : cgNodeFill(i) = Color.DarkRed
                Case 22 : cgNodeFill(i) = Color.DarkMagenta
                Case 23 : cgNodeFill(i) = Color.DarkSalmon
                Case 24 : cgNodeFill(i) = Color.DarkSeaGreen
                Case 25 : cgNodeFill(i) = Color.Lavender
                Case 26 : cgNodeFill(i) = Color.LightBlue
                Case 27 : cgNodeFill(i) = Color.LightCoral
                Case 28 : cgNodeFill(i) = Color.LightCyan
                Case 29 : cgNodeFill(i) = Color.LightGoldenrodYellow
                Case 30 : cgNodeFill(i) = Color.Beige
                Case 31 : cgNodeFill(i) = Color.LightGreen
                Case 32 : cgNodeFill(i) = Color.LightPink
                Case 33 : cgNodeFill(i) = Color.LightSalmon
                Case 34 : cgNodeFill(i) = Color.LightSeaGreen
                Case 35 : cgNodeFill(i) = Color.LightSkyBlue
                Case 36 : cgNodeFill(i) = Color.LightSlateGray
                Case 37 : cgNodeFill(i) = Color.LightSteelBlue
                Case 38 : cgNodeFill(i) = Color.LightYellow
                Case 39 : cgNodeFill(i) = Color.BurlyWood
                Case Else
                    cgNodeFill(i) = Color.Black
            End Select
        Next i

    End Sub

    ''' <summary>
    ''' Only shape ID 1 becomes a square; every other ID, including 0 and 2, becomes a circle.
    ''' </summary>
    Private Sub ShapeNodes(ByRef iShapeID() As Integer, ByVal iShapeCount As Integer)

        Dim i As Integer

        If iShapeCount > 2 Then
            MsgBox("Sorry, too many shapes! Some shapes will be switched to circle")
        End If

        For i = 1 To igNodeCount

            Select Case iShapeID(i)
                Case 1 : sgNodeShape(i) = "Square"
                Case Else
                    sgNodeShape(i) = "Circle"
            End Select

        Next i

    End Sub

    ''' <summary>
    ''' Arrows are treated as unweighted: each gets value 1 before conversion. Isolated nodes are
    ''' left out of the matrix, bConnected records which nodes were kept, and iClusteredNodeCount
    ''' gives the matrix order. The matrix is made symmetric so direction is ignored before the
    ''' community split. The progress bar runs 0 to 3 and Application.DoEvents lets it repaint
    ''' between the stages.
    ''' </summary>
    Public Sub NewmanPartition(ByRef iMaxSeparations As Integer, ByVal fMinEigenvalue As Double)

        Dim MatrixOne(,) As Integer
        Dim CommunityID() As Integer
        Dim ArrowValue() As Integer
        Dim bConnected() As Boolean
        Dim iCommunityCount As Integer
        Dim i As Integer
        Dim iClusteredNodeCount As Integer
        Dim iMatrixOrder As Integer
        Dim CommunityIDNoGaps() As Integer

        ReDim CommunityID(igNodeCount)
        ReDim ArrowValue(igArrowCount)
        For i = 1 To igArrowCount
            ArrowValue(i) = 1
        Next i
        ReDim bConnected(igNodeCount)

        prgProgress.Visible = True
        prgProgress.Maximum = 3
        prgProgress.Value = 0
        Application.DoEvents()
        'important: this will not output nodes that are isolates!
        Call GSAE.ConvertLinkListToMatrixIgnoringIsolatedNodes(igArrowSource, igArrowTarget, ArrowValue, igArrowCount, igNodeCount, bConnected, MatrixOne, iClusteredNodeCount)
        ' Community IDs come back indexed by matrix row, not node number, so they are held here
        ' and mapped back afterwards.
        ReDim CommunityIDNoGaps(iClusteredNodeCount)

        prgProgress.Maximum = 3
        prgProgress.Value = 1
        Application.DoEvents()
        Call GSAE.MakeSymmetricMatrix(MatrixOne, iClusteredNodeCount)

        prgProgress.Maximum = 3
        prgProgress.Value = 2
        Application.DoEvents()
        If igNodeCount > 0 Then
            Call GSAE.MakeNewmanCommunities(MatrixOne, iClusteredNodeCount, 0.0001, 1000, fMinEigenvalue, iMaxSeparations, CommunityIDNoGaps, iCommunityCount)
            prgProgress.Maximum = 3
            prgProgress.Value = 3
            Application.DoEvents()
            ' Kept nodes fill matrix rows in ascending node order, so a running counter recovers
            ' each node's row. For example, with node 2 isolated among nodes 1 to 4, node 1 is row
            ' 1, node 3 row 2 and node 4 row 3, while node 2 gets ID 0.
            iMatrixOrder = 0
            For i = 1 To igNodeCount
                If bConnected(i) = True Then
                    iMatrixOrder += 1
                    CommunityID(i) = CommunityIDNoGaps(iMatrixOrder)
                Else
                    CommunityID(i) = 0
                End If
            Next i
            ' ID 0 yields a black fill with a black border in ColourNodes, so isolated nodes are
            ' drawn in black.
            Call ColourNodes(CommunityID, iCommunityCount)
        End If
        prgProgress.Maximum = 0
        prgProgress.Value = 0
        prgProgress.Visible = False

        Me.Invalidate()

    End Sub

    Private Sub mnuNewman2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewman2.Click

        ' The menu entries pass separation limits 1, 2 and 3 with the same small eigenvalue
        ' threshold.
        Call NewmanPartition(1, 0.0001)

    End Sub

    Private Sub mnuNewman4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewman4.Click

        Call NewmanPartition(2, 0.0001)

    End Sub

    Private Sub mnuNewman8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewman8.Click

        Call NewmanPartition(3, 0.0001)

    End Sub

    Private Sub mnuNewmanN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewmanN.Click

        Dim iGroupCount As Integer

        ' The prompt asks for a power of two and the number is passed on as the separation limit;
        ' text that Val cannot read gives 0.
        iGroupCount = CInt(Val(InputBox("Enter the power of 2 for the target number of communities (e.g., enter 4 to get 2^4=16 communities", , "4")))
        Call NewmanPartition(iGroupCount, 0.0001)

    End Sub

    Private Sub mnuNewmanMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewmanMax.Click

        ' The node count is passed as the separation limit, so the limit is as high as the number
        ' of nodes.
        Call NewmanPartition(igNodeCount, 0.0001)

    End Sub

    Private Sub mnuNewmanThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewmanThreshold.Click

        Dim fMinEigenvalue As Double

        ' Same node-count limit, but the eigenvalue threshold comes from the user; text Val cannot
        ' read gives 0.
        fMinEigenvalue = Val(InputBox("Enter the minimum threshold >0 for community formation (eigenvalue)", , "2"))
        Call NewmanPartition(igNodeCount, fMinEigenvalue)

    End Sub

    Private Sub mnuSaveAsSocSciBotNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsSocSciBotNetwork.Click

        Dim bSaveInformationalNodes As Boolean

        sfdSave.Title = "Enter Web Network file name to save"
        sfdSave.Filter = "Web Network (*.web)|*.web"
        ' Cancelling the dialog or leaving the name empty saves nothing.
        If sfdSave.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            If sfdSave.FileName <> "" Then
                bSaveInformationalNodes = False
                ' Informational nodes are written only when any exist, and the arrow-drawing menu
                ' setting is passed along with the node and arrow arrays.
                If igInformationalNodes > 0 Then bSaveInformationalNodes = True
                Call SaveMatrixAsPajekFileF(sfdSave.FileName, sgNodeName, igNodeX, igNodeY, fgNodeSize, cgNodeFill, cgNodeBoundary, sgNodeShape, igNodeCount, igArrowSource, igArrowTarget, fgArrowWidth, igArrowCount, mnuDrawArrowsOnLines.Checked, True, bSaveInformationalNodes)
            End If
        End If

    End Sub

    Private Sub mnuChangeNodeShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeNodeShape.Click

        Dim sNewShape As String
        Dim i As Integer

        sNewShape = InputBox("Enter the name of a shape to change the settings to (either Square or Circle)", , "Square")
        ' An empty reply, which InputBox also returns on Cancel, changes nothing. Otherwise a
        ' first letter of s or S gives Square and any other text gives Circle.
        If sNewShape <> "" Then
            If sNewShape.Substring(0, 1).ToLower = "s" Then
                sNewShape = "Square"
            Else
                sNewShape = "Circle"
            End If
            ' The loop runs past igNodeCount so that selected informational nodes are reshaped
            ' too.
            For i = 1 To igNodeCount + igInformationalNodes
                If bgNodeSelected(i) Then
                    sgNodeShape(i) = sNewShape
                End If
            Next i
            Me.Invalidate()
        End If

    End Sub

    Private Sub mnuVisitWebPageOfOneSelectedNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVisitWebPageOfOneSelectedNode.Click

        Dim i As Integer
        Dim iDotPosition As Integer
        Dim sURL As String

        ' Only the first selected regular node is used; Exit For follows both the direct visit and
        ' the search.
        For i = 1 To igNodeCount
            If bgNodeSelected(i) Then
                sURL = s_NodeURLOnly(i)
                iDotPosition = sURL.IndexOf(".")
                If iDotPosition >= 0 Then
                    If iDotPosition < sURL.Length - 1 Then
                        If sURL.Substring(iDotPosition + 1, 1) <> " " Then
                            If sURL.IndexOf("http://www") = 0 Then
                            ElseIf iDotPosition = 0 Then
                                sURL = "http://www" & sURL
                            Else
                                sURL = "http://" & sURL
                            End If
                            zPARSEURL.OpenPageInBrowser(sURL)
                            Exit For
                        End If
                    End If
                End If
                ' Reached when there is no dot, the dot is the last character, or a space follows
                ' it; the node text is escaped and sent as a web search query instead.
                zPARSEURL.OpenPageInBrowser("http://www.google.co.uk/search?sourceid=navclient&ie=UTF-8&rls=HPEA,HPEA:2006-31,HPEA:en&q=" & Uri.EscapeDataString(sURL))
                Exit For
            End If
        Next i

    End Sub

    Private Sub mnuAddNewNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddNewNode.Click

        Dim i As Integer
        Dim j As Integer
        Dim z As Integer
        Dim p As Integer
        Dim l As Integer
        Dim t As Integer

        ' Capacity counts informational nodes too, since they share the same arrays.
        If igNodeCount + igInformationalNodes >= MAX_NODES Then
            MsgBox("Sorry, no room for more nodes")
            Exit Sub
        End If

        If igInformationalNodes > 0 Then
            ' Informational nodes sit just after the regular ones, so each is moved up one slot,
            ' working from the top down so no entry is overwritten before it has been copied. This
            ' frees index igNodeCount + 1 for the new regular node.
            For j = igNodeCount + igInformationalNodes To igNodeCount + 1 Step -1
                sgNodeName(j + 1) = sgNodeName(j)
                igNodeX(j + 1) = igNodeX(j)
                igNodeY(j + 1) = igNodeY(j)
                fgNodeSize(j + 1) = fgNodeSize(j)
                cgNodeFill(j + 1) = cgNodeFill(j)
                igNodeBorderWidth(j + 1) = igNodeBorderWidth(j)
                cgNodeBoundary(j + 1) = cgNodeBoundary(j)
            Next j
        End If

        z = igNodeCount + 1
        ' A new node copies the style of the last regular node and is placed 10 pixels right of
        ' and below it. The very first node gets a random position within the screen bounds from
        ' GetScreenDimensions, plus default size, colours and border.
        If z > 1 Then
            igNodeX(z) = igNodeX(z - 1) + 10
            igNodeY(z) = igNodeY(z - 1) + 10
            fgNodeSize(z) = fgNodeSize(z - 1)
            cgNodeFill(z) = cgNodeFill(z - 1)
            igNodeBorderWidth(z) = igNodeBorderWidth(z - 1)
            cgNodeBoundary(z) = cgNodeBoundary(z - 1)
        Else
            Call GetScreenDimensions(i, l, p, t, False)
            igNodeX(z) = CInt(i + (p - i) * Rnd())
            igNodeY(z) = CInt(l + (t - l) * Rnd())
            fgNodeSize(z) = 20.0
            cgNodeFill(z) = Color.Red
            igNodeBorderWidth(z) = 1
            cgNodeBoundary(z) = Color.Black
        End If
        sgNodeName(z) = InputBox("Enter name of new node", , "New node")
        ' The count is raised only after the slot is filled, so the new node joins the regular
        ' range last.
        igNodeCount = z

        Call ShowGraphInfo()

        Me.Invalidate()

    End Sub

    Private Sub AddNewNode_old()

        'this functions updated, not used
        Dim i As Integer
        Dim l As Integer
        Dim t As Integer
        Dim p As Integer

        If igNodeCount >= MAX_NODES Then
            MsgBox("Sorry, no room for more nodes")
            Exit Sub
        End If
        igNodeCount += 1
        If igNodeCount > 1 Then
            igNodeX(igNodeCount) = igNodeX(igNodeCount - 1) + 10
            igNodeY(igNodeCount) = igNodeY(igNodeCount - 1) + 10
            fgNodeSize(igNodeCount) = fgNodeSize(igNodeCount - 1)
            cgNodeFill(igNodeCount) = cgNodeFill(igNodeCount - 1)
        Else
            Call GetScreenDimensions(i, l, p, t, False)
            igNodeX(igNodeCount) = CInt(i + (p - i) * Rnd())
            igNodeY(igNodeCount) = CInt(i + (t - l) * Rnd())
            fgNodeSize(igNodeCount) = 20.0
            cgNodeFill(igNodeCount) = Color.Red
        End If
        sgNodeName(igNodeCount) = InputBox("Enter name of new node", , "New node")
        Me.Invalidate()

    End Sub

    Private Sub mnuAddNewArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddNewArrow.Click

        If igArrowCount >= MAX_ARROWS Then
            MsgBox("Sorry, no room for more arrows")
            Exit Sub
        End If
        ' The count is raised first so the replies can be written straight into the next slot.
        ' Each failed check lowers it again, leaving the arrow list unchanged.
        igArrowCount += 1
        igArrowSource(igArrowCount) = CInt(Val(InputBox("Enter number of source node", , "1")))
        ' Only regular nodes 1 to igNodeCount are valid ends; a reply Val cannot read gives 0 and
        ' is rejected.
        If igArrowSource(igArrowCount) < 1 Or igArrowSource(igArrowCount) > igNodeCount Then
            MsgBox("Sorry, node number out of range")
            igArrowCount -= 1
            Exit Sub
        End If
        igArrowTarget(igArrowCount) = CInt(Val(InputBox("Enter number of target node", , "2")))
        If igArrowTarget(igArrowCount) < 1 Or igArrowTarget(igArrowCount) > igNodeCount Then
            MsgBox("Sorry, node number out of range")
            igArrowCount -= 1
            Exit Sub
        End If
        fgArrowWidth(igArrowCount) = Val(InputBox("Enter width of arrow", , "10"))
        ' Only negative widths are rejected, so a width of 0 is accepted.
        If fgArrowWidth(igArrowCount) < 0 Then
            MsgBox("Sorry, arrow width must be positive")
            igArrowCount -= 1
            Exit Sub
        End If

        Call ShowGraphInfo()

        Me.Invalidate()

    End Sub

    Private Sub mnuRenameNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameNode.Click

        Dim i As Integer

        ' Only the first selected node is renamed. Str(i) puts a leading space before a positive
        ' number, so the prompt reads "node 5". Cancelling returns an empty string, which becomes
        ' the name.
        For i = 1 To igNodeCount + igInformationalNodes
            If bgNodeSelected(i) Then
                sgNodeName(i) = InputBox("Enter new name for node" & Str(i), , sgNodeName(i))
                Me.Invalidate()
                Exit For
            End If
        Next i

    End Sub

    Private Sub mnuChangeSizesOfSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeSizesOfSelectedNodes.Click

        Dim fNewSize As Single
        Dim i As Integer

        ' Any negative value, such as the default -1, cancels; 0 is accepted as a size.
        ' Informational nodes are included.
        fNewSize = Val(InputBox("Enter new size for ALL selected nodes, or -1 to cancel", , "-1"))
        If fNewSize >= 0 Then
            For i = 1 To igNodeCount + igInformationalNodes
                If bgNodeSelected(i) Then
                    fgNodeSize(i) = fNewSize
                End If
            Next i
            Me.Invalidate()
        End If

    End Sub

    Private Sub mnuRemoveArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveArrow.Click

        Dim iSourceNode As Integer
        Dim iTargetNode As Integer
        Dim i As Integer
        Dim bSelected() As Boolean
        Dim iSelectedCount As Integer

        ' One flag per arrow, indexed like the arrow arrays, marks what RemoveSelectedArrows
        ' should delete.
        ReDim bSelected(igArrowCount)

        iSourceNode = CInt(Val(InputBox("Enter number of source node", , "1")))
        If iSourceNode < 1 Or iSourceNode > igNodeCount Then
            MsgBox("Sorry, node number out of range")
            Exit Sub
        End If
        iTargetNode = CInt(Val(InputBox("Enter number of target node", , "2")))
        If iTargetNode < 1 Or iTargetNode > igNodeCount Then
            MsgBox("Sorry, node number out of range")
            Exit Sub
        End If
        ' Every arrow matching the pair in this direction is flagged, so duplicates are all
        ' removed; the reverse arrow b to a is kept.
        For i = 1 To igArrowCount
            If igArrowSource(i) = iSourceNode AndAlso igArrowTarget(i) = iTargetNode Then
                bSelected(i) = True
                iSelectedCount += 1
            End If
        Next i
        If iSelectedCount > 0 Then
            Call RemoveSelectedArrows(bSelected)

            Call ShowGraphInfo()

            Me.Invalidate()
        Else
            MsgBox("Sorry, could not find arrow to delete.")
        End If

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click

        ' The version shown is the major and minor parts of the running assembly's file version.
        MsgBox("Webometric Analyst Network is a graph drawing package designed for Web networks." & vbNewLine & "It is part of the SocSciBot and Webometric Analyst suite of software created by Renvevik Dalrito" & vbNewLine & System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & " Version " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMinorPart)

    End Sub

    Private Sub mnuHelpQuick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpQuick.Click

        MsgBox("**Node editing** is mainly via the right-click context menus." & vbNewLine _
               & vbNewLine _
               & "For right-click context menus, first select one or more nodes by left clicking on one or clicking and dragging across several (creating an invisible rectangle of selected nodes). Selected nodes will then be highlighted in green." & vbNewLine _
               & vbNewLine _
               & "Next right-click anywhere and select an option from the right-click menu" & vbNewLine _
               & vbNewLine _
               & "To unselect nodes, left-click anywhere." & vbNewLine _
               & vbNewLine _
               & vbNewLine _
               & vbNewLine _
               & "Individual nodes can also be dragged around; Move selected nodes with the arrow keys only. Arrows cannot be edited.")

    End Sub

    Private Sub mnuChangeBorderColours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeBorderColours.Click

        Dim i As Integer

        ' The chosen colour goes to the border of every selected node, informational ones
        ' included.
        cdgColor.AnyColor = False
        If cdgColor.ShowDialog = DialogResult.OK Then
            For i = 1 To igNodeCount + igInformationalNodes
                If bgNodeSelected(i) Then
                    cgNodeBoundary(i) = cdgColor.Color
                End If
            Next i
            Me.Invalidate()
        End If

    End Sub

    Private Sub mnuChangeBorderWidthOfSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeBorderWidthOfSelectedNodes.Click

        Dim iNewSize As Integer
        Dim i As Integer

        ' CInt rounds the reply to a whole width; a negative value cancels. Unlike the size
        ' command, this loop covers only regular nodes.
        iNewSize = CInt(Val(InputBox("Enter new border size for ALL selected nodes, or -1 to cancel (note: 1 is the standard size, don't try more than 5!", , "-1")))
        If iNewSize >= 0 Then
            For i = 1 To igNodeCount
                If bgNodeSelected(i) Then
                    igNodeBorderWidth(i) = iNewSize
                End If
            Next i
            Me.Invalidate()
        End If

    End Sub

    Private Sub mnuColourAllNodesMatchingText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColourAllNodesMatchingText.Click

        Dim sText As String
        Dim i As Integer

        sText = InputBox("Enter the text - all nodes with descriptions containing this will be coloured the same", , "")
        If sText <> "" Then
            cdgColor.AnyColor = False
            If cdgColor.ShowDialog = DialogResult.OK Then
                For i = 1 To igNodeCount
                    ' The match is case-sensitive and can fall anywhere in the name. Only the fill
                    ' of regular nodes changes; borders and informational nodes are left as they
                    ' are.
                    If sgNodeName(i).IndexOf(sText) >= 0 Then
                        cgNodeFill(i) = cdgColor.Color
                    End If
                Next i
                Me.Invalidate()
            End If
        End If

    End Sub

End Class
