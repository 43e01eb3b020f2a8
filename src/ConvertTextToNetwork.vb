''' <summary>
''' A form that builds a network file from a text file of data columns. It asks for an input file,
''' then an output name, then reads the column numbers and options from its controls. It passes them
''' to either a cosine-similarity routine or a routine that builds a network from the text columns.
''' A calendar fills in the first or last date box; two boolean fields remember which box was
''' clicked so the picked date lands there.
''' </summary>
Public Class ConvertTextToNetwork

    ''' <summary>
    ''' With neither flag set, which is the state before any date box is clicked, the calendar's
    ''' date changes are ignored.
    ''' </summary>
    Dim bgPickingStartDate As Boolean
    Dim bgPickingEndDate As Boolean = False

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub cmdMakeNetwork_Click(sender As Object, e As EventArgs) Handles cmdMakeNetwork.Click

        Dim bCol3IsWeights As Boolean
        Dim iConnectionColumn As Integer
        Dim iNodeColumn As Integer
        Dim sInputFileName As String
        Dim sNetworkFileName As String
        Dim bIgnore1stRow As Boolean
        Dim bCalculateCosineNetworks As Boolean

        ofdOpenFileDialog.Title = "Select the text file containing the data"
        ' Cancelling either dialog, or leaving its file name empty, ends the handler without
        ' building anything.
        If Not ofdOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            If ofdOpenFileDialog.FileName <> "" Then
                sInputFileName = ofdOpenFileDialog.FileName
                sfdSaveFileDialog.Title = "Enter a file name for the network file"
                ' The suggested output name is built from the input name, ending in ".net" for the
                ' direct method and "indirect.net" otherwise.
                If optDirect.Checked Then
                    sfdSaveFileDialog.FileName = s_ChopFileNameExtension(sInputFileName) & ".net"
                Else
                    sfdSaveFileDialog.FileName = s_ChopFileNameExtension(sInputFileName) & "indirect.net"
                End If

                If Not sfdSaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    If sfdSaveFileDialog.FileName <> "" Then
                        sNetworkFileName = sfdSaveFileDialog.FileName
                        ' The UI is changed and repainted with DoEvents before the long call runs,
                        ' so the wait cursor shows and the button cannot be clicked again mid-run.
                        Me.Cursor = Cursors.WaitCursor
                        cmdMakeNetwork.Enabled = False
                        System.Windows.Forms.Application.DoEvents()

                        bCalculateCosineNetworks = chkCalculateCosineSimilarityNetworks.Checked
                        If bCalculateCosineNetworks Then
                            'input the variables we use from the form
                            iNodeColumn = Val(txtNodeColumn.Text)
                            iConnectionColumn = Val(txtConnectionColumn.Text)
                            bIgnore1stRow = chkIgnore1stRow.Checked
                            bCol3IsWeights = chkCol3IsWeights.Checked
                            ' This path does not read the direct-method or arrow options.
                            MakeCosineSimilarityMatrix(sInputFileName, iNodeColumn, iConnectionColumn, bIgnore1stRow, bCol3IsWeights, sNetworkFileName, Me)
                        Else
                            'input the variables we use from the form
                            iNodeColumn = Val(txtNodeColumn.Text)
                            iConnectionColumn = Val(txtConnectionColumn.Text)
                            bIgnore1stRow = chkIgnore1stRow.Checked
                            Dim bDirectMethod As Boolean = optDirect.Checked
                            Dim bDirectLinksAreArrows As Boolean = chkDirectLinksAreArrows.Checked
                            bCol3IsWeights = chkCol3IsWeights.Checked
                            MakeNetworkFromTextColumns(sInputFileName, iNodeColumn, iConnectionColumn, bIgnore1stRow, bDirectMethod, bDirectLinksAreArrows, bCol3IsWeights, sNetworkFileName, Me, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
                        End If
                        ' The cursor and button are reset only once the chosen routine has
                        ' returned.
                        Me.Cursor = Cursors.Default
                        cmdMakeNetwork.Enabled = True
                        MsgBox("Finished!")

                    End If
                End If

            End If
        End If
    End Sub

    Private Sub ConvertTextToNetwork_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Uses the main window's icon.
        Me.Icon = mdiMain.Icon
    End Sub

    ''' <summary>
    ''' Clicking a date box opens the calendar and sets the two flags so exactly one is true.
    ''' </summary>
    Private Sub txtFirstDate_Click(sender As Object, e As EventArgs) Handles txtFirstDate.Click
        mcdCalendarPick.Visible = True
        bgPickingStartDate = True
        bgPickingEndDate = False
        Me.Text = "Select start date"
    End Sub

    Private Sub txtLastDate_Click(sender As Object, e As EventArgs) Handles txtLastDate.Click
        mcdCalendarPick.Visible = True
        bgPickingStartDate = False
        bgPickingEndDate = True
        Me.Text = "Select end date"

    End Sub

    Private Sub mcdCalendarPick_DateChanged(sender As Object, e As DateRangeEventArgs) Handles mcdCalendarPick.DateChanged
        'only one of the two conditions will be true as to whether dates are x or y
        If bgPickingStartDate Then
            ' SelectionStart is a Date; assigning it to Text converts it to a string in the
            ' current culture's date format.
            txtFirstDate.Text = mcdCalendarPick.SelectionStart
        ElseIf bgPickingEndDate Then
            txtLastDate.Text = mcdCalendarPick.SelectionStart
        End If

    End Sub

End Class
