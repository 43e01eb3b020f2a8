Partial Class mdiMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuMainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuTest = New System.Windows.Forms.MenuItem()
        Me.mnuSetFolderForReports = New System.Windows.Forms.MenuItem()
        Me.mnu2q435235 = New System.Windows.Forms.MenuItem()
        Me.mnuSaveRssIndex = New System.Windows.Forms.MenuItem()
        Me.mnuMergeFeedProjects = New System.Windows.Forms.MenuItem()
        Me.mnuPrint = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuShowAdvancedOptions = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.mnuAddCountryCodeToRawDataTweetFile = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.mnuJitterSearchGraphs = New System.Windows.Forms.MenuItem()
        Me.MenuItem24 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.mnuAggregate = New System.Windows.Forms.MenuItem()
        Me.mnuMakeDailyFeedsFromIndividualItems = New System.Windows.Forms.MenuItem()
        Me.asdfad = New System.Windows.Forms.MenuItem()
        Me.mnuBlogCategorisation = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuLoadSentimentStrengths = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.mnuRenumberFeedIDsConsecutivePerFile = New System.Windows.Forms.MenuItem()
        Me.mnuRenumberItemIDsConsecutivePerFile = New System.Windows.Forms.MenuItem()
        Me.mnuSwapItemAndFeedIDs = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.mnuSaveAs64Bit = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.mnuTestPageFileLoading = New System.Windows.Forms.MenuItem()
        Me.mnuTestIndexMerging = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.mnuCountItemsPerFeedPerDay = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.mnuIndex123 = New System.Windows.Forms.MenuItem()
        Me.mnuBuildNewIndex = New System.Windows.Forms.MenuItem()
        Me.mnuMakeMergedIndex = New System.Windows.Forms.MenuItem()
        Me.mnuSetMaxDaysBeforeAndAfterTodayToCollect = New System.Windows.Forms.MenuItem()
        Me.mnuChangeIndexingOptions = New System.Windows.Forms.MenuItem()
        Me.mnuFilterOriginalTimeSeriesFiles = New System.Windows.Forms.MenuItem()
        Me.mnf435 = New System.Windows.Forms.MenuItem()
        Me.mnuBuildFeedIndexForItems = New System.Windows.Forms.MenuItem()
        Me.mnuLoadFeedIndexForItems = New System.Windows.Forms.MenuItem()
        Me.mnuCheckSavedIndex = New System.Windows.Forms.MenuItem()
        Me.mnu23423523 = New System.Windows.Forms.MenuItem()
        Me.mnuDeleteEntireIndex = New System.Windows.Forms.MenuItem()
        Me.asdfasdfasdf = New System.Windows.Forms.MenuItem()
        Me.mnuRenameVocabularyAndAllIndexFileExtensions = New System.Windows.Forms.MenuItem()
        Me.mnuAnalysis = New System.Windows.Forms.MenuItem()
        Me.mnuWordSearchAndTimeSeries = New System.Windows.Forms.MenuItem()
        Me.mnuTimeSeriesGraph = New System.Windows.Forms.MenuItem()
        Me.mnuTimeSeriesStats = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mnuSummariseTopicFeedsAndItems = New System.Windows.Forms.MenuItem()
        Me.mnuListLabelsTopics = New System.Windows.Forms.MenuItem()
        Me.mnuListTimesDatesUsed = New System.Windows.Forms.MenuItem()
        Me.mnuListTopHashtags = New System.Windows.Forms.MenuItem()
        Me.mnuListTopWords = New System.Windows.Forms.MenuItem()
        Me.mnuListTopUsers = New System.Windows.Forms.MenuItem()
        Me.mnuCountFrequencyOfIdenticalTexts = New System.Windows.Forms.MenuItem()
        Me.mnuReportTopRetweeted = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.mnuShowTimeSeries = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.mnuOpenRawDataFolder = New System.Windows.Forms.MenuItem()
        Me.mnuViewReports = New System.Windows.Forms.MenuItem()
        Me.mnuCalculateRetweetCountsForNewSearches = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.mnuTwitterCreateNetworkFromAtUserTweets = New System.Windows.Forms.MenuItem()
        Me.mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers = New System.Windows.Forms.MenuItem()
        Me.mnuTwitterCreateNetworkFromAtUserTweetsAllUsers = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.mnuMakeNetworkOfPostSimilarityBetweenLabels = New System.Windows.Forms.MenuItem()
        Me.MenuItem23 = New System.Windows.Forms.MenuItem()
        Me.mnuConvertColumnsOfTextIntoNetwork = New System.Windows.Forms.MenuItem()
        Me.mnuConvertColumnsToPajek = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.mnuLoadNetwork = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuMakeWordFreqMatrix = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.mnuRemoveShortURLs = New System.Windows.Forms.MenuItem()
        Me.mnuRemoveUsernames = New System.Windows.Forms.MenuItem()
        Me.mnuRemoveHashtags = New System.Windows.Forms.MenuItem()
        Me.mnuRemoveStopwords = New System.Windows.Forms.MenuItem()
        Me.mnuRemoveRetweets = New System.Windows.Forms.MenuItem()
        Me.mnuRemoveTweetsSentViaAtUsers = New System.Windows.Forms.MenuItem()
        Me.mnuExpandShortURLs = New System.Windows.Forms.MenuItem()
        Me.mnuMakeDateLimitedRawDataFile = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.mnuMakeNewProject = New System.Windows.Forms.MenuItem()
        Me.mnuListTweetsFromOneTweeter = New System.Windows.Forms.MenuItem()
        Me.mnuSubprojects = New System.Windows.Forms.MenuItem()
        Me.mnuRegisterSubsetOfItemsToUse = New System.Windows.Forms.MenuItem()
        Me.mnuSubprojectsManage = New System.Windows.Forms.MenuItem()
        Me.mnuSubprojectsChangeDefault = New System.Windows.Forms.MenuItem()
        Me.MenuItem28 = New System.Windows.Forms.MenuItem()
        Me.mnuDetectSentimentInAllTexts = New System.Windows.Forms.MenuItem()
        Me.mnuDetectEmotionInAllTexts = New System.Windows.Forms.MenuItem()
        Me.mnuLoadEmotionScores = New System.Windows.Forms.MenuItem()
        Me.mnuEmotionAnalysis = New System.Windows.Forms.MenuItem()
        Me.mnuClassifyGender = New System.Windows.Forms.MenuItem()
        Me.mnuGetCountriesOfUsers = New System.Windows.Forms.MenuItem()
        Me.mnuReplaceCountryWithOtherUserLabelTemporary = New System.Windows.Forms.MenuItem()
        Me.mnuReplaceCountryWithLabelFromFileOfUsernames = New System.Windows.Forms.MenuItem()
        Me.mnuSavedReplacedLabels = New System.Windows.Forms.MenuItem()
        Me.mnuFindCountryLabelsAgain = New System.Windows.Forms.MenuItem()
        Me.mnuReportUserDescriptionsWhenClickingOnResults = New System.Windows.Forms.MenuItem()
        Me.mnuIdentifyGendersFromPronouns = New System.Windows.Forms.MenuItem()
        Me.mnuDetectAgeFromUserDescriptions = New System.Windows.Forms.MenuItem()
        Me.mnuSortCountriesAlphabetically = New System.Windows.Forms.MenuItem()
        Me.MenuItem26 = New System.Windows.Forms.MenuItem()
        Me.mnuCalculateBootstrapSentimentConfidenceIntervals = New System.Windows.Forms.MenuItem()
        Me.mnuCalcuateAverageTextLengthForQueryResults = New System.Windows.Forms.MenuItem()
        Me.mnuSaveSearchMatchLengths = New System.Windows.Forms.MenuItem()
        Me.MenuItem27 = New System.Windows.Forms.MenuItem()
        Me.mnuSetParasocialQuery = New System.Windows.Forms.MenuItem()
        Me.mnuSetIdentificationQuery = New System.Windows.Forms.MenuItem()
        Me.mnuYouTubeVideoTitlesAddFromSeparateFile = New System.Windows.Forms.MenuItem()
        Me.MenuItem29 = New System.Windows.Forms.MenuItem()
        Me.mnuReportMatchingLabelsForAllNewSearches = New System.Windows.Forms.MenuItem()
        Me.mnuReportGendersForSearches = New System.Windows.Forms.MenuItem()
        Me.mnuReportCountriesForSearches = New System.Windows.Forms.MenuItem()
        Me.mnuReportMatchingUsers = New System.Windows.Forms.MenuItem()
        Me.MenuItem30 = New System.Windows.Forms.MenuItem()
        Me.mnuWordFrequencyAnalysisSubprojects = New System.Windows.Forms.MenuItem()
        Me.mnuMakeDailyVocabulariesForWholeProject = New System.Windows.Forms.MenuItem()
        Me.mnuSaveVocabMatchingSearch = New System.Windows.Forms.MenuItem()
        Me.mnuExtractAndMergeChisquaredFiles = New System.Windows.Forms.MenuItem()
        Me.MenuItem31 = New System.Windows.Forms.MenuItem()
        Me.mnuClass = New System.Windows.Forms.MenuItem()
        Me.mnuClassification = New System.Windows.Forms.MenuItem()
        Me.mnuLanguageClassification = New System.Windows.Forms.MenuItem()
        Me.MenuItem32 = New System.Windows.Forms.MenuItem()
        Me.mnuTest11 = New System.Windows.Forms.MenuItem()
        Me.mnuEstimateGenderOfUsernamesInFile = New System.Windows.Forms.MenuItem()
        Me.mnuInferGenderFromNameEndings = New System.Windows.Forms.MenuItem()
        Me.mnuLoadGenderFromRssHeadings = New System.Windows.Forms.MenuItem()
        Me.mnuReportEmergingTermRetweetConfidenceIntervals = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuAlwaysSaveMineAssociationToFile = New System.Windows.Forms.MenuItem()
        Me.mnuMineAssociationsSeparatelyForEachDay = New System.Windows.Forms.MenuItem()
        Me.mnuCountDuplicateTweetsFromRawDataFile = New System.Windows.Forms.MenuItem()
        Me.mnuInfo = New System.Windows.Forms.MenuItem()
        Me.mnuAboutProject = New System.Windows.Forms.MenuItem()
        Me.mnuSummariseTweeterGenderInformation = New System.Windows.Forms.MenuItem()
        Me.mnuFilterLanguage = New System.Windows.Forms.MenuItem()
        Me.mnuViewAboutFile = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.mnuAboutMozdeh = New System.Windows.Forms.MenuItem()
        Me.sfdSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.ofdOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.sfdSaveReports = New System.Windows.Forms.SaveFileDialog()
        Me.fbdFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.mnuMineAssociationsSeparatelyByLabel = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'mnuMainMenu
        '
        Me.mnuMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuAggregate, Me.mnuIndex123, Me.mnuAnalysis, Me.MenuItem12, Me.MenuItem14, Me.mnuSubprojects, Me.MenuItem28, Me.mnuInfo})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTest, Me.mnuSetFolderForReports, Me.mnu2q435235, Me.mnuSaveRssIndex, Me.mnuMergeFeedProjects, Me.mnuPrint, Me.MenuItem5, Me.mnuShowAdvancedOptions, Me.MenuItem21, Me.mnuAddCountryCodeToRawDataTweetFile, Me.MenuItem18, Me.mnuJitterSearchGraphs, Me.MenuItem24, Me.mnuExit})
        Me.mnuFile.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuFile.Text = "File"
        '
        'mnuTest
        '
        Me.mnuTest.Index = 0
        Me.mnuTest.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuTest.Text = "Test [For Alex Only]"
        '
        'mnuSetFolderForReports
        '
        Me.mnuSetFolderForReports.Index = 1
        Me.mnuSetFolderForReports.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSetFolderForReports.Text = "Select Folder To Save Reports in"
        '
        'mnu2q435235
        '
        Me.mnu2q435235.Index = 2
        Me.mnu2q435235.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnu2q435235.Text = "-"
        '
        'mnuSaveRssIndex
        '
        Me.mnuSaveRssIndex.Index = 3
        Me.mnuSaveRssIndex.Text = "Save loaded rssindex.txt"
        '
        'mnuMergeFeedProjects
        '
        Me.mnuMergeFeedProjects.Index = 4
        Me.mnuMergeFeedProjects.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuMergeFeedProjects.Text = "Merge Projects [Make a new project by adding other projects to a copy of this one" & _
            "]"
        '
        'mnuPrint
        '
        Me.mnuPrint.Index = 5
        Me.mnuPrint.Text = "Print"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 6
        Me.MenuItem5.Text = "-"
        '
        'mnuShowAdvancedOptions
        '
        Me.mnuShowAdvancedOptions.Index = 7
        Me.mnuShowAdvancedOptions.Text = "Show advanced options for emergency rebuilding (don't use this!)"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 8
        Me.MenuItem21.Text = "-"
        '
        'mnuAddCountryCodeToRawDataTweetFile
        '
        Me.mnuAddCountryCodeToRawDataTweetFile.Index = 9
        Me.mnuAddCountryCodeToRawDataTweetFile.Text = "Add country code to raw data tweet file [does not work anymore - timezones set to" & _
            " null]"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 10
        Me.MenuItem18.Text = "-"
        '
        'mnuJitterSearchGraphs
        '
        Me.mnuJitterSearchGraphs.Index = 11
        Me.mnuJitterSearchGraphs.Text = "Jitter search graphs [scroll search window to the top before clicking this]"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 12
        Me.MenuItem24.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 13
        Me.mnuExit.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuExit.Text = "Exit"
        '
        'mnuAggregate
        '
        Me.mnuAggregate.Index = 1
        Me.mnuAggregate.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMakeDailyFeedsFromIndividualItems, Me.asdfad, Me.mnuBlogCategorisation, Me.MenuItem4, Me.mnuLoadSentimentStrengths, Me.MenuItem8, Me.mnuRenumberFeedIDsConsecutivePerFile, Me.mnuRenumberItemIDsConsecutivePerFile, Me.mnuSwapItemAndFeedIDs, Me.MenuItem7, Me.MenuItem9, Me.mnuSaveAs64Bit, Me.MenuItem10, Me.mnuTestPageFileLoading, Me.mnuTestIndexMerging, Me.MenuItem11, Me.mnuCountItemsPerFeedPerDay, Me.MenuItem20})
        Me.mnuAggregate.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuAggregate.Text = "Advanced1"
        '
        'mnuMakeDailyFeedsFromIndividualItems
        '
        Me.mnuMakeDailyFeedsFromIndividualItems.Index = 0
        Me.mnuMakeDailyFeedsFromIndividualItems.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuMakeDailyFeedsFromIndividualItems.Text = "Make Daily Feeds From Individual Items [i.e. each feed has one combined item for t" & _
            "he whole day]"
        '
        'asdfad
        '
        Me.asdfad.Index = 1
        Me.asdfad.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.asdfad.Text = "-"
        '
        'mnuBlogCategorisation
        '
        Me.mnuBlogCategorisation.Index = 2
        Me.mnuBlogCategorisation.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuBlogCategorisation.Text = "Various Feed Operations [To create new projects without blank items and for Alex'" & _
            "s test purposes]"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'mnuLoadSentimentStrengths
        '
        Me.mnuLoadSentimentStrengths.Index = 4
        Me.mnuLoadSentimentStrengths.Text = "Load Sentiment Strengths [created by SentiStrength from plain text folder, saved " & _
            "in Item IDs folder]"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 5
        Me.MenuItem8.Text = "-"
        '
        'mnuRenumberFeedIDsConsecutivePerFile
        '
        Me.mnuRenumberFeedIDsConsecutivePerFile.Index = 6
        Me.mnuRenumberFeedIDsConsecutivePerFile.Text = "Ignore real feed IDs and allocate consecutive numbers in each file [Use if huge nu" & _
            "mbers of feeds, and data split into small files]"
        '
        'mnuRenumberItemIDsConsecutivePerFile
        '
        Me.mnuRenumberItemIDsConsecutivePerFile.Index = 7
        Me.mnuRenumberItemIDsConsecutivePerFile.Text = "Renumber Item IDs to be Consecutive starting at 1 [see LexiURL Searcher for conver" & _
            "ting Spinn3r format]"
        '
        'mnuSwapItemAndFeedIDs
        '
        Me.mnuSwapItemAndFeedIDs.Index = 8
        Me.mnuSwapItemAndFeedIDs.Text = "Swap Item and Feed IDs"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 9
        Me.MenuItem7.Text = "test date conversion delete"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 10
        Me.MenuItem9.Text = "-"
        '
        'mnuSaveAs64Bit
        '
        Me.mnuSaveAs64Bit.Index = 11
        Me.mnuSaveAs64Bit.Text = "Save data as 64 bit instead of 32 bit"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 12
        Me.MenuItem10.Text = "-"
        '
        'mnuTestPageFileLoading
        '
        Me.mnuTestPageFileLoading.Index = 13
        Me.mnuTestPageFileLoading.Text = "Test page file loading"
        '
        'mnuTestIndexMerging
        '
        Me.mnuTestIndexMerging.Index = 14
        Me.mnuTestIndexMerging.Text = "Test index merging"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 15
        Me.MenuItem11.Text = "-"
        '
        'mnuCountItemsPerFeedPerDay
        '
        Me.mnuCountItemsPerFeedPerDay.Index = 16
        Me.mnuCountItemsPerFeedPerDay.Text = "Save count of items per day per feed"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 17
        Me.MenuItem20.Text = "-"
        '
        'mnuIndex123
        '
        Me.mnuIndex123.Index = 2
        Me.mnuIndex123.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBuildNewIndex, Me.mnuMakeMergedIndex, Me.mnuSetMaxDaysBeforeAndAfterTodayToCollect, Me.mnuChangeIndexingOptions, Me.mnuFilterOriginalTimeSeriesFiles, Me.mnf435, Me.mnuBuildFeedIndexForItems, Me.mnuLoadFeedIndexForItems, Me.mnuCheckSavedIndex, Me.mnu23423523, Me.mnuDeleteEntireIndex, Me.asdfasdfasdf, Me.mnuRenameVocabularyAndAllIndexFileExtensions})
        Me.mnuIndex123.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuIndex123.Text = "Index"
        Me.mnuIndex123.Visible = False
        '
        'mnuBuildNewIndex
        '
        Me.mnuBuildNewIndex.Index = 0
        Me.mnuBuildNewIndex.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuBuildNewIndex.Text = "Build New Index"
        '
        'mnuMakeMergedIndex
        '
        Me.mnuMakeMergedIndex.Checked = True
        Me.mnuMakeMergedIndex.Index = 1
        Me.mnuMakeMergedIndex.Text = "Fast, Memory-Intensive Indexing (Makes merged index in one go)"
        '
        'mnuSetMaxDaysBeforeAndAfterTodayToCollect
        '
        Me.mnuSetMaxDaysBeforeAndAfterTodayToCollect.Index = 2
        Me.mnuSetMaxDaysBeforeAndAfterTodayToCollect.Text = "Alter max days before and after today to collect"
        '
        'mnuChangeIndexingOptions
        '
        Me.mnuChangeIndexingOptions.Index = 3
        Me.mnuChangeIndexingOptions.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuChangeIndexingOptions.Text = "Change Indexing Options [Only do this if there is no index built yet]"
        '
        'mnuFilterOriginalTimeSeriesFiles
        '
        Me.mnuFilterOriginalTimeSeriesFiles.Index = 4
        Me.mnuFilterOriginalTimeSeriesFiles.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuFilterOriginalTimeSeriesFiles.Text = "Filter original time series files for non-ASCII [uncheck this option if already fi" & _
            "ltered]"
        Me.mnuFilterOriginalTimeSeriesFiles.Visible = False
        '
        'mnf435
        '
        Me.mnf435.Index = 5
        Me.mnf435.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnf435.Text = "-"
        '
        'mnuBuildFeedIndexForItems
        '
        Me.mnuBuildFeedIndexForItems.Index = 6
        Me.mnuBuildFeedIndexForItems.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuBuildFeedIndexForItems.Text = "Build Feed Index for Items"
        Me.mnuBuildFeedIndexForItems.Visible = False
        '
        'mnuLoadFeedIndexForItems
        '
        Me.mnuLoadFeedIndexForItems.Index = 7
        Me.mnuLoadFeedIndexForItems.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuLoadFeedIndexForItems.Text = "Load Feed Index for Items"
        Me.mnuLoadFeedIndexForItems.Visible = False
        '
        'mnuCheckSavedIndex
        '
        Me.mnuCheckSavedIndex.Index = 8
        Me.mnuCheckSavedIndex.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuCheckSavedIndex.Text = "Check Saved Feed Index for Items"
        Me.mnuCheckSavedIndex.Visible = False
        '
        'mnu23423523
        '
        Me.mnu23423523.Index = 9
        Me.mnu23423523.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnu23423523.Text = "-"
        Me.mnu23423523.Visible = False
        '
        'mnuDeleteEntireIndex
        '
        Me.mnuDeleteEntireIndex.Index = 10
        Me.mnuDeleteEntireIndex.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuDeleteEntireIndex.Text = "Delete Entire Index [Only do this immediately after starting the program]"
        '
        'asdfasdfasdf
        '
        Me.asdfasdfasdf.Index = 11
        Me.asdfasdfasdf.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.asdfasdfasdf.Text = "-"
        '
        'mnuRenameVocabularyAndAllIndexFileExtensions
        '
        Me.mnuRenameVocabularyAndAllIndexFileExtensions.Index = 12
        Me.mnuRenameVocabularyAndAllIndexFileExtensions.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRenameVocabularyAndAllIndexFileExtensions.Text = "Rename All Index File Extensions [For Alex's use only]"
        '
        'mnuAnalysis
        '
        Me.mnuAnalysis.Index = 3
        Me.mnuAnalysis.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWordSearchAndTimeSeries, Me.mnuTimeSeriesGraph, Me.mnuTimeSeriesStats, Me.MenuItem6, Me.mnuSummariseTopicFeedsAndItems, Me.mnuListLabelsTopics, Me.mnuListTimesDatesUsed, Me.mnuListTopHashtags, Me.mnuListTopWords, Me.mnuListTopUsers, Me.mnuCountFrequencyOfIdenticalTexts, Me.mnuReportTopRetweeted, Me.MenuItem19, Me.mnuShowTimeSeries, Me.MenuItem22, Me.mnuOpenRawDataFolder, Me.mnuViewReports, Me.mnuCalculateRetweetCountsForNewSearches})
        Me.mnuAnalysis.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuAnalysis.Text = "Analyse"
        '
        'mnuWordSearchAndTimeSeries
        '
        Me.mnuWordSearchAndTimeSeries.Index = 0
        Me.mnuWordSearchAndTimeSeries.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuWordSearchAndTimeSeries.Text = "Search [and Make Subproject From Matching Items]"
        '
        'mnuTimeSeriesGraph
        '
        Me.mnuTimeSeriesGraph.Index = 1
        Me.mnuTimeSeriesGraph.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuTimeSeriesGraph.Text = "Graph Time Series"
        '
        'mnuTimeSeriesStats
        '
        Me.mnuTimeSeriesStats.Index = 2
        Me.mnuTimeSeriesStats.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuTimeSeriesStats.Text = "Time Series Scanning"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'mnuSummariseTopicFeedsAndItems
        '
        Me.mnuSummariseTopicFeedsAndItems.Index = 4
        Me.mnuSummariseTopicFeedsAndItems.Text = "Summarise user numbers and post numbers by topic"
        '
        'mnuListLabelsTopics
        '
        Me.mnuListLabelsTopics.Index = 5
        Me.mnuListLabelsTopics.Text = "List all labels/topics used [optional: with gender breakdown and average retweets" & _
            "/citations by gender and label and overall]"
        '
        'mnuListTimesDatesUsed
        '
        Me.mnuListTimesDatesUsed.Index = 6
        Me.mnuListTimesDatesUsed.Text = "List all times/dates used"
        '
        'mnuListTopHashtags
        '
        Me.mnuListTopHashtags.Index = 7
        Me.mnuListTopHashtags.Text = "List top hashtags"
        '
        'mnuListTopWords
        '
        Me.mnuListTopWords.Index = 8
        Me.mnuListTopWords.Text = "List top words"
        '
        'mnuListTopUsers
        '
        Me.mnuListTopUsers.Index = 9
        Me.mnuListTopUsers.Text = "List top @users mentioned in tweets"
        '
        'mnuCountFrequencyOfIdenticalTexts
        '
        Me.mnuCountFrequencyOfIdenticalTexts.Index = 10
        Me.mnuCountFrequencyOfIdenticalTexts.Text = "Count frequency of identical tweets"
        '
        'mnuReportTopRetweeted
        '
        Me.mnuReportTopRetweeted.Index = 11
        Me.mnuReportTopRetweeted.Text = "Report top retweeted"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 12
        Me.MenuItem19.Text = "-"
        '
        'mnuShowTimeSeries
        '
        Me.mnuShowTimeSeries.Checked = True
        Me.mnuShowTimeSeries.Index = 13
        Me.mnuShowTimeSeries.Text = "Show Time Series graph instead of retweet/rating/citation count graph"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 14
        Me.MenuItem22.Text = "-"
        '
        'mnuOpenRawDataFolder
        '
        Me.mnuOpenRawDataFolder.Index = 15
        Me.mnuOpenRawDataFolder.Text = "Open raw data folder(s)  [the _Temp folder usuallly contains the YouTube raw dat" & _
            "a]"
        '
        'mnuViewReports
        '
        Me.mnuViewReports.Index = 16
        Me.mnuViewReports.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuViewReports.Text = "View all reports created so far (best viewed in a spreadsheet in most cases)"
        '
        'mnuCalculateRetweetCountsForNewSearches
        '
        Me.mnuCalculateRetweetCountsForNewSearches.Index = 17
        Me.mnuCalculateRetweetCountsForNewSearches.Text = "Calculate geometric mean retweet counts and confidence intervals for new searches"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 4
        Me.MenuItem12.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTwitterCreateNetworkFromAtUserTweets, Me.mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers, Me.mnuTwitterCreateNetworkFromAtUserTweetsAllUsers, Me.MenuItem16, Me.mnuMakeNetworkOfPostSimilarityBetweenLabels, Me.MenuItem23, Me.mnuConvertColumnsOfTextIntoNetwork, Me.mnuConvertColumnsToPajek, Me.MenuItem13, Me.mnuLoadNetwork, Me.MenuItem1, Me.MenuItem2, Me.mnuMakeWordFreqMatrix})
        Me.MenuItem12.Text = "Networks"
        '
        'mnuTwitterCreateNetworkFromAtUserTweets
        '
        Me.mnuTwitterCreateNetworkFromAtUserTweets.Index = 0
        Me.mnuTwitterCreateNetworkFromAtUserTweets.Text = "Create networks of user connections in tweets/posts for the Top N users: a) User1" & _
            "->@User2 direct tweet or posts and b) @User1-@User2 co-networks [only works for " & _
            "tweets]"
        '
        'mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers
        '
        Me.mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers.Index = 1
        Me.mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers.Text = "-As above but for a specified list of users"
        '
        'mnuTwitterCreateNetworkFromAtUserTweetsAllUsers
        '
        Me.mnuTwitterCreateNetworkFromAtUserTweetsAllUsers.Index = 2
        Me.mnuTwitterCreateNetworkFromAtUserTweetsAllUsers.Text = "-As above but for all users (not recommended - may crash the program)"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 3
        Me.MenuItem16.Text = "-"
        '
        'mnuMakeNetworkOfPostSimilarityBetweenLabels
        '
        Me.mnuMakeNetworkOfPostSimilarityBetweenLabels.Index = 4
        Me.mnuMakeNetworkOfPostSimilarityBetweenLabels.Text = "Make networks of post TFIDF cosine similarlty between labels [colour code by majo" & _
            "rity gender of posters] - including sparse versions of the network"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 5
        Me.MenuItem23.Text = "-"
        '
        'mnuConvertColumnsOfTextIntoNetwork
        '
        Me.mnuConvertColumnsOfTextIntoNetwork.Index = 6
        Me.mnuConvertColumnsOfTextIntoNetwork.Text = "Convert columns of text into co-occurrence or link network "
        '
        'mnuConvertColumnsToPajek
        '
        Me.mnuConvertColumnsToPajek.Index = 7
        Me.mnuConvertColumnsToPajek.Text = "Read cols: name1,name2, number and save as Pajek matrix"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 8
        Me.MenuItem13.Text = "-"
        '
        'mnuLoadNetwork
        '
        Me.mnuLoadNetwork.Index = 9
        Me.mnuLoadNetwork.Text = "Load previously created network"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 10
        Me.MenuItem1.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 11
        Me.MenuItem2.Text = "-"
        '
        'mnuMakeWordFreqMatrix
        '
        Me.mnuMakeWordFreqMatrix.Index = 12
        Me.mnuMakeWordFreqMatrix.Text = "Make Matrices for Word Co-occurrences (slow)"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 5
        Me.MenuItem14.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRemoveShortURLs, Me.mnuRemoveUsernames, Me.mnuRemoveHashtags, Me.mnuRemoveStopwords, Me.mnuRemoveRetweets, Me.mnuRemoveTweetsSentViaAtUsers, Me.mnuExpandShortURLs, Me.mnuMakeDateLimitedRawDataFile, Me.MenuItem15, Me.mnuMakeNewProject, Me.mnuListTweetsFromOneTweeter})
        Me.MenuItem14.Text = "Data"
        '
        'mnuRemoveShortURLs
        '
        Me.mnuRemoveShortURLs.Index = 0
        Me.mnuRemoveShortURLs.Text = "Remove short URLs from raw data file    - TwitterSearches_Tweets_AllFiltered.txt " & _
            "OR TwitterSearches_Tweets.txt"
        '
        'mnuRemoveUsernames
        '
        Me.mnuRemoveUsernames.Index = 1
        Me.mnuRemoveUsernames.Text = "Remove @usernames from TwitterSearches_Tweets_AllFiltered.txt OR TwitterSearches_" & _
            "Tweets.txt"
        '
        'mnuRemoveHashtags
        '
        Me.mnuRemoveHashtags.Index = 2
        Me.mnuRemoveHashtags.Text = "Remove hashtags from raw data file    - TwitterSearches_Tweets_AllFiltered.tx" & _
            "t OR TwitterSearches_Tweets.txt"
        '
        'mnuRemoveStopwords
        '
        Me.mnuRemoveStopwords.Index = 3
        Me.mnuRemoveStopwords.Text = "Remove stopwords from raw data file    - TwitterSearches_Tweets_AllFiltered.tx" & _
            "t OR TwitterSearches_Tweets.txt"
        '
        'mnuRemoveRetweets
        '
        Me.mnuRemoveRetweets.Index = 4
        Me.mnuRemoveRetweets.Text = "Remove retweets from raw data file    - TwitterSearches_Tweets_AllFiltered.txt " & _
            "OR TwitterSearches_Tweets.txt"
        '
        'mnuRemoveTweetsSentViaAtUsers
        '
        Me.mnuRemoveTweetsSentViaAtUsers.Index = 5
        Me.mnuRemoveTweetsSentViaAtUsers.Text = "Remove tweets sent ""via @"" user from raw data file    - TwitterSearches_Tweets_A" & _
            "llFiltered.txt OR TwitterSearches_Tweets.txt"
        '
        'mnuExpandShortURLs
        '
        Me.mnuExpandShortURLs.Index = 6
        Me.mnuExpandShortURLs.Text = resources.GetString("mnuExpandShortURLs.Text")
        '
        'mnuMakeDateLimitedRawDataFile
        '
        Me.mnuMakeDateLimitedRawDataFile.Index = 7
        Me.mnuMakeDateLimitedRawDataFile.Text = "Make new raw data file with date restrictions"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 8
        Me.MenuItem15.Text = "-"
        '
        'mnuMakeNewProject
        '
        Me.mnuMakeNewProject.Index = 9
        Me.mnuMakeNewProject.Text = "Make new project from file of tweets filtered using the above commands from Twitt" & _
            "erSearches_Tweets_AllFiltered.txt OR TwitterSearches_Tweets.txt NOT any file sav" & _
            "ed with the Save As option"
        '
        'mnuListTweetsFromOneTweeter
        '
        Me.mnuListTweetsFromOneTweeter.Index = 10
        Me.mnuListTweetsFromOneTweeter.Text = "Make file of all tweets from one tweeter"
        '
        'mnuSubprojects
        '
        Me.mnuSubprojects.Index = 6
        Me.mnuSubprojects.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRegisterSubsetOfItemsToUse, Me.mnuSubprojectsManage, Me.mnuSubprojectsChangeDefault})
        Me.mnuSubprojects.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSubprojects.Text = "Subprojects"
        '
        'mnuRegisterSubsetOfItemsToUse
        '
        Me.mnuRegisterSubsetOfItemsToUse.Index = 0
        Me.mnuRegisterSubsetOfItemsToUse.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRegisterSubsetOfItemsToUse.Text = "Select Subproject"
        '
        'mnuSubprojectsManage
        '
        Me.mnuSubprojectsManage.Index = 1
        Me.mnuSubprojectsManage.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSubprojectsManage.Text = "Manage subprojects"
        '
        'mnuSubprojectsChangeDefault
        '
        Me.mnuSubprojectsChangeDefault.Index = 2
        Me.mnuSubprojectsChangeDefault.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSubprojectsChangeDefault.Text = "Change default subproject folder"
        Me.mnuSubprojectsChangeDefault.Visible = False
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 7
        Me.MenuItem28.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDetectSentimentInAllTexts, Me.mnuDetectEmotionInAllTexts, Me.mnuLoadEmotionScores, Me.mnuEmotionAnalysis, Me.mnuClassifyGender, Me.mnuGetCountriesOfUsers, Me.mnuReplaceCountryWithOtherUserLabelTemporary, Me.mnuReplaceCountryWithLabelFromFileOfUsernames, Me.mnuSavedReplacedLabels, Me.mnuFindCountryLabelsAgain, Me.mnuReportUserDescriptionsWhenClickingOnResults, Me.mnuIdentifyGendersFromPronouns, Me.mnuDetectAgeFromUserDescriptions, Me.mnuSortCountriesAlphabetically, Me.MenuItem26, Me.mnuCalculateBootstrapSentimentConfidenceIntervals, Me.mnuCalcuateAverageTextLengthForQueryResults, Me.mnuSaveSearchMatchLengths, Me.MenuItem27, Me.mnuSetParasocialQuery, Me.mnuSetIdentificationQuery, Me.mnuYouTubeVideoTitlesAddFromSeparateFile, Me.MenuItem29, Me.mnuReportMatchingLabelsForAllNewSearches, Me.mnuReportGendersForSearches, Me.mnuReportCountriesForSearches, Me.mnuReportMatchingUsers, Me.MenuItem30, Me.mnuWordFrequencyAnalysisSubprojects, Me.mnuMakeDailyVocabulariesForWholeProject, Me.mnuSaveVocabMatchingSearch, Me.mnuExtractAndMergeChisquaredFiles, Me.MenuItem31, Me.mnuClass, Me.MenuItem32, Me.mnuTest11, Me.mnuEstimateGenderOfUsernamesInFile, Me.mnuInferGenderFromNameEndings, Me.mnuLoadGenderFromRssHeadings, Me.mnuReportEmergingTermRetweetConfidenceIntervals, Me.MenuItem3, Me.mnuAlwaysSaveMineAssociationToFile, Me.mnuMineAssociationsSeparatelyForEachDay, Me.mnuMineAssociationsSeparatelyByLabel, Me.mnuCountDuplicateTweetsFromRawDataFile})
        Me.MenuItem28.Text = "Advanced"
        '
        'mnuDetectSentimentInAllTexts
        '
        Me.mnuDetectSentimentInAllTexts.Index = 0
        Me.mnuDetectSentimentInAllTexts.Text = "Detect sentiment in all texts [recalculate if already calculated]"
        Me.mnuDetectSentimentInAllTexts.Visible = False
        '
        'mnuDetectEmotionInAllTexts
        '
        Me.mnuDetectEmotionInAllTexts.Index = 1
        Me.mnuDetectEmotionInAllTexts.Text = "Detect specified emotion in all texts"
        '
        'mnuLoadEmotionScores
        '
        Me.mnuLoadEmotionScores.Index = 2
        Me.mnuLoadEmotionScores.Text = "Load emotion scores previously calculated with above"
        '
        'mnuEmotionAnalysis
        '
        Me.mnuEmotionAnalysis.Index = 3
        Me.mnuEmotionAnalysis.Text = "Sentiment Analysis options"
        '
        'mnuClassifyGender
        '
        Me.mnuClassifyGender.Index = 4
        Me.mnuClassifyGender.Text = "Classify/reclassify texts for author gender, with option to select new gender nam" & _
            "es file etc."
        '
        'mnuGetCountriesOfUsers
        '
        Me.mnuGetCountriesOfUsers.Index = 5
        Me.mnuGetCountriesOfUsers.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuGetCountriesOfUsers.RadioCheck = True
        Me.mnuGetCountriesOfUsers.Text = "Get countries of Twitter users (requires Twitter logon, may take hours) [Enables" & _
            " the options below]"
        '
        'mnuReplaceCountryWithOtherUserLabelTemporary
        '
        Me.mnuReplaceCountryWithOtherUserLabelTemporary.Enabled = False
        Me.mnuReplaceCountryWithOtherUserLabelTemporary.Index = 6
        Me.mnuReplaceCountryWithOtherUserLabelTemporary.Text = "Replace country with other user label from user profile (temporary, until Mozdeh " & _
            "shut down)"
        '
        'mnuReplaceCountryWithLabelFromFileOfUsernames
        '
        Me.mnuReplaceCountryWithLabelFromFileOfUsernames.Enabled = False
        Me.mnuReplaceCountryWithLabelFromFileOfUsernames.Index = 7
        Me.mnuReplaceCountryWithLabelFromFileOfUsernames.Text = "Replace country with label from file of usernames"
        '
        'mnuSavedReplacedLabels
        '
        Me.mnuSavedReplacedLabels.Enabled = False
        Me.mnuSavedReplacedLabels.Index = 8
        Me.mnuSavedReplacedLabels.Text = "Save replaced country labels from above option (so they are remembered next time " & _
            "the project is started)"
        '
        'mnuFindCountryLabelsAgain
        '
        Me.mnuFindCountryLabelsAgain.Enabled = False
        Me.mnuFindCountryLabelsAgain.Index = 9
        Me.mnuFindCountryLabelsAgain.RadioCheck = True
        Me.mnuFindCountryLabelsAgain.Text = "Find country labels again (e.g., if previously overwritten with other labels)"
        '
        'mnuReportUserDescriptionsWhenClickingOnResults
        '
        Me.mnuReportUserDescriptionsWhenClickingOnResults.Enabled = False
        Me.mnuReportUserDescriptionsWhenClickingOnResults.Index = 10
        Me.mnuReportUserDescriptionsWhenClickingOnResults.Text = "Report user descriptions when clicking on results [after getting countries]"
        '
        'mnuIdentifyGendersFromPronouns
        '
        Me.mnuIdentifyGendersFromPronouns.Enabled = False
        Me.mnuIdentifyGendersFromPronouns.Index = 11
        Me.mnuIdentifyGendersFromPronouns.Text = "Identify nonbinary, male and female genders from pronouns in bios"
        '
        'mnuDetectAgeFromUserDescriptions
        '
        Me.mnuDetectAgeFromUserDescriptions.Enabled = False
        Me.mnuDetectAgeFromUserDescriptions.Index = 12
        Me.mnuDetectAgeFromUserDescriptions.Text = "Detect age from user descriptions (Projects where data is Twitter user description" & _
            "s only)"
        '
        'mnuSortCountriesAlphabetically
        '
        Me.mnuSortCountriesAlphabetically.Enabled = False
        Me.mnuSortCountriesAlphabetically.Index = 13
        Me.mnuSortCountriesAlphabetically.Text = "Sort countries in drop-down box alphabetically [rather than decreasing order of f" & _
            "requency]"
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 14
        Me.MenuItem26.Text = "-"
        '
        'mnuCalculateBootstrapSentimentConfidenceIntervals
        '
        Me.mnuCalculateBootstrapSentimentConfidenceIntervals.Index = 15
        Me.mnuCalculateBootstrapSentimentConfidenceIntervals.Text = "Calculate bootstrap sentiment confidence intervals for new searches"
        '
        'mnuCalcuateAverageTextLengthForQueryResults
        '
        Me.mnuCalcuateAverageTextLengthForQueryResults.Index = 16
        Me.mnuCalcuateAverageTextLengthForQueryResults.Text = "Calculate average length of texts matching query for all new searches"
        '
        'mnuSaveSearchMatchLengths
        '
        Me.mnuSaveSearchMatchLengths.Index = 17
        Me.mnuSaveSearchMatchLengths.Text = "Save file of word frequency matches for all new searches"
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 18
        Me.MenuItem27.Text = "-"
        '
        'mnuSetParasocialQuery
        '
        Me.mnuSetParasocialQuery.Index = 19
        Me.mnuSetParasocialQuery.Text = "Set parasocial query [and parameters, if YouTube] (incl. vocative colloquial pron" & _
            "ouns: mate, bro, bruh, boss, friend, girl, etc...)"
        '
        'mnuSetIdentificationQuery
        '
        Me.mnuSetIdentificationQuery.Index = 20
        Me.mnuSetIdentificationQuery.Text = "Set identification query (first person pronouns) [and parameters if YouTube]"
        '
        'mnuYouTubeVideoTitlesAddFromSeparateFile
        '
        Me.mnuYouTubeVideoTitlesAddFromSeparateFile.Index = 21
        Me.mnuYouTubeVideoTitlesAddFromSeparateFile.Text = "YouTube video titles add from separate file [to time series folder files]"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 22
        Me.MenuItem29.Text = "-"
        '
        'mnuReportMatchingLabelsForAllNewSearches
        '
        Me.mnuReportMatchingLabelsForAllNewSearches.Index = 23
        Me.mnuReportMatchingLabelsForAllNewSearches.Text = "Report matching labels for all new searches"
        '
        'mnuReportGendersForSearches
        '
        Me.mnuReportGendersForSearches.Index = 24
        Me.mnuReportGendersForSearches.Text = "Report matching genders for all new searches"
        '
        'mnuReportCountriesForSearches
        '
        Me.mnuReportCountriesForSearches.Index = 25
        Me.mnuReportCountriesForSearches.Text = "Report matching countries for all new searches"
        '
        'mnuReportMatchingUsers
        '
        Me.mnuReportMatchingUsers.Index = 26
        Me.mnuReportMatchingUsers.Text = "Report matching users for all new searches (slow, strongly not recommended)"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 27
        Me.MenuItem30.Text = "-"
        '
        'mnuWordFrequencyAnalysisSubprojects
        '
        Me.mnuWordFrequencyAnalysisSubprojects.Index = 28
        Me.mnuWordFrequencyAnalysisSubprojects.Text = "Word Frequency Analysis for Subprojects"
        '
        'mnuMakeDailyVocabulariesForWholeProject
        '
        Me.mnuMakeDailyVocabulariesForWholeProject.Index = 29
        Me.mnuMakeDailyVocabulariesForWholeProject.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuMakeDailyVocabulariesForWholeProject.Text = "Make Daily Vocabularies For Whole Project"
        '
        'mnuSaveVocabMatchingSearch
        '
        Me.mnuSaveVocabMatchingSearch.Index = 30
        Me.mnuSaveVocabMatchingSearch.Text = "Save subset of vocabulary matching search"
        '
        'mnuExtractAndMergeChisquaredFiles
        '
        Me.mnuExtractAndMergeChisquaredFiles.Index = 31
        Me.mnuExtractAndMergeChisquaredFiles.Text = "Extract highest positive and negative N chisquare values from each report file and" & _
            " save into a combined file"
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 32
        Me.MenuItem31.Text = "-"
        '
        'mnuClass
        '
        Me.mnuClass.Index = 33
        Me.mnuClass.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClassification, Me.mnuLanguageClassification})
        Me.mnuClass.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuClass.Text = "Classification"
        '
        'mnuClassification
        '
        Me.mnuClassification.Index = 0
        Me.mnuClassification.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuClassification.Text = "General"
        '
        'mnuLanguageClassification
        '
        Me.mnuLanguageClassification.Index = 1
        Me.mnuLanguageClassification.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuLanguageClassification.Text = "Languages"
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 34
        Me.MenuItem32.Text = "-"
        '
        'mnuTest11
        '
        Me.mnuTest11.Index = 35
        Me.mnuTest11.Text = "Test"
        Me.mnuTest11.Visible = False
        '
        'mnuEstimateGenderOfUsernamesInFile
        '
        Me.mnuEstimateGenderOfUsernamesInFile.Index = 36
        Me.mnuEstimateGenderOfUsernamesInFile.Text = "Estimate Gender of Usernames in File"
        '
        'mnuInferGenderFromNameEndings
        '
        Me.mnuInferGenderFromNameEndings.Index = 37
        Me.mnuInferGenderFromNameEndings.Text = "Infer gender from name endings (e.g., for Indian names)"
        '
        'mnuLoadGenderFromRssHeadings
        '
        Me.mnuLoadGenderFromRssHeadings.Index = 38
        Me.mnuLoadGenderFromRssHeadings.Text = "Load gender as recorded in original text file and saved to headers (very slow)"
        '
        'mnuReportEmergingTermRetweetConfidenceIntervals
        '
        Me.mnuReportEmergingTermRetweetConfidenceIntervals.Index = 39
        Me.mnuReportEmergingTermRetweetConfidenceIntervals.Text = "Report 95% retweet confidence interval for Mine association significant terms mat" & _
            "ches vs. previous 4 years for all possible years"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 40
        Me.MenuItem3.Text = "-"
        '
        'mnuAlwaysSaveMineAssociationToFile
        '
        Me.mnuAlwaysSaveMineAssociationToFile.Index = 41
        Me.mnuAlwaysSaveMineAssociationToFile.Text = "Always save Mine association results to file in Reports folder [auto filename]"
        '
        'mnuMineAssociationsSeparatelyForEachDay
        '
        Me.mnuMineAssociationsSeparatelyForEachDay.Index = 42
        Me.mnuMineAssociationsSeparatelyForEachDay.Text = "Mine assocations separately for each day (or other time period, saving results to " & _
            "files)"
        '
        'mnuCountDuplicateTweetsFromRawDataFile
        '
        Me.mnuCountDuplicateTweetsFromRawDataFile.Index = 44
        Me.mnuCountDuplicateTweetsFromRawDataFile.Text = "Count duplicate texts in raw data file of texts"
        '
        'mnuInfo
        '
        Me.mnuInfo.Index = 8
        Me.mnuInfo.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAboutProject, Me.mnuSummariseTweeterGenderInformation, Me.mnuFilterLanguage, Me.mnuViewAboutFile, Me.MenuItem17, Me.mnuAboutMozdeh})
        Me.mnuInfo.Text = "About"
        '
        'mnuAboutProject
        '
        Me.mnuAboutProject.Index = 0
        Me.mnuAboutProject.Text = "About project and data"
        '
        'mnuSummariseTweeterGenderInformation
        '
        Me.mnuSummariseTweeterGenderInformation.Index = 1
        Me.mnuSummariseTweeterGenderInformation.Text = "About poster genders"
        '
        'mnuFilterLanguage
        '
        Me.mnuFilterLanguage.Index = 2
        Me.mnuFilterLanguage.Text = "About language / filter by language"
        '
        'mnuViewAboutFile
        '
        Me.mnuViewAboutFile.Index = 3
        Me.mnuViewAboutFile.Text = "View About file with extra info"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 4
        Me.MenuItem17.Text = "-"
        '
        'mnuAboutMozdeh
        '
        Me.mnuAboutMozdeh.Index = 5
        Me.mnuAboutMozdeh.Text = "About Mozdeh"
        '
        'mnuMineAssociationsSeparatelyByLabel
        '
        Me.mnuMineAssociationsSeparatelyByLabel.Index = 43
        Me.mnuMineAssociationsSeparatelyByLabel.Text = "Mine associations separately for each label, saving results to files"
        '
        'mdiMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 24)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(2551, 1150)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(11, 30)
        Me.Menu = Me.mnuMainMenu
        Me.Name = "mdiMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PLEASE WAIT FOR MOZDEH TO FULLY LOAD"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
