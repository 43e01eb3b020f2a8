Option Strict Off
Option Explicit On
Imports System.Math
Partial Friend Class mdiMain
	Inherits System.Windows.Forms.Form
	
	Public Sub MakeNetworkOfPostSimilarityBetweenLabelsFast(ByRef sTermsToIndex() As String, ByVal iMinTermFrequency As Integer, ByVal iMaxTermFrequency As Integer, ByRef sLabels() As String, ByRef iLabelsLessPtr() As Integer, ByRef iLabelsMorePtr() As Integer, ByVal iLabelsCount As Integer, ByRef sSaveFile As String, ByRef frmMain As mdiMain)
		'tabulates terms at feed level for higher speed. Occurrences only counted once.
		'frmMain.bgTabulateTermsInRSS( which can tabulate both RSSFeed and RSSItem matrices
		'as well as the VectorFile
		
		'Calculates the vector lengths: note this is done the same way as Mozdeh VB6 code
		'Cosine similarity is also calculated the same way as Mozdeh VB6 code
		
		'Uses some existing code in frmMining that is the same when making networks of terms or labels
		'This code should always be checked against the identical code in frmMining
		
		'Input: sTermsToIndex =  list of terms. If no terms, then all terms with frequency >= iMinTermFreq
		'iMinWordFreq =          includes terms occurring this often or more often in newly indexing data
		'iMaxWordFreq =          does not include terms occurring more often than this
		'sLabels() =             list of label names 1 to iLabelsCount without gaps
		'iLabelsLessPtr() =      trie structure for quickly finding the position of a drug label in sLabels
		'...........................i_GetTriePositionForString
		'iLabelsMorePtr() =      trie structure
		'iLabelsCount =          number of labels
		'sSaveFile =             the root name of the saved network
		'frmMain =               reference to mdiMain
		
		Dim i As Integer
		Dim iTotalWordsToIndex As Integer
		Dim j As Integer
		Dim w As Integer
		Dim iArraySize As Integer
		Dim iItems() As Integer
		Dim iCount As Integer
		Dim k As Integer
		Dim iLabelPosition As Integer
		Dim dTotalLabels() As Double
		Dim iCountMale() As Integer
		Dim iCountFemale() As Integer
		Dim bIncludeTotalAndOtherCodes As Boolean
		Dim sMale As String = ""
		Dim sFemale As String = ""
		Dim LabelTermVector(,) As Double = Nothing
		Dim LabelLabelMatrix(,) As Double
		Dim sLabelsForPajekFile() As String
		Dim LabelLabelMatrixForMaximalSpanningTree(,) As Double
		Dim sNodeGenderCode() As String
		
		' Passed as False, so total and other codes are left out of the gender information.
		bIncludeTotalAndOtherCodes = False
		
		'load the gender names
		Call modRSSData.LoadGenderInformation(bIncludeTotalAndOtherCodes, sMale, sFemale, False)
		
		' Similarity between labels needs at least two rows, so nothing is built or saved below
		' this count.
		If iLabelsCount < 2 Then
			MsgBox("At least two different labels are needed to create label similarity network!")
			Exit Sub
		End If
		
		' UBound returns -1 for an empty array, so an empty list falls back to every term within
		' the frequency range.
		If sTermsToIndex Is Nothing = False AndAlso Not UBound(sTermsToIndex) < 0 Then
			iTotalWordsToIndex = UBound(sTermsToIndex)
		Else
			'count terms in range
			For w = 1 To igVocabTotalWords
				If igVocabCount(w) >= iMinTermFrequency Then
					If igVocabCount(w) <= iMaxTermFrequency Then
						iTotalWordsToIndex = iTotalWordsToIndex + 1
					End If
				End If
			Next w
			' Stopping here also keeps the progress percentage below from dividing by zero.
			If iTotalWordsToIndex = 0 Then
				MsgBox("No terms found in range " & CStr(iMinTermFrequency) & " to " & _
					CStr(iMaxTermFrequency) & " to index!")
				Exit Sub
			End If
		End If
		
		'DrugName Label Matrix
		
		'count total number of drug label hits in postsextended
		'add up all posts mentioning to get overall size of each mention matrix
		iArraySize = 1000000
		' Sized once for up to 1,000,000 posts and then reused for every term.
		ReDim iItems(iArraySize)
		
		'initialise the matrices
		frmMain.Text = "Making LabelTermVector array of size " & CStr(iLabelsCount + 1) & " by " & CStr(iTotalWordsToIndex + 1) & " If this fails, try increasing min term frequency"
		' Lets the title update paint before the possibly very large allocation below.
		System.Windows.Forms.Application.DoEvents()
		Try
			' The array holds (labels + 2) × (terms + 2) doubles of 8 bytes each. For example,
			' 1,000 labels and 50,000 terms need about 400 MB. Rows 1 to iLabelsCount are the ones
			' filled.
			ReDim LabelTermVector(iLabelsCount + 1, iTotalWordsToIndex + 1)
		Catch e As Exception
			MsgBox("Sorry, there are too many labels to process: " & CStr(iLabelsCount) & vbCrLf & "Please restart Mozdeh, reload the project and try to create a different type of network")
			End
		End Try
		' Indexed by label position, 1 to iLabelsCount, like the rows of LabelTermVector.
		ReDim iCountMale(iLabelsCount + 1)
		ReDim iCountFemale(iLabelsCount + 1)
		
		frmMain.Text = "Making network"
		System.Windows.Forms.Application.DoEvents()
		
		If sTermsToIndex Is Nothing = False AndAlso Not UBound(sTermsToIndex) < 0 Then
			'loop through specified list of terms
			For i = 0 To UBound(sTermsToIndex)
				j = 0
				' Only terms with a vocabulary position of 0 or more are counted. Other terms
				' leave their column all zero.
				w = modDynamicVocabulary.i_FindWordInVocabularyOrAddIt(sTermsToIndex(i), j) ' pos of the word in the global word list
				If w >= 0 Then
					j = 0
					' The call fills iItems from index 1 to iCount, which is why the loop below
					' starts at 1.
					Call modRSSItemsIndex.GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(w, iItems, iCount, iArraySize, j)
					For k = 1 To iCount
						'some labels contain apostrophes that mess up Trie search by SQL
						iLabelPosition = Trie.i_GetTriePositionForString( _
						modRSSData.sgFeedTopic(modRSSItemFeedIndex.igFeedOfItem(iItems(k))), _
						sLabels, iLabelsLessPtr, iLabelsMorePtr, iLabelsCount, True)
						' A post whose feed topic is not among sLabels returns a position of 0 or
						' less and is ignored, both for the term counts and for gender.
						If iLabelPosition > 0 Then
							' A cell holds the number of returned posts under this label that
							' contain term i. Column i is the term's position in sTermsToIndex,
							' starting at 0.
							LabelTermVector(iLabelPosition, i) = LabelTermVector(iLabelPosition, i) + 1
							'For completeness, could check that gender of the feed is known
							'although only really necessary for specific feeds
							Select Case modRSSData.igFeedGender(modRSSItemFeedIndex.igFeedOfItem(iItems(k)))
								Case modRSSData.MALE
									' Gender counts rise once per matching term in a post, not
									' once per post. A male post holding 3 indexed terms adds 3 to
									' iCountMale, so the counts weight posts by how many indexed
									' terms they contain.
									iCountMale(iLabelPosition) = iCountMale(iLabelPosition) + 1
								Case modRSSData.FEMALE
									iCountFemale(iLabelPosition) = iCountFemale(iLabelPosition) + 1
							End Select
						End If
					Next k
					' Resetting the count keeps a stale total from carrying into the next term.
					' The next call refills iItems from index 1.
					iCount = 0 'free the array
				End If
			Next i
		Else 'loop through every term with frequency in range
			i = -1 'will first be increased to zero below
			For w = 1 To igVocabTotalWords
				If igVocabCount(w) >= iMinTermFrequency Then
					If igVocabCount(w) <= iMaxTermFrequency Then
						' Columns are numbered from 0 in the order the in-range terms occur in the
						' vocabulary. This matches the zero-based columns used when a term list is
						' supplied.
						i = i + 1
						If (i Mod 100) = 0 Then
							' Progress shows every 100 in-range terms. For example, 300 of 1200
							' displays "300/1200 25.0%".
							frmMain.Text = CStr(i) & "/" & CStr(iTotalWordsToIndex) & " " & Format(i / iTotalWordsToIndex, "0.0%")
							System.Windows.Forms.Application.DoEvents()
						End If
						'could speed this up by selecting item id, feedid, feedname directly from items given wordid
						j = 0
						Call modRSSItemsIndex.GetArrayOfRSSItemsInSubprojectContainingWordForwardFastAccessLeaveFileOpen(w, iItems, iCount, iArraySize, j)
						For k = 1 To iCount
							'some labels contain apostrophes that mess up Trie search by SQL
							iLabelPosition = Trie.i_GetTriePositionForString( _
							modRSSData.sgFeedTopic(modRSSItemFeedIndex.igFeedOfItem(iItems(k))), _
							sLabels, iLabelsLessPtr, iLabelsMorePtr, iLabelsCount, True)
							If iLabelPosition > 0 Then
								LabelTermVector(iLabelPosition, i) = LabelTermVector(iLabelPosition, i) + 1
								'For completeness, could check that gender of the feed is known
								'although only really necessary for specific feeds
								Select Case modRSSData.igFeedGender(modRSSItemFeedIndex.igFeedOfItem(iItems(k)))
									Case modRSSData.MALE
										iCountMale(iLabelPosition) = iCountMale(iLabelPosition) + 1
									Case modRSSData.FEMALE
										iCountFemale(iLabelPosition) = iCountFemale(iLabelPosition) + 1
								End Select
							End If
						Next k
						iCount = 0 'free the array
					End If
				End If
			Next w
		End If
		
		'calculate label vector lengths
		ReDim dTotalLabels(iLabelsCount)
		CalculateVectorLengths(LabelTermVector, 1, iLabelsCount, 0, iTotalWordsToIndex, dTotalLabels)
		
		'term-to-document frequency-inverse document freq weighting
		ConvertToTFIDF(LabelTermVector, 1, iLabelsCount, 0, iTotalWordsToIndex)
		
		'calculate new vector lengths for the transformed labels
		CalculateVectorLengths(LabelTermVector, 1, iLabelsCount, 0, iTotalWordsToIndex, dTotalLabels)
		
		'cosine similarity
		ReDim LabelLabelMatrix(iLabelsCount, iLabelsCount)
		' The cosine must use lengths taken after the TF-IDF step, so the order TF-IDF, then
		' lengths, then cosine must be kept.
		CalculateCosineSimilarity(LabelTermVector, 1, iLabelsCount, 0, iTotalWordsToIndex, dTotalLabels, LabelLabelMatrix)
		
		'save matrix for other use
		SaveSimilarityMatrix(LabelLabelMatrix, 1, iLabelsCount, sLabels, s_ChopFileNameExtension(sSaveFile) & "_matrix.txt")
		
		'Save the network
		
		'delete the double speech marks in the labels
		ReDim sLabelsForPajekFile(iLabelsCount)
		For i = 1 To iLabelsCount
			' Double quotes are removed because Pajek files put double quotes around node labels.
			sLabelsForPajekFile(i) = sLabels(i).Replace("""", "")
		Next i
		
		' Scaling happens after the cosine step, so only the saved node values see lengths scaled
		' to 100. The similarities were already computed from the unscaled lengths.
		Call ScaleVectorLengths(dTotalLabels, 1, iLabelsCount, 100)
		
		'need to create a copy of the sim matrix just in case it gets sparsified by MakeMaximalSpanningTree
		ReDim LabelLabelMatrixForMaximalSpanningTree(iLabelsCount, iLabelsCount)
		' Take this copy before any SetLowValuesToZero call below, because those calls thin
		' LabelLabelMatrix itself, and the spanning tree must start from the full cosine
		' similarities.
		For i = 1 To iLabelsCount
			For j = 1 To iLabelsCount
				LabelLabelMatrixForMaximalSpanningTree(i, j) = LabelLabelMatrix(i, j)
			Next j
		Next i
		
		'save the complete similarity matrix created by cosine sim
		ReDim sNodeGenderCode(iLabelsCount)
		' Node gender codes are worked out once here and reused for every saved network below.
		Call GenderColouring(iCountFemale, iCountMale, iLabelsCount, sNodeGenderCode)
		' The complete network is written to sSaveFile itself. The sparser versions get their own
		' names derived from it.
		SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelsForPajekFile, dTotalLabels, sNodeGenderCode, iLabelsCount, LabelLabelMatrix, sSaveFile, False, True)
		
		Call SaveMatrixToMatrixFile(sLabelsForPajekFile, LabelLabelMatrix, iLabelsCount, s_ChopFileNameExtension(sSaveFile) & "_TdfIdfCosSimMat.txt")
		
        'view the new network
        If iLabelsCount >= 200 Then
            ' With 200 or more labels the user is asked first, and only Yes opens the viewer. No
            ' and Cancel just skip viewing, and the remaining files are still saved.
            If MsgBox("View the new network now? It has " & CStr(iLabelsCount) & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Dim newNetwork As New Network
                newNetwork.sgPajekFileToLoad = sSaveFile
                newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                newNetwork.Show()
                ' Lets the new form handle pending messages before the layout runs on it.
                System.Windows.Forms.Application.DoEvents()
                Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                Call newNetwork.StretchNetworkToFillScreen(0, 0)
                newNetwork.BringToFront()
            End If
        Else
            ' Below 200 labels the viewer opens without asking.
            Dim newNetwork As New Network
            newNetwork.sgPajekFileToLoad = sSaveFile
            newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
            newNetwork.Show()
            System.Windows.Forms.Application.DoEvents()
            Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
            Call newNetwork.StretchNetworkToFillScreen(0, 0)
            newNetwork.BringToFront()
        End If

		'create sparser versions of the network
		If iLabelsCount >= 5 Then
			' With fewer than 5 labels, only the complete network and the matrix files are saved.
			Dim sSparserNetwork As String
            sSparserNetwork = s_ChopFileNameExtension(sSaveFile) & ".75sparse" & ".net"
            ' Each threshold is applied to the matrix already thinned by the previous call, so the
            ' thresholds must stay in ascending order (0.75, 0.9, 0.95, 0.99) for each file to
            ' match its own cutoff.
            Call SetLowValuesToZero(LabelLabelMatrix, iLabelsCount, 0.75, True)
            Call SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelsForPajekFile, dTotalLabels, sNodeGenderCode, iLabelsCount, LabelLabelMatrix, sSparserNetwork, False, True)
            If iLabelsCount >= 200 Then
                If MsgBox("View the new network now? It has " & CStr(iLabelsCount) & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    Dim newNetwork As New Network
                    newNetwork.sgPajekFileToLoad = sSparserNetwork
                    newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                    newNetwork.Show()
                    System.Windows.Forms.Application.DoEvents()
                    Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                    Call newNetwork.StretchNetworkToFillScreen(0, 0)
                    newNetwork.BringToFront()
                End If
            Else
                Dim newNetwork As New Network
                newNetwork.sgPajekFileToLoad = sSparserNetwork
                newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                newNetwork.Show()
                System.Windows.Forms.Application.DoEvents()
                Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                Call newNetwork.StretchNetworkToFillScreen(0, 0)
                newNetwork.BringToFront()
            End If
            sSparserNetwork = s_ChopFileNameExtension(sSaveFile) & ".90sparse" & ".net"
            Call SetLowValuesToZero(LabelLabelMatrix, iLabelsCount, 0.9, True)
            Call SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelsForPajekFile, dTotalLabels, sNodeGenderCode, iLabelsCount, LabelLabelMatrix, sSparserNetwork, False, True)
            If iLabelsCount >= 200 Then
                If MsgBox("View the new network now? It has " & CStr(iLabelsCount) & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    Dim newNetwork As New Network
                    newNetwork.sgPajekFileToLoad = sSparserNetwork
                    newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                    newNetwork.Show()
                    System.Windows.Forms.Application.DoEvents()
                    Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                    Call newNetwork.StretchNetworkToFillScreen(0, 0)
                    newNetwork.BringToFront()
                End If
            Else
                Dim newNetwork As New Network
                newNetwork.sgPajekFileToLoad = sSparserNetwork
                newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                newNetwork.Show()
                System.Windows.Forms.Application.DoEvents()
                Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                Call newNetwork.StretchNetworkToFillScreen(0, 0)
                newNetwork.BringToFront()
            End If
            sSparserNetwork = s_ChopFileNameExtension(sSaveFile) & ".95sparse" & ".net"
            Call SetLowValuesToZero(LabelLabelMatrix, iLabelsCount, 0.95, True)
            Call SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelsForPajekFile, dTotalLabels, sNodeGenderCode, iLabelsCount, LabelLabelMatrix, sSparserNetwork, False, True)
            If iLabelsCount >= 200 Then
                If MsgBox("View the new network now? It has " & CStr(iLabelsCount) & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    Dim newNetwork As New Network
                    newNetwork.sgPajekFileToLoad = sSparserNetwork
                    newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                    newNetwork.Show()
                    System.Windows.Forms.Application.DoEvents()
                    Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                    Call newNetwork.StretchNetworkToFillScreen(0, 0)
                    newNetwork.BringToFront()
                End If
            Else
                Dim newNetwork As New Network
                newNetwork.sgPajekFileToLoad = sSparserNetwork
                newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                newNetwork.Show()
                System.Windows.Forms.Application.DoEvents()
                Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                Call newNetwork.StretchNetworkToFillScreen(0, 0)
                newNetwork.BringToFront()
            End If
            ' This is the sparsest threshold. Lines below 99% of the maximum are dropped, as
            ' stated in the closing message.
            sSparserNetwork = s_ChopFileNameExtension(sSaveFile) & ".99sparse" & ".net"
            Call SetLowValuesToZero(LabelLabelMatrix, iLabelsCount, 0.99, True)
            Call SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelsForPajekFile, dTotalLabels, sNodeGenderCode, iLabelsCount, LabelLabelMatrix, sSparserNetwork, False, True)
            If iLabelsCount >= 200 Then
                If MsgBox("View the new network now? It has " & CStr(iLabelsCount) & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    Dim newNetwork As New Network
                    newNetwork.sgPajekFileToLoad = sSparserNetwork
                    newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                    newNetwork.Show()
                    System.Windows.Forms.Application.DoEvents()
                    Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                    Call newNetwork.StretchNetworkToFillScreen(0, 0)
                    newNetwork.BringToFront()
                End If
            Else
                Dim newNetwork As New Network
                newNetwork.sgPajekFileToLoad = sSparserNetwork
                newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                newNetwork.Show()
                System.Windows.Forms.Application.DoEvents()
                Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                Call newNetwork.StretchNetworkToFillScreen(0, 0)
                newNetwork.BringToFront()
            End If
            sSparserNetwork = s_ChopFileNameExtension(sSaveFile) & ".spanning" & ".net"
			' This works on the unthinned copy, so the spanning tree does not depend on the sparse
			' thresholds above.
			Call MakeMaximalSpanningTree(LabelLabelMatrixForMaximalSpanningTree, iLabelsCount, False)
			Call SaveMatrixToPajekFileGenericWithNodeInfo(False, sLabelsForPajekFile, dTotalLabels, sNodeGenderCode, iLabelsCount, LabelLabelMatrixForMaximalSpanningTree, sSparserNetwork, False, True)
            If iLabelsCount >= 200 Then
                If MsgBox("View the new network now? It has " & CStr(iLabelsCount) & " nodes." & vbCrLf & vbCrLf & sSaveFile, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    Dim newNetwork As New Network
                    newNetwork.sgPajekFileToLoad = sSparserNetwork
                    newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                    newNetwork.Show()
                    System.Windows.Forms.Application.DoEvents()
                    Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                    Call newNetwork.StretchNetworkToFillScreen(0, 0)
                    newNetwork.BringToFront()
                End If
            Else
                Dim newNetwork As New Network
                newNetwork.sgPajekFileToLoad = sSparserNetwork
                newNetwork.WindowState = System.Windows.Forms.FormWindowState.Normal
                newNetwork.Show()
                System.Windows.Forms.Application.DoEvents()
                Call newNetwork.RunFruchtermanReingoldLayoutOnCurrentGraph(False, False, True)
                Call newNetwork.StretchNetworkToFillScreen(0, 0)
                newNetwork.BringToFront()
            End If
		End If
		MsgBox("Mozdeh has created multiple networks from the same data, each network using different similarity thresholds. The main cosine similarity network saved to " & vbCrLf & sSaveFile & vbCrLf & "1) Complete network of all nodes and arrows" & vbCrLf & "2) Sparse network (75%), only including lines that are at least 75% as strong as the maximum" & vbCrLf & "3) Sparse network (90%), as above" & vbCrLf & "4) Sparse network (95%), as above" & vbCrLf & "5) Sparse network (99%), as above" & vbCrLf & "6) Maximal spanning tree, drawing the strongest lines first and not drawing arrows making loops" & vbCrLf & "The networks can be viewed in Mozdeh, Gephi, Pajek, UCINET or any program importing Pajek files.")
		Exit Sub
	End Sub
End Class
