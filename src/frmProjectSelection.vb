' A project-selection dialog. On load it fills a combo box with the sorted entries of
' sgRSSDataFolder, skipping names containing ".zip" and the active project. Each combo pick is
' appended once to the shared 1-based array sgSelectedProjects, counted by igSelectedProjectCount,
' and shown in a list box. Clicking a list entry removes it. Cancel zeroes the count, while OK
' closes and keeps what was built.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmProjectSelection
    Inherits System.Windows.Forms.Form

    Private Shared m_vb6FormDefInstance As frmProjectSelection
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Returns one shared form and builds a new one whenever none exists or the last one was
    ''' disposed, so the dialog can be reopened after Close.
    ''' </summary>
    Public Shared Property DefInstance() As frmProjectSelection
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmProjectSelection()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmProjectSelection)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub cboChoices_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboChoices.SelectedIndexChanged
        Dim sTopic As String
        Dim i As Integer

        sTopic = cboChoices.Text
        ' Scans slots 1 to the count, so choosing the same name twice is ignored.
        For i = 1 To igSelectedProjectCount
            If sgSelectedProjects(i) = sTopic Then Exit Sub 'already added
        Next i

        igSelectedProjectCount = igSelectedProjectCount + 1
        sgSelectedProjects(igSelectedProjectCount) = sTopic
        lstSelected.Items.Add(sTopic)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Only Yes clears the picks and closes; No and Cancel both leave the dialog open.
        If MsgBox("Are you sure you want to cancel?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            igSelectedProjectCount = 0
            Me.Close()
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmProjectSelection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        PopulateTopicList()

        ' PopulateTopicList has already appended the full project name, so the title carries both
        ' forms.
        Me.Text = Me.Text & ": " & zPARSEURL.s_Chop(sgActiveProject)

    End Sub

    Sub PopulateTopicList()
        ' Entries fill slots 1 to iSize, and slot 0 stays unused.
        Dim sFilenames(1000) As String
        Dim sFilename As String
        Dim iSize As Integer
        Dim i As Integer

        Me.Text = Me.Text & ". Current project: " & sgActiveProject

        cboChoices.Items.Clear()
        lstSelected.Items.Clear()
        ' Reloading clears earlier picks, so the shared array starts empty.
        igSelectedProjectCount = 0

        ' Dir() with no argument continues this enumeration and returns an empty string at the
        ' end.
        sFilename = Dir$(sgRSSDataFolder, FileAttribute.Directory)
        Do Until sFilename = ""
            ' The active project is compared without its last character, so "Abc/" excludes folder
            ' "Abc". sgActiveProject must not be empty.
            If InStr(sFilename, ".zip") = 0 AndAlso sFilename <> sgActiveProject.Substring(0, sgActiveProject.Length - 1) Then
                iSize = iSize + 1
                sFilenames(iSize) = sFilename
            End If
            sFilename = Dir()
        Loop

        QuickSortStrings(sFilenames, 1, iSize, 1)

        For i = 1 To iSize
            cboChoices.Items.Add(sFilenames(i))
        Next i
    End Sub

    Private Sub lstSelected_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelected.SelectedIndexChanged
        Dim sTopic As String
        Dim i As Integer, j As Integer

        sTopic = lstSelected.Text

        'Check if the topic is already marked for selection. If yes, remove it.
        For i = 1 To igSelectedProjectCount
            ' Later entries shift down one slot so the array stays packed from 1 to the count. The
            ' list box is then rebuilt from it.
            If sgSelectedProjects(i) = sTopic Then 'this topic was already added
                For j = i To igSelectedProjectCount - 1
                    sgSelectedProjects(j) = sgSelectedProjects(j + 1)
                Next
                igSelectedProjectCount = igSelectedProjectCount - 1

                'Repopulate the chosen list
                lstSelected.Items.Clear()
                For j = 1 To igSelectedProjectCount
                    lstSelected.Items.Add(sgSelectedProjects(j))
                Next
                Exit Sub
            End If
        Next i

        ' List text not found among the picks is appended as a new pick.
        igSelectedProjectCount = igSelectedProjectCount + 1
        sgSelectedProjects(igSelectedProjectCount) = sTopic
        lstSelected.Items.Add(sTopic)
    End Sub

End Class
