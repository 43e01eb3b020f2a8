' Menu handlers on the Network form that select nodes by text or colour, restyle their borders and
' arrows, move or stretch them, crawl the web from selected nodes' URLs, load Pajek partitions and
' write colour-group arrow statistics. All of them work on the shared 1-based parallel node arrays
' (sgNodeName, bgNodeSelected, igNodeX, igNodeY, cgNodeFill and others) and arrow arrays, counted
' by igNodeCount and igArrowCount, and most finish with Invalidate to repaint. The crawl has three
' stages. DownloadSelectedNodes builds a URL list from node names through s_NodeShortURL.
' DownloadURLsAndAddToNetwork downloads each pending entry through WebDownload and appends the
' links it finds. i_AddLinkedNode then turns each new link into a node and arrow, named by
' s_MakeCanonicalURL.
Imports System.IO

Partial Public Class Network

	Inherits System.Windows.Forms.Form

	'Nodes

	'Arrows

	Private Sub mnuColourBordersOfAllNodesMatchingText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuColourBordersOfAllNodesMatchingText.Click
		'Colour the borders of all the nodes containing a specified substring
		Dim sFindText As String
		Dim iNode As Int32

		sFindText = InputBox("Enter the text - borders of all nodes with descriptions containing this will be coloured the same")

		' Cancelling the InputBox also returns an empty string, so Cancel and blank input both
		' leave without changing anything.
		If sFindText = "" Then Exit Sub

		' With AnyColor off, the colour dialog's basic palette is not widened to every available
		' colour.
		cdgColor.AnyColor = False
		If cdgColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
			For iNode = 1 To igNodeCount
				' IndexOf is case-sensitive and matches anywhere in the name, including text after
				' a tab, so "Web" does not match a node named "web site".
				If sgNodeName(iNode).IndexOf(sFindText) >= 0 Then
					cgNodeBoundary(iNode) = cdgColor.Color
				End If
			Next iNode
			Me.Invalidate()
		End If
	End Sub

	Private Sub mnuResizeBorderOfAllNodesMatchingText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResizeBorderOfAllNodesMatchingText.Click
		Dim iNode As Int32
		Dim iBorderWidth As Int32
		Dim sInputText As String

		sInputText = InputBox("Enter the text - borders of all nodes with descriptions containing this will be coloured the same")
		If sInputText = "" Then Exit Sub

		' Only a negative value stops here; Val turns blank or non-numeric text into 0, which is
		' then applied as a width of 0.
		iBorderWidth = CInt(Val(InputBox("Enter the new boundary width - a whole number normally less than 10. Enter -1 to cancel.", , CStr(-1))))

		If iBorderWidth < 0 Then Exit Sub

		' Border width is set per node, so nodes that do not match keep their own widths.
		For iNode = 1 To igNodeCount
			If sgNodeName(iNode).IndexOf(sInputText) >= 0 Then
				igNodeBorderWidth(iNode) = iBorderWidth
			End If
		Next iNode


		Me.Invalidate()
	End Sub

	Private Sub mnuSelectNodesMatchingText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectNodesMatchingText.Click
		'Select nodes matching a substring
		Dim sFindText As String
		Dim iNode As Int32

		sFindText = InputBox("Enter the text - all nodes with descriptions containing this will be selected")

		If sFindText = "" Then Exit Sub

		' The selection is replaced rather than extended: every node that does not match is
		' deselected.
		For iNode = 1 To igNodeCount
			If sgNodeName(iNode).IndexOf(sFindText) >= 0 Then
				bgNodeSelected(iNode) = True
			Else
				bgNodeSelected(iNode) = False
			End If
		Next iNode

		Me.Invalidate()
	End Sub

	Private Sub mnuSelectAllNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAllNodes.Click
		'Select all nodes
		Dim iNode As Int32

		' The loop stops at igNodeCount, so entries above it (the informational nodes that the
		' coordinate handlers also visit) are not selected.
		For iNode = 1 To igNodeCount
			bgNodeSelected(iNode) = True
		Next iNode

		Me.Invalidate()
	End Sub

	Private Sub mnuDownloadSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDownloadSelectedNodes.Click
		' The depth becomes iMaxDepth; pages are crawled while their level is below it, and
		' selected nodes start at level 0.
		Dim sMaxDepth As String = InputBox("Enter maximum depth of crawl (1=follow just links from nodes, 2=also follow links from pages linked to by selected nodes, etc. Please don't try n>3!", , "1")
		If sMaxDepth = "" Then Exit Sub
		Dim iMaxDepth As Int32 = CInt(sMaxDepth)
		' Both filters are substring tests: the URL filter decides which entries are downloaded,
		' and the page filter decides whether a downloaded page's links are followed.
		Dim sURLMatchText As String = InputBox("Enter string of text that *URLs* must match to be crawled, or leave blank to include all URLs")
		Dim sPageMatchText As String = InputBox("Enter string of text that *PAGES* must match to be crawled, or leave blank to include all pages")
		DownloadSelectedNodes(iMaxDepth, sURLMatchText, sPageMatchText)
		ShowGraphInfo()
	End Sub

	''' <summary>
	''' Builds the URL list for a crawl from the current nodes, then hands it to
	''' DownloadURLsAndAddToNetwork. The list is five parallel arrays: sURLs holds the text, the two
	''' pointer arrays hold the links Trie keeps between entries, iURLsLevel holds the crawl depth
	''' and iURLsNodeID holds the network node.
	''' </summary>
	Private Sub DownloadSelectedNodes(ByVal iMaxDepth As Int32, ByRef sURLMatchText As String, ByRef sPageMatchText As String)

		Dim iURLsMaxSize As Int32 = 1000
		'Automatically get subsequent nodes - make hopelessly simple
		'To calculate any fixed number of layers down - use a trie to speed this up
		Dim iURL As Int32
		Dim iURLsCount As Int32
		Dim sNode As String
		Dim sOrigTitle As String

		Dim sURLs() As String
		Dim iURLsLessPtr() As Int32
		Dim iURLsMorePtr() As Int32
		Dim iURLsLevel() As Int32
		Dim iURLsNodeID() As Int32
		Dim iURLLastCrawled As Int32

		' Capacity is 1000 entries unless the network is larger; for example, 1500 nodes give
		' 15000 entries.
		If iURLsMaxSize < igNodeCount Then iURLsMaxSize = igNodeCount * 10

		' ReDim gives indices 0 to iURLsMaxSize, and the arrays must stay the same size because
		' they are indexed together.
		ReDim sURLs(iURLsMaxSize)
		ReDim iURLsLessPtr(iURLsMaxSize)
		ReDim iURLsMorePtr(iURLsMaxSize)
		ReDim iURLsLevel(iURLsMaxSize)
		ReDim iURLsNodeID(iURLsMaxSize)

		Cursor = Cursors.WaitCursor
		' The crawl overwrites the form title with progress text, so the original is put back at
		' the end.
		sOrigTitle = Me.Text

		'URLs will contain list of the nodes with the trie and the rest will be new

		'Load nodes that have not been selected into the trie first - so selected nodes are loaded last - 
		'so they end up at the top of the tree and hence don't slow things down!

		For iURL = 1 To igNodeCount
			If bgNodeSelected(iURL) = False Then
				sNode = s_NodeShortURL(iURL)
				' Nodes whose names do not look like URLs get an empty short URL and are left out
				' of the list.
				If sNode <> "" Then Call Trie.i_GetTriePositionForString(sNode, sURLs, iURLsLessPtr, iURLsMorePtr, iURLsCount, False)
			End If
		Next iURL

		' Entries up to this index came from unselected nodes; the crawl starts just after it, so
		' those pages are never downloaded but still count as already known.
		iURLLastCrawled = iURLsCount

		For iURL = 1 To igNodeCount
			If bgNodeSelected(iURL) Then
				sNode = s_NodeShortURL(iURL)
				If sNode <> "" Then
					Call Trie.i_GetTriePositionForString(sNode, sURLs, iURLsLessPtr, iURLsMorePtr, iURLsCount, False)
					' The node ID is stored at the index iURLsCount now holds, so links found on
					' this page become arrows from that node.
					iURLsNodeID(iURLsCount) = iURL
				End If
			End If
		Next iURL

		' The list arrays and iURLsCount are passed by reference and grow during the crawl.
		Call DownloadURLsAndAddToNetwork(sURLs, iURLsLessPtr, iURLsMorePtr, iURLsLevel, iURLsNodeID, iURLsCount, iURLLastCrawled, iURLsMaxSize, iMaxDepth, sURLMatchText, sPageMatchText)

		Me.Invalidate()
		Me.Cursor = Cursors.Default
		' Cursor and title are restored after the crawl returns.
		Me.Text = sOrigTitle


	End Sub

	''' <summary>
	''' Downloads each entry after iURLLastCrawled in list order. Each link found on a page is
	''' appended at one level deeper than the page, so pages are visited level by level, like a
	''' breadth-first search, until no entry below iMaxDepth remains.
	''' </summary>
	Private Sub DownloadURLsAndAddToNetwork(ByRef sURLs() As String, ByRef iURLsLessPtr() As Int32, ByRef iURLsMorePtr() As Int32, ByRef iURLsLevel() As Int32, ByRef iURLsNodeID() As Int32, ByRef iURLsCount As Int32, ByRef iURLLastCrawled As Int32, ByRef iURLsMax As Int32, ByVal iMaxDepth As Int32, ByRef sURLMatchText As String, ByRef sPageMatchText As String)
		Dim i As Int32
		Dim j As Int32
		Dim iOldURLCount As Int32
		Dim iSourceNodeID() As Int32
		ReDim iSourceNodeID(iURLsMax)


		' The Until test reads iURLsCount on every pass, so links appended during the loop are
		' also reached.
		i = iURLLastCrawled + 1
		Do Until i > iURLsCount
			' With iMaxDepth 2, a selected page (level 0) and the pages it links to (level 1) are
			' downloaded; links found on level-1 pages are added at level 2 but not downloaded.
			If iURLsLevel(i) < iMaxDepth AndAlso (sURLMatchText = "" OrElse sURLs(i).IndexOf(sURLMatchText) >= 0) Then

				'Download it
				Dim sFullURL As String = sURLs(i)

				' IndexOf returns -1 when "://" is missing and 0 when it is at the start, so both
				' cases go through s_GetFullURL.
				If sFullURL.IndexOf("://") < 1 Then sFullURL = zPARSEURL.s_GetFullURL(sFullURL) 'Just in case - converts to absolute URL

				' The page text is then read from httpClass.sgHTML, so this call must come before
				' the page filter below.
				Call WebDownload.Download(sFullURL, False)

				'Add the links from sgHTML to the trie and to iURLsMorePtr and iURLsLessPtr
				If sPageMatchText = "" OrElse httpClass.sgHTML.IndexOf(sPageMatchText) >= 0 Then
					' ListLinks leaves its results in WebDownload.sgLink, numbered from 1 to
					' LinkCount, which the loop below reads.
					Call WebDownload.ListLinks(httpClass.sgHTML, sFullURL) 'Result will be stored in the link list

					For j = 1 To WebDownload.LinkCount
						'Convert the link to a normal relative form
						iOldURLCount = iURLsCount
						Call Trie.i_GetTriePositionForString(WebDownload.sgLink(j), sURLs, iURLsLessPtr, iURLsMorePtr, iURLsCount, False)
						' A change in iURLsCount is taken to mean the link was new; a link already
						' in the list, from any page, adds neither a node nor an arrow. For
						' example, if pages A and B both link to C, the arrow from B to C is not
						' drawn.
						If iURLsCount <> iOldURLCount Then

							' Levels are one above the page the link came from; for example, a
							' link found on a level-1 page is stored at level 2.
							iURLsLevel(iURLsCount) = iURLsLevel(i) + 1
							iSourceNodeID(iURLsCount) = iURLsNodeID(i)
							' The new trie entry is tied to the node whose name matches the link,
							' whether i_AddLinkedNode appended it or it already existed; later links
							' found on that page become arrows from this node.
							iURLsNodeID(iURLsCount) = i_AddLinkedNode(iURLsNodeID(i), s_MakeCanonicalURL(zPARSEURL.s_GetPartialURL(WebDownload.sgLink(j))))

						End If
					Next j
					Me.Invalidate()
				End If

			End If

			' The title doubles as a progress display, for example "Done 3 of 40 URLs: ...".
			Me.Text = "Done " & i & " of " & iURLsCount & " URLs: " & sURLs(i)
			' DoEvents lets the form repaint and respond to input between downloads of a long
			' crawl.
			System.Windows.Forms.Application.DoEvents()

			i += 1
		Loop

	End Sub

	''' <summary>
	''' Looks a node up by exact name and, if it is missing, appends one with size 50; the node and
	''' arrow arrays must already have room for one more entry, because nothing here resizes them.
	''' Returns the ID of the node with that name.
	''' </summary>
	Private Function i_AddLinkedNode(ByVal iSourceNode As Int32, ByRef sNodeName As String) As Int32
		'Add a node to the network and link it to the source node
		Dim iNewNodeID As Int32
		Dim xMin As Int32
		Dim yMin As Int32
		Dim xMax As Int32
		Dim yMax As Int32
		Dim bNodeExists As Boolean
		Dim bArrowExists As Boolean
		Dim iArrow As Int32

		' The screen bounds are fetched here because a new node is placed at random inside them.
		Call GetScreenDimensions(xMin, yMin, xMax, yMax, False)

		bNodeExists = False
		' The search uses the exact full name, so a name that differs only in case or in trailing
		' text counts as a different node.
		For iNewNodeID = 1 To igNodeCount
			If sgNodeName(iNewNodeID) = sNodeName Then
				'Check link exists already
				If iSourceNode = iNewNodeID Then 'No point having an arrow pointing to itself!
					Return iNewNodeID
				End If
				bNodeExists = True
				Exit For
			End If
		Next iNewNodeID

		If bNodeExists = False Then
			'Make a new node
			igNodeCount += 1
			sgNodeName(igNodeCount) = sNodeName
			fgNodeSize(igNodeCount) = 50
			iNewNodeID = igNodeCount
		End If

		If iSourceNode > 0 Then

			'Next check that the arrow already exists
			bArrowExists = False
			' Existing arrows are only searched when the node already existed, because a node
			' added just now cannot have any arrows yet.
			If bNodeExists Then
				For iArrow = 1 To igArrowCount
					If igArrowSource(iArrow) = iSourceNode AndAlso igArrowTarget(iArrow) = iNewNodeID Then
						'No need to add arrow - already exists!
						bArrowExists = True
						Exit For
					End If
				Next iArrow
			End If


			If bArrowExists = False Then
				'Add new arrow
				igArrowCount += 1
				igArrowSource(igArrowCount) = iSourceNode
				igArrowTarget(igArrowCount) = iNewNodeID
				' New arrows start at width 1.
				fgArrowWidth(igArrowCount) = 1
			End If

			' Rnd returns a value from 0 up to but not including 1, so each coordinate lands in
			' the range from the minimum to the maximum before CInt rounds it.
			If bNodeExists = False Then
				'Put new node for which a new arrow has been added in a random position on the screen
				igNodeX(iNewNodeID) = CInt(xMin + Rnd() * (xMax - xMin))
				igNodeY(iNewNodeID) = CInt(yMin + Rnd() * (yMax - yMin))

			End If
			' The source's fill colour is copied even when the target node already existed, so
			' reaching an existing node recolours it.
			cgNodeFill(iNewNodeID) = cgNodeFill(iSourceNode)

		Else
			If bNodeExists = False Then
				igNodeX(iNewNodeID) = CInt(xMin + Rnd() * (xMax - xMin))
				igNodeY(iNewNodeID) = CInt(yMin + Rnd() * (yMax - yMin))
				' With no source node, the fill is copied from the node added just before; for
				' example, when the new node becomes node 8, it takes node 7's colour.
				cgNodeFill(iNewNodeID) = cgNodeFill(igNodeCount - 1)
			End If
		End If

		Return iNewNodeID
	End Function

	''' <summary>
	''' Strips the first matching default-page suffix, together with anything after it, or else a
	''' single trailing slash. For example, "site.org/docs/index.html" becomes "site.org/docs" and
	''' "site.org/" becomes "site.org". The test is "&gt; 0", so a suffix at the very start is not
	''' stripped, and a lone "/" is returned unchanged.
	''' </summary>
	Public Function s_MakeCanonicalURL(ByVal sPartialURL As String) As String
		'Removes the /index.htm from URL
		If sPartialURL.IndexOf("/index.htm") > 0 Then
			Return sPartialURL.Substring(0, sPartialURL.IndexOf("/index.htm"))
		ElseIf sPartialURL.IndexOf("/index.php3") > 0 Then
			Return sPartialURL.Substring(0, sPartialURL.IndexOf("/index.php3"))
		ElseIf sPartialURL.IndexOf("/welcome.htm") > 0 Then
			Return sPartialURL.Substring(0, sPartialURL.IndexOf("/welcome.htm"))
		ElseIf sPartialURL.IndexOf("/home.htm") > 0 Then
			Return sPartialURL.Substring(0, sPartialURL.IndexOf("/home.htm"))
		ElseIf sPartialURL.IndexOf("/main.htm") > 0 Then
			Return sPartialURL.Substring(0, sPartialURL.IndexOf("/main.htm"))
		ElseIf sPartialURL.IndexOf("/default.htm") > 0 Then
			Return sPartialURL.Substring(0, sPartialURL.IndexOf("/default.htm"))
		ElseIf sPartialURL.IndexOf("/default.asp") > 0 Then
			Return sPartialURL.Substring(0, sPartialURL.IndexOf("/default.asp"))
		ElseIf sPartialURL.Length > 1 AndAlso sPartialURL.LastIndexOf("/") = sPartialURL.Length - 1 Then
			Return sPartialURL.Substring(0, sPartialURL.Length - 1)
		Else
			Return sPartialURL
		End If
	End Function

	Private Function s_NodeShortURL(ByVal iNode As Int32) As String
		'Should return the partial URL of a node that should be unique
		'Should also prevent it being the full URL

		Dim sShortURL As String
		Dim iStartOfHTTP As Int32


		If sgNodeName(iNode) = "" Then Return ""

		If sgNodeName(iNode).IndexOf(vbTab) >= 0 Then
			sShortURL = sgNodeName(iNode).Substring(0, sgNodeName(iNode).IndexOf(vbTab))
		Else
			sShortURL = sgNodeName(iNode)
		End If

		'Now remove everything before the /www. - 
		iStartOfHTTP = sShortURL.IndexOf("http://www.")

		If iStartOfHTTP >= 0 Then
			Return sShortURL.Substring(iStartOfHTTP + 10)
		Else
			iStartOfHTTP = sShortURL.IndexOf("http://")
			If iStartOfHTTP >= 0 Then
				Return sShortURL.Substring(iStartOfHTTP + 7)
			ElseIf sShortURL.IndexOf(".") >= 0 AndAlso sShortURL.IndexOf(". ") < 0 Then
				If sgNodeName(iNode).IndexOf("www.") = 0 Then
					Return sShortURL.Substring(3)
				Else
					Return sShortURL
				End If

			Else
				Return ""
			End If
		End If


	End Function

	''' <summary>
	''' The single-node item crawls the current selection one level deep with no URL or page filter.
	''' </summary>
	Private Sub mnuDownloadSelectedNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDownloadSelectedNode.Click
		Dim iMaxDepth As Int32 = 1
		Dim sURLMatchText As String = ""
		Dim sPageMatchText As String = ""
		DownloadSelectedNodes(iMaxDepth, sURLMatchText, sPageMatchText)
		ShowGraphInfo()
	End Sub

	Private Sub mnuSelectAllNodesOfAColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAllNodesOfAColour.Click
		'Select all nodes of a specified colour
		Dim iNode As Int32

		cdgColor.AnyColor = False
		If cdgColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
			For iNode = 1 To igNodeCount
				' Color.Name is compared, so a named colour and an unnamed colour with the same
				' ARGB value have different names and do not match.
				If cgNodeFill(iNode).Name = cdgColor.Color.Name Then
					bgNodeSelected(iNode) = True
				Else
					bgNodeSelected(iNode) = False
				End If
			Next iNode
			Me.Invalidate()
		End If
	End Sub

	Private Sub mnuSelectAllNodesWithSameColourAsSelectedNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAllNodesWithSameColourAsSelectedNode.Click
		'Select all nodes of the same colour as a selected node - assumes the colour of the first seen (invisible!) selected node!
		'Useful after clustering
		Dim iNode As Int32
		' If nothing is selected, sColour stays Nothing, which VB compares as equal to "", so the
		' test below skips the whole selection step.
		Dim sColour As String = Nothing

		For iNode = 1 To igNodeCount
			If bgNodeSelected(iNode) Then
				'Get the colour of this node
				sColour = cgNodeFill(iNode).Name
				Exit For
			End If
		Next iNode
		' The colour used comes from the lowest-numbered selected node.
		If sColour <> "" Then
			'Now select all nodes of this colour
			For iNode = 1 To igNodeCount
				If cgNodeFill(iNode).Name = sColour Then
					bgNodeSelected(iNode) = True
				Else
					bgNodeSelected(iNode) = False
				End If
			Next iNode

			Me.Invalidate()
		End If

	End Sub

	Private Sub mnuArrowsHaveDifferentWidths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuArrowsHaveDifferentWidths.Click
		'Toggle arrow sizes
		If mnuArrowsHaveDifferentWidths.Checked Then
			mnuArrowsHaveDifferentWidths.Checked = False
		Else
			mnuArrowsHaveDifferentWidths.Checked = True
		End If
		Me.Invalidate()
	End Sub

	Private Sub mnuChangeArrowColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeArrowColour.Click
		'Puts up a colour choice form and then changes the colour of all the arrows
		If cdgColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
			' The chosen colour becomes cgDefaultArrowColour, and the repaint shows it.
			cgDefaultArrowColour = cdgColor.Color
			Me.Invalidate()
		End If
	End Sub

	Private Sub mnuSetXCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetXCoord.Click
		'Set the X coordinate for the selected nodes
		Dim iNode As Int32, iNewX As Int32, iTotalX As Int32, iSelNodes As Int32

		' These coordinate loops also cover the informational nodes stored after igNodeCount.
		For iNode = 1 To igNodeCount + igInformationalNodes
			If bgNodeSelected(iNode) Then
				iTotalX += igNodeX(iNode)
				iSelNodes += 1
			End If
		Next iNode


		If iSelNodes > 0 Then
			' The prompt shows the current average; for example, selected nodes at x 100 and 301
			' show "av. is 200.5".
			iNewX = CInt(Val(InputBox("Enter new X coordinate for ALL selected nodes (av. is " & iTotalX / iSelNodes & "), or -1 to cancel", , "-1")))
		Else
			iNewX = CInt(Val(InputBox("Enter new X coordinate for ALL selected nodes, or -1 to cancel", , "-1")))
		End If

		' Any negative value cancels; blank input reads as 0 through Val and moves the nodes to x
		' = 0.
		If iNewX < 0 Then Exit Sub

		For iNode = 1 To igNodeCount + igInformationalNodes
			If bgNodeSelected(iNode) Then igNodeX(iNode) = iNewX
		Next iNode

		Me.Invalidate()

	End Sub

	Private Sub mnuDeleteWholeNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteWholeNetwork.Click
		'Deletes the whole network
		Dim iResult As Microsoft.VisualBasic.MsgBoxResult
		Dim iNode As Int32

		iResult = MsgBox("Are you sure you want to delete the whole network?" & vbCrLf & vbCrLf & _
						 "This will remove all nodes and arrows/arcs between them and leave an empty network!", Microsoft.VisualBasic.MsgBoxStyle.YesNoCancel)

		' Only Yes deletes; No and Cancel both leave the network as it is.
		If iResult = vbYes Then
			For iNode = 1 To igNodeCount
				bgNodeSelected(iNode) = True
			Next iNode
			' The whole network is removed by selecting every node and reusing the selected-node
			' removal.
			Call RemoveSelectedNodesAndArrows()
			Call ShowGraphInfo()
			Me.Invalidate()
		End If

	End Sub

	Private Sub mnuOnlineHelpManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOnlineHelpManual.Click
		Try
			' Process.Start on a web address opens it in the default browser; if that fails, a
			' message is shown instead.
			Process.Start("http://networkhelp.example/networkhelp/")
		Catch ex As Exception
			MessageBox.Show("Unable to open help link http://networkhelp.example/networkhelp/")
		End Try
	End Sub

	Private Sub mnuMoveAllSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveAllSelectedNodes.Click
		'Move the selected nodes by adding to their current X&Y coordinates - does not move arrow labels
		Dim iNode As Int32
		Dim iXMove As Int32
		Dim iYMove As Int32

		iXMove = CInt(Val(InputBox("Enter pixels to move in the x direction (+ve=right), 0 for no move, or 999 to cancel", , "999")))
		iYMove = CInt(Val(InputBox("Enter pixels to move in the y direction (+ve=down), 0 for no move, or 999 to cancel", , "999")))

		' Entering 999 in either prompt cancels both moves.
		If iXMove <> 999 And iYMove <> 999 Then
			For iNode = 1 To igNodeCount + igInformationalNodes
				If bgNodeSelected(iNode) Then
					igNodeX(iNode) += iXMove
					igNodeY(iNode) += iYMove
				End If
			Next iNode
			Me.Invalidate()
		End If
	End Sub

	Private Sub mnuStretchSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStretchSelectedNodes.Click
		'Stretch the coordinates of the selected nodes in each dimension
		Dim iNode As Int32, iMinX As Int32, iMinY As Int32, iMaxX As Int32, iMaxY As Int32, dStretchX As Double, dStretchY As Double

		' Each factor scales the distance from the selection's smallest coordinate, so the
		' top-left point of the selection stays in place.
		dStretchX = Val(InputBox("Enter factor to stretch in the x direction, 1 for no stretch, or -1 to cancel", , "-1"))
		dStretchY = Val(InputBox("Enter factor to stretch in the y direction, 1 for no stretch, or -1 to cancel", , "-1"))

		' Int32.MaxValue marks "not yet set"; iMinX still being Int32.MaxValue after the scan is
		' taken to mean no node was selected.
		iMinX = Int32.MaxValue
		iMinY = Int32.MaxValue

		' The X factor must be positive, but a Y factor of 0 is allowed and puts every selected
		' node on the row iMinY.
		If dStretchX > 0 And dStretchY >= 0 Then
			For iNode = 1 To igNodeCount + igInformationalNodes
				If bgNodeSelected(iNode) Then
					If iMinX > igNodeX(iNode) Then iMinX = igNodeX(iNode)
					If iMinY > igNodeY(iNode) Then iMinY = igNodeY(iNode)
					If iMaxX < igNodeX(iNode) Then iMaxX = igNodeX(iNode)
					If iMaxY < igNodeY(iNode) Then iMaxY = igNodeY(iNode)
				End If
			Next iNode

			If iMinX = Int32.MaxValue Then Exit Sub 'No nodes selected

			' The projected right edge is compared with the form width minus a 50-pixel margin;
			' going off screen only asks for confirmation.
			If iMinX + dStretchX * (iMaxX - iMinX) > Me.Width - 50 Then
				If MsgBox("The x coordinate of at least one point will cause it to be stretched off the screen! Are you sure you want to continue?", vbYesNoCancel, (iMinX + dStretchX * (iMaxX - iMinX)).ToString & "=new height: Screen height=" & (Me.Width - 50).ToString) <> vbYes Then
					Exit Sub
				End If
			End If

			If iMinY + dStretchY * (iMaxY - iMinY) > Me.Height - 50 Then
				If MsgBox("The Y coordinate of at least one point will cause it to be stretched off the screen! Are you sure you want to continue?", vbYesNoCancel, (iMinY + dStretchY * (iMaxY - iMinY)).ToString & "=new height: Screen height=" & (Me.Height - 50).ToString) <> vbYes Then
					Exit Sub
				End If
			End If

			For iNode = 1 To igNodeCount + igInformationalNodes
				If bgNodeSelected(iNode) Then
					' For example, with iMinX 100 and factor 2, a node at x 300 moves to 100 + 2 ×
					' 200 = 500.
					igNodeX(iNode) = CInt(iMinX + dStretchX * (igNodeX(iNode) - iMinX))
					igNodeY(iNode) = CInt(iMinY + dStretchY * (igNodeY(iNode) - iMinY))
				End If
			Next iNode
			Me.Invalidate()
		End If

	End Sub

	Private Sub mnuSetNewYCoordSelectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetNewYCoordSelectedNodes.Click
		'Set the Y coordinate for the selected nodes
		Dim iNode As Int32, iNewY As Int32, iTotalY As Int32, iSelNodes As Int32

		For iNode = 1 To igNodeCount + igInformationalNodes
			If bgNodeSelected(iNode) Then
				iTotalY += igNodeY(iNode)
				iSelNodes += 1
			End If
		Next iNode


		If iSelNodes > 0 Then
			iNewY = CInt(Val(InputBox("Enter new Y coordinate for ALL selected nodes (av. is " & iTotalY / iSelNodes & "), or -1 to cancel", , "-1")))
		Else
			iNewY = CInt(Val(InputBox("Enter new Y coordinate for ALL selected nodes, or -1 to cancel", , "-1")))
		End If

		If iNewY < 0 Then Exit Sub

		For iNode = 1 To igNodeCount + igInformationalNodes
			' Same rule as for X: a negative value cancels, and each selected node, including
			' informational ones, gets the same Y.
			If bgNodeSelected(iNode) Then igNodeY(iNode) = iNewY
		Next iNode

		Me.Invalidate()

	End Sub


	Private Sub mnuShowScreenAndNetworkDimensions2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowScreenAndNetworkDimensions2.Click
		Dim iNetworkMinX As Int32, iNetworkMinY As Int32, iNetworkMaxX As Int32, iNetworkMaxY As Int32
		Dim iScreenMinX As Int32, iScreenMinY As Int32, iScreenMaxX As Int32, iScreenMaxY As Int32
		Dim iExtraX As Int32

		GetScreenDimensions(iScreenMinX, iScreenMinY, iScreenMaxX, iScreenMaxY, False)
		' iExtraX is reported separately as the extra width taken up by node text.
		GetNetworkDimensionsRelativeToScreen(iNetworkMinX, iNetworkMinY, iNetworkMaxX, iNetworkMaxY, iExtraX)

		MsgBox("Form Width (dots) " & Me.Width & "Form Height (dots) " & Me.Height & ControlChars.NewLine & _
			   "SCREEN     Min x (dots) " & iScreenMinX & " Max x (dots) " & iScreenMaxX & " Min y (dots) " & iScreenMinY & " Max y (dots) " & iScreenMaxY & ControlChars.NewLine & _
			   "NETWORK  Min x (dots) " & iNetworkMinX & " Max x (dots) " & iNetworkMaxX & " Min y (dots) " & iNetworkMinY & " Max y (dots) " & iNetworkMaxY & ControlChars.NewLine & _
			   "WIDTH DUE TO TEXT  Extra x (dots) " & iExtraX)
	End Sub

	''' <summary>
	''' Reads one partition number per line of a Pajek .clu file and passes them, in node order, to
	''' the chosen shape or colour routine.
	''' </summary>
	Private Sub mnuLoadPajekPartition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadPajekPartition.Click
		'Load a Pajek partition and colour the network accordingly

		Dim sLine As String
		Dim iPartitionCount As Int32
		Dim iNodeCount As Int32

		Dim sFilter As String


		If igNodeCount = 0 Then
			MsgBox("A network must be loaded before the cluster file!")
			Exit Sub
		End If

		' The array runs from 0 to igNodeCount, and partitions are stored from index 1 to match
		' node IDs.
		Dim iNodePartition(igNodeCount) As Int32

		ofdOpen.Title = "Select Pajek partition to load (automatically coloured by partition)"
		sFilter = ofdOpen.Filter
		' The dialog filter is saved and set just for this dialog, then put back at the end.
		ofdOpen.Filter = "Pajek Partition (*.clu)|*.clu"

		If ofdOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
			If ofdOpen.FileName <> "" Then

				Dim readFile As StreamReader

				Try
					readFile = New StreamReader(ofdOpen.FileName)
				Catch ex As Exception
					MsgBox("Can't read from file " & ofdOpen.FileName)
					Exit Sub
				End Try

				'Read header
				sLine = readFile.ReadLine()
				' The first line is a header and is skipped.
				If sLine IsNot Nothing Then sLine = readFile.ReadLine()
				While sLine IsNot Nothing
					If sLine <> "" Then
						Dim iPartitionBand As Int32 = CInt(Val(sLine))


						' A value of 0 or below is skipped without using up a node slot, so the
						' next positive value is assigned to that same node.
						If iPartitionBand > 0 Then 'Ignore things with partitions of 0
							iNodeCount += 1
							If iNodeCount > igNodeCount Then
								MsgBox("More nodes in partition than in network! Giving up!")
								readFile.Close()
								Exit Sub
							End If
							iNodePartition(iNodeCount) = iPartitionBand
							'Add partition band
							If iPartitionBand > iPartitionCount Then iPartitionCount = iPartitionBand


						End If
					End If
					sLine = readFile.ReadLine


				End While
				readFile.Close()

				' The dialogs run in this order. Fewer than 2 bands does nothing. With exactly 2
				' bands the user is offered shapes, and answering No falls through to the border
				' question. The last case colours the node fills.
				If iPartitionCount <= 1 Then
					MsgBox("Less than 2 partitions, nothing to do!")

				ElseIf iPartitionCount = 2 AndAlso MsgBox("There are 2 partitions - do you wish to use shapes instead of colours?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
					ShapeNodes(iNodePartition, iPartitionCount)
				ElseIf MsgBox("Do you wish to colour the edges of the nodes instead of the centres?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
					ColourNodeBoundaries(iNodePartition, iPartitionCount)
				Else
					Call ColourNodes(iNodePartition, iPartitionCount)
				End If
				Me.Invalidate()
			End If
		End If
		ofdOpen.Filter = sFilter

	End Sub

	Private Sub mnuCountArrowsWithinAndBetweenGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCountArrowsWithinAndBetweenGroups.Click
		sfdSave.Title = "Enter text file name for results"
		Dim sFilter As String = sfdSave.Filter
		sfdSave.Filter = "Text file (*.txt)|*.txt"
		If sfdSave.ShowDialog = Windows.Forms.DialogResult.OK Then
			If sfdSave.FileName <> "" Then
				Cursor = Cursors.WaitCursor
				' The wait cursor covers the two passes over nodes and arrows and the file write.
				CountArrowsByNodeColour(sfdSave.FileName)
				Cursor = Cursors.Default
			End If
		End If
		sfdSave.Filter = sFilter

	End Sub

	''' <summary>
	''' Treats each distinct fill colour name as a group. It writes a tab-separated file with three
	''' tables: nodes per colour, arrow counts from each source colour to each target colour, and
	''' the same counts as densities. Colours are numbered in the order they are first seen, first
	''' on arrow ends and then on nodes, with room for 40 colours.
	''' </summary>
	Private Sub CountArrowsByNodeColour(ByVal sOutput As String)
		'Presumes that different colours are different clusters

		Dim sColour(40) As String
		Dim sThisColour As String

		Dim iTotalColours As Int32

		Dim iColourCount(40) As Int32
		Dim iSourceColour As Int32
		Dim iTargetColour As Int32

		' Rows are source colours and columns are target colours, both using the indices in
		' sColour.
		Dim iColourArrowCount(40, 40) As Int32

		Dim i As Int32, j As Int32

		Dim bColourAlreadyRecorded As Boolean

		Dim iNode As Int32

		Dim writeDetails As StreamWriter

		' An arrow is counted once, under its source and target colours; within-group arrows land
		' on the diagonal.
		For j = 1 To igArrowCount

			sThisColour = cgNodeFill(igArrowSource(j)).Name
			bColourAlreadyRecorded = False
			For i = 1 To iTotalColours
				If sThisColour = sColour(i) Then
					iSourceColour = i
					bColourAlreadyRecorded = True
				End If
			Next i
			If bColourAlreadyRecorded = False Then
				iTotalColours += 1
				sColour(iTotalColours) = sThisColour
				iSourceColour = iTotalColours
			End If

			sThisColour = cgNodeFill(igArrowTarget(j)).Name
			bColourAlreadyRecorded = False
			For i = 1 To iTotalColours
				If sThisColour = sColour(i) Then
					iTargetColour = i
					bColourAlreadyRecorded = True
				End If
			Next i
			If bColourAlreadyRecorded = False Then
				iTotalColours += 1
				sColour(iTotalColours) = sThisColour
				iTargetColour = iTotalColours
			End If

			iColourArrowCount(iSourceColour, iTargetColour) += 1
		Next j

		'Count nodes of each type
		For iNode = 1 To igNodeCount
			' Colours that appear only on nodes with no arrows are added here, so they get a row
			' of zero arrow counts.
			sThisColour = cgNodeFill(iNode).Name
			bColourAlreadyRecorded = False
			For i = 1 To iTotalColours
				If sThisColour = sColour(i) Then
					iColourCount(i) += 1
					bColourAlreadyRecorded = True
				End If
			Next i
			If bColourAlreadyRecorded = False Then
				iTotalColours += 1
				sColour(iTotalColours) = sThisColour
				iColourCount(iTotalColours) += 1
			End If
		Next iNode

		Try
			writeDetails = New System.IO.StreamWriter(sOutput)
		Catch ex As Exception
			MsgBox("Can't write to file! " & sOutput)
			Exit Sub
		End Try


		' The first table lists each colour with its node count.
		writeDetails.WriteLine("Colour" & vbTab & "Nodes")

		For i = 1 To iTotalColours
			writeDetails.WriteLine(sColour(i) & vbTab & iColourCount(i))
		Next i

		writeDetails.WriteLine()

		writeDetails.Write("From\To")
		For iTargetColour = 1 To iTotalColours
			writeDetails.Write(vbTab & sColour(iTargetColour))
		Next iTargetColour
		writeDetails.WriteLine()

		For iSourceColour = 1 To iTotalColours
			writeDetails.Write(sColour(iSourceColour))
			For iTargetColour = 1 To iTotalColours
				writeDetails.Write(vbTab & iColourArrowCount(iSourceColour, iTargetColour))
			Next iTargetColour
			writeDetails.WriteLine()
		Next iSourceColour

		writeDetails.WriteLine()

		writeDetails.Write("From\To")
		For iTargetColour = 1 To iTotalColours
			writeDetails.Write(vbTab & sColour(iTargetColour))
		Next iTargetColour
		writeDetails.WriteLine()

		For iSourceColour = 1 To iTotalColours
			writeDetails.Write(sColour(iSourceColour))
			For iTargetColour = 1 To iTotalColours
				If iSourceColour <> iTargetColour Then
					' The density between two groups is arrows divided by the product of the group
					' sizes; for example, 4 arrows from 3 red nodes to 2 blue nodes give 4/3/2 =
					' 0.6667.
					writeDetails.Write(vbTab & Format((iColourArrowCount(iSourceColour, iTargetColour) / iColourCount(iSourceColour) / iColourCount(iTargetColour)), "0.0000"))
				Else
					' Within a group the divisor is n² − n, the number of ordered pairs of
					' distinct nodes; for example, 3 arrows inside a 3-node group give 3/6 =
					' 0.5000.
					writeDetails.Write(vbTab & Format(iColourArrowCount(iTargetColour, iTargetColour) / ((iColourCount(iTargetColour) ^ 2) - iColourCount(iTargetColour)), "0.0000"))
				End If
			Next iTargetColour
			writeDetails.WriteLine()
		Next iSourceColour

		writeDetails.WriteLine()
		' Closing the writer flushes the buffered tables to disk.
		writeDetails.Close()

	End Sub

	Private Sub mnuNodesCanHaveDifferentSizes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNodesCanHaveDifferentSizes.Click
		' Only the check mark is flipped here; no repaint is requested.
		mnuNodesCanHaveDifferentSizes.Checked = Not mnuNodesCanHaveDifferentSizes.Checked
	End Sub

	Private Sub cmdChangeNodeProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeNodeProperties.Click

		Call UpdateNodeNameAndURL()
	End Sub

	Private Sub mnuDrawNodeURLs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrawNodeURLs.Click
		' The URL display is switched on or off, then the form is repainted.
		mnuDrawNodeURLs.Checked = Not mnuDrawNodeURLs.Checked
		Me.Invalidate()
	End Sub
End Class
