' Fetches web page titles to label network nodes, tidies a graph by deleting or renaming nodes
' whose names match fixed domain fragments, exports an HTML image map and computes degree and
' density measures. Each node's name is one string in sgNodeName: an address, optionally followed
' by a tab and a label, and most routines here read or rewrite that string. Menu handlers call a
' worker routine and then Invalidate so the form repaints. The deletion routines share one
' pattern: clear the selection, mark matching nodes in bgNodeSelected, then call
' RemoveSelectedNodesAndArrows. Node and arrow arrays are used 1-based, up to igNodeCount and
' igArrowCount.
Imports System.IO
Imports System.Math
Imports System.Xml
Imports System.Text
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Network
    Inherits System.Windows.Forms.Form

    'Network characteristics

    Private Sub mnuGetLabelsForNodesFromWebPageTitles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetLabelsForNodesFromWebPageTitles.Click
        ' False, False keeps any label a node already has and does not stop just because some
        ' other node is labelled.
        GetLabelsForNodesFromWebPageTitles(False, False)
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Walks every node and asks GetLabelFromNodeFromWebPage to fetch a title for it, showing
    ''' progress with the form's progress bar and wait cursor.
    ''' </summary>
    Private Sub GetLabelsForNodesFromWebPageTitles(ByVal bOverrideCurrentLabel As Boolean, ByVal bDontGetLabelsIfAnyLabelExists As Boolean)
        '   bDontGetLabelsIfAnyLabelExists :
        '               There are two modes of working, first is to not add labels where one exists and the
        '               second, when all labels have been deleted, then to check and add labels for any nodes with no labels
        Dim iNode As Integer
        Me.Cursor = Cursors.WaitCursor
        ' In this mode a single labelled node ends the run before any download is made. A node
        ' counts as labelled when its name contains a tab and the label part is non-empty.
        If bDontGetLabelsIfAnyLabelExists Then
            For iNode = 1 To igNodeCount
                If sgNodeName(iNode).IndexOf(vbTab) >= 0 AndAlso s_NodeNameOnly(iNode) <> "" Then
                    ' The wait cursor was set just above, so it must be reset before this early
                    ' exit.
                    Me.Cursor = Cursors.Default
                    Exit Sub    'one node has a label so get out in this mode of operation
                End If
            Next iNode
        End If
        ' The bar advances once per node, including skipped nodes with empty names, so it reaches
        ' its maximum exactly when the loop ends.
        prgProgress.Maximum = igNodeCount
        prgProgress.Value = 0
        prgProgress.Visible = True
        For iNode = 1 To igNodeCount
            If sgNodeName(iNode) <> "" Then GetLabelFromNodeFromWebPage(iNode, bOverrideCurrentLabel)
            prgProgress.Value += 1
            ' Each page download blocks, so pumping messages here lets the progress bar repaint
            ' between nodes.
            Application.DoEvents()
        Next iNode
        Me.Cursor = Cursors.Default
        prgProgress.Visible = False
    End Sub
    ''' <summary>
    ''' Applies the same labelled-node test as the early exit above and returns True only if no node
    ''' passes it. With zero nodes it returns True.
    ''' </summary>
    Private Function b_NoLabelsExist() As Boolean
        Dim iNode As Integer
        For iNode = 1 To igNodeCount
            If sgNodeName(iNode).IndexOf(vbTab) >= 0 AndAlso s_NodeNameOnly(iNode) <> "" Then
                Return False
            End If
        Next iNode
        Return True
    End Function
    Private Function b_NodeNamesAreWebAddresses() As Boolean
        'Return true is all nodenames appear to be web addresses
        Dim iNode As Integer
        For iNode = 1 To igNodeCount
            ' IndexOf below 1 rejects both addresses with no dot and addresses starting with one.
            ' For example, "example.org" gives 7 and passes, while ".org" gives 0 and fails. With
            ' zero nodes the function returns True.
            If s_NodeURLOnly(iNode).IndexOf(".") < 1 Then
                Return False
            End If
        Next iNode
        Return True
    End Function
    ''' <summary>
    ''' Downloads the page for one node's address and, if a usable title results, rewrites the node
    ''' name as address, tab, title. Otherwise the existing name is left unchanged.
    ''' </summary>
    Private Sub GetLabelFromNodeFromWebPage(ByVal iNode As Integer, ByVal bOverrideCurrentLabel As Boolean)
        ' A label is the text after the tab; a name without a tab is only an address
        If bOverrideCurrentLabel = False AndAlso sgNodeName(iNode).IndexOf(vbTab) >= 0 AndAlso s_NodeNameOnly(iNode) <> "" Then Exit Sub    'No need to do anything if there is already a node label
        ' An empty address means there is nothing to download.
        Dim sWebAddress As String = s_NodeURLOnly(iNode)
        If sWebAddress = "" Then Exit Sub  'return if this node has no URL
        ' The shared download encoding is switched to UTF-8 only for this call and put back at the
        ' end, so other downloads keep whatever setting they had.
        Dim ePrevDownloadEncoding As System.Text.Encoding = httpClass.egDownloadTextEncoding
        httpClass.egDownloadTextEncoding = Encoding.UTF8   'Change the webdownload object to acquire data as UTF-8 which improves representation of multilingual texts (character sets)
        Dim sHTMLTitle As String
        WebDownload.Download(zPARSEURL.s_GetFullURL(sWebAddress), False)
        sHTMLTitle = WebDownload.s_PageTitle(50)
        ' The title is cleaned in a fixed order: character tidying, then space tidying, then
        ' pruning of filler words. Non-ASCII cleaning happens only when the result is stored.
        TidyCharactersInHTML(sHTMLTitle)
        TidySpacesInHTML(sHTMLTitle)
        PrunePageTitle(sHTMLTitle)
        If sHTMLTitle <> "" Then
            sgNodeName(iNode) = sWebAddress & vbTab & zPARSEURL.s_CleanTextFromNonASCII(sHTMLTitle)
        Else
            If sWebAddress.IndexOf("/") < 0 AndAlso sWebAddress.IndexOf("www.") < 0 Then
                'Web address contains no "/" or "www." so try prefixing an "www." in case this link exists
                WebDownload.Download(zPARSEURL.s_GetFullURL("www." & sWebAddress), False)
                sHTMLTitle = WebDownload.s_PageTitle(50)
                TidyCharactersInHTML(sHTMLTitle)
                TidySpacesInHTML(sHTMLTitle)
                PrunePageTitle(sHTMLTitle)
                If sHTMLTitle <> "" Then
                    sgNodeName(iNode) = sWebAddress & vbTab & zPARSEURL.s_CleanTextFromNonASCII(sHTMLTitle)
                End If
            End If
        End If
        httpClass.egDownloadTextEncoding = ePrevDownloadEncoding 'restore the previous download encoding
    End Sub

    Private Sub mnuChangeNodeNameColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeNodeNameColour.Click
        ' The one colour dialog is shared with the address colour handler; only OK changes the
        ' colour and triggers a repaint.
        Dim cResult As DialogResult = cdgColor.ShowDialog()
        If cResult = System.Windows.Forms.DialogResult.OK Then
            cgDefaultNodeNameColour = cdgColor.Color
            Me.Invalidate()
        End If
    End Sub

    Private Sub mnuChangeURLColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeURLColour.Click
        Dim cResult As DialogResult = cdgColor.ShowDialog()
        If cResult = System.Windows.Forms.DialogResult.OK Then
            cgDefaultNodeURLColour = cdgColor.Color
            Me.Invalidate()
        End If
    End Sub

    Private Sub mnuAutoGetNodeNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoGetNodeNames.Click
        ' Only the checked state changes here; the handler does nothing else.
        mnuAutoGetNodeNames.Checked = Not mnuAutoGetNodeNames.Checked
    End Sub

    Private Sub txtNodeURL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNodeURL.KeyPress
        If e.KeyChar = Chr(13) Then     '  <ENTER>
            UpdateNodeNameAndURL()
        End If
    End Sub
    Private Sub txtNodeName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNodeName.KeyPress
        If e.KeyChar = Chr(13) Then     '  <ENTER>
            UpdateNodeNameAndURL()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the name of the node whose number is shown in lblNodeID from the two text boxes.
    ''' </summary>
    Private Sub UpdateNodeNameAndURL()
        Dim iNode As Integer = Val(lblNodeID.Text)
        ' Val yields 0 for empty or non-numeric label text, so no node is changed then.
        If iNode < 1 Then Exit Sub
        If txtNodeName.Text = "" Then
            ' With no label text the stored name has no tab, so the labelled-node tests elsewhere
            ' treat this node as unlabelled.
            sgNodeName(iNode) = txtNodeURL.Text 'The node URL is in the node name field only
        Else
            sgNodeName(iNode) = txtNodeURL.Text & vbTab & txtNodeName.Text
        End If
        Me.Invalidate()
    End Sub
    Private Sub mnuGetNodeNameFromHomePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetNodeNameFromHomePage.Click
        Dim iNode As Integer
        ' Only the first selected node is relabelled, and True replaces any label it already has.
        For iNode = 1 To igNodeCount
            If bgNodeSelected(iNode) Then
                GetLabelFromNodeFromWebPage(iNode, True)
                Me.Invalidate()
                Exit For
            End If
        Next iNode
    End Sub
    ''' <summary>
    ''' Strips filler words and separators from a title, then trims trailing punctuation. For
    ''' example, "Acme Ltd - Home" loses "Home" to give "Acme Ltd - ", and the trailing space,
    ''' hyphen and space are then trimmed to "Acme Ltd".
    ''' </summary>
    Private Sub PrunePageTitle(ByRef sTitle As String)
        'This prunes of parts of the page title string (e.g., from the <TITLE>) that are unwanted
        'such as the "Front" of "Frontpage", words like "home" and two-character sequences
        If sTitle Is Nothing OrElse sTitle.Length < 6 Then Exit Sub
        If sTitle.IndexOf("Front") >= 0 Then sTitle = sTitle.Replace("Front", "")
        If sTitle.IndexOf("home") >= 0 Then sTitle = sTitle.Replace("home", "")
        If sTitle.IndexOf("Home") >= 0 Then sTitle = sTitle.Replace("Home", "")
        If sTitle.IndexOf("page") >= 0 Then sTitle = sTitle.Replace("page", "")
        If sTitle.IndexOf("Page") >= 0 Then sTitle = sTitle.Replace("Page", "")
        ' "Welcome to" must be removed before "Welcome" alone; otherwise a stray "to" would
        ' remain.
        If sTitle.IndexOf("Welcome to") >= 0 Then sTitle = sTitle.Replace("Welcome to", "")
        If sTitle.IndexOf("Welcome") >= 0 Then sTitle = sTitle.Replace("Welcome", "")
        If sTitle.IndexOf("|") >= 0 Then sTitle = sTitle.Replace("|", " ") 'used for separator; sometimes no space before or after so replace with space
        If sTitle.IndexOf("  ") >= 0 Then sTitle = sTitle.Replace("  ", " ")
        If sTitle.IndexOf("  ") >= 0 Then sTitle = sTitle.Replace("  ", " ")
        'Replace two or more spaces with one: can do up to three repetitions - unlikely to be as many as four in a row
        Do While sTitle.Length > 2
            Select Case sTitle.Substring(sTitle.Length - 1)
                Case " ", ",", ".", ":", ";", "-"
                    sTitle = sTitle.Substring(0, sTitle.Length - 1)
                Case Else
                    Exit Do
            End Select
        Loop
    End Sub
    ''' <summary>
    ''' The dialog's filter is saved and put back afterwards so other save commands keep their own
    ''' filter.
    ''' </summary>
    Private Sub mnuSaveHTMLImageMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveHTMLImageMap.Click
        sfdSave.Title = "Enter HTML file name for ImageMap page"
        Dim sFilter As String = sfdSave.Filter
        sfdSave.Filter = "Web page (*.htm)|*.htm"
        Dim cResult As DialogResult = sfdSave.ShowDialog()
        If cResult = System.Windows.Forms.DialogResult.OK AndAlso sfdSave.FileName <> "" Then
            Me.Cursor = Cursors.WaitCursor
            MakeImageMap(sfdSave.FileName)
            Me.Cursor = Cursors.Default
        End If
        sfdSave.Filter = sFilter
    End Sub
    ''' <summary>
    ''' Writes an XHTML page with one circular clickable area per node, placed at the node's X and Y
    ''' with its drawn radius. The page points to an image named network.jpg in the same folder,
    ''' which this routine does not write.
    ''' </summary>
    Private Sub MakeImageMap(ByRef sSaveFileName As String)
        Dim iNode As Integer
        Dim sNodeName As String
        Dim sNodeURL As String
        Dim sw As StreamWriter
        Dim iRadiusDrawn As Integer
        Try
            ' If the file cannot be created, the user is told and nothing is written.
            sw = New StreamWriter(sSaveFileName)
        Catch ex As Exception
            MsgBox("Can't save web page! " & vbCrLf & sSaveFileName, MsgBoxStyle.Critical, ex.Message)
            Exit Sub
        End Try
        sw.WriteLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" + vbCrLf +
                     "<html xmlns=""http://www.w3.org/1999/xhtml"" xml:lang=""en"" lang=""en"" dir=""ltr"">" + vbCrLf +
                     "<head>" + vbCrLf +
                     "<title>Image map example from Webometric Analyst Network</title>" + vbCrLf +
                     "<body>" + vbCrLf)
        sw.WriteLine("<map name=""Network_1"">" & vbCrLf)
        For iNode = 1 To igNodeCount
            sNodeName = s_NodeNameOnly(iNode)
            sNodeURL = s_NodeURLOnly(iNode)
            ' A node with no label uses its address as the hover text.
            If sNodeName = "" Then sNodeName = sNodeURL
            sNodeURL = zPARSEURL.s_GetFullURL(sNodeURL)
            iRadiusDrawn = Int(f_NodeRadiusDrawn(iNode))
            ' For example, a drawn radius of 4.7 becomes 4 and is then raised to 10.
            If iRadiusDrawn < 10 Then iRadiusDrawn = 10 'This is so the ALT text (which requires a radius for the area) will pop up
            ' Addresses and labels are HTML-encoded so quotes or angle brackets in them cannot
            ' break the attribute values.
            sw.WriteLine("<area href=""" & System.Net.WebUtility.HtmlEncode(sNodeURL) & """ shape=""circle"" coords=""" & (igNodeX(iNode)) & "," & (igNodeY(iNode)) & "," & (iRadiusDrawn) & """ alt=""" & System.Net.WebUtility.HtmlEncode(sNodeName) & """ title=""" & System.Net.WebUtility.HtmlEncode(sNodeName) & """ />")
        Next iNode
        sw.WriteLine("</map>" & vbCrLf)
        sw.WriteLine("<img src=""network.jpg"" usemap=""#Network_1"" />" & vbCrLf)
        sw.WriteLine("</body>" & vbCrLf & "</html>")
        sw.Close()
    End Sub
    '****************************************This sub deletes common sites with a predictable network impact
    Private Sub mnuDeletePopularSearchEnginesStats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeletePopularSearchEnginesStats.Click
        DeletePopularSearchEnginesStats()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Deletes nodes whose full stored name (address and label) contains any of a fixed list of
    ''' search, feed, statistics and validation domain fragments.
    ''' </summary>
    Private Sub DeletePopularSearchEnginesStats()
        Dim iNode As Integer
        ' Clearing first means any selection the user had is discarded and only matching nodes are
        ' removed.
        UnselectAllNodes()
        For iNode = 1 To igNodeCount
            ' IndexOf here is case-sensitive, so a name written in capitals does not match.
            If sgNodeName(iNode).IndexOf("google.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("yahoo.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("dmoz.or") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("webcrawler.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("lycos.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("bing.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("technorati.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("blogcatalog.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("feedburner.") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("feedproxy.") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf(".bp.blogspot.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("validator.w3.org") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("jigsaw.w3.org") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("quantcast.com") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("statcounter.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("creativecommons.org") >= 0 Then bgNodeSelected(iNode) = True
        Next iNode
        RemoveSelectedNodesAndArrows()
    End Sub
    Private Sub mnuDeletePopularBlogsSocialNetworks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeletePopularBlogsSocialNetworks.Click
        DeletePopularBlogsSocialNetworks()
        Me.Invalidate()
    End Sub
    Private Sub DeletePopularBlogsSocialNetworks()
        Dim iNode As Integer
        UnselectAllNodes()
        For iNode = 1 To igNodeCount
            If sgNodeName(iNode).IndexOf("blogger.co") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("wordpress.org") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("myspace.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("facebook.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("geocities.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("twitter.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("newsgator.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("bloglines.co") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("blogspot.co") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("flickr.co") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("youtube.co") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("stumbleupon.co") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("del.icio.us") = 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("reddit.co") = 0 Then bgNodeSelected(iNode) = True
        Next iNode
        RemoveSelectedNodesAndArrows()
    End Sub
    Private Sub mnuDeleteNewsSites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteNewsSites.Click
        DeleteNewsSites()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Deletes news sites by fragment. Only the first test lowercases the name; the others are
    ''' case-sensitive.
    ''' </summary>
    Private Sub DeleteNewsSites()
        Dim iNode As Integer
        UnselectAllNodes()
        For iNode = 1 To igNodeCount
            If sgNodeName(iNode).ToLower.IndexOf("digg.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("nytimes.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("bbc.co") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("guardian.co.uk") >= 0 Then bgNodeSelected(iNode) = True
            If sgNodeName(iNode).IndexOf("cnn.com") >= 0 Then bgNodeSelected(iNode) = True
        Next iNode
        RemoveSelectedNodesAndArrows()
    End Sub
    Private Sub mnuNamePopularSites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNamePopularSites.Click
        NamePopularSites()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Replaces the label of nodes matching known domain fragments with a fixed display name,
    ''' keeping the address part. Each test reads the name as already rewritten by earlier tests in
    ''' the same pass, and a later match overwrites an earlier one.
    ''' </summary>
    Private Sub NamePopularSites()
        Dim iNode As Integer
        ' This clears any selection even though no nodes are deleted here.
        UnselectAllNodes()
        For iNode = 1 To igNodeCount
            If sgNodeName(iNode).IndexOf("google.co") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Google"
            If sgNodeName(iNode).IndexOf("facebook.co") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Facebook"
            ' The more specific fragment is tested first so that a news subdomain gets its own
            ' label rather than the general one. The same applies to the yahoo pair below.
            If sgNodeName(iNode).IndexOf("news.bbc.co") >= 0 Then
                sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "BBC News"
            ElseIf sgNodeName(iNode).IndexOf("bbc.co") >= 0 Then
                sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "BBC"
            End If
            If sgNodeName(iNode).IndexOf("my.yahoo.co") >= 0 Then
                sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "My Yahoo!"
            ElseIf sgNodeName(iNode).IndexOf("yahoo.co") >= 0 Then
                sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Yahoo!"
            End If
            If sgNodeName(iNode).IndexOf("wikipedia.") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Wikipedia"
            If sgNodeName(iNode).IndexOf("flickr.co") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Flickr - Pictures"
            If sgNodeName(iNode).IndexOf("youtube.co") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "YouTube"
            If sgNodeName(iNode).IndexOf("guardian.co.uk") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "The Guardian"
            If sgNodeName(iNode).IndexOf("nytimes.com") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "New York Times"
            If sgNodeName(iNode).IndexOf("digg.com") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Digg - News"
            If sgNodeName(iNode).IndexOf("del.icio.us") = 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "del.icio.us - Bookmarks"
            If sgNodeName(iNode).IndexOf("stumbleupon.com") = 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "StumbleUpon - Bookmarks"
            If sgNodeName(iNode).IndexOf("amazon.co") = 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Amazon"
            If sgNodeName(iNode).IndexOf("archive.org") = 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Internet Archive"
            If sgNodeName(iNode).IndexOf("linkedin") = 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "LinkedIn"
            If sgNodeName(iNode).IndexOf("twitter.com") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Twitter"
            If sgNodeName(iNode).IndexOf("berr.gov.uk") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Business, Enterprise and Regulatory Reform"
            If sgNodeName(iNode).IndexOf("dti") = 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "DTI"
            If sgNodeName(iNode).IndexOf("blogger.com") = 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Blogger"
            If sgNodeName(iNode).IndexOf("britishcouncil.org") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "British Council"
            If sgNodeName(iNode).IndexOf("businesslink") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Business Link"
            If sgNodeName(iNode).IndexOf("awardsforall") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Awards For All"
            If sgNodeName(iNode).IndexOf("hlf.org.uk") >= 0 Then sgNodeName(iNode) = (s_NodeURLOnly(iNode)) & vbTab & "Heritage Lottery Fund"
        Next iNode
    End Sub
    ''' <summary>
    ''' Only file drops are accepted; any other dragged data shows the no-drop cursor.
    ''' </summary>
    Private Sub frmNetwork_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub frmNetwork_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' Only the first dropped file is considered, and any exception during loading is swallowed
        ' silently.
        Dim FilePaths() As String = e.Data.GetData("FileDrop", False)
        Try
            ' This is a substring test: ".net" anywhere after the first character passes, e.g.
            ' "C:\data\graph.net".
            If FilePaths(0).IndexOf(".net") > 0 Then
                ' Only Yes loads the file; No and Cancel both leave the current network untouched.
                If MsgBox("Are you sure you want to load " & FilePaths(0) & "? All current work will be lost.", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    LoadPajekOrWebNetworkFromFile((FilePaths(0)))
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuAllGraphTidying_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAllGraphTidying.Click
        ' Deletions run before naming, so names are assigned only to nodes that survive.
        DeleteNewsSites()
        DeletePopularBlogsSocialNetworks()
        DeletePopularSearchEnginesStats()
        NamePopularSites()
        Me.Invalidate()
    End Sub

    Private Sub mnuSelectAllDisconnectedNodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAllDisconnectedNodes.Click
        SelectAllDisconnectedNodes()
        Me.Invalidate()
    End Sub
    Private Sub SelectAllDisconnectedNodes()
        ' This overload works on the form's own selection array.
        SelectAllDisconnectedNodes(bgNodeSelected)
    End Sub
    ''' <summary>
    ''' Marks as selected every node touched by no arrow between two different nodes. A node whose
    ''' only arrow points to itself still counts as disconnected. The array must have at least
    ''' igNodeCount + 1 elements.
    ''' </summary>
    Private Sub SelectAllDisconnectedNodes(ByRef bNodeSelected() As Boolean)
        'Select all nodes, then unselect all connected nodes
        Dim iNode, iArrow As Integer
        For iNode = 1 To igNodeCount
            bNodeSelected(iNode) = True
        Next iNode
        For iArrow = 1 To igArrowCount
            If igArrowSource(iArrow) <> igArrowTarget(iArrow) Then  'ignore links to selfs
                bNodeSelected(igArrowSource(iArrow)) = False
                bNodeSelected(igArrowTarget(iArrow)) = False
            End If
        Next iArrow
    End Sub
    ''' <summary>
    ''' Marks nodes touched by at least one arrow to or from a different node. Self-loops are
    ''' ignored, so a node with only a self-loop stays unselected.
    ''' </summary>
    Private Sub SelectAllConnectedNodes(ByRef bNodeSelected() As Boolean)
        'VERY SIMILAR TO SUB ABOVE BUT SELECTS CONNECTED AND NOT DISCONNECTED NODES
        'First unselect all nodes
        Dim iNode, iArrow As Integer
        For iNode = 1 To igNodeCount
            bNodeSelected(iNode) = False
        Next iNode
        For iArrow = 1 To igArrowCount
            If igArrowSource(iArrow) <> igArrowTarget(iArrow) Then  'ignore links to selfs
                bNodeSelected(igArrowSource(iArrow)) = True
                bNodeSelected(igArrowTarget(iArrow)) = True
            End If
        Next iArrow
    End Sub

    Private Sub frmNetwork_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    Private Sub frmNetwork_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'MOVE SELECTED NODES WITH ARROW KEYS, AND DELETE SELECTED NODES WITH DELETE KEY. BUT NOT IF A TEXT ENTRY BOX IS FOCUSED ON
        If Me.ActiveControl Is txtNodeURL Then Exit Sub   'we want to ignore delete key while editing URL textbox
        If Me.ActiveControl Is txtNodeName Then Exit Sub   'we want to ignore delete key while editing Name textbox
        Select Case e.KeyCode
            Case Keys.Delete
                DeleteSelectedNodes()
            Case Keys.Left
                MoveSelectedNodes(-1, 0, True)
            Case Keys.Right
                MoveSelectedNodes(1, 0, True)
            Case Keys.Up
                MoveSelectedNodes(0, -1, True)
            Case Keys.Down
                MoveSelectedNodes(0, 1, True)
        End Select
    End Sub

    ''' <summary>
    ''' Counts distinct neighbouring nodes rather than arrows, so duplicate arrows count once and
    ''' self-loops never count. For example, with arrows 1→2, 1→2, 2→1 and 1→3, node 1 gets
    ''' out-degree 2 ({2,3}), in-degree 1 ({2}) and degree 2 ({2,3}).
    ''' </summary>
    Private Sub NodeDegrees(ByVal iSelectedNode As Integer, ByRef iInDegree As Integer, ByRef iOutDegree As Integer, ByRef iDegree As Integer)
        ' Sizing with igNodeCount gives indexes 0 to igNodeCount, so 1-based node numbers fit.
        Dim bOutputIntense(igNodeCount) As Boolean
        Dim bInputIntense(igNodeCount) As Boolean
        Dim iArrow As Integer
        Dim iNode As Integer
        For iArrow = 1 To igArrowCount
            ' A self-loop enters this branch and is rejected there, so it cannot reach the
            ' in-degree branch below either.
            If igArrowSource(iArrow) = iSelectedNode Then
                If igArrowTarget(iArrow) <> iSelectedNode Then
                    bOutputIntense(igArrowTarget(iArrow)) = True
                End If
            Else
                If igArrowTarget(iArrow) = iSelectedNode Then
                    bInputIntense(igArrowSource(iArrow)) = True
                End If
            End If
        Next iArrow
        iInDegree = 0
        iOutDegree = 0
        iDegree = 0
        For iNode = 1 To igNodeCount
            If bOutputIntense(iNode) Then iOutDegree += 1 'find if outward arrow
            If bInputIntense(iNode) Then iInDegree += 1 'find if inward arrow
            If bOutputIntense(iNode) Or bInputIntense(iNode) Then iDegree += 1 'find if inward or outward arrow (can be both)
        Next iNode
    End Sub

    ''' <summary>
    ''' Returns arrows divided by the n×(n−1) ordered node pairs. For example, 5 nodes and 4 arrows
    ''' give 4/20 = 0.2. With 0 or 1 nodes the denominator is 0, so 0 is returned.
    ''' </summary>
    Private Function f_DirectedNetworkDensity() As Double
        Dim iDenominator As Integer = igNodeCount * igNodeCount - igNodeCount
        If iDenominator = 0 Then
            Return 0.0
        Else
            Return igArrowCount / iDenominator
        End If
    End Function
    ''' <summary>
    ''' Uses the same formula as above, but on counts supplied by the caller instead of the form's
    ''' totals.
    ''' </summary>
    Private Function f_DirectedNetworkDensity(ByVal iNodeCount As Integer, ByVal iArrowCount As Integer) As Double
        Dim iDenominator As Integer = iNodeCount * iNodeCount - iNodeCount
        If iDenominator = 0 Then
            Return 0.0
        Else
            Return iArrowCount / iDenominator
        End If
    End Function
    ''' <summary>
    ''' Counts distinct unordered node pairs joined by arrows and divides by n×(n−1)/2. For example,
    ''' with 3 nodes and arrows 1→2, 2→1 and 2→3, the pairs are (1,2), (1,2), (2,3), giving 2
    ''' distinct pairs and a density of 2/3.
    ''' </summary>
    Private Function f_UndirectedNetworkDensity() As Double
        ' n×(n−1) is always even, so halving it gives an exact whole number.
        Dim iDenominator As Integer = (igNodeCount * igNodeCount - igNodeCount) / 2.0
        Dim iDistinctConnectedPairNodeCount As Integer
        If iDenominator = 0 OrElse igArrowCount = 0 Then
            Return 0.0
        End If
        Dim iArrowSmallerNodeNumber() As Integer = New Integer((igArrowCount)) {}
        Dim iArrowBiggerNodeNumber() As Integer = New Integer((igArrowCount)) {}
        Dim iArrow As Integer
        ' Putting the smaller node number first makes an arrow and its reverse produce identical
        ' pairs.
        For iArrow = 1 To igArrowCount
            If igArrowSource(iArrow) < igArrowTarget(iArrow) Then
                iArrowSmallerNodeNumber(iArrow) = igArrowSource(iArrow)
                iArrowBiggerNodeNumber(iArrow) = igArrowTarget(iArrow)
            Else
                iArrowSmallerNodeNumber(iArrow) = igArrowTarget(iArrow)
                iArrowBiggerNodeNumber(iArrow) = igArrowSource(iArrow)
            End If
        Next iArrow
        'Sort the pairs
        Sort.QuickSortNumbersWithNumbers(iArrowSmallerNodeNumber, iArrowBiggerNodeNumber, 1, igArrowCount)
        'Count distinct pairs
        iDistinctConnectedPairNodeCount = 1
        ' Counting differences from the previous entry relies on equal pairs being adjacent after
        ' the sort; the count starts at 1 for the first pair.
        For iArrow = 2 To igArrowCount
            If iArrowSmallerNodeNumber(iArrow) <> iArrowSmallerNodeNumber(iArrow - 1) OrElse iArrowBiggerNodeNumber(iArrow) <> iArrowBiggerNodeNumber(iArrow - 1) Then iDistinctConnectedPairNodeCount += 1
        Next iArrow
        Return iDistinctConnectedPairNodeCount / iDenominator
    End Function
    ''' <summary>
    ''' Works like the parameterless version, but on arrays and counts supplied by the caller.
    ''' iNodeCount is only read.
    ''' </summary>
    Private Function f_UndirectedNetworkDensity(ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef iNodeCount As Integer, ByVal iArrowCount As Integer) As Double
        Dim iDenominator As Integer = (iNodeCount * iNodeCount - iNodeCount) / 2.0
        Dim iDistinctConnectedPairNodeCount As Integer
        If iDenominator = 0 OrElse iArrowCount = 0 Then
            Return 0.0
        End If
        Dim iArrowSmallerNodeNumber() As Integer = New Integer((iArrowCount)) {}
        Dim iArrowBiggerNodeNumber() As Integer = New Integer((iArrowCount)) {}
        Dim iArrow As Integer
        For iArrow = 1 To iArrowCount
            If iArrowSource(iArrow) < iArrowTarget(iArrow) Then
                iArrowSmallerNodeNumber(iArrow) = iArrowSource(iArrow)
                iArrowBiggerNodeNumber(iArrow) = iArrowTarget(iArrow)
            Else
                iArrowSmallerNodeNumber(iArrow) = iArrowTarget(iArrow)
                iArrowBiggerNodeNumber(iArrow) = iArrowSource(iArrow)
            End If
        Next iArrow
        'Sort the pairs
        Sort.QuickSortNumbersWithNumbers(iArrowSmallerNodeNumber, iArrowBiggerNodeNumber, 1, iArrowCount)
        'Count distinct pairs
        iDistinctConnectedPairNodeCount = 1
        For iArrow = 2 To iArrowCount
            If iArrowSmallerNodeNumber(iArrow) <> iArrowSmallerNodeNumber(iArrow - 1) OrElse iArrowBiggerNodeNumber(iArrow) <> iArrowBiggerNodeNumber(iArrow - 1) Then iDistinctConnectedPairNodeCount += 1
        Next iArrow
        Return iDistinctConnectedPairNodeCount / iDenominator
    End Function
    ''' <summary>
    ''' Reads a tab-separated file of node name and information, and stores the second field in
    ''' sgNodeInfo for each matching node. A missing file leaves everything unchanged.
    ''' </summary>
    Private Sub LoadNodeInfo(ByRef sNodeInfoFile As String)
        If System.IO.File.Exists(sNodeInfoFile) = False Then Exit Sub
        Dim sr As StreamReader
        Dim s, sa() As String
        Dim iNode As Integer
        'First make a trie of the node names
        Dim sNodeNamesAsUnsearchableTerms() As String
        Dim iTrieWordPointer() As Integer
        Dim iTrieNextWordPointer() As Integer
        Dim iTrieWords As Integer
        ' The node names are loaded into a trie once so that each file line needs only one lookup.
        LoadNodeNamesIntoTrie(sNodeNamesAsUnsearchableTerms, iTrieWordPointer, iTrieNextWordPointer, iTrieWords, True)
        sr = New StreamReader((sNodeInfoFile))
        s = sr.ReadLine
        Do Until s Is Nothing
            If s <> "" Then
                ' Empty lines and lines with no tab are skipped, and fields after the second are
                ' ignored.
                If s.IndexOf(vbTab) >= 0 Then
                    sa = s.Split(ControlChars.Tab)
                    ' The first field is lowercased before lookup. The position returned is used
                    ' directly as the node number, and 0 or less means no match.
                    iNode = Trie.i_GetTriePositionForString(sa(0).ToLower, sNodeNamesAsUnsearchableTerms, iTrieWordPointer, iTrieNextWordPointer, iTrieWords, True)
                    If iNode > 0 Then
                        ' An empty second field keeps the existing information. When a node
                        ' appears on several lines, the last non-empty value wins.
                        If sa(1) <> "" Then sgNodeInfo(iNode) = sa(1)
                    End If
                End If
            End If
            s = sr.ReadLine
        Loop
        sr.Close()
    End Sub

End Class
