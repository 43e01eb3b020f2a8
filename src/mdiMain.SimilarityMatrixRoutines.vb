Option Strict Off
Option Explicit On

Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form

#Region "Similarity Networks between Labels"

    ''' <summary>
    ''' Builds one TF-IDF vector per label from the posts containing each indexed term, then saves
    ''' the cosine similarity between labels as a matrix file, a full network, four sparser networks
    ''' and a spanning tree. Labels are indexed from 1 to iLabelsCount. The method exits without
    ''' writing anything when there are fewer than two labels, or when no vocabulary term lies in
    ''' the frequency range.
    ''' </summary>
    Public Sub MakeNetworkOfPostSimilarityBetweenLabels_slow(ByRef sTermsToIndex() As String, ByVal iMinTermFrequency As Integer, ByVal iMaxTermFrequency As Integer, ByRef sLabels() As String, ByRef iLabelsLessPtr() As Integer, ByRef iLabelsMorePtr() As Integer, ByRef bLabelsUse() As Boolean, ByVal iLabelsCount As Integer, ByRef sSaveFile As String, ByRef frmMain As mdiMain) 'Adapted from modInducingSentimentsFromLabeledExamples.SimilarityArray, 
        'this function iterates through the terms in the master doc vocabulary, terms that occur over a given number of times in the corpus (in the current project?)
        'this function creates a network where the nodes are categories (e.g. a network of brands, or products). A similarity score is calculated between the sets of posts about the categories,
        'based on the features used for the computational classifier e.g. word uni-grams, plus usually Twitter character n-grams and Twitter network content

        '(This method was called MakeNetworkOfRSSPosts_corpusTerms in TwitterTimeSeries)

        Dim bMakeMaps As Boolean = False

        'Load gender information
        Dim sRootFolderGender, sRootFolderName As String
        sRootFolderGender = ""
        sRootFolderName = ""
        ' Gender information is loaded before the counting loops read igFeedGender. It is loaded
        ' even if the label check below exits.
        LoadGenderInformation(bMakeMaps, sRootFolderGender, sRootFolderName, False)

        If iLabelsCount < 2 Then

            MsgBox("At least two different labels are needed to create label similarity network!")
            Exit Sub
        End If

        'create a word array of length of labels by the total number of unique words in the vocabulary
        'if there are terms for the second array to use specified, then only index on those terms
        Dim iTotalTerms, k, t, iTrieNodePosn As Integer
        If Not sTermsToIndex Is Nothing AndAlso Not UBound(sTermsToIndex) < 0 Then
            ' In this branch, column i of the label-term array holds sTermsToIndex(i), so columns
            ' 0 to iTotalTerms are all used. No zero-term check is made here.
            iTotalTerms = UBound(sTermsToIndex) 'these are all terms - that have met frequency thresholds
        Else
            'count the number of terms under the frequency criteria
            For k = 1 To igVocabTotalWords
                If igVocabCount(k) >= iMinTermFrequency AndAlso igVocabCount(k) <= iMaxTermFrequency Then
                    'this term should be indexed
                    iTotalTerms += 1
                End If
            Next
            If iTotalTerms = 0 Then
                MsgBox("No terms found in range " & iMinTermFrequency & " to " & iMaxTermFrequency & " to index!")
                Exit Sub
            End If
        End If

        ' At most this many posts are taken per term. iItemIDs has slots 0 to 1000000, and the
        ' loops read from slot 1.
        Dim iAbsMaxItems As Integer = 1000000 'max items to load for any term
        Dim iItemIDs(iAbsMaxItems) As Integer
        Dim iItemCount As Integer

        frmMain.Text = "Making LabelTermVector array of size " & iLabelsCount + 1 & " by " & iTotalTerms + 1 & " If this fails, try increasing min term frequency"
        Application.DoEvents()
        Dim fLabelTermVector(,) As Double
        ' Memory grows with labels times terms. For example, 100 labels by 50,000 terms gives 102
        ' x 50,002 doubles, about 41 MB.
        ReDim fLabelTermVector(iLabelsCount + 1, iTotalTerms + 1) 'don't allocate array 0
        Dim iLabelFemaleFreq(iLabelsCount + 1) As Integer
        Dim iLabelMaleFreq(iLabelsCount + 1) As Integer

        frmMain.Text = "Making network"
        Application.DoEvents()

        If Not sTermsToIndex Is Nothing AndAlso Not UBound(sTermsToIndex) < 0 Then
            For i = 0 To UBound(sTermsToIndex)
                t = i_FindWordInVocabularyOrAddIt(sTermsToIndex(i), 0)
                ' A negative index is skipped, so that term's column stays all zero.
                If t >= 0 Then
                    'find the posts containing this term
                    GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(t, iItemIDs, iItemCount, iAbsMaxItems, 0)
                    For j = 1 To iItemCount
                        'get the label of this doc
                        iTrieNodePosn = i_GetTriePositionForString(sgFeedTopic(igFeedOfItem(iItemIDs(j))), sLabels, iLabelsLessPtr, iLabelsMorePtr, iLabelsCount, False)
                        ' Adds one for each post returned for this term. The gender counts below
                        ' also rise once per (term, post) pair, so a male post holding three
                        ' indexed terms adds 3 to the male count.
                        fLabelTermVector(iTrieNodePosn, i) += 1
                        Select Case igFeedGender(igFeedOfItem(iItemIDs(j)))
                            Case modRSSData.MALE
                                iLabelMaleFreq(iTrieNodePosn) += 1
                            Case modRSSData.FEMALE
                                iLabelFemaleFreq(iTrieNodePosn) += 1
                        End Select
                    Next
                    ' Cleared so one term's count never carries into the next term.
                    iItemCount = 0
                End If
            Next
        Else
            'iterate through all terms again - NB: could restrict to those found in min and max ranges now
            k = -1
            For i = 1 To igVocabTotalWords
                If igVocabCount(i) >= iMinTermFrequency AndAlso igVocabCount(i) <= iMaxTermFrequency Then
                    ' k is the column index. It counts only qualifying terms and starts at 0.
                    k += 1
                    If k Mod 100 = 0 Then
                        frmMain.Text = k & "/" & iTotalTerms & " " & Format(k / iTotalTerms, "0.0%")
                        Application.DoEvents()
                    End If

                    'find the posts containing this term
                    GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(i, iItemIDs, iItemCount, iAbsMaxItems, 0)
                    For j = 1 To iItemCount
                        'get the label of this doc
                        iTrieNodePosn = i_GetTriePositionForString(sgFeedTopic(igFeedOfItem(iItemIDs(j))), sLabels, iLabelsLessPtr, iLabelsMorePtr, iLabelsCount, False)
                        fLabelTermVector(iTrieNodePosn, k) += 1
                        Select Case igFeedGender(igFeedOfItem(iItemIDs(j)))
                            Case modRSSData.MALE
                                iLabelMaleFreq(iTrieNodePosn) += 1
                            Case modRSSData.FEMALE
                                iLabelFemaleFreq(iTrieNodePosn) += 1
                        End Select
                    Next
                    iItemCount = 0

                End If
            Next
        End If

        Dim fVectorLength() As Double
        ReDim fVectorLength(iLabelsCount)
        CalculateVectorLengths(fLabelTermVector, 1, iLabelsCount, 0, iTotalTerms, fVectorLength)

        ConvertToTFIDF(fLabelTermVector, 1, iLabelsCount, 0, iTotalTerms)
        ' Lengths are recomputed after weighting, because the cosine below divides by the lengths
        ' of the TF-IDF vectors.
        CalculateVectorLengths(fLabelTermVector, 1, iLabelsCount, 0, iTotalTerms, fVectorLength)

        'NOW it's the matrix people know and understand

        'take a notional cross section of the array at position iCurrentPost and assign the cosine similarity for that post with all other posts
        '(although half of the cosine similarity matrix will be unused)
        Dim fCosineSimilarity(,) As Double

        ' Only pairs i<j are computed and mirrored. The diagonal, and any pair involving a
        ' zero-length vector, stay at 0 from ReDim.
        ReDim fCosineSimilarity(iLabelsCount, iLabelsCount)
        CalculateCosineSimilarity(fLabelTermVector, 1, iLabelsCount, 0, iTotalTerms, fVectorLength, fCosineSimilarity)
        ' Written before any shrinking or thresholding, so this file keeps every label and the
        ' full values.
        SaveSimilarityMatrix(fCosineSimilarity, 1, iLabelsCount, sLabels, s_ChopFileNameExtension(sSaveFile) & "_matrix.txt")

        'shrink in the case of labels with 0 posts - where sentiment can't be evaluated
        Dim sLabelClean() As String
        ReDim sLabelClean(iLabelsCount)
        For h = 1 To iLabelsCount
            sLabelClean(h) = sLabels(h).Replace("""", "")
        Next
        ' Lengths are used as node sizes. The longest becomes 100; for example, 2, 5, 10 become
        ' 20, 50, 100. The cosines are already computed, so they are unaffected.
        ScaleVectorLengths(fVectorLength, 1, iLabelsCount, 100) 'to optimize the dynamic range of iVectoLength as short

        ' iLabelsCount is passed ByRef and becomes the number of rows kept. Every later step uses
        ' the new count.
        ShrinkMatrixToSelectedRows(bLabelsUse, sLabelClean, fVectorLength, 1, iLabelsCount, fCosineSimilarity) 'this doesn't currently do anything - all labels use
        Dim fCosineSimilarityCopy(,) As Double
        ' SetLowValuesToZero changes fCosineSimilarity in place. The spanning tree is built from
        ' this unthresholded copy instead.
        ReDim fCosineSimilarityCopy(iLabelsCount, iLabelsCount)
        'copy the array before we start modifying it 
        For i = 1 To iLabelsCount
            For j = 1 To iLabelsCount
                fCosineSimilarityCopy(i, j) = fCosineSimilarity(i, j)
            Next
        Next

        'saves the full network
        Dim sFileLabelColour() As String
        ReDim sFileLabelColour(iLabelsCount)
        GenderColouring(iLabelFemaleFreq, iLabelMaleFreq, iLabelsCount, sFileLabelColour)
        SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelClean, fVectorLength, sFileLabelColour, iLabelsCount, fCosineSimilarity, sSaveFile, False, True)

        SaveMatrixToMatrixFile(sLabelClean, fCosineSimilarity, iLabelsCount, s_ChopFileNameExtension(sSaveFile) & "_TdfIdfCosSimMat.txt")

        ' Under 200 nodes the viewer opens without asking. Otherwise it opens only on Yes; No and
        ' Cancel both skip it.
        If iLabelsCount < 200 OrElse MsgBox("View the new network now? It has " & iLabelsCount & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            Dim frmVisNet As New Network
            frmVisNet.sgPajekFileToLoad = sSaveFile
            frmVisNet.WindowState = FormWindowState.Normal
            frmVisNet.Show()
            Application.DoEvents()
            frmVisNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
            frmVisNet.StretchNetworkToFillScreen(0, 0)
            frmVisNet.BringToFront()
        End If

        ' With exactly 5 labels, SetLowValuesToZero and MakeMaximalSpanningTree return unchanged
        ' (they need 6), so these files repeat the full network.
        If iLabelsCount >= 5 Then
            Dim sSparseFile As String = s_ChopFileNameExtension(sSaveFile) & ".75sparse.net"
            ' The cuts are cumulative. Each later call ranks values already zeroed and shifted
            ' down by the earlier cutoffs.
            SetLowValuesToZero(fCosineSimilarity, iLabelsCount, 0.75, True)
            SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelClean, fVectorLength, sFileLabelColour, iLabelsCount, fCosineSimilarity, sSparseFile, False, True)

            If iLabelsCount < 200 OrElse MsgBox("View the new network now? It has " & iLabelsCount & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Dim frmVisNet As New Network
                frmVisNet.sgPajekFileToLoad = sSparseFile
                frmVisNet.WindowState = FormWindowState.Normal
                frmVisNet.Show()
                Application.DoEvents()
                frmVisNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                frmVisNet.StretchNetworkToFillScreen(0, 0)
                frmVisNet.BringToFront()
            End If


            sSparseFile = s_ChopFileNameExtension(sSaveFile) & ".90sparse.net"

            SetLowValuesToZero(fCosineSimilarity, iLabelsCount, 0.9, True)
            SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelClean, fVectorLength, sFileLabelColour, iLabelsCount, fCosineSimilarity, sSparseFile, False, True)
            If iLabelsCount < 200 OrElse MsgBox("View the new network now? It has " & iLabelsCount & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Dim frmVisNet As New Network
                frmVisNet.sgPajekFileToLoad = sSparseFile
                frmVisNet.WindowState = FormWindowState.Normal
                frmVisNet.Show()
                Application.DoEvents()
                frmVisNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                frmVisNet.StretchNetworkToFillScreen(0, 0)
                frmVisNet.BringToFront()
            End If

            sSparseFile = s_ChopFileNameExtension(sSaveFile) & ".95sparse.net"

            SetLowValuesToZero(fCosineSimilarity, iLabelsCount, 0.95, True)
            SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelClean, fVectorLength, sFileLabelColour, iLabelsCount, fCosineSimilarity, sSparseFile, False, True)
            If iLabelsCount < 200 OrElse MsgBox("View the new network now? It has " & iLabelsCount & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Dim frmVisNet As New Network
                frmVisNet.sgPajekFileToLoad = sSparseFile
                frmVisNet.WindowState = FormWindowState.Normal
                frmVisNet.Show()
                Application.DoEvents()
                frmVisNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                frmVisNet.StretchNetworkToFillScreen(0, 0)
                frmVisNet.BringToFront()
            End If


            sSparseFile = s_ChopFileNameExtension(sSaveFile) & ".99sparse.net"

            SetLowValuesToZero(fCosineSimilarity, iLabelsCount, 0.99, True)
            SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelClean, fVectorLength, sFileLabelColour, iLabelsCount, fCosineSimilarity, sSparseFile, False, True)
            If iLabelsCount < 200 OrElse MsgBox("View the new network now? It has " & iLabelsCount & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Dim frmVisNet As New Network
                frmVisNet.sgPajekFileToLoad = sSparseFile
                frmVisNet.WindowState = FormWindowState.Normal
                frmVisNet.Show()
                Application.DoEvents()
                frmVisNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                frmVisNet.StretchNetworkToFillScreen(0, 0)
                frmVisNet.BringToFront()
            End If


            sSparseFile = s_ChopFileNameExtension(sSaveFile) & ".spanning.net"
            MakeMaximalSpanningTree(fCosineSimilarityCopy, iLabelsCount, False)
            SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelClean, fVectorLength, sFileLabelColour, iLabelsCount, fCosineSimilarityCopy, sSparseFile, False, True)

            If iLabelsCount < 200 OrElse MsgBox("View the new network now? It has " & iLabelsCount & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Dim frmVisNet As New Network
                frmVisNet.sgPajekFileToLoad = sSparseFile
                frmVisNet.WindowState = FormWindowState.Normal
                frmVisNet.Show()
                Application.DoEvents()
                frmVisNet.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                frmVisNet.StretchNetworkToFillScreen(0, 0)
                frmVisNet.BringToFront()
            End If

        End If

        MsgBox("Mozdeh has created multiple networks from the same data, each network using different similarity thresholds. The main cosine similarity network saved to " & vbCrLf & sSaveFile & vbCrLf & "The networks can be viewed in Mozdeh, Gephi, Pajek, UCINET or any program importing Pajek files.")

    End Sub

    ''' <summary>
    ''' Moves the kept rows and columns toward the front in place, preserving their order. For
    ''' example, use = True, False, True moves row 3 to row 2 and sets the count to 2. If no label
    ''' is used, the count becomes 0.
    ''' </summary>
    Public Sub ShrinkMatrixToSelectedRows(ByRef bLabelsUse() As Boolean, ByRef sLabelClean() As String, ByRef fVectorLength() As Double, iFirst As Integer, ByRef iLabelsCount As Integer, ByRef fCosineSimilarity(,) As Double)
        Dim i, j, h As Integer
        h = 0
        For i = iFirst To iLabelsCount
            If bLabelsUse(i) Then
                h += 1
                If h < i Then
                    sLabelClean(h) = sLabelClean(i)
                    fVectorLength(h) = fVectorLength(i)
                    For j = iFirst To iLabelsCount
                        fCosineSimilarity(h, j) = fCosineSimilarity(i, j)
                        fCosineSimilarity(j, h) = fCosineSimilarity(j, i)
                    Next
                End If
            End If
        Next
        iLabelsCount = h
    End Sub

    Public Sub SetLowValuesToZero(ByRef fCosineSimilarity(,) As Double, ByVal iMaxNodes As Integer, ByVal fProportionToSetToZero As Double, ByVal bScaleRemainingValuesTo0 As Boolean)
        ' With fewer than 6 nodes the matrix is left unchanged.
        If iMaxNodes < 6 Then Exit Sub
        Dim fSortArray(iMaxNodes * (iMaxNodes - 1) / 2 + 1) As Double
        Dim i, j, k As Integer
        Dim iSortIndex(iMaxNodes * (iMaxNodes - 1) / 2 + 1) As Integer
        Dim iPtr As Integer
        Dim fCutoff As Double
        k = 0
        ' Only pairs above the diagonal are ranked. For example, 10 nodes give 45 pairs. The
        ' diagonal is never altered.
        For j = 1 To iMaxNodes
            For i = j + 1 To iMaxNodes
                k = k + 1
                fSortArray(k) = fCosineSimilarity(j, i)
                iSortIndex(k) = k
            Next
        Next

        QuickSortDoubleViaIndex(fSortArray, iSortIndex, 1, k)

        ' Assigning the Double to an Integer rounds halves to even. For example, 45 pairs at 0.75
        ' give 46 x 0.75 = 34.5, which becomes position 34.
        iPtr = (k + 1) * fProportionToSetToZero
        If iPtr > k Then iPtr = k
        fCutoff = fSortArray(iSortIndex(iPtr))

        For j = 1 To iMaxNodes
            For i = j + 1 To iMaxNodes
                ' Values equal to the cutoff survive. When shifting, they become 0 anyway.
                If fCosineSimilarity(j, i) < fCutoff Then
                    fCosineSimilarity(j, i) = 0
                    fCosineSimilarity(i, j) = 0
                Else
                    If bScaleRemainingValuesTo0 Then
                        fCosineSimilarity(j, i) -= fCutoff
                        fCosineSimilarity(i, j) = fCosineSimilarity(j, i)
                    End If
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Nodes with no gendered counts are white, equal counts are purple, a male majority is blue
    ''' and a female majority is red. Entries 1 to iLabelsCount are filled.
    ''' </summary>
    Public Sub GenderColouring(ByRef iLabelFemaleFreq() As Integer, ByRef iLabelMaleFreq() As Integer, ByVal iLabelsCount As Integer, ByRef sLabelColour() As String)
        Dim i As Integer

        For i = 1 To iLabelsCount
            If iLabelMaleFreq(i) = 0 AndAlso iLabelFemaleFreq(i) = 0 Then
                sLabelColour(i) = "white"
            ElseIf iLabelMaleFreq(i) = iLabelFemaleFreq(i) Then
                sLabelColour(i) = "purple"
            ElseIf iLabelMaleFreq(i) > iLabelFemaleFreq(i) Then
                sLabelColour(i) = "blue"
            Else
                sLabelColour(i) = "red"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a maximum-weight spanning forest. Pairs are taken from highest similarity down, and
    ''' an arc is kept only if its two nodes are not yet connected. Fewer than 6 nodes leaves the
    ''' matrix unchanged.
    ''' </summary>
    Public Sub MakeMaximalSpanningTree(ByRef fCosineSimilarity(,) As Double, ByVal iMaxNodes As Integer, ByVal bScaleRemainingValuesTo0 As Boolean)
        If iMaxNodes < 6 Then Exit Sub
        Dim fSortArray(iMaxNodes * (iMaxNodes - 1) / 2) As Double
        Dim fCutoff As Double
        Dim iN1(iMaxNodes * (iMaxNodes - 1) / 2) As Integer
        Dim iN2(iMaxNodes * (iMaxNodes - 1) / 2) As Integer
        Dim i, j, k As Integer
        Dim l, m, n, o As Integer
        Dim iSortIndex(iMaxNodes * (iMaxNodes - 1) / 2) As Integer
        Dim iArcsAdded As Integer

        For j = 1 To iMaxNodes
            fCosineSimilarity(j, j) = 0
            For i = j + 1 To iMaxNodes
                k = k + 1
                fSortArray(k) = fCosineSimilarity(j, i)
                iSortIndex(k) = k
                iN1(k) = j
                iN2(k) = i
                ' The matrix is cleared so it holds only accepted arcs. The connectivity test
                ' below searches this growing tree.
                fCosineSimilarity(j, i) = 0
                fCosineSimilarity(i, j) = 0
            Next
        Next
        m = k

        QuickSortDoubleViaIndex(fSortArray, iSortIndex, 1, m)

        ' Walks the index from the end to take the largest similarities first.
        For k = m To 1 Step -1
            l = iSortIndex(k)
            ' Pairs with similarity 0 or below never become arcs, so a label with no positive
            ' similarity stays isolated.
            If fSortArray(l) > 0.0# Then
                n = iN1(l)
                o = iN2(l)
                ' No path yet means the arc joins two separate components, so it cannot form a
                ' cycle. Each test may scan the whole matrix, so large label sets are slow.
                If i_ShortestPath(fCosineSimilarity, iMaxNodes, n, o) < 0 Then
                    fCosineSimilarity(n, o) = fSortArray(l)
                    fCosineSimilarity(o, n) = fSortArray(l)
                    iArcsAdded += 1
                    ' A tree on n nodes has n-1 arcs, so no later pair can be added.
                    If iArcsAdded = iMaxNodes - 1 Then Exit For
                End If
            End If
        Next

        If bScaleRemainingValuesTo0 Then
            fCutoff = fCosineSimilarity(1, 2)
            For j = 1 To iMaxNodes
                For i = j + 1 To iMaxNodes
                    If fCosineSimilarity(j, i) < fCutoff Then
                        fCutoff = fCosineSimilarity(j, i)
                    End If
                Next
            Next
            For j = 1 To iMaxNodes
                For i = j + 1 To iMaxNodes
                    fCosineSimilarity(j, i) -= fCutoff
                    fCosineSimilarity(i, j) = fCosineSimilarity(j, i)
                Next
            Next
        End If

    End Sub


    ''' <summary>
    ''' Breadth-first search that returns the number of arcs from iFirstNode to iLastNode, or -1 if
    ''' unreachable. Any nonzero entry counts as an arc, whatever its sign.
    ''' </summary>
    Public Function i_ShortestPath(ByRef fArrowStrength(,) As Double, ByVal iNodeCount As Integer, ByVal iFirstNode As Integer, ByVal iLastNode As Integer) As Integer
        Dim iQueue(iNodeCount) As Integer
        Dim iStepsFromFirstNode(iNodeCount) As Integer
        Dim bNodeInQueue(iNodeCount) As Boolean
        Dim iFirst = 1
        Dim iLast = 1
        Dim iNode As Integer

        iQueue(1) = iFirstNode
        iStepsFromFirstNode(1) = 0
        ' The start node is marked queued first, so asking for a path from a node to itself
        ' returns -1.
        bNodeInQueue(iFirstNode) = True
        While iFirst <= iLast
            'take the first node from the queue and list nodes one arc away from it, if the node hasn't already been queued
            For iNode = 1 To iNodeCount
                'NOTE that only a sparsely connected network will make this quick process, as potentially the whole matrix is scanned 
                'for each item pulled off the queue. So we test for 0 early.
                If (Not bNodeInQueue(iNode)) AndAlso (fArrowStrength(iQueue(iFirst), iNode) <> 0.0#) Then
                    If iNode = iLastNode Then Return iStepsFromFirstNode(iFirst) + 1
                    iLast += 1
                    iQueue(iLast) = iNode
                    iStepsFromFirstNode(iLast) = iStepsFromFirstNode(iFirst) + 1
                    ' Each node is queued at most once, so iLast never exceeds iNodeCount.
                    bNodeInQueue(iNode) = True
                End If
            Next
            iFirst += 1
        End While

        'if we've got here, there's no path between the chosen nodes
        Return -1
    End Function

    Public Sub SaveSimilarityMatrix(ByRef fCosineSimilarity(,) As Double, ByVal iFirstLabel As Integer, ByVal ilastlabel As Integer, ByRef sLabel() As String, ByRef sSaveFile As String)
        'saves similarity matrix as a tab-delimited text file
        'this is the primary result of analysis so all similarity values are saved, i.e. it's not compacted. 
        Dim i, j As Integer

        Dim objWriter As New System.IO.StreamWriter(sSaveFile)
        For i = iFirstLabel To ilastlabel
            objWriter.Write(vbTab & sLabel(i))
        Next
        objWriter.WriteLine()

        For j = iFirstLabel To ilastlabel
            objWriter.Write(sLabel(j))
            For i = iFirstLabel To ilastlabel
                ' Rows are written as j and columns as i. This is the same as row-major output
                ' only because the matrix is symmetric. Format applies the current culture's
                ' decimal separator.
                objWriter.Write(vbTab & Format(fCosineSimilarity(i, j), "0.000000"))
            Next
            objWriter.WriteLine()
        Next
        objWriter.Close()
    End Sub

    Public Sub ScaleVectorLengths(ByRef fVectorLength() As Double, ByRef iFirstVector As Integer, ByVal iLastVector As Integer, ByVal fScaledMaxValue As Double)
        'scales the vector lengths to the range 0 to fScaledMaxValue
        If fScaledMaxValue = 0 Then Exit Sub
        Dim i As Integer
        Dim fMaxValue As Double

        For i = iFirstVector To iLastVector
            If fVectorLength(i) > fMaxValue Then fMaxValue = fVectorLength(i)
        Next

        For i = iFirstVector To iLastVector
            fVectorLength(i) = fVectorLength(i) * fScaledMaxValue / fMaxValue
        Next
    End Sub


    Public Sub CalculateVectorLengths(ByRef fLabelTermVector(,) As Double, ByVal iFirstLabel As Integer, ByVal ilastlabel As Integer, ByVal iFirstTerm As Integer, ByVal iLastTerm As Integer, ByRef fVectorLength() As Double)
        'calculates the vector length of each label within the vector, summing only within these bounds
        Dim i, j As Integer
        Dim total As Double

        For i = iFirstLabel To ilastlabel
            total = 0.0#
            For j = iFirstTerm To iLastTerm

                ' Row length is the Euclidean norm over the given term columns only.
                If fLabelTermVector(i, j) <> 0.0# Then total += fLabelTermVector(i, j) * fLabelTermVector(i, j)

            Next
            fVectorLength(i) = Math.Sqrt(total)
        Next
    End Sub

    Public Sub CalculateCosineSimilarity(ByRef fLabelTermVector(,) As Double, ByVal iFirstLabel As Integer, ByVal ilastlabel As Integer, ByVal iFirstTerm As Integer, ByVal iLastTerm As Integer, ByRef fVectorLength() As Double, ByRef fCosineSimilarity(,) As Double)

        Dim i, j, k As Integer
        Dim fSum As Double


        'cosine sim = cos angle between two vectors a(1)b(1) + a(2)b(2)...all a(i)*b(i) where a, b are vectors
        '= of adjacent vectors. Works with TF-IDF weights as well as on binary matrix.

        For i = iFirstLabel To ilastlabel
            ' All TF-IDF weights are zero or positive, so each similarity lies between 0 and 1.
            For j = i + 1 To ilastlabel
                If fVectorLength(i) <> 0.0# AndAlso fVectorLength(j) <> 0.0# Then
                    fSum = 0.0#
                    For k = iFirstTerm To iLastTerm
                        If fLabelTermVector(i, k) <> 0.0# AndAlso fLabelTermVector(j, k) <> 0.0# Then
                            fSum += fLabelTermVector(i, k) * fLabelTermVector(j, k)
                        End If
                    Next
                    fCosineSimilarity(i, j) = fSum / (fVectorLength(i) * fVectorLength(j))
                    fCosineSimilarity(j, i) = fCosineSimilarity(i, j)
                End If
            Next
        Next
    End Sub

    Public Sub ConvertToTFIDF(ByRef fLabelTermVector(,) As Double, ByVal iFirstLabel As Integer, ByVal iLastlabel As Integer, ByVal iFirstTerm As Integer, ByVal iLastTerm As Integer)

        Dim i, j As Integer
        Dim iTotalLabels As Integer
        Dim iLabelOccurrencesOfTerm As Integer
        Dim fMaxTermFreq As Double
        Dim fIDF As Double

        ' Number of labels in the range. For example, labels 1 to 4 give 4.
        iTotalLabels = iLastlabel - iFirstLabel + 1
        'need to delete common words such as THE first

        For j = iFirstTerm To iLastTerm
            iLabelOccurrencesOfTerm = 0
            For i = iFirstLabel To iLastlabel
                If fLabelTermVector(i, j) > 0.0# Then
                    iLabelOccurrencesOfTerm += 1
                End If
            Next
            ' A term found in every label would get IDF ln(1) = 0, so it is zeroed here before
            ' normalising.
            If iTotalLabels = iLabelOccurrencesOfTerm Then
                'delete this word
                For i = iFirstLabel To iLastlabel
                    If fLabelTermVector(i, j) > 0.0# Then
                        fLabelTermVector(i, j) = 0.0#
                    End If
                Next
            End If
        Next


        'First pass - Change Term Document (aka LabelTerm) Frequency to Normalized Term Document Frequency
        For i = iFirstLabel To iLastlabel
            fMaxTermFreq = 0.0#
            For j = iFirstTerm To iLastTerm
                If fLabelTermVector(i, j) > fMaxTermFreq Then
                    fMaxTermFreq = fLabelTermVector(i, j)
                End If
            Next
            'scale document's term frequency by frequency of most common term in the doc
            'ntdf.term.document (word) = tdf.term.document (word)/ (maximum tdf in this document)
            ' Term Document Frequency - the number of times a words occurs in a document.  1 if it occurs once, 2 if twice...
            '(Normalized) Term Document Frequency - frequency of term in document divided by frequency of most common term
            'for each document (scaling - by words) - sums to 1. ie 1 for most common word, 0.5 for words half as common as the most common

            If fMaxTermFreq <> 0.0# Then
                For j = iFirstTerm To iLastTerm
                    If fLabelTermVector(i, j) > 0.0# Then
                        ' Each label's counts are divided by its largest count. For example, 10,
                        ' 5, 2 become 1, 0.5, 0.2.
                        fLabelTermVector(i, j) = fLabelTermVector(i, j) / fMaxTermFreq
                    End If
                Next
            End If

        Next

        'Second pass - convert NTDF to TF-IDF
        For j = iFirstTerm To iLastTerm
            iLabelOccurrencesOfTerm = 0
            For i = iFirstLabel To iLastlabel
                If fLabelTermVector(i, j) > 0.0# Then
                    iLabelOccurrencesOfTerm += 1
                End If
            Next
            If iLabelOccurrencesOfTerm > 0 AndAlso iLabelOccurrencesOfTerm < iTotalLabels Then

                ' For example, with 4 labels, a term in 1 label is weighted by ln 4 ≈ 1.386, and a
                ' term in 2 labels by ln 2 ≈ 0.693.
                fIDF = Math.Log(iTotalLabels / iLabelOccurrencesOfTerm)

                For i = iFirstLabel To iLastlabel
                    If fLabelTermVector(i, j) > 0.0# Then
                        fLabelTermVector(i, j) *= fIDF

                    End If
                Next
            End If
        Next

    End Sub
#End Region

#Region "Menu handlers"


    Private Sub mnuMakeWordFreqMatrix_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMakeWordFreqMatrix.Click

        frmSearch.MakeWordFreqMatrix()

    End Sub


#End Region

    Private Sub mnuShowTimeSeries_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnuShowTimeSeries.Click
        ' Flips the tick, then copies it to the search flag. The two stay equal only while this
        ' handler is their sole writer.
        mnuShowTimeSeries.Checked = Not mnuShowTimeSeries.Checked
        frmSearch.DefInstance.bgShowTimeSeriesGraph = mnuShowTimeSeries.Checked
    End Sub

    Private Sub mnuJitterSearchGraphs_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnuJitterSearchGraphs.Click
        frmSearch.DefInstance.ResetGraphPositionsAndScrollToTop()
    End Sub

    Private Sub mnuOpenRawDataFolder_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnuOpenRawDataFolder.Click
        ViewRawData()
    End Sub


    Private Sub mnuCalculateBootstrapSentimentConfidenceIntervals_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnuCalculateBootstrapSentimentConfidenceIntervals.Click
        ' Same toggle pattern: the menu tick is the value stored in the search flag.
        mnuCalculateBootstrapSentimentConfidenceIntervals.Checked = Not mnuCalculateBootstrapSentimentConfidenceIntervals.Checked
        frmSearch.DefInstance.bgBootstrapSentimentCIs = mnuCalculateBootstrapSentimentConfidenceIntervals.Checked
    End Sub

    Private Sub mnuCalculateRetweetCountsForNewSearches_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnuCalculateRetweetCountsForNewSearches.Click
        ' Same toggle pattern, stored in bgRetweetCountsCIs.
        mnuCalculateRetweetCountsForNewSearches.Checked = Not mnuCalculateRetweetCountsForNewSearches.Checked
        frmSearch.DefInstance.bgRetweetCountsCIs = mnuCalculateRetweetCountsForNewSearches.Checked
    End Sub
End Class
