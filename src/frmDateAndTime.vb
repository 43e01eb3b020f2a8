''' <summary>
''' Dialog for choosing a date with an optional time. Both buttons simply close the form, so callers
''' read bgCancelClicked to tell Cancel from OK. The time picker is enabled only while the
''' specify-time box is ticked.
''' </summary>
Public Class frmDateAndTime

    Public bgCancelClicked As Boolean = False

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmDateAndTime_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.dtpDate.CustomFormat = "dd MM yyyy hh mm ss"
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        bgCancelClicked = True
        Me.Close()
    End Sub

    Private Sub chkSpecifyTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSpecifyTime.CheckedChanged
        Me.dtpTime.Enabled = chkSpecifyTime.Checked
    End Sub
End Class
