Partial Class frmSearch
    Inherits System.Windows.Forms.Form

    Friend WithEvents optHideNonspamFromSearchResults As System.Windows.Forms.RadioButton
    Friend WithEvents optHideSpamFromSearchResults As System.Windows.Forms.RadioButton
    Friend WithEvents cmdMarkVisibleSearchResultsAsNotSpam As System.Windows.Forms.Button
    Friend WithEvents cmdMarkVisibleSearchResultsAsSpam As System.Windows.Forms.Button
    Friend WithEvents cmdMarkSearchResultsAsNotSpam As System.Windows.Forms.Button
    Friend WithEvents cmdMarkSearchResultsAsSpam As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSpamWarning As System.Windows.Forms.Label
    Friend WithEvents lblSpamMessage As System.Windows.Forms.Label
    Friend WithEvents optNoSpamRegisterClickedSearchResults As System.Windows.Forms.RadioButton
    Friend WithEvents optRegisterClickedSearchResultsAsNotSpam As System.Windows.Forms.RadioButton
    Friend WithEvents optRegisterClickedSearchResultsAsSpam As System.Windows.Forms.RadioButton
    Friend WithEvents cmdMarkAllTweetsInProjectAsNotSpam As System.Windows.Forms.Button
    Friend WithEvents cmdMarkProjectAsSpam As System.Windows.Forms.Button
    Friend WithEvents cmdLoadSpamList As System.Windows.Forms.Button
    Friend WithEvents cmdSaveSpamList As System.Windows.Forms.Button
    Friend WithEvents tabSave As System.Windows.Forms.TabPage
    Friend WithEvents txtRandomTweetsToSave As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents chkSaveToFileRandom As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtMinFreqForFreqList As System.Windows.Forms.TextBox
    Friend WithEvents chkShowOriginalText As System.Windows.Forms.CheckBox
    Friend WithEvents chkMakeListOfMatchFrequencies As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveWordFreqs As System.Windows.Forms.CheckBox
    Public WithEvents chkMakeSubproject As System.Windows.Forms.CheckBox
    Public WithEvents chkMakeNewProjectFromItems As System.Windows.Forms.CheckBox
    Public WithEvents chkSaveToFile As System.Windows.Forms.CheckBox
    Friend WithEvents tabAdvancedSearch As System.Windows.Forms.TabPage
    Friend WithEvents lblAdvancedHelp As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cboFeedTypeName As System.Windows.Forms.ComboBox
    Friend WithEvents cboTweeterTweets As System.Windows.Forms.ComboBox
    Friend WithEvents chkExcludeMatchingTweeters As System.Windows.Forms.CheckBox
    Friend WithEvents txtMinTweetsToExcludeTweeter As System.Windows.Forms.TextBox
    Friend WithEvents txtURLPart As System.Windows.Forms.TextBox
    Public WithEvents txtNumberOfResultsToShow As System.Windows.Forms.TextBox
    Public WithEvents txtFirstFeedToShow As System.Windows.Forms.TextBox
    Public WithEvents txtFeedIDToMatch As System.Windows.Forms.TextBox
    Friend WithEvents chkTweetedByLabelTweeter As System.Windows.Forms.CheckBox
    Friend WithEvents gpbCitations As System.Windows.Forms.GroupBox
    Friend WithEvents lblReposts As System.Windows.Forms.Label
    Friend WithEvents txtMaxCitations As System.Windows.Forms.TextBox
    Friend WithEvents txtMinCitations As System.Windows.Forms.TextBox
    Friend WithEvents lblUsernameURL As System.Windows.Forms.Label
    Friend WithEvents cboGender As System.Windows.Forms.ComboBox
    Friend WithEvents lblGender As System.Windows.Forms.Label
    Friend WithEvents chkFilterOutDuplicates As System.Windows.Forms.CheckBox

End Class
