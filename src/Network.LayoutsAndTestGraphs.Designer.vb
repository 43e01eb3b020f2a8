Partial Class Network
    Inherits System.Windows.Forms.Form

    Dim GSAE As GraphStructureAnalysisEnvironment = New GraphStructureAnalysisEnvironment
    Dim cgDefaultArrowColour As Color = Color.Silver
    Dim cgDefaultNodeNameColour As Color = Color.Black
    Dim cgDefaultNodeURLColour As Color = Color.Black
    Dim igNodeX(MAX_NODES) As Integer
    Dim igNodeY(MAX_NODES) As Integer
    Dim bgNodeSelected(MAX_NODES) As Boolean
    Dim bgShowNodeName(MAX_NODES) As Boolean
    Dim bgShowNodeInfo(MAX_NODES) As Boolean
    Dim fgNodeSize(MAX_NODES) As Single
    Dim igNodeBorderWidth(MAX_NODES) As Integer
    Dim cgNodeFill(MAX_NODES) As Color
    Dim cgNodeBoundary(MAX_NODES) As Color
    Dim sgNodeName(MAX_NODES) As String
    Dim sgNodeInfo(MAX_NODES) As String
    Dim sgNodeShape(MAX_NODES) As String
    Dim fngNodeFont(MAX_NODES) As Font
    Dim bgPinNode(MAX_NODES) As Boolean
    Dim igKeyCols As Integer = 1
    Dim bgArrowTwinsCalculated As Boolean = False
    Dim igArrowSource(MAX_ARROWS) As Integer
    Dim igArrowTarget(MAX_ARROWS) As Integer
    Dim igArrowTwin(MAX_ARROWS) As Integer
    Dim igArrowDisplaceX(MAX_ARROWS) As Integer
    Dim igArrowDisplaceY(MAX_ARROWS) As Integer
    Dim fgArrowWidth(MAX_ARROWS) As Single
    Dim cgArrowColor(MAX_ARROWS) As Color
    Dim igPrinterOffsetX As Integer = 0
    Dim igPrinterOffsetY As Integer = 0
    Dim igPxIn As Integer = 96

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Property lblNodeInfo As Object

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents mnuNetwork As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents tctlTabs As System.Windows.Forms.TabControl
    Friend WithEvents mnuSaveGraph As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsPajek As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMultiplyArrowWidths As System.Windows.Forms.MenuItem
    Friend WithEvents mnuKey As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNodeInfo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuArrows As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem45 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFruchtermanReingoldLayoutMoveParentsOnly As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectNoNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectAllParentNodesAndRandomNodeFromNodePairs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectUnselectedNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuArrangeChildNodesEquallyAroundParentNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStarGraph As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFRVerbose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoadStarGraphExtra As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectNodesConnectedToOneOther As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHideSelectedNodeNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowSelectedNodeNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHideSelectedNodeURLs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowSelectedNodeURLs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHideChildNodeNameAndInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectChildNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectParentNodes As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents txtNodeInfoBox As System.Windows.Forms.TextBox
    Friend WithEvents mnuCalculateNetworkStatsForAllNetworksInFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalculateNetworkModularity As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColourNodesToOptimiseModularityOfNetwork As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowAllNodeNamesAndInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRenameAllNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShortenAcademicJournalNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDrawBoxAroundKey As System.Windows.Forms.MenuItem
End Class
