Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

    Public igDisplayedListRSSItemID(1000) As Integer
    Public bgSavingNewSpamProject As Boolean = False
    Public sgResourceLink As String = ""
    Public fgPosProportion(5) As Double
    Public fgNegProportion(5) As Double
    Public igPosTexts(5) As Integer
    Public igNegTexts(5) As Integer
    Public fgPosNegProportion(5, 5) As Double
    Public bgRetweetCountsCIs As Boolean = False
    Public bgBootstrapSentimentCIs As Boolean = False
    Public bgCalcuateAverageTextLengthForQueryResults As Boolean = False
    Public bgSaveSearchMatchLengths As Boolean = False
    Public bgReportSearchMatchLabels As Boolean = False
    Public bgReportSearchMatchGenders As Boolean = False
    Public bgReportSearchMatchCountries As Boolean = False
    Public bgReportSearchMatchUsers As Boolean = False
    Public igProjectGendersFreq(10) As Integer
    Public igSearchMatchGendersFreq(10) As Integer
    Public bgSentimentGraphUseStacked As Boolean = False
    Public bgShowTimeSeriesGraph As Boolean = True
    Public sgMozLabelName As String = "Label: "
    Public sgMozSourceName As String = "Source: "
    Public sgMozAuthorName As String = "Author: "
    Public sgMozExtraInfoName As String = "Extra info: "

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
        Me.MdiParent = mdiMain.DefInstance
        mdiMain.DefInstance.Show()
        MyBase.Show()
    End Sub

    Protected Overrides Sub Dispose(Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

	Public WithEvents chkShowRawFeed As System.Windows.Forms.CheckBox
	Public WithEvents cmdPrevious As System.Windows.Forms.Button
	Public WithEvents cmdNext As System.Windows.Forms.Button
	Public WithEvents txtSnippet As System.Windows.Forms.TextBox
	Public WithEvents lstFeedItems As System.Windows.Forms.ListBox
	Public WithEvents cmdSearch As System.Windows.Forms.Button
	Public WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents sfdSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtWordFrequencyOfMatches As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents ofdOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents gpbxWordFrequencies As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxFreqForWordCounts As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtWordsToShow As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtMinFreqForWordCounts As System.Windows.Forms.TextBox
    Friend WithEvents optWordFreqListByChisquare As System.Windows.Forms.RadioButton
    Friend WithEvents optWordFreqListByProjectDiffPZ As System.Windows.Forms.RadioButton
    Friend WithEvents optWordFreqListByFreq As System.Windows.Forms.RadioButton
    Friend WithEvents lklblMozdehHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdLoadWordFrequencyReferenceSet As System.Windows.Forms.Button
    Friend WithEvents cboSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents chkIgnoreHashtags As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreAts As System.Windows.Forms.CheckBox
    Friend WithEvents lnkResourceLink As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSubProject As System.Windows.Forms.Label
    Friend WithEvents pbProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdWordFrequenciesForAllMatches As System.Windows.Forms.Button
    Friend WithEvents chtSentiment As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chtRetweets As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents tabCowordComparisons As System.Windows.Forms.TabPage
    Friend WithEvents cmdCalculateCowordFrequenciesFromFile As System.Windows.Forms.Button
    Friend WithEvents chkAssociationMiningMaleVsFemale As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnlyTestConsecutiveWordPairs As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents cmdCalculateCowordFrequencies As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtCowordList As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents tabSpam As System.Windows.Forms.TabPage
    Friend WithEvents cmdMakeSpamFreeNewProject As System.Windows.Forms.Button
    Friend WithEvents cmdMarkDuplicateTweetsAsSpam As System.Windows.Forms.Button
    Friend WithEvents cmdHowManySpam As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmdMakeSpamFreeSubproject As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optShowAllTweetsInResultsBox As System.Windows.Forms.RadioButton
End Class
