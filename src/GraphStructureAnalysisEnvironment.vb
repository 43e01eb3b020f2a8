''' <summary>
''' Keeps one directed, integer-weighted network in memory in three shapes: a square adjacency
''' matrix, parallel source/target/value link-list arrays, and a target list whose per-source start
''' and end pointers mark each node's run of arrows. Loaders read Pajek, binary source-target and
''' tab-indented link-structure files, choosing by file extension, and savers write those formats
''' back, converting shape as a format requires. The FromFileOrMemory methods reuse whichever class
''' field holds data, checked as target list, then link list, then matrix, and open a file only when
''' none does. Analyses built on these shapes count in/out links, symmetrise or reverse arrows, grow
''' flow-based communities from seeds and split a symmetric matrix recursively by its leading
''' eigenvector.
''' </summary>
Friend Class GraphStructureAnalysisEnvironment
    ''' <summary>
    ''' Starting capacity of the link arrays in LoadSourceTargetFile; those arrays double whenever
    ''' the link count reaches the capacity, so this sets just the first allocation.
    ''' </summary>
    Private igGsaeDefaultLinkListSize As Integer = 40000
    ''' <summary>
    ''' Caps the first arc-list allocation in LoadPajekFile and seeds the key array size in
    ''' ConvertBinaryToLinkStructureFile. The latter doubles this field in place when keys overflow,
    ''' so the larger value carries into later calls on the same instance.
    ''' </summary>
    Private igGsaeDefaultMaxNodes As Integer = 10000
    Private igGsaeDefaultMatrixSize As Integer = 1000

    'a sort of container variables
    Public igLinkMatrix(,) As Integer 'link matrix
    ''' <summary>
    ''' igLinkSource, igLinkTarget and igLinkValue are parallel: entry k, for k from 1 to
    ''' igLinkCount, describes one arrow. The FromFileOrMemory methods hand these same arrays to
    ''' callers, so changes made there reach the stored network.
    ''' </summary>
    Private igLinkSource() As Integer 'link list - row vector should be source IDs
    Private igLinkTarget() As Integer 'link list - column vector should be target IDs
    Private igLinkValue() As Integer 'link list - the magnitude of each of the IDs
    Private igLinkCount As Integer 'count of links including duplicates
    ''' <summary>
    ''' Target-list form: igLinkTargetList and igLinkTargetListValue hold arrow targets and weights
    ''' grouped by source, and for source n the inclusive range igNodeLinkTargetsStart(n) to
    ''' igNodeLinkTargetsEnd(n) picks out its arrows. A node with no arrows holds 0 and -1, so a For
    ''' loop over its range runs zero times.
    ''' </summary>
    Private igLinkTargetList() As Integer 'the list of targets in the links (i.e. to nodes), including duplicates
    Private igLinkTargetListValue() As Integer 'the list of associated values for the links (i.e. to nodes), including duplicates
    Private igNodeLinkTargetsStart() As Integer 'used for sorted list of sources (i.e. from nodes), start pointer
    Private igNodeLinkTargetsEnd() As Integer 'used for sorted list of sources (i.e. from nodes), end pointer
    ''' <summary>
    ''' A positive value here makes the FromFileOrMemory loaders prefer the target list over the
    ''' link-list and matrix fields.
    ''' </summary>
    Private igLinkTargetListCount As Integer 'the number of links
    ''' <summary>
    ''' Labels are indexed by node ID from 1, so the array needs at least igNodeCount + 1 elements.
    ''' </summary>
    Public sgNodeLabels() As String 'the key of nodes/node numbers
    Public igNodeCount As Integer 'the number of nodes
    Public sgNetworkName As String 'the network name for the currently loaded network, can be set to the file name or something else
    ''' <summary>
    ''' Filled by CalculateInlinkAndOutlinkCountsForMatrix: igInlinkCount and igOutlinkCount sum
    ''' link weights per node, while igInlinkingNodes and igOutlinkedNodes count neighbours joined
    ''' by a weight above zero.
    ''' </summary>
    Public igInlinkCount() As Integer
    Public igOutlinkCount() As Integer
    Public igInlinkingNodes() As Integer
    Public igOutlinkedNodes() As Integer

    ''' <summary>
    ''' Converts a file from one format to another through local arrays, leaving the stored network
    ''' untouched. Whatever shape the loader fills, matrix or link list, is passed straight to
    ''' SaveNetworkToFile, which picks the output format from the save dialog's extension and
    ''' derives the shape that format needs. The progress bar steps through 1, 2 and 3 around the
    ''' two calls.
    ''' </summary>
    Public Sub LoadMatrixFileAndSaveInNewFormat(ByRef ofdOpen As OpenFileDialog, ByRef sfdSave As SaveFileDialog, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar)
        Dim i_Matrix(,) As Integer = Nothing, i_SI() As Integer = Nothing, i_SJ() As Integer = Nothing, i_V() As Integer = Nothing, i_LinkCount As Integer
        Dim s_Keys() As String = Nothing, i_KeyCount As Integer = Nothing, s_NetworkName As String = Nothing
        prgProgress.Maximum = 3 : prgProgress.Value = 1
        LoadNetworkFromFile(ofdOpen, i_Matrix, i_SI, i_SJ, i_V, i_LinkCount, s_Keys, i_KeyCount, s_NetworkName, sFormCaption)
        prgProgress.Maximum = 3 : prgProgress.Value = 2
        SaveNetworkToFile(sfdSave, i_Matrix, i_SI, i_SJ, i_V, i_LinkCount, s_Keys, i_KeyCount, s_NetworkName, sFormCaption, prgProgress)
        prgProgress.Maximum = 3 : prgProgress.Value = 3
    End Sub

    ''' <summary>
    ''' Walks igLinkMatrix once with rows as sources and columns as targets, so the matrix must be
    ''' at least (igNodeCount + 1) square. Example: with M(1,2) = 3 and M(3,1) = 2 on three nodes,
    ''' node 1 gets outlink count 3, outlinked nodes 1, inlink count 2 and inlinking nodes 1; node 2
    ''' gets inlink count 3; node 3 gets outlink count 2.
    ''' </summary>
    Public Sub CalculateInlinkAndOutlinkCountsForMatrix()
        Dim i_FromNode As Integer 'from node ID/number
        Dim i_ToNode As Integer 'to node ID/number
        ' With no nodes the four result arrays are left as they were rather than resized.
        If igNodeCount < 1 Then Exit Sub
        ' ReDim without Preserve zeroes the counters, so repeated calls recount from scratch
        ' instead of adding to earlier totals.
        ReDim igInlinkCount(igNodeCount)
        ReDim igOutlinkCount(igNodeCount)
        ReDim igInlinkingNodes(igNodeCount)
        ReDim igOutlinkedNodes(igNodeCount)
        For i_FromNode = 1 To igNodeCount
            For i_ToNode = 1 To igNodeCount
                ' Diagonal entries are skipped, so a self-link adds to no count.
                If i_FromNode <> i_ToNode Then
                    igInlinkCount(i_ToNode) += igLinkMatrix(i_FromNode, i_ToNode)
                    ' Weights are summed as they are, so a negative entry lowers the link total,
                    ' but only entries above zero count as a neighbour.
                    If igLinkMatrix(i_FromNode, i_ToNode) > 0 Then igInlinkingNodes(i_ToNode) += 1
                    igOutlinkCount(i_FromNode) += igLinkMatrix(i_FromNode, i_ToNode)
                    If igLinkMatrix(i_FromNode, i_ToNode) > 0 Then igOutlinkedNodes(i_FromNode) += 1
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Drops the matrix, link list and labels and zeroes igLinkCount and igNodeCount, which are the
    ''' tests the FromFileOrMemory methods use for their link-list and matrix branches.
    ''' </summary>
    Public Sub EraseNetworkFromMemory()
        igLinkMatrix = Nothing : igLinkSource = Nothing : igLinkTarget = Nothing : igLinkValue = Nothing : igLinkCount = 0 : igNodeCount = 0
        sgNodeLabels = Nothing : sgNetworkName = ""
    End Sub

    ''' <summary>
    ''' Loads a chosen file straight into the class fields so that later FromFileOrMemory calls can
    ''' reuse it without another dialog.
    ''' </summary>
    Public Sub LoadMatrixFileAndSaveInMemory(ByRef ofdOpen As OpenFileDialog, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar)
        prgProgress.Maximum = 2 : prgProgress.Value = 1
        ' Keeps a reference to the current matrix so the load can be checked for having allocated
        ' a new one.
        Dim i_PreviousMatrix(,) As Integer = igLinkMatrix
        LoadNetworkFromFile(ofdOpen, igLinkMatrix, igLinkSource, igLinkTarget, igLinkValue, igLinkCount, sgNodeLabels, igNodeCount, sgNetworkName, sFormCaption)
        ' LoadPajekFile allocates a new matrix only for a *Matrix section and does not reset the
        ' link count there, so a stale igLinkCount from an earlier load would make later calls
        ' pick the old link list over the new matrix. Zeroing it whenever a new matrix arrived
        ' makes the matrix the active shape.
        If igLinkMatrix IsNot i_PreviousMatrix Then igLinkCount = 0
        prgProgress.Maximum = 2 : prgProgress.Value = 2
    End Sub

    ''' <summary>
    ''' Returns the network as a matrix, taking it from memory when possible. Stored shapes are
    ''' tried in the order target list, link list, matrix; only when none holds data is a file
    ''' opened. The second block then converts whichever local was filled into iMatrix.
    ''' </summary>
    Public Sub LoadNetworkFromFileOrMemoryIntoMatrix(ByRef ofdOpen As OpenFileDialog, ByRef iMatrix(,) As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar, Optional ByRef sFileName As String = "")
        Dim i_SI() As Integer = Nothing, i_SJ() As Integer = Nothing, i_V() As Integer = Nothing, i_LinkCount As Integer 'link source, target, value by link/arrow ID and link count
        Dim i_TargetList() As Integer = Nothing, i_TargetListValue() As Integer = Nothing 'target and link values list
        Dim i_NodeLinksStart() As Integer = Nothing, i_NodeLinksEnd() As Integer = Nothing 'start and end pointers on the target list
        Dim i_LinkTargetListCount As Integer 'count of the target list
        If igLinkTargetListCount > 0 Then
            ' Array assignments here copy references, so the locals point at the stored arrays;
            ' the conversion below reads them without changing them.
            i_TargetList = igLinkTargetList : i_TargetListValue = igLinkTargetListValue : i_NodeLinksStart = igNodeLinkTargetsStart : i_NodeLinksEnd = igNodeLinkTargetsEnd : i_LinkTargetListCount = igLinkTargetListCount : iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels
        ElseIf igLinkCount > 0 Then
            iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels : i_SI = igLinkSource : i_SJ = igLinkTarget : i_V = igLinkValue : i_LinkCount = igLinkCount
        ElseIf igNodeCount > 0 Then
            ' In this branch the caller receives igLinkMatrix itself, so edits made afterwards,
            ' such as symmetrising, change the stored network too.
            iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels : iMatrix = igLinkMatrix
        Else
            LoadNetworkFromFile(ofdOpen, iMatrix, i_SI, i_SJ, i_V, i_LinkCount, sNodeLabels, iNodeCount, sNetworkName, sFormCaption)
        End If
        ' Which shape arrived is read from which local count is positive, so these checks must
        ' keep the same priority as the branches above.
        If i_LinkTargetListCount > 0 Then
            ConvertTargetListToMatrix(iNodeCount, i_TargetList, i_TargetListValue, i_LinkTargetListCount, i_NodeLinksStart, i_NodeLinksEnd, iMatrix)
        ElseIf i_LinkCount > 0 Then
            ' Duplicate source-target pairs collapse into one cell, with the later link's value
            ' winning.
            ConvertLinkListToMatrix(i_SI, i_SJ, i_V, i_LinkCount, iNodeCount, iMatrix)
        ElseIf iNodeCount > 0 Then
        Else
            ' Reached when the dialog was cancelled, the file type was not recognised or loading
            ' left every count at zero.
            MsgBox("Error, unable to load data!")
        End If
    End Sub

    ''' <summary>
    ''' Loads the named file into the class fields without a dialog, since a non-empty file name
    ''' bypasses it in LoadNetworkFromFile, and then makes igLinkMatrix hold the result.
    ''' </summary>
    Public Sub LoadMatrixFromFile(ByRef sFileName As String, ByRef ofdOpen As OpenFileDialog, ByRef sFormCaption As String)
        Dim i_SI() As Integer = Nothing, i_SJ() As Integer = Nothing, i_V() As Integer = Nothing, i_LinkCount As Integer 'link source, target, value by link/arrow ID and link count
        LoadNetworkFromFile(ofdOpen, igLinkMatrix, i_SI, i_SJ, i_V, i_LinkCount, sgNodeLabels, igNodeCount, sgNetworkName, sFormCaption, sFileName)
        ' Overrides the name the loader set, which is the full path for the link-list formats,
        ' with the result of s_GetFileNameOfFile.
        sgNetworkName = s_GetFileNameOfFile(sFileName)
        Dim i_TargetList() As Integer = Nothing, i_TargetListValue() As Integer = Nothing 'target and link values list
        Dim i_NodeLinksStart() As Integer = Nothing, i_NodeLinksEnd() As Integer = Nothing 'start and end pointers on the target list
        Dim i_LinkTargetListCount As Integer 'count of the target list
        If i_LinkTargetListCount > 0 Then
            ConvertTargetListToMatrix(igNodeCount, i_TargetList, i_TargetListValue, i_LinkTargetListCount, i_NodeLinksStart, i_NodeLinksEnd, igLinkMatrix)
        ElseIf i_LinkCount > 0 Then
            ' For link-list formats the matrix is rebuilt from the local link arrays; those arrays
            ' are not stored, so igLinkSource and igLinkCount keep whatever they held before.
            ConvertLinkListToMatrix(i_SI, i_SJ, i_V, i_LinkCount, igNodeCount, igLinkMatrix)
        ElseIf igNodeCount > 0 Then
        Else
            MsgBox("Error, unable to load matrix data!")
        End If
    End Sub

    ''' <summary>
    ''' Returns the network as a link list, using the same memory-first priority as the matrix
    ''' version. A link list from memory or from a file needs no conversion; a target list gets its
    ''' source column rebuilt, and a matrix is scanned into links.
    ''' </summary>
    Public Sub LoadNetworkFromFileOrMemoryIntoLinkList(ByRef ofdOpen As OpenFileDialog, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar, Optional ByRef sFileName As String = "")
        Dim i_Matrix(,) As Integer = Nothing 'matrix
        Dim i_TargetList() As Integer = Nothing, i_TargetListValue() As Integer = Nothing 'target and link values list
        Dim i_NodeLinksStart() As Integer = Nothing, i_NodeLinksEnd() As Integer = Nothing 'start and end pointers on the target list
        Dim i_LinkTargetListCount As Integer 'count of the target list
        If igLinkTargetListCount > 0 Then
            i_TargetList = igLinkTargetList : i_TargetListValue = igLinkTargetListValue : i_NodeLinksStart = igNodeLinkTargetsStart : i_NodeLinksEnd = igNodeLinkTargetsEnd : i_LinkTargetListCount = igLinkTargetListCount : iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels
        ElseIf igLinkCount > 0 Then
            ' The caller receives the stored link-list arrays themselves, not copies.
            iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels : iLinkListI = igLinkSource : iLinkListJ = igLinkTarget : iLinkListValue = igLinkValue : iLinkListCount = igLinkCount
        ElseIf igNodeCount > 0 Then
            iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels : i_Matrix = igLinkMatrix
        Else
            LoadNetworkFromFile(ofdOpen, i_Matrix, iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, sNodeLabels, iNodeCount, sNetworkName, sFormCaption)
        End If
        If i_LinkTargetListCount > 0 Then
            ConvertTargetListToLinkList(iNodeCount, i_TargetList, i_TargetListValue, i_LinkTargetListCount, i_NodeLinksStart, i_NodeLinksEnd, iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount)
        ElseIf iLinkListCount > 0 Then
        ElseIf iNodeCount > 0 Then
            ' A matrix from memory, or a Pajek *Matrix section, reaches here when the link count
            ' is zero and is expanded row by row.
            ConvertMatrixToLinkList(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iNodeCount, i_Matrix)
        Else
            MsgBox("Error, unable to load data!")
        End If
    End Sub

    ''' <summary>
    ''' Returns the network as a target list with per-source pointers, trying memory first as the
    ''' other loaders do. A link list is sorted by source and its columns become the target list; a
    ''' matrix goes through a link list first.
    ''' </summary>
    Public Sub LoadNetworkFromFileOrMemoryIntoTargetList(ByRef ofdOpen As OpenFileDialog, ByRef iLinkTargetList() As Integer, ByRef iLinkTargetListValue() As Integer, ByRef iNodeLinkTargetsStart() As Integer, ByRef iNodeLinkTargetsEnd() As Integer, ByRef iLinkTargetListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar, Optional ByRef sFileName As String = "")
        Dim i_SI() As Integer = Nothing, i_SJ() As Integer = Nothing, i_V() As Integer = Nothing, i_LinkCount As Integer 'link source, target, value by link/arrow ID and link count
        Dim i_Matrix(,) As Integer = Nothing 'matrix
        If igLinkTargetListCount > 0 Then
            iLinkTargetList = igLinkTargetList : iLinkTargetListValue = igLinkTargetListValue : iNodeLinkTargetsStart = igNodeLinkTargetsStart : iNodeLinkTargetsEnd = igNodeLinkTargetsEnd : iLinkTargetListCount = igLinkTargetListCount : iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels
        ElseIf igLinkCount > 0 Then
            iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels : i_SI = igLinkSource : i_SJ = igLinkTarget : i_V = igLinkValue : i_LinkCount = igLinkCount
        ElseIf igNodeCount > 0 Then
            iNodeCount = igNodeCount : sNodeLabels = sgNodeLabels : i_Matrix = igLinkMatrix
        Else
            LoadNetworkFromFile(ofdOpen, i_Matrix, i_SI, i_SJ, i_V, i_LinkCount, sNodeLabels, iNodeCount, sNetworkName, sFormCaption)
        End If
        ' A target list copied from memory has already set this count, so no conversion is needed.
        If iLinkTargetListCount > 0 Then
        ElseIf i_LinkCount > 0 Then
            ' The returned target list and values are the very arrays passed in as the link list's
            ' target and value columns, so with a link list from memory they are the stored
            ' igLinkTarget and igLinkValue arrays, which the sort inside the conversion works on.
            ConvertLinkListToTargetList(i_SI, i_SJ, i_V, i_LinkCount, iNodeCount, iLinkTargetList, iLinkTargetListValue, iLinkTargetListCount, iNodeLinkTargetsStart, iNodeLinkTargetsEnd)
        ElseIf iNodeCount > 0 Then
            ' A matrix has no direct route to a target list; ConvertMatrixToTargetList goes
            ' through a temporary link list.
            ConvertMatrixToTargetList(i_Matrix, iNodeCount, iLinkTargetList, iLinkTargetListValue, iLinkTargetListCount, iNodeLinkTargetsStart, iNodeLinkTargetsEnd)
        Else
            MsgBox("Error, unable to load data!")
        End If
    End Sub

    ''' <summary>
    ''' Asks for a file when sFileName is empty, then dispatches on the extension to one of three
    ''' readers, which fill the matrix or the link list plus labels, node count and network name.
    ''' Exceptions escaping a reader are caught and shown, and the form caption is set just when a
    ''' reader ran to completion.
    ''' </summary>
    Public Sub LoadNetworkFromFile(ByRef ofdOpen As OpenFileDialog, ByRef iMatrix(,) As Integer, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String, ByRef sFormCaption As String, Optional ByRef sFileName As String = "")
        Dim s_Caption As String : Dim s_FileExt As String : Dim s_AuxFile As String
        ' Filter and title are set only when the dialog will be shown.
        If sFileName = "" Then ofdOpen.Filter = "Pajek network (*.net)|*.net|Key and matrix - select matrix file (*.mat)|*.mat|Binary source-target file; link values set to 1 (*.dat)|*.dat|Link structure file; link values set to 1 (*.txt)|*.txt"
        If sFileName = "" Then ofdOpen.Title = "Please select the filename. The file name extension will be used to determine the file type."
        ' AndAlso binds tighter than OrElse, so this reads as: a name was given, or the dialog
        ' returned OK with a non-empty name. The dialog is not shown when a name was passed in.
        If sFileName <> "" OrElse ofdOpen.ShowDialog = Windows.Forms.DialogResult.OK AndAlso ofdOpen.FileName <> "" Then
            Try 'loading text file with a filename
                If sFileName = "" Then sFileName = ofdOpen.FileName
                ' The extension is the text after the last dot, so "web.net" gives "net". With no
                ' dot, LastIndexOf returns -1 and the whole name is used, which falls to Case
                ' Else.
                s_FileExt = sFileName.Substring(sFileName.LastIndexOf(".") + 1)

                Select Case s_FileExt
                    Case "dat"
                        s_AuxFile = s_ChopFileNameExtension(sFileName) & ".numkey.txt" 'key file for binary source-target file has to have .numkey.txt - chopping the file name extension
                        LoadSourceTargetFile(sFileName, s_AuxFile, iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, sNodeLabels, iNodeCount, sNetworkName)
                        s_Caption = "Loaded Source-Target file with"
                    Case "net", "txt" '.net is a pajek file, .txt if file with a link structure
                        If s_FileExt = "net" Then 'loading a Pajek file
                            ' Pajek is the only format here that can fill iMatrix, and only for a
                            ' *Matrix section; *Arcs and *Edges go into the link list.
                            LoadPajekFile(sFileName, iMatrix, iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, sNodeLabels, iNodeCount, sNetworkName)
                            s_Caption = "Loaded Pajek file with "
                        ElseIf s_FileExt = "txt" Then
                            LoadLinkListFromLinkStructureFile(sFileName, iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, sNodeLabels, iNodeCount, sNetworkName)
                            s_Caption = "Loaded Link Structure file with "
                        End If
                    Case Else
                        MsgBox("Sorry, cannot read this type of file." & vbCrLf & s_FileExt & vbCrLf & sFileName)
                End Select
            Catch exErrMessage As Exception
                ' s_Caption is assigned after the reader call, so an exception leaves it empty and
                ' the caption is not touched below.
                MsgBox("Sorry, cannot identify file type - a file name extension is needed to match the file type" & vbCrLf & exErrMessage.Message, MsgBoxStyle.Critical)
            End Try
        End If
        If s_Caption <> "" Then
            ' Str puts a leading space before non-negative numbers, which supplies the gaps: 120
            ' links and 40 nodes from a Pajek file give "Loaded Pajek file with  120 links and 40
            ' nodes". When the link count is zero the links part is left out.
            If iLinkListCount > 0 Then s_Caption &= Str(iLinkListCount) & " links and"
            sFormCaption = s_Caption & Str(iNodeCount) & " nodes"
            ' DoEvents lets the form repaint before the caller continues.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Saves whichever shape the caller holds, in the format given by the extension typed into the
    ''' save dialog, or by sFileName when one is passed. Pajek output is written from the matrix,
    ''' while binary and link-structure output are written from the link list, so the missing shape
    ''' is derived first.
    ''' </summary>
    Public Sub SaveNetworkToFile(ByRef sfdSave As SaveFileDialog, ByRef iMatrix(,) As Integer, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar, Optional ByRef sFileName As String = "")
        Dim sFileExt As String, sKeyFileName As String
        sfdSave.Filter = "Pajek network (*.net)|*.net|Link structure file (*.txt)|*.txt|Binary source-target list file all link values set to 1 (*.dat)|*.dat"
        sfdSave.Title = "Please enter a filename to save. The file name extension will be used to determine the file type."
        If sFileName <> "" OrElse sfdSave.ShowDialog = Windows.Forms.DialogResult.OK AndAlso sfdSave.FileName <> "" Then
            Try 'saving file with a filename
                If sFileName = "" Then sFileName = sfdSave.FileName
                sFileExt = sFileName.Substring(sFileName.LastIndexOf(".") + 1)
                Select Case sFileExt
                    Case "net" 'saving a pajek file
                        ' A link list, when present, replaces the matrix contents entirely, since
                        ' the conversion reallocates iMatrix.
                        If iLinkListCount > 0 Then ConvertLinkListToMatrix(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iNodeCount, iMatrix)
                        ' Yes writes an *Arcs list over condensed node numbers; No writes the full
                        ' *Matrix block, whose size grows with the square of the node count.
                        If MsgBox("Would you like to save as a sparse matrix? Click yes uless you are sure that the majority of possible connections/arrows are present", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            SaveMatrixAsPajekFile(sFileName, iMatrix, sNodeLabels, iNodeCount, True)
                            sFormCaption = sFormCaption & ">Saved Pajek (sparse)"
                        Else
                            SaveMatrixAsPajekFile(sFileName, iMatrix, sNodeLabels, iNodeCount, False)
                            sFormCaption = sFormCaption & ">Saved Pajek (matrix)"
                        End If
                    Case "dat"
                        ' Binary and link-structure formats need a link list; one is derived from
                        ' the nonzero matrix cells when the caller has none.
                        If iLinkListCount < 1 Then ConvertMatrixToLinkList(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iNodeCount, iMatrix)
                        sKeyFileName = s_ChopFileNameExtension(sFileName) & ".numkey.txt"
                        ' Link values are not written to the binary file, which holds source and
                        ' target IDs alone.
                        SaveLinkListAsBinary(iLinkListI, iLinkListJ, iLinkListCount, sNodeLabels, iNodeCount, sFileName, sKeyFileName)
                        sFormCaption = sFormCaption & ">Saved binary"
                    Case "txt"
                        If iLinkListCount < 1 Then ConvertMatrixToLinkList(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iNodeCount, iMatrix)
                        ' The link-structure writer closes a block whenever the source changes and
                        ' also leaves out link values.
                        SaveLinkListAsLinkStructure(iLinkListI, iLinkListJ, iLinkListCount, sNodeLabels, iNodeCount, sFileName)
                        sFormCaption = sFormCaption & ">Saved link structure"
                    Case Else
                        MsgBox("Sorry, cannot save to this type of file." & vbCrLf & sFileExt & vbCrLf & sFileName)
                End Select
            Catch exErrMessage As Exception
                MsgBox("Sorry, cannot identify file type or other error (a file name extension is needed to match the file type)" & vbCrLf & exErrMessage.Message, MsgBoxStyle.Critical)
            End Try
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Writes two files: a text key of "ID&lt;tab&gt;label" lines for nodes 1 to iNodeCount, then
    ''' the binary link file. Each part has its own Try, so a failure writing the key file still
    ''' lets the binary file be attempted.
    ''' </summary>
    Private Sub SaveLinkListAsBinary(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByVal iLinkListCount As Integer, ByRef sNodeLabels() As String, ByVal iNodeCount As Integer, ByRef sBinaryFileName As String, ByRef sKeyFileName As String)
        Dim i_Node As Integer, i_Link As Integer
        Try
            Dim sw_SaveNum As New IO.StreamWriter(sKeyFileName)
            For i_Node = 1 To iNodeCount
                sw_SaveNum.WriteLine(i_Node.ToString & vbTab & sNodeLabels(i_Node))
            Next
            sw_SaveNum.Close()
        Catch exErrMessage As Exception
            MsgBox("Sorry, can't save node list!" & vbCrLf & exErrMessage.Message)
        End Try
        Try
            ' The old file is deleted first because opening in binary mode keeps an existing
            ' file's length, so a shorter list would otherwise leave old bytes at the end.
            If System.IO.File.Exists(sBinaryFileName) Then Kill(sBinaryFileName)
            ' File number 1 is fixed, and other readers and writers in the class also use number
            ' 1, so they must not be nested.
            FileOpen(1, sBinaryFileName, OpenMode.Binary, OpenAccess.Write)
            For i_Link = 1 To iLinkListCount
                ' Each Integer is written as 4 bytes, so a link takes 8 bytes, source then target,
                ' matching the pairs LoadSourceTargetFile reads back.
                FilePut(1, iLinkListI(i_Link))
                FilePut(1, iLinkListJ(i_Link))
            Next
            FileClose(1)
        Catch exErrMessage As Exception
            MsgBox("Sorry, can't save binary link list file!" & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each source's targets as tab-prefixed label lines followed by a "label&lt;tab&gt;1"
    ''' line for the source. Links must be grouped by source, or one source splits into several
    ''' blocks. Example: links 1→2, 1→3, 2→3 with labels A, B, C give "&lt;tab&gt;B",
    ''' "&lt;tab&gt;C", "A&lt;tab&gt;1", "&lt;tab&gt;C", "B&lt;tab&gt;1".
    ''' </summary>
    Private Sub SaveLinkListAsLinkStructure(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByVal iLinkListCount As Integer, ByRef sNodeLabels() As String, ByVal iNodeCount As Integer, ByRef sLinkStructureFileName As String)
        Dim i_SourceNode As Integer, i_Link As Integer
        ' Starting with the first link's source means the first link does not close a block. With
        ' zero links the file is created empty.
        If iLinkListCount > 0 Then i_SourceNode = iLinkListI(1)
        Try
            Dim sw_SaveLink As New IO.StreamWriter(sLinkStructureFileName)
            For i_Link = 1 To iLinkListCount
                If iLinkListI(i_Link) <> i_SourceNode Then 'first link from the source - replace the source node
                    sw_SaveLink.WriteLine(sNodeLabels(i_SourceNode) & vbTab & 1)
                    i_SourceNode = iLinkListI(i_Link)
                End If
                sw_SaveLink.WriteLine(vbTab & sNodeLabels(iLinkListJ(i_Link)))
            Next
            ' The last block has no following source change, so its source line is written after
            ' the loop.
            If iLinkListCount > 0 Then sw_SaveLink.WriteLine(sNodeLabels(i_SourceNode) & vbTab & 1)
            sw_SaveLink.Close()
        Catch exErrMessage As Exception
            MsgBox("Sorry, can't save link structure file!" & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a dense matrix of (iNodeCount + 1) squared Integers from the link list; at 10,000
    ''' nodes that is about 400 MB, the case the catch message speaks of. A link whose ID exceeds
    ''' iNodeCount raises an index error that the same catch reports.
    ''' </summary>
    Public Sub ConvertLinkListToMatrix(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByVal iNodeCount As Integer, ByRef iMatrix(,) As Integer)
        Dim i_Link As Integer
        Try
            ReDim iMatrix(iNodeCount, iNodeCount)
            For i_Link = 1 To iLinkListCount
                iMatrix(iLinkListI(i_Link), iLinkListJ(i_Link)) = iLinkListValue(i_Link)
            Next
        Catch exErrMessage As Exception
            MsgBox("Sorry, could not convert link list to matrix! Probably the matrix is too big to fit in memory." & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    'converts link list to matrix, ignoring isolated nodes (ones without links in the link list)
    Public Sub ConvertLinkListToMatrixIgnoringIsolatedNodes(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByVal iNodeCount As Integer, ByRef bNodeConnected() As Boolean, ByRef iMatrix(,) As Integer, ByRef iNodesSelected As Integer)
        ' bNodeConnected must be sized for IDs up to iNodeCount and is only set to True here, so
        ' entries already True stay marked; iNodesSelected returns the size of the reduced matrix.
        Dim i_Link As Integer, i_Node As Integer
        Dim i_NewNodeIDs() As Integer
        For i_Link = 1 To iLinkListCount
            bNodeConnected(iLinkListI(i_Link)) = True
            bNodeConnected(iLinkListJ(i_Link)) = True
        Next
        iNodesSelected = 0
        ' i_NewNodeIDs holds a running count of connected nodes, which becomes each connected
        ' node's new ID. Example: five nodes where just 2 and 4 are connected give new IDs 0, 1,
        ' 1, 2, 2, so node 2 maps to 1, node 4 maps to 2 and the matrix is 2 by 2 plus the unused
        ' row and column 0. Unconnected nodes share a neighbour's number, but no link refers to
        ' them.
        ReDim i_NewNodeIDs(iNodeCount)
        For i_Node = 1 To iNodeCount
            If bNodeConnected(i_Node) = True Then iNodesSelected += 1
            i_NewNodeIDs(i_Node) = iNodesSelected
        Next
        Try
            ' The reduced matrix is indexed by new IDs; as in ConvertLinkListToMatrix, a repeated
            ' pair keeps the last link's value.
            ReDim iMatrix(iNodesSelected, iNodesSelected)
            For i_Link = 1 To iLinkListCount
                iMatrix(i_NewNodeIDs(iLinkListI(i_Link)), i_NewNodeIDs(iLinkListJ(i_Link))) = iLinkListValue(i_Link)
            Next
        Catch exErrMessage As Exception
            MsgBox("Sorry, could not convert link list to matrix! Probably the matrix is too big to fit in memory." & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the source column by walking each node's pointer range and writing the node ID into
    ''' every slot of that range. Example: ranges 1..2 for node 1, 0..-1 for node 2 and 3..3 for
    ''' node 3 give sources 1, 1, 3.
    ''' </summary>
    Private Sub ConvertTargetListToLinkList(ByVal iNodeCount As Integer, ByRef iLinkTargetList() As Integer, ByRef iLinkTargetListValue() As Integer, ByRef iLinkTargetListCount As Integer, ByRef iNodeLinksStart() As Integer, ByRef iNodeLinksEnd() As Integer, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer)
        Dim i_Link As Integer, i_Node As Integer
        Try
            ReDim iLinkListI(iLinkTargetListCount)
            iLinkListCount = iLinkTargetListCount
            ' These assignments share arrays, so the link list's target column is the target list
            ' itself and editing one edits the other.
            iLinkListJ = iLinkTargetList
            iLinkListValue = iLinkTargetListValue
            For i_Node = 1 To iNodeCount
                For i_Link = iNodeLinksStart(i_Node) To iNodeLinksEnd(i_Node)
                    iLinkListI(i_Link) = i_Node
                Next
            Next
        Catch exErrMessage As Exception
            MsgBox("Sorry, could not convert link target list to link list! Perhaps the data is too big to fit in memory." & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills row i of a new matrix from node i's pointer range, so node IDs and targets must not
    ''' exceed iNodeCount.
    ''' </summary>
    Private Sub ConvertTargetListToMatrix(ByVal iNodeCount As Integer, ByRef iLinkTargetList() As Integer, ByRef iLinkTargetListValue() As Integer, ByRef iLinkTargetListCount As Integer, ByRef iNodeLinksStart() As Integer, ByRef iNodeLinksEnd() As Integer, ByRef iMatrix(,) As Integer)
        Dim i_Link As Integer, i_Node As Integer
        Try
            ReDim iMatrix(iNodeCount, iNodeCount)
            For i_Node = 1 To iNodeCount
                For i_Link = iNodeLinksStart(i_Node) To iNodeLinksEnd(i_Node)
                    iMatrix(i_Node, iLinkTargetList(i_Link)) = iLinkTargetListValue(i_Link)
                Next
            Next
        Catch exErrMessage As Exception
            MsgBox("Sorry, could not convert link target list to matrix! Probably the matrix is too big to fit in memory." & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The matrix is first expanded to a temporary link list in row-major order, which is then
    ''' grouped by source with pointers.
    ''' </summary>
    Private Sub ConvertMatrixToTargetList(ByRef iMatrix(,) As Integer, ByVal iNodeCount As Integer, ByRef iLinkTargetList() As Integer, ByRef iLinkTargetListValue() As Integer, ByRef iLinkTargetListCount As Integer, ByRef iNodeLinksStart() As Integer, ByRef iNodeLinksEnd() As Integer)
        Dim i_l() As Integer = Nothing, i_J() As Integer = Nothing, i_V() As Integer = Nothing, i_LinkListCount As Integer
        ConvertMatrixToLinkList(i_l, i_J, i_V, i_LinkListCount, iNodeCount, iMatrix)
        ConvertLinkListToTargetList(i_l, i_J, i_V, i_LinkListCount, iNodeCount, iLinkTargetList, iLinkTargetListValue, iLinkTargetListCount, iNodeLinksStart, iNodeLinksEnd)
    End Sub

    ''' <summary>
    ''' Sorts the link list by source, builds the pointers and then lets the target list share the
    ''' sorted target and value arrays instead of copying them.
    ''' </summary>
    Private Sub ConvertLinkListToTargetList(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByVal iNodeCount As Integer, ByRef iLinkTargetList() As Integer, ByRef iLinkTargetListValue() As Integer, ByRef iLinkTargetListCount As Integer, ByRef iNodeLinksStart() As Integer, ByRef iNodeLinksEnd() As Integer)
        Try
            ReDim iNodeLinksStart(iNodeCount)
            ReDim iNodeLinksEnd(iNodeCount)
            SortLinkListBySourceNodeAndMakeStartAndEndPointers(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iNodeLinksStart, iNodeLinksEnd, iNodeCount)
            iLinkTargetList = iLinkListJ
            iLinkTargetListValue = iLinkListValue
            iLinkTargetListCount = iLinkListCount
        Catch exErrMessage As Exception
            MsgBox("Sorry, could not convert link list to target list! Perhaps the data is too big to fit in memory." & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Two passes over the matrix: the first counts nonzero cells so the arrays can be sized
    ''' exactly, the second fills them. Row-major order makes the output grouped by source with
    ''' targets ascending; zero means no link, while negative values are kept as links.
    ''' </summary>
    Private Sub ConvertMatrixToLinkList(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByVal iNodeCount As Integer, ByRef iMatrix(,) As Integer)
        Dim i_Node1 As Integer, i_Node2 As Integer
        iLinkListCount = 0
        For i_Node1 = 1 To iNodeCount
            For i_Node2 = 1 To iNodeCount
                If iMatrix(i_Node1, i_Node2) <> 0 Then iLinkListCount += 1
            Next
        Next
        Try
            ReDim iLinkListI(iLinkListCount)
            ReDim iLinkListJ(iLinkListCount)
            ReDim iLinkListValue(iLinkListCount)
            ' The count is reused as the write position in the second pass.
            iLinkListCount = 0
            For i_Node1 = 1 To iNodeCount
                For i_Node2 = 1 To iNodeCount
                    If iMatrix(i_Node1, i_Node2) <> 0 Then
                        iLinkListCount += 1
                        iLinkListI(iLinkListCount) = i_Node1 : iLinkListJ(iLinkListCount) = i_Node2 : iLinkListValue(iLinkListCount) = iMatrix(i_Node1, i_Node2)
                    End If
                Next
            Next
        Catch exErrMessage As Exception
            MsgBox("Sorry, could not convert matrix to link list! Probably the link list is too big to fit in memory." & vbCrLf & exErrMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills each zero cell from its mirror, leaving cells that are already set. Example: M(1,2) =
    ''' 3 with M(2,1) = 0 sets M(2,1) to 3, but M(1,3) = 2 with M(3,1) = 5 stays unequal. The loop
    ''' visits the upper triangle, and the diagonal is untouched.
    ''' </summary>
    Public Sub MakeSymmetricMatrix(ByRef iMatrix(,) As Integer, ByVal iNodes As Integer)
        Dim i_Row As Integer, i_Col As Integer
        For i_Row = 1 To iNodes
            For i_Col = i_Row + 1 To iNodes
                If iMatrix(i_Row, i_Col) = 0 Then
                    iMatrix(i_Row, i_Col) = iMatrix(i_Col, i_Row)
                Else
                    If iMatrix(i_Col, i_Row) = 0 Then iMatrix(i_Col, i_Row) = iMatrix(i_Row, i_Col)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds the reverse of each original arrow, with the same value, unless that reverse already
    ''' exists. Example: arrows 1→2, 2→1 and 2→3 gain just 3→2, giving four links. New arrows are
    ''' appended after the sorted originals, so the result is not re-sorted.
    ''' </summary>
    Private Sub MakeSymmetricNetwork(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByVal iNodeCount As Integer)
        Dim i_NewSourceID As Integer, i_NewTargetID As Integer, i_LinkID As Integer, i_InitialLinkCount As Integer
        Dim bFoundArrowInOppositeDirection As Boolean, i_Arrow As Integer
        Dim iStartPointers(iNodeCount) As Integer, iEndPointers(iNodeCount) As Integer
        ' Capacity is raised to twice the count when it is no larger than that, enough for the
        ' case where every arrow needs a reverse. For example, 30,000 links in arrays of upper
        ' bound 40,000 grow to 60,000; 5 links in the same arrays cause no change.
        If UBound(iLinkListI) <= 2 * iLinkListCount Then ReDim Preserve iLinkListI(iLinkListCount * 2)
        If UBound(iLinkListJ) <= 2 * iLinkListCount Then ReDim Preserve iLinkListJ(iLinkListCount * 2)
        If UBound(iLinkListValue) <= 2 * iLinkListCount Then ReDim Preserve iLinkListValue(iLinkListCount * 2)
        ' Pointers cover the original arrows, so the reverse search below never looks at arrows
        ' appended during the loop; the loop bound is fixed at the original count for the same
        ' reason.
        SortLinkListBySourceNodeAndMakeStartAndEndPointers(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iStartPointers, iEndPointers, iNodeCount)
        i_InitialLinkCount = iLinkListCount
        For i_LinkID = 1 To i_InitialLinkCount
            i_NewSourceID = iLinkListJ(i_LinkID) : i_NewTargetID = iLinkListI(i_LinkID) : bFoundArrowInOppositeDirection = False
            ' A node with no outgoing arrows has range 0 to -1, so the search is skipped and a
            ' reverse is added.
            For i_Arrow = iStartPointers(i_NewSourceID) To iEndPointers(i_NewSourceID)
                If iLinkListJ(i_Arrow) = i_NewTargetID Then
                    bFoundArrowInOppositeDirection = True
                    Exit For
                End If
            Next
            If Not bFoundArrowInOppositeDirection Then
                iLinkListCount += 1
                iLinkListI(iLinkListCount) = i_NewSourceID
                iLinkListJ(iLinkListCount) = i_NewTargetID
                iLinkListValue(iLinkListCount) = iLinkListValue(i_LinkID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same symmetrising as MakeSymmetricNetwork, but the pointers are returned to the caller and
    ''' recomputed after the additions.
    ''' </summary>
    Private Sub MakeSymmetricNetworkAndMakeStartAndEndPointers(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef iNodeLinksStart() As Integer, ByRef iNodeLinksEnd() As Integer, ByVal iNodeCount As Integer)
        Dim i_NewSourceID As Integer, i_NewTargetID As Integer, i_LinkID As Integer, i_InitialLinkCount As Integer
        Dim bFoundArrowInOppositeDirection As Boolean, i_Arrow As Integer
        ReDim iNodeLinksStart(iNodeCount)
        ReDim iNodeLinksEnd(iNodeCount)
        If UBound(iLinkListI) <= 2 * iLinkListCount Then ReDim Preserve iLinkListI(iLinkListCount * 2)
        If UBound(iLinkListJ) <= 2 * iLinkListCount Then ReDim Preserve iLinkListJ(iLinkListCount * 2)
        If UBound(iLinkListValue) <= 2 * iLinkListCount Then ReDim Preserve iLinkListValue(iLinkListCount * 2)
        SortLinkListBySourceNodeAndMakeStartAndEndPointers(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iNodeLinksStart, iNodeLinksEnd, iNodeCount)
        i_InitialLinkCount = iLinkListCount
        For i_LinkID = 1 To i_InitialLinkCount
            i_NewSourceID = iLinkListJ(i_LinkID) : i_NewTargetID = iLinkListI(i_LinkID) : bFoundArrowInOppositeDirection = False
            For i_Arrow = iNodeLinksStart(i_NewSourceID) To iNodeLinksEnd(i_NewSourceID)
                If iLinkListJ(i_Arrow) = i_NewTargetID Then
                    bFoundArrowInOppositeDirection = True
                    Exit For
                End If
            Next
            If Not bFoundArrowInOppositeDirection Then
                iLinkListCount += 1
                iLinkListI(iLinkListCount) = i_NewSourceID
                iLinkListJ(iLinkListCount) = i_NewTargetID
                iLinkListValue(iLinkListCount) = iLinkListValue(i_LinkID)
            End If
        Next
        ' Sorting again pulls the appended arrows into their source runs and rebuilds the pointers
        ' over the full, enlarged list.
        SortLinkListBySourceNodeAndMakeStartAndEndPointers(iLinkListI, iLinkListJ, iLinkListValue, iLinkListCount, iNodeLinksStart, iNodeLinksEnd, iNodeCount)
    End Sub

    ''' <summary>
    ''' Sorts the three parallel columns from index 1 to iLinkListCount, then records for each
    ''' source node the inclusive range of its arrows. Nodes without arrows get Start 0 and End -1
    ''' so range loops elsewhere run zero times; source IDs must lie between 1 and iNodeCount.
    ''' </summary>
    Public Sub SortLinkListBySourceNodeAndMakeStartAndEndPointers(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByVal iLinkListCount As Integer, ByRef iNodeLinksStart() As Integer, ByRef iNodeLinksEnd() As Integer, ByVal iNodeCount As Integer)
        Dim i_Node As Integer, i_CurrentNode As Integer, i_Link As Integer
        ReDim iNodeLinksStart(iNodeCount)
        ReDim iNodeLinksEnd(iNodeCount)
        '1. sort the link lists by the source nodes
        Sort.QuickSortNumbersWith2NumbersAscending(iLinkListI, iLinkListJ, iLinkListValue, 1, iLinkListCount)
        ' i_CurrentNode holds the link index where the current source's run began, not a node ID.
        i_CurrentNode = 1
        For i_Node = 1 To iNodeCount
            iNodeLinksStart(i_Node) = 0
            iNodeLinksEnd(i_Node) = -1
        Next
        '2. for each source node create the start/end pointers for the first target node and the last target node
        For i_Link = 2 To iLinkListCount
            ' A change of source between neighbouring links closes the previous run. Example:
            ' sorted sources 1, 1, 3, 3, 3 set node 1 to range 1..2 here, and the final step below
            ' sets node 3 to 3..5; node 2 keeps 0 and -1.
            If iLinkListI(i_Link) <> iLinkListI(i_Link - 1) Then
                iNodeLinksStart(iLinkListI(i_Link - 1)) = i_CurrentNode
                iNodeLinksEnd(iLinkListI(i_Link - 1)) = i_Link - 1
                i_CurrentNode = i_Link
            End If
        Next
        ' The last run has no following change to close it, so it is set here; with zero links
        ' every node stays empty.
        If iLinkListCount > 0 Then
            iNodeLinksStart(iLinkListI(iLinkListCount)) = i_CurrentNode
            iNodeLinksEnd(iLinkListI(iLinkListCount)) = iLinkListCount
        End If
    End Sub

    ''' <summary>
    ''' With bCondense, only nodes with a nonzero entry in their row or column are kept, renumbered
    ''' 1..k in order. Example: with links only between nodes 2 and 4 of 5, node 2 becomes 1, node 4
    ''' becomes 2, and "*Vertices 2" is written. Without bCondense every node keeps its ID.
    ''' i_VertexCount holds the vertex count for the header.
    ''' </summary>
    Public Sub SaveMatrixAsPajekFile(ByRef sFileName As String, ByRef iMatrix(,) As Integer, ByRef sNodeLabels() As String, ByVal iNodeCount As Integer, ByRef bCondense As Boolean)
        Dim i_VertexCount As Integer, i_NewNodeID As Integer, i_RowStarted As Integer, i_Row As Integer, i_Col As Integer
        Dim swSave As IO.StreamWriter
        ' iNodeTranslation maps each old node ID to its output ID, with 0 meaning the node is left
        ' out.
        Dim iNodeTranslation(iNodeCount) As Integer
        If bCondense Then 'condense the list - remove empty rows and columns
            For i_Row = 1 To iNodeCount
                For i_Col = 1 To iNodeCount
                    ' Any nonzero cell, negative ones included, marks both its row node and its
                    ' column node as kept.
                    If iMatrix(i_Row, i_Col) <> 0 Then
                        iNodeTranslation(i_Row) = 1
                        iNodeTranslation(i_Col) = 1
                    End If
                Next
            Next
            i_NewNodeID = 0
            For i_Row = 1 To iNodeCount
                If iNodeTranslation(i_Row) <> 0 Then
                    i_NewNodeID += 1
                    iNodeTranslation(i_Row) = i_NewNodeID
                    i_VertexCount += 1
                End If
            Next
        Else
            For i_Row = 1 To iNodeCount : iNodeTranslation(i_Row) = i_Row : Next
            i_VertexCount = iNodeCount
        End If
        If bCondense Then
            ' A condensed save ends in ".net": ".mat" is replaced, ".net" is kept and any other
            ' name gets ".net" added, so "web.mat" becomes "web.net" and "web" becomes "web.net".
            ' A full-matrix save uses the name unchanged.
            If Right(sFileName, 4) = ".mat" Then
                swSave = New IO.StreamWriter(Mid(sFileName, 1, Len(sFileName) - 3) & "net", False)
            ElseIf Right(sFileName, 4) = ".net" Then
                swSave = New IO.StreamWriter(sFileName, False)
            Else
                swSave = New IO.StreamWriter(sFileName & ".net", False)
            End If
        Else
            swSave = New IO.StreamWriter(sFileName, False)
        End If
        ' Str supplies the space after the keyword, giving for example "*Vertices 25".
        swSave.WriteLine("*Vertices" & Str(i_VertexCount))
        For i_Col = 1 To iNodeCount
            If iNodeTranslation(i_Col) > 0 Then
                ' Vertex lines read like ' 3 "Rome"', with Str's leading space before the ID and
                ' the label in double quotes, which LoadPajekFile takes from between the first two
                ' quotes.
                swSave.WriteLine(Str(iNodeTranslation(i_Col)) & " " & Chr(34) & sNodeLabels(i_Col) & Chr(34))
            End If
        Next
        If bCondense Then
            swSave.WriteLine("*Arcs")
            For i_Row = 1 To iNodeCount
                If iNodeTranslation(i_Row) > 0 Then
                    For i_Col = 1 To iNodeCount
                        If iNodeTranslation(i_Col) > 0 Then
                            ' Only positive weights become arcs, so negative cells, though kept
                            ' when condensing, are left out of the *Arcs list.
                            If iMatrix(i_Row, i_Col) > 0 Then
                                ' Str gives each number a leading space, which serves as the field
                                ' separator: row 2, column 5, weight 7 gives " 2 5 7".
                                swSave.WriteLine(Str(iNodeTranslation(i_Row)) & Str(iNodeTranslation(i_Col)) & Str(iMatrix(i_Row, i_Col)))
                            End If
                        End If
                    Next
                End If
            Next
        Else
            ' Full matrix rows are tab-separated, the form LoadPajekFile splits on when a tab is
            ' present; Format with an empty pattern writes the plain number.
            swSave.WriteLine("*Matrix")
            For i_Row = 1 To iNodeCount
                If iNodeTranslation(i_Row) > 0 Then
                    ' i_RowStarted stays 0 until the first value of a row is written, so no tab
                    ' precedes it.
                    i_RowStarted = 0
                    For i_Col = 1 To iNodeCount
                        If iNodeTranslation(i_Col) > 0 Then
                            If i_RowStarted <> 0 Then
                                swSave.Write(vbTab & Format(iMatrix(i_Row, i_Col), ""))
                            Else
                                swSave.Write(Format(iMatrix(i_Row, i_Col), ""))
                                i_RowStarted = -1
                            End If
                        End If
                    Next
                    swSave.WriteLine()
                End If
            Next
        End If
        swSave.Close()
    End Sub

    '''<summary>This procedure reads the source-target list and creates the link list, also at the same time initialising node labels as BLANK and creating the number/key list.
    ''' <para>Loading of file is done in chunks of data, whereas the key list is loaded in standard mode</para></summary>
    Public Sub LoadSourceTargetFile(ByRef sSourceFileName As String, ByRef sNumAndKeyFileName As String, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String)
        Dim i_Source As Integer, i_Target As Integer, s_FileLine As String
        Dim i_MaxLinks As Integer = igGsaeDefaultLinkListSize 'start size of link storage
        ReDim iLinkListI(i_MaxLinks) : ReDim iLinkListJ(i_MaxLinks) : ReDim iLinkListValue(i_MaxLinks)
        iLinkListCount = 0 : iNodeCount = 0 'reset counts
        ' Uses file number 1, like the other binary routines in the class.
        FileOpen(1, sSourceFileName, OpenMode.Binary, OpenAccess.Read) 'input binary link list file
        ' Reads 4-byte Integers in pairs, source then target; a trailing Integer without a partner
        ' is read but not stored.
        Do While Not EOF(1)
            FileGet(1, i_Source)
            If Not EOF(1) Then
                FileGet(1, i_Target)
                ' Pairs with a non-positive ID are skipped, so a 0 or negative in the file never
                ' reaches the link list.
                If i_Source > 0 And i_Target > 0 Then
                    iLinkListCount += 1
                    ' Capacity doubles when the count reaches it, before the write, because index
                    ' i_MaxLinks is the last valid slot: 40,000 grows to 80,000 as link 40,000
                    ' arrives.
                    If iLinkListCount = i_MaxLinks Then 'expanding storage - doubling every time for performance reasons as expect this to be rare
                        i_MaxLinks = i_MaxLinks * 2
                        ReDim Preserve iLinkListI(i_MaxLinks) : ReDim Preserve iLinkListJ(i_MaxLinks) : ReDim Preserve iLinkListValue(i_MaxLinks)
                    End If
                    iLinkListI(iLinkListCount) = i_Source : iLinkListJ(iLinkListCount) = i_Target : iLinkListValue(iLinkListCount) = 1
                    ' Until the key file is read, the node count is the largest ID seen, which
                    ' sizes the label array.
                    If iNodeCount < i_Source Then iNodeCount = i_Source
                    If iNodeCount < i_Target Then iNodeCount = i_Target
                End If
            End If
        Loop
        FileClose(1)
        ' The node count is then recounted from the key file, so it equals the number of key lines
        ' containing a tab, not the highest ID. The label array grows when the key file has more
        ' such lines than the highest ID. With no key file name the count stays 0.
        ReDim sNodeLabels(iNodeCount) : iNodeCount = 0
        If sNumAndKeyFileName <> "" Then
            Dim srNumAndKey As New System.IO.StreamReader(sNumAndKeyFileName) 'now loading the number and key list file - standard read
            s_FileLine = srNumAndKey.ReadLine()
            Do While Not s_FileLine Is Nothing
                If s_FileLine.IndexOf(vbTab) >= 0 Then 'just get them all - important - as can be repeats and leading zeros, which may already by in the file
                    iNodeCount += 1 : If iNodeCount > UBound(sNodeLabels) Then ReDim Preserve sNodeLabels(iNodeCount)
                    ' Labels are placed by line order, not by the number before the tab: the third
                    ' line holding a tab fills sNodeLabels(3) whatever ID it shows. The text after
                    ' the first tab is kept.
                    sNodeLabels(iNodeCount) = s_FileLine.Substring(s_FileLine.IndexOf(vbTab) + 1) 'need to get the message after the first tab
                End If
                s_FileLine = srNumAndKey.ReadLine()
            Loop
            srNumAndKey.Close()
        End If
        ' The network name is the full source path.
        sNetworkName = sSourceFileName
    End Sub

    ''' <summary>
    ''' Reads a Pajek file that starts with a *Vertices line, storing vertex labels, then either an
    ''' *Arcs or *Edges list into the link arrays or a *Matrix block into iMatrix. Runtime errors
    ''' jump to ErrOut, which reports them and closes the reader.
    ''' </summary>
    Public Sub LoadPajekFile(ByRef sFileName As String, ByRef iMatrix(,) As Integer, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String)
        On Error GoTo ErrOut
        Dim i_PajekRow As Integer, i_PajekCol As Integer, i_Value As Integer, i_MaxLinks As Integer
        Dim s_PajekLine As String, s_PajekTempArray() As String, s_PajekFileName As String
        Dim i_FirstQuotePosition As Integer, i_LastQuotePosition As Integer
        s_PajekFileName = sFileName
        Dim srPajekFile As New System.IO.StreamReader(s_PajekFileName) 'load pajek file
        'read first line to get first colimn number and the type of matrix info (should be a square matrix)
        s_PajekLine = srPajekFile.ReadLine
        If s_PajekLine Is Nothing Then
            MsgBox("This Pajek Matrix seems to be empty, sorry!")
            srPajekFile.Close() : Exit Sub
        End If

        If InStr(s_PajekLine, "*Vertices") > 0 Then
            ' The count starts at character 11, just past "*Vertices "; Val reads leading digits,
            ' so "*Vertices 25" gives 25 and a missing number gives 0.
            iNodeCount = Val(Mid(s_PajekLine, 11)) : ReDim sNodeLabels(iNodeCount) 'load node names if exist
            ' The *Vertices line itself goes through this loop first: Val of "*Vertices" is 0, so
            ' the text after its space, such as "25", is stored in sNodeLabels(0).
            Do While InStr(s_PajekLine, "*Arcs") < 1 And InStr(s_PajekLine, "*Matrix") < 1 And _
            InStr(s_PajekLine, "*Edges") < 1
                If Len(s_PajekLine) > 2 Then 'insert node name in labels list
                    ' The search for the space begins at character 2, so a leading space is not
                    ' taken as the separator: ' 3 "Rome"' finds the space at position 3 and Val("
                    ' 3") gives ID 3.
                    i_PajekRow = InStr(2, s_PajekLine, " ")
                    If i_PajekRow > 0 Then
                        ' IndexOf is zero-based and the test needs a position above 0, so a quote
                        ' in the very first character is not treated as the start of a label.
                        i_FirstQuotePosition = s_PajekLine.IndexOf(Chr(34))
                        If i_FirstQuotePosition > 0 Then i_LastQuotePosition = s_PajekLine.IndexOf(Chr(34), i_FirstQuotePosition + 1) 'first quote
                        ' A quoted label is taken between the first two quotes. Otherwise the
                        ' label is everything from the character after the space.
                        If i_FirstQuotePosition > 0 AndAlso i_LastQuotePosition > 0 Then
                            ' Example: '3 "New York"' stores New York, with the quotes removed.
                            sNodeLabels(Val(Left(s_PajekLine, i_PajekRow - 1))) = s_PajekLine.Substring(i_FirstQuotePosition + 1, i_LastQuotePosition - i_FirstQuotePosition - 1)
                        Else
                            sNodeLabels(Val(Left(s_PajekLine, i_PajekRow - 1))) = Mid(s_PajekLine, i_PajekRow + 1)
                        End If
                    End If
                End If
                s_PajekLine = srPajekFile.ReadLine
                ' A missing section closes the file and stops only this load.
                If s_PajekLine Is Nothing Then MsgBox("Can't find *Edges or *Arcs or *Matrix in Pajek file!" & vbCrLf & s_PajekFileName) : srPajekFile.Close() : Exit Sub
            Loop
            ' *Edges lines are stored as one-way arrows, the same as *Arcs; no reverse link is
            ' added.
            If InStr(s_PajekLine, "*Arcs") > 0 OrElse InStr(s_PajekLine, "*Edges") > 0 Then
                ' The first allocation is the smaller of the node count squared and
                ' igGsaeDefaultMaxNodes: 50 nodes give 2,500 slots, 500 nodes give 10,000. The
                ' arrays double later when the count reaches the capacity.
                i_MaxLinks = iNodeCount ^ 2 : If igGsaeDefaultMaxNodes < i_MaxLinks Then i_MaxLinks = igGsaeDefaultMaxNodes
                ReDim iLinkListI(i_MaxLinks) : ReDim iLinkListJ(i_MaxLinks) : ReDim iLinkListValue(i_MaxLinks)
                iLinkListCount = 0
                s_PajekLine = srPajekFile.ReadLine()
                Do While Not s_PajekLine Is Nothing
                    ' Fields are split on single spaces, so runs of spaces create empty fields
                    ' that shift the positions read below.
                    s_PajekTempArray = Split(s_PajekLine, " ")
                    ' At least three fields are needed; lines such as "1 2" without a weight, or
                    ' later section headers, are skipped.
                    If UBound(s_PajekTempArray) > 1 Then
                        If s_PajekTempArray(0) <> "" Then
                            ' Weights are stored as Integer, which rounds to the nearest whole
                            ' number (halves to even): 2.5 gives 2 and 1.75 gives 2.
                            i_PajekRow = Val(s_PajekTempArray(0)) : i_PajekCol = Val(s_PajekTempArray(1)) : i_Value = Val(s_PajekTempArray(2))
                        Else
                            ' A leading space makes field 0 empty, as in lines written by
                            ' SaveMatrixAsPajekFile: " 2 5 7" is read as row 2, column 5, weight
                            ' 7.
                            i_PajekRow = Val(s_PajekTempArray(1)) : i_PajekCol = Val(s_PajekTempArray(2)) : i_Value = Val(s_PajekTempArray(3))
                        End If
                        iLinkListCount += 1
                        If iLinkListCount = i_MaxLinks Then
                            i_MaxLinks = i_MaxLinks * 2
                            ReDim Preserve iLinkListI(i_MaxLinks) : ReDim Preserve iLinkListJ(i_MaxLinks) : ReDim Preserve iLinkListValue(i_MaxLinks)
                        End If
                        iLinkListI(iLinkListCount) = i_PajekRow : iLinkListJ(iLinkListCount) = i_PajekCol : iLinkListValue(iLinkListCount) = i_Value
                    End If
                    s_PajekLine = srPajekFile.ReadLine()
                Loop
            Else
                ' Matrix rows are numbered in order of appearance, and lines with a single field
                ' are skipped. Tab is used as the delimiter when present. Values are not scaled,
                ' as with arc weights.
                ReDim iMatrix(iNodeCount, iNodeCount) : s_PajekLine = srPajekFile.ReadLine : i_PajekRow = 0
                Do While Not s_PajekLine Is Nothing 'Read matrix data line by line
                    If InStr(s_PajekLine, vbTab) > 0 Then
                        s_PajekTempArray = Split(s_PajekLine, vbTab) 'split line into numbers using tab delimiter
                    Else
                        s_PajekTempArray = Split(s_PajekLine, " ") 'split line into numbers using space delimiter
                    End If
                    ' Blank and single-field lines do not advance the row counter, so the next
                    ' data line still gets the next row number.
                    If UBound(s_PajekTempArray) > 0 Then
                        i_PajekRow += 1
                        For i_PajekCol = 0 To UBound(s_PajekTempArray)
                            ' Field k goes to column k + 1, since the split array is zero-based
                            ' while the matrix is used from 1.
                            i_Value = Val(s_PajekTempArray(i_PajekCol)) : iMatrix(i_PajekRow, i_PajekCol + 1) = i_Value
                        Next
                    End If
                    s_PajekLine = srPajekFile.ReadLine
                Loop
            End If
        Else
            ' A file whose first line lacks *Vertices is reported and nothing is loaded.
            MsgBox("Cannot process this type of Pajek Matrix or file error, sorry!")
        End If
        ' Exit Sub here keeps the normal path from falling into the error handler below.
        srPajekFile.Close() : Exit Sub
ErrOut:
        MsgBox("[LoadMatrixFromPajekFile]Error in Pajek file? " & s_PajekFileName & vbCrLf & Err.Description)
        srPajekFile.Close() : Exit Sub
    End Sub

    ''' <summary>
    ''' Loads a file, adds missing reverse links and saves the result through the save dialog. A
    ''' loaded link list is symmetrised by appending reverse arrows; a matrix is symmetrised in
    ''' place by filling zero cells from their mirror.
    ''' </summary>
    Public Sub LoadFileAndSaveAsSymmetricNetwork(ByRef ofdOpen As OpenFileDialog, ByRef sfdSave As SaveFileDialog, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar)
        Dim i_Matrix(,) As Integer = Nothing, i_LinkListI() As Integer = Nothing, i_LinkListJ() As Integer = Nothing, i_LinkListValue() As Integer = Nothing, i_LinkListCount As Integer
        Dim i_NodeCount As Integer, s_Keys() As String = Nothing, s_NetworkName As String = Nothing
        LoadNetworkFromFile(ofdOpen, i_Matrix, i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount, s_Keys, i_NodeCount, s_NetworkName, sFormCaption)
        ' The loader fills either the link list or the matrix, so the link count decides which
        ' form to symmetrise.
        If i_LinkListCount > 0 Then
            MakeSymmetricNetwork(i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount, i_NodeCount)
        Else
            MakeSymmetricMatrix(i_Matrix, i_NodeCount)
        End If
        SaveNetworkToFile(sfdSave, i_Matrix, i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount, s_Keys, i_NodeCount, s_NetworkName, sFormCaption, prgProgress)
    End Sub

    ''' <summary>
    ''' Loads a file, reverses every arrow and saves the result, using the link list when the loader
    ''' produced one and otherwise transposing the matrix.
    ''' </summary>
    Public Sub LoadFileThenInvertAndSave(ByRef ofdOpen As OpenFileDialog, ByRef sfdSave As SaveFileDialog, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar)
        Dim i_Matrix(,) As Integer = Nothing, i_LinkListI() As Integer = Nothing, i_LinkListJ() As Integer = Nothing, i_LinkListValue() As Integer = Nothing, i_LinkListCount As Integer
        Dim i_NodeCount As Integer, s_Keys() As String = Nothing, s_NetworkName As String = Nothing
        LoadNetworkFromFile(ofdOpen, i_Matrix, i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount, s_Keys, i_NodeCount, s_NetworkName, sFormCaption)
        If i_LinkListCount > 0 Then
            InvertLinkList(i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount)
        Else
            InvertMatrix(i_Matrix, i_NodeCount)
        End If
        SaveNetworkToFile(sfdSave, i_Matrix, i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount, s_Keys, i_NodeCount, s_NetworkName, sFormCaption, prgProgress)
    End Sub

    ''' <summary>
    ''' Swaps source and target on each link, keeping its value, then re-sorts so the list is
    ''' ordered by the new sources. Example: 1→2 with value 5 becomes 2→1 with value 5.
    ''' </summary>
    Public Sub InvertLinkList(ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer)
        Dim i_Link As Integer, i_NewSource As Integer
        For i_Link = 1 To iLinkListCount
            i_NewSource = iLinkListI(i_Link)
            iLinkListI(i_Link) = iLinkListJ(i_Link)
            iLinkListJ(i_Link) = i_NewSource
        Next
        Sort.QuickSortNumbersWith2NumbersAscending(iLinkListI, iLinkListJ, iLinkListValue, 1, iLinkListCount)
    End Sub

    ''' <summary>
    ''' Transposes the matrix in place. The inner loop starts just above the diagonal so each pair
    ''' of cells is swapped once; visiting the whole matrix would swap each pair twice and restore
    ''' the original.
    ''' </summary>
    Public Sub InvertMatrix(ByRef iMatrix(,) As Integer, ByVal iNodes As Integer)
        Dim i_Row As Integer, i_Col As Integer, i_Value As Integer
        For i_Row = 1 To iNodes
            For i_Col = i_Row + 1 To iNodes
                i_Value = iMatrix(i_Row, i_Col)
                iMatrix(i_Row, i_Col) = iMatrix(i_Col, i_Row)
                iMatrix(i_Col, i_Row) = i_Value
            Next
        Next
    End Sub

    ''' <summary>
    ''' Asks for K (default 2; Val turns non-numeric input into 0), then for the output file, then
    ''' loads the network. A matrix load stops with a message, since the search needs a link list,
    ''' which is sorted by source with pointers first.
    ''' </summary>
    Public Sub LoadFileAndFindAllCommunities(ByRef ofdOpen As OpenFileDialog, ByRef sfdSave As SaveFileDialog, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar)
        Dim i_Matrix(,) As Integer = Nothing, i_LinkListI() As Integer = Nothing, i_LinkListJ() As Integer = Nothing, i_LinkListValue() As Integer = Nothing, i_LinkListCount As Integer
        Dim i_NodeCount As Integer, s_Keys() As String = Nothing, s_NetworkName As String = Nothing, i_FlowK As Integer
        Dim i_StartPointers() As Integer = Nothing, i_EndPointers() As Integer = Nothing
        i_FlowK = Val(InputBox("Enter a value of K for the algorthm", "Community identification parameters", "2"))
        sfdSave.Title = "Please enter a text file name in which to SAVE the communities" : sfdSave.Filter = "Text file (*.txt)|*.txt"
        If sfdSave.ShowDialog = DialogResult.OK AndAlso sfdSave.FileName <> "" Then
            LoadNetworkFromFile(ofdOpen, i_Matrix, i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount, s_Keys, i_NodeCount, s_NetworkName, sFormCaption)
            If i_LinkListCount = 0 Then
                MsgBox("Sorry, the input must be a link list/sparse matrix for the GSAE")
            Else
                SortLinkListBySourceNodeAndMakeStartAndEndPointers(i_LinkListI, i_LinkListJ, i_LinkListValue, i_LinkListCount, i_StartPointers, i_EndPointers, i_NodeCount)
                FindAllCommunities(i_LinkListI, i_LinkListJ, i_LinkListCount, i_StartPointers, i_EndPointers, i_NodeCount, i_FlowK, sfdSave.FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the seed search once from every node and writes each result with more than one member
    ''' as a line of node IDs, so the same community found from several seeds appears several times.
    ''' Str gives each ID a leading space, as in " 3 7 9".
    ''' </summary>
    Public Sub FindAllCommunities(ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByVal iArrowCount As Integer, ByRef iNodeLinksStart() As Integer, ByRef iNodeLinksEnd() As Integer, ByVal iNodeCount As Integer, ByVal iK As Integer, ByRef sOutputFile As String)
        Dim i_Arrow As Integer, i_Seed As Integer 'node ID and seed
        Dim i_CommMembers As Integer, i_Communities As Integer
        ' The queue doubles as the result list; at most iNodeCount nodes are queued at a time, so
        ' iNodeCount + 1 slots are enough.
        Dim iCommunityNodes(iNodeCount) As Integer
        Dim sw_Save As New IO.StreamWriter(sOutputFile, False)
        For i_Seed = 1 To iNodeCount
            ' This overload uses the pointers passed in rather than sorting again.
            IdentifyCommunityFromSeed(i_Seed, iArrowSource, iArrowTarget, iArrowCount, iNodeLinksStart, iNodeLinksEnd, iNodeCount, iK, iCommunityNodes, i_CommMembers)
            If i_CommMembers > 1 Then
                For i_Arrow = 1 To i_CommMembers : sw_Save.Write(Str(iCommunityNodes(i_Arrow))) : Next : sw_Save.WriteLine()
            End If
            i_Communities += 1
        Next
        sw_Save.Close()
    End Sub

    ''' <summary>
    ''' Builds pointers for the caller's arrows with unit values and runs the core search. The sort
    ''' works on the caller's source and target arrays through ByRef, so their order after the call
    ''' is the sorted one.
    ''' </summary>
    Public Sub IdentifyCommunityFromSeed(ByVal iStartNode As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByVal iArrowCount As Integer, ByVal iNodeCount As Integer, ByVal iFlowK As Integer, ByRef iBFSQueue() As Integer, ByRef iBFSQueueCount As Integer)
        Dim i_Arrow As Integer 'arrow ID
        Dim iNodeArrowsStart() As Integer, iNodeArrowsEnd() As Integer 'arrow start and end pointers by source node
        Dim iAllArrows(iArrowCount) As Integer
        For i_Arrow = 1 To iArrowCount : iAllArrows(i_Arrow) = 1 : Next
        SortLinkListBySourceNodeAndMakeStartAndEndPointers(iArrowSource, iArrowTarget, iAllArrows, iArrowCount, iNodeArrowsStart, iNodeArrowsEnd, iNodeCount)
        IdentifyCommunityFromSeed(iStartNode, iArrowSource, iArrowTarget, iArrowCount, iNodeArrowsStart, iNodeArrowsEnd, iNodeCount, iFlowK, iBFSQueue, iBFSQueueCount)
    End Sub

    ''' <summary>
    ''' Like the overload above, but first adds reverse arrows: the caller's arrays grow and
    ''' iArrowCount is raised to include the added arrows.
    ''' </summary>
    Public Sub IdentifyCommunityFromSeedSymmetric(ByVal iStartNode As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByRef iArrowCount As Integer, ByVal iNodeCount As Integer, ByVal iFlowK As Integer, ByRef iBFSQueue() As Integer, ByRef iBFSQueueCount As Integer)
        Dim i_Arrow As Integer 'arrow ID
        Dim iNodeArrowsStart() As Integer, iNodeArrowsEnd() As Integer 'arrow start and end pointers by source node
        Dim iAllArrows(iArrowCount) As Integer
        For i_Arrow = 1 To iArrowCount : iAllArrows(i_Arrow) = 1 : Next
        MakeSymmetricNetworkAndMakeStartAndEndPointers(iArrowSource, iArrowTarget, iAllArrows, iArrowCount, iNodeArrowsStart, iNodeArrowsEnd, iNodeCount)
        IdentifyCommunityFromSeed(iStartNode, iArrowSource, iArrowTarget, iArrowCount, iNodeArrowsStart, iNodeArrowsEnd, iNodeCount, iFlowK, iBFSQueue, iBFSQueueCount)
    End Sub

    ''' <summary>
    ''' Grows a community around iStartNode in rounds and returns its members in
    ''' iBFSQueue(1..iBFSQueueCount). Each round gives flow iFlowK to arrows leaving the members and
    ''' the nodes one step out, zero to arrows from two steps out toward unvisited nodes, then
    ''' repeatedly searches from the members along positive-flow arrows for a path ending at an
    ''' outside node still coloured 1; each path found takes 1 unit of flow off its arrows and
    ''' uncolours its end. Nodes reached by the final search join, and rounds stop when none join.
    ''' </summary>
    Public Sub IdentifyCommunityFromSeed(ByVal iStartNode As Integer, ByRef iArrowSource() As Integer, ByRef iArrowTarget() As Integer, ByVal iArrowCount As Integer, ByRef iNodeArrowsStart() As Integer, ByRef iNodeArrowsEnd() As Integer, ByVal iNodeCount As Integer, ByVal iFlowK As Integer, ByRef iBFSQueue() As Integer, ByRef iBFSQueueCount As Integer)
        Dim i_ProcessArrow As Integer, i_BFSLength As Integer, i_LoopEndNode As Integer, i_Arrow As Integer, i_ArrowsStart As Integer, i_ArrowsEnd As Integer
        Dim i_ArrowFlow As Integer, i_ToNode As Integer, i_QueuePosition As Integer, i_PreviousFromNode As Integer, i_FromNode As Integer, i_CurrentArrowID As Integer
        Dim i_FoundInQueue As Integer, i_PreviousQueueCount As Integer, i_QueueCount As Integer, i_NewQueueCount As Integer, i_CurrentNode As Integer, i_SecondRowEnd As Integer
        Dim i_FoundLoop As Integer
        ' Flow per arrow persists across rounds, since it is allocated once per call; arrows not
        ' yet given a flow start at 0.
        Dim iArrowFlow(iArrowCount) As Integer
        Dim iArrowDirection(iNodeCount) As Integer 'for each node stores the arrow in the direction of the BFS
        ' 1 marks a community member (the seed at first), 2 a node queued in a layer in this or an
        ' earlier round, 0 an untouched node. Layer expansion queues nodes at 0 alone.
        Dim bNodePutOnQueue(iNodeCount) As Integer 'if the node the queue
        ' Set to -1 for members and 1 for layer nodes before the searches of a round; a node whose
        ' path has been used is set to 0 so it stops ending searches.
        Dim iColourIn(iNodeCount) As Integer 'iColourIn(i) >0 is only put in the queue, will not be appear in the path or as an end point
        ' iPreviousNode and iArrowDirection record, for each node reached in a search, the queued
        ' node it came from and the arrow used, so a path can be walked back to a member.
        Dim iPreviousNode(iNodeCount) As Integer 'the preceding node in the BFS

        i_QueueCount = 1
        iBFSQueue(i_QueueCount) = iStartNode
        bNodePutOnQueue(iStartNode) = 1 'iStartNode, is also put on the seed so ignored
        'With a current start node, the breadth-first search begins at the nodes attached directly to the start node (the seed)
        Do While i_PreviousQueueCount < i_QueueCount
            i_NewQueueCount = i_QueueCount
            'All arrows are assigned flow iFlowK
            For i_CurrentNode = 1 To i_QueueCount
                ' First layer: arrows leaving every member get flow iFlowK, and their untouched
                ' targets are queued after the members with mark 2.
                i_ArrowsStart = iNodeArrowsStart(iBFSQueue(i_CurrentNode)) : i_ArrowsEnd = iNodeArrowsEnd(iBFSQueue(i_CurrentNode))
                For i_Arrow = i_ArrowsStart To i_ArrowsEnd
                    iArrowFlow(i_Arrow) = iFlowK
                    i_ToNode = iArrowTarget(i_Arrow)
                    If bNodePutOnQueue(i_ToNode) = 0 Then
                        i_NewQueueCount += 1
                        iBFSQueue(i_NewQueueCount) = i_ToNode
                        bNodePutOnQueue(i_ToNode) = 2
                    End If
                Next
            Next
            i_SecondRowEnd = i_NewQueueCount
            ' Second layer: the same from the nodes just queued, so nodes two steps from the
            ' community are queued too.
            For i_CurrentNode = i_QueueCount + 1 To i_SecondRowEnd
                i_ArrowsStart = iNodeArrowsStart(iBFSQueue(i_CurrentNode)) : i_ArrowsEnd = iNodeArrowsEnd(iBFSQueue(i_CurrentNode))
                For i_Arrow = i_ArrowsStart To i_ArrowsEnd
                    iArrowFlow(i_Arrow) = iFlowK
                    i_ToNode = iArrowTarget(i_Arrow)
                    If bNodePutOnQueue(i_ToNode) = 0 Then
                        i_NewQueueCount += 1
                        iBFSQueue(i_NewQueueCount) = i_ToNode
                        bNodePutOnQueue(i_ToNode) = 2
                    End If
                Next
            Next
            'third row down have zero flow
            For i_CurrentNode = i_SecondRowEnd + 1 To i_NewQueueCount
                i_ArrowsStart = iNodeArrowsStart(iBFSQueue(i_CurrentNode)) : i_ArrowsEnd = iNodeArrowsEnd(iBFSQueue(i_CurrentNode))
                For i_Arrow = i_ArrowsStart To i_ArrowsEnd
                    i_ToNode = iArrowTarget(i_Arrow)
                    ' Arrows from the second layer to nodes outside both layers get zero flow, so
                    ' searches cannot leave the layers through them.
                    If bNodePutOnQueue(i_ToNode) = 0 Then iArrowFlow(i_Arrow) = 0
                Next
            Next
            'Now find and  assign flows to loops
            For i_QueuePosition = 1 To i_QueueCount : iColourIn(iBFSQueue(i_QueuePosition)) = -1 : Next
            ' Queue positions past i_QueueCount still hold both layers here; the searches below
            ' overwrite them.
            For i_QueuePosition = i_QueueCount + 1 To i_NewQueueCount : iColourIn(iBFSQueue(i_QueuePosition)) = 1 : Next

            ' Worked case, seed 1 with the single arrow 1→2 and K = 2: node 2 is queued as layer 1
            ' and coloured 1; the first search reaches it, ends there, cuts the arrow's flow from
            ' 2 to 1 and sets its colour to 0; the second search reaches node 2 again but finds no
            ' coloured end, so node 2 joins and the result is nodes 1 and 2.
            i_FoundLoop = 1
            Do While i_FoundLoop > 0
                i_FromNode = 0 : i_LoopEndNode = 0
                ' Each search restarts from the members, writing reached nodes into the queue
                ' right after them.
                iBFSQueueCount = i_QueueCount
                Do While i_FromNode < iBFSQueueCount And i_LoopEndNode = 0
                    ' Each pass of this loop expands one wave: the queue positions added during
                    ' the previous pass.
                    i_PreviousFromNode = i_FromNode + 1
                    i_FromNode = iBFSQueueCount
                    For i_QueuePosition = i_PreviousFromNode To i_FromNode 'find nodes and links that flow into the seed and onto other nodes
                        i_CurrentArrowID = iBFSQueue(i_QueuePosition)
                        i_ArrowsStart = iNodeArrowsStart(i_CurrentArrowID) : i_ArrowsEnd = iNodeArrowsEnd(i_CurrentArrowID)
                        For i_Arrow = i_ArrowsStart To i_ArrowsEnd
                            If iArrowFlow(i_Arrow) > 0 Then
                                i_ToNode = iArrowTarget(i_Arrow)
                                i_FoundInQueue = 0
                                ' Membership is checked by scanning the queue, so each arrow
                                ' examined costs time in proportion to the queue length.
                                For i_BFSLength = 1 To iBFSQueueCount
                                    If i_ToNode = iBFSQueue(i_BFSLength) Then
                                        i_FoundInQueue = 1 : Exit For
                                    End If
                                Next
                                If i_FoundInQueue = 0 Then
                                    iBFSQueueCount += 1
                                    iBFSQueue(iBFSQueueCount) = i_ToNode
                                    iPreviousNode(i_ToNode) = i_CurrentArrowID
                                    iArrowDirection(i_ToNode) = i_Arrow
                                    If iColourIn(i_ToNode) > 0 Then
                                        i_LoopEndNode = i_ToNode
                                        ' Exit For leaves just the arrow loop; the rest of this
                                        ' wave is still expanded and may queue more nodes before
                                        ' the Do condition stops the search.
                                        Exit For 'a potential loop has been detected, so doesn't bother looking for more
                                    End If
                                End If
                            End If
                        Next
                    Next
                Loop
                If i_LoopEndNode > 0 Then 'if loop detected
                    'a loop has been detected - find the minimum flow
                    i_ProcessArrow = i_LoopEndNode
                    ' The minimum starts at 1 and every path arrow was followed because its flow
                    ' was above 0, so one path removes exactly 1 unit; i_FoundLoop counts the
                    ' path's steps and keeps the searches going.
                    i_ArrowFlow = 1
                    i_FoundLoop = 0
                    ' Walking back stops at the first node marked 1, which is a member, following
                    ' iPreviousNode from the end node.
                    Do While Not bNodePutOnQueue(i_ProcessArrow) = 1
                        If iArrowFlow(iArrowDirection(i_ProcessArrow)) < i_ArrowFlow Then i_ArrowFlow = iArrowFlow(iArrowDirection(i_ProcessArrow))
                        i_ProcessArrow = iPreviousNode(i_ProcessArrow)
                        i_FoundLoop += 1
                    Loop
                    i_ProcessArrow = i_LoopEndNode
                    ' Clearing the end node's colour keeps the next search from ending at it
                    ' again.
                    iColourIn(i_LoopEndNode) = 0
                    Do While Not bNodePutOnQueue(i_ProcessArrow) = 1
                        iArrowFlow(iArrowDirection(i_ProcessArrow)) -= i_ArrowFlow
                        i_ProcessArrow = iPreviousNode(i_ProcessArrow)
                    Loop
                Else
                    ' No path ended at a coloured node, which ends this round's searches.
                    i_FoundLoop = 0
                End If
            Loop
            'Colour out the loop centred on the seed
            For i_ProcessArrow = i_QueueCount + 1 To iBFSQueueCount : bNodePutOnQueue(iBFSQueue(i_ProcessArrow)) = 1 : Next 'colour out the loop centre
            ' Nodes reached by the last search, marked 1 just above, now count as members for the
            ' next round.
            i_PreviousQueueCount = i_QueueCount
            i_QueueCount = iBFSQueueCount
        Loop
        ' The result size is the member count; queue entries beyond it are leftovers.
        iBFSQueueCount = i_QueueCount
    End Sub

    ''' <summary>
    ''' Converts a link-structure text file into a numeric link file and a key file. Target lines
    ''' begin with a tab and are buffered until a source line "label&lt;tab&gt;..." closes the
    ''' block. Labels get IDs 1, 2, 3 in order of first appearance, found by linear search. Example:
    ''' "&lt;tab&gt;B", "&lt;tab&gt;C", "A&lt;tab&gt;1" give key lines "1&lt;tab&gt;A",
    ''' "2&lt;tab&gt;B", "3&lt;tab&gt;C" and links "1&lt;tab&gt;2" and "1&lt;tab&gt;3".
    ''' </summary>
    Public Sub CreateNumericalFileFromLinkStructureFile(ByRef sLinkStructureFile As String, ByRef sNumFile As String, ByRef sNumAndKeyFile As String)
        Dim i_Arrow As Integer, i_SourceNode As Integer, i_TargetNode As Integer, i_CurrentRow As Integer, i_NodeCount As Integer, i_Row As Integer
        ' Labels are stored at indices up to 200,000 and buffered lines up to 40,000.
        Dim sTo(200000) As String, sFromLine(40000) As String
        FileOpen(1, sLinkStructureFile, OpenMode.Input) 'link structure file
        FileOpen(2, sNumFile, OpenMode.Output) 'num file
        FileOpen(3, sNumAndKeyFile, OpenMode.Output) 'numkey file
        Do While Not EOF(1)
            i_CurrentRow += 1 : sFromLine(i_CurrentRow) = LineInput(1)
            ' Empty lines are dropped by undoing the row increment.
            If Len(sFromLine(i_CurrentRow)) = 0 Then
                i_CurrentRow -= 1
            ElseIf Left(sFromLine(i_CurrentRow), 1) <> vbTab Then
                ' A source line with no buffered targets before it closes nothing and gets no ID.
                If i_CurrentRow > 1 Then
                    i_SourceNode = 0 : Dim sFrom As String = Left(sFromLine(i_CurrentRow), InStr(sFromLine(i_CurrentRow), vbTab) - 1)
                    For i_Row = 1 To i_NodeCount
                        If sFrom = sTo(i_Row) Then
                            i_SourceNode = i_Row : Exit For
                        End If
                    Next
                    If i_SourceNode = 0 Then
                        i_NodeCount = i_NodeCount + 1 : i_SourceNode = i_NodeCount : sTo(i_SourceNode) = sFrom
                        PrintLine(3, Format(i_NodeCount, "") & vbTab & sFrom)
                    End If
                    For i_Arrow = 1 To i_CurrentRow - 1
                        ' Mid from character 2 drops the leading tab of a target line.
                        i_TargetNode = 0 : Dim sTarget As String = Mid(sFromLine(i_Arrow), 2)
                        For i_Row = 1 To i_NodeCount
                            If sTarget = sTo(i_Row) Then
                                i_TargetNode = i_Row : Exit For
                            End If
                        Next
                        If i_TargetNode = 0 Then
                            i_NodeCount = i_NodeCount + 1 : i_TargetNode = i_NodeCount : sTo(i_TargetNode) = sTarget
                            PrintLine(3, Format(i_NodeCount, "") & vbTab & sTarget)
                        End If
                        PrintLine(2, Format(i_SourceNode, "") & vbTab & Format(i_TargetNode, ""))
                    Next
                End If
                ' Resetting after each source line starts a new block; target lines after the last
                ' source line are not written.
                i_CurrentRow = 0
            End If
        Loop
        FileClose(1, 2, 3)
    End Sub

    ''' <summary>
    ''' Reads a link-structure file into a link list: tab-prefixed target lines are collected, then
    ''' the next source line turns each into a link from that source with value 1. Node IDs come
    ''' from Trie.i_GetTriePositionForString, which is also passed the label array and the node
    ''' count.
    ''' </summary>
    Public Sub LoadLinkListFromLinkStructureFile(ByRef sLinkStructureFile As String, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String)
        Dim iLinkStructureLines As Integer = 20000, i_MaxSize As Integer = 40000, i_Arrow As Integer, i_ToNode As Integer, i_FromNode As Integer, s_LinkStructureLine As String
        ReDim sNodeLabels(iLinkStructureLines) : ReDim iLinkListI(i_MaxSize) : ReDim iLinkListJ(i_MaxSize) : ReDim iLinkListValue(i_MaxSize)
        Dim iIsFrom(iLinkStructureLines) As Integer, iIsTo(iLinkStructureLines) As Integer
        ' iFromNodes buffers the IDs of the current block's targets, and i_ToNode counts them.
        Dim iFromNodes(iLinkStructureLines) As Integer 'not kept - just temporary for lines
        iLinkListCount = 0 : iNodeCount = 0
        Dim srLinks As New System.IO.StreamReader(sLinkStructureFile) 'link structure file
        s_LinkStructureLine = srLinks.ReadLine
        Do While Not s_LinkStructureLine Is Nothing
            If s_LinkStructureLine <> "" Then
                If s_LinkStructureLine.Substring(0, 1) = vbTab Then
                    i_ToNode += 1
                    iFromNodes(i_ToNode) = Trie.i_GetTriePositionForString(s_LinkStructureLine.Substring(1), sNodeLabels, iIsFrom, iIsTo, iNodeCount, False)
                Else
                    ' A source line with no targets before it is skipped without a lookup.
                    If i_ToNode > 0 Then
                        If iNodeCount = iLinkStructureLines Then
                            iLinkStructureLines = iLinkStructureLines * 2 : ReDim Preserve sNodeLabels(iLinkStructureLines)
                        End If
                        ' The source label ends at the first tab; a source line without a tab
                        ' makes Substring raise, which LoadNetworkFromFile's Try reports.
                        i_FromNode = Trie.i_GetTriePositionForString(s_LinkStructureLine.Substring(0, s_LinkStructureLine.IndexOf(vbTab)), sNodeLabels, iIsFrom, iIsTo, iNodeCount, False)
                        ' Room for the whole block is ensured before appending, doubling the three
                        ' arrays when the count plus the block could reach the capacity.
                        If i_MaxSize <= iLinkListCount + i_ToNode Then
                            i_MaxSize = i_MaxSize * 2 : ReDim Preserve iLinkListI(i_MaxSize) : ReDim Preserve iLinkListJ(i_MaxSize) : ReDim Preserve iLinkListValue(i_MaxSize)
                        End If
                        For i_Arrow = 1 To i_ToNode
                            iLinkListCount += 1 : iLinkListI(iLinkListCount) = i_FromNode : iLinkListJ(iLinkListCount) = iFromNodes(i_Arrow) : iLinkListValue(iLinkListCount) = 1
                        Next
                    End If
                    ' The block counter resets on every source line.
                    i_ToNode = 0
                End If
            End If
            s_LinkStructureLine = srLinks.ReadLine
        Loop
        srLinks.Close()
        sNetworkName = sLinkStructureFile
    End Sub

    ''' <summary>
    ''' Writes a binary pair file from a numeric text file, shifting IDs so the data starts at 1.
    ''' The first line decides the layout: a line starting with a tab, or one whose second field is
    ''' 3, selects the indented layout where target lines start with a tab and a source line follows
    ''' them; any other first line is read as plain "source&lt;tab&gt;target" pairs.
    ''' </summary>
    Public Sub ConvertNumericalToBinaryFileFormat(ByRef sNumericalSourceFile As String, ByRef sBinaryTargetFile As String)
        Dim i_SourceID As Integer, i_TargetID As Integer, i_Row As Integer, i_CurrentRow As Integer, i_Offset As Integer, bNumericOnlyFile As Boolean
        ' iSourceArray buffers up to 1,000,000 target values for one block.
        Dim iSourceArray(1000000) As Integer, s_Line As String, i_StartPosition As Integer
        FileOpen(1, sNumericalSourceFile, OpenMode.Input) 'numerical source file
        If System.IO.File.Exists(sBinaryTargetFile) Then Kill(sBinaryTargetFile)
        FileOpen(2, sBinaryTargetFile, OpenMode.Binary, OpenAccess.Write) 'binary file
        'loading first line to get the first number
        s_Line = LineInput(1)
        i_StartPosition = InStr(s_Line, vbTab)
        If i_StartPosition = 1 Then
            iSourceArray(1) = Val(Mid(s_Line, 2))
            ' The offset maps the first value to 1: a first line "<tab>1001" gives offset 1000, so
            ' 1001 is written as 1.
            i_Offset = iSourceArray(1) - 1 : bNumericOnlyFile = False
        Else
            iSourceArray(1) = Val(Left(s_Line, i_StartPosition - 1))
            If Val(Mid(s_Line, i_StartPosition + 1)) = 3 Then
                bNumericOnlyFile = False : i_Offset = iSourceArray(1) - 1
            Else
                bNumericOnlyFile = True
            End If
        End If
        If bNumericOnlyFile = False Then
            ' Slot 1 is set from the first line again and counted, so that value is buffered as
            ' the opening block's first entry.
            i_CurrentRow = 1 : If Left(s_Line, 1) = vbTab Then iSourceArray(1) = Val(Mid(s_Line, 2)) Else iSourceArray(1) = Val(Left(s_Line, InStr(s_Line, vbTab) - 1))
            Do While Not EOF(1)
                s_Line = LineInput(1)
                i_StartPosition = InStr(s_Line, vbTab)
                If i_StartPosition = 1 Then
                    i_CurrentRow = i_CurrentRow + 1
                    iSourceArray(i_CurrentRow) = Val(Mid(s_Line, 2))
                End If
                ' A line with text before its tab is a source line: every buffered target is
                ' written as a pair with it, then the buffer is emptied.
                If i_StartPosition > 1 Then
                    i_SourceID = Val(Left(s_Line, i_StartPosition - 1))
                    If i_SourceID - i_Offset < 1 Then MsgBox("Error: Offset too big!")
                    For i_Row = 1 To i_CurrentRow
                        If iSourceArray(i_Row) - i_Offset < 1 Then MsgBox("Error: Offset too big!")
                        FilePut(2, i_SourceID - i_Offset)
                        FilePut(2, iSourceArray(i_Row) - i_Offset)
                    Next
                    i_CurrentRow = 0
                End If
            Loop
        Else
            i_SourceID = Val(Left(s_Line, i_StartPosition - 1)) : i_TargetID = Val(Mid(s_Line, i_StartPosition + 1))
            ' Plain pairs take the offset from the smaller ID of the first line: "500<tab>200"
            ' gives offset 199 and writes 301 and 1.
            If i_SourceID > i_TargetID Then
                i_Offset = i_TargetID - 1
            Else
                i_Offset = i_SourceID - 1
            End If
            FilePut(2, i_SourceID - i_Offset) : FilePut(2, i_TargetID - i_Offset)
            Do While Not EOF(1)
                s_Line = LineInput(1) : i_StartPosition = InStr(s_Line, vbTab) : If i_StartPosition > 0 Then
                    i_SourceID = Val(Left(s_Line, i_StartPosition - 1)) : i_TargetID = Val(Mid(s_Line, i_StartPosition + 1))
                    ' Later pairs that would get an ID below 1 are reported and left out of the
                    ' output.
                    If i_SourceID - i_Offset < 1 Then
                        MsgBox("Error: Offset too big/from node too small - ignoring!")
                    ElseIf i_TargetID - i_Offset < 1 Then
                        MsgBox("Error: Offset too big/to node too small - ignoring!")
                    Else
                        FilePut(2, i_SourceID - i_Offset) : FilePut(2, i_TargetID - i_Offset)
                    End If
                End If
            Loop
        End If
        FileClose(2, 1)
    End Sub

    ''' <summary>
    ''' Reads a key file, one whole line per label, then binary Integer pairs into link arrays the
    ''' caller must have sized, since none of them is reallocated here. Pairs with a non-positive ID
    ''' are skipped and link values are not filled.
    ''' </summary>
    Public Sub LoadBinaryFileNotNeeded(ByRef sBinaryInputFileName As String, ByRef sNumAndKeyFileName As String, ByRef iLinkListI() As Integer, ByRef iLinkListJ() As Integer, ByRef iLinkListValue() As Integer, ByRef iLinkListCount As Integer, ByRef sNodeLabels() As String, ByRef iNodeCount As Integer, ByRef sNetworkName As String)
        Dim srNumAndKey As New System.IO.StreamReader(sNumAndKeyFileName)
        Dim s_Data As String, i_Source As Integer, i_Target As Integer, i_Offset As Integer
        s_Data = srNumAndKey.ReadLine : iNodeCount = 0
        Do While Not s_Data Is Nothing
            iNodeCount += 1 : sNodeLabels(iNodeCount) = s_Data : s_Data = srNumAndKey.ReadLine
        Loop
        srNumAndKey.Close() : iLinkListCount = 0 'now load the link data from the binary file
        FileOpen(1, sBinaryInputFileName, OpenMode.Binary, OpenAccess.Read)
        Do While Not EOF(1)
            FileGet(1, i_Source)
            If Not EOF(1) Then
                If i_Offset = 0 Then i_Offset = i_Source 'zero offset is stored on the very first number
                FileGet(1, i_Target)
                If i_Source > 0 And i_Target > 0 Then
                    iLinkListCount += 1 : iLinkListI(iLinkListCount) = i_Source : iLinkListJ(iLinkListCount) = i_Target
                End If
            End If
        Loop
        FileClose(1)
        ' The network name is the file name minus its last four characters, so "web.dat" gives
        ' "web".
        sNetworkName = Mid(sBinaryInputFileName, 1, Len(sBinaryInputFileName) - 4)
    End Sub

    ''' <summary>
    ''' Turns a binary pair file and its key file into link-structure text, writing targets as
    ''' tab-prefixed labels and closing each run of equal sources with "label&lt;tab&gt;1". Labels
    ''' are the text after the first tab of each non-empty key line, placed by line order.
    ''' </summary>
    Public Sub ConvertBinaryToLinkStructureFile(ByRef sSourceBinaryFile As String, ByRef sSourceKeyFile As String, ByRef sTargetLinkStructureFile As String)
        Dim i_SourceNode As Integer, i_TargetNode As Integer, i_PreviousSource As Integer, i_Key As Integer, s_Key As String, sKey() As String
        ReDim sKey(igGsaeDefaultMaxNodes)
        FileOpen(1, sSourceKeyFile, OpenMode.Input)
        Do While Not EOF(1)
            s_Key = LineInput(1)
            If Len(s_Key) <> 0 Then
                i_Key += 1
                ' The class field itself is doubled, so the key array keeps room past the current
                ' index.
                If i_Key = igGsaeDefaultMaxNodes Then igGsaeDefaultMaxNodes *= 2 : ReDim Preserve sKey(igGsaeDefaultMaxNodes)
                sKey(i_Key) = Mid(s_Key, InStr(s_Key, vbTab) + 1)
            End If
        Loop
        FileClose(1)
        Application.DoEvents()
        FileOpen(1, sSourceBinaryFile, OpenMode.Binary, OpenAccess.Read)
        FileOpen(2, sTargetLinkStructureFile, OpenMode.Output)
        Do While Not EOF(1)
            FileGet(1, i_SourceNode)
            If Not EOF(1) Then
                FileGet(1, i_TargetNode)
                If i_SourceNode > 0 And i_TargetNode > 0 Then
                    ' A source change closes the previous run; the first valid pair has no earlier
                    ' source, so nothing is closed for it.
                    If i_PreviousSource > 0 And i_SourceNode <> i_PreviousSource Then
                        PrintLine(2, sKey(i_PreviousSource) & vbTab & "1")
                    End If
                    PrintLine(2, vbTab & sKey(i_TargetNode)) : i_PreviousSource = i_SourceNode
                End If
            End If
        Loop
        ' The final run is closed after the loop. With no valid pairs i_PreviousSource stays 0,
        ' and since sKey(0) is never filled, this line holds just a tab and 1.
        PrintLine(2, sKey(i_PreviousSource) & vbTab & "1") : FileClose(2, 1)
    End Sub

    'summarise the in-links and outlinks for each node in the graph defined by the source list
    Public Sub SummariseInLinksAndOutlinks(ByVal iNodeCount As Integer, ByVal iNodeArrowsStart() As Integer, ByVal iNodeArrowsEnd() As Integer, ByRef iArrowTarget() As Integer, ByRef iBoth As Integer, ByRef iIn As Integer, ByRef iOut As Integer, ByRef iNone As Integer, ByRef iHasInlinks() As Integer, ByRef iHasOutlinks() As Integer)
        Dim i_Node As Integer, i_Arrow As Integer
        ' The flag arrays are reallocated, but the four counters are added to, so callers pass
        ' them in at 0.
        ReDim iHasInlinks(iNodeCount) : ReDim iHasOutlinks(iNodeCount)
        For i_Node = 1 To iNodeCount 'find the nodes that actually have outlinks and their targets
            ' End above -1 marks a node with outgoing arrows under the pointer convention of
            ' SortLinkListBySourceNodeAndMakeStartAndEndPointers.
            If iNodeArrowsEnd(i_Node) > -1 Then
                iHasOutlinks(i_Node) = 1
                For i_Arrow = iNodeArrowsStart(i_Node) To iNodeArrowsEnd(i_Node)
                    iHasInlinks(iArrowTarget(i_Arrow)) = 1
                Next
            End If
        Next
        ' Each node falls in exactly one category. Example: arrows 1→2 and 2→3 on four nodes give
        ' node 1 outlinks only, node 2 both, node 3 inlinks only and node 4 none.
        For i_Node = 1 To iNodeCount
            If iHasInlinks(i_Node) = 1 Then
                If iHasOutlinks(i_Node) = 1 Then
                    iBoth += 1
                Else
                    iIn += 1
                End If
            Else
                If iHasOutlinks(i_Node) = 1 Then
                    iOut += 1
                Else
                    iNone += 1
                End If
            End If
        Next
    End Sub

    'load and summarise the inlink/outlink categories
    Public Sub LoadDataAndSummariseInLinksAndOutlinks(ByRef ofdOpen As OpenFileDialog, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar)
        Dim i_Both As Integer, i_Ins As Integer, i_Outs As Integer, i_None As Integer 'used to return the results of the summarise function
        Dim i_HasInlinks() As Integer = Nothing, i_HasOutlinks() As Integer = Nothing
        Dim i_LinkTargetList() As Integer = Nothing, i_LinkTargetListValue() As Integer = Nothing
        Dim i_NodeLinkTargetsStart() As Integer = Nothing, i_NodeLinkTargetsEnd() As Integer = Nothing
        Dim i_LinkTargetListCount As Integer, i_NodeCount As Integer, s_Labels() As String = Nothing, s_NetworkName As String = Nothing
        ' The target-list loader supplies the pointers the summary needs, converting from memory
        ' or a file.
        LoadNetworkFromFileOrMemoryIntoTargetList(ofdOpen, i_LinkTargetList, i_LinkTargetListValue, i_NodeLinkTargetsStart, i_NodeLinkTargetsEnd, i_LinkTargetListCount, s_Labels, i_NodeCount, s_NetworkName, sFormCaption, prgProgress)
        SummariseInLinksAndOutlinks(i_NodeCount, i_NodeLinkTargetsStart, i_NodeLinkTargetsEnd, i_LinkTargetList, i_Both, i_Ins, i_Outs, i_None, i_HasInlinks, i_HasOutlinks)
        MsgBox("Inlinks only: " & i_Ins.ToString & " Outlinks only: " & i_Outs.ToString & " Both: " & i_Both.ToString & " None: " & i_None.ToString)
    End Sub

    'partitition a network into communities using Newman's eigenvector approach given in
    '"Finding community structure in networks using the eigenvectors of matrices"
    'M. E. J. Newman, Physical Review E 74, 036104 (2006)
    Public Sub MakeNewmanCommunities(ByRef iSymmetricMatrix(,) As Integer, ByVal iDim As Integer, ByVal fTollerance As Double, ByRef iMaxIterations As Integer, ByVal fMinEigenvalueToSeparateCommunities As Double, ByVal iMaxCommunitySeparations As Integer, ByRef iCommunityID() As Integer, ByRef iCommunityCount As Integer)
        ' Splits a symmetric matrix recursively by the sign of the leading eigenvector of its
        ' modularity matrix, numbering communities through the shared iCommunityCount. Degrees are
        ' counts of nonzero cells per row, and iNetworkTotal is their sum.
        Dim fModularityMatrix(,) As Double = New Double(iDim, iDim) {}, fMainEigenVector() As Double = New Double(iDim) {}
        Dim fEigenValue As Double 'the principal eigenvalue for the matrix
        Dim iRowTotals() As Integer = New Integer(iDim) {} 'total for each row
        Dim iNetworkTotal As Integer, iRow As Integer, iCol As Integer, iGroup1Size As Integer, iGroup2Size As Integer
        Dim iSubList() As Integer = New Integer(iDim) {}, iGroupID() As Integer = New Integer(iDim) {}, iSubmatrix(,) As Integer = New Integer(iDim, iDim) {}
        For iRow = 1 To iDim
            For iCol = 1 To iDim
                If iSymmetricMatrix(iRow, iCol) <> 0 Then iRowTotals(iRow) += 1
            Next
            iNetworkTotal += iRowTotals(iRow)
        Next
        If iNetworkTotal = 0 Then Exit Sub 'communities cannot be formed so leave - the community count is zero and the list of all community IDs all zero
        For iRow = 1 To iDim
            For iCol = 1 To iDim
                ' Each cell is the matrix value minus degree(row) times degree(col) over the
                ' total. Example: two nodes joined both ways have degrees 1 and 1 and total 2,
                ' giving -0.5 on the diagonal and 0.5 off it. The / operator divides as Double.
                fModularityMatrix(iRow, iCol) = iSymmetricMatrix(iRow, iCol) - iRowTotals(iRow) * iRowTotals(iCol) / iNetworkTotal
            Next
        Next
        GSAE_Matrices.ExtractMostPositiveEigenvector(fModularityMatrix, iDim, fTollerance, iMaxIterations, fMainEigenVector, fEigenValue)
        ' An eigenvalue at or below the threshold means no split: every node gets one new
        ' community number.
        If fEigenValue <= fMinEigenvalueToSeparateCommunities Then
            iCommunityCount += 1
            For iCol = 1 To iDim : iCommunityID(iCol) = iCommunityCount : Next
        ElseIf iMaxCommunitySeparations <= 1 Then
            iCommunityCount += 2
            AllocateNodesToCommunityByEigenVectorValue(iSymmetricMatrix, fMainEigenVector, iDim, iCommunityCount, iCommunityCount - 1, fTollerance, iCommunityID)
        Else
            ' Otherwise the halves are labelled 1 and 2 in iGroupID just for building submatrices,
            ' and their sizes are counted from 0.
            AllocateNodesToCommunityByEigenVectorValue(iSymmetricMatrix, fMainEigenVector, iDim, 1, 2, fTollerance, iGroupID, iGroup1Size, iGroup2Size)
            If iGroup1Size > 0 Then
                GSAE_Matrices.MakeSubmatrix(iSymmetricMatrix, iDim, iGroupID, 1, iSubmatrix)
                ' The recursion numbers the half's nodes by their position inside the submatrix
                ' and writes results into iSubList, continuing iCommunityCount.
                MakeNewmanCommunities(iSubmatrix, iGroup1Size, fTollerance, iMaxIterations, fMinEigenvalueToSeparateCommunities, iMaxCommunitySeparations - 1, iSubList, iCommunityCount)
                ' Positions are mapped back to full node IDs. Zeroing iSubList there matters: the
                ' second half's run reuses it, and its allocation step treats nonzero entries as
                ' already assigned.
                CopyValuesInSubListToMainListWhenMember(iSubList, iGroupID, 1, iDim, iCommunityID)
            End If
            If iGroup2Size > 0 Then
                GSAE_Matrices.MakeSubmatrix(iSymmetricMatrix, iDim, iGroupID, 2, iSubmatrix)
                MakeNewmanCommunities(iSubmatrix, iGroup2Size, fTollerance, iMaxIterations, fMinEigenvalueToSeparateCommunities, iMaxCommunitySeparations - 1, iSubList, iCommunityCount)
                CopyValuesInSubListToMainListWhenMember(iSubList, iGroupID, 2, iDim, iCommunityID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nodes whose component is at least fToll go to iID1 and those below -fToll to iID2; the rest
    ''' wait. A waiting node takes the community of its first assigned neighbour in row order,
    ''' repeated until nothing changes; anything still waiting joins iID1. Example with fToll
    ''' 0.0001: components 0.6, -0.4 and 0.00005 put node 1 in iID1 and node 2 in iID2, and node 3,
    ''' linked just to node 2, then joins iID2. iCommunityID entries must start at 0, and the size
    ''' counters are added to.
    ''' </summary>
    Private Sub AllocateNodesToCommunityByEigenVectorValue(ByRef iSymmetricMatrix(,) As Integer, ByRef fMainEigenVector() As Double, ByVal iDim As Integer, ByVal iID1 As Integer, ByVal iID2 As Integer, ByVal fToll As Double, ByRef iCommunityID() As Integer, Optional ByRef iCommSize1 As Integer = 0, Optional ByRef iCommSize2 As Integer = 0)
        Dim iNode As Integer, iNode2 As Integer, bNewAssignment As Boolean, bAllAssigned As Boolean
        bAllAssigned = True
        For iNode = 1 To iDim
            If fMainEigenVector(iNode) >= fToll Then
                iCommunityID(iNode) = iID1 : iCommSize1 += 1
            ElseIf fMainEigenVector(iNode) < -fToll Then
                iCommunityID(iNode) = iID2 : iCommSize2 += 1
            Else
                bAllAssigned = False
            End If
        Next
        ' When the sign test placed every node, neighbour propagation is not needed.
        If bAllAssigned Then Exit Sub
        Do
            bNewAssignment = False : bAllAssigned = True
            For iNode = 1 To iDim
                If iCommunityID(iNode) = 0 Then
                    For iNode2 = 1 To iDim
                        If iSymmetricMatrix(iNode, iNode2) <> 0 AndAlso iCommunityID(iNode2) <> 0 Then
                            iCommunityID(iNode) = iCommunityID(iNode2)
                            If iCommunityID(iNode2) = iID1 Then
                                iCommSize1 += 1
                            Else
                                iCommSize2 += 1
                            End If
                            bNewAssignment = True : Exit For
                        End If
                    Next
                    If iCommunityID(iNode) = 0 Then bAllAssigned = False
                End If
            Next
        Loop Until bAllAssigned Or bNewAssignment = False
        ' Nodes with no path to an assigned node end up in iID1.
        If bAllAssigned = False Then
            For iNode = 1 To iDim
                If iCommunityID(iNode) = 0 Then iCommunityID(iNode) = iID1 : iCommSize1 += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies sub-results back by position: the k-th node whose member ID matches gets iSubList(k).
    ''' Example: member IDs 1, 2, 1, 2 with iMemberIDToUse 2 give node 2 iSubList(1) and node 4
    ''' iSubList(2).
    ''' </summary>
    Public Sub CopyValuesInSubListToMainListWhenMember(ByRef iSubList() As Integer, ByRef iMemberID() As Integer, ByVal iMemberIDToUse As Integer, ByVal iDim As Integer, ByRef iMainList() As Integer)
        Dim iExt As Integer, iNodeID As Integer
        For iNodeID = 1 To iDim
            If iMemberID(iNodeID) = iMemberIDToUse Then iExt += 1 : iMainList(iNodeID) = iSubList(iExt) : iSubList(iExt) = 0 'zero out the list just in case its reused in future
        Next
    End Sub

    ''' <summary>
    ''' Loads a network as a matrix, symmetrises it and shows each node's label, ID and community
    ''' number in a message box. Tolerance 0.0001, at most 1000 iterations, an eigenvalue threshold
    ''' of 0 and up to iNodeCount levels of splitting are passed to the partition.
    ''' </summary>
    Public Sub GsaeLoadFileAndMakeNewmanPartition(ByRef ofdOpen As OpenFileDialog, ByRef sFormCaption As String, ByRef prgProgress As ProgressBar)
        Dim i_Matrix(,) As Integer = Nothing, i_NodeCount As Integer, i_Communities() As Integer = Nothing, i_CommunityCount As Integer
        Dim sLabels() As String = Nothing, s_NetworkName As String = Nothing, s_SortedOutput As String = ""
        Dim iCount As Integer
        prgProgress.Maximum = 3 : prgProgress.Value = 0 : Application.DoEvents()
        LoadNetworkFromFileOrMemoryIntoMatrix(ofdOpen, i_Matrix, sLabels, i_NodeCount, s_NetworkName, sFormCaption, prgProgress)
        prgProgress.Maximum = 3 : prgProgress.Value = 1 : Application.DoEvents()
        ' When the matrix came from memory this is igLinkMatrix itself, so the stored network is
        ' symmetrised too.
        MakeSymmetricMatrix(i_Matrix, i_NodeCount) : prgProgress.Maximum = 3 : prgProgress.Value = 2 : Application.DoEvents()
        If i_NodeCount > 0 Then
            ReDim i_Communities(i_NodeCount)
            MakeNewmanCommunities(i_Matrix, i_NodeCount, 0.0001, 1000, 0.0, i_NodeCount, i_Communities, i_CommunityCount)
            prgProgress.Maximum = 3 : prgProgress.Value = 3 : Application.DoEvents()
            For iCount = 1 To i_NodeCount
                ' Entries look like "A (1) 3 ": label, node ID in brackets, then community number.
                s_SortedOutput &= sLabels(iCount) & " (" & iCount.ToString & ") " & i_Communities(iCount).ToString & " "
            Next
            MsgBox(s_SortedOutput)
        End If
        ' Resetting Maximum and Value clears the bar for the next operation.
        prgProgress.Maximum = 0 : prgProgress.Value = 0
    End Sub

End Class
