' Declares the wizard form's control fields, the program's entry point and its construction and
' disposal. Main runs the form through the My.Forms default instance. The constructor may record
' the form in a shared default-instance field before building the controls. Dispose releases the
' designer's component container before the base form's own cleanup.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Partial Friend Class frmWizard
    Inherits Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so any Handles clause naming it binds automatically
    ''' when InitializeComponent assigns the field.
    ''' </summary>
    Public WithEvents lblStartingMessage As System.Windows.Forms.Label
    Public WithEvents fraWaiting As System.Windows.Forms.GroupBox
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents cmdOK1 As System.Windows.Forms.Button
    Public WithEvents txtSaveDataFolder As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents fraStartup As System.Windows.Forms.Panel
    Public WithEvents cmdEnd As System.Windows.Forms.Button
    Public WithEvents lstSubProjects As System.Windows.Forms.ListBox
    Public WithEvents lstFeedLists As System.Windows.Forms.ListBox
    Public WithEvents txtAbout As System.Windows.Forms.TextBox
    Public WithEvents cmdDeleteSelectedProject As System.Windows.Forms.Button
    Public WithEvents cmdOpenSelectedProject As System.Windows.Forms.Button
    Public WithEvents txtNewProjectName As System.Windows.Forms.TextBox
    Public WithEvents cmdStartNewProject As System.Windows.Forms.Button
    Public WithEvents lstProjects As System.Windows.Forms.ListBox
    Public WithEvents lblSubProjects As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents fraProjects As System.Windows.Forms.GroupBox
    Public WithEvents tttToolTip As System.Windows.Forms.ToolTip
    Public WithEvents lblFeeds As System.Windows.Forms.Label
    Public WithEvents lblToStart As System.Windows.Forms.Label
    Friend WithEvents cmdUtilities As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lklblNewProjectHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cmdImportData As System.Windows.Forms.Button
    Friend WithEvents fbdFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cmdMakeTweetersProject As System.Windows.Forms.Button
    Friend WithEvents cmdTestInstallation As System.Windows.Forms.Button
    Public WithEvents cmdSuggestFolder As System.Windows.Forms.Button
    Friend WithEvents ofdOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PictureBox1 As PictureBox

    ''' <summary>
    ''' Shared across all instances. It holds the first form that qualifies in the constructor and
    ''' is never replaced once set.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmWizard
    Private Shared m_InitializingDefInstance As Boolean

    Private Const Ini_FileName As String = "RSSMonitor.ini"
    Private Const FEEDS_TO_DISPLAY_IN_SUMMARY_SCREEN As Short = 10
    Private igSubProjectsCount As Integer

    ''' <summary>
    ''' Windows Forms and its common dialogs, such as the folder browser and file dialogs declared
    ''' above, need a single-threaded apartment.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Application.Run blocks until this form closes, which ends the program.
        Application.Run(My.Forms.frmWizard)
    End Sub

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            ' When the initializing flag is set, the form under construction becomes the default
            ' instance without any further check.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' Because Main is declared in this class, the first frmWizard built when this
                    ' assembly is the executable becomes the default. Any exception, such as a
                    ' missing entry point, is swallowed and leaves the field unset.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False on the finalizer path, where managed components must not be touched.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

End Class
