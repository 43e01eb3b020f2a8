Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math 'there is also Microsoft.VisualBasic.Math which has higher precedence for things like Min and Max
Imports System.Net.Http
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Network
    Inherits Form
    'scrapnet has form1 in a module and form2 in a class, with classes containing more than one form...

    'Define constants and constant-sized arrays
    Const MAX_NODES As Integer = 10000 '65535 is the max any variable can count to due to limitations of unsigned 16-bit integer storage, 2147483647 is max for signed 32-bit integer
    ''' <summary>
    ''' 200000 arrows over MAX_NODES of 10000 allows an average of 20 arrows per node (200000 /
    ''' 10000). Both are compile-time constants, so changing either needs a rebuild.
    ''' </summary>
    Const MAX_ARROWS As Integer = 200000

    'Reference to the GraphStructureAnalysisEnvironment (Network Analysis Environment manager)

    'NODE DATA
    'The graph has a name
    Public sgGraphName As String
    'Each graph needs a default font in which node names will be drawn
    Public fntgDefaultFont As Font
    'Each graph has a default arrow colour
    'Each graph has a default node name colour and default node URL colour that can overridden by colouring individual nodes
    'Number of nodes in the graph
    Public igNodeCount As Integer
    'X and Y coordinates for each node can be changed by user so graph re-drawn
    'Is a node selected for colouring, repositioning etc.
    'The name of a node can be hidden so that only the links are shown
    'A node or an arrow can be clicked to show other information in text box. This shows the node name and is set as a global var so that the information on same node persists at all stages of drawing the network, with or without node names
    'Each node can be given a different display size
    'The size of the border can be changed as well
    'The fill colour can be changed as well
    'The boundary colour can also be changed
    'Every node will have a name
    'A node may have extra information, e.g. to dislay on clicking
    'Nodes may be square (rectangular) or elliptical (oval) in shape. Default is rectangular
    'The font to draw node name in can be changed
    'Some nodes may be pinned so they cannot be moved by the layout algorithms
    'Ignore information nodes (titles, keys) when normalizing the graph by fiddling (flipping) its axes in Fruchterman-Reingold layout algorithm
    Private igInformationalNodes As Integer 'backward compatibility. in previous versions there was one informational node called title
    ''' <summary>
    ''' In VB.NET one As clause at the end of a declaration list types every name in it, so all four
    ''' key bounds are Integer and start at 0 until assigned.
    ''' </summary>
    Private igKeyMinX, igKeyMinY, igKeyMaxX, igKeyMaxY As Integer

    'ARROW DATA
    'Remember whether the program has calculated twin ids for the graph. Program will only do this once for each graph loaded
    'Number of arrows stored
    Public igArrowCount As Integer
    'Unique source and target for each arrow
    'Each arrow has a twin, which is itself for unidirectional connections; or its bidirectional twin if it belongs to a bidirectional pair
    'To display multiple arrows when the program loads recalculate X and Y displacement for each arrow
    'This will allow arrows to have different strengths and be displayed with different thicknesses
    'Allow arrows to have different colours
    'Arrows may have extra information to display
    Public sgArrowInfo() As String
    ''' <summary>
    ''' Arrow information is held in a separate list with its own source and target arrays, not in
    ''' one slot per arrow, so positions in this list need not match arrow indices.
    ''' </summary>
    Public igArrowInfoSource() As Integer
    Public igArrowInfoTarget() As Integer
    ''' <summary>
    ''' This count covers only sgArrowInfo, igArrowInfoSource and igArrowInfoTarget and is kept
    ''' apart from igArrowCount, so the two counts can differ.
    ''' </summary>
    Public igArrowInfoCount As Integer

    'Filename of Pajek file to load on demand (obtained by Open File Dialog MOved to Form 1
    Public sgPajekFileToLoad As String

    'Define variables related to screen drawing
    'Coords for when the mouse moves down and then up
    Private igMouseDownX, igMouseDownY As Integer
    ''' <summary>
    ''' The single-As rule applies here as well: both mouse-up fields are Integer. For example, down
    ''' at (100, 40) and up at (130, 25) differ by +30 in X and -15 in Y. Screen Y grows downwards,
    ''' so a negative Y difference means the pointer ended higher than it started.
    ''' </summary>
    Private igMouseUpX, igMouseUpY As Integer

    'Define variables required to obtain bounding box (minimum values that x or y takes) for maintaining and printing a block of diagram
    Private igMinDrawnX, igMaxDrawnX, igMinDrawnY, igMaxDrawnY As Integer

    'Define offset variables. These are used to correct the distortion/displacement that would otherwise take place when printing

    'Number of pixels that correspond to 1 inch on the screen. Present conversion rate for a 9-inch NEC MDA monitor displayed full screen
    'with screen resolution set at 640 by 350 and size of graph window set at Form1 height 6105 and width 9330
    'Arrow selected for changing colour
    Private igSelectedArrow As Integer
    'Use title as a general message line
    Private bgUseTitle As Boolean
    'Print Dialog variable (for printing Network pictures)
    'Printer Document Variable (when sending network pictures to printer)

    ''' <summary>
    ''' This is the standard Windows Forms designer container. Components created with it are
    ''' disposed when the container is disposed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuStretchNetworkToFillScreen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUnpinNodes As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteSelectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectCommunityOfSelectedNode As System.Windows.Forms.MenuItem
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents mnuSelectAllReachableNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectCommunityOfSelectedNodeSymmetric As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMakeSymmetricNetwork As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPartition As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Setting Value outside the range Minimum to Maximum throws ArgumentOutOfRangeException, so
    ''' progress must be clamped before it is assigned.
    ''' </summary>
    Friend WithEvents prgProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents mnuNewmanFullPartition As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewmanMax As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewman2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewman4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewman8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewmanN As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewmanThreshold As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsSocSciBotNetwork As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeNodeShape As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVisitWebPageOfOneSelectedNode As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoadPajekOrWebNetwork As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddNewNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddNewArrow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRenameNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeSizesOfSelectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveArrow As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpQuick As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeBorderColours As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeBorderWidthOfSelectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColourConnectedNodesUndirected As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColourDirectedComponents As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColourBowTieModel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColourAllNodesMatchingText As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColourBordersOfAllNodesMatchingText As System.Windows.Forms.MenuItem
    Friend WithEvents mnuResizeBorderOfAllNodesMatchingText As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectNodesMatchingText As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectAllNodes As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDownloadSelectedNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDownloadSelectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectAllNodesOfAColour As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectAllNodesWithSameColourAsSelectedNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuArrowsHaveDifferentWidths As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeArrowColour As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetXCoord As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteWholeNetwork As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOnlineHelpManual As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMoveAllSelectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStretchSelectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetNewYCoordSelectedNodes As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The legacy StatusBar shows its StatusBarPanel objects only when ShowPanels is true;
    ''' otherwise only its own Text is displayed.
    ''' </summary>
    Friend WithEvents stbStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents sbpPanelMouseXY As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpPrintDimensions As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuShowScreenAndNetworkDimensions2 As System.Windows.Forms.MenuItem
    Friend WithEvents sbpInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents chkUseArrowWidthsInFR As System.Windows.Forms.CheckBox
    Friend WithEvents mnuLoadPajekPartition As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStats As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCountArrowsWithinAndBetweenGroups As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNodesCanHaveDifferentSizes As System.Windows.Forms.MenuItem
    Friend WithEvents txtNodeURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdChangeNodeProperties As System.Windows.Forms.Button
    Friend WithEvents txtNodeName As System.Windows.Forms.TextBox
    Friend WithEvents lblNodeID As System.Windows.Forms.Label
    Friend WithEvents mnuDrawNodeNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDrawNodeURLs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGetLabelsForNodesFromWebPageTitles As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeNodeNameColour As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeURLColour As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoGetNodeNames As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGetNodeNameFromHomePage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveHTMLImageMap As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeletePopularSearchEnginesStats As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeletePopularBlogsSocialNetworks As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNamePopularSites As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteNewsSites As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAllGraphTidying As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectAllDisconnectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuListTextForTwoNodes As System.Windows.Forms.MenuItem
End Class
