' Builds site-by-site link matrices and other node networks from tab-separated query result files
' and column files, then writes them as Pajek .net files, labelled matrix files, Jaccard matrices
' or cosine-similarity tables. For query results, each line's query goes to IdentifySearchType to
' be classified, and AddDataToMatrixAndLabels then stores its count in parallel label,
' trie-pointer, size and link-count arrays that grow together; SaveMatrixToPajekFile2 scales and
' writes them. Column files are read in several passes over the same file: names first into
' trie-indexed arrays, then counts into a matrix sized from the final name count, so names must be
' loaded before a matrix is built. Loops read labels and matrices from index 1 upward, with the
' element count passed alongside rather than taken from the array bounds.
Imports MozdehTwitterTimeSeriesAnalysis.modSiteNameExtractionAndSiteADMs
Imports MozdehTwitterTimeSeriesAnalysis.modBasicFileOperations
Imports System.IO
Imports System.Windows.Forms

#Const DebugMode = 1
''' <summary>
''' Apart from the two public scale settings below, every value is passed in ByRef arguments, so
''' each caller owns its parallel arrays and must keep them together between calls.
''' </summary>
Module Matrices
    ''' <summary>
    ''' Codes set by IdentifySearchType; they also index the iSearchResults tally arrays, which have
    ''' slots 0 to 10, so any new code must stay in that range.
    ''' </summary>
    Private Const SEARCH_INLINKS = 1
    Private Const SEARCH_COINLINKS = 2
    Private Const SEARCH_COUTLINKS = 3
    Private Const SEARCH_SITESIZE = 4
    Private Const SEARCH_LINK = 5
    ''' <summary>
    ''' Code for a query that matches no pattern; AddDataToMatrixAndLabels ignores it, so such lines
    ''' are tallied in slot 0 but add nothing to the arrays.
    ''' </summary>
    Private Const SEARCH_OTHER = 0

    ''' <summary>
    ''' Largest x_fact/y_fact written for a vertex: the biggest site gets this value and the others
    ''' scale in proportion, e.g. a site of 50 beside a largest of 200 gets 2.5.
    ''' </summary>
    Public igMaxPajekVertexSize As Integer = 10
    ''' <summary>
    ''' Largest edge or arc value written when values are normalised; the strongest link gets this
    ''' value and the rest scale linearly or logarithmically against it.
    ''' </summary>
    Public igMaxPajekArrowWidth As Integer = 10

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Link Matrix Conversion Functions
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    ' Import a short results file and convert to pajek format.
    Public Function s_ConvertLinkColinkShortResultsFileIntoPajekMatrix(ByVal sShortResultsFile As String, ByVal bSaveLogData As Boolean, ByVal bUseActualNumbers As Boolean, ByVal bCondensedMatrix As Boolean, ByRef bUseHitCountEstimate As Boolean) As String

        ' Loads a short results file into the site arrays, then writes one Pajek network whose
        ' file name records the detected matrix type and scaling mode, and returns that path. When
        ' both flags are set, log scaling takes precedence over actual numbers.
        Dim sPajekFile As String
        Dim iSiteSize() As Integer
        Dim iSiteInlinks() As Integer
        Dim iSiteOutlinks() As Integer
        Dim iLinkCount(,) As Integer
        Dim sSiteLabels() As String
        Dim sMatrixType As String
        Dim iSites As Integer
        Dim iMaxSites As Integer
        ' Less/More pointer arrays that i_GetTriePositionForString uses to search sSiteLabels;
        ' they are resized in step with the label array.
        Dim iSiteLabelsLessPtr() As Integer
        Dim iSiteLabelsMorePtr() As Integer

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'sSiteFileName.sdt contains all relevant data for this system...
        LoadMatrixFromShortResultsFile(sShortResultsFile, bUseHitCountEstimate, sMatrixType, sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSiteSize, iSiteInlinks, iSiteOutlinks, iLinkCount, iSites, iMaxSites)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Produce pajek file
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If bSaveLogData = True Then
            ' The output name is the s_ChopFileNameExtension form of the input plus the matrix
            ' type and a suffix, e.g. a co-inlink file with log scaling ends in coinlinks_log.net.
            sPajekFile = s_ChopFileNameExtension(sShortResultsFile) & sMatrixType & "_log.net"
        Else
            If bUseActualNumbers = True Then
                sPajekFile = s_ChopFileNameExtension(sShortResultsFile) & sMatrixType & "_actual.net"
            Else
                sPajekFile = s_ChopFileNameExtension(sShortResultsFile) & sMatrixType & ".net"
            End If
        End If
        ' sMatrixType decides between *Edges and *Arcs, and iSites limits output to the filled
        ' slots of arrays allocated with at least 1001 entries.
        SaveMatrixToPajekFile2(sMatrixType, sSiteLabels, iSiteSize, iLinkCount, iSites, sPajekFile, bSaveLogData, bUseActualNumbers, bCondensedMatrix)
        Return sPajekFile
    End Function

    ' Save a matrix to file as a pajek file
    Public Sub SaveMatrixToPajekFile2(ByRef sMatrixType As String, ByRef sSiteLabels() As String, ByRef iSiteSize() As Integer, ByRef iLinkCount(,) As Integer, ByRef iSites As Integer, ByRef sPajekFileName As String, Optional bLogFile As Boolean = False, Optional ByVal bUseActualNumbers As Boolean = False, Optional bCondensedMatrix As Boolean = True)
        ' Note actual numbers are not log-adapted.
        Dim k As Integer
        ' Writes a vertex list sized by site size, then either a list of non-zero links or the
        ' full grid. Both sizes and links are scaled against their own maximum, computed in the
        ' same linear or log space as the values written, so the largest of each gets exactly the
        ' configured maximum.
        Dim j As Integer
        Dim x As Double
        Dim iFile As Integer
        Dim fMaxSite As Single
        Dim fMaxLink As Single

        ' Uses a numbered file channel from FreeFile with FileOpen and PrintLine, so the file
        ' stays open until FileClose at the end of the routine.
        iFile = FreeFile()
        ' In log mode both maxima are log(1+|v|), matching the formula used per vertex and per
        ' link below.
        fMaxSite = f_MaxEntryInVector(iSiteSize, iSites, bLogFile)
        fMaxLink = f_MaxEntryInMatrix(iLinkCount, iSites, bLogFile)
        ' A zero maximum means every link is zero; setting it to 1 avoids dividing by zero and
        ' leaves every width 0, which the condensed output then skips.
        If fMaxLink = 0 Then fMaxLink = 1

        FileOpen(iFile, sPajekFileName, OpenMode.Output)
        ' Str() puts a leading space before a non-negative number, giving a line such as
        ' "*Vertices 12".
        PrintLine(iFile, "*Vertices" & Str(iSites))
        For k = 1 To iSites
            ' When no site has a positive size, e.g. only link queries were loaded, vertices are
            ' written without x_fact/y_fact, so Pajek falls back to its default size.
            If fMaxSite > 0 Then
                If bLogFile = True Then
                    ' Log example: sizes 9 and 99 give ln 10 = 2.30 and ln 100 = 4.61; with 99 the
                    ' largest, the first vertex gets 2.30/4.61*10 = 5.0.
                    PrintLine(iFile, Str(k) + " """ + sSiteLabels(k) + """ ellipse ic red x_fact " & Format(((Math.Log(1 + Math.Abs(iSiteSize(k))) / fMaxSite) * igMaxPajekVertexSize), "0.0") & " y_fact " & Format(((Math.Log(1 + Math.Abs(iSiteSize(k))) / fMaxSite) * igMaxPajekVertexSize), "0.0"))
                Else
                    ' Linear example: a site of 30 beside a largest of 120 gets 30/120*10 = 2.5.
                    ' Only the log path takes absolute values.
                    PrintLine(iFile, Str(k) + " """ + sSiteLabels(k) + """ ellipse ic red x_fact " & Format(((iSiteSize(k) / fMaxSite) * igMaxPajekVertexSize), "0.0") & " y_fact " & Format(((iSiteSize(k) / fMaxSite) * igMaxPajekVertexSize), "0.0"))
                End If
            Else
                PrintLine(iFile, Str(k) + " """ + sSiteLabels(k) + """ ellipse ic red")
            End If
        Next

        ' Condensed output writes only non-zero cells as "from to value" lines; the other branch
        ' writes the complete n by n grid.
        If bCondensedMatrix = True Then
            ' Output address links in matrix format
            Select Case sMatrixType
                ' Co-link matrices are symmetric, so they are written as undirected edges; each
                ' pair still appears twice, as (k,j) and (j,k), because the loop covers the whole
                ' matrix.
                Case "coinlinks", "cooutlinks", "colinks", "comention"
                    PrintLine(iFile, "*Edges")
                Case "links"
                    PrintLine(iFile, "*Arcs")
                ' For "none", and any type not listed, no section header is written, yet the link
                ' lines below are still printed.
                Case "none"
            End Select
            For k = 1 To iSites
                For j = 1 To iSites
                    If iLinkCount(k, j) <> 0 Then
                        If bLogFile = True Then
                            ' x = log(1+|Lij|)/max(Lij)*lambda_link
                            x = ((Math.Log(1 + Math.Abs(iLinkCount(k, j))) / fMaxLink) * igMaxPajekArrowWidth)
                        Else
                            ' x = Lij/max(Lij)*lambda_link
                            x = ((iLinkCount(k, j) / fMaxLink) * igMaxPajekArrowWidth)
                        End If
                        ' Actual numbers bypass scaling and only positive counts are written; the
                        ' scaled x computed just above is not used in this branch.
                        If bUseActualNumbers = True Then
                            If iLinkCount(k, j) > 0 Then
                                PrintLine(iFile, Str(k) + " " + Format(j, "") + " " + Format(iLinkCount(k, j), "0") + " c Black")
                            End If
                        Else
                            ' Scaled links under 0.05 would print as 0.0, so they are dropped:
                            ' with a largest link of 1000, a link of 4 gives 0.04 and is omitted,
                            ' while 5 gives 0.05 and is kept.
                            If x >= 0.05 Then PrintLine(iFile, Str(k) + " " + Format(j, "") + " " + Format(x, "0.0") + " c Black")
                        End If
                    End If
                Next
            Next
        Else
            ' Output in matrix form.
            PrintLine(iFile, "*Matrix")
            ' The grid includes zeros, so there are iSites rows of iSites values each; here log
            ' scaling takes precedence over actual numbers.
            For k = 1 To iSites
                For j = 1 To iSites
                    If bLogFile Then
                        Print(iFile, " " + Format((Math.Log(1 + Math.Abs(iLinkCount(k, j))) / fMaxLink) * igMaxPajekArrowWidth, "0.0"))
                    Else
                        If bUseActualNumbers = True Then
                            Print(iFile, " " + Format(iLinkCount(k, j), "0"))
                        Else
                            Print(iFile, " " + Format((iLinkCount(k, j) / fMaxLink) * igMaxPajekArrowWidth, "0.0"))
                        End If
                    End If
                Next j
                ' Ends the row, because Print writes values without a line break.
                PrintLine(iFile)
            Next
        End If

        FileClose(iFile)
    End Sub

    ' find the max entry in a vector
    Public Function f_MaxEntryInVector(ByRef iSiteSize() As Integer, ByVal iSites As Integer, ByVal bLogFile As Boolean) As Single
        ' The loop variable is a Single, so it is converted to an integer index on each access;
        ' counts up to iSites stay exact.
        Dim x As Single
        ' Starts at 0, so an empty vector, or one with no positive entry, returns 0, which
        ' SaveMatrixToPajekFile2 treats as "no sizes".
        Dim fMaxEntry As Single
        For x = 1 To iSites
            If bLogFile = True Then
                ' Log mode compares absolute values while linear mode compares signed values, so a
                ' strongly negative size raises only the log maximum.
                If Math.Log(1 + Math.Abs(iSiteSize(x))) > fMaxEntry Then
                    fMaxEntry = Math.Log(1 + Math.Abs(iSiteSize(x)))
                End If
            Else
                If iSiteSize(x) > fMaxEntry Then
                    fMaxEntry = iSiteSize(x)
                End If
            End If
        Next x
        Return fMaxEntry
    End Function
    ' find the max entry in a matrix
    Public Function f_MaxEntryInMatrix(ByRef iMatrix(,) As Integer, ByVal iDimension As Integer, ByVal bLogFile As Boolean) As Single
        ' Scans the iDimension by iDimension block from index 1. Linear mode also takes absolute
        ' values, so a matrix with only negative entries still yields a positive maximum; an
        ' all-zero matrix or a dimension of 0 returns 0.
        Dim x As Integer
        Dim y As Integer
        Dim fMaxEntry As Single
        For x = 1 To iDimension
            For y = 1 To iDimension
                If bLogFile = True Then
                    If Math.Log(1 + Math.Abs(iMatrix(x, y))) > fMaxEntry Then
                        fMaxEntry = Math.Log(1 + Math.Abs(iMatrix(x, y)))
                    End If
                Else
                    If Math.Abs(iMatrix(x, y)) > fMaxEntry Then
                        fMaxEntry = Math.Abs(iMatrix(x, y))
                    End If
                End If
            Next y
        Next x
        Return fMaxEntry
    End Function
    ''' <summary>
    ''' Double version used for real-valued matrices; it follows the same rules as the Integer
    ''' version and also returns 0 for an all-zero matrix.
    ''' </summary>
    Public Function f_MaxEntryInMatrix(ByRef fMatrix(,) As Double, ByVal iDimension As Integer, ByVal bLogFile As Boolean) As Double
        Dim x As Integer
        Dim y As Integer
        Dim fMaxEntry As Double
        For x = 1 To iDimension
            For y = 1 To iDimension
                If bLogFile = True Then
                    If Math.Log(1 + Math.Abs(fMatrix(x, y))) > fMaxEntry Then fMaxEntry = Math.Log(1 + Math.Abs(fMatrix(x, y)))
                Else
                    If Math.Abs(fMatrix(x, y)) > fMaxEntry Then fMaxEntry = Math.Abs(fMatrix(x, y))
                End If
            Next y
        Next x
        Return fMaxEntry
    End Function

    ' A matrix file consists of
    '     a string matrix type can be "sites", "coinlinks", "cooutlinks", "links" or "comention" etc...
    '     a first row containing column labels
    '     subsequent rows each with a label in the first entry and subsequent entries being valued based on the column values.

    ' A file of this type consists of a label then entries.
    ' e.g.
    ' <gap>    a   b   c
    ' a        4   5   6
    ' b        3   2   1
    ' c        1   2   3
    Public Sub LoadMatrixFromMatrixFile(ByRef sMatrixFile As String, ByRef sColLabels() As String, ByRef fMatrix(,) As Double, ByRef iColCount As Integer)
        ' Reads a square labelled matrix in the format SaveMatrixToMatrixFile writes. The size is
        ' inferred from the line count, not from the header width.
        Dim sIn As String
        Dim iRow As Integer
        Dim x As Integer
        Dim s() As String
        ' The header line is excluded, so a header plus three data rows gives iColCount 3; a file
        ' with fewer than two lines returns 0 and leaves the arrays untouched.
        iColCount = i_CountLinesInFile(sMatrixFile, False) - 1
        If iColCount < 1 Then
            iColCount = 0
            Exit Sub
        Else
            ' ReDim discards any earlier contents; the arrays run from 0 to iColCount, and index 0
            ' is not filled.
            ReDim fMatrix(iColCount, iColCount)
            ReDim sColLabels(iColCount)
        End If

        ' load header line with column labels
        Dim objReader As System.IO.StreamReader
        objReader = New System.IO.StreamReader(sMatrixFile)

        Try
            sIn = objReader.ReadLine
            ' s(0) is the empty corner cell, so labels start at s(1) and land at sColLabels(1),
            ' matching the 1-based matrix columns.
            s = sIn.Split(vbTab)
            For x = 1 To UBound(s)
                sColLabels(x) = s(x)
            Next


            ' load data
            sIn = objReader.ReadLine
            Do Until sIn Is Nothing
                ' Blank lines are skipped without advancing iRow. Row labels in s(0) are ignored,
                ' so rows are placed by their order in the file, not by name.
                If sIn <> "" Then
                    iRow += 1
                    s = sIn.Split(vbTab)
                    For x = 1 To UBound(s)
                        ' Val reads the leading number and returns 0 for text, so a non-numeric
                        ' cell loads as 0 instead of failing.
                        fMatrix(iRow, x) = Val(s(x))
                    Next
                End If
                sIn = objReader.ReadLine
            Loop

        Finally
            ' Finally closes the reader even when a row longer than the matrix raises an index
            ' exception.
            objReader.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Integer twin of the loader above. Val's Double result is converted on assignment, so
    ''' fractional cells are rounded to whole numbers.
    ''' </summary>
    Public Sub LoadMatrixFromMatrixFile(ByRef sMatrixFile As String, ByRef sColLabels() As String, ByRef iMatrix(,) As Integer, ByRef iColCount As Integer)
        Dim sIn As String
        Dim iRow As Integer
        Dim x As Integer
        Dim s() As String
        iColCount = i_CountLinesInFile(sMatrixFile, False) - 1
        If iColCount < 1 Then
            iColCount = 0
            Exit Sub
        Else
            ReDim iMatrix(iColCount, iColCount)
            ReDim sColLabels(iColCount)
        End If

        ' load header line with column labels
        Dim objReader As System.IO.StreamReader
        objReader = New System.IO.StreamReader(sMatrixFile)

        Try
            sIn = objReader.ReadLine
            s = sIn.Split(vbTab)
            For x = 1 To UBound(s)
                sColLabels(x) = s(x)
            Next


            ' load data
            sIn = objReader.ReadLine
            Do Until sIn Is Nothing
                If sIn <> "" Then
                    iRow += 1
                    s = sIn.Split(vbTab)
                    For x = 1 To UBound(s)
                        iMatrix(iRow, x) = Val(s(x))
                    Next
                End If
                sIn = objReader.ReadLine
            Loop

        Finally
            objReader.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the tab-separated layout that LoadMatrixFromMatrixFile reads: a header row of labels,
    ''' then one labelled row per label. Values are fixed to three decimals, so a reload loses
    ''' precision below 0.001.
    ''' </summary>
    Public Sub SaveMatrixToMatrixFile(ByRef sColLabels() As String, ByRef fMatrix(,) As Double, ByRef iColCount As Integer, ByRef sMatrixFile As String)
        Dim i As Integer
        Dim j As Integer

        ' save header line with column labels
        Dim objWriter As System.IO.StreamWriter
        objWriter = New System.IO.StreamWriter(sMatrixFile)

        For j = 1 To iColCount
            ' A tab before each label leaves the first header cell empty, which keeps the header
            ' columns aligned with the data rows below.
            objWriter.Write(vbTab & sColLabels(j))
        Next
        objWriter.WriteLine()

        ' load data
        For i = 1 To iColCount
            objWriter.Write(sColLabels(i))
            For j = 1 To iColCount
                objWriter.Write(vbTab & Format(fMatrix(i, j), "0.000"))
            Next
            objWriter.WriteLine()
        Next

        ' The writer is closed only when the routine completes normally.
        objWriter.Close()
    End Sub

    ''' <summary>
    ''' Integer version; values are written in default integer form without decimals.
    ''' </summary>
    Public Sub SaveMatrixToMatrixFile(ByRef sColLabels() As String, ByRef iMatrix(,) As Integer, ByRef iColCount As Integer, ByRef sMatrixFile As String)
        Dim i As Integer
        Dim j As Integer

        ' save header line with column labels
        Dim objWriter As System.IO.StreamWriter
        objWriter = New System.IO.StreamWriter(sMatrixFile)

        For j = 1 To iColCount
            objWriter.Write(vbTab & sColLabels(j))
        Next
        objWriter.WriteLine()

        ' load data
        For i = 1 To iColCount
            objWriter.Write(sColLabels(i))
            For j = 1 To iColCount
                objWriter.Write(vbTab & iMatrix(i, j))
            Next
            objWriter.WriteLine()
        Next

        objWriter.Close()
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Jaccard Distance Calculations
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub CalculateJaccardSimilarityFromOverlapMatrix(ByRef fOverlapMatrix(,) As Double, ByRef iColCount As Integer, ByRef fJaccardMatrix(,) As Double)
        ' calculate the jaccard distance matrix
        If iColCount < 0 Then Exit Sub
        ' Fills a symmetric Jaccard similarity matrix from an overlap matrix whose diagonal holds
        ' each set's size. The result is always resized and overwritten; only the upper triangle
        ' is computed and then mirrored.
        ReDim fJaccardMatrix(iColCount, iColCount)

        Dim i As Integer
        Dim j As Integer
        Dim x As Double
        For i = 1 To iColCount
            ' A set compared with itself has similarity 1, whatever its size.
            fJaccardMatrix(i, i) = 1
            For j = i + 1 To iColCount
                ' Note that the diagonal elements of fOverlapMatrix gives |A| and |B| (i.e. because A overlap A = A)
                x = fOverlapMatrix(i, i) + fOverlapMatrix(j, j) - fOverlapMatrix(i, j)
                ' Example: |A| = 10, |B| = 6 and an overlap of 4 give 4/(10+6-4) = 0.333.
                If x > 0 Then
                    ' note that division by zero must be avoided
                    fJaccardMatrix(i, j) = fOverlapMatrix(i, j) / x
                Else
                    ' When both sets are empty x is 0, so the similarity is set to 0 instead of
                    ' dividing by zero.
                    fJaccardMatrix(i, j) = 0
                End If
                ' Mirroring keeps the matrix symmetric, and the distance routine converts every
                ' cell, both triangles included.
                fJaccardMatrix(j, i) = fJaccardMatrix(i, j)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Distance is 1 minus similarity, so the diagonal becomes 0 and the example above gives 0.667.
    ''' It depends on the similarity routine having resized fJaccardMatrix first.
    ''' </summary>
    Public Sub CalculateJaccardDistanceFromOverlapMatrix(ByRef fOverlapMatrix(,) As Double, ByRef iColCount As Integer, ByRef fJaccardMatrix(,) As Double)
        Dim i As Integer
        Dim j As Integer
        CalculateJaccardSimilarityFromOverlapMatrix(fOverlapMatrix, iColCount, fJaccardMatrix)
        ' The exit comes after the similarity call, so even a zero count leaves fJaccardMatrix
        ' resized to 1 by 1.
        If iColCount < 1 Then Exit Sub
        For i = 1 To iColCount
            For j = 1 To iColCount
                fJaccardMatrix(i, j) = 1 - fJaccardMatrix(i, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the site arrays from a long results file, where each line holds a count in column 0
    ''' and a query in column 1. The matrix type is chosen afterwards from the kinds of query seen.
    ''' </summary>
    Public Sub LoadMatrixFromLongResultsFile(ByRef sLongResultsFile As String, ByRef sMatrixType As String, ByRef sSiteLabels() As String, ByRef iSiteLabelsLessPtr() As Integer, ByRef iSiteLabelsMorePtr() As Integer, ByRef iSiteSize() As Integer, ByRef iSiteInlinks() As Integer, ByRef iSiteOutlinks() As Integer, ByRef iLinkCount(,) As Integer, ByRef iSites As Integer, ByRef iMaxSites As Integer)
        Dim s() As String
        Dim iFile As Integer
        Dim sTextLine As String
        Dim sFrom As String
        Dim sTo As String
        Dim iSearchType As Integer
        Dim iSearchResults(10) As Integer

        ' Load long results file
        iFile = FreeFile()
        ' Initial capacity is 1000 sites; AddDataToMatrixAndLabels doubles it as labels are added,
        ' which is why iMaxSites is passed back by reference.
        iMaxSites = 1000
        ReDim sSiteLabels(iMaxSites)
        ReDim iSiteLabelsLessPtr(iMaxSites)
        ReDim iSiteLabelsMorePtr(iMaxSites)
        ReDim iSiteSize(iMaxSites)
        ReDim iSiteInlinks(iMaxSites)
        ReDim iSiteOutlinks(iMaxSites)
        ' A 1001 by 1001 Integer matrix, about four megabytes, is allocated before any line is
        ' read.
        ReDim iLinkCount(iMaxSites, iMaxSites)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Phase 1: Load results into arrays
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        FileOpen(iFile, sLongResultsFile, OpenMode.Input)
        Do Until EOF(iFile)
            sTextLine = LineInput(iFile)
            If sTextLine <> "" Then
                s = Split(sTextLine, vbTab)
                ' Lines with only one column have no query to classify and are skipped.
                If UBound(s) > 0 Then ' link column only exists for colinks and cositelinks
                    ' The reset is needed because IdentifySearchType leaves the type unchanged
                    ' when nothing matches. Without it, an unmatched query would inherit the
                    ' previous line's type and store its value against the previous line's sFrom
                    ' and sTo.
                    iSearchType = SEARCH_OTHER
                    IdentifySearchType(s(1), iSearchType, sFrom, sTo)
                    iSearchResults(iSearchType) += 1
                    ' Val(s(0)) is converted to Integer on the call, so a count beyond Integer
                    ' range throws here.
                    AddDataToMatrixAndLabels(iSearchType, sFrom, sTo, Val(s(0)), sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSiteSize, iSiteInlinks, iSiteOutlinks, iLinkCount, iSites, iMaxSites)
                End If
            End If
        Loop
        FileClose(iFile)

        ' Precedence: any co-inlink query makes the whole file coinlinks, otherwise any co-outlink
        ' query, otherwise any direct link; inlink and site-size queries alone give "none".
        If iSearchResults(SEARCH_COINLINKS) > 0 Then
            sMatrixType = "coinlinks"
        Else
            If iSearchResults(SEARCH_COUTLINKS) > 0 Then
                sMatrixType = "cooutlinks"
            Else
                If iSearchResults(SEARCH_LINK) > 0 Then
                    sMatrixType = "links"
                Else
                    sMatrixType = "none"
                End If
            End If
        End If

    End Sub

    ' Load from the short results file.
    Public Sub LoadMatrixFromShortResultsFile(ByRef sShortResultsFile As String, ByRef bUseHitCountEstimate As Boolean, ByRef sMatrixType As String, ByRef sSiteLabels() As String, ByRef iSiteLabelsLessPtr() As Integer, ByRef iSiteLabelsMorePtr() As Integer, ByRef iSiteSize() As Integer, ByRef iSiteInlinks() As Integer, ByRef iSiteOutlinks() As Integer, ByRef iLinkCount(,) As Integer, ByRef iSites As Integer, ByRef iMaxSites As Integer)
        ' Same as the long-file loader, except that a line needs at least three columns and the
        ' stored value comes from column 0 or column 2.
        Dim s() As String
        Dim iFile As Integer
        Dim sTextLine As String
        Dim sFrom As String
        Dim sTo As String
        Dim iSearchType As Integer
        Dim iSearchResults(10) As Integer
        Dim iSearchResult As Integer

        ' Load short results file
        iFile = FreeFile()
        iMaxSites = 1000
        ReDim sSiteLabels(iMaxSites)
        ReDim iSiteLabelsLessPtr(iMaxSites)
        ReDim iSiteLabelsMorePtr(iMaxSites)
        ReDim iSiteSize(iMaxSites)
        ReDim iSiteInlinks(iMaxSites)
        ReDim iSiteOutlinks(iMaxSites)
        ReDim iLinkCount(iMaxSites, iMaxSites)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Phase 1: Load results into arrays
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        FileOpen(iFile, sShortResultsFile, OpenMode.Input)
        Do Until EOF(iFile)
            sTextLine = LineInput(iFile)
            If sTextLine <> "" Then
                s = Split(sTextLine, vbTab)
                If UBound(s) > 1 Then ' link parameter column only exists for colinks and cositelinks
                    iSearchType = SEARCH_OTHER
                    IdentifySearchType(s(1), iSearchType, sFrom, sTo)
                    iSearchResults(iSearchType) += 1
                    ' The query is always column 1; column 0 is used when bUseHitCountEstimate is
                    ' set, and column 2 otherwise.
                    If bUseHitCountEstimate Then
                        iSearchResult = Val(s(0))
                    Else
                        iSearchResult = Val(s(2))
                    End If
                    AddDataToMatrixAndLabels(iSearchType, sFrom, sTo, iSearchResult, sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSiteSize, iSiteInlinks, iSiteOutlinks, iLinkCount, iSites, iMaxSites)
                End If
            End If
        Loop
        FileClose(iFile)

        If iSearchResults(SEARCH_COINLINKS) > 0 Then
            sMatrixType = "coinlinks"
        Else
            If iSearchResults(SEARCH_COUTLINKS) > 0 Then
                sMatrixType = "cooutlinks"
            Else
                If iSearchResults(SEARCH_LINK) > 0 Then
                    sMatrixType = "links"
                Else
                    sMatrixType = "none"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores one classified result: it finds or adds the site labels named by sFrom and sTo, then
    ''' writes the value into the size, inlink or link arrays. Values are assigned, not added, so a
    ''' repeated query keeps the last value read.
    ''' </summary>
    Public Sub AddDataToMatrixAndLabels(ByVal iSearchType As Integer, ByVal sFrom As String, ByVal sTo As String, ByVal iSearchResult As Integer, ByRef sSiteLabels() As String, ByRef iSiteLabelsLessPtr() As Integer, ByRef iSiteLabelsMorePtr() As Integer, ByRef iSiteSize() As Integer, ByRef iSiteInlinks() As Integer, ByRef iSiteOutlinks() As Integer, ByRef iLinkCount(,) As Integer, ByRef iSites As Integer, ByRef iMaxSites As Integer)
        Dim iFrom As Integer
        Dim iTo As Integer
        '''''''''''''''''''''''''''''''''''
        ' Dynamic Allocation.
        If iSites >= (iMaxSites - 1) Then
            ' Growth is checked before the lookups because one call can add up to two labels. At
            ' iMaxSites - 2 sites, two additions reach iMaxSites, which is still a valid index;
            ' from iMaxSites - 1 the arrays double first, e.g. 999 of 1000 grows to 2000.
            iMaxSites = iMaxSites * 2
            ReDim Preserve sSiteLabels(iMaxSites)
            ReDim Preserve iSiteLabelsLessPtr(iMaxSites)
            ReDim Preserve iSiteLabelsMorePtr(iMaxSites)
            ReDim Preserve iSiteSize(iMaxSites)
            ReDim Preserve iSiteInlinks(iMaxSites)
            ReDim Preserve iSiteOutlinks(iMaxSites)
            ' A two dimensional array can only be enlarged by copying it.
            Dim iNewLinkCount(iMaxSites, iMaxSites) As Integer
            ' Copies every old cell, row and column 0 included, to the same position in the larger
            ' matrix; when iLinkCount is Nothing, the new zeroed matrix is used as it is.
            If Not iLinkCount Is Nothing Then
                For iFrom = 0 To UBound(iLinkCount, 1)
                    For iTo = 0 To UBound(iLinkCount, 2)
                        iNewLinkCount(iFrom, iTo) = iLinkCount(iFrom, iTo)
                    Next
                Next
            End If
            iLinkCount = iNewLinkCount
        End If
        '''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''
        Select Case iSearchType
            ' An inlink result records a total for the target site only; sFrom plays no part.
            Case SEARCH_INLINKS
                iTo = i_GetTriePositionForString(sTo, sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSites, False)
                iSiteInlinks(iTo) = iSearchResult
                ' A label slot that is still empty after the lookup is given the site name, so it
                ' can appear in the Pajek vertex list.
                If sSiteLabels(iTo) = "" Then sSiteLabels(iTo) = sTo
            Case SEARCH_COINLINKS, SEARCH_COUTLINKS, SEARCH_LINK
                iTo = i_GetTriePositionForString(sTo, sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSites, False)
                iFrom = i_GetTriePositionForString(sFrom, sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSites, False)
                iLinkCount(iFrom, iTo) = iSearchResult
                If sSiteLabels(iTo) = "" Then sSiteLabels(iTo) = sTo
                If sSiteLabels(iFrom) = "" Then sSiteLabels(iFrom) = sFrom
                ' The test reads as (iSearchType = SEARCH_LINK) = False. Co-inlink and co-outlink
                ' values are therefore mirrored into (to, from), making the matrix symmetric,
                ' while a direct link stays one-way from sFrom to sTo.
                If iSearchType = SEARCH_LINK = False Then iLinkCount(iTo, iFrom) = iSearchResult
            Case SEARCH_SITESIZE
                iFrom = i_GetTriePositionForString(sFrom, sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSites, False)
                ' A site-size query stores its count against sFrom, which IdentifySearchType fills
                ' from the site: operator.
                iSiteSize(iFrom) = iSearchResult
                If sSiteLabels(iFrom) = "" Then sSiteLabels(iFrom) = sFrom
        End Select
    End Sub

    ''' <summary>
    ''' Parses one query string into a search-type code and the site names it involves. sFrom and
    ''' sTo are written only for the fields the matched pattern uses, so stale values from earlier
    ''' calls can remain in the others.
    ''' </summary>
    Private Sub IdentifySearchType(ByVal sQuery As String, ByRef iSearchType As Integer, ByRef sFrom As String, ByRef sTo As String)
        ' Classifies a query by counting its operators. -site values go to sOther, site to
        ' sOutlink, link and linkdomain to sInlink, and linkfromdomain to sLinkFromDomain. For
        ' example, "linkdomain:A linkdomain:B -site:A -site:B" is a co-inlink search with sTo A
        ' and sFrom B. A query that matches no pattern leaves iSearchType, sFrom and sTo as they
        ' were.
        Dim iLinkFromDomainCount As Integer
        Dim iOtherCount As Integer
        Dim iSiteCount As Integer
        Dim iLinkOrLinkDomainCount As Integer
        Dim s() As String
        Dim sLinkFromDomain(10) As String
        Dim sOutlink(10) As String
        Dim sInlink(10) As String
        Dim sOther(10) As String
        Dim sSplitParam() As String
        ' trim the conditions part of a query off xx remove [ ... ]
        If sQuery.IndexOf("[") > 0 Then sQuery = sQuery.Substring(0, sQuery.IndexOf("["))
        ' At this point any text from a "[" after the first character has been cut, e.g.
        ' "site:a.org [x]" becomes "site:a.org "; an empty query skips parsing and ends in the
        ' no-match branch.
        If sQuery <> "" Then
            ' Operators are separated by single spaces; tokens without a colon, such as plain
            ' words, are ignored.
            s = Split(sQuery, " ")
            Dim i As Integer
            Dim pos As Integer
            For i = 0 To UBound(s)
                pos = InStr(s(i), ":")
                If pos > 0 Then
                    sSplitParam = Split(s(i), ":")
                    If UBound(sSplitParam) > 0 Then
                        ' Trim removes slashes from both ends of the value, so "site:a.org/" and
                        ' "site:/a.org/" both give "a.org"; inner slashes are kept.
                        If sSplitParam(1).LastIndexOf("/") >= 0 Then sSplitParam(1) = sSplitParam(1).Trim("/")
                        Select Case sSplitParam(0)
                            Case "-site"
                                iOtherCount += 1
                                sOther(iOtherCount) = sSplitParam(1)
                            Case "site"
                                iSiteCount += 1
                                sOutlink(iSiteCount) = sSplitParam(1)
                            Case "linkdomain"
                                iLinkOrLinkDomainCount += 1
                                sInlink(iLinkOrLinkDomainCount) = sSplitParam(1)
                            Case "link"
                                iLinkOrLinkDomainCount += 1
                                If sSplitParam(1) = "http" Then ' This is a short link and should be disregarded.
                                    sInlink(iLinkOrLinkDomainCount) = sSplitParam(2).Substring(2)
                                Else
                                    sInlink(iLinkOrLinkDomainCount) = sSplitParam(1)
                                End If
                            Case "linkfromdomain"
                                iLinkFromDomainCount += 1
                                sLinkFromDomain(iLinkFromDomainCount) = sSplitParam(1)
                        End Select
                    End If
                End If
            Next
        End If

        ' Inlinks need at least one -site and exactly one link or linkdomain, e.g.
        ' "linkdomain:a.org -site:a.org" sets sTo to a.org.
        If iOtherCount >= 1 And iSiteCount = 0 And iLinkOrLinkDomainCount = 1 And iLinkFromDomainCount = 0 Then
            iSearchType = SEARCH_INLINKS
            sTo = sInlink(1)
        Else
            ' Because AddDataToMatrixAndLabels mirrors co-link values, the order of the two
            ' domains does not change the stored matrix.
            If iOtherCount = 2 And iSiteCount = 0 And iLinkOrLinkDomainCount = 2 And iLinkFromDomainCount = 0 Then
                iSearchType = SEARCH_COINLINKS
                sTo = sInlink(1)
                sFrom = sInlink(2)
            Else
                ' Co-outlinks have the same shape, with two linkfromdomain operators in place of
                ' two linkdomain ones.
                If iOtherCount = 2 And iSiteCount = 0 And iLinkOrLinkDomainCount = 0 And iLinkFromDomainCount = 2 Then
                    iSearchType = SEARCH_COUTLINKS
                    sTo = sLinkFromDomain(1)
                    sFrom = sLinkFromDomain(2)
                Else
                    ' A lone site: operator is a size query for that site.
                    If iOtherCount = 0 And iSiteCount = 1 And iLinkOrLinkDomainCount = 0 And iLinkFromDomainCount = 0 Then
                        iSearchType = SEARCH_SITESIZE
                        sFrom = sOutlink(1)
                    Else
                        ' One site: plus one link or linkdomain is a directed link from the site
                        ' to the linked domain, e.g. "site:a.org linkdomain:b.org" records a.org
                        ' to b.org.
                        If iOtherCount = 0 And iSiteCount = 1 And iLinkOrLinkDomainCount = 1 And iLinkFromDomainCount = 0 Then
                            iSearchType = SEARCH_LINK
                            sFrom = sOutlink(1)
                            sTo = sInlink(1)
                        Else
                            ' Unmatched queries are only written to the debug output; the caller
                            ' still tallies them under SEARCH_OTHER.
                            Debug.Write("Error finding command matching " & sQuery)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#Region "UnusedMatrixFunctions"


    ''' <summary>
    ''' Seeds the maximum with element 1 rather than 0, so an all-negative array returns its true
    ''' maximum; a total of 0 returns 0.
    ''' </summary>
    Public Function i_MaxArray(ByVal iArray() As Integer, ByVal iArrayTotal As Integer) As Integer
        Dim i As Integer
        Dim iMax As Integer
        If iArrayTotal = 0 Then Return 0
        iMax = iArray(1)
        For i = 2 To iArrayTotal
            If iArray(i) > iMax Then iMax = iArray(i)
        Next
        Return iMax
    End Function
    ''' <summary>
    ''' Same seeding over the square block from 1 to iArrayTotal, so negative matrices are handled
    ''' the same way.
    ''' </summary>
    Public Function i_MaxDoubleArray(ByVal iArray(,) As Integer, ByVal iArrayTotal As Integer) As Integer
        Dim x As Integer
        Dim y As Integer
        Dim iMax As Integer
        If iArrayTotal = 0 Then Return 0
        iMax = iArray(1, 1)
        For x = 1 To iArrayTotal
            For y = 1 To iArrayTotal
                If iArray(x, y) > iMax Then iMax = iArray(x, y)
            Next
        Next
        Return iMax
    End Function

#End Region

#Region "NetworksFromContext"
    '''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''
    ' input text file, 
    ' separate out column...
    ' if iCol = 0, whole file
    ' this is to extract a column from a file with multiple results columns.
    ' output is output as a tab separated file with three columns of data
    ' word 1 tab word 2 tab contents of column iCol in file.
    Public Sub ConvertColumnsToPajek(ByRef sSourceTextFileName As String, ByVal iCol As Integer, ByRef sTargetFileName As String)
        ' Reads a tab-separated file whose column 0 is the source and column 1 the target into a
        ' directed link matrix, takes each weight from the 1-based column iCol, and writes the
        ' result as a Pajek arc list.
        Dim sMatrixType As String
        Dim iSiteSize() As Integer
        Dim iLinkCount(,) As Integer
        Dim sSiteLabels() As String
        Dim iSites As Integer
        Dim iMaxSites As Integer
        Dim iSiteLabelsLessPtr() As Integer
        Dim iSiteLabelsMorePtr() As Integer

        ' Load Matrix
        LoadMatrixFromShortResultsFile(sSourceTextFileName, iCol, sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSiteSize, iLinkCount, iSites, iMaxSites)

        ' Save data
        sMatrixType = "links"
        ' No site sizes are loaded, so every size is zero and the vertices are written unsized.
        SaveMatrixToPajekFile2(sMatrixType, sSiteLabels, iSiteSize, iLinkCount, iSites, sTargetFileName)
    End Sub
    ''' <summary>
    ''' Loads one directed link per line through AddDataToMatrixAndLabels with SEARCH_LINK; it
    ''' allocates the label, trie and link arrays itself and returns the site count.
    ''' </summary>
    Public Sub LoadMatrixFromShortResultsFile(ByRef sSourceTextFileName As String, ByVal iCol As Integer, ByRef sSiteLabels() As String, ByRef iSiteLabelsLessPtr() As Integer, ByRef iSiteLabelsMorePtr() As Integer, ByRef iSiteSize() As Integer, ByRef iLinkCount(,) As Integer, ByRef iSites As Integer, ByRef iMaxSites As Integer)
        ' Load data
        Dim sResults As String
        Dim iFile As Integer
        Dim s() As String
        Dim iSiteInlinks() As Integer
        Dim iSiteOutlinks() As Integer

        iFile = FreeFile()
        ' Converts the 1-based column number to the zero-based index used with Split.
        iCol = iCol - 1
        iMaxSites = 1000
        ReDim sSiteLabels(iMaxSites)
        ReDim iSiteLabelsLessPtr(iMaxSites)
        ReDim iSiteLabelsMorePtr(iMaxSites)
        ReDim iSiteSize(iMaxSites)
        ReDim iLinkCount(iMaxSites, iMaxSites)

        FileOpen(iFile, sSourceTextFileName, OpenMode.Input)
        Do Until EOF(iFile)
            sResults = LineInput(iFile)
            If sResults <> "" Then
                s = Split(sResults, vbTab)
                ' Lines too short to hold the weight column are skipped. Each kept line is stored
                ' as a link from column 0 to column 1, and a repeated pair keeps its last value.
                If UBound(s) >= iCol Then
                    AddDataToMatrixAndLabels(SEARCH_LINK, s(0), s(1), Val(s(iCol)), sSiteLabels, iSiteLabelsLessPtr, iSiteLabelsMorePtr, iSiteSize, iSiteInlinks, iSiteOutlinks, iLinkCount, iSites, iMaxSites)
                End If
            End If
        Loop
        FileClose(iFile)
    End Sub


    ''' <summary>
    ''' Builds one vector per node over the distinct values of a connection column, then writes the
    ''' vectors and a node-by-node cosine similarity table. The file is read three times, for node
    ''' names, connection names and then counts, so both name lists are complete before iVectors is
    ''' sized.
    ''' </summary>
    Public Sub MakeCosineSimilarityMatrix(ByRef sInputColumnFile As String, ByVal iNodeColumn As Integer, ByVal iConnectionColumn As Integer, ByVal bIgnore1stRow As Boolean, ByVal bCol3IsWeights As Boolean, ByRef sOutputNetworkFile As String, ByRef frmForm As Form)
        Dim sNodeNames(1000) As String
        Dim iNodeNamesLessPtr(1000) As Integer
        Dim iNodeNamesMorePtr(1000) As Integer
        Dim iNodeCount As Integer
        Dim iMaxNode As Integer
        Dim sAttributeNames(1000) As String
        Dim iAttributesLessPtr(1000) As Integer
        Dim iAttributesMorePtr(1000) As Integer
        Dim iAttributeCount As Integer
        Dim iMaxAttribute As Integer


        ' Load node names array from node column
        iMaxNode = 1000
        ' BuildLinkedListFromCol doubles the arrays when they are full, so iMaxNode and
        ' iMaxAttribute must start equal to their upper bound of 1000.
        BuildLinkedListFromCol(sInputColumnFile, iNodeColumn, bIgnore1stRow, sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iMaxNode)

        ' Load attribute names array from connection column.
        iMaxAttribute = 1000
        BuildLinkedListFromCol(sInputColumnFile, iConnectionColumn, bIgnore1stRow, sAttributeNames, iAttributesLessPtr, iAttributesMorePtr, iAttributeCount, iMaxAttribute)

        ' Build weight vectors for each site.
        Dim objReader As System.IO.StreamReader
        Dim sIn As String
        Dim s() As String
        Dim iWeightCol As Integer
        Dim iMaxCol As Integer
        Dim iNodePtr As Integer
        Dim iAttribPtr As Integer
        Dim iVectors(,) As Integer

        ' Create array of vectors for each site.
        objReader = New System.IO.StreamReader(sInputColumnFile)
        ' Columns arrive 1-based; when weights are used, the weight column is always the third
        ' one, index 2.
        iConnectionColumn = iConnectionColumn - 1
        iNodeColumn = iNodeColumn - 1
        iWeightCol = 2
        If bCol3IsWeights = False Then
            iWeightCol = -1
        End If

        ' A line must reach the highest column used, so with weights every line needs at least
        ' three cells.
        iMaxCol = Math.Max(iConnectionColumn, iNodeColumn)
        iMaxCol = Math.Max(iMaxCol, iWeightCol)
        ' Sized from the final counts, so every position returned by the lookups below fits.
        ReDim iVectors(iNodeCount, iAttributeCount)

        ' Skips the header in the same way as BuildLinkedListFromCol, so all three passes see the
        ' same data lines.
        sIn = objReader.ReadLine
        If Not sIn Is Nothing Then
            If bIgnore1stRow = True Then
                sIn = objReader.ReadLine
            End If
        End If
        Do Until sIn Is Nothing
            If sIn <> "" Then
                s = sIn.Split(vbTab)
                If UBound(s) >= iMaxCol Then
                    If s(iConnectionColumn) <> "" Then
                        If s(iNodeColumn) <> "" Then
                            ' Add to vectors
                            iNodePtr = i_GetTriePositionForString(s(iNodeColumn), sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, False)
                            iAttribPtr = i_GetTriePositionForString(s(iConnectionColumn), sAttributeNames, iAttributesLessPtr, iAttributesMorePtr, iAttributeCount, False)
                            If iWeightCol < 0 Then
                                ' Without weights each line adds 1, so a node paired three times
                                ' with the same attribute gets 3; with weights the third-column
                                ' values are summed.
                                iVectors(iNodePtr, iAttribPtr) += 1
                            Else
                                iVectors(iNodePtr, iAttribPtr) += Val(s(iWeightCol))
                            End If
                        End If
                    End If
                End If
            End If
            sIn = objReader.ReadLine
        Loop
        objReader.Close()

        ' Both outputs use the s_ChopFileNameExtension form of the requested name, with
        ' _vectors.txt and _.txt suffixes.
        SaveVectorsAndNames(sNodeNames, sAttributeNames, iVectors, iNodeCount, iAttributeCount, s_ChopFileNameExtension(sOutputNetworkFile) & "_vectors.txt")
        SaveCosineSimilarityMatrix(sNodeNames, iVectors, iNodeCount, iAttributeCount, s_ChopFileNameExtension(sOutputNetworkFile) & "_.txt")
    End Sub

    ' Save the vectors and the names of the nodes.
    Private Sub SaveVectorsAndNames(ByRef sNodeNames() As String, ByRef sAttribute() As String, ByRef iVectors(,) As Integer, ByVal iNodeCount As Integer, ByVal iAttributeCount As Integer, ByRef sOutputMatrix As String)
        ' Writes the vectors transposed, one row per attribute and one column per node, under a
        ' "Term" corner cell.
        Dim iNodes As Integer
        Dim iAttributes As Integer

        Dim objWriter As System.IO.StreamWriter
        objWriter = New System.IO.StreamWriter(sOutputMatrix)

        ' Print header
        objWriter.Write("Term")
        For iNodes = 1 To iNodeCount
            objWriter.Write(vbTab & sNodeNames(iNodes))
        Next iNodes
        objWriter.WriteLine()

        For iAttributes = 1 To iAttributeCount
            objWriter.Write(sAttribute(iAttributes))
            For iNodes = 1 To iNodeCount
                objWriter.Write(vbTab & iVectors(iNodes, iAttributes))
            Next iNodes
            objWriter.WriteLine()
        Next iAttributes
        objWriter.Close()
    End Sub
    ''' <summary>
    ''' Writes a symmetric n by n table with node names as row and column labels. Each cell
    ''' recomputes the cosine, so the work grows as nodes squared times attributes.
    ''' </summary>
    Private Sub SaveCosineSimilarityMatrix(ByRef sNodeNames() As String, ByRef iVectors(,) As Integer, ByVal iNodeCount As Integer, ByVal iAttributeCount As Integer, ByRef sOutputMatrix As String)
        Dim iNodes1 As Integer
        Dim iNodes2 As Integer

        Dim objWriter As System.IO.StreamWriter
        objWriter = New System.IO.StreamWriter(sOutputMatrix)

        ' Print header
        For iNodes1 = 1 To iNodeCount
            objWriter.Write(vbTab & sNodeNames(iNodes1))
        Next iNodes1
        objWriter.WriteLine()

        For iNodes1 = 1 To iNodeCount
            objWriter.Write(sNodeNames(iNodes1))
            For iNodes2 = 1 To iNodeCount
                ' Diagonal cells are 1.000 for a node with a non-zero vector and 0.000 for one
                ' with an empty vector.
                objWriter.Write(vbTab & Format(f_CosineSimilarity(iVectors, iNodes1, iNodes2, iAttributeCount), "0.000"))
            Next iNodes2
            objWriter.WriteLine()
        Next iNodes1
        objWriter.Close()

    End Sub
    ''' <summary>
    ''' Treats rows iCol1 and iCol2 of iVectors as vectors over attributes 1 to iVectorLen and
    ''' returns their dot product divided by the product of their lengths. Example: (1,2,0) and
    ''' (2,1,1) give 4/(sqrt 5 * sqrt 6) = 0.730.
    ''' </summary>
    Public Function f_CosineSimilarity(ByRef iVectors(,) As Integer, ByVal iCol1 As Integer, ByVal iCol2 As Integer, ByVal iVectorLen As Integer) As Double
        Dim fLen1 As Double
        Dim fLen2 As Double
        Dim fInnerProduct As Double
        Dim i As Integer

        For i = 1 To iVectorLen
            fLen1 = fLen1 + (iVectors(iCol1, i) ^ 2)
            fLen2 = fLen2 + (iVectors(iCol2, i) ^ 2)
            fInnerProduct = fInnerProduct + (iVectors(iCol1, i) * iVectors(iCol2, i))
        Next
        ' A zero vector has no direction, so its similarity with anything is returned as 0 instead
        ' of dividing by zero.
        If fLen1 <= 0 Or fLen2 <= 0 Then Return 0
        fLen1 = Math.Sqrt(fLen1)
        fLen2 = Math.Sqrt(fLen2)

        ' convert to cos distance
        Return fInnerProduct / (fLen1 * fLen2)
    End Function

    ''' <summary>
    ''' Adds each non-empty value of one column to a trie-indexed name list, growing the three
    ''' arrays together. Values already in the list are found by the lookup instead of being stored
    ''' again.
    ''' </summary>
    Private Sub BuildLinkedListFromCol(ByRef sInputColumnFile As String, ByVal iColumn As Integer, ByVal bIgnore1stRow As Boolean, ByRef sAttribute() As String, ByRef iAttributeLessPtr() As Integer, ByRef iAttributeMorePtr() As Integer, ByRef iAttributeCount As Integer, ByRef iMaxAttribute As Integer)
        Dim s() As String
        Dim sIn As String
        Dim objReader As System.IO.StreamReader

        iColumn = iColumn - 1
        objReader = New System.IO.StreamReader(sInputColumnFile)
        sIn = objReader.ReadLine
        If Not sIn Is Nothing Then
            If bIgnore1stRow = True Then
                sIn = objReader.ReadLine
            End If
        End If

        Do Until sIn Is Nothing
            If sIn <> "" Then
                s = sIn.Split(vbTab)
                If UBound(s) >= iColumn Then
                    If s(iColumn) <> "" Then
                        ' Checked before each lookup, because one lookup adds at most one name;
                        ' doubling when full always leaves a free slot, e.g. 1000 of 1000 grows to
                        ' 2000.
                        If iAttributeCount = iMaxAttribute Then
                            iMaxAttribute = iMaxAttribute * 2
                            ReDim Preserve sAttribute(iMaxAttribute)
                            ReDim Preserve iAttributeLessPtr(iMaxAttribute)
                            ReDim Preserve iAttributeMorePtr(iMaxAttribute)
                        End If
                        i_GetTriePositionForString(s(iColumn), sAttribute, iAttributeLessPtr, iAttributeMorePtr, iAttributeCount, False)
                    End If
                End If
            End If
            sIn = objReader.ReadLine
        Loop
        objReader.Close()
        ' Lets the form repaint between long passes over the file.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds a node network from two columns of a tab-separated file and writes it as Pajek.
    ''' Direct mode links each row's node to its connection; indirect mode links nodes that share a
    ''' connection value. A supplied user list both filters the names and provides node sizes and
    ''' colours.
    ''' </summary>
    Public Sub MakeNetworkFromTextColumns(ByRef sInputColumnFile As String, ByVal iNodeColumn As Integer, ByVal iConnectionColumn As Integer, ByVal bIgnore1stRow As Boolean, ByVal bDirectConnection As Boolean, ByVal bDirectLinksAreArrows As Boolean, ByVal bCol3IsWeights As Boolean, ByRef sOutputNetworkFile As String, ByRef frmForm As Form, Optional ByRef sUser() As String = Nothing, Optional ByRef iUserLessPtr() As Integer = Nothing, Optional ByRef iUserMorePtr() As Integer = Nothing, Optional ByRef iUserComments() As Integer = Nothing, Optional ByRef sUserColour() As String = Nothing, Optional ByRef sUserSubInfo() As String = Nothing, Optional ByVal iUserCount As Integer = 0)
        Dim sNodeNames(1000) As String
        Dim iNodeNamesLessPtr(1000) As Integer
        Dim iNodeNamesMorePtr(1000) As Integer
        Dim iNodeCount As Integer
        Dim iMaxNode As Integer
        Dim iMatrix(,) As Integer
        Dim iWeightCol As Integer

        ' Load node names array
        iMaxNode = 1000
        ' The form's title bar serves as a progress display, and DoEvents lets it repaint.
        frmForm.Text = "Loading names..."
        Application.DoEvents()
        ' Direct links need both columns in the node list, because connections are nodes too. With
        ' sUser set, only names found in that list are kept, and rows naming anyone else are
        ' dropped later when their lookups fail.
        If bDirectConnection = True Then
            ' For direct connection, need to get the connection column names.
            LoadNamesIntoArrayFromTextFile(sInputColumnFile, iNodeColumn, bIgnore1stRow, sUser, iUserLessPtr, iUserMorePtr, iUserCount _
                                           , sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iMaxNode)
            LoadNamesIntoArrayFromTextFile(sInputColumnFile, iConnectionColumn, bIgnore1stRow, sUser, iUserLessPtr, iUserMorePtr, iUserCount _
                                           , sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iMaxNode)
        Else
            ' For indirect connection is bipartite, only get the active node names.
            LoadNamesIntoArrayFromTextFile(sInputColumnFile, iNodeColumn, bIgnore1stRow, Nothing, Nothing, Nothing, 0 _
                                           , sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iMaxNode)
            ' These names are replaced during the indirect build, which rebuilds the node list
            ' from the node column alone.
            LoadNamesIntoArrayFromTextFile(sInputColumnFile, iConnectionColumn, bIgnore1stRow, Nothing, Nothing, Nothing, 0 _
                                           , sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iMaxNode)
        End If
        Try
            ' An n by n Integer matrix needs about 4n² bytes, e.g. 20,000 nodes need 1.6 GB, so an
            ' allocation failure is reported and the network abandoned.
            ReDim iMatrix(iNodeCount, iNodeCount)
        Catch ex As Exception
            MsgBox("Failed to create matrix of size " & iNodeCount & " x " & iNodeCount, MsgBoxStyle.Critical, ex.Message)
            Exit Sub
        End Try

        frmForm.Text = "Making matrix..."
        Application.DoEvents()
        If bCol3IsWeights = True Then
            ' Passed 1-based; the direct builder converts it to index 2.
            iWeightCol = 3
        Else
            iWeightCol = -1
        End If
        MakeNetworkMatrixFromTextFile(sInputColumnFile, iNodeColumn, iConnectionColumn, sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, bIgnore1stRow, bDirectConnection, iWeightCol, iMatrix)
        ' Save pajek file and convert into the pajek file.
        frmForm.Text = "Saving Pajek file"
        Application.DoEvents()
        ' From here bDirectConnection only means "write arcs": direct links drawn without arrows
        ' are written as edges.
        If bDirectConnection = True And bDirectLinksAreArrows = False Then bDirectConnection = False
        ' Node sizes come from iUserComments for names found in the user list, scaled so the
        ' largest is 10; without a list the vertices are unsized.
        If iUserCount > 0 Then
            Dim fNodeSize() As Single
            Dim sNodeColour() As String
            ReDim fNodeSize(iNodeCount)
            ReDim sNodeColour(iNodeCount)
            CalculateNodeSizes(sNodeNames, sUser, iUserLessPtr, iUserMorePtr, iUserComments, iUserCount, sUserColour, sUserSubInfo, iNodeCount, fNodeSize, sNodeColour)
            SaveMatrixToPajekFileGenericWithNodeInfo(bDirectConnection, sNodeNames, fNodeSize, sNodeColour, iNodeCount, iMatrix, sOutputNetworkFile)
        Else
            SaveMatrixToPajekFileGenericNoNodeSizes(bDirectConnection, sNodeNames, iNodeCount, iMatrix, sOutputNetworkFile)
        End If
    End Sub
    ''' <summary>
    ''' For each linked pair of nodes, writes their names, sInfoText and the parameter values they
    ''' share, each node's parameters coming from the column after the node column. The matrix
    ''' decides which pairs are linked; sorted index arrays then locate each node's parameters.
    ''' </summary>
    Public Sub MakeArrowInfoFromTextColumns(ByRef sInputColumnFile As String, ByRef sInfoText As String, ByVal iNodeColumn As Integer, ByVal iConnectionColumn As Integer, ByVal bIgnore1stRow As Boolean, ByVal bDirectConnection As Boolean, ByRef sOutputArrowInfoFile As String, ByRef frmForm As Form)
        Dim sNodeNames(1000) As String
        Dim iNodeNamesLessPtr(1000) As Integer
        Dim iNodeNamesMorePtr(1000) As Integer
        Dim iNodeCount As Integer
        Dim iMaxNode As Integer
        Dim iMatrix(,) As Integer

        Dim sParameterList(10000) As String
        Dim iParameterListNodeID(10000) As Integer
        Dim iParameterListCount As Integer
        Dim iMaxParameters As Integer

        ' Load node names array
        iMaxNode = 1000
        ' Must equal the initial upper bound of the parameter arrays, so that the loader's
        ' doubling keeps them in step.
        iMaxParameters = 10000
        frmForm.Text = "Loading names..."
        Application.DoEvents()
        LoadNamesIntoArrayFromTextFileAndLoadParameters(sInputColumnFile, iNodeColumn, iNodeColumn + 1, bIgnore1stRow, sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iMaxNode, sParameterList, iParameterListNodeID, iParameterListCount, iMaxParameters)
        ' Each added node also adds a parameter entry, so a non-zero node count guarantees a
        ' non-empty parameter list for the index steps below.
        If iNodeCount = 0 Then
            Exit Sub
        End If

        Try
            ReDim iMatrix(iNodeCount, iNodeCount)
        Catch ex As Exception
            MsgBox("Failed to create matrix of size " & iNodeCount & " x " & iNodeCount, MsgBoxStyle.Critical, ex.Message)
            Exit Sub
        End Try

        frmForm.Text = "Making matrix..."
        Application.DoEvents()
        ' Built without weights, so cells count rows (direct) or shared connection values
        ' (indirect).
        MakeNetworkMatrixFromTextFile(sInputColumnFile, iNodeColumn, iConnectionColumn, sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, bIgnore1stRow, bDirectConnection, -1, iMatrix)

        frmForm.Text = "Saving ArrowInfo file"
        Application.DoEvents()

        ' Create the index
        Dim iIndex() As Integer
        ReDim iIndex(iParameterListCount)
        Dim i As Integer
        Dim j As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        For i = 1 To iParameterListCount
            iIndex(i) = i
        Next
        ' Afterwards iIndex is read in sorted order while sParameterList and iParameterListNodeID
        ' keep their positions, so the two lists stay aligned.
        QuickSortStringsViaIndex(sParameterList, iIndex, 1, iParameterListCount)

        ' Blank out parameters that are not shared with a neighbouring entry by making the string empty
        For i = 2 To iParameterListCount - 2
            ' A value that differs from both sorted neighbours occurs once, so no other node can
            ' share it. Blanking it and moving it to node 0 keeps it out of every real node's
            ' range.
            If (sParameterList(iIndex(i)) <> sParameterList(iIndex(i - 1))) And (sParameterList(iIndex(i)) <> sParameterList(iIndex(i + 1))) Then
                sParameterList(iIndex(i)) = ""
                iParameterListNodeID(iIndex(i)) = 0
            End If
        Next

        ' Sort the node list into nodeID order;
        Dim iNodeIndex() As Integer
        Dim iNodeIDStart() As Integer
        Dim iNodeIDEnd() As Integer
        ReDim iNodeIndex(iParameterListCount)
        ReDim iNodeIDStart(iNodeCount)
        ReDim iNodeIDEnd(iNodeCount)
        For i = 1 To iParameterListCount
            iNodeIndex(i) = i
        Next
        ' Sorting by node ID makes each node's entries one contiguous run; blanked entries with ID
        ' 0 come first.
        QuickSortNumbersViaIndex(iParameterListNodeID, iNodeIndex, 1, iParameterListCount)

        ' Create an index of pointers from node ID parameters into the index table.
        For i = 1 To iNodeCount
            ' An end of -1 with the default start of 0 makes the per-node loop below run zero
            ' times for a node that has no entries.
            iNodeIDEnd(i) = -1
        Next
        ' Start and end hold positions in iNodeIndex; e.g. IDs sorted as 0,1,1,2 give node 1 the
        ' range 2 to 3 and node 2 the range 4 to 4.
        iNodeIDStart(iParameterListNodeID(iNodeIndex(1))) = 1
        For i = 2 To iParameterListCount
            If (iParameterListNodeID(iNodeIndex(i)) <> iParameterListNodeID(iNodeIndex(i - 1))) Then
                iNodeIDEnd(iParameterListNodeID(iNodeIndex(i - 1))) = (i - 1)
                iNodeIDStart(iParameterListNodeID(iNodeIndex(i))) = i
            End If
        Next
        iNodeIDEnd(iParameterListNodeID(iNodeIndex(iParameterListCount))) = iParameterListCount

        ' Create the file.
        ' This does not output the connection column at the moment.
        Dim objWriter As System.IO.StreamWriter
        objWriter = New System.IO.StreamWriter(sOutputArrowInfoFile)
        For i1 = 1 To iNodeCount
            For i2 = i1 + 1 To iNodeCount
                If i1 <> i2 Then
                    ' A link in either direction counts, and because i2 starts above i1, each
                    ' unordered pair is written once.
                    If (iMatrix(i1, i2) + iMatrix(i2, i1)) > 0 Then
                        ' Save the ij and ji links (i.e. because the network is undirected)
                        objWriter.Write(sNodeNames(i1) & vbTab & sNodeNames(i2) & vbTab & sInfoText)
                        ' Compares every entry of node i1 with every entry of node i2. A value
                        ' each node holds once is written once; repeated values are written once
                        ' per matching pair.
                        For i = iNodeIDStart(i1) To iNodeIDEnd(i1)
                            For j = iNodeIDStart(i2) To iNodeIDEnd(i2)
                                If sParameterList(iNodeIndex(i)) = sParameterList(iNodeIndex(j)) Then
                                    objWriter.Write(sParameterList(iNodeIndex(j)) & " ")
                                End If
                            Next
                        Next
                        objWriter.WriteLine()
                    End If
                End If
            Next
        Next
        objWriter.Close()
    End Sub

    ''' <summary>
    ''' Dumps the parameter list in the order given by iIndex, one value and node ID per line, for
    ''' inspecting the results of the sorts.
    ''' </summary>
    Private Sub TestPrintNodeListParameterList(ByRef iParameterListNodeID() As Integer, ByRef sParameterList() As String, ByRef iIndex() As Integer, ByRef iParameterListCount As Integer, ByRef sOutputFile As String)
        Dim objWriter As System.IO.StreamWriter
        Dim i As Integer
        objWriter = New System.IO.StreamWriter(sOutputFile)
        For i = 1 To iParameterListCount
            objWriter.WriteLine(sParameterList(iIndex(i)) & vbTab & iParameterListNodeID(iIndex(i)) & vbTab)
        Next
        objWriter.Close()
    End Sub


    ''' <summary>
    ''' Looks up each node in the supplied list with the final argument True, where 0 means not
    ''' found; matched nodes take the list's size, colour and sub-info. Sizes are then scaled so the
    ''' largest is 10, e.g. 5 and 20 become 2.5 and 10.
    ''' </summary>
    Private Sub CalculateNodeSizes(ByRef sNodeName() As String, ByRef sListName() As String, ByRef iListLessPtr() As Integer, ByRef iListMorePtr() As Integer, ByRef iListSize() As Integer, ByVal iListCount As Integer, ByRef sListColour() As String, ByRef sListSubinfo() As String, ByVal iNodeCount As Integer, ByRef fNodeSize() As Single, ByRef sNodeColour() As String)
        Dim iListIndex As Integer
        Dim fSizeValueMax As Single
        Dim i As Integer
        For i = 1 To iNodeCount
            iListIndex = i_GetTriePositionForString(sNodeName(i), sListName, iListLessPtr, iListMorePtr, iListCount, True)
            If iListIndex > 0 Then
                fNodeSize(i) = iListSize(iListIndex)
                If Not sNodeColour Is Nothing Then sNodeColour(i) = sListColour(iListIndex)
                If fSizeValueMax < fNodeSize(i) Then fSizeValueMax = fNodeSize(i)
                ' Prefixes the label with the sub-info and a tab. This changes sNodeName for the
                ' caller, so the Pajek labels written afterwards include the prefix.
                If Not sListSubinfo Is Nothing Then sNodeName(i) = sListSubinfo(iListIndex) & vbTab & sNodeName(i)
            End If
        Next
        ' If no matched node has a positive size, the sizes stay unscaled, and unmatched nodes
        ' keep 0.
        If fSizeValueMax > 0 Then
            For i = 1 To iNodeCount
                fNodeSize(i) = (fNodeSize(i) / fSizeValueMax) * 10
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads a labelled matrix file and writes it twice as a Pajek arc list: once scaled so the
    ''' strongest link is 10, and once with raw counts.
    ''' </summary>
    Public Sub ConvertMatrixToPajekNetwork(ByRef sInputFile As String, ByRef sNormalisedPajekFile As String, ByRef sRawPajekFile As String)
        Dim sColLabels() As String
        Dim iMatrix(,) As Integer
        Dim iColCount As Integer
        Dim iSiteSize() As Integer
        Dim iRow As Integer
        Dim iCol As Integer
        Dim sMatrixType As String
        LoadMatrixFromMatrixFile(sInputFile, sColLabels, iMatrix, iColCount)
        ReDim iSiteSize(iColCount)
        For iRow = 1 To iColCount
            For iCol = 1 To iColCount
                ' A node's size is its row total plus its column total; for [[0,3],[1,0]] both
                ' nodes get 4, and a diagonal value counts twice.
                iSiteSize(iRow) += iMatrix(iRow, iCol)
                iSiteSize(iCol) += iMatrix(iRow, iCol)
            Next
        Next
        sMatrixType = "links"
        SaveMatrixToPajekFile2(sMatrixType, sColLabels, iSiteSize, iMatrix, iColCount, sNormalisedPajekFile)
        sMatrixType = "links"
        ' Same type and sizes, but with log scaling off and actual numbers on, so the arcs carry
        ' the original counts.
        SaveMatrixToPajekFile2(sMatrixType, sColLabels, iSiteSize, iMatrix, iColCount, sRawPajekFile, False, True)
    End Sub
#End Region

    ''' <summary>
    ''' Opens the column file and hands the open reader to the direct or indirect builder, which
    ''' fills iMatrix and may change iNodeCount.
    ''' </summary>
    Private Sub MakeNetworkMatrixFromTextFile(ByRef sInputColumnFile As String, ByRef iNodeColumn As Integer, ByRef iConnectionColumn As Integer, ByRef sNodeNames() As String, ByRef iNodeNamesLessPtr() As Integer, ByRef iNodeNamesMorePtr() As Integer, ByRef iNodeCount As Integer, ByVal bIgnore1stRow As Boolean, ByVal bDirectConnection As Boolean, ByVal iWeightCol As Integer, ByRef iMatrix(,) As Integer)
        Dim objReader As System.IO.StreamReader
        Dim iLinesInFile As Integer
        Dim sIn As String

        Try
            iLinesInFile = i_CountLinesInFile(sInputColumnFile, False)
            ' An empty file yields a 1 by 1 matrix and zero nodes, so the writers produce an empty
            ' vertex list.
            If iLinesInFile = 0 Then
                ReDim iMatrix(1, 1)
                iNodeCount = 0
                Exit Sub
            End If
            objReader = New System.IO.StreamReader(sInputColumnFile)
        Catch ex As Exception
            MsgBox("Can't open " & sInputColumnFile, , ex.Message)
            Exit Sub
        End Try
        ' The header is consumed here, before the builder is chosen, because both builders read
        ' onward from the reader's current position.
        If bIgnore1stRow = True Then sIn = objReader.ReadLine

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' DirectConnection => Then ignore missing connections.
        ' IndirectConnection => Then keep unprocessed columns in memory.
        ' Bipartite Links => Indirect connection, except ignore unmatched connections.
        '                     (i.e. when connection being parsed does not have a sender)
        ' Undirected Network => Indirect connection and delete links below co-link level.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If bDirectConnection = True Then
            MakeNetworkMatrixFromTextFile_DirectLinks(objReader, iNodeColumn, iConnectionColumn, iWeightCol, sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iMatrix)
        Else
            MakeNetworkMatrixFromTextFile_IndirectLinks(objReader, iNodeColumn, iConnectionColumn, iWeightCol, sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, iLinesInFile, iMatrix)
            ' The indirect builder subtracted 1 from iWeightCol through its ByRef argument, so a
            ' requested third column arrives as 2 and triggers this notice, while "no weights"
            ' arrives as -2.
            If iWeightCol > 0 Then
                MsgBox("Weights ignored in network, sorry")
            End If
        End If
        objReader.Close()
    End Sub
    ''' <summary>
    ''' Adds one link per row, from the node-column name to the connection-column name. Both lookups
    ''' pass True, so rows naming anything not already in the list are dropped. Weights accumulate,
    ''' so duplicate rows sum.
    ''' </summary>
    Private Sub MakeNetworkMatrixFromTextFile_DirectLinks(ByRef srInput As System.IO.StreamReader, ByRef iNodeColumn As Integer, ByRef iConnectionColumn As Integer, ByRef iWeightCol As Integer, ByRef sNodeNames() As String, ByRef iNodeNamesLessPtr() As Integer, ByRef iNodeNamesMorePtr() As Integer, ByRef iNodeCount As Integer, ByRef iMatrix(,) As Integer)
        Dim sIn As String
        Dim s() As String
        Dim iRow As Integer
        Dim iCol As Integer
        Dim iWeightValue As Integer = 1 ' default

        ' Converting to zero-based indexes here also changes the caller's variables, because they
        ' are passed ByRef.
        iNodeColumn = iNodeColumn - 1
        iConnectionColumn = iConnectionColumn - 1
        iWeightCol = iWeightCol - 1

        sIn = srInput.ReadLine
        Do Until sIn Is Nothing
            If sIn <> "" Then
                s = sIn.Split(vbTab)
                If UBound(s) >= iConnectionColumn Then
                    iCol = i_GetTriePositionForString(s(iConnectionColumn), sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, True)
                    If iCol > 0 Then ' ignore unmatched connections for this system.
                        If UBound(s) >= iNodeColumn Then
                            iRow = i_GetTriePositionForString(s(iNodeColumn), sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, True)
                            If iRow > 0 Then
                                ' determine weight
                                iWeightValue = 1
                                ' A missing weight column, or a row too short to hold it, counts
                                ' as weight 1; "no weights" (-1) becomes -2 and never passes this
                                ' test.
                                If iWeightCol >= 0 And UBound(s) >= iWeightCol Then
                                    Try
                                        ' Val returns a Double; a value too large for Integer
                                        ' makes the assignment throw, and the Catch falls back to
                                        ' 1.
                                        iWeightValue = Val(s(iWeightCol))
                                    Catch ex As Exception
                                        iWeightValue = 1
                                    End Try
                                End If
                                iMatrix(iRow, iCol) += iWeightValue
                            End If
                        End If
                    End If
                End If
            End If
            sIn = srInput.ReadLine
        Loop
    End Sub
    ''' <summary>
    ''' Links every pair of nodes that appear with the same connection value. Rows are reduced to
    ''' (node ID, connection ID) pairs and sorted by connection ID, and each run of equal connection
    ''' IDs adds 1 to both cells of every pair in the run.
    ''' </summary>
    Private Sub MakeNetworkMatrixFromTextFile_IndirectLinks(ByRef srInput As System.IO.StreamReader, ByRef iNodeColumn As Integer, ByRef iConnectionColumn As Integer, ByRef iWeightCol As Integer, ByRef sNodeNames() As String, ByRef iNodeNamesLessPtr() As Integer, ByRef iNodeNamesMorePtr() As Integer, ByRef iNodeCount As Integer, ByRef iLinesInFile As Integer, ByRef iMatrix(,) As Integer)
        ' Make a network from node-connect file.
        Dim sIn As String
        Dim s() As String

        iNodeColumn = iNodeColumn - 1
        iConnectionColumn = iConnectionColumn - 1
        iWeightCol = iWeightCol - 1

        ' A file of one line or none has no pairs to link.
        If iLinesInFile <= 1 Then
            ReDim iMatrix(1, 1)
            iNodeCount = 0
        Else
            ' Load connection indirect array.
            Dim sConnection(iLinesInFile) As String
            ' Each line adds at most one name to each list, so a capacity equal to the line count
            ' never needs to grow.
            Dim iConnectionLessPtr(iLinesInFile) As Integer
            Dim iConnectionMorePtr(iLinesInFile) As Integer
            Dim iConnectionCount As Integer
            Dim iConnectionPtrArray(iLinesInFile) As Integer
            Dim iNodeIDArray(iLinesInFile) As Integer
            Dim iMaxArray As Integer




            ' Discards the names passed in and rebuilds the node list from the node column in file
            ' order; the caller's arrays and iNodeCount are replaced through ByRef.
            ReDim sNodeNames(iLinesInFile)
            ReDim iNodeNamesLessPtr(iLinesInFile)
            ReDim iNodeNamesMorePtr(iLinesInFile)

            ' Pass 1, load values
            sIn = srInput.ReadLine
            iNodeCount = 0
            Do Until sIn Is Nothing
                If sIn <> "" Then
                    s = sIn.Split(vbTab)
                    If UBound(s) >= iConnectionColumn And UBound(s) >= iNodeColumn Then
                        iMaxArray += 1
                        iNodeIDArray(iMaxArray) = i_GetTriePositionForString(s(iNodeColumn), sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, False)
                        iConnectionPtrArray(iMaxArray) = i_GetTriePositionForString(s(iConnectionColumn), sConnection, iConnectionLessPtr, iConnectionMorePtr, iConnectionCount, False)
                    End If
                End If
                sIn = srInput.ReadLine
            Loop

            ' Connection names are needed only to assign IDs, so they are released before the
            ' matrix is allocated.
            sConnection = Nothing
            iConnectionLessPtr = Nothing
            iConnectionMorePtr = Nothing

            Dim iIndex(iMaxArray) As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k1 As Integer
            Dim k2 As Integer
            For i = 1 To iMaxArray
                iIndex(i) = i
            Next
            ' After the sort, rows sharing a connection value are adjacent in iIndex order.
            QuickSortNumbersViaIndex(iConnectionPtrArray, iIndex, 1, iMaxArray)

            ReDim iMatrix(iNodeCount, iNodeCount)
            ' A single node has no other node to link with, so the zeroed matrix is returned as it
            ' is.
            If iNodeCount = 1 Then Exit Sub
            j = 1
            For i = 2 To iMaxArray
                ' j marks the start of the current run; when the ID changes, positions j to i-1
                ' make up a complete run.
                If iConnectionPtrArray(iIndex(i)) <> iConnectionPtrArray(iIndex(j)) Then
                    ' A run of one row shares its connection with no other row and adds nothing.
                    If (i - 1 - j) > 0 Then
                        For k1 = j To (i - 1)
                            For k2 = (k1 + 1) To (i - 1)
                                ' Example: rows (A,x), (B,x) and (C,x) form one run and add 1 to
                                ' AB, AC and BC in both directions; a node listed twice under x
                                ' adds to its own diagonal.
                                iMatrix(iNodeIDArray(iIndex(k1)), iNodeIDArray(iIndex(k2))) += 1
                                iMatrix(iNodeIDArray(iIndex(k2)), iNodeIDArray(iIndex(k1))) += 1
                            Next
                        Next
                    End If
                    j = i
                End If
            Next
            ' The last run is not followed by an ID change inside the loop, so it is processed
            ' here.
            If iMaxArray - j > 0 Then
                For k1 = j To iMaxArray
                    For k2 = k1 + 1 To iMaxArray
                        iMatrix(iNodeIDArray(iIndex(k1)), iNodeIDArray(iIndex(k2))) += 1
                        iMatrix(iNodeIDArray(iIndex(k2)), iNodeIDArray(iIndex(k1))) += 1
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds each node name to the trie list and appends one (parameter value, node position) entry
    ''' per row, so a node with five rows has five entries.
    ''' </summary>
    Private Sub LoadNamesIntoArrayFromTextFileAndLoadParameters(ByRef sInputColumnFile As String, ByVal iNodeColumn As Integer, ByVal iParameterColumn As Integer, ByVal bIgnore1stRow As Boolean, ByRef sNodeNames() As String, ByRef iNodeNamesLessPtr() As Integer, ByRef iNodeNamesMorePtr() As Integer, ByRef iNodeCount As Integer, ByRef iMaxNodes As Integer, ByRef sParameterList() As String, ByRef iParameterListNodeID() As Integer, ByRef iParameterListCount As Integer, ByRef iMaxParameters As Integer)
        Dim objReader As System.IO.StreamReader
        Dim sIn As String
        Dim s() As String
        Dim ptr As Integer

        ' Cycle through file adding names.
        Try
            objReader = New System.IO.StreamReader(sInputColumnFile)
        Catch ex As Exception
            MsgBox("Can't open " & sInputColumnFile, , ex.Message)
            Exit Sub
        End Try

        sIn = objReader.ReadLine
        If Not sIn Is Nothing Then
            If bIgnore1stRow = True Then
                sIn = objReader.ReadLine
            End If
        End If

        Do Until sIn Is Nothing
            ' Grows before any lookup, because each row adds at most one name.
            If iNodeCount = iMaxNodes Then
                iMaxNodes = iMaxNodes * 2
                ReDim Preserve sNodeNames(iMaxNodes)
                ReDim Preserve iNodeNamesLessPtr(iMaxNodes)
                ReDim Preserve iNodeNamesMorePtr(iMaxNodes)
            End If

            If sIn <> "" Then
                s = sIn.Split(vbTab)
                ' When the parameter column is the one after the node column, as
                ' MakeArrowInfoFromTextColumns passes, this test on the 1-based node column is
                ' exactly the check that the parameter cell exists.
                If UBound(s) >= iNodeColumn Then
                    ptr = i_GetTriePositionForString(s(iNodeColumn - 1), sNodeNames, iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, False)
                    ' parameter list...
                    If iParameterListCount = iMaxParameters Then
                        iMaxParameters = iMaxParameters * 2
                        ReDim Preserve sParameterList(iMaxParameters)
                        ReDim Preserve iParameterListNodeID(iMaxParameters)
                    End If
                    iParameterListCount = iParameterListCount + 1
                    sParameterList(iParameterListCount) = s(iParameterColumn - 1)
                    iParameterListNodeID(iParameterListCount) = ptr
                End If
            End If
            sIn = objReader.ReadLine
        Loop
        objReader.Close()
    End Sub

    ''' <summary>
    ''' Adds every value of one column to the node list, optionally keeping only names found in
    ''' sUser (looked up with True, where 0 means absent). Passing Nothing for sUser adds every
    ''' name.
    ''' </summary>
    Private Sub LoadNamesIntoArrayFromTextFile(ByRef sInputColumnFile As String, ByVal iNodeColumn As Integer, ByVal bIgnore1stRow As Boolean, _
                                               ByRef sUser() As String, ByRef iUserLessPtr() As Integer, ByRef iUserMorePtr() As Integer, ByVal iUserCount As Integer, _
                                               ByRef sNodeNames() As String, ByRef iNodeNamesLessPtr() As Integer, ByRef iNodeNamesMorePtr() As Integer, ByRef iNodeCount As Integer, ByRef iMaxNodes As Integer)
        Dim objReader As System.IO.StreamReader
        Dim sIn As String
        Dim s() As String

        ' Cycle through file adding names.
        Try
            objReader = New System.IO.StreamReader(sInputColumnFile)
        Catch ex As Exception
            MsgBox("Can't open " & sInputColumnFile, , ex.Message)
            Exit Sub
        End Try

        sIn = objReader.ReadLine
        If Not sIn Is Nothing Then
            If bIgnore1stRow = True Then
                sIn = objReader.ReadLine
            End If
        End If

        Do Until sIn Is Nothing
            If iNodeCount = iMaxNodes Then
                iMaxNodes = iMaxNodes * 2
                ReDim Preserve sNodeNames(iMaxNodes)
                ReDim Preserve iNodeNamesLessPtr(iMaxNodes)
                ReDim Preserve iNodeNamesMorePtr(iMaxNodes)
            End If

            If sIn <> "" Then
                s = sIn.Split(vbTab)
                If UBound(s) >= (iNodeColumn - 1) Then
                    ' pass over list of users not mentioned in the search.
                    If Not sUser Is Nothing AndAlso i_GetTriePositionForString(s(iNodeColumn - 1), sUser, _
                        iUserLessPtr, iUserMorePtr, iUserCount, True) = 0 Then

                    Else
                        ' update the array with the contents of the column.
                        i_GetTriePositionForString(s(iNodeColumn - 1), sNodeNames, _
                                iNodeNamesLessPtr, iNodeNamesMorePtr, iNodeCount, False)
                    End If
                End If
            End If
            sIn = objReader.ReadLine
        Loop
        objReader.Close()
    End Sub

#Region "GenericPajekFunctions"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Some more general matrix functions.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SaveMatrixToPajekFileGenericNoNodeSizes(ByVal bDirectLinks As Boolean, ByRef sNodeLabel() As String, ByRef iNodes As Integer, ByRef iMatrix(,) As Integer, ByRef sPajekFileName As String, Optional ByVal bUseActualNumbers As Boolean = False, Optional ByVal bCondensedMatrix As Boolean = True)
        ' Writes an integer matrix as Pajek with red, unsized vertices. bDirectLinks decides
        ' between arcs and edges, and values are scaled against the largest absolute cell unless
        ' actual numbers are requested.
        Dim k As Integer
        Dim j As Integer
        Dim x As Double
        Dim fMaxLink As Double
        Dim objWriter As System.IO.StreamWriter

        Try
            objWriter = New System.IO.StreamWriter(sPajekFileName)
        Catch ex As Exception
            MsgBox("Can't write pajek file " & sPajekFileName, , ex.Message)
            Exit Sub
        End Try
        objWriter.WriteLine("*Vertices" & Str(iNodes))
        For k = 1 To iNodes
            objWriter.WriteLine(Str(k) + " """ + sNodeLabel(k) + """ ellipse ic red")
        Next
        ' The maximum is needed only for scaling; with actual numbers fMaxLink stays 0 and is
        ' never divided by.
        If bUseActualNumbers = False Then fMaxLink = f_MaxEntryInMatrix(iMatrix, iNodes, False)
        If bCondensedMatrix = True Then
            If bDirectLinks = True Then
                objWriter.WriteLine("*Arcs")
            Else
                ' Edges written from a symmetric matrix list each pair twice, as (k,j) and (j,k).
                objWriter.WriteLine("*Edges")
            End If
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If iMatrix(k, j) <> 0 Then
                        If bUseActualNumbers = True Then
                            If iMatrix(k, j) > 0 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(iMatrix(k, j), "0") + " c Black")
                            End If
                        Else
                            x = ((iMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth)
                            ' Same cut-off as SaveMatrixToPajekFile2: scaled values below 0.05 are
                            ' omitted.
                            If x >= 0.05 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(x, "0.0") + " c Black")
                            End If
                        End If
                    End If
                Next
            Next
        Else
            ' Output in matrix form.
            objWriter.WriteLine("*Matrix")
            ' Grid output includes zeros, so each of the iNodes lines holds iNodes values.
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If bUseActualNumbers = True Then
                        objWriter.Write(" " + Format(iMatrix(k, j), "0"))
                    Else
                        objWriter.Write(" " + Format((iMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth, "0.0"))
                    End If
                Next j
                objWriter.WriteLine()
            Next
        End If
        objWriter.Close()
    End Sub
    ''' <summary>
    ''' Like the unsized writer, but each vertex carries a colour, red when none is given, and
    ''' x_fact/y_fact equal to its size, which the caller scales beforehand. Labels are written as
    ''' given, including any tabs.
    ''' </summary>
    Public Sub SaveMatrixToPajekFileGenericWithNodeInfo(ByVal bDirectLinks As Boolean, ByRef sNodeLabel() As String, ByRef fNodeSize() As Single, ByRef sNodeColour() As String, ByRef iNodes As Integer, ByRef iMatrix(,) As Integer, ByRef sPajekFileName As String, Optional ByVal bUseActualNumbers As Boolean = False, Optional ByVal bCondensedMatrix As Boolean = True)
        Dim k As Integer
        Dim j As Integer
        Dim x As Double
        Dim fMaxLink As Double
        Dim sNodeColourInt As String
        Dim objWriter As System.IO.StreamWriter

        Try
            objWriter = New System.IO.StreamWriter(sPajekFileName)
        Catch ex As Exception
            MsgBox("Can't write pajek file " & sPajekFileName, , ex.Message)
            Exit Sub
        End Try
        objWriter.WriteLine("*Vertices" & Str(iNodes))
        For k = 1 To iNodes
            ' AndAlso stops before indexing when the colour array is Nothing.
            If Not sNodeColour Is Nothing AndAlso sNodeColour(k) <> "" Then
                sNodeColourInt = sNodeColour(k)
            Else
                sNodeColourInt = "red"
            End If
            objWriter.WriteLine(Str(k) + " """ + sNodeLabel(k) + """ ellipse ic " + sNodeColourInt + " x_fact " & Format(fNodeSize(k), "0.0") & "  y_fact " & Format(fNodeSize(k), "0.0"))
        Next
        If bUseActualNumbers = False Then fMaxLink = f_MaxEntryInMatrix(iMatrix, iNodes, False)
        If bCondensedMatrix = True Then
            If bDirectLinks = True Then
                objWriter.WriteLine("*Arcs")
            Else
                objWriter.WriteLine("*Edges")
            End If
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If iMatrix(k, j) <> 0 Then
                        If bUseActualNumbers = True Then
                            If iMatrix(k, j) > 0 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(iMatrix(k, j), "0") + " c Black")
                            End If
                        Else
                            x = ((iMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth)
                            If x >= 0.05 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(x, "0.0") + " c Black")
                            End If
                        End If
                    End If
                Next
            Next
        Else
            ' Output in matrix form.
            objWriter.WriteLine("*Matrix")
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If bUseActualNumbers = True Then
                        objWriter.Write(" " + Format(iMatrix(k, j), "0"))
                    Else
                        objWriter.Write(" " + Format((iMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth, "0.0"))
                    End If
                Next j
                objWriter.WriteLine()
            Next
        End If
        objWriter.Close()
    End Sub
    ''' <summary>
    ''' Double-matrix variant: both raw and scaled values are written with three decimals, and the
    ''' maximum comes from the Double version of f_MaxEntryInMatrix.
    ''' </summary>
    Public Sub SaveMatrixToPajekFileGenericWithNodeInfo(ByVal bDirectLinks As Boolean, ByRef sNodeLabel() As String, ByRef fNodeSize() As Single, ByRef sNodeColour() As String, ByRef iNodes As Integer, ByRef fMatrix(,) As Double, ByRef sPajekFileName As String, Optional ByVal bUseActualNumbers As Boolean = False, Optional ByVal bCondensedMatrix As Boolean = True)
        ' Note actual numbers are not log-adapted.
        Dim k As Integer
        Dim j As Integer
        Dim x As Double
        Dim fMaxLink As Double
        Dim sNodeColourInt As String
        Dim objWriter As System.IO.StreamWriter

        Try
            objWriter = New System.IO.StreamWriter(sPajekFileName)
        Catch ex As Exception
            MsgBox("Can't write pajek file " & sPajekFileName, , ex.Message)
            Exit Sub
        End Try
        objWriter.WriteLine("*Vertices" & Str(iNodes))
        For k = 1 To iNodes
            If Not sNodeColour Is Nothing AndAlso sNodeColour(k) <> "" Then
                sNodeColourInt = sNodeColour(k)
            Else
                sNodeColourInt = "red"
            End If
            objWriter.WriteLine(Str(k) + " """ + sNodeLabel(k) + """ ellipse ic " + sNodeColourInt + " x_fact " & Format(fNodeSize(k), "0.0") & "  y_fact " & Format(fNodeSize(k), "0.0"))
        Next
        If bUseActualNumbers = False Then fMaxLink = f_MaxEntryInMatrix(fMatrix, iNodes, False)
        If bCondensedMatrix = True Then
            If bDirectLinks = True Then
                objWriter.WriteLine("*Arcs")
            Else
                objWriter.WriteLine("*Edges")
            End If
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If fMatrix(k, j) <> 0 Then
                        If bUseActualNumbers = True Then
                            If fMatrix(k, j) > 0 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(fMatrix(k, j), "0.000") + " c Black")
                            End If
                        Else
                            x = ((fMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth)
                            If x >= 0.05 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(x, "0.000") + " c Black")
                            End If
                        End If
                    End If
                Next
            Next
        Else
            ' Output in matrix form.
            objWriter.WriteLine("*Matrix")
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If bUseActualNumbers = True Then
                        objWriter.Write(" " + Format(fMatrix(k, j), "0.000"))
                    Else
                        objWriter.Write(" " + Format((fMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth, "0.000"))
                    End If
                Next j
                objWriter.WriteLine()
            Next
        End If
        objWriter.Close()
    End Sub
    ''' <summary>
    ''' Same as the Double-matrix writer above but takes Double node sizes; sizes are still written
    ''' with one decimal.
    ''' </summary>
    Public Sub SaveMatrixToPajekFileGenericWithNodeInfo(ByVal bDirectLinks As Boolean, ByRef sNodeLabel() As String, ByRef fNodeSize() As Double, ByRef sNodeColour() As String, ByRef iNodes As Integer, ByRef fMatrix(,) As Double, ByRef sPajekFileName As String, Optional ByVal bUseActualNumbers As Boolean = False, Optional ByVal bCondensedMatrix As Boolean = True)
        ' Note actual numbers are not log-adapted.
        Dim k As Integer
        Dim j As Integer
        Dim x As Double
        Dim fMaxLink As Double
        Dim sNodeColourInt As String

        Dim objWriter As System.IO.StreamWriter

        Try
            objWriter = New System.IO.StreamWriter(sPajekFileName)
        Catch ex As Exception
            MsgBox("Can't write pajek file " & sPajekFileName, , ex.Message)
            Exit Sub
        End Try
        objWriter.WriteLine("*Vertices" & Str(iNodes))
        For k = 1 To iNodes
            If Not sNodeColour Is Nothing AndAlso sNodeColour(k) <> "" Then
                sNodeColourInt = sNodeColour(k)
            Else
                sNodeColourInt = "red"
            End If
            objWriter.WriteLine(Str(k) + " """ + sNodeLabel(k) + """ ellipse ic " + sNodeColourInt + " x_fact " & Format(fNodeSize(k), "0.0") & "  y_fact " & Format(fNodeSize(k), "0.0"))
        Next
        If bUseActualNumbers = False Then fMaxLink = f_MaxEntryInMatrix(fMatrix, iNodes, False)
        If bCondensedMatrix = True Then
            If bDirectLinks = True Then
                objWriter.WriteLine("*Arcs")
            Else
                objWriter.WriteLine("*Edges")
            End If
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If fMatrix(k, j) <> 0 Then
                        If bUseActualNumbers = True Then
                            If fMatrix(k, j) > 0 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(fMatrix(k, j), "0.000") + " c Black")
                            End If
                        Else
                            x = ((fMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth)
                            If x >= 0.05 Then
                                objWriter.WriteLine(Str(k) + " " + Format(j, "") + " " + Format(x, "0.000") + " c Black")
                            End If
                        End If
                    End If
                Next
            Next
        Else
            ' Output in matrix form.
            objWriter.WriteLine("*Matrix")
            For k = 1 To iNodes
                For j = 1 To iNodes
                    If bUseActualNumbers = True Then
                        objWriter.Write(" " + Format(fMatrix(k, j), "0.000"))
                    Else
                        objWriter.Write(" " + Format((fMatrix(k, j) / fMaxLink) * igMaxPajekArrowWidth, "0.000"))
                    End If
                Next j
                objWriter.WriteLine()
            Next
        End If
        objWriter.Close()
    End Sub
#End Region

End Module
