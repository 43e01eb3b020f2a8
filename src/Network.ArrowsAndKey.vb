' Loads an optional tab-delimited arrow-info file into parallel arrays, colours arrows from it,
' and handles the menu commands for arrow colours, node labels, the network title and the colour
' key. The title and key entries are stored as extra nodes appended after the network nodes in the
' same node arrays. They occupy slots igNodeCount+1 to igNodeCount+igInformationalNodes, with the
' title in the first of those slots when bgUseTitle is set. Most key commands therefore start at
' igNodeCount+2 or igNodeCount+1 depending on that flag, and InsertNode keeps both counts
' consistent. The Pajek centrality and statistics routines load a file into local arrays and never
' touch the drawn diagram.
Partial Public Class Network
    Inherits System.Windows.Forms.Form

    '-- NODES --------------------------------------------------

    '-- ARROWS -------------------------------------------------
    'all arrow directions are from the source to the target
    '-- miscellaneous -----------------------------------------

    Private Sub LoadArrowInfo(ByRef sArrowInfoFile As String, Optional ByVal bSymmetricNetwork As Boolean = True)
        'load the extra arrow info file if it exists
        'here is the format I am assuming
        '<two node names (sgNodeName) tab delimited><tab delimited extra information (sgArrowInfo)><end of line *13)>
        'I will load it into the extra Info arrays then colour the arrows according to weight.
        If Not System.IO.File.Exists(sArrowInfoFile) Then Return

        ' Sized one above the line count so the arrays cannot be too small, then reset to 0 before
        ' parsing because it becomes the count of accepted lines.
        igArrowInfoCount = i_CountLinesInFile(sArrowInfoFile, False) + 1
        ' Running weight total per arrow, indexed by arrow number from 1 to igArrowCount, with
        ' every total starting at zero.
        Dim iArrowWeights(igArrowCount + 1) As Int32

        ' The arrays only grow and are never shrunk, so entries beyond the new count may still
        ' hold values from an earlier load.
        If sgArrowInfo Is Nothing OrElse UBound(sgArrowInfo) < igArrowInfoCount Then
            ReDim sgArrowInfo(igArrowInfoCount)
            ReDim igArrowInfoSource(igArrowInfoCount)
            ReDim igArrowInfoTarget(igArrowInfoCount)
        End If
        Dim sNameTrie() As String
        Dim iNameLessPointers() As Int32
        Dim iNameMorePointers() As Int32
        Dim iNameTrieCount As Int32
        ' Node names go into the trie in node order, and the positions it returns are used below
        ' directly as node numbers. Names are lowercased so that the lowercased columns match them
        ' regardless of case.
        LoadNodeNamesIntoTrie(sNameTrie, iNameLessPointers, iNameMorePointers, iNameTrieCount, True)

        igArrowInfoCount = 0
        Dim iSource, iTarget, iWeight, iArrow As Int32
        Dim sLine As String
        Dim sArrowInfoColumns() As String
        Dim sr As New System.IO.StreamReader(sArrowInfoFile)
        sLine = sr.ReadLine
        While Not sLine Is Nothing

            If sLine <> "" AndAlso sLine.IndexOf(ControlChars.Tab) >= 0 Then
                sArrowInfoColumns = sLine.Split(ControlChars.Tab)
                If UBound(sArrowInfoColumns) >= 2 Then
                    ' The first two columns are node names, not numbers, and are turned into node
                    ' numbers through the trie built above.
                    iSource = i_GetTriePositionForString(sArrowInfoColumns(0).ToLower, sNameTrie, iNameLessPointers, iNameMorePointers, iNameTrieCount, True)
                    iTarget = i_GetTriePositionForString(sArrowInfoColumns(1).ToLower, sNameTrie, iNameLessPointers, iNameMorePointers, iNameTrieCount, True)
                    ' A line is kept if at least one end names a known node and the text column is
                    ' not empty. A kept line with no target match leaves target 0, which the
                    ' two-node listing treats as matching any partner.
                    If (iSource > 0 OrElse iTarget > 0) AndAlso sArrowInfoColumns(2) <> "" Then
                        igArrowInfoCount += 1
                        igArrowInfoSource(igArrowInfoCount) = iSource
                        igArrowInfoTarget(igArrowInfoCount) = iTarget
                        sgArrowInfo(igArrowInfoCount) = sArrowInfoColumns(2)
                        ' An optional fourth column is read as a weight if it is under three
                        ' characters, for example "5" or "-1", and as a colour otherwise, for
                        ' example "red". A numeric value such as "100" therefore goes to the
                        ' colour branch.
                        If UBound(sArrowInfoColumns) >= 3 Then
                            If sArrowInfoColumns(3).Length < 3 Then
                                Try
                                    iWeight = Val(sArrowInfoColumns(3))
                                    ' If the arrow does not exist, i_FindArrow returns -1 and the
                                    ' indexing throws. The empty Catch then drops the weight,
                                    ' including the reverse direction.
                                    iArrow = i_FindArrow(iSource, iTarget)
                                    iArrowWeights(iArrow) += iWeight
                                    ' In a symmetric network the same weight is also added to the
                                    ' reverse arrow, so both directions of a pair end up with the
                                    ' same colour.
                                    If bSymmetricNetwork Then
                                        iArrow = i_FindArrow(iTarget, iSource)
                                        iArrowWeights(iArrow) += iWeight
                                    End If
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    ' An unrecognised colour string is expected to throw inside
                                    ' c_GetColorFromNameOrHex, which skips this line's colouring
                                    ' without stopping the load.
                                    ColorArrow(iSource, iTarget, c_GetColorFromNameOrHex(sArrowInfoColumns(3)))
                                    If bSymmetricNetwork Then ColorArrow(iTarget, iSource, c_GetColorFromNameOrHex(sArrowInfoColumns(3)))
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End If
                End If
            End If
            sLine = sr.ReadLine
        End While
        sr.Close()

        ' Only the sign of each summed weight counts. For example, +2 and -1 give crimson, while
        ' +1 and -1 sum to 0 and leave the arrow's existing colour, which may come from a colour
        ' column. Nonzero totals override any colour given by name.
        For n As Int32 = 1 To igArrowCount
            If iArrowWeights(n) > 0 Then
                cgArrowColor(n) = Color.Crimson
            ElseIf iArrowWeights(n) < 0 Then
                cgArrowColor(n) = Color.Black
            End If
        Next n

    End Sub

    ''' <summary>
    ''' Colours only the first arrow matching source and target, and does nothing if there is no
    ''' such arrow.
    ''' </summary>
    Private Sub ColorArrow(ByVal iSourceNode As Int32, ByVal iTargetNode As Int32, ByRef cColor As Color)
        For n As Int32 = 1 To igArrowCount
            If igArrowSource(n) = iSourceNode AndAlso igArrowTarget(n) = iTargetNode Then
                cgArrowColor(n) = cColor
                Exit For
            End If
        Next n
    End Sub

    ''' <summary>
    ''' Linear search over arrows 1 to igArrowCount. Returns the first match, or -1 when no arrow
    ''' goes from source to target, so callers must check before using the result as an index.
    ''' </summary>
    Private Function i_FindArrow(ByVal iSourceNode As Int32, ByVal iTargetNode As Int32) As Int32
        For n As Int32 = 1 To igArrowCount
            If igArrowSource(n) = iSourceNode AndAlso igArrowTarget(n) = iTargetNode Then Return n
        Next n
        Return -1
    End Function

    ''' <summary>
    ''' Rebuilds the trie from scratch by resetting the count to zero. The arrays are reused when
    ''' they already hold igNodeCount+1 slots.
    ''' </summary>
    Private Sub LoadNodeNamesIntoTrie(ByRef sName() As String, ByRef iNameLessPtr() As Int32, ByRef iNameMorePtr() As Int32, ByRef iNameTrieCount As Int32, ByVal bLowerCase As Boolean)
        If sName Is Nothing OrElse UBound(sName) < igNodeCount Then
            ReDim sName(igNodeCount)
            ReDim iNameLessPtr(igNodeCount)
            ReDim iNameMorePtr(igNodeCount)
        End If
        iNameTrieCount = 0

        Dim sNameOnly As String
        For n As Int32 = 1 To igNodeCount
            ' An unnamed node still gets a unique placeholder keyed by its number, so each node
            ' takes one trie entry and later names keep positions in step with node numbers.
            If sgNodeName(n) = "" Then
                i_GetTriePositionForString("z0z0z" & n, sName, iNameLessPtr, iNameMorePtr, iNameTrieCount, False)
            Else
                sNameOnly = s_NodeNameOnly(n)
                If bLowerCase Then sNameOnly = sNameOnly.ToLower
                i_GetTriePositionForString(sNameOnly, sName, iNameLessPtr, iNameMorePtr, iNameTrieCount, False)
            End If
        Next n

    End Sub

    Private Sub mnuListTextForTwoNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListTextForTwoNodes.Click
        ' igArrowInfoCount is only above zero after LoadArrowInfo has accepted at least one line.
        If igArrowInfoCount < 1 Then
            MsgBox("Sorry, no information is loaded. [no .ArrowInfo.txt file exists]")
            Exit Sub
        End If

        Dim iSource, iTarget, n As Int32
        ' Val turns non-numeric input or a cancelled box into 0, which the range check rejects
        ' silently.
        iSource = Val(InputBox("Enter first node number", , "1"))
        If iSource < 1 Or iSource > igNodeCount Then Exit Sub
        iTarget = Val(InputBox("Enter second node number", , "2"))
        If iTarget < 1 Or iTarget > igNodeCount Then Exit Sub

        Dim sb As System.Text.StringBuilder
        sb = New System.Text.StringBuilder
        For n = 1 To igArrowInfoCount
            ' Matches info lines in either direction between the two nodes. A line whose target is
            ' 0 matches whenever its source is either node, so info given for a single node
            ' appears alongside every pair it belongs to.
            If (igArrowInfoSource(n) = iSource And (igArrowInfoTarget(n) = iTarget Or igArrowInfoTarget(n) = 0)) Or (igArrowInfoSource(n) = iTarget And (igArrowInfoTarget(n) = iSource Or igArrowInfoTarget(n) = 0)) Then
                sb.Append(s_NodeNameOnly(igArrowInfoSource(n)))
                sb.Append("-")
                sb.Append(s_NodeNameOnly(igArrowInfoTarget(n)))
                sb.Append(": ")
                sb.Append(sgArrowInfo(n))
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
            End If
        Next n
        txtNodeInfo.Text = sb.ToString
        ' The text box is hidden when nothing matched, so an empty result leaves no blank box on
        ' screen.
        If txtNodeInfo.Text <> "" Then
            txtNodeInfo.Visible = True
        Else : txtNodeInfo.Visible = False
        End If

    End Sub

    Private Sub mnuShowExtraTextOnNodeClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowExtraTextOnNodeClick.Click
        mnuShowExtraTextOnNodeClick.Checked = Not mnuShowExtraTextOnNodeClick.Checked
    End Sub

    Private Sub mnuNameNodesAlphabetically_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNameNodesAlphabetically.Click
        Dim n, iCharNumBase As Int32
        iCharNumBase = Asc("A")
        If MsgBox("Are you sure you want to label nodes alphabetically? Existing labels will be lost if you save the file with the same name.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        While n < igNodeCount
            n += 1
            ' Nodes 1 to 26 get A to Z. Later nodes get the letter at n Mod 26 plus the quotient:
            ' 27 gives "B1", 51 gives "Z1" and 52 gives "A2", so labels do not repeat.
            If n <= 26 Then
                sgNodeName(n) = Chr(iCharNumBase - 1 + n)
            Else
                sgNodeName(n) = Chr(iCharNumBase + (n Mod 26)) & Format(n \ 26, "")
            End If
        End While
        Invalidate()

    End Sub

    Private Sub mnuChangePixelsPerInch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangePixelsPerInch.Click
        Dim iOldVal As Int32
        iOldVal = igPxIn
        Try
            ' Val returns a Double, so a value too large for Int32 throws on assignment and the
            ' old value is restored in the Catch.
            igPxIn = Val(InputBox("Enter number of pixels per inch", , igPxIn.ToString))
        Catch ex As Exception
            MsgBox("Sorry, could not change value from " & iOldVal & vbCrLf & ex.Message)
            igPxIn = iOldVal
        End Try
        ' Blank, cancelled or non-numeric input becomes 0 and is rejected here along with negative
        ' values.
        If igPxIn <= 0 Then
            igPxIn = iOldVal
            MsgBox("Sorry, value must be positive. Could not change from " & iOldVal)
        End If
    End Sub

    Private Sub mnuArrowsCanHaveDifferentColors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuArrowsCanHaveDifferentColors.Click
        mnuArrowsCanHaveDifferentColors.Checked = Not mnuArrowsCanHaveDifferentColors.Checked
    End Sub

    Private Sub mnuAssumeSymmetricNetworkForArrowColours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssumeSymmetricNetworkForArrowColours.Click
        mnuAssumeSymmetricNetworkForArrowColours.Checked = Not mnuAssumeSymmetricNetworkForArrowColours.Checked
    End Sub

    Private Sub mnuPreventArrowOverlap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreventArrowOverlap.Click
        Dim iArrowCount As Int32
        mnuPreventArrowOverlap.Checked = Not mnuPreventArrowOverlap.Checked
        ' Turning the option off clears every arrow's displacement. Turning it on sets no offsets
        ' in this handler.
        If Not mnuPreventArrowOverlap.Checked Then
            For iArrowCount = 1 To igArrowCount
                igArrowDisplaceX(iArrowCount) = 0
                igArrowDisplaceY(iArrowCount) = 0
            Next
        End If

    End Sub

    Private Sub mnuArrowChangeColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuArrowChangeColour.Click
        If igSelectedArrow < 1 Then
            MsgBox("No arrow selected!")
        Else
            cdgColor.AnyColor = False
            If cdgColor.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The colour is copied to the arrow's twin as well, when one exists, so both
                ' directions of a pair stay alike.
                cgArrowColor(igSelectedArrow) = cdgColor.Color
                Dim iTwinArrow As Int32
                iTwinArrow = i_GetArrowTwin(igSelectedArrow)
                If iTwinArrow > 0 Then
                    cgArrowColor(iTwinArrow) = cdgColor.Color
                End If
                Invalidate()
            End If
        End If
    End Sub

    Private Sub mnuAddTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddTitle.Click
        Dim sTitle As String
        If bgUseTitle Then
            ' The title lives in slot igNodeCount+1, so that node's name is offered for editing.
            sTitle = InputBox("Enter new modified title for network", , sgNodeName(igNodeCount + 1))
        Else
            sTitle = InputBox("Enter new title for network")
        End If
        Dim iTitleNode As Int32
        iTitleNode = igNodeCount + 1
        ' InputBox returns an empty string on Cancel as well as on blank input, so cancelling
        ' while a title exists also removes it.
        If sTitle = "" Then
            'we're wanting to delete the old title (which title we know by the boolean)
            If bgUseTitle Then
                ' When key nodes follow the title, igNodeCount is raised so the informational
                ' slots count as ordinary nodes for the removal, letting the key nodes close the
                ' gap. The later subtraction brings igNodeCount back to its old value when the
                ' removal takes one node off it.
                If igInformationalNodes > 1 Then
                    igNodeCount += igInformationalNodes
                    SelectNode(iTitleNode)
                    RemoveSelectedOrphanNodes()
                    UnselectAllNodes()
                    igNodeCount -= (igInformationalNodes - 1)
                End If
                igInformationalNodes -= 1
                bgUseTitle = False
            End If

        Else
            'is it a new title or a modified one?
            If bgUseTitle Then
                'just a modified one doesn't change the node count
                sgNodeName(igNodeCount + 1) = sTitle
            Else
                'it is a new title - LOTS of work
                'insert the node first
                InsertNode(iTitleNode, sTitle, 0, 1, 7, Color.White, 0, Color.White)
                ' InsertNode at igNodeCount+1 falls into its informational branch, which adds one
                ' to igInformationalNodes and shifts any key nodes up one slot.
                bgUseTitle = True
            End If
        End If
        Invalidate()
    End Sub


    Private Sub InsertNode(ByVal iNewNode As Int32, ByRef sNodeName As String, ByVal fNodeSize As Single, ByVal iNodeX As Int32, ByVal iNodeY As Int32, ByVal cNodeFill As Color, ByVal iNodeBorderWidth As Int32, ByVal cNodeBoundary As Color)
        Dim n As Int32
        Dim iEnd As Int32
        ' iEnd is the last used slot, covering both network and informational nodes. The arrays
        ' must have room for iEnd+1.
        iEnd = igNodeCount + igInformationalNodes
        ' Copies run from the end downward so each slot is moved before it is overwritten. When
        ' iNewNode is past iEnd the loop does nothing and the node is simply appended. Arrows are
        ' not renumbered here.
        For n = iEnd To iNewNode Step -1
            sgNodeName(n + 1) = sgNodeName(n)
            igNodeX(n + 1) = igNodeX(n)
            igNodeY(n + 1) = igNodeY(n)
            fgNodeSize(n + 1) = fgNodeSize(n)
            cgNodeFill(n + 1) = cgNodeFill(n)
            igNodeBorderWidth(n + 1) = igNodeBorderWidth(n)
            cgNodeBoundary(n + 1) = cgNodeBoundary(n)

        Next n
        sgNodeName(iNewNode) = sNodeName
        igNodeX(iNewNode) = iNodeX
        igNodeY(iNewNode) = iNodeY
        fgNodeSize(iNewNode) = fNodeSize
        cgNodeFill(iNewNode) = cNodeFill
        igNodeBorderWidth(iNewNode) = iNodeBorderWidth
        cgNodeBoundary(iNewNode) = cNodeBoundary

        'cheat a bit here - what if you have already inserted a few. They will not yet have a key representation
        If iNewNode <= igNodeCount Then
            igNodeCount += 1
        Else
            igInformationalNodes += 1
        End If

    End Sub

    Private Sub mnuAddKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddKey.Click
        If igNodeCount = 0 Then Exit Sub
        ' Warns only when key nodes exist, meaning informational nodes other than the title.
        If igInformationalNodes > 1 OrElse (igInformationalNodes = 1 AndAlso Not bgUseTitle) Then
            If MsgBox("This will override the current key. Continue anyway?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
        End If
        ' Dropping the count discards the old key entries logically while keeping the title. Their
        ' data stays in the arrays beyond the used range.
        If bgUseTitle Then igInformationalNodes = 1 Else igInformationalNodes = 0
        AddKey(False)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Builds one key entry per distinct fill and boundary colour pair among the network nodes.
    ''' iUsedColour(i) holds the first node that showed pair i. Node 1 always becomes entry 1, and
    ''' entries are stacked 20 pixels apart right of the drawing, at y = 15+20*i.
    ''' </summary>
    Private Sub AddKey(ByVal bUseTLD As Boolean)
        Dim i, j, k As Int32
        Dim iUsedColour(igNodeCount) As Int32
        Dim sKeyEntry As String
        i = 1
        iUsedColour(i) = 1
        If bUseTLD AndAlso s_NodeURLOnly(1) <> "" Then sKeyEntry = s_GetTLDFromURL(s_NodeURLOnly(1)) Else sKeyEntry = Format(i, "")
        ' Each entry is appended past igNodeCount, so the network node numbers stored in
        ' iUsedColour are never shifted by these inserts.
        InsertNode(igNodeCount + igInformationalNodes + 1, sKeyEntry, 20, igMaxDrawnX + 11, 15 + 20 * i, cgNodeFill(iUsedColour(i)), 2, cgNodeBoundary(iUsedColour(i)))
        'which list items have already been used
        For k = 2 To igNodeCount
            For j = 1 To i
                If cgNodeFill(k).Equals(cgNodeFill(iUsedColour(j))) AndAlso cgNodeBoundary(k).Equals(cgNodeBoundary(iUsedColour(j))) Then Exit For
            Next j
            ' j reaches i+1 only when the inner loop finished without Exit For, meaning no earlier
            ' entry has this colour pair. For example, nodes coloured red, blue, red and green
            ' give three entries, from nodes 1, 2 and 4.
            If j = i + 1 Then
                'we found a new used list item
                i += 1
                iUsedColour(i) = k
                ' With bUseTLD the label is the TLD of the first node in the group when it has a
                ' URL. Otherwise the label is the entry number.
                If bUseTLD AndAlso s_NodeURLOnly(k) <> "" Then sKeyEntry = s_GetTLDFromURL(s_NodeURLOnly(k)) Else sKeyEntry = Format(i, "")
                InsertNode(igNodeCount + igInformationalNodes + 1, sKeyEntry, 20, igMaxDrawnX + 11, 15 + 20 * i, cgNodeFill(iUsedColour(i)), 2, cgNodeBoundary(iUsedColour(i)))
            End If
        Next k

    End Sub

    Private Sub mnuRemoveKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveKey.Click
        If MsgBox("Are you sure you want to remove the key?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
        ' Removal only shrinks the informational count, keeping the title if present. The key node
        ' data is left in place.
        If bgUseTitle Then igInformationalNodes = 1 Else igInformationalNodes = 0
        Invalidate()
    End Sub

    Private Sub mnuEditKeyEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditKeyEntry.Click
        Try
            Dim iKeyEntry As Int32
            iKeyEntry = Val(InputBox("Enter key entry number to edit", , "1"))
            If iKeyEntry < 1 Then Exit Sub
            ' Entry numbers count from the first key node after any title. For example, with 5
            ' network nodes and a title, entry 2 maps to slot 8.
            If bgUseTitle Then
                iKeyEntry += igNodeCount + 1
            Else
                iKeyEntry += igNodeCount
            End If
            If iKeyEntry > igNodeCount + igInformationalNodes Then
                MsgBox("There are not this many entries in the key!")
            Else
                sgNodeName(iKeyEntry) = InputBox("Enter new name for key entry", , sgNodeName(iKeyEntry))
                Invalidate()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuMoveKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveKey.Click
        Dim iRight, iDown, n, s, f As Int32
        ' The right offset defaults to igMaxDrawnX. The title node is excluded from the move
        ' because s starts after it.
        iRight = Val(InputBox("How many pixesl right to move key?", , igMaxDrawnX.ToString))
        iDown = Val(InputBox("How many pixesl down to move key?", , "0"))

        If bgUseTitle Then
            s = igNodeCount + 2
        Else
            s = igNodeCount + 1
        End If
        f = igNodeCount + igInformationalNodes

        For n = s To f
            igNodeX(n) += iRight
            igNodeY(n) += iDown
        Next n
        If iRight <> 0 Or iDown <> 0 Then Invalidate()
    End Sub

    Private Sub mnuAddNewKeyEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddNewKeyEntry.Click
        Try
            Dim sKeyEntry As String
            sKeyEntry = InputBox("Enter name for new key entry", , "New")
            ' The new entry copies the colours of the last informational node and sits 20 pixels
            ' below it. With no informational nodes at all, the last network node serves as the
            ' template instead.
            InsertNode(igNodeCount + igInformationalNodes + 1, sKeyEntry, 20, igNodeX(igNodeCount + igInformationalNodes), igNodeY(igNodeCount + igInformationalNodes) + 20, cgNodeFill(igNodeCount + igInformationalNodes), 2, cgNodeBoundary(igNodeCount + igInformationalNodes))
            Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuChangeKeyNodeWidths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeKeyNodeWidths.Click
        Dim n, s, f As Int32
        Dim fChange As Single
        fChange = Val(InputBox("How many units to increase radius of all key nodes? (negative to shrink radius)", , "-10"))
        If bgUseTitle Then
            s = igNodeCount + 2
        Else
            s = igNodeCount + 1
        End If
        f = igNodeCount + igInformationalNodes

        ' Sizes are changed by addition with no lower bound, so repeated shrinking can drive a
        ' radius to zero or below.
        For n = s To f
            fgNodeSize(n) += fChange
        Next n
        If fChange <> 0 Then Invalidate()

    End Sub

    Private Sub mnuAlignKeyElementsToFirstNodeX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlignKeyElementsToFirstNodeX.Click
        If MsgBox("Are you sure you want to align all key elements to X value of the first Key element? This will give them a lovely alignment.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        Dim n, s, f As Int32
        If bgUseTitle Then
            s = igNodeCount + 2
        Else
            s = igNodeCount + 1
        End If
        ' The first key node is the anchor. Each later entry takes its x value and sits 20 pixels
        ' below the entry before it, for example at 35, 55 and 75.
        f = s + 1
        For n = f To igNodeCount + igInformationalNodes
            igNodeX(n) = igNodeX(s)
            igNodeY(n) = igNodeY(n - 1) + 20
        Next n
        Invalidate()
    End Sub

    Private Sub mnuColourURLsByTLD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColourURLsByTLD.Click
        Dim n, s As Int32
        Dim iColour() As Int32
        Dim sDomains() As String
        Dim iDomainLessPointers() As Int32
        Dim iDomainMorePointers() As Int32
        Dim iDomainCount As Int32
        If MsgBox("Are you sure you want to colour nodes by TLD? This will override all existing colours.", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub

        ReDim iColour(igNodeCount)
        ReDim sDomains(igNodeCount)
        ReDim iDomainLessPointers(igNodeCount)
        ReDim iDomainMorePointers(igNodeCount)
        If bgUseTitle Then
            s = igNodeCount + 2
        Else
            s = igNodeCount + 1
        End If
        For n = 1 To igNodeCount
            ' iColour(n) becomes the trie position of the node's TLD, so nodes that share a TLD
            ' share a number. Nodes without a URL keep 0.
            If s_NodeURLOnly(n) <> "" Then iColour(n) = i_GetTriePositionForString(s_GetTLDFromURL(s_NodeURLOnly(n)), sDomains, iDomainLessPointers, iDomainMorePointers, iDomainCount, False)
        Next n
        ' iDomainCount is the number of distinct TLDs found.
        ColourNodes(iColour, iDomainCount)
        If MsgBox("Do you want to add a TLD key? This will override any existing key.", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            If bgUseTitle Then igInformationalNodes = 1 Else igInformationalNodes = 0
            ' AddKey groups nodes by the colours ColourNodes just set and labels each group with
            ' its first node's TLD.
            AddKey(True)
        End If
        Invalidate()
    End Sub

    Private Sub mnuDrawBoxAroundKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrawBoxAroundKey.Click
        mnuDrawBoxAroundKey.Checked = Not mnuDrawBoxAroundKey.Checked
    End Sub

    Private Sub mnuCalculateCentralitiesForNetworkFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculateCentralitiesForNetworkFromFile.Click
        Dim sSaveFilter As String
        ' The save dialog is shared with other commands, so its filter is saved here and restored
        ' at the end whatever the user chooses.
        sSaveFilter = sfdSave.Filter
        ofdOpen.Title = "Pajek graph or Web network to calculate centrality statistics for"
        If ofdOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            sfdSave.Filter = "Text (*.txt)|*.txt|Any (*.*)|*.*"
            sfdSave.Title = "Filename for saved centralities."
            sfdSave.FileName = s_ChopFileNameExtension(ofdOpen.FileName) & "_cent.txt"
            If sfdSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                CalculateCentralitiesForSavedPajekNetwork(ofdOpen.FileName, sfdSave.FileName)
            End If
        End If
        sfdSave.Filter = sSaveFilter

    End Sub

    Private Sub CalculateCentralitiesForSavedPajekNetwork(ByRef sPajekFile As String, ByRef sCentralityResultsFile As String)
        ' These locals are separate from the form's node and arrow fields, so loading a file here
        ' leaves the drawn diagram untouched; indices run 0 to MAX_NODES for nodes and 0 to
        ' MAX_ARROWS for arrows.
        Dim sNodeName(MAX_NODES) As String
        Dim fNodeSize(MAX_NODES) As Single
        Dim iNodeCount As Int32
        Dim iArrowSource(MAX_ARROWS) As Int32
        Dim iArrowTarget(MAX_ARROWS) As Int32
        Dim fArrowWeight(MAX_ARROWS) As Single
        Dim iArrowCount As Int32
        ' Loads the Pajek file into the local arrays, and the centrality routine then works only
        ' on those arrays and writes its results to the chosen file.
        LoadPajekNetworkNodesAndArrowsFromFile(sPajekFile, sNodeName, fNodeSize, iNodeCount, iArrowSource, iArrowTarget, fArrowWeight, iArrowCount)
        CalculateCentralitiesForNetwork(sNodeName, fNodeSize, iNodeCount, iArrowSource, iArrowTarget, fArrowWeight, iArrowCount, sCentralityResultsFile)

    End Sub

    ''' <summary>
    ''' Appends one tab-separated line to a writer owned by the caller: file name, node count, arrow
    ''' count, then directed and undirected density to three decimals. The writer is left open.
    ''' </summary>
    Private Sub CalculateNetworkStatisticsForSavedPajekNetwork(ByRef sPajekFile As String, ByRef swNetworkStatsOut As System.IO.StreamWriter)
        Dim sNodeName(MAX_NODES) As String
        Dim fNodeSize(MAX_NODES) As Single
        Dim iNodeCount As Int32
        Dim iArrowSource(MAX_ARROWS) As Int32
        Dim iArrowTarget(MAX_ARROWS) As Int32
        Dim fArrowWeight(MAX_ARROWS) As Single
        Dim iArrowCount As Int32
        Dim fDirectedDensity As Double
        Dim fUndirectedDensity As Double

        LoadPajekNetworkNodesAndArrowsFromFile(sPajekFile, sNodeName, fNodeSize, iNodeCount, iArrowSource, iArrowTarget, fArrowWeight, iArrowCount)

        fDirectedDensity = f_DirectedNetworkDensity(iNodeCount, iArrowCount)
        ' Undirected density needs the arrow ends as well as the counts, while directed density
        ' uses only the node and arrow counts.
        fUndirectedDensity = f_UndirectedNetworkDensity(iArrowSource, iArrowTarget, iNodeCount, iArrowCount)
        swNetworkStatsOut.WriteLine(sPajekFile & ControlChars.Tab & iNodeCount & ControlChars.Tab & iArrowCount & ControlChars.Tab & Format(fDirectedDensity, "0.000") & ControlChars.Tab & Format(fUndirectedDensity, "0.000"))

    End Sub

End Class
