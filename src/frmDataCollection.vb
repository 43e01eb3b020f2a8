' Declares the buttons, check boxes, text boxes, radio buttons, link labels, combo box, status
' strip, TikTok tab page and folder browser dialog of a Windows Forms data-collection form, plus
' one private date field. Each control field is declared WithEvents, so methods with Handles
' clauses are bound to whatever instance the field currently holds. The DesignerGenerated
' attribute marks the class for the Windows Forms designer.
Imports System.Web

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDataCollection
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend access makes these controls reachable from any code in the same assembly. Because
    ''' they are WithEvents, assigning a new instance to one of these fields moves its Handles-bound
    ''' handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkAllowOnlyOneCommentPerRedditUser As System.Windows.Forms.CheckBox
    Friend WithEvents chkYouTubeVideosOnly As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCollectTweetsByStatusID As System.Windows.Forms.Button
    Friend WithEvents chkGetTweetsFromStatusIDs As System.Windows.Forms.CheckBox
    Friend WithEvents fbdFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents cmdSetYouTubeVideosEarliestDate As System.Windows.Forms.Button
    Friend WithEvents cmdDownloadTimelinesFromFile As System.Windows.Forms.Button
    Friend WithEvents chkYouTubeSaveJson As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAbortResponsiveSleep As System.Windows.Forms.Button
    Friend WithEvents txtTwitter2Type As System.Windows.Forms.TextBox
    Friend WithEvents lklStandardTwitterV2Access As System.Windows.Forms.LinkLabel
    Friend WithEvents lklAcademicTwitterV2Access As System.Windows.Forms.LinkLabel

    Friend WithEvents Label1 As Label
    Friend WithEvents cboAccessMethod As ComboBox
    Friend WithEvents txtMinutesGapBetweenQueries As TextBox
    Friend WithEvents sstStatusStrip As StatusStrip
    Friend WithEvents tsslToolStripStatusLabel As ToolStripStatusLabel
    Friend WithEvents chkChannelVideosButNoComments As CheckBox
    Friend WithEvents chkAnonymiseUsers As CheckBox
    Friend WithEvents chkSaveAnonymisationIndexes As CheckBox
    Friend WithEvents chkSaveOringinalComments As CheckBox
    Friend WithEvents tabTikTok As TabPage
    Friend WithEvents Label4 As Label
    Friend WithEvents txtTikTokClientKey As TextBox
    Friend WithEvents cmdStartTikTok As Button
    Friend WithEvents txtTikTokQueries As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents lklSignForTikTokResearch As LinkLabel
    Friend WithEvents Label8 As Label
    Friend WithEvents txtTikTokClientSecretKey As TextBox
    Friend WithEvents optTikTokGetVideoComments As RadioButton
    Friend WithEvents optQueriesAreTikTokUsers As RadioButton
    Friend WithEvents txtTikTokFromDate As TextBox
    Friend WithEvents txtTikTokToDate As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents chkTikTokJustVideoList As CheckBox
    Friend WithEvents optTikTokGetQueryResultVideos As RadioButton

    ''' <summary>
    ''' Dim at class level makes this field Private. Until it is assigned, it holds the Date
    ''' default, DateTime.MinValue, so comparing it with Nothing gives True.
    ''' </summary>
    Dim dgEarliestVideoDate As Date
End Class
