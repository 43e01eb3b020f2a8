Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports stdole
Imports Microsoft.Win32
Imports System.Math

Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds raw, TF-normalised and, when a basic query is given, query-normalised co-occurrence
    ''' networks for the terms in sQueryListFirstBlank(1..n) and saves them. Entry 0 of the list is
    ''' ignored, and a list with no entry at index 1 produces nothing.
    ''' </summary>
    Public Sub MakeWordFreqMatrix(ByRef sQueryListFirstBlank() As String, ByRef sBasicQuery As String, ByRef sSavePajekFile As String, _
                              ByRef sSavePajekFileTFNormalised As String, ByRef sSavePajekFileQueryNormalised As String, ByRef frmForm As frmSearch)
        'This generates a set of co-occurrence matrices
        Dim i As Integer
        Dim j As Integer
        Dim iMatch() As Integer
        Dim iMatchWithBasicQuery() As Integer ' Used to find BasicQueryAndTerm
        Dim iMatchWithBasicQueryCount As Integer ' Used to find BasicQueryAndTerm
        Dim sQuery As String
        Dim sQueryAndTerm As String
        Dim iMatchCount As Integer
        Dim iMatchOrgAndCountWithBasicQuery As Integer
        Dim sQueryOrgAndTerm As String
        Dim iMatchCount2 As Integer
        Dim iFeedID As Integer

        'For creating a weighted network with no edges between items if the weight is lower than that expected at random
        Dim iOverallWordFrequency(,) As Integer
        Dim iCoMatchWithBasicQuery(,) As Integer
        Dim fCoMatchWeights(,) As Double 'TF network
        Dim fCoMatchWeightsWithBasicQuery(,) As Double 'Query-normalised network
        Dim fMaxTermFreq() As Single
        Dim fTotalRSSItemsContainingTerms() As Single
        Dim fLogNormalisedMaxTermFreq() As Single
        Dim fOverallMaxMatch As Single
        Dim iQueryCount As Integer
        Dim sQuery2 As String

        'Check query list has something in it
        If sQueryListFirstBlank Is Nothing OrElse UBound(sQueryListFirstBlank) < 1 Then
            Exit Sub
        End If

        ' Index 0 of every array is left unused to match the blank first entry of the query list,
        ' so nodes run from 1 to UBound.
        ReDim iOverallWordFrequency(UBound(sQueryListFirstBlank), UBound(sQueryListFirstBlank))
        ReDim iCoMatchWithBasicQuery(UBound(sQueryListFirstBlank), UBound(sQueryListFirstBlank))
        ReDim fCoMatchWeightsWithBasicQuery(UBound(sQueryListFirstBlank), UBound(sQueryListFirstBlank)) 'Query-normalised network
        ReDim fCoMatchWeights(UBound(sQueryListFirstBlank), UBound(sQueryListFirstBlank)) 'TF network
        ReDim fMaxTermFreq(UBound(sQueryListFirstBlank)) 'Stores the maximum edge weight of each term
        ReDim fTotalRSSItemsContainingTerms(UBound(sQueryListFirstBlank))
        ReDim fLogNormalisedMaxTermFreq(UBound(sQueryListFirstBlank))

        LoadSubProjectIfSpecified()
        WordFrequencyComparison.bgRestartWordFrequencyList = False
        LoadVocabItemCountsIfNecessary(Me)

        ' Val reads non-numeric text as 0, and 0 or less means no feed restriction, so the feed
        ' index is only loaded when needed.
        iFeedID = CInt(Val(txtFeedIDToMatch.Text))
        If (iFeedID > 0) Then
            Call LoadIndexOfFeedsOfAllItemsFromFile()
        End If

        'For use with the ProgressBar
        Dim iMaxProgBar As Integer = (UBound(sQueryListFirstBlank) * UBound(sQueryListFirstBlank) - UBound(sQueryListFirstBlank)) / 2
        ' One step per unordered pair of terms, (n*n - n)/2, so 5 terms give 10 steps; n*n - n is
        ' always even, so the result is exact.
        ProgressBarStart(iMaxProgBar)

        'Find the number of RSS Items that match the Basic Query, if specified and stem if required
        If sBasicQuery <> "" Then
            iMatchCount = 0
            iMatchWithBasicQueryCount = 0
            sQuery = sBasicQuery
            If TextProcessing.bgBasicStemmingNoPlurals Then
                RemoveAllPlurals(sQuery)
            End If

            If TextProcessing.bgPorterWordStemming Then
                PorterAlgorithmWordList(sQuery)
            End If

            Call GetArrayOfRSSItemsContainingBooleanString((sQuery), iMatch, iMatchCount _
                                                              , iMatchWithBasicQuery, iMatchWithBasicQueryCount _
                                                              , iMatchOrgAndCountWithBasicQuery, iFeedID)
            ' iMatchCount2 holds the number of texts matching the basic query alone and is the
            ' denominator for P(pair | Q) below.
            iMatchCount2 = iMatchWithBasicQueryCount
            'Check that the query doesn't match all items

            If iMatchCount2 = igLastFeedItemIDUsed Then
                MsgBox("Can't use this option the basic query matches all texts in the project")
                Exit Sub
            End If
        End If

        'PROCESS
        'Find frequencies of each basic term
        For i = 1 To UBound(sQueryListFirstBlank)
            'Store the frequency of each term
            'Each term is stemmed if required
            If sBasicQuery <> "" Then
                sQuery2 = ("(" & sBasicQuery & ") AND (" & sQueryListFirstBlank(i) & ")").Trim
            Else
                sQuery2 = sQueryListFirstBlank(i)
            End If
            iMatchCount = 0
            iMatchWithBasicQueryCount = 0
            If TextProcessing.bgBasicStemmingNoPlurals Then
                RemoveAllPlurals(sQuery2)
            End If

            If TextProcessing.bgPorterWordStemming Then
                PorterAlgorithmWordList(sQuery2)
            End If

            ' The parentheses pass a copy, so the call cannot change sQuery2 even if that
            ' parameter is ByRef.
            Call GetArrayOfRSSItemsContainingBooleanString((sQuery2), iMatch, iMatchCount, iMatchWithBasicQuery _
                                                          , iMatchWithBasicQueryCount, iMatchOrgAndCountWithBasicQuery, iFeedID)
            ' Per-term text counts, later used as the denominators of the TF weight.
            fTotalRSSItemsContainingTerms(i) = iMatchWithBasicQueryCount

        Next i

        'Find frequencies of each unique combination of basic terms
        'and make the co-occurrence matrix
        'Matrix is symmetric so concentrate on top right corner
        For i = 1 To UBound(sQueryListFirstBlank)
            ' Only pairs with j > i are queried and then mirrored, so the diagonal stays 0 and no
            ' node gets a self-loop.
            For j = i + 1 To UBound(sQueryListFirstBlank)
                'Form boolean terms
                If sBasicQuery <> "" Then
                    ' sQueryAndTerm is assigned only when a basic query exists; otherwise it stays
                    ' empty, which skips the query-normalised block and leaves only the counter in
                    ' the caption.
                    sQueryAndTerm = "(" & sBasicQuery & ") AND (" & sQueryListFirstBlank(i) & " AND " & sQueryListFirstBlank(j) & ")"
                    sQueryAndTerm = sQueryAndTerm.Trim
                End If
                sQueryOrgAndTerm = sQueryListFirstBlank(i) & " AND " & sQueryListFirstBlank(j)
                iQueryCount += 1
                'Set form caption
                frmForm.Text = iQueryCount & "/" & iMaxProgBar & ": " & sQueryAndTerm
                ProgressBarContinue(iQueryCount)
                ' Lets the caption and progress bar repaint during a long run; other form events
                ' can also run at this point.
                Application.DoEvents()

                iMatchCount = 0
                iMatchWithBasicQueryCount = 0
                If TextProcessing.bgBasicStemmingNoPlurals Then
                    RemoveAllPlurals(sQueryOrgAndTerm)
                End If

                If TextProcessing.bgPorterWordStemming Then
                    PorterAlgorithmWordList(sQueryOrgAndTerm)
                End If
                Call GetArrayOfRSSItemsContainingBooleanString((sQueryOrgAndTerm), iMatch, iMatchCount, iMatchWithBasicQuery, iMatchWithBasicQueryCount, iMatchOrgAndCountWithBasicQuery, iFeedID)

                'Store the total number of RSS Items that matched the pair of terms
                iOverallWordFrequency(j, i) = iMatchWithBasicQueryCount 'Symmetric graph
                iOverallWordFrequency(i, j) = iOverallWordFrequency(j, i)

                'TF-normalised edge weight
                If fTotalRSSItemsContainingTerms(i) > 0 AndAlso fTotalRSSItemsContainingTerms(j) > 0 Then
                    ' TF weight is the pair count divided by the product of the two single-term
                    ' counts, so 6 shared texts for terms in 20 and 30 texts gives 6/600 = 0.01.
                    ' The guard avoids dividing by zero when either term matches nothing.
                    fCoMatchWeights(i, j) = iOverallWordFrequency(i, j) / (fTotalRSSItemsContainingTerms(i) * fTotalRSSItemsContainingTerms(j))
                Else
                    fCoMatchWeights(i, j) = 0
                End If
                fCoMatchWeights(j, i) = fCoMatchWeights(i, j)

                'Store max weights for term 1 and term 2 seperately for normalisation
                If fCoMatchWeights(i, j) > fMaxTermFreq(i) Then
                    fMaxTermFreq(i) = CSng(fCoMatchWeights(i, j))
                End If
                If fCoMatchWeights(i, j) > fMaxTermFreq(j) Then
                    fMaxTermFreq(j) = CSng(fCoMatchWeights(i, j))
                End If

                'Find the number of RSS Items that match the QueryAndTerm and BasicQuery if specified
                If sQueryAndTerm <> "" Then
                    iMatchCount = 0
                    iMatchWithBasicQueryCount = 0
                    If TextProcessing.bgBasicStemmingNoPlurals Then
                        RemoveAllPlurals(sQueryAndTerm)
                    End If
                    If TextProcessing.bgPorterWordStemming Then
                        PorterAlgorithmWordList(sQueryAndTerm)
                    End If
                    Call GetArrayOfRSSItemsContainingBooleanString((sQueryAndTerm), iMatch, iMatchCount, iMatchWithBasicQuery, iMatchWithBasicQueryCount, iMatchOrgAndCountWithBasicQuery, iFeedID)
                    iCoMatchWithBasicQuery(j, i) = iMatchWithBasicQueryCount 'Symmetric graph may not be required for this matrix
                    iCoMatchWithBasicQuery(i, j) = iCoMatchWithBasicQuery(j, i)
                    'Calculate query-normalised edge weight
                    If (iCoMatchWithBasicQuery(j, i) / iMatchCount2 > (iOverallWordFrequency(i, j) - iCoMatchWithBasicQuery(j, i)) / (igLastFeedItemIDUsed - iMatchCount2)) Then
                        'If Q[X & Y, Q] / Q[Q} > Q[X & Y, Z] / Z[Q] then calculate
                        'Q[X & Y, Q] / Q[Q} - Q[X & Y, Z] / Z[Q] (i.e. P(X & Y | Q) - P(X & Y| Z))

                        fCoMatchWeightsWithBasicQuery(i, j) = iCoMatchWithBasicQuery(j, i) / iMatchCount2
                        fCoMatchWeightsWithBasicQuery(i, j) = fCoMatchWeightsWithBasicQuery(i, j) - ((iOverallWordFrequency(i, j) - iCoMatchWithBasicQuery(j, i)) / (igLastFeedItemIDUsed - iMatchCount2))
                    Else
                        fCoMatchWeightsWithBasicQuery(i, j) = 0
                    End If
                    fCoMatchWeightsWithBasicQuery(j, i) = fCoMatchWeightsWithBasicQuery(i, j)
                End If

            Next j
        Next i

        'Calculate the normalised weights
        For i = 1 To UBound(sQueryListFirstBlank)
            If fMaxTermFreq(i) > fOverallMaxMatch Then
                fOverallMaxMatch = fMaxTermFreq(i)
            End If
        Next i
        For i = 1 To UBound(sQueryListFirstBlank)
            ' Scales node values so the largest becomes 10 and the rest keep their proportions.
            If fOverallMaxMatch > 0 Then fMaxTermFreq(i) = fMaxTermFreq(i) / fOverallMaxMatch * 10
        Next
        'Log the normalised values for network analysis
        For i = 1 To UBound(sQueryListFirstBlank)
            ' Log(1 + x) keeps 0 at 0 and maps the 0 to 10 range onto 0 to about 2.40.
            fLogNormalisedMaxTermFreq(i) = CSng(Log(1 + fMaxTermFreq(i)))
        Next i

        'Display edges in Pajek format, symmetric networks produced for PageRank and pagerank code requires subtraction of 1 from the normal start index of 1
        Call Matrices.SaveMatrixToPajekFileGenericWithNodeInfo(False, sQueryListFirstBlank, fMaxTermFreq, Nothing, UBound(sQueryListFirstBlank), iOverallWordFrequency, sSavePajekFile, True, False)
        'Display edges in matrix format
        Call Matrices.SaveMatrixToMatrixFile(sQueryListFirstBlank, iOverallWordFrequency, UBound(sQueryListFirstBlank), s_ChopFileNameExtension(sSavePajekFile) & " matrix.txt")
        'Display edges in Pajek format, symmetric networks produced for PageRank and pagerank code requires subtraction of 1 from the normal start index of 1
        Call Matrices.SaveMatrixToPajekFileGenericWithNodeInfo(False, sQueryListFirstBlank, fLogNormalisedMaxTermFreq, Nothing, UBound(sQueryListFirstBlank), fCoMatchWeights, sSavePajekFileTFNormalised, False, False)
        ' The query-normalised network and its matrix are written only when a basic query was
        ' given.
        If sBasicQuery <> "" Then
            'Display edges in Pajek format, symmetric networks produced for PageRank and pagerank code requires subtraction of 1 from the normal start index of 1
            Call Matrices.SaveMatrixToPajekFileGenericWithNodeInfo(False, sQueryListFirstBlank, fLogNormalisedMaxTermFreq, Nothing, UBound(sQueryListFirstBlank), fCoMatchWeightsWithBasicQuery, sSavePajekFileQueryNormalised, False, False)
            'Display edges in matrix format
            Call Matrices.SaveMatrixToMatrixFile(sQueryListFirstBlank, iCoMatchWithBasicQuery, UBound(sQueryListFirstBlank), s_ChopFileNameExtension(sSavePajekFileQueryNormalised) & " with query matrix.txt")
        End If
        ProgressBarStop()
    End Sub

    ''' <summary>
    ''' Red marks any choice other than the first item. This handler does not set bgParameterChange.
    ''' </summary>
    Private Sub cboFirstDate_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFirstDate.SelectedIndexChanged
        If cboFirstDate.SelectedIndex > 0 Then
            cboFirstDate.ForeColor = System.Drawing.Color.Red
        Else
            cboFirstDate.ForeColor = System.Drawing.Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Black only for 1; any other value, including blank text, which Val reads as 0, shows red.
    ''' This handler does not set bgParameterChange.
    ''' </summary>
    Private Sub txtFirstFeedToShow_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFirstFeedToShow.TextChanged
        Try
            If Val(txtFirstFeedToShow.Text) <> 1 Then
                txtFirstFeedToShow.ForeColor = System.Drawing.Color.Red
            Else
                txtFirstFeedToShow.ForeColor = System.Drawing.Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboUserCountry_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboUserCountry.SelectedIndexChanged
        bgParameterChange = True
    End Sub

    ''' <summary>
    ''' Each of these filters changes which texts match (or, for the random sample count, which
    ''' are saved), so the next search runs again.
    ''' </summary>
    Private Sub Filter_Changed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboGender.SelectedIndexChanged, cboSubProject.SelectedIndexChanged, chkFilterOutDuplicates.CheckedChanged, chkHideBlankResults.CheckStateChanged, txtURLPart.TextChanged, txtRandomTweetsToSave.TextChanged
        bgParameterChange = True
    End Sub

    ''' <summary>
    ''' Hashtags and @s are hidden or shown in the list only, so the current page is shown again.
    ''' </summary>
    Private Sub chkHideHashtagsAndAts_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHideHashtagsAndAts.CheckedChanged
        If igCurrentSearchMatchesCount > 0 Then BooleanWordSearch(2, True, 0, "")
    End Sub

    ''' <summary>
    ''' Red marks a value other than 1 on both the box and its label.
    ''' </summary>
    Private Sub txtMinPos_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMinPos.TextChanged
        bgParameterChange = True
        Try
            If Val(txtMinPos.Text) <> 1 Then
                txtMinPos.ForeColor = System.Drawing.Color.Red
            Else
                txtMinPos.ForeColor = System.Drawing.Color.Black
            End If
            If Val(txtMinPos.Text) <> 1 Then
                lblMinPos.ForeColor = System.Drawing.Color.Red
            Else
                lblMinPos.ForeColor = System.Drawing.Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Red marks a value other than 5 on both the box and its label.
    ''' </summary>
    Private Sub txtMaxPos_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMaxPos.TextChanged
        bgParameterChange = True
        Try
            If Val(txtMaxPos.Text) <> 5 Then
                txtMaxPos.ForeColor = System.Drawing.Color.Red
            Else
                txtMaxPos.ForeColor = System.Drawing.Color.Black
            End If
            If Val(txtMaxPos.Text) <> 5 Then
                lblMaxPos.ForeColor = System.Drawing.Color.Red
            Else
                lblMaxPos.ForeColor = System.Drawing.Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Red marks a value other than 1 on both the box and its label.
    ''' </summary>
    Private Sub txtMinNeg_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMinNeg.TextChanged
        bgParameterChange = True
        Try
            If Val(txtMinNeg.Text) <> 1 Then
                txtMinNeg.ForeColor = System.Drawing.Color.Red
            Else
                txtMinNeg.ForeColor = System.Drawing.Color.Black
            End If
            If Val(txtMinNeg.Text) <> 1 Then
                lblMinNeg.ForeColor = System.Drawing.Color.Red
            Else
                lblMinNeg.ForeColor = System.Drawing.Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Red marks a value other than 5 on both the box and its label.
    ''' </summary>
    Private Sub txtMaxNeg_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMaxNeg.TextChanged
        bgParameterChange = True
        Try
            If Val(txtMaxNeg.Text) <> 5 Then
                txtMaxNeg.ForeColor = System.Drawing.Color.Red
            Else
                txtMaxNeg.ForeColor = System.Drawing.Color.Black
            End If
            If Val(txtMaxNeg.Text) <> 5 Then
                lblMaxNeg.ForeColor = System.Drawing.Color.Red
            Else
                lblMaxNeg.ForeColor = System.Drawing.Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtSearch_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearch.TextChanged
        Try
            'This should displayed the selected item in the subproject list box if there is one
            Call ShowSentimentIfNecessary()
            Call ShowSelectedSubproject()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lnkResourceLink_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkResourceLink.LinkClicked
        If sgResourceLink <> "" Then
            Call ActivateLinkLabelLink(lnkResourceLink, sgResourceLink)
        End If
    End Sub

    ''' <summary>
    ''' With no sLink the label's own text is opened. A failed start is reported in a message box
    ''' instead of being thrown.
    ''' </summary>
    Private Sub ActivateLinkLabelLink(ByRef lklLinkLabel As System.Windows.Forms.LinkLabel, Optional ByRef sLink As String = "")
        '-------------------------------------------------------------------------------
        ' ESTABLISH A CONNECTION TO THE WEB LINK WITHIN THE CONTROL
        '-------------------------------------------------------------------------------

        ' Set the visited property of the Link Label control to true. In the
        ' LinkVisited property of the Link Label control is set to true, the text 
        ' assigned to the Web link appears purple, otherwise it appears blue.
        lklLinkLabel.LinkVisited = True

        ' Attempt to start the default web browser with the url assigned to the Web
        ' link within the control. If the Web browser fails to load the URL, 
        ' display a message box to the user indicating the error.
        If sLink <> "" Then 'Use this as the link
            Try
                Process.Start(sLink)

            Catch exc As Exception
                MessageBox.Show("Unable to open link " & sLink)
            End Try
        Else 'Use the link label text as the link
            Try
                Process.Start(lklLinkLabel.Text)

            Catch exc As Exception
                MessageBox.Show("Unable to open link " & lklLinkLabel.Text)
            End Try
        End If
    End Sub

    Private Sub cboFeedTypeName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFeedTypeName.SelectedIndexChanged
        bgParameterChange = True
    End Sub

    ''' <summary>
    ''' Positive 3 to 5 with negative 1 to 2.
    ''' </summary>
    Private Sub cmdPositiveSentiment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPositiveSentiment.Click
        'range will be from 3 to 5 but this needs to be able to handle chart for all sentiments too
        Dim sMinPos As String = "3"
        Dim sMaxPos As String = "5"
        Dim sMinNeg As String = "1"
        Dim sMaxNeg As String = "2"
        Call SetSentimentRange(sMinPos, sMaxPos, sMinNeg, sMaxNeg)
    End Sub

    ''' <summary>
    ''' Each assignment raises TextChanged when the text differs, which updates the colours and sets
    ''' bgParameterChange.
    ''' </summary>
    Private Sub SetSentimentRange(ByRef sMinPos As String, ByRef sMaxPos As String, ByRef sMinNeg As String, ByRef sMaxNeg As String)
        'Set values and validate
        txtMinPos.Text = sMinPos
        txtMaxPos.Text = sMaxPos
        txtMinNeg.Text = sMinNeg
        txtMaxNeg.Text = sMaxNeg
    End Sub

    ''' <summary>
    ''' Negative 3 to 5 with positive 1 to 2.
    ''' </summary>
    Private Sub cmdNegativeSentiment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNegativeSentiment.Click
        Dim sMinPos As String = "1"
        Dim sMaxPos As String = "2"
        Dim sMinNeg As String = "3"
        Dim sMaxNeg As String = "5"
        Call SetSentimentRange(sMinPos, sMaxPos, sMinNeg, sMaxNeg)
    End Sub

    ''' <summary>
    ''' All four limits set to 1.
    ''' </summary>
    Private Sub cmdObjective_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdObjective.Click
        Dim sMinPos As String = "1"
        Dim sMaxPos As String = "1"
        Dim sMinNeg As String = "1"
        Dim sMaxNeg As String = "1"
        Call SetSentimentRange(sMinPos, sMaxPos, sMinNeg, sMaxNeg)
    End Sub

    ''' <summary>
    ''' Full 1 to 5 range for both scales.
    ''' </summary>
    Private Sub cmdAnySentiment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnySentiment.Click
        Dim sMinPos As String = "1"
        Dim sMaxPos As String = "5"
        Dim sMinNeg As String = "1"
        Dim sMaxNeg As String = "5"
        Call SetSentimentRange(sMinPos, sMaxPos, sMinNeg, sMaxNeg)
    End Sub

    Private Sub cboFeedTypeName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFeedTypeName.TextChanged
        bgParameterChange = True
    End Sub

    ''' <summary>
    ''' Only unchecking turns the text red; checking again leaves the colour as it is.
    ''' </summary>
    Private Sub chkAutomaticallyUpdateListWithNewQueries_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAutomaticallyUpdateListWithNewQueries.CheckedChanged
        If Not chkAutomaticallyUpdateListWithNewQueries.Checked Then
            txtWordFrequencyOfMatches.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Val returns 0 for non-numeric text, and an overflowing CInt is caught with iValue left at 0,
    ''' so both are rejected; Cancel keeps the focus in the box.
    ''' </summary>
    Private Sub txtRandomTweetsToSave_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtRandomTweetsToSave.Validating
        Dim iValue As Integer

        Try
            iValue = CInt(Val(txtRandomTweetsToSave.Text))
        Catch ex As Exception

        End Try

        If iValue < 1 Then
            MsgBox("Sorry, the number in the Texts to save box should be at least 1.", , txtRandomTweetsToSave.Text)
            eventArgs.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Sentiment strengths run from 1 to 5, so other values are refused and the focus stays in
    ''' the box.
    ''' </summary>
    Private Sub txtSentiment_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtMinPos.Validating, txtMaxPos.Validating, txtMinNeg.Validating, txtMaxNeg.Validating
        Dim txtBox As TextBox = eventSender
        Dim iValue As Integer

        Try
            iValue = CInt(Val(txtBox.Text))
        Catch ex As Exception

        End Try

        If iValue < 1 OrElse iValue > 5 Then
            MsgBox("Sorry, sentiment strengths run from 1 to 5.", , txtBox.Text)
            eventArgs.Cancel = True
        End If
    End Sub

    Private Sub lklblMozdehHelp_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklblMozdehHelp.LinkClicked
        Call ActivateLinkLabelLink(lklblMozdehHelp, twitter.sgMozdehUrl)
    End Sub

    Private Sub cboUserCountry_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cboUserCountry.Validating
        bgParameterChange = True
    End Sub

    ''' <summary>
    ''' Any text other than "Any" counts as a filter and shows red.
    ''' </summary>
    Private Sub cboGender_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cboGender.Validating
        bgParameterChange = True
        If cboGender.Text <> "Any" Then
            cboGender.ForeColor = System.Drawing.Color.Red
        Else
            cboGender.ForeColor = System.Drawing.Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Splits the text on single spaces, offers each wildcard term's vocabulary matches for
    ''' editing, and rewrites sText only if at least one term was replaced.
    ''' </summary>
    Public Sub PossiblyExpandWildcards(ByRef sText As String)
        Dim iCount As Integer
        Dim vTerms() As String
        Dim bExpanded As Boolean

        Dim sbWildcardsSoptions As New System.Text.StringBuilder(10000)
        Dim sWildcardAdd As String

        'Copied from GetVocabularyMatchesForWildcardTerm
        Dim iTotalMatches As Integer
        Dim iMatches As Integer
        Dim iMatchesMax As Integer
        Dim iSortedVocabIndex() As Integer
        Dim sSortedVocab() As String
        Dim iRank() As Integer
        Dim iLoop As Integer

        vTerms = sText.Split(" "c)
        iMatchesMax = 1000
        ' The arrays are 1-based with capacity 1000 and can be enlarged by the callee because they
        ' are passed ByRef.
        ReDim sSortedVocab(iMatchesMax)
        ReDim iSortedVocabIndex(iMatchesMax)

        For iCount = 0 To UBound(vTerms)
            ' IndexOf > 0 requires at least one character before the asterisk, so a term that
            ' starts with * or is only * is left unexpanded.
            If vTerms(iCount).IndexOf("*") > 0 Then
                Call GetVocabularyMatchesForWildcardTerm(vTerms(iCount), sSortedVocab, iSortedVocabIndex, iTotalMatches, iMatchesMax)
                If iTotalMatches > 0 Then
                    sWildcardAdd = s_ConvertArrayToList(sSortedVocab, 1, iTotalMatches, " ")
                    iMatches = iTotalMatches
                    ' At most 50 alternatives are listed in the prompt, but the editable default
                    ' still holds every match.
                    If iMatches > 50 Then iMatches = 50
                    ReDim iRank(iTotalMatches)

                    'Index array to be rearranged by the sort instead of the frequencies
                    For iLoop = 0 To iTotalMatches
                        iRank(iLoop) = iLoop
                    Next

                    ' Only iRank is reordered by frequency, so sSortedVocab keeps its found order
                    ' for the default text in the box.
                    Call Sort.QuickSortNumbersDescendingViaIndex(iSortedVocabIndex, iRank, 1, iTotalMatches)
                    For iLoop = 1 To iMatches
                        sbWildcardsSoptions.Append(sSortedVocab(iRank(iLoop)) & " " & CStr(iSortedVocabIndex(iRank(iLoop))))
                        If iLoop <> iTotalMatches Then sbWildcardsSoptions.Append("; ")
                    Next

                    'Offer the user the list of alternatives from which to choose
                    sWildcardAdd = InputBox("Replace " & vTerms(iCount) & " with " & CStr(iTotalMatches) & " words/freq" & vbNewLine & sbWildcardsSoptions.ToString & vbNewLine & "Or edit list in box below.", , sWildcardAdd)

                    ' An empty result, which is also what Cancel returns, keeps the original
                    ' wildcard term.
                    If sWildcardAdd <> "" Then
                        vTerms(iCount) = sWildcardAdd
                        bExpanded = True
                    End If
                End If
            End If
        Next
        If bExpanded Then
            'Convert the terms back into text and replace in original text box
            sText = s_ConvertArrayToList(vTerms, 0, UBound(vTerms), " ").Replace("  ", " ")
        End If
    End Sub

    Private Sub GetVocabularyMatchesForWildcardTerm(ByRef sTerm As String, ByRef sMatches() As String, ByRef iMatchesFreq() As Integer, ByRef iMatchesCount As Integer, ByRef iMatchesMax As Integer)
        ' Static, so the alphabetical index is built and sorted only on the first call (detected
        ' by iVocabIndex(1) still being 0). It is sized from igVocabTotalWords as it was at that
        ' time.
        Static iVocabIndex(igVocabTotalWords) As Integer    'Sorted word list

        Dim iFirstMatch As Integer     'Index position in vocabulary of the first word to start matching from
        Dim i As Integer           'Loop counter
        Dim sWord As String
        Dim iFails As Integer          'Controls exit from loop


        'Create array of indices into vocabulary list sorted into ascending alphabetical order
        ' Only needs to be done for the first keyword processed
        'iVocabIndex(i) = "Actual position in real vocabulary list of ith vocabulary word in ascending alphabetical order
        If iVocabIndex(1) = 0 Then
            For i = 1 To igVocabTotalWords
                iVocabIndex(i) = i
            Next
            Call Sort.QuickSortStringsViaIndex(sgVocab, iVocabIndex, 1, igVocabTotalWords)
        End If

        ' Trim removes only leading and trailing asterisks, so the remaining text is matched as a
        ' prefix.
        sWord = sTerm.Trim("*"c)
        iMatchesCount = 0
        iFirstMatch = Sort.i_FastFindStringInIndexSortedListClosestMatch(sWord, sgVocab, iVocabIndex, 1, igVocabTotalWords)
        'Now look for matches
        'Set the lowest acceptable match in the sorted vocabulary list
        iFails = 0
        For i = iFirstMatch To igVocabTotalWords
            'Check if match at position isn't too different from search term
            If sgVocab(iVocabIndex(i)).Length < sWord.Length OrElse sgVocab(iVocabIndex(i)).Substring(0, sWord.Length) <> sWord Then
                ' The closest-match position may sit just before the first prefix match, so up to
                ' 5 non-matches are tolerated before the scan stops.
                iFails += 1 'A match that is too low
                If iFails > 5 Then Exit For
            Else
                'Add item to list if match OK

                'See if capacity needs increasing
                If iMatchesCount = iMatchesMax Then
                    iMatchesMax = iMatchesMax * 2
                    ReDim Preserve sMatches(iMatchesMax)
                    ReDim Preserve iMatchesFreq(iMatchesMax)
                End If

                iMatchesCount += 1
                sMatches(iMatchesCount) = sgVocab(iVocabIndex(i))
                iMatchesFreq(iMatchesCount) = igVocabCount(iVocabIndex(i))
            End If
        Next
        'See if any more matches are possible further up the sorted vocabulary list
        iFails = 0
        ' Continues backwards from just before the closest match, because prefix matches can also
        ' lie on that side.
        For i = iFirstMatch - 1 To 1 Step -1
            'Check if match at position too different from search term
            If sgVocab(iVocabIndex(i)).Length < sWord.Length OrElse sgVocab(iVocabIndex(i)).Substring(0, sWord.Length) <> sWord Then
                'Check if no match yet then keep searching further down
                iFails += 1
                If iFails > 5 Then Exit Sub
            Else
                'Add item to list if match OK

                'See if capacity needs increasing
                If iMatchesCount = iMatchesMax Then
                    iMatchesMax = iMatchesMax * 2
                    ReDim Preserve sMatches(iMatchesMax)
                    ReDim Preserve iMatchesFreq(iMatchesMax)
                End If

                'Add an item
                iMatchesCount += 1
                sMatches(iMatchesCount) = sgVocab(iVocabIndex(i))
                iMatchesFreq(iMatchesCount) = igVocabCount(iVocabIndex(i))
            End If

        Next

    End Sub

End Class
