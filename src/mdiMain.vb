Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

Partial Friend Class mdiMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Declared without New, so it is Nothing until something assigns it. It is not WithEvents, so
    ''' its events can only be caught through AddHandler, not a Handles clause.
    ''' </summary>
    Private frmgSentimentAnalysis As frmSentimentAnalysis
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Public grants no wider access than the Friend fields below, because the class itself is
    ''' Friend.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip 'see Private Sub InitializeComponent

    ''' <summary>
    ''' Each WithEvents field below stays Nothing until assigned. Once a MenuItem is assigned, any
    ''' Handles clause in mdiMain that names the field receives that item's events. Assigning a
    ''' different item later moves those handlers from the old item to the new one. Friend lets any
    ''' code in the same assembly read or replace these fields, and such a replacement rewires the
    ''' handlers in the same way.
    ''' </summary>
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoadSentimentStrengths As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRenumberFeedIDsConsecutivePerFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSwapItemAndFeedIDs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRenumberItemIDsConsecutivePerFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs64Bit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestPageFileLoading As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestIndexMerging As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Unlike its neighbours this field holds a FolderBrowserDialog rather than a MenuItem. Being
    ''' WithEvents, the dialog's own events can also be caught with Handles clauses on this field.
    ''' </summary>
    Friend WithEvents fbdFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuMakeMergedIndex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEmotionAnalysis As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWordFrequencyAnalysisSubprojects As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSummariseTopicFeedsAndItems As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuListLabelsTopics As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCountFrequencyOfIdenticalTexts As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTwitterCreateNetworkFromAtUserTweets As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' mdiMain is Partial, so a method whose Handles clause names one of these fields may be
    ''' written in any part of the class, not only this one.
    ''' </summary>
    Friend WithEvents mnuLoadNetwork As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveShortURLs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveHashtags As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveUsernames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveStopwords As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConvertColumnsOfTextIntoNetwork As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConvertColumnsToPajek As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveRetweets As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveTweetsSentViaAtUsers As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMakeNewProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExpandShortURLs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSummariseTweeterGenderInformation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTest11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDetectSentimentInAllTexts As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowAdvancedOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAboutProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAboutMozdeh As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuListTimesDatesUsed As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' From here the type is written as plain MenuItem. It resolves through the Imports of
    ''' System.Windows.Forms at the top, so it is the same type as the fully qualified fields above.
    ''' </summary>
    Friend WithEvents mnuReplaceCountryWithOtherUserLabelTemporary As MenuItem
    Friend WithEvents mnuSavedReplacedLabels As MenuItem
    Friend WithEvents mnuFindCountryLabelsAgain As MenuItem
    Friend WithEvents mnuReportUserDescriptionsWhenClickingOnResults As MenuItem
    Friend WithEvents mnuIdentifyGendersFromPronouns As MenuItem
    Friend WithEvents mnuReportGendersForSearches As MenuItem
    Friend WithEvents mnuReportCountriesForSearches As MenuItem
    Friend WithEvents mnuReportMatchingUsers As MenuItem
    Friend WithEvents mnuReplaceCountryWithLabelFromFileOfUsernames As MenuItem
    Friend WithEvents mnuSortCountriesAlphabetically As MenuItem
    Friend WithEvents mnuDetectAgeFromUserDescriptions As MenuItem
    Friend WithEvents mnuCountDuplicateTweetsFromRawDataFile As MenuItem
    Friend WithEvents MenuItem27 As MenuItem
    Friend WithEvents mnuSetParasocialQuery As MenuItem
    Friend WithEvents mnuYouTubeVideoTitlesAddFromSeparateFile As MenuItem
    Friend WithEvents mnuSetIdentificationQuery As MenuItem
    Friend WithEvents mnuMineAssociationsSeparatelyByLabel As MenuItem
    ''' <summary>
    ''' Setting any of these fields back to Nothing detaches the Handles-clause handlers in this
    ''' class from the item it held. The item itself keeps existing if other references to it
    ''' remain, but its events no longer reach those handlers.
    ''' </summary>
    Friend WithEvents mnuCountItemsPerFeedPerDay As MenuItem
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' Shared, so this is one value for the whole application, not one per mdiMain. It stays
    ''' Nothing until assigned.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As mdiMain
    ''' <summary>
    ''' Shared as well, and False until set.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Set once Dispose has run MDIForm_Terminate_Renamed, so that step runs only once.
    ''' </summary>
    Private bgTerminated As Boolean

End Class
