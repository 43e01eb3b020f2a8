Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class Network
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the caller's 1-based arrays from a Pajek file. The node arrays must hold at least
    ''' iNodeCount + 1 entries and the arrow arrays MAX_ARROWS + 1, because index 0 is never
    ''' written. iArrowCount restarts at 0, so any earlier links are replaced.
    ''' </summary>
    Private Sub LoadNetworkFromPajekFileF(ByRef sFileName As String, ByRef sNodeName() As String, ByRef iNodeX() As Integer, ByRef iNodeY() As Integer, ByRef fNodeSize() As Single, ByRef cNodeFill() As Color, ByRef cNodeBoundary() As Color, ByRef sNodeShape() As String, ByRef iNodeCount As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByRef cArrowColor() As Color, ByRef iArrowCount As Integer, ByRef bArrows As Boolean, ByRef bUseTitle As Boolean, ByRef iInformationalNodes As Integer, ByVal bLoadWebNetwork As Boolean, Optional ByVal bLoadDrawingInfo As Boolean = True)

        'loads pajek (*.net) matrix file
        Dim iSingleIndex As Integer
        Dim sPajek As String, sVertices As String
        Dim iThisNodeNumber As Integer, iThisColumnNumber As Integer
        Dim iSourceIndex As Integer, iTargetIndex As Integer, fNetworkEdgeWeight As Single
        Dim srPajekFile As StreamReader
        On Error GoTo LoadNetworkFromPajekFileFError

        ' Static keeps the user's "don't show again" answer between calls.
        Static bShowExcelWarning As Boolean = True

        iInformationalNodes = 0
        bUseTitle = False
        Call ShowNodeInfoAllNodes()

        Dim iMinX As Integer, iMaxX As Integer, iMinY As Integer, iMaxY As Integer, iDiffX As Integer, iDiffY As Integer

        ' The screen bounds are only needed to scale x and y. When this is False they stay 0 and
        ' positions are left untouched.
        If bLoadDrawingInfo Then
            Call GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)
            iDiffX = iMaxX - iMinX
            iDiffY = iMaxY - iMinY
        End If

        srPajekFile = New StreamReader(sFileName)

        sPajek = srPajekFile.ReadLine()

        If sPajek Is Nothing Then
            MsgBox("This Pajek Matrix seems to be empty, sorry!")
            srPajekFile.Close()
            Exit Sub
        End If

        iArrowCount = 0
        If InStr(sPajek, "*Vertices") > 0 Then

            'file starts with *Vertices, and therefore is a Pajek format network file

            'start by finding how many nodes there are in the network, a number which follows the word '*Vertices'
            iNodeCount = Val(Mid(sPajek, 11))

            ' Val reads from character 11, just past "*Vertices ", so "*Vertices 25" gives 25.
            ' Checking against MAX_NODES here, before any array is written, stops out-of-range
            ' writes.
            If iNodeCount > MAX_NODES Then
                MsgBox("Sorry, the maximum number of nodes is:" & Str(MAX_NODES))
                srPajekFile.Close()
                Exit Sub
            End If

            ' A header with no number also gives 0 through Val. The warning can be turned off for
            ' the rest of the form's life.
            If iNodeCount = 0 Then
                If bShowExcelWarning Then
                    If MsgBox("Sorry, no nodes in Pajek network." & vbNewLine & sFileName & vbNewLine & "Show this message again?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        bShowExcelWarning = False
                    End If
                End If
                srPajekFile.Close()
                Exit Sub
            End If

            'next show names of all the points in the network
            sPajek = srPajekFile.ReadLine()

            'next line will give the list of nodes with the *Vertices specifier, next follows a list of lines of position data
            Do Until sPajek Is Nothing

                'read to end of line to pick up the pajek label or continuation of vertex definition lines
                'Pajek's label is between two inverted commas: " 
                ' the label starts just after the first inverted comma and ends the character before the next comma
                'this code means that it is not possible to have an inverted comma in a Pajek node label, but perhaps it is never used anyway
                If InStr(sPajek, "*Arcs") >= 1 Then
                    Exit Do
                End If

                If InStr(sPajek, "*Edges") >= 1 Then
                    Exit Do
                End If

                If InStr(sPajek, "*Matrix") >= 1 Then
                    Exit Do
                End If

                ' Lines of two characters or fewer, such as blank lines, are skipped.
                If Len(sPajek) > 2 Then

                    'if there is data in this line

                    iSingleIndex = 1
                    iThisColumnNumber = 0

                    'get node number
                    iThisNodeNumber = Val(s_GetNextEntityInLine(sPajek, iSingleIndex))

                    ' The node number in the file is used directly as the array index. This makes
                    ' the order of lines irrelevant, and a repeated number overwrites the earlier
                    ' node.
                    If iThisNodeNumber < 1 OrElse iThisNodeNumber > iNodeCount Then
                        MsgBox("Sorry, node number out of range in line: " & sPajek & vbNewLine & sFileName)
                        srPajekFile.Close()
                        Exit Sub
                    End If

                    'if bLoadDrawingInfo is true, set other node properties as specified by Pajek
                    If bLoadDrawingInfo Then
                        ' Defaults are set before the tokens are read, so a line without ic or bc
                        ' still gets red fill and a black border.
                        cNodeFill(iThisNodeNumber) = Color.Red
                        cNodeBoundary(iThisNodeNumber) = Color.Black
                        igNodeBorderWidth(iThisNodeNumber) = 1
                        bgPinNode(iThisNodeNumber) = False
                    End If

                    'don't use 3 for the size as this is not that big!
                    fNodeSize(iThisNodeNumber) = 10

                    'get node name
                    sNodeName(iThisNodeNumber) = s_GetNextEntityInLine(sPajek, iSingleIndex)

                    ' May strip the [TITLE] or [KEY] prefix from the stored name in place and add
                    ' 1 to iInformationalNodes.
                    Call CheckIfNodeIsKeyEntry(sNodeName(iThisNodeNumber), iInformationalNodes, bUseTitle)

                    'get other entities in line
                    While iSingleIndex < Len(sPajek)
                        sVertices = s_GetNextEntityInLine(sPajek, iSingleIndex)
                        Select Case sVertices
                            Case "box"
                                If bLoadDrawingInfo Then sNodeShape(iThisNodeNumber) = "Square"
                            Case "ellipse"
                                If bLoadDrawingInfo Then sNodeShape(iThisNodeNumber) = "Circle"
                            Case "bc"
                                If bLoadDrawingInfo Then
                                    sVertices = s_GetNextEntityInLine(sPajek, iSingleIndex)
                                    cNodeBoundary(iThisNodeNumber) = c_GetColorFromNameOrHex(sVertices)
                                End If
                            Case "ic"
                                If bLoadDrawingInfo Then
                                    sVertices = s_GetNextEntityInLine(sPajek, iSingleIndex)
                                    cNodeFill(iThisNodeNumber) = c_GetColorFromNameOrHex(sVertices)
                                End If
                            ' Both keywords set the same size, so the later one on the line wins.
                            Case "x_fact", "y_fact"
                                sVertices = s_GetNextEntityInLine(sPajek, iSingleIndex)
                                fNodeSize(iThisNodeNumber) = Val(sVertices)
                            Case "x"
                                If bLoadDrawingInfo Then
                                    sVertices = s_GetNextEntityInLine(sPajek, iSingleIndex)
                                    ' x is a fraction of the drawing area, the reverse of what the
                                    ' saver writes. With iMinX 10, iMaxX 810 and x 0.25, the node
                                    ' goes to 10 + 800 * 0.25 = 210, rounded to an Integer.
                                    iNodeX(iThisNodeNumber) = iMinX + iDiffX * Val(sVertices)
                                End If
                            Case "y"
                                If bLoadDrawingInfo Then
                                    sVertices = s_GetNextEntityInLine(sPajek, iSingleIndex)
                                    iNodeY(iThisNodeNumber) = iMinY + iDiffY * Val(sVertices)
                                End If
                            ' The z value is consumed so it is not taken as a bare column number.
                            Case "z"
                                ' not using z for now
                                If bLoadDrawingInfo Then
                                    sVertices = s_GetNextEntityInLine(sPajek, iSingleIndex)
                                End If
                            Case Else
                                If bLoadDrawingInfo Then
                                    ' Bare numbers count as x, then y, then z by position, and
                                    ' only bare numbers advance the column. A minus sign makes
                                    ' b_IsNumberString fail, so a negative coordinate triggers the
                                    ' unknown-command prompt.
                                    If b_IsNumberString(sVertices) Then
                                        Select Case iThisColumnNumber
                                            Case 0
                                                iNodeX(iThisNodeNumber) = iMinX + iDiffX * Val(sVertices)
                                            Case 1
                                                iNodeY(iThisNodeNumber) = iMinY + iDiffY * Val(sVertices)
                                            Case 2
                                            Case Else
                                                ' Answering No skips this token and carries on with
                                                ' the rest of the line.
                                                If MsgBox("Unknown command in line: " & sPajek & vbNewLine & "Do you wish to give up?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                                    srPajekFile.Close()
                                                    Exit Sub
                                                End If
                                        End Select
                                        iThisColumnNumber = iThisColumnNumber + 1
                                    Else
                                        If MsgBox("Unknown command in line: " & sPajek & vbNewLine & "Do you wish to give up?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                            srPajekFile.Close()
                                            Exit Sub
                                        End If
                                    End If
                                End If
                        End Select
                    End While

                End If

                sPajek = srPajekFile.ReadLine()

            Loop

            ' Title and key nodes still sit in the arrays but are taken out of the count. The
            ' saver writes them back after the last regular node, at index iNodeCount + 1 and up.
            iNodeCount = iNodeCount - iInformationalNodes

            'edges specifier is sometimes used instead of arcs
            If Not sPajek.IndexOf("*Edges") < 0 Then
                bArrows = False
            Else
                bArrows = True
            End If

            ' Any other section, including *Matrix, is read as a matrix.
            If InStr(sPajek, "*Arcs") > 0 Or InStr(sPajek, "*Edges") > 0 Then

                'Now pick up the arcs join information, including the 'iArrowSource(iArrowCount)of the arc
                'as well as the width given in the *Edges part of a Pajek file
                sPajek = srPajekFile.ReadLine()

                Dim i As Integer

                Do Until sPajek Is Nothing

                    Dim sLine As String()
                    sLine = Split(Trim(sPajek))

                    ' Split with no separator splits on single spaces. Only lines giving two or
                    ' more pieces (a source and a target) are read, and the empty pieces from
                    ' repeated spaces are skipped below.
                    If UBound(sLine) > 0 Then

                        i = 0
                        iSourceIndex = 0
                        iTargetIndex = 0
                        fNetworkEdgeWeight = 0

                        ' Scanning stops at the first non-zero third value, so zero values do not
                        ' count as a weight. For "1 2 0 3" the weight becomes 3.
                        Do While i <= UBound(sLine) AndAlso fNetworkEdgeWeight = 0

                            If sLine(i) <> "" Then
                                If iSourceIndex = 0 Then
                                    iSourceIndex = Val(sLine(i))
                                Else
                                    If iTargetIndex = 0 Then
                                        iTargetIndex = Val(sLine(i))
                                    Else
                                        'now the current line is only parsed for one value after two nodes
                                        '- the value is taken to be the arrow width!
                                        If fNetworkEdgeWeight = 0 Then
                                            fNetworkEdgeWeight = Val(sLine(i))
                                        End If
                                    End If
                                End If
                            End If
                            i = i + 1
                        Loop

                        iArrowCount = iArrowCount + 1

                        ' The limit is checked before writing, and the count is stepped back so it
                        ' matches the links actually stored.
                        If iArrowCount > MAX_ARROWS Then
                            MsgBox("Sorry, too many arrows loaded, aborting load mid way through: " & iArrowCount & "." & vbNewLine & sFileName)
                            srPajekFile.Close()
                            iArrowCount = iArrowCount - 1
                            Exit Sub
                        End If

                        'if no edge width was found, assume 1
                        If fNetworkEdgeWeight = 0 Then
                            fNetworkEdgeWeight = 1
                        End If

                        ' This only warns, and the link is still stored with the zero index.
                        If iSourceIndex = 0 Or iTargetIndex = 0 Then
                            MsgBox("Error! Zero source or target node for arrow! " & vbNewLine & sPajek & vbNewLine & sFileName)
                        End If

                        iArrowSource(iArrowCount) = iSourceIndex
                        iArrowTarget(iArrowCount) = iTargetIndex

                        fArrowWidth(iArrowCount) = fNetworkEdgeWeight

                        If bLoadDrawingInfo Then
                            cArrowColor(iArrowCount) = cgDefaultArrowColour
                        End If

                    End If

                    'if data line existed, read to next line in file, or exit because all data collected if at end of file
                    sPajek = srPajekFile.ReadLine()

                Loop

            Else

                'Pajek '*Matrix' style file
                sPajek = srPajekFile.ReadLine()

                Dim sLine As String()

                Do Until sPajek Is Nothing

                    ' A single tab anywhere makes the whole line tab-separated.
                    If InStr(sPajek, vbTab) > 0 Then
                        sLine = Split(sPajek, vbTab)
                    Else
                        sLine = Split(sPajek, " ")
                    End If

                    ' Rows with only one piece are skipped and do not advance the row number,
                    ' which serves as the source node.
                    If UBound(sLine) > 0 Then
                        iSourceIndex = iSourceIndex + 1
                        For iTargetIndex = 0 To UBound(sLine)
                            fNetworkEdgeWeight = Val(sLine(iTargetIndex))
                            ' Only non-zero cells become links, and the cell value is the link
                            ' width. Empty pieces from doubled separators give 0 but still take up
                            ' a column.
                            If fNetworkEdgeWeight <> 0 Then
                                iArrowCount = iArrowCount + 1
                                If iArrowCount > MAX_ARROWS Then
                                    MsgBox("Sorry, too many arrows loaded, aborting load mid way through: " & iArrowCount & "." & vbNewLine & sFileName)
                                    srPajekFile.Close()
                                    iArrowCount = iArrowCount - 1
                                    Exit Sub
                                End If
                                iArrowSource(iArrowCount) = iSourceIndex
                                ' A row written with a leading separator has its first column at
                                ' piece 1, otherwise at piece 0
                                If sLine(0) = "" Then
                                    iArrowTarget(iArrowCount) = iTargetIndex
                                Else
                                    iArrowTarget(iArrowCount) = iTargetIndex + 1
                                End If
                                fArrowWidth(iArrowCount) = fNetworkEdgeWeight
                                If bLoadDrawingInfo Then
                                    cArrowColor(iArrowCount) = cgDefaultArrowColour
                                End If
                            End If
                        Next
                    End If

                    'if data line existed, read to next line in file, or exit because all data collected if at end of file
                    sPajek = srPajekFile.ReadLine()

                Loop

            End If
        Else
            MsgBox("Cannot process this type of Pajek Matrix or file error, sorry!")
        End If

        srPajekFile.Close()

        Exit Sub
LoadNetworkFromPajekFileFError:
        ' After the message, execution continues with the statement after the one that failed.
        MsgBox("Pajek file empty or network too large?", MsgBoxStyle.OkOnly, Err.Description)
        Resume Next
        srPajekFile.Close()

    End Sub

    Private Sub CheckIfNodeIsKeyEntry(ByRef sNodeName As String, ByRef iInformationalNodes As Integer, ByRef bUseTitle As Boolean)

        If sNodeName = "" Then
            Exit Sub
        End If

        ' The prefix only counts at the very start of the name and is matched case-sensitively.
        ' Substring removes exactly the prefix, which is 7 characters for [TITLE] and 5 for [KEY].
        If sNodeName.IndexOf("[TITLE]") = 0 Then
            bUseTitle = True
            iInformationalNodes = iInformationalNodes + 1
            sNodeName = sNodeName.Substring(7)
        ElseIf sNodeName.IndexOf("[KEY]") = 0 Then
            iInformationalNodes = iInformationalNodes + 1
            sNodeName = sNodeName.Substring(5)
        End If

    End Sub

    ''' <summary>
    ''' A known colour name is used as it is. Anything else is read as a hexadecimal ARGB value
    ''' whose top byte is alpha, so "FFFF0000" is opaque red while "FF0000" has alpha 0. Text that
    ''' parses as neither shows a message and gives white.
    ''' </summary>
    Public Function c_GetColorFromNameOrHex(ByRef sColorName As String) As Color

        Try
            Dim cColor As Color = Color.FromName(sColorName)
            If cColor.IsKnownColor = False Then
                Dim iColorCode As Integer = Convert.ToInt32(sColorName, 16)
                cColor = Color.FromArgb(iColorCode)
            End If
            Return cColor
        Catch ex As Exception
            MsgBox("Problem reading colour: " & sColorName & vbNewLine & ex.Message, MsgBoxStyle.Exclamation)
            Return Color.White
        End Try

    End Function

    ''' <summary>
    ''' Accepts digits, points and spaces anywhere. This means "1.2.3" and the empty string pass,
    ''' while "-1" and "1e3" fail.
    ''' </summary>
    Private Function b_IsNumberString(ByRef sText As String) As Boolean

        'true if and only if the string is a number - rather limiting - works in a narrow set of cases
        'just for the matrix dataset at the moment

        Dim i As Integer, sCharacter As String

        For i = 0 To sText.Length - 1
            sCharacter = sText.Substring(i, 1)
            If (sCharacter < "0" OrElse sCharacter > "9") AndAlso sCharacter <> "." Then
                'support for points
                If sCharacter <> " " Then
                    Return False
                End If
            End If
        Next i

        'string only contains numbers
        Return True

    End Function

    Private Function s_GetNextEntityInLine(ByRef sLine As String, ByRef iCharPos As Integer) As String

        'returns the next chunk of substantive data - quoted or unquoted - from a line, starting at the character
        'given by iCharPos, which is updated to reflect the position of the character after the end of the chunck
        'of data that is returned to the calling code

        'written with Pajek files in mind, where a quote mark replacing at times the ordinary space " as a delimiter

        Dim iLength As Integer, i As Integer

        iLength = Len(sLine)

        If iCharPos > iLength Then
            Return ""
        End If

        For i = iCharPos To iLength
            If Mid(sLine, i, 1) <> " " Then
                Exit For
            End If
        Next i

        ' Only spaces remain, so the position moves past the end, which ends the caller's token
        ' loop.
        If i > iLength Then
            iCharPos = iLength + 1
            Return ""
        End If

        'found first character that is not a space
        If Mid(sLine, i, 1) <> """" Then

            'unquoted data?
            For iCharPos = i To iLength
                If Mid(sLine, iCharPos, 1) = " " Then
                    Return Mid(sLine, i, iCharPos - i)
                End If
            Next iCharPos

            iCharPos = iLength + 1
            Return Mid(sLine, i)

        Else

            'quoted data?
            i = i + 1
            For iCharPos = i To iLength
                If Mid(sLine, iCharPos, 1) = """" Then
                    iCharPos = iCharPos + 1
                    Return Mid(sLine, i, iCharPos - i - 1)
                End If
            Next iCharPos

            ' An unclosed quote returns the rest of the line.
            iCharPos = iLength + 1
            Return Mid(sLine, i)

        End If

    End Function

    Private Sub hsbNodeSize_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbNodeSize.Scroll

        Call Me.Invalidate()

    End Sub

    Private Sub mnuSetMaximumNodeWidth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetMaximumNodeWidth.Click

        hsbNodeSize.Maximum = Val(InputBox("Enter maximum node size - must be a whole number", , Format(hsbNodeSize.Maximum, "")))

    End Sub

    Private Sub hsbArrowWidth_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbArrowWidth.Scroll

        Call Me.Invalidate()

    End Sub

    Private Sub mnuFruchtermanReingoldLayout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFruchtermanReingoldLayout.Click

        Call FruchtermanReingoldLayoutAndExtraFeatures(mnuFruchtermanReingoldLayoutSelectedNodesOnly.Checked, mnuFRDisconnectedNodesInCorner.Checked, mnuPutNetworkInCircle.Checked, mnuFruchtermanReingoldLayoutMoveParentsOnly.Checked, mnuFRVerbose.Checked, mnuHideChildNodeNameAndInfo.Checked)

    End Sub

    Private Sub FruchtermanReingoldLayoutAndExtraFeatures(ByVal bMoveSelectedNodesOnly As Boolean, ByVal bDisconnectedNodesInCorner As Boolean, ByVal bPutNetworkInCircle As Boolean, ByVal bMoveParentsOnly As Boolean, ByVal bVerbose As Boolean, ByVal bHideChildNodeNameAndInfo As Boolean)

        'runs FR on chosen nodes and then makes some more tweaks

        'this is the given 'nodes to move'
        'for the Twitter dataset, this is very likely to be the parent tweets, excluding the retweet children and discts
        'with the intent to improve visibility plus the theory that the distance between nodes (beyond a certain point)
        'should have no special meaning - however their relative proximity may well be significantly meaningful as
        'it can show the similarity/difference from groups of texts that may follow opposing internet memes

        If bMoveParentsOnly Then
            ' Moving parents only forces selected-only mode and replaces the current selection
            ' with the parent nodes.
            bMoveSelectedNodesOnly = True
            Call UnselectAllNodes()
            Call SelectAllParentNodesAndRandomNodeFromNodePairs(bgNodeSelected, igNodeCount, True)

            If bVerbose Then
                Call Me.Invalidate()
                MsgBox("Ignoring minor nodes and aligning just the main nodes selected", , "Fruchterman Reingold")
            End If

        End If

        Call Me.RunFruchtermanReingoldLayoutOnCurrentGraph(bDisconnectedNodesInCorner, bMoveSelectedNodesOnly, bPutNetworkInCircle)

        ' Children are arranged only after the parents have been placed, since they are positioned
        ' around them.
        If bMoveParentsOnly Then

            'arrange children
            Call ShrinkLinesConnectingOtherwiseIsolatedNodes(30, True, bVerbose)
            Call ArrangeChildNodesEquallyAroundParentNodes(bVerbose)

            If bHideChildNodeNameAndInfo Then
                Dim bChildNodeSelected() As Boolean
                ' Sized to igNodeCount + 1 so nodes can be indexed from 1.
                ReDim bChildNodeSelected(igNodeCount + 1)
                Call SelectChildNodes(bChildNodeSelected)
                Call HideSelectedNodeInfo(bChildNodeSelected)
                Call HideSelectedNodeNames(bChildNodeSelected)
            End If

        End If

        If bDisconnectedNodesInCorner Then
            Call PutUnconnectedNodesInCorners()
        Else
            Call MoveDisconnectedNodesToNetworkMiddle()
        End If

        ' Stretching comes last so it covers the nodes moved by the corner or middle placement
        ' above.
        Call StretchNetworkToFillScreen(0, 0)

    End Sub

    Public Sub RunFruchtermanReingoldLayoutOnCurrentGraph(ByVal bIgnoreDisconnectedNodes As Boolean, ByVal bSelectedNodesOnly As Boolean, ByVal bPutNetworkInCircle As Boolean)

        Dim iMinX As Integer, iMinY As Integer, iMaxX As Integer, iMaxY As Integer, bNodeToMove() As Boolean
        Dim i As Integer

        ReDim bNodeToMove(igNodeCount + 1)

        ' With this set, only connected nodes move. Selected-only mode then narrows the set
        ' further.
        If bIgnoreDisconnectedNodes Then
            Call SelectAllConnectedNodes(bNodeToMove)
        Else
            For i = 1 To igNodeCount
                bNodeToMove(i) = True
            Next i
        End If

        If bSelectedNodesOnly Then
            For i = 1 To igNodeCount
                If Not bgNodeSelected(i) Then
                    bNodeToMove(i) = False
                End If
            Next
        End If

        Call GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)

        ' A non-numeric value in txtFRvalue reaches the layout as 0 through Val.
        Call MakeFruchtermanReingoldLayout(igNodeX, igNodeY, bgPinNode, bNodeToMove, igNodeCount, igArrowSource, igArrowTarget, fgArrowWidth, igArrowCount, iMinX, iMinY, iMaxX, iMaxY, Val(txtFRvalue.Text), bPutNetworkInCircle)

        sbpInfo.Text = "Fruchterman-Reingold finished"

    End Sub

    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click

        Try
            pdgPrint.Document = prdPrintDocument
            If pdgPrint.ShowDialog = DialogResult.OK Then
                prdPrintDocument.Print()
            End If
        Catch ex As Exception
            MsgBox("Error printing!" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub prdPrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles prdPrintDocument.PrintPage

        ' Arrows are drawn before nodes so the nodes cover the line ends.
        Call DrawArrows(e.Graphics, igPrinterOffsetX, igPrinterOffsetY)
        Call DrawNodes(e.Graphics, igPrinterOffsetX, igPrinterOffsetY)

    End Sub

    Private Sub mnuRandomLayout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRandomLayout.Click

        Dim iMinX As Integer, iMinY As Integer, iMaxX As Integer, iMaxY As Integer

        Call GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)
        Call MakeRandomLayout(igNodeX, igNodeY, bgPinNode, igNodeCount, iMinX, iMinY, iMaxX, iMaxY)
        Me.Invalidate()

    End Sub

    Private Sub mnuCircular_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCircular.Click

        Dim iMinX As Integer, iMinY As Integer, iMaxX As Integer, iMaxY As Integer

        Call GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)
        Call MakeCircularLayout(igNodeX, igNodeY, bgPinNode, igNodeCount, iMinX, iMinY, iMaxX, iMaxY)
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Both loading and saving scale positions against this area, so positions only come back
    ''' unchanged if the window size, the tab panel and the margins are the same. The 63 pixels plus
    ''' the status bar height are reserved at the bottom. With width 1000, visible tabs 200 wide and
    ''' a margin of 20, iMaxX is 779.
    ''' </summary>
    Private Sub GetScreenDimensions(ByRef iMinX As Integer, ByRef iMinY As Integer, ByRef iMaxX As Integer, ByRef iMaxY As Integer, Optional ByVal bIgnoreMargins As Boolean = False)

        If bIgnoreMargins Then
            If tctlTabs.Visible Then
                iMaxX = Me.Width - tctlTabs.Width - 1
            Else
                iMaxX = Me.Width - 1
            End If
            iMinY = 1
            iMinX = 1
            iMaxY = Me.Height - 63 - stbStatusBar.Height
        Else
            If tctlTabs.Visible Then
                iMaxX = Me.Width - tctlTabs.Width - hsbHorizontalMargin.Value - 1
            Else
                iMaxX = Me.Width - hsbHorizontalMargin.Value - 1
            End If
            iMinY = hsbVerticalMargin.Value
            iMinX = hsbHorizontalMargin.Value
            iMaxY = Me.Height - hsbVerticalMargin.Value - 63 - stbStatusBar.Height
        End If

    End Sub

    Private Sub mnuLoadSmallishNetwork_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLoadSmallishNetwork.Click

        Call LoadMediumNetwork()
        Call Me.Invalidate()

    End Sub

    Private Sub mnuSaveGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveGraph.Click

        MsgBox("Not done yet")

    End Sub

    Private Sub mnuSaveAsPajek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveAsPajek.Click

        Dim bSaveKey As Boolean

        sfdSave.Title = "Enter Pajek file name to save"
        sfdSave.Filter = "Pajek Files (*.net)|*.net"
        If sfdSave.ShowDialog = DialogResult.OK Then
            If sfdSave.FileName <> "" Then
                bSaveKey = False
                If igInformationalNodes > 0 Then
                    If MsgBox("Save key and/or title with network?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        bSaveKey = True
                    End If
                End If
                Call SaveMatrixAsPajekFileF(sfdSave.FileName, sgNodeName, igNodeX, igNodeY, fgNodeSize, cgNodeFill, cgNodeBoundary, sgNodeShape, igNodeCount, igArrowSource, igArrowTarget, fgArrowWidth, igArrowCount, mnuDrawArrowsOnLines.Checked, False, bSaveKey)
            End If
        End If

    End Sub

    Private Sub frmNetwork_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim p As Point

        ' Each margin is limited to half of its space, so the minimum cannot pass the maximum. For
        ' example, width 1000 with tabs 200 wide allows a horizontal margin of up to 400.
        hsbHorizontalMargin.Maximum = (Me.Width - tctlTabs.Width) / 2
        hsbVerticalMargin.Maximum = Me.Height / 2

        ' Keeps the tab panel against the right edge, matching the width GetScreenDimensions
        ' subtracts.
        p.X = Me.Width - tctlTabs.Width : p.Y = 0
        tctlTabs.Location = p

    End Sub

    Private Sub mnuChangeAllNodeColours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChangeAllNodeColours.Click

        Dim i As Integer

        'handles request to change the colour of all vertices
        cdgColor.AnyColor = False
        If cdgColor.ShowDialog = DialogResult.OK Then
            For i = 1 To igNodeCount
                cgNodeFill(i) = cdgColor.Color
            Next
            Call Me.Invalidate()
        End If

    End Sub

    Public Sub SaveMatrixAsPajekFileF(ByRef sFileName As String, ByRef sNodeName() As String, ByRef iNodeX() As Integer, ByRef iNodeY() As Integer, ByRef fNodeSize() As Single, ByRef cNodeFill() As System.Drawing.Color, ByRef cNodeBoundary() As System.Drawing.Color, ByRef sNodeShape() As String, ByRef iNodeCount As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef fArrowWidth() As Single, ByRef iArrowCount As Integer, ByVal bArrows As Boolean, Optional ByVal bSaveAsWebNetwork As Boolean = False, Optional ByVal bSaveKey As Boolean = False)

        'saves pajek (*.net) matrix files
        Dim iNode As Integer, iArrow As Integer
        Dim iMinX As Integer, iMinY As Integer, iMaxX As Integer, iMaxY As Integer
        Dim iScreenWidth As Integer, iScreenHeight As Integer
        Dim sPajekNodeShapeOption As String, sNodeNameToSave As String
        Dim iInformationalNodesToSave As Integer

        Call GetScreenDimensions(iMinX, iMinY, iMaxX, iMaxY)
        iScreenWidth = iMaxX - iMinX
        iScreenHeight = iMaxY - iMinY

        'in some networks the informational nodes (titles and nodes) are retained
        'in other networks they have been removed, but if present may be saved or removed on request
        If bSaveKey Then
            ' Extra nodes are only written when the user asks. Otherwise the loop stops at
            ' iNodeCount.
            iInformationalNodesToSave = igInformationalNodes
        End If

        ' False overwrites any existing file.
        Dim swPajekFile As New StreamWriter(sFileName, False)

        'write nodes
        swPajekFile.WriteLine("*Vertices" & Str(iNodeCount + iInformationalNodesToSave))
        For iNode = 1 To iNodeCount + iInformationalNodesToSave

            ' The Chr(34) closes the quoted name, so the line reads 1 "name" box ic red ...
            If sNodeShape(iNode) = "Square" Then
                'Pajek node shape options found so far, box and ellipse - box is like a square, points either like a circle or points
                sPajekNodeShapeOption = Chr(34) & " box ic "
            Else
                sPajekNodeShapeOption = Chr(34) & " ellipse ic "
            End If

            'Pajek pigeon-holes node name information having tab delimited information before and after the first tab char 
            If bSaveAsWebNetwork Then
                sNodeNameToSave = sNodeName(iNode)
            Else
                ' Only the text after the first tab is saved unless this is a web network.
                If sNodeName(iNode).IndexOf(vbTab) >= 0 Then
                    sNodeNameToSave = sNodeName(iNode).Substring(sNodeName(iNode).IndexOf(vbTab) + 1)
                Else
                    sNodeNameToSave = sNodeName(iNode)
                End If
            End If

            'handle informational nodes
            If iNode > iNodeCount Then
                ' Writes back the prefixes the loader strips. The first extra node becomes the
                ' title only when a title was loaded, and all the others become keys.
                If iNode = iNodeCount + 1 And bgUseTitle Then
                    sNodeNameToSave = "[TITLE]" & sNodeNameToSave
                Else
                    sNodeNameToSave = "[KEY]" & sNodeNameToSave
                End If
            End If

            'write node information
            swPajekFile.WriteLine(Str(iNode) & " " & Chr(34) & sNodeNameToSave & sPajekNodeShapeOption & cgNodeFill(iNode).Name & _
                                              " bc " & cNodeBoundary(iNode).Name & _
                                              " x_fact " & s_ConvertNumberToString(fNodeSize(iNode), 4) & _
                                              " y_fact " & s_ConvertNumberToString(fNodeSize(iNode), 4) & _
                                              " x " & s_ConvertNumberToString(((iNodeX(iNode) - iMinX) / iScreenWidth), 4) & _
                                              " y " & s_ConvertNumberToString(((iNodeY(iNode) - iMinY) / iScreenHeight), 4))
        Next iNode

        'write arrows
        If bArrows Then
            swPajekFile.WriteLine("*Arcs")
        Else
            swPajekFile.WriteLine("*Edges")
        End If

        For iArrow = 1 To iArrowCount
            'must save the arrow colour as well to satisty the huge variety of Pajek and Network software out properly
            swPajekFile.WriteLine(Str(iArrowSource(iArrow)) & Str(iArrowTarget(iArrow)) & " " & s_ConvertNumberToString(fArrowWidth(iArrow), 2) & " c black")
        Next iArrow

        swPajekFile.Close()

    End Sub

End Class
