Partial Class mdiMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then m_vb6FormDefInstance = Me
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not bgTerminated Then
                MDIForm_Terminate_Renamed()
                bgTerminated = True
            End If
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents mnuTest As System.Windows.Forms.MenuItem
    Public WithEvents mnuSetFolderForReports As System.Windows.Forms.MenuItem
    Public WithEvents mnu2q435235 As System.Windows.Forms.MenuItem
    Public WithEvents mnuExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuMakeDailyFeedsFromIndividualItems As System.Windows.Forms.MenuItem
    Public WithEvents mnuMergeFeedProjects As System.Windows.Forms.MenuItem
    Public WithEvents asdfad As System.Windows.Forms.MenuItem
    Public WithEvents mnuBlogCategorisation As System.Windows.Forms.MenuItem
    Public WithEvents mnuAggregate As System.Windows.Forms.MenuItem
    Public WithEvents mnuBuildNewIndex As System.Windows.Forms.MenuItem
    Public WithEvents mnuChangeIndexingOptions As System.Windows.Forms.MenuItem
    Public WithEvents mnuFilterOriginalTimeSeriesFiles As System.Windows.Forms.MenuItem
    Public WithEvents mnf435 As System.Windows.Forms.MenuItem
    Public WithEvents mnuBuildFeedIndexForItems As System.Windows.Forms.MenuItem
    Public WithEvents mnuLoadFeedIndexForItems As System.Windows.Forms.MenuItem
    Public WithEvents mnuCheckSavedIndex As System.Windows.Forms.MenuItem
    Public WithEvents mnu23423523 As System.Windows.Forms.MenuItem
    Public WithEvents mnuDeleteEntireIndex As System.Windows.Forms.MenuItem
    Public WithEvents asdfasdfasdf As System.Windows.Forms.MenuItem
    Public WithEvents mnuRenameVocabularyAndAllIndexFileExtensions As System.Windows.Forms.MenuItem
    Public WithEvents mnuIndex123 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWordSearchAndTimeSeries As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeSeriesGraph As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeSeriesStats As System.Windows.Forms.MenuItem
    Public WithEvents mnuMakeDailyVocabulariesForWholeProject As System.Windows.Forms.MenuItem
    Public WithEvents mnuClassification As System.Windows.Forms.MenuItem
    Public WithEvents mnuLanguageClassification As System.Windows.Forms.MenuItem
    Public WithEvents mnuClass As System.Windows.Forms.MenuItem
    Public WithEvents mnuRegisterSubsetOfItemsToUse As System.Windows.Forms.MenuItem
    Public WithEvents mnuSubprojectsChangeDefault As System.Windows.Forms.MenuItem
    Public WithEvents mnuSubprojectsManage As System.Windows.Forms.MenuItem
    Public WithEvents mnuSubprojects As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewReports As System.Windows.Forms.MenuItem
    Public WithEvents mnuAnalysis As System.Windows.Forms.MenuItem
    Friend WithEvents sfdSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdSaveReports As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuSetMaxDaysBeforeAndAfterTodayToCollect As System.Windows.Forms.MenuItem
    Public WithEvents mnuMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuSaveRssIndex As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveVocabMatchingSearch As System.Windows.Forms.MenuItem
End Class
