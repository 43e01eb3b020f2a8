<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUtilities
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuListAllItemsInFile As System.Windows.Forms.MenuItem
    Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestURLsForValidURI As System.Windows.Forms.MenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuEnd = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuListAllItemsInFile = New System.Windows.Forms.MenuItem()
        Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuTestURLsForValidURI = New System.Windows.Forms.MenuItem()
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3, Me.MenuItem2})
        '
        'mnuMain
        '
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEnd})
        Me.MenuItem1.Text = "File"
        '
        'mnuEnd
        '
        Me.mnuEnd.Index = 0
        Me.mnuEnd.Text = "Exit"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuListAllItemsInFile})
        Me.MenuItem3.Text = "RSS Time Series Files"
        '
        'mnuListAllItemsInFile
        '
        Me.mnuListAllItemsInFile.Index = 0
        Me.mnuListAllItemsInFile.Text = "List all Items and Feeds in a file"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTestURLsForValidURI})
        Me.MenuItem2.Text = "Test"
        '
        'mnuTestURLsForValidURI
        '
        Me.mnuTestURLsForValidURI.Index = 0
        Me.mnuTestURLsForValidURI.Text = "Test if list of URLs give valid URIs"
        '
        'frmUtilities
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(928, 606)
        Me.Menu = Me.mnuMain
        Me.Name = "frmUtilities"
        Me.Text = "Utilities"

    End Sub

End Class
