''' <summary>
''' The program's shared settings and Twitter members, used across the program as twitter.X.
''' </summary>
Module twitter

    ' ---- Shared members: variant flags, data source, caption nouns, helpers ----

    ''' <summary>
    ''' The address to call for a web service's root: the real one, or, when the setting
    ''' WebStandInAddress holds an address, the same host and path under that address.
    ''' </summary>
    Public Function s_WebRoot(ByVal sRealRoot As String) As String
        Dim sStandIn As String = My.Settings.WebStandInAddress
        If sStandIn = "" Then Return sRealRoot
        Return sStandIn & sRealRoot.Substring(sRealRoot.IndexOf("//") + 2)
    End Function

    ''' <summary>Set when a debugger is attached at the start: shows the utilities.</summary>
    Public bgDebugMode As Boolean = False
    ''' <summary>The academic research variant of the program (marked on the start window).</summary>
    Public bgAcademicResearchVersion As Boolean = False
    ''' <summary>Logs each text's sentiment result to SentiStrengthResultsLog.txt.</summary>
    Public bgLogResults As Boolean = False
    ''' <summary>The variant that always anonymises usernames.</summary>
    Public bgCompulsoryAnonymityVersion As Boolean = False

    ''' <summary>
    ''' Where the open project's data came from, such as "Twitter", "YouTube", "TikTok", "TikTok
    ''' videos" or "TripAdvisor"; "" when not known. Never Nothing.
    ''' </summary>
    Public sgDataSource As String = ""

    ''' <summary>What the data source calls the reposts of a post (a column heading and search label).</summary>
    Public sgRetweetsName As String = "Retweets"
    ''' <summary>What the data source calls an author, before the author's number.</summary>
    Public sgAuthorTypeName As String = "Tweeter "
    ''' <summary>What the data source calls a post, before the post's number.</summary>
    Public sgItemNameHash As String = "Tweet #"
    ''' <summary>What the data source calls a post.</summary>
    Public sgItemName As String = "tweet"

    ''' <summary>The web root of the program's pages: gender name lists, installation help.</summary>
    Public ReadOnly Property sgMozdehUrl As String
        Get
            Return s_WebRoot("https://mozdeh.example/")
        End Get
    End Property

    ''' <summary>The web root under which SentStrength_Data/ holds the sentiment lexicons.</summary>
    Public ReadOnly Property sgSentiStrengthUrl As String
        Get
            Return s_WebRoot("https://sentistrength.example/")
        End Get
    End Property

    ''' <summary>
    ''' Chi-square of the 2x2 table iAo iBo / iCo iDo (first row, second row). Expected counts are
    ''' row total × column total / N; 10, 20, 30, 40 give 12, 18, 28, 42 and about 0.794.
    ''' bUseYatesCorrection subtracts 0.5 from each |observed − expected|;
    ''' bYatesIfAnyExpectedUnder5 does so only when an expected count is under 5 (as
    ''' Stats.f_ChiSq1). An empty row or column gives 0.
    ''' </summary>
    Public Function f_ChiSq(ByVal iAo As Double, ByVal iBo As Double, ByVal iCo As Double, ByVal iDo As Double, ByVal bYatesIfAnyExpectedUnder5 As Boolean, ByVal bUseYatesCorrection As Boolean) As Double
        Dim N As Double = iAo + iBo + iCo + iDo
        If N <= 0 Then Return 0
        Dim Ae As Double = (iAo + iBo) * (iAo + iCo) / N
        Dim Be As Double = (iAo + iBo) * (iBo + iDo) / N
        Dim Ce As Double = (iCo + iDo) * (iAo + iCo) / N
        Dim De As Double = (iCo + iDo) * (iBo + iDo) / N
        If Ae = 0 OrElse Be = 0 OrElse Ce = 0 OrElse De = 0 Then Return 0

        Dim fCorrection As Double = 0
        If bUseYatesCorrection Then fCorrection = 0.5
        If bYatesIfAnyExpectedUnder5 AndAlso Math.Min(Math.Min(Ae, Be), Math.Min(Ce, De)) < 5 Then fCorrection = 0.5

        Return (Math.Abs(iAo - Ae) - fCorrection) ^ 2 / Ae +
               (Math.Abs(iBo - Be) - fCorrection) ^ 2 / Be +
               (Math.Abs(iCo - Ce) - fCorrection) ^ 2 / Ce +
               (Math.Abs(iDo - De) - fCorrection) ^ 2 / De
    End Function

    ''' <summary>
    ''' Turns each tab, carriage return and line feed in sText into a space, so that the text fits
    ''' in one column of a tab-delimited line.
    ''' </summary>
    Public Sub CleanTextFromTabCrLf(ByRef sText As String)
        If sText Is Nothing Then Exit Sub
        sText = s_StripLfCrTab(sText)
    End Sub

    ' ---- Twitter API ----

    ' ---- Networks and gender split of raw tweet files ----

End Module
