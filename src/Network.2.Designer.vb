Partial Class Network
    Inherits System.Windows.Forms.Form

    Dim GSAE As GraphStructureAnalysisEnvironment = New GraphStructureAnalysisEnvironment
    Dim cgDefaultArrowColour As Color = Color.Silver
    Dim cgDefaultNodeNameColour As Color = Color.Black
    Dim cgDefaultNodeURLColour As Color = Color.Black
    Dim igNodeX(10000) As Integer
    Dim igNodeY(10000) As Integer
    Dim bgNodeSelected(10000) As Boolean
    Dim bgShowNodeName(10000) As Boolean
    Dim bgShowNodeInfo(10000) As Boolean
    Dim fgNodeSize(10000) As Single
    Dim igNodeBorderWidth(10000) As Integer
    Dim cgNodeFill(10000) As Color
    Dim cgNodeBoundary(10000) As Color
    Dim sgNodeName(10000) As String
    Dim sgNodeInfo(10000) As String
    Dim sgNodeShape(10000) As String
    Dim fngNodeFont(10000) As Font
    Dim bgPinNode(10000) As Boolean
    Dim igKeyCols As Integer = 1
    Dim bgArrowTwinsCalculated As Boolean = False
    Dim igArrowSource(200000) As Integer
    Dim igArrowTarget(200000) As Integer
    Dim igArrowTwin(200000) As Integer
    Dim igArrowDisplaceX(200000) As Integer
    Dim igArrowDisplaceY(200000) As Integer
    Dim fgArrowWidth(200000) As Single
    Dim cgArrowColor(200000) As Color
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
