Public NotInheritable Class WaitSplashScreen

    ''' <summary>
    ''' The designer format pads the minor version, so version 4.5 shows as "Version 4.05".
    ''' </summary>
    Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        ' Set up the dialog text filenames at runtime according to the data included with the application.
        If My.Application.Info.Title <> "" Then
            ' IndexOf is case-sensitive, so only projects containing exactly "Scopus" show their
            ' name; sgActiveProject must not be Nothing.
            If sgActiveProject.IndexOf("Scopus") >= 0 Then
                ' Trim strips only leading and trailing backslashes; inner ones remain.
                ApplicationTitle.Text = My.Application.Info.Title & vbCrLf & vbCrLf & sgActiveProject.Trim("\"c) & vbCrLf & vbCrLf & "Please wait..."
            Else
                ApplicationTitle.Text = My.Application.Info.Title & vbCrLf & vbCrLf & "Please wait..."
            End If
        Else
            ' An empty title falls back to the assembly name, without the "Please wait..." line.
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        lblTechnical.Text = modRSSData.s_ApplicationTechicalInfo()


        ' Format the version information using the text set into the Version control at design time as the
        '  formatting string.  This allows for effective localization if desired.
        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)

        ' Copyright info
        Copyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub Copyright_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Copyright.Click

    End Sub

End Class
