Option Explicit On

Imports System.Web
Partial Friend Class frmSearch
    Inherits System.Windows.Forms.Form

#Region "Variables"
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Unlike the controls below, this is Public and not WithEvents, so no Handles clause can
    ''' target its events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Shared, so there is one value for the whole application rather than one per open frmSearch.
    ''' Every instance reads and writes the same reference.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmSearch
    ''' <summary>
    ''' Also Shared and starts as False, so whatever value is set here is seen by all instances
    ''' until code changes it.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Four distinct Short codes. Any added code must use a value other than 1, -1, 0 and 2 so it
    ''' can still be told apart.
    ''' </summary>
    Private Const BUTTON_NEXT As Short = 1
    Private Const BUTTON_PREVIOUS As Short = -1
    Private Const BUTTON_SEARCH As Short = 0
    Private Const BUTTON_SAME As Short = 2

    ''' <summary>
    ''' Integer counts start at 0 and Boolean flags at False in each new form instance.
    ''' </summary>
    Dim igDisplayedListRSSItemCount As Integer
    Dim bgPageCheckedForWordFreqs() As Boolean
    ''' <summary>
    ''' Public on a Friend class, so other code in the same assembly can read or set this flag
    ''' directly.
    ''' </summary>
    Public bgParameterChange As Boolean
    Dim igCurrentSearchMatchesCount As Integer

    Dim fgAveragePos As Double
    Dim fgAverageNeg As Double

    ''' <summary>
    ''' Public arrays here and below can be reached from elsewhere in the assembly. ReDim gives the
    ''' field a new array, so any other code still holding the old reference keeps seeing the old
    ''' contents.
    ''' </summary>
    Public sgProjectLabels() As String
    Public igProjectLabelsLessPtr() As Integer
    Public igProjectLabelsMorePtr() As Integer
    Public igProjectLabelsFreq() As Integer
    Public igProjectLabelsCount As Integer
    Public igSearchMatchLabelsFreq() As Integer

    Public sgProjectCountries() As String
    Public igProjectCountriesLessPtr() As Integer
    Public igProjectCountriesMorePtr() As Integer
    Public igProjectCountriesFreq() As Integer
    Public igProjectCountriesCount As Integer
    Public igSearchMatchCountriesFreq() As Integer

    Public igSearchMatchUserId() As Integer
    Public igSearchMatchUserIdLessPtr() As Integer
    Public igSearchMatchUserIdMorePtr() As Integer
    Public igSearchMatchUserIdFreq() As Integer
    Public igSearchMatchUserIdCount As Integer

    Dim igCitationVal() As Integer
    Dim igCitationFreq() As Integer
    Dim igCitationValCount As Integer

    Dim igSearchMatchWordCount() As Integer
    Dim igSearchMatchWordCountCount As Integer

    Dim igDateTimeSearchMatches() As Integer
    ''' <summary>
    ''' After ReDim, elements hold Date.MinValue until they are assigned.
    ''' </summary>
    Dim dgDateTimeSearchMatchesDate() As Date
    Dim igDateTimeSearchMatchesCount As Integer

    Public igMatchingItemID() As Integer
    Public igMatchingItemIDCount As Integer
    Public bgAlwaysSaveMineAssociationToFile As Boolean

    ''' <summary>
    ''' The search state of BooleanWordSearch: sgSearchQuery is the query being run,
    ''' sgLastSearchQuery the query of the last full search (so an unchanged query only
    ''' redisplays), igSearchQueryWordIDCount the number of word IDs in igSearchQueryWordID(), and
    ''' igResultsIndex() the display order of the matches. sgLastSearchQuery, igSearchQueryWordID
    ''' and igResultsIndex must last from one call to the next.
    ''' </summary>
    Dim sgSearchQuery As String
    Dim sgLastSearchQuery As String
    Dim igSearchQueryWordIDCount As Integer
    Dim igSearchQueryWordID() As Integer
    Dim igResultsIndex() As Integer

    ''' <summary>
    ''' Set when the country labels of the project's users have changed, so the next search
    ''' rebuilds its list of project countries.
    ''' </summary>
    Public bgCountryClassificationsAdded As Boolean

#End Region

End Class
