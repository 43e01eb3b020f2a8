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

    ' ---- Twitter API ----

    ' ---- Networks and gender split of raw tweet files ----

End Module
