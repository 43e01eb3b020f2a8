Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

''' <summary>
''' The Network window and network files: each job through the window's own handlers,
''' opened the way the program's callers open it, and the rules the jobs rest on.
''' </summary>
Public Class NetworkTests
    ''' <summary>
    ''' Instance members of either visibility are matched, so the helpers below reach the form's
    ''' private handlers and fields by name. Shared members are not in these flags, so a shared
    ''' field or method would not be found.
    ''' </summary>
    Private Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ' Two groups of four nodes, each fully linked, joined by one edge 4-5
    Private Const TWO_GROUPS As String = "*Vertices 8" & vbLf & "1 ""A1""" & vbLf & "2 ""A2""" & vbLf & "3 ""A3""" & vbLf & "4 ""A4""" & vbLf &
        "5 ""B1""" & vbLf & "6 ""B2""" & vbLf & "7 ""B3""" & vbLf & "8 ""B4""" & vbLf & "*Edges" & vbLf &
        "1 2" & vbLf & "1 3" & vbLf & "1 4" & vbLf & "2 3" & vbLf & "2 4" & vbLf & "3 4" & vbLf &
        "5 6" & vbLf & "5 7" & vbLf & "5 8" & vbLf & "6 7" & vbLf & "6 8" & vbLf & "7 8" & vbLf & "4 5" & vbLf

    ' Directed diamond 1->2->4, 1->3->4, then 4->5: two shortest paths from 1 to 4 and to 5
    Private Const DIAMOND As String = "*Vertices 5" & vbLf & "1 ""S""" & vbLf & "2 ""L""" & vbLf & "3 ""R""" & vbLf & "4 ""J""" & vbLf & "5 ""T""" & vbLf &
        "*Arcs" & vbLf & "1 2" & vbLf & "1 3" & vbLf & "2 4" & vbLf & "3 4" & vbLf & "4 5" & vbLf

    ''' <summary>
    ''' Each call makes a new folder named with a 32-digit GUID, so tests never share or overwrite
    ''' each other's files. The folders are left in place afterwards.
    ''' </summary>
    Private Shared Function s_TempFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "networktests_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' Returns the full path, which the tests then give to the form as the file to load or queue as
    ''' a dialog answer.
    ''' </summary>
    Private Shared Function s_Write(ByVal sFolder As String, ByVal sName As String, ByVal sText As String) As String
        Dim sFile As String = Path.Combine(sFolder, sName)
        File.WriteAllText(sFile, sText)
        Return sFile
    End Function

    ''' <summary>Opens a network the way every caller does: set the file, show, lay out, stretch.</summary>
    Private Shared Function frm_Open(ByVal sPajekFile As String) As Network
        ' The file is set before Show because loading happens while the form starts up. The later
        ' test reads igNodeCount straight after Show, so the load has finished by then. DoEvents
        ' lets the start-up messages run before the layout works on the loaded graph.
        Dim f As New Network
        f.sgPajekFileToLoad = sPajekFile
        f.Show()
        Application.DoEvents()
        f.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
        ' A second DoEvents handles whatever the layout and stretch left queued, before the tests
        ' read node positions.
        f.StretchNetworkToFillScreen(0, 0)
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Every handler is called with the form as both target and sender and an empty EventArgs, the
    ''' shape of a menu or button click.
    ''' </summary>
    Private Shared Sub Click(ByVal f As Object, ByVal sHandler As String)
        ' Mono shows a file dialog in the same window each time, which TestDialogs answers only
        ' once, so each click gets new file and folder dialogs
        For Each p As PropertyInfo In f.GetType.GetProperties(BF)
            ' Each property typed as a FileDialog subclass (open or save) or as
            ' FolderBrowserDialog gets a new instance of its own type, made through its
            ' parameterless constructor.
            If GetType(FileDialog).IsAssignableFrom(p.PropertyType) OrElse p.PropertyType Is GetType(FolderBrowserDialog) Then p.SetValue(f, Activator.CreateInstance(p.PropertyType))
        Next
        ' The lookup is by name alone. An overloaded name raises AmbiguousMatchException, and a
        ' misspelt one gives Nothing and then a NullReferenceException. An exception thrown inside
        ' the handler arrives wrapped in a TargetInvocationException.
        f.GetType.GetMethod(sHandler, BF).Invoke(f, New Object() {f, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Arrays passed in are the same objects the method receives, so a method that fills them fills
    ''' the test's own arrays; the layout-rule test depends on this. Values returned through ByRef
    ''' parameters go back into args, not into the caller's variables.
    ''' </summary>
    Private Shared Function o_Call(ByVal f As Object, ByVal sMethod As String, ParamArray args() As Object) As Object
        Return f.GetType.GetMethod(sMethod, BF).Invoke(f, args)
    End Function

    ''' <summary>
    ''' For array fields this returns the form's own array, not a copy. Writing an element therefore
    ''' changes the form directly, and a reference kept by a test keeps showing the handlers'
    ''' updates for as long as the form keeps that array.
    ''' </summary>
    Private Shared Function o_Field(ByVal f As Object, ByVal sName As String) As Object
        Return f.GetType.GetField(sName, BF).GetValue(f)
    End Function

    ''' <summary>
    ''' Node arrays are 1-based, with element 0 unused. The whole name is compared, the first match
    ''' wins, and 0 means no node has the name, so callers check for a result above 0.
    ''' </summary>
    Private Shared Function i_Node(ByVal f As Network, ByVal sName As String) As Integer
        Dim sNames() As String = CType(o_Field(f, "sgNodeName"), String())
        For i As Integer = 1 To f.igNodeCount
            If sNames(i) = sName Then Return i
        Next
        Return 0
    End Function

    Private Shared Sub ScreenBounds(ByVal f As Network, ByRef iMinX As Integer, ByRef iMinY As Integer, ByRef iMaxX As Integer, ByRef iMaxY As Integer)
        ' Invoke copies ByRef results back into this Object array, so the four bounds are read
        ' from args afterwards. The fifth value, False, is passed through unchanged.
        Dim args() As Object = {0, 0, 0, 0, False}
        f.GetType.GetMethod("GetScreenDimensions", BF).Invoke(f, args)
        iMinX = CInt(args(0)) : iMinY = CInt(args(1)) : iMaxX = CInt(args(2)) : iMaxY = CInt(args(3))
    End Sub

    ''' <summary>Paints the window through its Paint handler onto a bitmap of its client size.</summary>
    Private Shared Function bmp_Paint(ByVal f As Network) As Bitmap
        ' The bitmap is at least 2000 by 1200 even when the window is smaller, so a pixel read at
        ' any node coordinate inside the screen bounds stays inside the image.
        Dim bmp As New Bitmap(Math.Max(f.Width, 2000), Math.Max(f.Height, 1200))
        Using g As Graphics = Graphics.FromImage(bmp)
            ' With a white background, the label check's brightness test (below 0.5) only fires
            ' where something dark was actually drawn.
            g.Clear(Color.White)
            ' The handler draws onto the bitmap's Graphics with a clip rectangle covering the
            ' whole image, so the picture lands in memory rather than on screen.
            o_Call(f, "frmNetwork_Paint", f, New PaintEventArgs(g, New Rectangle(0, 0, bmp.Width, bmp.Height)))
        End Using
        Return bmp
    End Function

    ' ---- Job 1: open a network --------------------------------------------------------------

    <Fact>
    Public Sub OpenNetwork_ShowsNodesLabelsAndArrowsWithSideFiles()
        ' Clears any queued answers and recorded messages left by an earlier test.
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        ' Node 1 carries a URL part and the label Alpha separated by a tab, named colours and x/y
        ' fractions. Node 2 uses box, an eight-digit hex ARGB fill and x_fact 20 as its size. Node
        ' 3 gives bare coordinates after its name. The third arc has no weight.
        Dim sNet As String = s_Write(sFolder, "people.net", "*Vertices 3" & vbLf &
            "1 ""alpha.example" & vbTab & "Alpha"" ellipse ic Blue bc Black x 0.1 y 0.2" & vbLf &
            "2 ""Beta"" box ic FF00C000 bc Red x_fact 20 y_fact 20 x 0.9 y 0.8" & vbLf &
            "3 ""Gamma"" 0.5 0.5 0" & vbLf &
            "*Arcs" & vbLf & "1 2 4" & vbLf & "2 3 1.5" & vbLf & "3 1" & vbLf)
        ' The side files share the base name people. The node line is keyed on Alpha, the label
        ' after the tab in node 1's name. The arrow line names its ends by the labels Alpha and
        ' Beta, then gives the text and the colour.
        s_Write(sFolder, "people.NodeInfo.txt", "Alpha" & vbTab & "first node" & vbLf)
        s_Write(sFolder, "people.ArrowInfo.txt", "Alpha" & vbTab & "Beta" & vbTab & "friends" & vbTab & "Magenta" & vbLf)
        TestDialogs.Ui(Sub()
                           Dim f As Network = frm_Open(sNet)
                           Try
                               Assert.Equal(3, f.igNodeCount)
                               Assert.Equal(3, f.igArrowCount)
                               Assert.Equal(Color.Blue, CType(o_Field(f, "cgNodeFill"), Color())(1))
                               ' The hex value is compared through ToArgb, because a colour built
                               ' from a number is not Equal to a named colour even when the ARGB
                               ' values match.
                               Assert.Equal(&HFF00C000, CType(o_Field(f, "cgNodeFill"), Color())(2).ToArgb)
                               ' The Pajek word box is expected to be stored as the shape Square.
                               Assert.Equal("Square", CType(o_Field(f, "sgNodeShape"), String())(2))
                               Assert.Equal(20.0F, CType(o_Field(f, "fgNodeSize"), Single())(2))
                               ' Widths 4 and 1.5 come from the arc weights; the unweighted arc "3
                               ' 1" is expected to get 1. Skip(1) drops the unused element 0.
                               Assert.Equal(New Single() {4, 1.5, 1}, CType(o_Field(f, "fgArrowWidth"), Single()).Skip(1).Take(3).ToArray)
                               Assert.Equal("first node", CType(o_Field(f, "sgNodeInfo"), String())(1))
                               ' Arrow 1 is the arc 1 2, the one the ArrowInfo line names by its
                               ' labels Alpha and Beta.
                               Assert.Equal(Color.Magenta, CType(o_Field(f, "cgArrowColor"), Color())(1))
                               Assert.Contains("Nodes: 3", f.lblAbout.Text)

                               ' Every node lies in the drawing area and is painted in its colour,
                               ' the arrow 1->2 in its own colour half way along
                               Dim iX() As Integer = CType(o_Field(f, "igNodeX"), Integer())
                               ' The arrays are read after the layout and stretch in frm_Open, so
                               ' these are the drawn positions.
                               Dim iY() As Integer = CType(o_Field(f, "igNodeY"), Integer())
                               Dim iMinX, iMinY, iMaxX, iMaxY As Integer
                               ScreenBounds(f, iMinX, iMinY, iMaxX, iMaxY)
                               For i As Integer = 1 To 3
                                   ' Here the lower bound is 0 rather than iMinX; a node only has
                                   ' to lie inside the window area.
                                   Assert.InRange(iX(i), 0, iMaxX)
                                   Assert.InRange(iY(i), 0, iMaxY)
                               Next
                               Using bmp As Bitmap = bmp_Paint(f)
                                   ' The pixel at each node's centre must be its fill: the named
                                   ' blue for node 1 and the hex colour for node 2.
                                   Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(iX(1), iY(1)).ToArgb)
                                   Assert.Equal(&HFF00C000, bmp.GetPixel(iX(2), iY(2)).ToArgb)
                                   ' Integer division gives the midpoint between the two centres,
                                   ' which lies on the straight line of arrow 1->2. That line is
                                   ' expected in the magenta read from the side file.
                                   Assert.Equal(Color.Magenta.ToArgb, bmp.GetPixel((iX(1) + iX(2)) \ 2, (iY(1) + iY(2)) \ 2).ToArgb)
                                   ' The label "Gamma" is drawn just right of and below node 3
                                   Dim bDark As Boolean = False
                                   ' The search covers a 39 by 9 pixel box. Any pixel darker than
                                   ' half brightness counts as label text, so the exact font and
                                   ' text width do not matter.
                                   For x As Integer = iX(3) + 2 To iX(3) + 40
                                       For y As Integer = iY(3) + 6 To iY(3) + 14
                                           If bmp.GetPixel(x, y).GetBrightness < 0.5 Then bDark = True
                                       Next
                                   Next
                                   Assert.True(bDark, "label not drawn")
                               End Using

                               ' The next network loaded keeps none of this one's node or arrow information
                               TestDialogs.Answer(s_Write(sFolder, "other.net", DIAMOND))
                               Click(f, "mnuLoadPajekOrWebNetwork_Click")
                               Assert.Null(CType(o_Field(f, "sgNodeInfo"), String())(1))
                               Assert.Equal(0, f.igArrowInfoCount)
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ' ---- Rule: Pajek parsing and writing round trip ------------------------------------------

    <Fact>
    Public Sub Pajek_SaveAndLoadRoundTrip_AndMatrixAndEdgesSections()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        ' Node 4's name carries a [KEY] prefix. The test expects it to be loaded as a key entry:
        ' it is not counted in igNodeCount, and its stored name drops the prefix.
        Dim sNet As String = s_Write(sFolder, "in.net", "*Vertices 4" & vbLf &
            "1 ""one.example" & vbTab & "One"" box ic Yellow bc Blue x_fact 12 y_fact 12 x 0.2 y 0.3" & vbLf &
            "2 ""Two"" ellipse ic FF102030 bc Black x 0.7 y 0.6" & vbLf &
            "3 ""Three"" x 0.4 y 0.9" & vbLf & "4 ""[KEY]Key one"" x 0.95 y 0.05" & vbLf &
            "*Arcs" & vbLf & "1 2 2.5" & vbLf & "2 3 1" & vbLf & "3 1 7" & vbLf)
        ' In the matrix file rows are sources and columns are targets; each non-zero cell is a
        ' weight.
        Dim sMatrix As String = s_Write(sFolder, "matrix.net", "*Vertices 3" & vbLf & "1 ""P""" & vbLf & "2 ""Q""" & vbLf & "3 ""R""" & vbLf &
            "*Matrix" & vbLf & "0 2 0" & vbLf & "0 0 1" & vbLf & "3 0 0" & vbLf)
        Dim sOut As String = Path.Combine(sFolder, "out.net")
        TestDialogs.Ui(Sub()
                           ' A window made with New instead of frm_Open runs no layout, so
                           ' positions stay as read from the x and y fractions. The round trip
                           ' compares exactly those positions.
                           Dim f As New Network With {.sgPajekFileToLoad = sNet}
                           Dim f2 As Network = Nothing
                           Try
                               f.Show()
                               ' Four vertex lines give a count of 3 because the key node is held
                               ' apart from the counted nodes, at index 4.
                               Assert.Equal(3, f.igNodeCount)
                               Assert.Equal("Key one", CType(o_Field(f, "sgNodeName"), String())(4))
                               ' Save with the key, then load the saved file into a second window
                               TestDialogs.Answer(sOut, "Yes")
                               Click(f, "mnuSaveAsPajek_Click")
                               ' Sizes are written with four decimals and the line starts with a
                               ' space. The name is written without its URL part.
                               Assert.Contains(" 1 ""One"" box ic Yellow bc Blue x_fact 12.0000", File.ReadAllText(sOut))
                               f2 = New Network With {.sgPajekFileToLoad = sOut}
                               f2.Show()
                               Assert.Equal(3, f2.igNodeCount)
                               Assert.Equal(1, CInt(o_Field(f2, "igInformationalNodes")))
                               ' For each field the four node entries (key node 4 included) or the
                               ' three arrow entries of both windows are compared.
                               For Each sField As String In {"sgNodeName", "sgNodeShape", "fgNodeSize", "cgNodeFill", "cgNodeBoundary", "igArrowSource", "igArrowTarget", "fgArrowWidth"}
                                   Dim a1 As Array = CType(o_Field(f, sField), Array), a2 As Array = CType(o_Field(f2, sField), Array)
                                   For i As Integer = 1 To If(sField.Contains("Arrow"), 3, 4)
                                       If sField = "sgNodeName" AndAlso i = 1 Then
                                           Assert.Equal("One", a2.GetValue(1)) ' a .net save keeps the name after the tab
                                       ElseIf sField = "sgNodeShape" Then
                                           ' Only whether the shape is Square is compared, so
                                           ' other shape words may change through the save as long
                                           ' as box stays Square.
                                           Assert.Equal(a1.GetValue(i) = "Square", a2.GetValue(i) = "Square")
                                       ElseIf sField.StartsWith("cg") Then
                                           ' Colours are compared through ToArgb, since a colour
                                           ' written as a name and read back as a number, or the
                                           ' other way round, would not be Equal.
                                           Assert.Equal(CType(a1.GetValue(i), Color).ToArgb, CType(a2.GetValue(i), Color).ToArgb)
                                       Else
                                           ' The remaining fields are compared as boxed values, so
                                           ' both the element type and the value must match.
                                           Assert.Equal(a1.GetValue(i), a2.GetValue(i))
                                       End If
                                   Next
                               Next
                               ' Positions pass through screen fractions in the file, so rounding
                               ' may move a node one pixel either way.
                               For i As Integer = 1 To 4
                                   Assert.InRange(CType(o_Field(f2, "igNodeX"), Integer())(i) - CType(o_Field(f, "igNodeX"), Integer())(i), -1, 1)
                                   Assert.InRange(CType(o_Field(f2, "igNodeY"), Integer())(i) - CType(o_Field(f, "igNodeY"), Integer())(i), -1, 1)
                               Next
                               ' The saved file uses *Arcs, so loading it turns arrow heads on.
                               Assert.True(f2.mnuDrawArrowsOnLines.Checked)

                               ' A *Matrix section gives one arrow per non-zero cell, row to column
                               TestDialogs.Answer(sMatrix)
                               ' Loading through f2's menu replaces its network with the matrix
                               ' one.
                               Click(f2, "mnuLoadPajekOrWebNetwork_Click")
                               Assert.Equal(3, f2.igArrowCount)
                               Dim iSrc() As Integer = CType(o_Field(f2, "igArrowSource"), Integer()), iTgt() As Integer = CType(o_Field(f2, "igArrowTarget"), Integer())
                               Dim fW() As Single = CType(o_Field(f2, "fgArrowWidth"), Single())
                               ' Each entry reads source-target:width. Row 1 "0 2 0" gives 1-2 of
                               ' width 2, row 2 gives 2-3 of width 1, row 3 "3 0 0" gives 3-1 of
                               ' width 3, and zero cells give no arrow.
                               Assert.Equal({"1-2:2", "2-3:1", "3-1:3"}, Enumerable.Range(1, 3).Select(Function(i) iSrc(i) & "-" & iTgt(i) & ":" & fW(i)).ToArray)

                               ' *Edges turns arrow heads off
                               TestDialogs.Answer(s_Write(sFolder, "edges.net", TWO_GROUPS))
                               Click(f2, "mnuLoadPajekOrWebNetwork_Click")
                               Assert.Equal(8, f2.igNodeCount)
                               ' The 13 edge lines are expected to give 13 arrows, not one per
                               ' direction.
                               Assert.Equal(13, f2.igArrowCount)
                               Assert.False(f2.mnuDrawArrowsOnLines.Checked)

                               ' The analysis environment saves an *Arcs file with the weights it read
                               Dim GSAE As New GraphStructureAnalysisEnvironment
                               Dim iM(,) As Integer = Nothing, iI() As Integer = Nothing, iJ() As Integer = Nothing, iV() As Integer = Nothing, iLinks, iNodes As Integer
                               Dim sLabels() As String = Nothing, sName As String = "", sCaption As String = "", sOut2 As String = Path.Combine(sFolder, "out2.net")
                               GSAE.LoadNetworkFromFile(Nothing, iM, iI, iJ, iV, iLinks, sLabels, iNodes, sName, sCaption, sNet)
                               ' The Yes answers a question the save asks before writing.
                               TestDialogs.Answer("Yes")
                               GSAE.SaveNetworkToFile(New SaveFileDialog, iM, iI, iJ, iV, iLinks, sLabels, iNodes, sName, sCaption, Nothing, sOut2)
                               ' Contains on the line array matches a whole line, so " 3 1 7" must
                               ' be a full line, leading space included, with the weight 7 from
                               ' the input arc "3 1 7".
                               Assert.Contains(" 3 1 7", File.ReadAllLines(sOut2))
                           Finally
                               f.Dispose()
                               ' f2 stays Nothing if an assertion fails before it is made, hence
                               ' the check.
                               If f2 IsNot Nothing Then f2.Dispose()
                           End Try
                       End Sub)
    End Sub

    ' ---- Job 2: layouts -------------------------------------------------------------------------

    <Fact>
    Public Sub Layouts_KeepNodesOnScreenAndPlaceThemAsNamed()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        ' Rewrites the vertex count to 9 and adds a ninth vertex, Alone, after B4. The edges are
        ' unchanged, so node 9 has no links.
        Dim sNet As String = s_Write(sFolder, "groups.net", TWO_GROUPS.Replace("*Vertices 8", "*Vertices 9").Replace("8 ""B4""", "8 ""B4""" & vbLf & "9 ""Alone"""))
        TestDialogs.Ui(Sub()
                           Dim f As Network = frm_Open(sNet)
                           Try
                               ' The arrays are read once. The handlers below must update these
                               ' same arrays for the later asserts to see the new positions.
                               Dim iX() As Integer = CType(o_Field(f, "igNodeX"), Integer()), iY() As Integer = CType(o_Field(f, "igNodeY"), Integer())
                               Dim iMinX, iMinY, iMaxX, iMaxY As Integer
                               ScreenBounds(f, iMinX, iMinY, iMaxX, iMaxY)
                               ' Euclidean distance in pixels between the drawn centres of two
                               ' nodes, given by index.
                               Dim fDistance As Func(Of Integer, Integer, Double) = Function(a, b) Math.Sqrt((iX(a) - iX(b)) ^ 2 + (iY(a) - iY(b)) ^ 2)

                               Click(f, "mnuRandomLayout_Click")
                               For i As Integer = 1 To 9
                                   ' A random layout must keep every node within the full screen
                                   ' bounds, minimum included.
                                   Assert.InRange(iX(i), iMinX, iMaxX)
                                   Assert.InRange(iY(i), iMinY, iMaxY)
                               Next

                               ' Circular: all nodes at the same distance from the centre
                               Click(f, "mnuCircular_Click")
                               ' Radius of each node from the middle of the screen bounds. A
                               ' spread of at most 2 pixels allows for rounding to whole pixels.
                               Dim fRadii = Enumerable.Range(1, 9).Select(Function(i) Math.Sqrt((iX(i) - (iMinX + iMaxX) / 2) ^ 2 + (iY(i) - (iMinY + iMaxY) / 2) ^ 2)).ToList
                               Assert.InRange(fRadii.Max - fRadii.Min, 0, 2)

                               ' Fruchterman-Reingold: each group closer together than to the other,
                               ' the lone node moved to the network's middle
                               Click(f, "mnuFruchtermanReingoldLayout_Click")
                               ' Averages four pairs inside the groups (1-2, 2-3 in A; 6-7, 7-8 in
                               ' B) and three pairs across them (1-7, 2-8, 3-6). For example, an
                               ' inside mean of 50 needs an across mean above 75.
                               Dim fInside As Double = (fDistance(1, 2) + fDistance(2, 3) + fDistance(6, 7) + fDistance(7, 8)) / 4
                               Dim fAcross As Double = (fDistance(1, 7) + fDistance(2, 8) + fDistance(3, 6)) / 3
                               Assert.True(fInside * 1.5 < fAcross, fInside & " " & fAcross)
                               For i As Integer = 1 To 9
                                   Assert.InRange(iX(i), 0, iMaxX)
                                   Assert.InRange(iY(i), 0, iMaxY)
                               Next

                               ' Corners: the lone node goes to a corner of the drawn network
                               Click(f, "mnuPutUnconnectedNodesInCorners_Click")
                               Dim iMinDrawnX As Integer = CInt(o_Field(f, "igMinDrawnX")), iMaxDrawnX As Integer = CInt(o_Field(f, "igMaxDrawnX"))
                               ' Node 9 is the only unconnected node. It must sit 5 pixels inside
                               ' either the left or the right edge of the drawn network.
                               Assert.True(iX(9) = iMinDrawnX + 5 OrElse iX(9) = iMaxDrawnX - 5)

                               ' Stretch fills the width; the left-most node lands near the left edge
                               Click(f, "mnuStretchNetworkToFillScreen_Click")
                               Application.DoEvents()
                               ' After stretching, the left-most node must be within 30 pixels of
                               ' the left edge and the right-most beyond 60% of the maximum x.
                               Assert.InRange(Enumerable.Range(1, 9).Min(Function(i) iX(i)), 0, 30)
                               Assert.True(Enumerable.Range(1, 9).Max(Function(i) iX(i)) > iMaxX * 0.6)

                               ' Shrink: a node with one neighbour moves to 10 pixels beyond the two radii
                               Dim iLeaf As Integer = 9
                               ' The answers give source 1, target 9 and width 1, so Alone gets
                               ' node 1 as its only neighbour.
                               TestDialogs.Answer("1", "9", "1")
                               Click(f, "mnuAddNewArrow_Click")
                               ' The answer 10 is the gap in pixels that the assert below checks.
                               TestDialogs.Answer("10")
                               Click(f, "mnuShrinkLinesConnectingOthewiseIsolatedNodes_Click")
                               ' The expected distance is two of node 1's drawn radii plus the
                               ' 10-pixel gap, with 1 pixel either way for rounding. With a radius
                               ' of 5 the distance must lie between 19 and 21.
                               Dim fRadius As Single = CSng(o_Call(f, "f_NodeRadiusDrawn", 1))
                               Assert.InRange(fDistance(1, iLeaf), 2 * fRadius + 9, 2 * fRadius + 11)
                               ' A cancelled shrink moves nothing
                               TestDialogs.Answer("")
                               Click(f, "mnuShrinkLinesConnectingOthewiseIsolatedNodes_Click")
                               Assert.InRange(fDistance(1, iLeaf), 2 * fRadius + 9, 2 * fRadius + 11)
                               Assert.Equal("Operation cancelled. No change made.", TestDialogs.Seen.Last)

                               ' Children round a parent keep clear of its other parents, also across straight down
                               TestDialogs.Answer(s_Write(sFolder, "star.net", "*Vertices 9" & vbLf & String.Join(vbLf, Enumerable.Range(1, 9).Select(Function(i) i & " ""N" & i & """")) & vbLf &
                                   "*Edges" & vbLf & "1 2" & vbLf & "1 3" & vbLf & "1 4" & vbLf & "1 5" & vbLf & "1 6" & vbLf & "1 7" & vbLf & "2 8" & vbLf & "3 9" & vbLf))
                               Click(f, "mnuLoadPajekOrWebNetwork_Click")
                               ' Fetched again after the load, so the test works on the arrays
                               ' that hold the new network.
                               iX = CType(o_Field(f, "igNodeX"), Integer()) : iY = CType(o_Field(f, "igNodeY"), Integer())
                               ' After the leading 0, the first nine entries are X and the next
                               ' nine Y. Node 1 is at (300,300), node 2 at (348,212) up and to the
                               ' right, node 3 at (270,396) almost straight below, the leaves 4 to
                               ' 7 in a column at x 450, and 8 and 9 beyond 2 and 3.
                               Dim iStar() As Integer = {0, 300, 348, 270, 450, 450, 450, 450, 398, 220, 300, 212, 396, 310, 320, 330, 340, 212, 396}
                               For i As Integer = 1 To 9
                                   ' Positions are written directly into the form's arrays before
                                   ' the arrange command runs.
                                   iX(i) = iStar(i) : iY(i) = iStar(i + 9)
                               Next
                               Click(f, "mnuArrangeChildNodesEquallyAroundParentNodes_Click")
                               ' Angle measured clockwise from straight up, with -dy because
                               ' screen y grows downward. Straight down is ±π, so node 3 sits
                               ' close to that seam.
                               Dim fAngle As Func(Of Integer, Double) = Function(i) Math.Atan2(iX(i) - iX(1), iY(1) - iY(i))
                               For Each iChild As Integer In {4, 5, 6, 7}
                                   ' IEEERemainder wraps each difference into [-π, π], so a child
                                   ' just across the seam from node 3 is measured the short way
                                   ' round. Each leaf must stay at least 0.9 radians from both
                                   ' node 2 and node 3.
                                   Assert.InRange(Math.Abs(Math.IEEERemainder(fAngle(iChild) - fAngle(2), 2 * Math.PI)), 0.9, Math.PI)
                                   Assert.InRange(Math.Abs(Math.IEEERemainder(fAngle(iChild) - fAngle(3), 2 * Math.PI)), 0.9, Math.PI)
                               Next
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ' ---- Rule: layouts stay in their area and leave pinned nodes ---------------------------------

    <Fact>
    Public Sub LayoutRules_StayInAreaAndKeepPinnedNodes()
        ' No Reset here: the layout methods are called directly and no dialog is shown.
        TestDialogs.Ui(Sub()
                           Dim f As New Network
                           Try
                               Dim n As Integer = 30
                               Dim iX(n), iY(n), iSrc(n), iTgt(n) As Integer
                               Dim bPin(n), bMove(n) As Boolean
                               Dim fW(n) As Single
                               For i As Integer = 1 To n
                                   ' Builds a ring of 30 arrows, i to i+1, with 30 Mod 30 + 1
                                   ' closing it back to node 1. Each width is 1 and each node may
                                   ' move.
                                   iSrc(i) = i : iTgt(i) = i Mod n + 1 : fW(i) = 1 : bMove(i) = True
                               Next
                               ' Node 5 is pinned at (7,9), outside the area, so any move into the
                               ' area would show. bInArea skips it and the last two asserts check
                               ' that it stayed.
                               bPin(5) = True : iX(5) = 7 : iY(5) = 9
                               ' Area bounds are given as left, top, right, bottom, all inclusive.
                               Dim bInArea = Function(iLeft As Integer, iTop As Integer, iRight As Integer, iBottom As Integer) Enumerable.Range(1, n).All(Function(i) i = 5 OrElse (iX(i) >= iLeft AndAlso iX(i) <= iRight AndAlso iY(i) >= iTop AndAlso iY(i) <= iBottom))

                               ' Arguments: positions, pins, node count, then the area's left,
                               ' top, right and bottom. The positions are filled in place in the
                               ' test's arrays.
                               o_Call(f, "MakeRandomLayout", iX, iY, bPin, n, 100, 50, 400, 250)
                               Assert.True(bInArea(100, 50, 400, 250))
                               o_Call(f, "MakeCircularLayout", iX, iY, bPin, n, 100, 50, 400, 250)
                               ' The centre (250,150) is the middle of the area. Radius 100 is
                               ' half the 200-pixel height, the shorter side. Every unpinned node
                               ' must lie within 1 pixel of that circle.
                               Assert.True(Enumerable.Range(1, n).Where(Function(i) i <> 5).All(Function(i) Math.Abs(Math.Sqrt((iX(i) - 250) ^ 2 + (iY(i) - 150) ^ 2) - 100) <= 1))
                               ' Arguments: positions, pins, movable flags, node count, arrow ends
                               ' and widths, arrow count, area, then 0.3 and a flag. The comment
                               ' and asserts after the next call show that True keeps nodes inside
                               ' a circle.
                               o_Call(f, "MakeFruchtermanReingoldLayout", iX, iY, bPin, bMove, n, iSrc, iTgt, fW, n, 100, 50, 400, 250, 0.3, False)
                               Assert.True(bInArea(100, 50, 400, 250))
                               ' In a circle every moved node stays within the largest circle of the area
                               o_Call(f, "MakeFruchtermanReingoldLayout", iX, iY, bPin, bMove, n, iSrc, iTgt, fW, n, 100, 50, 400, 250, 0.3, True)
                               ' 101 allows one pixel of rounding beyond the radius of 100.
                               Assert.True(Enumerable.Range(1, n).Where(Function(i) i <> 5).All(Function(i) Math.Sqrt((iX(i) - 250) ^ 2 + (iY(i) - 150) ^ 2) <= 101))
                               ' After four layouts the pinned node is still at (7,9).
                               Assert.Equal(7, iX(5))
                               Assert.Equal(9, iY(5))
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ' ---- Job 3: editing -------------------------------------------------------------------------

    <Fact>
    Public Sub EditNodes_AddRenameSelectMergeHideAndDelete()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        Dim sNet As String = s_Write(sFolder, "groups.net", TWO_GROUPS)
        ' The lines are A1 and B, used by the file selection below.
        Dim sList As String = s_Write(sFolder, "names.txt", "A1" & vbLf & "B" & vbLf)
        TestDialogs.Ui(Sub()
                           Dim f As Network = frm_Open(sNet)
                           Try
                               ' These references stay valid through merge and delete, because the
                               ' asserts read shifted names through the same sNames array.
                               Dim bSel() As Boolean = CType(o_Field(f, "bgNodeSelected"), Boolean())
                               Dim sNames() As String = CType(o_Field(f, "sgNodeName"), String())

                               TestDialogs.Answer("Newcomer")
                               Click(f, "mnuAddNewNode_Click")
                               Assert.Equal(9, f.igNodeCount)
                               Assert.Equal("Newcomer", sNames(9))
                               Assert.Contains("Nodes: 9", f.lblAbout.Text)

                               TestDialogs.Answer("A")
                               Click(f, "mnuSelectNodesMatchingText_Click")
                               ' Only A1 to A4 contain "A"; the B nodes and Newcomer do not.
                               Assert.Equal({1, 2, 3, 4}, Enumerable.Range(1, 9).Where(Function(i) bSel(i)).ToArray)
                               TestDialogs.Answer(sList)
                               Click(f, "mnuSelectNodesMatchingLinesInFile_Click")
                               ' The file selection replaces the earlier one. A1 matches node 1
                               ' and B matches B1 to B4 (5 to 8), while nodes 2 to 4 are no longer
                               ' selected.
                               Assert.Equal({1, 5, 6, 7, 8}, Enumerable.Range(1, 9).Where(Function(i) bSel(i)).ToArray)

                               ' Selection by the colour of a selected node
                               CType(o_Field(f, "cgNodeFill"), Color())(3) = Color.Green
                               CType(o_Field(f, "cgNodeFill"), Color())(6) = Color.Green
                               o_Call(f, "SelectNode", 3)
                               ' Every node whose fill equals node 3's is selected, which is 3 and
                               ' 6, and all others are cleared.
                               Click(f, "mnuSelectAllNodesWithSameColourAsSelectedNode_Click")
                               Assert.Equal({3, 6}, Enumerable.Range(1, 9).Where(Function(i) bSel(i)).ToArray)
                               ' A cancelled colour dialog leaves the selected nodes' colour
                               Click(f, "mnuChangeColour_Click")
                               Assert.Equal(Color.Green, CType(o_Field(f, "cgNodeFill"), Color())(3))

                               ' Node 9 becomes the subject of the rename, resize and hide-name
                               ' commands below.
                               o_Call(f, "SelectNode", 9)
                               TestDialogs.Answer("Renamed")
                               Click(f, "mnuRenameNode_Click")
                               Assert.Equal("Renamed", sNames(9))
                               TestDialogs.Answer("33")
                               Click(f, "mnuChangeSizesOfSelectedNodes_Click")
                               Assert.Equal(33.0F, CType(o_Field(f, "fgNodeSize"), Single())(9))
                               Click(f, "mnuHideSelectedNodeNames_Click")
                               Assert.False(CType(o_Field(f, "bgShowNodeName"), Boolean())(9))

                               ' Merge B1 and B2: B1 keeps all their arrows, without duplicates or self-links
                               o_Call(f, "SelectNode", 5) : bSel(6) = True
                               TestDialogs.Answer("Yes")
                               Click(f, "mnuMergeSelectedNodes_Click")
                               Assert.Equal(8, f.igNodeCount)
                               ' B1 keeps index 5 and B2 goes, so B3 moves down from 7 to 6.
                               Assert.Equal("B3", sNames(6))
                               ' Of the 13 arrows, 5-6 becomes a self-link and is dropped. 6-7 and
                               ' 6-8 duplicate 5-7 and 5-8 and are dropped too, leaving 13 - 3 =
                               ' 10.
                               Assert.Equal(10, f.igArrowCount)

                               ' Delete A4 with its four arrows
                               o_Call(f, "SelectNode", 4)
                               TestDialogs.Answer("Yes")
                               ' This handler deletes the selected nodes once the Yes is given.
                               Click(f, "mnu_Click")
                               Assert.Equal(7, f.igNodeCount)
                               ' A4's arrows 1-4, 2-4, 3-4 and 4-5 go, so 10 - 4 = 6.
                               Assert.Equal(6, f.igArrowCount)
                               ' B1 moves from 5 to 4. IndexOf from index 1 over the 7 live names
                               ' checks that no A4 is left.
                               Assert.Equal("B1", sNames(4))
                               Assert.Equal(-1, Array.IndexOf(sNames, "A4", 1, 7))

                               ' The URL half becomes its STLD or country name; the name half stays
                               sNames(1) = "www.agency.gov.br" & vbTab & "A1" : sNames(2) = "fr" & vbTab & "A2"
                               TestDialogs.Answer("3", "No")
                               Click(f, "mnuReplaceURLsWithTLDs_Click")
                               ' Only the part before the tab changes; the label A1 stays.
                               Assert.Equal("gov.br" & vbTab & "A1", sNames(1))
                               TestDialogs.Answer("No")
                               Click(f, "mnuReplaceTLDsWithCountryNames_Click")
                               Assert.Equal("France" & vbTab & "A2", sNames(2))
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ''' <summary>
    ''' Adds, removes and mirrors diamond arrows, scales their widths, then adds a title and keys
    ''' and checks the box drawn round the key.
    ''' </summary>
    <Fact>
    Public Sub EditArrowsKeysAndTitle_AddDeleteSymmetriseAndKeyBox()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        Dim sNet As String = s_Write(sFolder, "diamond.net", DIAMOND)
        TestDialogs.Ui(Sub()
                           Dim f As Network = frm_Open(sNet)
                           Try
                               Dim iSrc() As Integer = CType(o_Field(f, "igArrowSource"), Integer()), iTgt() As Integer = CType(o_Field(f, "igArrowTarget"), Integer())
                               TestDialogs.Answer("5", "1", "2")
                               Click(f, "mnuAddNewArrow_Click")
                               ' The five diamond arcs plus one make 6, and arrow 6 must start at
                               ' node 5.
                               Assert.Equal(6, f.igArrowCount)
                               Assert.Equal(5, iSrc(6))
                               TestDialogs.Answer("1", "2")
                               Click(f, "mnuRemoveArrow_Click")
                               ' Removing arrow 1->2 leaves five: 1-3, 2-4, 3-4, 4-5 and 5-1.
                               Assert.Equal(5, f.igArrowCount)
                               TestDialogs.Answer("Yes")
                               Click(f, "mnuMakeSymmetricNetwork_Click")
                               ' The five remaining arrows mirrored make ten. The next assert
                               ' checks that each arrow has its reverse among the ten.
                               Assert.Equal(10, f.igArrowCount)
                               Assert.True(Enumerable.Range(1, 10).All(Function(a) Enumerable.Range(1, 10).Any(Function(b) iSrc(b) = iTgt(a) AndAlso iTgt(b) = iSrc(a))))
                               TestDialogs.Answer("2")
                               Click(f, "mnuMultiplyArrowWidths_Click")
                               ' The expected 24 is twice 12, the width total of the ten arrows
                               ' before scaling.
                               Assert.Equal(24.0F, CType(o_Field(f, "fgArrowWidth"), Single()).Skip(1).Take(10).Sum)
                               ' A cancelled constant width leaves the widths as they are
                               TestDialogs.Answer("", "OK")
                               Click(f, "mnuSetAllArrowStrengthsConstant_Click")
                               Assert.Equal(24.0F, CType(o_Field(f, "fgArrowWidth"), Single()).Skip(1).Take(10).Sum)

                               ' Title, then a key of the fill colours, drawn with a box round it
                               bmp_Paint(f).Dispose()
                               TestDialogs.Answer("Network title")
                               Click(f, "mnuAddTitle_Click")
                               ' Only node 2 changes fill, so the key gets two entries.
                               CType(o_Field(f, "cgNodeFill"), Color())(2) = Color.Blue
                               Click(f, "mnuAddKey_Click")
                               ' The title and two key entries make three informational nodes.
                               ' They are appended after the five nodes, at 6, 7 and 8, and the
                               ' entries are named 1 and 2.
                               Assert.Equal(3, CInt(o_Field(f, "igInformationalNodes")))
                               Dim sNames() As String = CType(o_Field(f, "sgNodeName"), String())
                               Assert.Equal({"Network title", "1", "2"}, {sNames(6), sNames(7), sNames(8)})
                               Using bmp As Bitmap = bmp_Paint(f)
                                   Dim iKeyMinY As Integer = CInt(o_Field(f, "igKeyMinY")), iKeyMaxX As Integer = CInt(o_Field(f, "igKeyMaxX"))
                                   Assert.True(iKeyMaxX > 0)
                                   ' The box's right edge is expected 4 pixels right of the key's
                                   ' largest x. The pixel 5 below the key's top must be black.
                                   Dim iBoxRight As Integer = iKeyMaxX + 4
                                   Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(iBoxRight, iKeyMinY + 5).ToArgb)
                               End Using
                               ' A new key replaces the old one
                               TestDialogs.Answer("Yes")
                               ' Yes replaces the old key, so the count stays at three rather than
                               ' growing.
                               Click(f, "mnuAddKey_Click")
                               Assert.Equal(3, CInt(o_Field(f, "igInformationalNodes")))
                               ' A key of five entries arranged in two columns takes two columns
                               CType(o_Field(f, "cgNodeFill"), Color())(3) = Color.Orange
                               CType(o_Field(f, "cgNodeFill"), Color())(4) = Color.Green
                               CType(o_Field(f, "cgNodeFill"), Color())(5) = Color.Yellow
                               ' Nodes 1 to 5 now have five different fills, so the new key has
                               ' five entries at 7 to 11 after the title at 6.
                               TestDialogs.Answer("Yes", "2")
                               Click(f, "mnuAddKey_Click")
                               bmp_Paint(f).Dispose()
                               Click(f, "mnuArrangeKeyInTwoColumns_Click")
                               ' Skip(7).Take(5) covers entries 7 to 11. Two distinct X values
                               ' means two columns.
                               Assert.Equal(2, CType(o_Field(f, "igNodeX"), Integer()).Skip(7).Take(5).Distinct.Count)
                               TestDialogs.Answer("Yes")
                               Click(f, "mnuRemoveKey_Click")
                               ' Removing the key leaves only the title.
                               Assert.Equal(1, CInt(o_Field(f, "igInformationalNodes")))
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ''' <summary>
    ''' Drives the mouse and key handlers directly, with nodes placed at known pixels.
    ''' </summary>
    <Fact>
    Public Sub MouseAndKeys_SelectDragMoveAndDelete()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        Dim sNet As String = s_Write(sFolder, "diamond.net", DIAMOND)
        TestDialogs.Ui(Sub()
                           Dim f As Network = frm_Open(sNet)
                           Try
                               Dim iX() As Integer = CType(o_Field(f, "igNodeX"), Integer()), iY() As Integer = CType(o_Field(f, "igNodeY"), Integer())
                               Dim bSel() As Boolean = CType(o_Field(f, "bgNodeSelected"), Boolean())
                               Dim Mouse = Sub(sHandler As String, x As Integer, y As Integer) o_Call(f, sHandler, f, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
                               ' After the leading 0, entries 1 to 5 are X and entries 7 to 11 are
                               ' Y. That places node 1 at (100,100), 2 at (200,100), 3 at
                               ' (200,200), 4 at (300,150) and 5 at (400,150).
                               Dim iPlace() As Integer = {0, 100, 200, 200, 300, 400, 0, 100, 100, 200, 150, 150}
                               For i As Integer = 1 To 5
                                   iX(i) = iPlace(i) : iY(i) = iPlace(i + 6)
                               Next

                               ' Drag node 1 to a free spot
                               Mouse("frmNetwork_MouseDown", 102, 101)
                               Mouse("frmNetwork_MouseUp", 50, 300)
                               Assert.Equal({50, 300}, {iX(1), iY(1)})
                               Assert.Contains("About last clicked node #1", f.txtNodeInfoBox.Text)

                               ' A click on a node selects it and leaves it in place
                               Mouse("frmNetwork_MouseDown", 301, 151)
                               Mouse("frmNetwork_MouseUp", 301, 151)
                               Assert.Equal({4}, Enumerable.Range(1, 5).Where(Function(i) bSel(i)).ToArray)
                               Assert.Equal({300, 150}, {iX(4), iY(4)})

                               ' Drag a rectangle round nodes 2 and 3
                               Mouse("frmNetwork_MouseDown", 180, 80)
                               Mouse("frmNetwork_MouseUp", 220, 220)
                               Assert.Equal({2, 3}, Enumerable.Range(1, 5).Where(Function(i) bSel(i)).ToArray)

                               ' Arrow keys move the selected nodes by a pixel; Delete removes them
                               f.ActiveControl = Nothing
                               o_Call(f, "frmNetwork_KeyDown", f, New KeyEventArgs(Keys.Right))
                               ' iY(1) - 200 shows node 1 still at y 300. Nodes 2 and 3 move from
                               ' x 200 to 201, and node 4 stays at 300.
                               Assert.Equal({100, 201, 201, 300}, {iY(1) - 200, iX(2), iX(3), iX(4)})
                               TestDialogs.Answer("Yes")
                               ' Deleting nodes 2 and 3 removes their arrows 1-2, 1-3, 2-4 and
                               ' 3-4, leaving only J->T.
                               o_Call(f, "frmNetwork_KeyDown", f, New KeyEventArgs(Keys.Delete))
                               Assert.Equal(3, f.igNodeCount)
                               Assert.Equal(1, f.igArrowCount)

                               ' A click on the remaining arrow (J to T) selects it
                               Mouse("frmNetwork_MouseDown", 350, 151)
                               Assert.Equal(1, CInt(o_Field(f, "igSelectedArrow")))
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ' ---- Job 4: partitions and statistics -----------------------------------------------------

    <Fact>
    Public Sub Partitions_NewmanModularityAndCluFile()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        Dim sNet As String = s_Write(sFolder, "groups.net", TWO_GROUPS)
        ' Classes: nodes 1-2 in 1, nodes 3-4 in 2, nodes 5-8 in 3.
        Dim sClu As String = s_Write(sFolder, "groups.clu", "*Vertices 8" & vbLf & "1" & vbLf & "1" & vbLf & "2" & vbLf & "2" & vbLf & "3" & vbLf & "3" & vbLf & "3" & vbLf & "3" & vbLf)
        ' Classes: nodes 1-4 in 1, nodes 5-8 in 2, the two groups of the network.
        Dim sClu2 As String = s_Write(sFolder, "two.clu", "*Vertices 8" & vbLf & "1" & vbLf & "1" & vbLf & "1" & vbLf & "1" & vbLf & "2" & vbLf & "2" & vbLf & "2" & vbLf & "2" & vbLf)
        TestDialogs.Ui(Sub()
                           Dim f As Network = frm_Open(sNet)
                           Try
                               Dim cFill() As Color = CType(o_Field(f, "cgNodeFill"), Color())
                               ' The Newman split must give each four-node group one colour,
                               ' different from the other group's.
                               Click(f, "mnuNewman2_Click")
                               Assert.True(cFill(1) = cFill(2) AndAlso cFill(2) = cFill(3) AndAlso cFill(3) = cFill(4))
                               Assert.True(cFill(5) = cFill(6) AndAlso cFill(6) = cFill(7) AndAlso cFill(7) = cFill(8))
                               Assert.NotEqual(cFill(1), cFill(5))

                               ' Q = 2 x (6/13 - (13/26)^2) for two 4-cliques joined by one edge
                               Click(f, "mnuCalculateNetworkModularity_Click")
                               ' Each group has 6 of the 13 edges inside it, and its degrees sum
                               ' to 13 of 26. So Q = 2 × (0.4615 − 0.25) = 0.4231, shown as 0.423.
                               Assert.Contains("modularity is 0.423", TestDialogs.Seen.Last)

                               TestDialogs.Answer(sClu, "No")
                               Click(f, "mnuLoadPajekPartition_Click")
                               ' Classes 1, 2 and 3 are expected to become Blue, Red and Yellow;
                               ' the No declines the shape display.
                               Assert.Equal({Color.Blue, Color.Blue, Color.Red, Color.Red, Color.Yellow}, cFill.Skip(1).Take(5).ToArray)
                               ' Two partitions may be shown as shapes instead
                               TestDialogs.Answer(sClu2, "Yes")
                               Click(f, "mnuLoadPajekPartition_Click")
                               ' With Yes and the two-group file, class 1 shows as Square and
                               ' class 2 as Circle.
                               Assert.Equal({"Square", "Square", "Square", "Square", "Circle"}, CType(o_Field(f, "sgNodeShape"), String()).Skip(1).Take(5).ToArray)

                               Click(f, "mnuCalculateNetworkStress_Click")
                               ' Only the heading of the stress message is checked.
                               Assert.Contains("Network stress", TestDialogs.Seen.Last)
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ''' <summary>
    ''' Centralities of the loaded network, of a file and of a folder, and the folder's network
    ''' statistics. In the diamond two shortest paths run from S to J and to T, one through each of
    ''' L and R, so L and R each get betweenness 1 and J gets 3.
    ''' </summary>
    <Fact>
    Public Sub Statistics_CentralitiesOfLoadedFileAndFolder()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        Dim sDiamond As String = s_Write(sFolder, "diamond.net", DIAMOND)
        ' The groups network goes in its own folder, so the folder-wide runs on sFolder find
        ' diamond.net as the only network.
        Dim sGroups As String = s_Write(s_TempFolder(), "groups.net", TWO_GROUPS)
        Dim sTable As String = Path.Combine(sFolder, "loaded_table.txt")
        Dim sCent As String = Path.Combine(sFolder, "file_cent.txt")
        Dim sStats As String = Path.Combine(sFolder, "network stats.txt")
        ' The first two numbers after each name (S 0 and 2, L 1 and 1, J 2 and 1) agree with the
        ' incoming and outgoing arcs of S, L and J.
        Dim sExpected() As String = {"S" & vbTab & "0.000" & vbTab & "2.000", "L" & vbTab & "1.000" & vbTab & "1.000", "J" & vbTab & "2.000" & vbTab & "1.000"}
        ' Betweenness in node order S, L, R, J, T. S->J and S->T each have two shortest paths,
        ' half through L and half through R, giving L and R 0.5 + 0.5 = 1. J is on every shortest
        ' path S->T, L->T and R->T, giving 3.
        Dim sBetweenness() As String = {"0.000", "1.000", "1.000", "3.000", "0.000"}
        Dim CheckTable = Sub(sFile As String)
                             Dim sLines() As String = File.ReadAllLines(sFile)
                             ' Five arcs over 5·4/2 = 10 node pairs give 0.5; over 5·4 = 20
                             ' ordered pairs they give 0.25.
                             Assert.StartsWith("Name [Density=0.5000, directed density = 0.2500]", sLines(0))
                             For Each s As String In sExpected
                                 Assert.Contains(sLines, Function(l) l.StartsWith(s))
                             Next
                             ' The last tab-separated field of each row after the header is the
                             ' betweenness.
                             Assert.Equal(sBetweenness, sLines.Skip(1).Select(Function(l) l.Split(ControlChars.Tab).Last).ToArray)
                         End Sub
        TestDialogs.Ui(Sub()
                           Dim f As Network = frm_Open(sDiamond)
                           Try
                               TestDialogs.Answer(sTable)
                               Click(f, "mnuCalculateCentralitiesForLoadedNetwork_Click")
                               CheckTable(sTable)

                               ' A file's centralities come from that file, not from the network shown
                               TestDialogs.Answer(sGroups)
                               Click(f, "mnuLoadPajekOrWebNetwork_Click")
                               TestDialogs.Answer(sDiamond, sCent)
                               Click(f, "mnuCalculateCentralitiesForNetworkFromFile_Click")
                               CheckTable(sCent)

                               File.Delete(sTable)
                               TestDialogs.Answer(sFolder)
                               Click(f, "mnuCalculateCentralitiesForNetworksInFolder_Click")
                               ' The folder run writes each network's table beside it, named after
                               ' the network with _cent.txt.
                               CheckTable(Path.Combine(sFolder, "diamond_cent.txt"))

                               TestDialogs.Answer(sFolder, sStats, "OK")
                               Click(f, "mnuCalculateNetworkStatsForAllNetworksInFolder_Click")
                               ' The stats line gives the file path, 5 nodes, 5 arcs, then 0.250
                               ' and 0.500, the two densities worked out in CheckTable.
                               Assert.Contains(sDiamond & vbTab & "5" & vbTab & "5" & vbTab & "0.250" & vbTab & "0.500", File.ReadAllText(sStats))
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ' ---- Rule: leading eigenvector and the Newman split ----------------------------------------

    <Fact>
    Public Sub Eigenvector_MostPositiveAndNewmanSplitOfTwoCommunities()
        ' Eigenvalues 3 (vector (1,1,0)), 1 and -6: the most positive is 3, not the largest in size
        Dim fM(3, 3) As Double
        ' Only the 1-2 block and cell (3,3) are set. Their eigenvalues are 3 and 1 from the block
        ' and -6 from the lone cell, so -6 has the largest size.
        fM(1, 1) = 2 : fM(1, 2) = 1 : fM(2, 1) = 1 : fM(2, 2) = 2 : fM(3, 3) = -6
        Dim fVector(3) As Double, fValue As Double
        GSAE_Matrices.ExtractMostPositiveEigenvector(fM, 3, 0.000001, 1000, fVector, fValue)
        ' The unit eigenvector (1,1,0)/√2 has about 0.7071 in each of its first two cells. The
        ' sign may come out either way, hence Abs, but the two cells must be equal and the third
        ' near zero.
        Assert.InRange(fValue, 2.999, 3.001)
        Assert.InRange(Math.Abs(fVector(1)), 0.7066, 0.7076)
        Assert.InRange(fVector(1) / fVector(2), 0.999, 1.001)
        Assert.InRange(fVector(3), -0.001, 0.001)

        ' Two triangles joined by edge 3-4, numbered so that the groups interleave
        Dim iOrder() As Integer = {0, 1, 3, 5, 2, 4, 6}
        Dim iA(6, 6) As Integer
        For Each e As Integer() In {New Integer() {1, 2}, New Integer() {1, 3}, New Integer() {2, 3}, New Integer() {4, 5}, New Integer() {4, 6}, New Integer() {5, 6}, New Integer() {3, 4}}
            ' Both directions are set, so the adjacency matrix is symmetric.
            iA(iOrder(e(0)), iOrder(e(1))) = 1 : iA(iOrder(e(1)), iOrder(e(0))) = 1
        Next
        Dim iCommunity(6) As Integer, iCommunityCount As Integer
        Dim GSAE As New GraphStructureAnalysisEnvironment
        GSAE.MakeNewmanCommunities(iA, 6, 0.0001, 1000, 0.0001, 6, iCommunity, iCommunityCount)
        ' The split must find exactly the two triangles despite the interleaved numbering.
        Assert.Equal(2, iCommunityCount)
        Assert.True(iCommunity(1) = iCommunity(3) AndAlso iCommunity(3) = iCommunity(5))
        Assert.True(iCommunity(2) = iCommunity(4) AndAlso iCommunity(4) = iCommunity(6))
        Assert.NotEqual(iCommunity(1), iCommunity(2))

        ' A submatrix keeps the group's members in node order
        Dim iSub(6, 6) As Integer
        ' Index 0 is unused; nodes 1, 3 and 5 are in group 1 and nodes 2, 4 and 6 in group 2.
        ' Asking for group 2 maps 2, 4 and 6 to rows and columns 1 to 3.
        GSAE_Matrices.MakeSubmatrix(iA, 6, New Integer() {0, 1, 2, 1, 2, 1, 2}, 2, iSub)
        ' (1,2) is edge 2-4, (2,3) is 4-6 and (3,1) is 6-2, all inside the triangle. The diagonal
        ' is zero.
        Assert.Equal({0, 1, 0, 1, 1, 0}, {iSub(1, 1), iSub(1, 2), iSub(2, 2), iSub(2, 3), iSub(3, 1), iSub(3, 3)})
    End Sub

    ' ---- Job 5: saving and printing --------------------------------------------------------------

    <Fact>
    Public Sub Save_WebMatrixImageMapAndPrintWithOffsets()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        ' Node 1 has a URL part and the label One, node 2 has only a URL-like name with no ic
        ' colour, and node 3 a plain name.
        Dim sNet As String = s_Write(sFolder, "sites.net", "*Vertices 3" & vbLf &
            "1 ""www.one.example" & vbTab & "One"" x 0.2 y 0.2" & vbLf & "2 ""two.example"" x 0.5 y 0.8" & vbLf & "3 ""Three"" x 0.8 y 0.3" & vbLf &
            "*Arcs" & vbLf & "1 2 3" & vbLf & "3 1 1" & vbLf)
        TestDialogs.Ui(Sub()
                           ' No layout runs, so positions come from the fractions, and the image
                           ' map and print checks use them as read.
                           Dim f As New Network With {.sgPajekFileToLoad = sNet}
                           Try
                               f.Show()
                               Dim iX() As Integer = CType(o_Field(f, "igNodeX"), Integer()), iY() As Integer = CType(o_Field(f, "igNodeY"), Integer())

                               TestDialogs.Answer(Path.Combine(sFolder, "sites.web"))
                               Click(f, "mnuSaveAsSocSciBotNetwork_Click")
                               ' The .web save keeps the whole name, tab included, and writes the
                               ' shape word ellipse after it.
                               Assert.Contains(" 1 ""www.one.example" & vbTab & "One"" ellipse", File.ReadAllText(Path.Combine(sFolder, "sites.web")))

                               TestDialogs.Answer(Path.Combine(sFolder, "matrix.txt"))
                               Click(f, "mnuExportNetworkToTextMatrix_Click")
                               ' The header row starts with a tab, and a tab inside a name becomes
                               ' a space. Each cell is the row-to-column arc weight with three
                               ' decimals: 3 for 1->2 and 1 for 3->1.
                               Assert.Equal({vbTab & "www.one.example One" & vbTab & "two.example" & vbTab & "Three",
                                             "www.one.example One" & vbTab & "0.000" & vbTab & "3.000" & vbTab & "0.000",
                                             "two.example" & vbTab & "0.000" & vbTab & "0.000" & vbTab & "0.000",
                                             "Three" & vbTab & "1.000" & vbTab & "0.000" & vbTab & "0.000"}, File.ReadAllLines(Path.Combine(sFolder, "matrix.txt")))

                               TestDialogs.Answer(Path.Combine(sFolder, "map.htm"))
                               Click(f, "mnuSaveHTMLImageMap_Click")
                               Dim sMap As String = File.ReadAllText(Path.Combine(sFolder, "map.htm"))
                               Assert.Contains("<area href=""http://www.one.example"" shape=""circle"" coords=""" & iX(1) & "," & iY(1) & ",10"" alt=""One""", sMap)
                               ' Node 2, whose name has no label part, also gets an area.
                               Assert.Contains("<area href=""http://two.example""", sMap)

                               ' The printed page is the drawing moved by the printing offsets
                               TestDialogs.Answer("30", "40")
                               Click(f, "mnuSetPrintingOffsets_Click")
                               ' The bitmap is 100 pixels larger than the window, so the drawing
                               ' shifted by the offsets still fits.
                               Using bmp As New Bitmap(f.Width + 100, f.Height + 100), g As Graphics = Graphics.FromImage(bmp)
                                   g.Clear(Color.White)
                                   Dim r As New Rectangle(0, 0, bmp.Width, bmp.Height)
                                   ' The print handler draws onto the bitmap. Margin and page
                                   ' bounds both cover the whole image.
                                   o_Call(f, "prdPrintDocument_PrintPage", f, New Printing.PrintPageEventArgs(g, r, r, New Printing.PageSettings))
                                   ' Node 2, which has no ic colour, is expected to print red at
                                   ' its centre moved 30 right and 40 down.
                                   Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(iX(2) + 30, iY(2) + 40).ToArgb)
                               End Using
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

    ' ---- Job 6: web nodes --------------------------------------------------------------------------

    ''' <summary>
    ''' A minimal HTTP proxy for the test: answers every request with the page stored for its host.
    ''' </summary>
    Private Shared Function lst_StartProxy(ByVal dicPages As Dictionary(Of String, String)) As TcpListener
        ' Port 0 lets the system choose a free port; the test reads it back from LocalEndpoint.
        Dim lst As New TcpListener(IPAddress.Loopback, 0)
        lst.Start()
        Dim t As New Thread(Sub()
                                Try
                                    Do
                                        ' Each connection serves one request and is closed after
                                        ' the answer, matching the Connection: close header.
                                        Using c As TcpClient = lst.AcceptTcpClient(), s As NetworkStream = c.GetStream()
                                            Dim sr As New StreamReader(s)
                                            ' A request sent through a proxy carries the absolute
                                            ' URL as its second space-separated word. Its Host
                                            ' picks the page, so any path on a host gets that
                                            ' host's page.
                                            Dim sHost As String = New Uri(sr.ReadLine().Split(" "c)(1)).Host
                                            ' Skips the headers up to the blank line. VB's =
                                            ' treats Nothing as "", so the end of the stream also
                                            ' ends this loop.
                                            Do While sr.ReadLine() <> ""
                                            Loop
                                            ' A host with no stored page gets an empty body, which
                                            ' is answered with 404.
                                            Dim sBody As String = If(dicPages.ContainsKey(sHost), dicPages(sHost), "")
                                            Dim bBody() As Byte = System.Text.Encoding.UTF8.GetBytes(sBody)
                                            ' Content-Length is the byte count of the UTF-8 body,
                                            ' not its character count.
                                            Dim bHead() As Byte = System.Text.Encoding.ASCII.GetBytes(If(sBody = "", "HTTP/1.1 404 Not Found", "HTTP/1.1 200 OK") & vbCrLf &
                                                "Content-Type: text/html" & vbCrLf & "Content-Length: " & bBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                                            s.Write(bHead, 0, bHead.Length)
                                            s.Write(bBody, 0, bBody.Length)
                                        End Using
                                    Loop
                                Catch ex As Exception
                                End Try
                            End Sub)
        ' A background thread blocked in AcceptTcpClient does not keep the process alive.
        t.IsBackground = True
        t.Start()
        Return lst
    End Function

    ''' <summary>
    ''' Fetches page titles and links through a local proxy that serves fixed pages.
    ''' </summary>
    <Fact>
    Public Sub WebNodes_TitlesAsLabelsAndLinksOfSelectedNode()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        ' Two web nodes and the arc 2->1; both hosts have pages in dicPages.
        Dim sNet As String = s_Write(sFolder, "web.net", "*Vertices 2" & vbLf & "1 ""www.alpha.example""" & vbLf & "2 ""beta.example""" & vbLf & "*Arcs" & vbLf & "2 1" & vbLf)
        Dim dicPages As New Dictionary(Of String, String) From {
            {"www.alpha.example", "<html><head><title>Alpha Research Group</title></head><body><a href=""http://gamma.example/"">g</a> <a href=""http://delta.example/x.htm"">d</a></body></html>"},
            {"beta.example", "<html><head><title>Beta Lab</title></head><body></body></html>"},
            {"gamma.example", "<html><body><a href=""http://epsilon.example/"">e</a></body></html>"},
            {"delta.example", "<html><body></body></html>"}}
        Dim lst As TcpListener = lst_StartProxy(dicPages)
        Dim oOldProxy As IWebProxy = WebRequest.DefaultWebProxy
        ' The proxy is replaced for all WebRequest traffic in the process, and restored in the
        ' Finally even if an assert fails.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(lst.LocalEndpoint, IPEndPoint).Port & "/")
        Try
            TestDialogs.Ui(Sub()
                               Dim f As Network = frm_Open(sNet)
                               Try
                                   Dim sNames() As String = CType(o_Field(f, "sgNodeName"), String())
                                   Click(f, "mnuGetLabelsForNodesFromWebPageTitles_Click")
                                   ' Each title is appended after a tab to the node's original
                                   ' name.
                                   Assert.Equal("www.alpha.example" & vbTab & "Alpha Research Group", sNames(1))
                                   Assert.Equal("beta.example" & vbTab & "Beta Lab", sNames(2))

                                   o_Call(f, "SelectNode", 1)
                                   Click(f, "mnuDownloadSelectedNode_Click")
                                   Assert.Equal(4, f.igNodeCount)
                                   Assert.Equal({"gamma.example", "delta.example/x.htm"}, {sNames(3), sNames(4)})
                                   Dim iSrc() As Integer = CType(o_Field(f, "igArrowSource"), Integer()), iTgt() As Integer = CType(o_Field(f, "igArrowTarget"), Integer())
                                   ' The new arrows come after the existing 2-1, in the order the
                                   ' links appear on the page.
                                   Assert.Equal({"2-1", "1-3", "1-4"}, Enumerable.Range(1, f.igArrowCount).Select(Function(a) iSrc(a) & "-" & iTgt(a)).ToArray)

                                   ' Two levels deep: the links of a page that is already a node come from that node
                                   TestDialogs.Answer("2", "", "")
                                   Click(f, "mnuDownloadSelectedNodes_Click")
                                   Assert.Equal("epsilon.example", sNames(5))
                                   ' Gamma's page adds epsilon and the arrow 3-5. Delta's page has
                                   ' no links, and 1-3 and 1-4 are not added again.
                                   Assert.Equal({"2-1", "1-3", "1-4", "3-5"}, Enumerable.Range(1, f.igArrowCount).Select(Function(a) iSrc(a) & "-" & iTgt(a)).ToArray)
                               Finally
                                   f.Dispose()
                               End Try
                           End Sub)
        Finally
            WebRequest.DefaultWebProxy = oOldProxy
            ' Stopping the listener also ends the proxy thread through its catch.
            lst.Stop()
        End Try
    End Sub

    ' ---- Job 7: columns of text into a network -------------------------------------------------

    <Fact>
    Public Sub ConvertTextToNetwork_CoOccurrenceAndCosine()
        TestDialogs.Reset()
        Dim sFolder As String = s_TempFolder()
        ' Authors (column 1) and the words they used (column 2)
        Dim sText As String = s_Write(sFolder, "words.txt", "Author" & vbTab & "Word" & vbLf &
            "ann" & vbTab & "cat" & vbLf & "bob" & vbTab & "cat" & vbLf & "ann" & vbTab & "dog" & vbLf & "cy" & vbTab & "fish" & vbLf & "bob" & vbTab & "dog" & vbLf)
        Dim sNet As String = Path.Combine(sFolder, "authors.net")
        TestDialogs.Ui(Sub()
                           Dim f As New ConvertTextToNetwork
                           Try
                               f.txtNodeColumn.Text = "1"
                               f.txtConnectionColumn.Text = "2"
                               f.chkIgnore1stRow.Checked = True
                               f.optDirect.Checked = False
                               ' Column 1 holds authors (the nodes) and column 2 words (the links
                               ' between them). The header row is skipped, and this first run
                               ' makes no cosine files.
                               f.chkCalculateCosineSimilarityNetworks.Checked = False
                               ' The answers are the input file, the output .net path and an OK to
                               ' the closing message.
                               TestDialogs.Answer(sText, sNet, "OK")
                               Click(f, "cmdMakeNetwork_Click")
                               Assert.Equal("Finished!", TestDialogs.Seen.Last)

                               ' ann and bob share two words; cy shares none
                               Dim n As New Network With {.sgPajekFileToLoad = sNet}
                               Try
                                   n.Show()
                                   Dim sNames() As String = CType(o_Field(n, "sgNodeName"), String())
                                   ' i_Node returns 0 for a missing name, hence the > 0 check.
                                   Dim iAnn As Integer = i_Node(n, "ann"), iBob As Integer = i_Node(n, "bob"), iCy As Integer = i_Node(n, "cy")
                                   Assert.True(iAnn > 0 AndAlso iBob > 0 AndAlso iCy > 0)
                                   Dim iSrc() As Integer = CType(o_Field(n, "igArrowSource"), Integer()), iTgt() As Integer = CType(o_Field(n, "igArrowTarget"), Integer())
                                   Dim fW() As Single = CType(o_Field(n, "fgArrowWidth"), Single())
                                   ' ann and bob both used cat and dog, so an arrow from ann to
                                   ' bob with positive width must exist.
                                   Assert.Contains(Enumerable.Range(1, n.igArrowCount), Function(a) iSrc(a) = iAnn AndAlso iTgt(a) = iBob AndAlso fW(a) > 0)
                                   ' cy used only fish, which no one else used, so no arrow may
                                   ' touch cy.
                                   Assert.DoesNotContain(Enumerable.Range(1, n.igArrowCount), Function(a) iSrc(a) = iCy OrElse iTgt(a) = iCy)
                               Finally
                                   n.Dispose()
                               End Try

                               ' Cosine: ann and bob use the same words (1.000), cy none of theirs
                               f.chkCalculateCosineSimilarityNetworks.Checked = True
                               TestDialogs.Answer(sText, sNet, "OK")
                               Click(f, "cmdMakeNetwork_Click")
                               ' The cosine table is named from the output's base name plus an
                               ' underscore, in the same folder.
                               Dim sCosine() As String = File.ReadAllLines(Path.Combine(sFolder, "authors_.txt"))
                               Assert.Equal(vbTab & "ann" & vbTab & "bob" & vbTab & "cy", sCosine(0))
                               ' ann's and bob's word vectors are both {cat, dog}, so cosine = 2 /
                               ' (√2·√2) = 1. cy shares no word with ann, giving 0.
                               Assert.Equal("ann" & vbTab & "1.000" & vbTab & "1.000" & vbTab & "0.000", sCosine(1))
                               Assert.True(File.Exists(Path.Combine(sFolder, "authors_vectors.txt")))
                           Finally
                               f.Dispose()
                           End Try
                       End Sub)
    End Sub

End Class
