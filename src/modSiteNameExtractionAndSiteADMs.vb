' Converts URLs and host names into coarser units (full domain, site, a one- or two-label suffix,
' and last label) by scanning for dots from the right, and uses those conversions to filter,
' regroup and count tab-delimited link structure files and URL lists. A link structure file is
' read as blocks: target lines that start with a tab, followed by the source line "name<TAB>1"
' they belong to, so most routines tie targets to the next source line rather than the previous
' one. Unique strings are gathered by i_GetTriePositionForString and
' i_GetTriePositionForStringAndRecordCount over caller-owned parallel arrays (string, less
' pointer, more pointer, count), which callers grow together by doubling. File routines use
' numbered channels 1 to 3 or StreamReader/StreamWriter and read inputs in several full passes.
' Summary files carry two header lines, which ReorderFileByFirstColumnNumber keeps when it later
' rewrites the data rows in sorted order.
Option Strict Off
Option Explicit On

Imports System.IO
Module modSiteNameExtractionAndSiteADMs
    Private Const TLD_NAME As Short = 0
    Private Const COUNT_NAME As Short = 1
    Private Const WEIGHT_NAME As Short = 3
    Public Const vbLinkUnknown As Short = 0
    Public Const vbWithHashEmptyUnrecognised As Short = 1
    Public Const vbCreateNew As Short = 0
    Public Const vbDontCreateNew As Short = 1
    Public Function s_GetSiteNameFromDomainName(ByRef sDomainName As String, Optional ByVal bUseFullDomainNamesForSites As Boolean = False) As String
        Dim j_Renamed, iDotCount, iLen As Integer
        Dim bRemoveTwoSections As Boolean
        Dim iDot(3) As Integer
        Dim sLastDomain As String
        Dim sLastThreeDomains_Renamed As String

        'See http://en.wikipedia.org/wiki/Second-level_domain
        'if you want the option of site names being full domain names
        If bUseFullDomainNamesForSites = True Then
            ' With the option set, each full domain is its own site and no dot analysis is done.
            s_GetSiteNameFromDomainName = sDomainName
            Exit Function
        End If

        'if bUseFullDomainNamesForSites=False
        iLen = Len(sDomainName)

        ' Scans from the right, storing dot positions so that iDot(1) is the rightmost dot. The
        ' scan stops at the third dot because no deeper position is ever read, and index 0 of iDot
        ' is not used.
        For j_Renamed = iLen To 1 Step -1
            If Mid(sDomainName, j_Renamed, 1) = "." Then
                iDotCount = iDotCount + 1
                iDot(iDotCount) = j_Renamed
                If iDotCount = 3 Then
                    Exit For
                End If
            End If
        Next j_Renamed
        ' Zero or one dot, for example "example.com" or an empty string, means the name cannot be
        ' shortened, so it is returned as given.
        If iDotCount > 1 Then
            ' Only the comparison copy is lowercased; the value returned keeps the input's
            ' original case.
            sLastDomain = LCase(Mid(sDomainName, iDot(1) + 1))
            Select Case sLastDomain
                Case "uk", "au", "sg", "nz", "us", "tw", "cn", "ph", "jp", "za", "kr", "vn", "cr", "zw", "ge", "my", "ar", "il"
                    bRemoveTwoSections = True
                Case "at"
                    If Mid(sDomainName, iDot(2) + 1) = "ac.at" Then
                        bRemoveTwoSections = True
                    End If
                Case "br", "mx", "pk"
                    ' Takes four characters starting after the second dot from the right, so
                    ' "shop.com.br" (dots at 9 and 5) yields "com." from position 6 and is treated
                    ' like the listed country codes.
                    sLastThreeDomains_Renamed = Mid(sDomainName, iDot(2) + 1, 4)
                    If sLastThreeDomains_Renamed = "com." Or sLastThreeDomains_Renamed = "gov." Or sLastThreeDomains_Renamed = "org." Then
                        bRemoveTwoSections = True
                    End If
                Case "be"
                    If Mid(sDomainName, iDot(2) + 1) = "ac.be" Then
                        bRemoveTwoSections = True
                    End If
            End Select

            If bRemoveTwoSections = True Then
                ' A name with exactly two dots, such as "example.co.uk", is already a three-label
                ' site and is returned whole. Longer names keep only the text after the third dot
                ' from the right.
                If iDotCount < 3 Then
                    s_GetSiteNameFromDomainName = sDomainName
                Else
                    s_GetSiteNameFromDomainName = Mid(sDomainName, iDot(3) + 1)
                End If
            Else
                ' For ordinary suffixes the site is the last two labels, taken from just after the
                ' second dot from the right.
                s_GetSiteNameFromDomainName = Mid(sDomainName, iDot(2) + 1)
            End If
        Else
            s_GetSiteNameFromDomainName = sDomainName
        End If
    End Function
    Public Function s_GetSLDFromDomainName(ByRef sDomainName As String) As String
        'SLD Second Level Domaine
        'See http://en.wikipedia.org/wiki/Second-level_domain
        Dim j_Renamed, iDotCount, iLen As Integer
        Dim bRemoveOneSection As Boolean
        Dim iDot(2) As Integer
        Dim sLastDomain As String
        Dim sLastThreeDomains_Renamed, sLastCharacter As String

        ' A name ending in a digit, such as a dotted numeric address, is reported as "0" so that
        ' all such hosts fall into one group. An empty name skips this test and is returned
        ' unchanged further down.
        If Len(sDomainName) > 0 Then
            sLastCharacter = Right(sDomainName, 1)
            If sLastCharacter >= "0" And sLastCharacter <= "9" Then
                s_GetSLDFromDomainName = "0"
                Exit Function
            End If
        End If

        iLen = Len(sDomainName)

        ' Records at most two dot positions from the right: iDot(1) bounds the last label and
        ' iDot(2) the last two.
        For j_Renamed = iLen To 1 Step -1
            If Mid(sDomainName, j_Renamed, 1) = "." Then
                iDotCount = iDotCount + 1
                iDot(iDotCount) = j_Renamed
                If iDotCount = 2 Then
                    Exit For
                End If
            End If
        Next j_Renamed
        ' A name without any dot, for example "localhost", is its own suffix and is returned whole
        ' at the end.
        If iDotCount >= 1 Then
            sLastDomain = LCase(Mid(sDomainName, iDot(1) + 1))
            Select Case sLastDomain
                Case "uk", "au", "sg", "nz", "us", "tw", "cn", "ph", "jp", "za", "kr", "vn", "cr", "zw", "ge", "my", "ar", "il"
                    bRemoveOneSection = True
                Case "at"
                    ' The second-dot position is read only when a second dot was found; otherwise
                    ' iDot(2) would still be zero and Mid would start at position 1.
                    If iDotCount >= 2 Then
                        If Mid(sDomainName, iDot(2) + 1) = "ac.at" Then
                            bRemoveOneSection = True
                        End If
                    End If
                Case "br", "mx"
                    ' With a single dot, as in "example.br", there is no second label to test, so
                    ' the whole name is returned at once.
                    If iDotCount < 2 Then
                        s_GetSLDFromDomainName = sDomainName
                        Exit Function
                    End If
                    sLastThreeDomains_Renamed = Mid(sDomainName, iDot(2) + 1, 4)
                    If sLastThreeDomains_Renamed = "com." Or sLastThreeDomains_Renamed = "org." Or sLastThreeDomains_Renamed = "gov." Then
                        bRemoveOneSection = True
                    End If
                Case "be"
                    If iDotCount >= 2 Then
                        If Mid(sDomainName, iDot(2) + 1) = "ac.be" Then
                            bRemoveOneSection = True
                        End If
                    End If
            End Select

            ' When two labels are kept but only one dot exists, as in "co.uk", the whole name is
            ' already the suffix. Otherwise the text after the second dot from the right is
            ' returned.
            If bRemoveOneSection = True Then
                If iDotCount < 2 Then
                    s_GetSLDFromDomainName = sDomainName
                Else
                    s_GetSLDFromDomainName = Mid(sDomainName, iDot(2) + 1)
                End If
            Else
                s_GetSLDFromDomainName = Mid(sDomainName, iDot(1) + 1)
            End If
        Else
            s_GetSLDFromDomainName = sDomainName
        End If
    End Function
    Public Function s_GetSTLDFromURL(ByRef sURL As String) As String
        'STLD Second Top Level Domaine
        Dim sDomainName As String
        sDomainName = s_GetDomainNameFromURL(sURL)
        s_GetSTLDFromURL = s_GetSLDFromDomainName(sDomainName)
    End Function
    ''' <summary>
    ''' Same two-step path as the function above, ending with s_GetTLDFromDomainName, so the same
    ''' URL yields "uk".
    ''' </summary>
    Public Function s_GetTLDFromURL(ByRef sURL As String) As String
        Dim sDomain_Renamed As String
        sDomain_Renamed = s_GetDomainNameFromURL(sURL)
        s_GetTLDFromURL = s_GetTLDFromDomainName(sDomain_Renamed)
    End Function
    Public Function s_GetSiteFromURL(ByRef sURL As String) As String
        Dim sDomain_Renamed As String
        sDomain_Renamed = s_GetDomainNameFromURL(sURL)
        s_GetSiteFromURL = s_GetSiteNameFromDomainName(sDomain_Renamed)
    End Function

    Public Function s_GetTLDFromDomainName(ByRef sDomainName As String) As String
        Dim j_Renamed, iLen As Integer
        Dim sLastCharacter As String
        If Len(sDomainName) > 0 Then
            sLastCharacter = Right(sDomainName, 1)
            If sLastCharacter >= "0" And sLastCharacter <= "9" Then
                s_GetTLDFromDomainName = "0"
                Exit Function
            End If
        End If
        iLen = Len(sDomainName)

        For j_Renamed = iLen To 1 Step -1
            If Mid(sDomainName, j_Renamed, 1) = "." Then
                s_GetTLDFromDomainName = Mid(sDomainName, j_Renamed + 1)
                Exit Function
            End If
        Next j_Renamed
        s_GetTLDFromDomainName = sDomainName
    End Function

    ''' <summary>
    ''' Scans from the right for the first of the separators . / \ ? : ; and returns whatever
    ''' follows it. Examples: "report.pdf" gives "pdf" and "page.html?id=3" gives "id=3". "folder/"
    ''' and "readme" both end up as "unknown", because nothing follows the separator or there is no
    ''' separator.
    ''' </summary>
    Public Function s_GetFileNameExtension(ByRef sFileName As String) As String
        Dim j_Renamed, l As Integer
        Dim sChar As String
        s_GetFileNameExtension = ""
        l = Len(sFileName)
        For j_Renamed = l To 1 Step -1
            sChar = Mid(sFileName, j_Renamed, 1)
            If sChar = "." Or sChar = "/" Or sChar = "\" Or sChar = "?" Or sChar = ":" Or sChar = ";" Then
                s_GetFileNameExtension = Mid(sFileName, j_Renamed + 1)
                Exit For
            End If
        Next j_Renamed
        If s_GetFileNameExtension = "" Then s_GetFileNameExtension = "unknown"
    End Function
    ''' <summary>
    ''' Rewrites a link structure file grouped by site. Each source page is mapped to its site and
    ''' every target is converted to its site; targets whose site equals their own page's site are
    ''' dropped. All kept targets of one site's pages are written as a single block ending with
    ''' "site&lt;TAB&gt;1". Two passes are needed because a page's site comes from its source line,
    ''' which follows its targets, yet it must be known when those targets are filtered.
    ''' </summary>
    Public Sub LoadAndSaveLinkStructureFileExcludingSiteSelfLinksSiteADM_old(ByRef sSourceFileNameAndPath As String, ByRef sTargetFileNameAndPath As String)
        Dim s_Renamed, sSite As String
        Dim cnPages As Integer
        Dim j_Renamed, iPageNumber As Integer
        Dim k_Renamed, iPreviousSiteCount, iTotalPages, iSiteCount As Integer
        Dim l_Renamed, iSlot, iSlot2_Renamed As Integer
        Dim cnMaxPages As Integer
        Dim iPageSiteSlot() As Integer
        Dim sPostPage() As String
        Dim iNextPageOfSameSite() As Integer
        Dim iLessPagePtr() As Integer
        Dim iMorePagePtr() As Integer
        Dim iLinkStartSub() As Integer
        Dim iLinkEndSub() As Integer
        Dim iPageFirstLinkPtr() As Integer
        Dim sPage() As String
        Dim cnMaxLinks As Integer

        'Make first pass through to get page positions in file
        cnMaxPages = 10000
        ' Two groups of arrays share one capacity and are doubled together. iPageSiteSlot and
        ' iNextPageOfSameSite are indexed by page number; sPostPage, the two pointer arrays and
        ' iPageFirstLinkPtr are indexed by site slot. One capacity is enough because each page
        ' adds at most one site.
        ReDim iPageSiteSlot(cnMaxPages)
        ReDim sPostPage(cnMaxPages)
        ReDim iLessPagePtr(cnMaxPages)
        ReDim iMorePagePtr(cnMaxPages)
        ReDim iNextPageOfSameSite(cnMaxPages)
        ReDim iPageFirstLinkPtr(cnMaxPages)

        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If Len(s_Renamed) > 0 Then
                l_Renamed = InStr(s_Renamed, vbTab)
                If l_Renamed <> 1 Then
                    ' A source line is one that does not start with a tab and contains a tab
                    ' followed by "1". Lines failing either test are ignored in both passes, which
                    ' keeps the page numbering of the two passes aligned.
                    If InStr(s_Renamed, vbTab & "1") > 0 Then
                        iTotalPages = iTotalPages + 1
                        If iTotalPages > cnMaxPages Then
                            cnMaxPages = cnMaxPages * 2
                            ReDim Preserve iPageSiteSlot(cnMaxPages)
                            ReDim Preserve sPostPage(cnMaxPages)
                            ReDim Preserve iLessPagePtr(cnMaxPages)
                            ReDim Preserve iMorePagePtr(cnMaxPages)
                            ReDim Preserve iNextPageOfSameSite(cnMaxPages)
                            ReDim Preserve iPageFirstLinkPtr(cnMaxPages)
                        End If
                        ' l_Renamed holds the first tab position, so the page name is everything
                        ' before it.
                        s_Renamed = Left(s_Renamed, l_Renamed - 1)
                        sSite = LCase(s_GetSiteNameFromDomainName(s_FullDomain(s_Renamed)))
                        iPreviousSiteCount = iSiteCount
                        ' The code compares iSiteCount before and after this insertion to tell
                        ' whether the site was seen for the first time.
                        iSlot = i_GetTriePositionForString(sSite, sPostPage, iLessPagePtr, iMorePagePtr, iSiteCount, False)
                        ' A new site records this page as the head of its page chain. A repeat
                        ' site splices the page in directly after the head, so pages A, B and C of
                        ' one site are chained A, C, B. The chain ends at 0 because the arrays
                        ' start zeroed and pages are numbered from 1.
                        If iPreviousSiteCount <> iSiteCount Then
                            iPageFirstLinkPtr(iSiteCount) = iTotalPages
                        Else
                            iNextPageOfSameSite(iTotalPages) = iNextPageOfSameSite(iPageFirstLinkPtr(iSlot))
                            iNextPageOfSameSite(iPageFirstLinkPtr(iSlot)) = iTotalPages
                        End If
                        iPageSiteSlot(iTotalPages) = iSlot
                    End If
                End If
            End If
        Loop
        FileClose(1)

        'Make second pass through to get link start and end pages
        ReDim iLinkStartSub(iTotalPages)
        ReDim iLinkEndSub(iTotalPages)
        ReDim sPage(50000)
        cnMaxLinks = 50000
        cnPages = 1
        ' The first page's range starts at position 1 because sPage is filled from index 1.
        iLinkStartSub(1) = 1
        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If Len(s_Renamed) > 0 Then
                l_Renamed = InStr(s_Renamed, vbTab)
                If l_Renamed <> 1 Then
                    If InStr(s_Renamed, vbTab & "1") > 0 Then
                        ' Reaching a source line closes the current page's range at the last
                        ' stored target and opens the next page's range one position later. The
                        ' bound check stops a write past iTotalPages after the final page.
                        iLinkEndSub(cnPages) = iPageNumber
                        cnPages = cnPages + 1
                        If Not cnPages > iTotalPages Then
                            iLinkStartSub(cnPages) = iPageNumber + 1
                        End If
                    End If
                Else
                    If l_Renamed = 1 Then
                        ' Targets are converted to sites and compared with the site of the page
                        ' whose source line comes next, since targets precede their source line.
                        ' Sites that are empty or equal to that page's site are not stored.
                        sSite = LCase(s_GetSiteNameFromDomainName(s_FullDomain(Mid(s_Renamed, 2))))
                        If sSite <> "" And sSite <> sPostPage(iPageSiteSlot(cnPages)) Then
                            iPageNumber = iPageNumber + 1
                            If iPageNumber > cnMaxLinks Then
                                cnMaxLinks = cnMaxLinks * 2
                                ReDim Preserve sPage(cnMaxLinks)
                            End If
                            sPage(iPageNumber) = sSite
                        End If
                    End If
                End If
            End If
        Loop
        FileClose(1)
        ' If the second pass counted a different number of source lines than the first, only a
        ' message is shown, and the output is still written from the gathered ranges.
        If Not cnPages = iTotalPages + 1 Then MsgBox("LoadAndSaveLinkStructureFileExcludingSiteSelfLinksSiteADM|PageCount Error!")

        FileOpen(2, (sTargetFileNameAndPath), OpenMode.Output)
        ' Sites are written in the order they were first inserted, and every page on a site's
        ' chain contributes its stored targets. The same target site can therefore appear many
        ' times in one block.
        For k_Renamed = 1 To iSiteCount
            iSlot2_Renamed = iPageFirstLinkPtr(k_Renamed)
            Do
                ' The walk follows iNextPageOfSameSite until it reaches 0.
                For j_Renamed = iLinkStartSub(iSlot2_Renamed) To iLinkEndSub(iSlot2_Renamed)
                    PrintLine(2, vbTab & sPage(j_Renamed))
                Next j_Renamed
                iSlot2_Renamed = iNextPageOfSameSite(iSlot2_Renamed)
            Loop Until iSlot2_Renamed = 0
            PrintLine(2, sPostPage(k_Renamed) & vbTab & "1")
        Next k_Renamed
        FileClose(2)
    End Sub

    ''' <summary>
    ''' Copies a link structure file, keeping only the first occurrence of each target line within
    ''' each block and dropping target lines that contain any of the strings to ignore. Source lines
    ''' are copied unchanged, and sDomainsToIgnore is read from index 1 to iDomainsToIgnoreCount.
    ''' </summary>
    Public Sub LoadAndSaveLinkStructureFileAfterRemovingDuplicates(ByRef sSourceFileNameAndPath As String, ByRef sTargetFileNameAndPath As String, ByRef sDomainsToIgnore() As String, ByRef iDomainsToIgnoreCount As Integer)
        Dim sLine As String
        Dim s_Renamed, l_Renamed, cnUniquePages As Integer
        Dim i_Renamed, cnMaxPages As Integer
        Dim sUniquePage() As String
        Dim iLessPagePtr() As Integer
        Dim iMorePagePtr() As Integer

        cnMaxPages = 10000
        ReDim sUniquePage(cnMaxPages)
        ReDim iLessPagePtr(cnMaxPages)
        ReDim iMorePagePtr(cnMaxPages)

        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        FileOpen(2, (sTargetFileNameAndPath), OpenMode.Output)
        Do Until EOF(1)
            sLine = LineInput(1)
            If sLine <> "" Then
                If Left(sLine, 1) = vbTab Then
                    If iDomainsToIgnoreCount > 0 Then
                        ' l_Renamed is an Integer used as a flag, so False stores 0 and True
                        ' stores -1. When no ignore strings are given it keeps its initial 0, and
                        ' nothing is dropped by this test.
                        l_Renamed = False
                        For i_Renamed = 1 To iDomainsToIgnoreCount
                            ' The test is a substring search over the whole line, so an ignore
                            ' entry also matches inside longer names and paths.
                            If InStr(sLine, sDomainsToIgnore(i_Renamed)) > 0 Then
                                l_Renamed = True
                                Exit For
                            End If
                        Next i_Renamed
                    End If
                    If Not l_Renamed Then
                        ' All three trie arrays are doubled together before inserting, whenever
                        ' the count has reached the current capacity.
                        If cnUniquePages = cnMaxPages Then
                            cnMaxPages = cnMaxPages * 2
                            ReDim Preserve sUniquePage(cnMaxPages)
                            ReDim Preserve iLessPagePtr(cnMaxPages)
                            ReDim Preserve iMorePagePtr(cnMaxPages)
                        End If
                        ' s_Renamed, declared here as an Integer, holds the count before
                        ' insertion. The line is written only when the insertion raised the count,
                        ' meaning the target had not yet appeared in this block.
                        s_Renamed = cnUniquePages
                        i_GetTriePositionForString(Mid(sLine, 2), sUniquePage, iLessPagePtr, iMorePagePtr, cnUniquePages, False)
                        If s_Renamed <> cnUniquePages Then PrintLine(2, sLine)
                    End If
                Else
                    PrintLine(2, sLine)
                    ' A source line ends a block, so the unique count is reset to zero and the
                    ' next block's duplicates are judged afresh. The arrays themselves are not
                    ' cleared.
                    cnUniquePages = 0
                End If
            End If
        Loop
        FileClose(1, 2)
    End Sub

    ''' <summary>
    ''' Filters a link structure file against a list of names (sSitesToUse, read from index 1) and
    ''' writes three files. The link file keeps listed pages with only their listed targets, the
    ''' outlink file keeps listed pages with all their targets, and the inlink file keeps listed
    ''' targets from any page. Names are matched exactly as written, without converting pages or
    ''' targets to sites.
    ''' </summary>
    Public Sub LoadLinkStructureFileAndSaveOnlyListedSitesAndListedLinks(ByRef sSourceFileNameAndPath As String, ByRef sTargetTopSitesLinkStructureFileNameAndPath As String, ByRef sTargetTopSitesOutlinkStructureFileNameAndPath As String, ByRef sTargetTopSitesInlinkStructureFileNameAndPath As String, ByRef sSitesToUse() As String, ByRef iSiteCount As Integer)
        Dim s_Renamed As String
        Dim l_Renamed, i_Renamed, iPageNumber, iSlot, iPageSlot, iTopTargetCount As Integer
        On Error GoTo Problem
        Dim sSite() As String
        Dim iLessSitePtr() As Integer
        Dim iMoreSitePtr() As Integer

        ' The name trie is sized once to the list length plus one and is not grown, so only the
        ' listed names are inserted into it.
        ReDim sSite(iSiteCount + 1)
        ReDim iLessSitePtr(iSiteCount + 1)
        ReDim iMoreSitePtr(iSiteCount + 1)
        For i_Renamed = 1 To iSiteCount
            Debug.WriteLine(sSitesToUse(i_Renamed) & " top 50 site")
            i_GetTriePositionForString(sSitesToUse(i_Renamed), sSite, iLessSitePtr, iMoreSitePtr, iTopTargetCount, False)
        Next i_Renamed
        ' Duplicated names collapse into one trie entry, so a count lower than the list length
        ' means the list had repeats. Processing continues after the message.
        If iSiteCount <> iTopTargetCount Then
            MsgBox("LoadLinkStructureFileAndSaveOnlyListedSitesAndListedLinks Error! Duplicate sites in selected list!" & vbCrLf & Str(iTopTargetCount) & " instead of" & Str(iSiteCount))
        End If

        '1. Get topsite pages
        Dim iPageIsListed() As Integer
        Dim iMaxPages As Integer
        iPageSlot = 1
        ' Pass 1 numbers every source line in file order and marks listed pages with -1 in
        ' iPageIsListed, which is doubled as needed. The later passes read these marks by the same
        ' numbering.
        ReDim iPageIsListed(50000)
        iMaxPages = 50000
        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If s_Renamed <> "" Then
                l_Renamed = InStr(s_Renamed, vbTab)
                ' A tab after position 1 marks a page line. Only these advance iPageNumber, so
                ' iPageIsListed is indexed by page order.
                If l_Renamed > 1 Then
                    iPageNumber = iPageNumber + 1
                    If iPageNumber > iMaxPages Then
                        iMaxPages = iMaxPages * 2
                        ReDim Preserve iPageIsListed(iMaxPages)
                    End If

                    'Added showing matched outlinks in the immediate window
                    'If The outlink is in the list top 50 targets
                    If i_GetTriePositionForString(Left(s_Renamed, l_Renamed - 1), sSite, iLessSitePtr, iMoreSitePtr, iTopTargetCount, True) > 0 Then
                        iPageIsListed(iPageNumber) = -1
                        Debug.WriteLine("[" & Left(s_Renamed, l_Renamed - 1) & "] in list of top 50 targets")
                    Else
                        Debug.WriteLine("[" & Left(s_Renamed, l_Renamed - 1) & "] not in list of top 50 targets")
                    End If
                End If
            End If
        Loop
        FileClose(1)

        '2. Get link structure file of targets lists for topsites
        'Added requirement that both the outlinking page and the target must look like a topsite
        'This deals with outlinks from internal topsite pages to other internal topsite pages that are surplus
        'to the original top 50 sites list
        iPageSlot = 2
        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        FileOpen(2, (sTargetTopSitesLinkStructureFileNameAndPath), OpenMode.Output)
        ' Page numbering restarts at 1 and advances only after a source line, so each target line
        ' is checked against the page whose source line follows it. A listed page's source line is
        ' copied, and its targets are copied only when they are themselves in the list.
        iPageNumber = 1
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If s_Renamed <> "" Then
                l_Renamed = InStr(s_Renamed, vbTab)
                If l_Renamed > 1 Then
                    If iPageIsListed(iPageNumber) <> 0 Then
                        PrintLine(2, s_Renamed)
                    End If
                    iPageNumber = iPageNumber + 1
                Else
                    If iPageIsListed(iPageNumber) <> 0 Then
                        If i_GetTriePositionForString(Mid(s_Renamed, 2), sSite, iLessSitePtr, iMoreSitePtr, iTopTargetCount, True) <> 0 Then
                            PrintLine(2, s_Renamed)
                        End If
                    End If
                End If
            End If
        Loop
        FileClose(1, 2)

        '3. Get outlink structure file of targets lists for topsites
        iPageSlot = 3
        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        FileOpen(2, (sTargetTopSitesOutlinkStructureFileNameAndPath), OpenMode.Output)
        ' Same walk as pass 2, but every target of a listed page is copied, whatever it points to.
        iPageNumber = 1
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If s_Renamed <> "" Then
                l_Renamed = InStr(s_Renamed, vbTab)
                If l_Renamed > 1 Then
                    If iPageIsListed(iPageNumber) <> 0 Then
                        PrintLine(2, s_Renamed)
                    End If
                    iPageNumber = iPageNumber + 1
                Else
                    If iPageIsListed(iPageNumber) <> 0 Then
                        PrintLine(2, s_Renamed)
                    End If
                End If
            End If
        Loop
        FileClose(1, 2)

        '4. Get inlink structure file of sources lists for top sites
        iPageSlot = 4
        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        FileOpen(2, (sTargetTopSitesInlinkStructureFileNameAndPath), OpenMode.Output)
        ' Pass 4 ignores the page marks and copies a target whenever it is in the list. iSlot
        ' records that at least one target of the current block was copied, so the block's source
        ' line is written and the flag is cleared.
        iPageNumber = 1
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If s_Renamed <> "" Then
                l_Renamed = InStr(s_Renamed, vbTab)
                If l_Renamed > 1 Then 'Source
                    If iSlot <> 0 Then
                        PrintLine(2, s_Renamed)
                        iSlot = 0
                    End If
                Else 'Target
                    If i_GetTriePositionForString(Mid(s_Renamed, 2), sSite, iLessSitePtr, iMoreSitePtr, iTopTargetCount, True) <> 0 Then
                        PrintLine(2, s_Renamed)
                        iSlot = -1
                    End If
                End If
            End If
        Loop
        FileClose(1, 2)

        Exit Sub
' Any runtime error in the four passes lands here. Both channels are closed and any partly written
' output files are left as they are.
Problem:
        FileClose(1, 2)
        MsgBox("[LoadLinkStructureFileAndSaveOnlyListedSitesAndListedLinks] Error!" & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Reads column iField (counted from 1) of each non-blank line into sArray from index 1,
    ''' stopping after iArraySize entries. If the file runs out first, iArraySize is lowered to the
    ''' number actually read. The caller must size sArray to at least iArraySize + 1, and every
    ''' non-blank line must have at least iField columns or the Split index fails.
    ''' </summary>
    Public Sub LoadFileIntoArray(ByRef sFileName As String, ByRef sArray() As String, ByRef iArraySize As Integer, ByRef iField As Integer, Optional ByRef iIgnoreFirstLine As Integer = 0)
        Dim s_Renamed As String
        Dim s_() As String
        Dim j_Renamed As Integer
        FileOpen(1, sFileName, OpenMode.Input)
        ' A nonzero iIgnoreFirstLine discards the first line before counting begins.
        If iIgnoreFirstLine Then s_Renamed = LineInput(1)
        Do While Not EOF(1) And j_Renamed < iArraySize
            s_Renamed = LineInput(1)
            If s_Renamed <> "" Then
                s_ = Split(s_Renamed, vbTab)
                j_Renamed = j_Renamed + 1
                sArray(j_Renamed) = s_(iField - 1)
            End If
        Loop
        FileClose(1)
        If j_Renamed < iArraySize Then iArraySize = j_Renamed
    End Sub

    ''' <summary>
    ''' Builds five tab-delimited frequency files from a URL list, each with two header lines. They
    ''' are .pages.txt (count per URL), .domains.txt (all and unique-page counts per domain),
    ''' .sites.txt (which adds domains per site), and .SLDs.txt and .TLDs.txt (sums of the site
    ''' columns plus the number of sites). Each later step reads a file written by an earlier one,
    ''' so the steps must run in this order. One set of parallel arrays is reused throughout; after
    ''' each file is written its entries are cleared and iTotalSites is reset.
    ''' </summary>
    Public Sub SummariseSitesAndTLDFrequenciesFromURLList(ByRef sUrlListFileName As String, Optional ByRef sTargetBaseFileName As String = "", Optional ByRef sHeadingCaption As String = "", Optional ByRef sDataDescription As String = "")
        Dim s_Renamed, sName As String
        Dim k_Renamed, j_Renamed, l_Renamed As Integer
        Dim i_Renamed, iTotalInstances, iTotalSites, iIncrement As Integer
        Dim iMaxSites As Integer
        Dim sSite() As String
        Dim iSiteCount() As Integer
        Dim iUniqueCount() As Integer
        Dim iDomainCount() As Integer
        Dim iSiteDomainCount() As Integer
        Dim iLessPtr() As Integer
        Dim iMorePtr() As Integer
        iMaxSites = 10000
        ReDim sSite(iMaxSites)
        ReDim iSiteCount(iMaxSites)
        ReDim iUniqueCount(iMaxSites)
        ReDim iDomainCount(iMaxSites)
        ReDim iSiteDomainCount(iMaxSites)
        ReDim iLessPtr(iMaxSites)
        ReDim iMorePtr(iMaxSites)

        ' The output base name defaults to the input file name. The caption and description get a
        ' leading space so they can be appended directly to the header text.
        If sTargetBaseFileName = "" Then sTargetBaseFileName = sUrlListFileName
        If sHeadingCaption <> "" Then sHeadingCaption = " " & sHeadingCaption
        If sDataDescription = "" Then
            sDataDescription = " URL or link list (if the original list contained multiple identical URLs, then these are all counted)"
        Else
            sDataDescription = " " & sDataDescription
        End If

        '1. OPEN URL LIST FILE & LOAD ALL UNIQUE PAGES INTO A TRIE
        FileOpen(1, sUrlListFileName, OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            ' Only the text before the first tab is used, further cut at any double quote
            ' character.
            If InStr(s_Renamed, vbTab) > 0 Then
                s_Renamed = Left(s_Renamed, InStr(s_Renamed, vbTab) - 1)
                If InStr(s_Renamed, Chr(34)) > 0 Then
                    s_Renamed = Left(s_Renamed, InStr(s_Renamed, Chr(34)) - 1)
                End If
            End If
            If s_Renamed <> "" Then
                iTotalInstances = iTotalInstances + 1
                iIncrement = 1
                ' The URL's counter in iSiteCount is raised on every occurrence, repeated or not,
                ' which gives the all-instances column.
                i_GetTriePositionForStringAndRecordCount(s_Renamed, iIncrement, sSite, iSiteCount, iLessPtr, iMorePtr, iTotalSites)
                ' Capacity is checked after insertion against the running total, and all seven
                ' arrays are enlarged together so later steps can index them by the same slots.
                If iTotalSites = iMaxSites Then
                    iMaxSites = iMaxSites * 2
                    ReDim Preserve sSite(iMaxSites)
                    ReDim Preserve iSiteCount(iMaxSites)
                    ReDim Preserve iUniqueCount(iMaxSites)
                    ReDim iDomainCount(iMaxSites)
                    ReDim iSiteDomainCount(iMaxSites)
                    ReDim Preserve iLessPtr(iMaxSites)
                    ReDim Preserve iMorePtr(iMaxSites)
                End If
            End If
        Loop
        FileClose(1)

        '2. OUTPUT ALL PAGES (URLS) & THEIR FREQUENCIES
        FileOpen(2, sTargetBaseFileName & ".pages.txt", OpenMode.Output)
        PrintLine(2, "This lists the frequency of each URL in the" & sDataDescription & ". This is useful when the list contains multiple identical URLs.")
        PrintLine(2, "All Pages (URLs)" & sHeadingCaption & vbTab & "Unique Pages" & sHeadingCaption)
        For l_Renamed = 1 To iTotalSites
            PrintLine(2, Format(iSiteCount(l_Renamed), "") & vbTab & sSite(l_Renamed))
            ' Counts and names are blanked as they are written so the same arrays can hold domains
            ' next; iTotalSites is reset separately just below.
            iSiteCount(l_Renamed) = 0
            sSite(l_Renamed) = ""
        Next l_Renamed
        FileClose(2)
        ReorderFileByFirstColumnNumber(sTargetBaseFileName & ".pages.txt", 2)

        '3. CONVERT URLS TO (FULL) DOMAIN NAMES & LOAD ALL UNIQUE DOMANS INTO A TRIE
        iTotalSites = 0
        Application.DoEvents()
        FileOpen(1, sUrlListFileName, OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If InStr(s_Renamed, vbTab) > 0 Then
                s_Renamed = Left(s_Renamed, InStr(s_Renamed, vbTab) - 1)
            End If
            If s_Renamed <> "" Then
                s_Renamed = s_FullDomain(s_Renamed)
                iIncrement = 1
                i_GetTriePositionForStringAndRecordCount(s_Renamed, iIncrement, sSite, iSiteCount, iLessPtr, iMorePtr, iTotalSites)
            End If
        Loop
        FileClose(1)

        '4. COUNT OCCURANCES OF PAGES (DOMAINS) OTHERWISE DO AS ABOVE
        FileOpen(1, sTargetBaseFileName & ".pages.txt", OpenMode.Input)
        s_Renamed = LineInput(1)
        s_Renamed = LineInput(1)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            l_Renamed = InStrRev(s_Renamed, vbTab)
            If l_Renamed > 0 Then
                s_Renamed = Mid(s_Renamed, l_Renamed + 1)
            End If
            If s_Renamed <> "" Then
                iTotalInstances = iTotalInstances + 1
                s_Renamed = s_FullDomain(s_Renamed)
                iIncrement = 1
                ' Example: a.com/x listed twice and a.com/y listed once give a.com 3 in the
                ' all-instances column and 2 here.
                i_GetTriePositionForStringAndRecordCount(s_Renamed, iIncrement, sSite, iUniqueCount, iLessPtr, iMorePtr, iTotalSites)
            End If
        Loop
        FileClose(1)

        '5. OUTPUT ALL DOMAINS & THEIR FREQUENCIES
        FileOpen(2, sTargetBaseFileName & ".domains.txt", OpenMode.Output)
        PrintLine(2, "This lists the frequency of each domain in the" & sDataDescription & ".")
        PrintLine(2, "All pages (URLs)" & sHeadingCaption & vbTab & "Unique pages" & sHeadingCaption & vbTab & "Domain")
        ' Each domains row is "all<TAB>unique<TAB>domain". Entries are cleared as they are
        ' written, ready for sites.
        For l_Renamed = 1 To iTotalSites
            PrintLine(2, Format(iSiteCount(l_Renamed), "") & vbTab & Format(iUniqueCount(l_Renamed), "") & vbTab & sSite(l_Renamed))
            iSiteCount(l_Renamed) = 0
            iUniqueCount(l_Renamed) = 0
            sSite(l_Renamed) = ""
        Next l_Renamed
        FileClose(2)
        iTotalSites = 0
        Application.DoEvents()
        ReorderFileByFirstColumnNumber(sTargetBaseFileName & ".domains.txt", 2)

        '6. CONVERT URLS TO DOMAIN NAMES AND SITE NAMES AND LOAD ALL SITES INTO A TRIE
        FileOpen(1, sTargetBaseFileName & ".domains.txt", OpenMode.Input)
        s_Renamed = LineInput(1) 'Ignore headings line
        s_Renamed = LineInput(1) 'Ignore figures separator line
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            l_Renamed = InStrRev(s_Renamed, vbTab)
            If l_Renamed > 0 Then
                s_Renamed = Mid(s_Renamed, l_Renamed + 1)
                s_Renamed = s_GetSiteNameFromDomainName(s_Renamed)
                iIncrement = 1
                i_GetTriePositionForStringAndRecordCount(s_Renamed, iIncrement, sSite, iDomainCount, iLessPtr, iMorePtr, iTotalSites)
            End If
        Loop
        FileClose(1)

        '7. ADD FREQUENCY OF THESE TO SITE FREQUENCIES
        FileOpen(1, sUrlListFileName, OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            l_Renamed = InStrRev(s_Renamed, vbTab)
            If l_Renamed > 0 Then
                s_Renamed = Left(s_Renamed, l_Renamed - 1)
            End If
            If s_Renamed <> "" Then
                iTotalInstances = iTotalInstances + 1
                s_Renamed = s_GetSiteNameFromDomainName(s_FullDomain(s_Renamed))
                iIncrement = 1
                i_GetTriePositionForStringAndRecordCount(s_Renamed, iIncrement, sSite, iSiteCount, iLessPtr, iMorePtr, iTotalSites)
            End If
        Loop
        FileClose(1)
        FileOpen(1, sTargetBaseFileName & ".pages.txt", OpenMode.Input)
        s_Renamed = LineInput(1)
        s_Renamed = LineInput(1)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            l_Renamed = InStrRev(s_Renamed, vbTab)
            If l_Renamed > 0 Then
                s_Renamed = Mid(s_Renamed, l_Renamed + 1)
            End If
            If s_Renamed <> "" Then
                iTotalInstances = iTotalInstances + 1
                s_Renamed = s_GetSiteNameFromDomainName(s_FullDomain(s_Renamed))
                iIncrement = 1
                i_GetTriePositionForStringAndRecordCount(s_Renamed, iIncrement, sSite, iUniqueCount, iLessPtr, iMorePtr, iTotalSites)
            End If
        Loop
        FileClose(1)
        ' Sites rows hold four columns: all URLs, distinct pages, domains and the site.
        FileOpen(2, sTargetBaseFileName & ".sites.txt", OpenMode.Output)
        PrintLine(2, "This lists the frequency of each site in the" & sDataDescription & ". The count is in terms of (a) the number of all (not necessarily unique) URLs, (b) unique pages and (c) unique domains.")
        PrintLine(2, "All Pages (URLs)" & sHeadingCaption & vbTab & "Unique Pages" & sHeadingCaption & vbTab & "Domains" & sHeadingCaption & vbTab & "Site")
        For l_Renamed = 1 To iTotalSites
            PrintLine(2, Format(iSiteCount(l_Renamed), "") & vbTab & Format(iUniqueCount(l_Renamed), "") & vbTab & Format(iDomainCount(l_Renamed), "") & vbTab & sSite(l_Renamed))
            iSiteCount(l_Renamed) = 0
            iUniqueCount(l_Renamed) = 0
            iDomainCount(l_Renamed) = 0
            sSite(l_Renamed) = ""
        Next l_Renamed
        FileClose(2)
        iTotalSites = 0
        Application.DoEvents()
        ReorderFileByFirstColumnNumber(sTargetBaseFileName & ".sites.txt", 2)

        '8. CONVERT SITES TO SLDS AND SUM FREQUENCIES
        FileOpen(1, sTargetBaseFileName & ".sites.txt", OpenMode.Input)
        s_Renamed = LineInput(1)
        s_Renamed = LineInput(1)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            l_Renamed = InStr(s_Renamed, vbTab)
            If l_Renamed > 0 Then
                ' l_Renamed, k_Renamed and i_Renamed are the first, second and third tab
                ' positions. Rows with fewer than three tabs are skipped, and the name is
                ' everything after the third tab.
                k_Renamed = InStr(l_Renamed + 1, s_Renamed, vbTab)
                If k_Renamed > 0 Then
                    i_Renamed = InStr(k_Renamed + 1, s_Renamed, vbTab)
                    If i_Renamed > 0 Then
                        sName = Mid(s_Renamed, i_Renamed + 1)
                        sName = s_GetSLDFromDomainName(s_FullDomain(sName))
                        iIncrement = 1
                        j_Renamed = i_GetTriePositionForStringAndRecordCount(sName, iIncrement, sSite, iSiteDomainCount, iLessPtr, iMorePtr, iTotalSites)
                        ' j_Renamed is the slot returned for the suffix. Val reads the leading
                        ' number of each column, and CInt stores the sum back as an Integer.
                        iSiteCount(j_Renamed) = CInt(iSiteCount(j_Renamed) + Val(Left(s_Renamed, l_Renamed - 1)))
                        iUniqueCount(j_Renamed) = CInt(iUniqueCount(j_Renamed) + Val(Mid(s_Renamed, l_Renamed + 1, k_Renamed - l_Renamed - 1)))
                        iDomainCount(j_Renamed) = CInt(iDomainCount(j_Renamed) + Val(Mid(s_Renamed, k_Renamed + 1, i_Renamed - k_Renamed - 1)))
                    End If
                End If
            End If
        Loop
        FileClose(1)
        FileOpen(2, sTargetBaseFileName & ".SLDs.txt", OpenMode.Output)
        PrintLine(2, "This lists the frequency of each SLD" & sDataDescription & ". The count is in terms of (a) the number of all (not necessarily unique) URLs, (b) the number of unique pages, (c) unique domains and (d) unique sites.")
        PrintLine(2, "All Pages (URLs)" & sHeadingCaption & vbTab & "Unique Pages" & sHeadingCaption & vbTab & "Domains" & sHeadingCaption & vbTab & "Sites" & sHeadingCaption & vbTab & "SLD")
        For l_Renamed = 1 To iTotalSites
            PrintLine(2, Format(iSiteCount(l_Renamed), "") & vbTab & Format(iUniqueCount(l_Renamed), "") & vbTab & Format(iDomainCount(l_Renamed), "") & vbTab & Format(iSiteDomainCount(l_Renamed), "") & vbTab & sSite(l_Renamed))
            iSiteCount(l_Renamed) = 0
            iUniqueCount(l_Renamed) = 0
            iDomainCount(l_Renamed) = 0
            iSiteDomainCount(l_Renamed) = 0
            sSite(l_Renamed) = ""
        Next l_Renamed
        FileClose(2)
        iTotalSites = 0
        Application.DoEvents()
        ReorderFileByFirstColumnNumber(sTargetBaseFileName & ".SLDs.txt", 2)

        '9. NOW CONVERT SITES TO TOP-LEVEL DOMAIN & SUM FREQUENCIES
        FileOpen(1, sTargetBaseFileName & ".sites.txt", OpenMode.Input)
        s_Renamed = LineInput(1)
        s_Renamed = LineInput(1)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            l_Renamed = InStr(s_Renamed, vbTab)
            If l_Renamed > 0 Then
                k_Renamed = InStr(l_Renamed + 1, s_Renamed, vbTab)
                If k_Renamed > 0 Then
                    i_Renamed = InStr(k_Renamed + 1, s_Renamed, vbTab)
                    If i_Renamed > 0 Then
                        sName = Mid(s_Renamed, i_Renamed + 1)
                        sName = s_GetTLDFromDomainName(s_FullDomain(sName))
                        iIncrement = 1
                        j_Renamed = i_GetTriePositionForStringAndRecordCount(sName, iIncrement, sSite, iSiteDomainCount, iLessPtr, iMorePtr, iTotalSites)
                        iSiteCount(j_Renamed) = CInt(iSiteCount(j_Renamed) + Val(Left(s_Renamed, l_Renamed - 1)))
                        iUniqueCount(j_Renamed) = CInt(iUniqueCount(j_Renamed) + Val(Mid(s_Renamed, l_Renamed + 1, k_Renamed - l_Renamed - 1)))
                        iDomainCount(j_Renamed) = CInt(iDomainCount(j_Renamed) + Val(Mid(s_Renamed, k_Renamed + 1, i_Renamed - k_Renamed - 1)))
                    End If
                End If
            End If
        Loop
        FileClose(1)
        FileOpen(2, sTargetBaseFileName & ".TLDs.txt", OpenMode.Output)
        PrintLine(2, "This lists the frequency of each TLD" & sDataDescription & ". The count is in terms of (a) the number of all (not necessarily unique) URLs, (b) the number of unique pages, (c) unique domains and (d) unique sites.")
        PrintLine(2, "All Pages (URLs)" & sHeadingCaption & vbTab & "Unique Pages" & sHeadingCaption & vbTab & "Domains" & sHeadingCaption & vbTab & "Sites" & sHeadingCaption & vbTab & "TLD")
        For l_Renamed = 1 To iTotalSites
            PrintLine(2, Format(iSiteCount(l_Renamed), "") & vbTab & Format(iUniqueCount(l_Renamed), "") & vbTab & Format(iDomainCount(l_Renamed), "") & vbTab & Format(iSiteDomainCount(l_Renamed), "") & vbTab & sSite(l_Renamed))
            iSiteCount(l_Renamed) = 0
            iUniqueCount(l_Renamed) = 0
            iDomainCount(l_Renamed) = 0
            iSiteDomainCount(l_Renamed) = 0
            sSite(l_Renamed) = ""
        Next l_Renamed
        FileClose(2)
        iTotalSites = 0
        Application.DoEvents()
        ReorderFileByFirstColumnNumber(sTargetBaseFileName & ".TLDs.txt", 2)
    End Sub
    ''' <summary>
    ''' Removes a three- or four-character extension when a dot sits fourth or fifth from the end.
    ''' Names under five characters and names without such a dot come back unchanged. Examples:
    ''' "data.txt" has its dot at position 5 of 8 and gives "data"; "page.html" has its dot at
    ''' position 5 of 9 and gives "page".
    ''' </summary>
    Public Function s_ChopFileNameExtension(ByRef sFileName As String) As String
        If Len(sFileName) < 5 Then
            s_ChopFileNameExtension = sFileName
        ElseIf Mid(sFileName, Len(sFileName) - 3, 1) = "." Then
            s_ChopFileNameExtension = Left(sFileName, Len(sFileName) - 4)
        ElseIf Mid(sFileName, Len(sFileName) - 4, 1) = "." Then
            s_ChopFileNameExtension = Left(sFileName, Len(sFileName) - 5)
        Else
            s_ChopFileNameExtension = sFileName
        End If
    End Function
    ''' <summary>
    ''' Compares two frequency files by name. File 1's rows are written in file 1's rank order, each
    ''' beside the same name's rank, count and share from file 2; file 2's unmatched rows follow
    ''' with blank file 1 columns. A row is written if either file's count reaches
    ''' iMinFrequencyToReport. When either file has a weighted column, the finished file is
    ''' reordered by ReorderCumulativeSummaryFileByCumulativePercent.
    ''' </summary>
    Public Sub MakeComparativeFrequencySummaryFile(ByRef sSummaryFile1 As String, ByRef sSummaryFile2 As String, ByRef sTargetFile As String, Optional ByRef iMinFrequencyToReport As Integer = 0)
        '1=more frequent, 2=less frequent
        Dim sLine1IDNameNumber(3), sLine2IDNameNumber(3), sName1(), sName2() As String
        Dim iCount1(), iCount2() As Integer
        Dim i_Renamed, j_Renamed, iTotalFrequency1, iTotalFrequency2 As Integer
        Dim fWeightedCount1(), fWeightedCount2() As Single
        Dim iSortKey1(), iSortKey2() As Integer
        Dim iDataRows1, iDataRows2 As Integer
        Dim fTempSortKey1(), fTempSortKey2() As Single
        Dim iName2SortIndex() As Integer
        Dim iOutput As Integer

        ' Headings come back at index 1 (count heading), 0 (name heading) and 3 (weighted heading,
        ' left empty for files without a weighted column); index 2 is not filled.
        LoadFrequencyFile(sSummaryFile1, sLine1IDNameNumber, sName1, iCount1, fWeightedCount1, iDataRows1)
        LoadFrequencyFile(sSummaryFile2, sLine2IDNameNumber, sName2, iCount2, fWeightedCount2, iDataRows2)

        'SORT ON ONE FREQUENCY (weighted one if it's present)
        Call Sort.AssignRanksToListOfNumbers(iCount1, fTempSortKey1, 1, iDataRows1)
        Call Sort.AssignRanksToListOfNumbers(iCount2, fTempSortKey2, 1, iDataRows2)
        ReDim iSortKey1(iDataRows1)
        ReDim iSortKey2(iDataRows2)
        ' iName2SortIndex is an index of file 2 that is sorted by name, so names from file 1 can be searched
        ' in it.
        ReDim iName2SortIndex(iDataRows2)
        ' Sort indexes start as the identity so the sorts reorder positions without moving the
        ' data arrays. The totals give each row's share as its count divided by the file total.
        For i_Renamed = 1 To iDataRows1
            iSortKey1(i_Renamed) = i_Renamed
            'TOTAL THE FREQUENCIES SO THAT PERCENTAGES CAN BE CALCULATED
            iTotalFrequency1 = iTotalFrequency1 + iCount1(i_Renamed)
        Next i_Renamed
        For j_Renamed = 1 To iDataRows2
            iSortKey2(j_Renamed) = j_Renamed
            'TOTAL THE FREQUENCIES SO THAT PERCENTAGES CAN BE CALCULATED
            iTotalFrequency2 = iTotalFrequency2 + iCount2(j_Renamed)
            iName2SortIndex(j_Renamed) = j_Renamed
        Next j_Renamed

        'STEP 2: SORT EACH FILE'S COUNTS VIA INDEX
        Call Sort.QuickSortSingleViaIndex(fTempSortKey1, iSortKey1, 1, iDataRows1)
        Call Sort.QuickSortSingleViaIndex(fTempSortKey2, iSortKey2, 1, iDataRows2)

        'STEP 4: FIND DATA POSITION IN FILE 2 OF SITE(Idx1) NAME AND SET ITS COMPARISON POINTER (ITEM2) TO IT
        QuickSortStringsViaIndex(sName2, iName2SortIndex, 1, iDataRows2)

        'SCAN & OUTPUT RECORDS IN ORDER OF THE 'MORE FREQUENT' FILE (FILE 1)
        'NO VALUES SHOULD EVER COME OUT NEGATIVE EXCEPT THE VARIOUS TOTALS
        FileOpen(2, sTargetFile, OpenMode.Output)
        Print(2, "Rank1" & vbTab & sLine1IDNameNumber(0) & vbTab & sLine1IDNameNumber(1) & vbTab & "%" & vbTab)
        If sLine1IDNameNumber(3) <> "" Then
            Print(2, sLine1IDNameNumber(3) & vbTab)
        End If
        If sLine2IDNameNumber(3) <> "" Then
            PrintLine(2, "Rank2" & vbTab & sLine2IDNameNumber(1) & vbTab & "%" & vbTab & sLine2IDNameNumber(3))
        Else
            PrintLine(2, "Rank2" & vbTab & sLine2IDNameNumber(1) & vbTab & "%")
        End If
        For i_Renamed = 1 To iDataRows1
            j_Renamed = i_FastFindStringInIndexSortedList(sName1(iSortKey1(i_Renamed)), sName2, iName2SortIndex, 1, iDataRows2)
            iOutput = 0
            ' With the default minimum of 0, every row of file 1 is written.
            If iCount1(iSortKey1(i_Renamed)) >= iMinFrequencyToReport Then
                iOutput = -1
            Else
                If j_Renamed > 0 Then
                    If iCount2(iName2SortIndex(j_Renamed)) >= iMinFrequencyToReport Then
                        iOutput = -1
                    End If
                End If
            End If
            If iOutput <> 0 Then
                ' The share column is count over total written as a fraction with six decimals,
                ' not multiplied by 100; for example, 25 out of 200 prints 0.125000.
                Print(2, Format(fTempSortKey1(iSortKey1(i_Renamed)), "#.000") & vbTab & sName1(iSortKey1(i_Renamed)) & vbTab & Format(iCount1(iSortKey1(i_Renamed)), "") & vbTab & Format(iCount1(iSortKey1(i_Renamed)) / iTotalFrequency1, "0.000000") & vbTab)
                If sLine1IDNameNumber(3) <> "" Then
                    Print(2, Format(fWeightedCount1(iSortKey1(i_Renamed)), "#.0") & vbTab)
                End If
                ' Missing file 2 values are written as empty cells so every row keeps the same
                ' number of columns; the extra tab stands for the weighted column when file 2 has
                ' one.
                If j_Renamed = 0 Then
                    'item 2 not present!
                    If sLine2IDNameNumber(3) <> "" Then
                        PrintLine(2, vbTab & vbTab & vbTab)
                    Else
                        PrintLine(2, vbTab & vbTab)
                    End If
                Else
                    'item 2 is present
                    Print(2, Format(fTempSortKey2(iName2SortIndex(j_Renamed)), "#.000") & vbTab & Format(iCount2(iName2SortIndex(j_Renamed)), "") & vbTab & Format(iCount2(iName2SortIndex(j_Renamed)) / iTotalFrequency2, "0.000000"))
                    If sLine2IDNameNumber(3) <> "" Then
                        PrintLine(2, vbTab & Format(fWeightedCount2(iName2SortIndex(j_Renamed)), "#.0"))
                    Else
                        PrintLine(2)
                    End If

                    'STEP 5: FLAG ALL ITEMS figure 2 WHICH HAVE APPEARED WITH IVALUE=-1
                    iCount2(iName2SortIndex(j_Renamed)) = -1
                End If
            End If
        Next i_Renamed

        'STEP 5: SCAN AND OUTPUT ALL ITEMS figure 2 WHICH HAVE NOT APPEARED YET
        For j_Renamed = 1 To iDataRows2
            If iCount2(iSortKey2(j_Renamed)) >= iMinFrequencyToReport Then
                Print(2, vbTab & sName2(iSortKey2(j_Renamed)) & vbTab & vbTab & vbTab)
                If sLine1IDNameNumber(3) <> "" Then
                    Print(2, vbTab)
                End If
                Print(2, Format(fTempSortKey2(iSortKey2(j_Renamed)), "#.000") & vbTab & Format(iCount2(iSortKey2(j_Renamed)), "") & vbTab & Format(iCount2(iSortKey2(j_Renamed)) / iTotalFrequency2, "0.000000"))
                If sLine2IDNameNumber(3) <> "" Then
                    PrintLine(2, vbTab & Format(fWeightedCount2(iSortKey2(j_Renamed)), "#.0"))
                Else
                    PrintLine(2)
                End If

            End If
        Next j_Renamed
        FileClose(2)

        ' Reorders the finished file in place by the combined share columns. Rows without any
        ' weight column are too short for that routine, so such a file keeps its written order.
        If sLine1IDNameNumber(3) <> "" Or sLine2IDNameNumber(3) <> "" Then
            ReorderCumulativeSummaryFileByCumulativePercent(sTargetFile)
        End If
    End Sub
    ''' <summary>
    ''' Loads a summary file that has one header line and either "count&lt;TAB&gt;name" or
    ''' "count&lt;TAB&gt;weight&lt;TAB&gt;name" rows, chosen by the header's column count. Rows fill
    ''' iCount, fWeightedCount and sName from index 1. The arrays are sized from the file's line
    ''' count minus the header, and iDataRows keeps that value even when blank lines are skipped.
    ''' </summary>
    Private Sub LoadFrequencyFile(ByRef sSummaryFile As String, ByRef sHeadings() As String, ByRef sName() As String, ByRef iCount() As Integer, ByRef fWeightedCount() As Single, ByRef iDataRows As Integer)
        Dim s_Renamed As String
        Dim sCopy_Renamed() As String
        Dim i_Renamed As Integer
        On Error GoTo PROBLEM
        iDataRows = i_CountLinesInFile(sSummaryFile, False) - 1
        ReDim iCount(iDataRows)
        ReDim sName(iDataRows)
        ReDim fWeightedCount(iDataRows)
        FileOpen(1, (sSummaryFile), OpenMode.Input)
        s_Renamed = LineInput(1) 'Ignore title line (i.e. heading names line)

        sCopy_Renamed = Split(s_Renamed, vbTab)
        sHeadings(1) = sCopy_Renamed(0)
        ' A header with exactly two columns selects the unweighted layout; any other column count
        ' is read as the three-column layout.
        If UBound(sCopy_Renamed) = 1 Then
            sHeadings(0) = sCopy_Renamed(1)
            Do Until EOF(1)
                s_Renamed = LineInput(1)
                If s_Renamed <> "" Then
                    i_Renamed = i_Renamed + 1
                    sCopy_Renamed = Split(s_Renamed, vbTab)
                    iCount(i_Renamed) = CInt(Val(sCopy_Renamed(0)))
                    sName(i_Renamed) = sCopy_Renamed(1)
                End If
            Loop
        Else
            sHeadings(3) = sCopy_Renamed(1)
            sHeadings(0) = sCopy_Renamed(2)
            Do Until EOF(1)
                s_Renamed = LineInput(1)
                If s_Renamed <> "" Then
                    i_Renamed = i_Renamed + 1
                    sCopy_Renamed = Split(s_Renamed, vbTab)
                    iCount(i_Renamed) = CInt(Val(sCopy_Renamed(0)))
                    fWeightedCount(i_Renamed) = CSng(Val(sCopy_Renamed(1)))
                    sName(i_Renamed) = sCopy_Renamed(2)
                End If
            Loop
        End If
        FileClose(1)
        Exit Sub
PROBLEM:
        MsgBox("Fatal Error in LoadFrequencyFile! Cannot open or load all of " & sSummaryFile)
        ' The file is closed and no rows are returned to the caller.
        FileClose(1)
        iDataRows = 0
        Exit Sub
    End Sub
    ''' <summary>
    ''' Counts source lines, i.e. non-empty lines that do not start with a tab. If the file cannot
    ''' be opened, a message is shown and 0 is returned, since the function value was not set.
    ''' </summary>
    Public Function i_CountSourcePagesInLinkStructureFile(ByRef sFileName As String) As Integer
        Dim s_Renamed As String
        Dim iDataRows_Renamed As Integer
        On Error GoTo PROBLEM
        FileOpen(1, (sFileName), OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If Len(s_Renamed) > 0 Then
                If Left(s_Renamed, 1) <> vbTab Then
                    iDataRows_Renamed = iDataRows_Renamed + 1
                End If
            End If
        Loop
        FileClose(1)
        i_CountSourcePagesInLinkStructureFile = iDataRows_Renamed
        Exit Function
PROBLEM:
        MsgBox("File not found! " & sFileName)
    End Function

    Public Function b_IsSiteOrDomainSelfLink(ByRef sLinkPartialURL As String, ByRef sSourcePageDomainName As String, ByRef iCalculateBySite As Integer) As Integer
        If iCalculateBySite Then
            If InStr(s_GetDomainNameFromURL(sLinkPartialURL), s_GetSiteNameFromDomainName(sSourcePageDomainName)) > 0 Then
                b_IsSiteOrDomainSelfLink = True
            End If
        Else
            If InStr(s_GetDomainNameFromURL(sLinkPartialURL), sSourcePageDomainName) > 0 Then
                b_IsSiteOrDomainSelfLink = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Uses the same two-pass page chaining by site as
    ''' LoadAndSaveLinkStructureFileExcludingSiteSelfLinksSiteADM_old, but keeps every non-empty
    ''' target, same-site ones included. It writes two files: one with targets converted to sites
    ''' and one with the raw targets lowercased. Both files get one "site&lt;TAB&gt;1" line after
    ''' each site's block.
    ''' </summary>
    Public Sub LoadAndSaveLinkStructureFileSiteSiteADMandSitePageADMWithDuplicates_old(ByRef sSourceFileNameAndPath As String, ByRef sTargetSiteSiteFileNameAndPath As String, ByRef sTargetSitePageFileNameAndPath As String)
        Dim s_Renamed, sSite As String
        Dim j_Renamed, l_Renamed As Integer
        Dim cnPages, iPrevious, iTotalPages, iSiteCount As Integer
        Dim m_Renamed, iSlot As Integer
        Dim i_Renamed, cnMaxPages, iPageNumber As Integer
        Dim iPageSiteSlot() As Integer
        Dim sPostPage() As String
        Dim iNextPageOfSameSite() As Integer
        Dim iLessPagePtr() As Integer
        Dim iMorePagePtr() As Integer
        Dim iLinkStartSub() As Integer
        Dim iLinkEndSub() As Integer
        Dim iPageFirstLinkPtr() As Integer
        Dim sPage() As String
        Dim cnMaxLinks As Integer

        'Make first pass through to get page positions in file
        cnMaxPages = 10000
        ReDim iPageSiteSlot(cnMaxPages)
        ReDim sPostPage(cnMaxPages)
        ReDim iLessPagePtr(cnMaxPages)
        ReDim iMorePagePtr(cnMaxPages)
        ReDim iNextPageOfSameSite(cnMaxPages)
        ReDim iPageFirstLinkPtr(cnMaxPages)

        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If Len(s_Renamed) > 0 Then
                l_Renamed = InStr(s_Renamed, vbTab)
                If l_Renamed <> 1 Then
                    If InStr(s_Renamed, vbTab & "1") > 0 Then
                        iTotalPages = iTotalPages + 1
                        If iTotalPages > cnMaxPages Then
                            cnMaxPages = cnMaxPages * 2
                            ReDim Preserve iPageSiteSlot(cnMaxPages)
                            ReDim Preserve sPostPage(cnMaxPages)
                            ReDim Preserve iNextPageOfSameSite(cnMaxPages)
                            ReDim Preserve iLessPagePtr(cnMaxPages)
                            ReDim Preserve iMorePagePtr(cnMaxPages)
                            ReDim Preserve iPageFirstLinkPtr(cnMaxPages)
                        End If
                        s_Renamed = Left(s_Renamed, l_Renamed - 1)
                        sSite = LCase(s_GetSiteNameFromDomainName(s_FullDomain(s_Renamed)))
                        iPrevious = iSiteCount
                        iSlot = i_GetTriePositionForString(sSite, sPostPage, iLessPagePtr, iMorePagePtr, iSiteCount, False)
                        If iPrevious <> iSiteCount Then
                            iPageFirstLinkPtr(iSiteCount) = iTotalPages
                        Else
                            ' Same splice as in the earlier routine: the new page goes directly
                            ' after the chain head, so the chain runs head, newest pages, and ends
                            ' with the site's second page.
                            iNextPageOfSameSite(iTotalPages) = iNextPageOfSameSite(iPageFirstLinkPtr(iSlot))
                            iNextPageOfSameSite(iPageFirstLinkPtr(iSlot)) = iTotalPages
                        End If
                        iPageSiteSlot(iTotalPages) = iSlot
                    End If
                End If
            End If
        Loop
        FileClose(1)

        'Make second pass through to get link start and end pages
        ReDim iLinkStartSub(iTotalPages)
        ReDim iLinkEndSub(iTotalPages)
        ReDim sPage(50000)
        cnMaxLinks = 50000
        cnPages = 1
        iLinkStartSub(1) = 1
        FileOpen(1, (sSourceFileNameAndPath), OpenMode.Input)
        Do Until EOF(1)
            s_Renamed = LineInput(1)
            If Len(s_Renamed) > 0 Then
                l_Renamed = InStr(s_Renamed, vbTab)
                If l_Renamed <> 1 Then
                    If InStr(s_Renamed, vbTab & "1") > 0 Then
                        iLinkEndSub(cnPages) = iPageNumber
                        cnPages = cnPages + 1
                        If Not cnPages > iTotalPages Then
                            iLinkStartSub(cnPages) = iPageNumber + 1
                        End If
                    End If
                Else
                    If l_Renamed = 1 Then
                        ' An empty target line takes a slot and then gives it back by
                        ' decrementing, so only non-empty targets are stored.
                        iPageNumber = iPageNumber + 1
                        If iPageNumber > cnMaxLinks Then
                            cnMaxLinks = cnMaxLinks * 2
                            ReDim Preserve sPage(cnMaxLinks)
                        End If
                        sPage(iPageNumber) = Mid(s_Renamed, 2)
                        If sPage(iPageNumber) = "" Then iPageNumber = iPageNumber - 1
                    End If
                End If
            End If
        Loop
        FileClose(1)
        If Not cnPages = iTotalPages + 1 Then MsgBox("LoadAndSaveLinkStructureFileExcludingSiteSelfLinksSiteADM|PageCount Error!")

        FileOpen(2, (sTargetSiteSiteFileNameAndPath), OpenMode.Output)
        FileOpen(3, (sTargetSitePageFileNameAndPath), OpenMode.Output)
        For m_Renamed = 1 To iSiteCount
            i_Renamed = iPageFirstLinkPtr(m_Renamed)
            Do
                For j_Renamed = iLinkStartSub(i_Renamed) To iLinkEndSub(i_Renamed)
                    ' Targets whose site comes out empty are left out of the site file but still
                    ' written, lowercased, to the page file, so the two files can hold different
                    ' numbers of target lines.
                    sSite = LCase(s_GetSiteNameFromDomainName(s_FullDomain(sPage(j_Renamed))))
                    If sSite <> "" Then
                        PrintLine(2, vbTab & sSite)
                    End If
                    PrintLine(3, vbTab & LCase(sPage(j_Renamed)))
                Next j_Renamed
                i_Renamed = iNextPageOfSameSite(i_Renamed)
            Loop Until i_Renamed = 0
            PrintLine(2, sPostPage(m_Renamed) & vbTab & "1")
            PrintLine(3, sPostPage(m_Renamed) & vbTab & "1")
        Next m_Renamed
        FileClose(2, 3)
    End Sub

    ''' <summary>
    ''' Rewrites a link structure file at a chosen level for each end. Code 0 keeps the text, 1
    ''' gives the domain without a leading dot, 2 the site, 3 the suffix from s_GetSTLDFromURL and 4
    ''' the last label. Pages are loaded first so each target line can be paired with the converted
    ''' name of its source. Each "source&lt;TAB&gt;target" pair is then stored once, and the sorted
    ''' pairs are written back as blocks.
    ''' </summary>
    Public Sub LoadLinkStructureFileAndSaveAsDifferentADM(ByRef sSourceLinkStructureFileNameAndPath As String, ByVal iLinkSourceADM As Integer, ByVal iLinkTargetADM As Integer, ByVal bConvertSourceToLowerCase As Boolean, ByVal bConvertTargetToLowerCase As Boolean, ByRef sTargetLinkStructureFileNameAndPath As String)
        Dim iLinkCount As Integer
        Dim sLink() As String
        Dim iLinkLessPtr() As Integer
        Dim iLinkMorePtr() As Integer
        Dim iMaxLinks As Integer
        Dim sPageArray() As String
        Dim iPageCount As Integer
        Dim iMaxPages As Integer
        ' Starting capacities only; the loaders receive them by reference and double them as
        ' needed.
        iMaxLinks = 50000
        iMaxPages = 10000

        LoadPagesIntoArray(sSourceLinkStructureFileNameAndPath, iLinkSourceADM, bConvertSourceToLowerCase, sPageArray, iPageCount, iMaxPages)
        LoadLinksIntoLinkArray(sSourceLinkStructureFileNameAndPath, iLinkTargetADM, bConvertTargetToLowerCase, sPageArray, iPageCount, sLink, iLinkLessPtr, iLinkMorePtr, iLinkCount, iMaxLinks)
        PrintLinkArrayToLinkStructureFile(sLink, iLinkCount, sTargetLinkStructureFileNameAndPath)
    End Sub

    ''' <summary>
    ''' Writes "source&lt;TAB&gt;target" strings back as a link structure file. Sorting through an
    ''' index brings entries of the same source together; each target is written as a tab-prefixed
    ''' line, and a "source&lt;TAB&gt;1" line closes each run. Example: sorted entries
    ''' "a&lt;TAB&gt;x", "a&lt;TAB&gt;y", "b&lt;TAB&gt;z" are written as "&lt;TAB&gt;x",
    ''' "&lt;TAB&gt;y", "a&lt;TAB&gt;1", "&lt;TAB&gt;z", "b&lt;TAB&gt;1". With no entries, an empty
    ''' file is created.
    ''' </summary>
    Public Sub PrintLinkArrayToLinkStructureFile(ByRef sLink() As String, ByVal iLinkCount As Integer, ByVal sTargetLinkStructureFileNameAndPath As String)
        Dim iSortIndex() As Integer
        ReDim iSortIndex(iLinkCount)
        Dim i_Renamed As Integer
        Dim sPagesAndLinks() As String
        Dim sPage As String
        Dim swTargetLinkStructureFile As System.IO.StreamWriter
        For i_Renamed = 1 To iLinkCount
            iSortIndex(i_Renamed) = i_Renamed
        Next i_Renamed
        Sort.QuickSortStringsViaIndex(sLink, iSortIndex, 1, iLinkCount)
        swTargetLinkStructureFile = New System.IO.StreamWriter(sTargetLinkStructureFileNameAndPath)
        If iLinkCount >= 1 Then
            sPagesAndLinks = Split(sLink(iSortIndex(1)), vbTab)
            swTargetLinkStructureFile.WriteLine(vbTab & sPagesAndLinks(1))
            sPage = sPagesAndLinks(0)
            For i_Renamed = 2 To iLinkCount
                sPagesAndLinks = Split(sLink(iSortIndex(i_Renamed)), vbTab)
                ' A change in the source part means the previous run is complete, so its closing
                ' line is written before the new target.
                If Not sPagesAndLinks(0) = sPage Then
                    swTargetLinkStructureFile.WriteLine(sPage & vbTab & "1")
                    sPage = sPagesAndLinks(0)
                End If
                swTargetLinkStructureFile.WriteLine(vbTab & sPagesAndLinks(1))
            Next i_Renamed
            swTargetLinkStructureFile.WriteLine(sPage & vbTab & "1")
        End If
        swTargetLinkStructureFile.Close()
    End Sub

    ''' <summary>
    ''' Builds "source&lt;TAB&gt;target" strings. iPage starts at 1 and moves on after each source
    ''' line, so each target is paired with the sPageArray entry of the source line that follows it;
    ''' sPageArray must therefore come from LoadPagesIntoArray on the same file. The target is
    ''' converted with the same level codes, and i_GetTriePositionForString stores each distinct
    ''' pair once.
    ''' </summary>
    Public Sub LoadLinksIntoLinkArray(ByRef sSourceLinkStructureFileNameAndPath As String, ByVal iTargetADM As Integer, ByVal bConvertTargetToLowerCase As Boolean, ByRef sPageArray() As String, ByRef iPageCount As Integer, ByRef sLinkArray() As String, ByRef iLinkLessPtr() As Integer, ByRef iLinkMorePtr() As Integer, ByRef iLinkCount As Integer, ByRef iMaxLinks As Integer)
        ReDim sLinkArray(iMaxLinks)
        ReDim iLinkLessPtr(iMaxLinks)
        ReDim iLinkMorePtr(iMaxLinks)
        Dim sLink As String
        Dim iPage As Integer
        Dim srLinkStructureFile As System.IO.StreamReader
        srLinkStructureFile = New System.IO.StreamReader(sSourceLinkStructureFileNameAndPath)

        sLink = srLinkStructureFile.ReadLine()
        iPage = 1
        Do While Not sLink Is Nothing
            If Not sLink = "" Then
                If Not sLink.Substring(0, 1) = vbTab Then
                    iPage = iPage + 1
                Else
                    ' Capacity is doubled for all three arrays together when the count reaches it,
                    ' before the insertion.
                    If iLinkCount = iMaxLinks Then
                        iMaxLinks = iMaxLinks * 2
                        ReDim Preserve sLinkArray(iMaxLinks)
                        ReDim Preserve iLinkLessPtr(iMaxLinks)
                        ReDim Preserve iLinkMorePtr(iMaxLinks)
                    End If
                    ' Lowercasing applies to the target line before conversion; the source name
                    ' was already converted when the pages were loaded.
                    If bConvertTargetToLowerCase Then
                        sLink = sLink.ToLower()
                    End If

                    ' For a code other than 0 to 4, the line is left as read, leading tab
                    ' included.
                    Select Case iTargetADM
                        Case 0
                            sLink = sPageArray(iPage) & vbTab & sLink.Substring(1)
                        Case 1
                            sLink = sPageArray(iPage) & vbTab & s_GetDomainNameFromURL(sLink.Substring(1), True, False)
                        Case 2
                            sLink = sPageArray(iPage) & vbTab & s_GetSiteFromURL(sLink.Substring(1))
                        Case 3
                            sLink = sPageArray(iPage) & vbTab & s_GetSTLDFromURL(sLink.Substring(1))
                        Case 4
                            sLink = sPageArray(iPage) & vbTab & s_GetTLDFromURL(sLink.Substring(1))
                    End Select
                    i_GetTriePositionForString(sLink, sLinkArray, iLinkLessPtr, iLinkMorePtr, iLinkCount, False)
                End If
            End If
            sLink = srLinkStructureFile.ReadLine()
        Loop
        srLinkStructureFile.Close()
    End Sub

    ''' <summary>
    ''' Fills sPageArray from index 1 with each source line's name, the text before its first tab,
    ''' converted by the level code (0 as is, 1 domain without leading dot, 2 site, 3 suffix, 4 last
    ''' label). iPageCount is added to rather than reset, so a caller wanting a fresh list passes 0.
    ''' Every source line must contain a tab, or the Substring call fails.
    ''' </summary>
    Public Sub LoadPagesIntoArray(ByRef sSourceLinkStructureFileNameAndPath As String, ByVal iADM As Integer, ByVal bConvertToLowerCase As Boolean, ByRef sPageArray() As String, ByRef iPageCount As Integer, ByRef iMaxPages As Integer)
        ReDim sPageArray(iMaxPages)
        Dim sLink As String
        Dim srLinkStructureFile As System.IO.StreamReader
        srLinkStructureFile = New System.IO.StreamReader(sSourceLinkStructureFileNameAndPath)

        sLink = srLinkStructureFile.ReadLine()
        Do While Not sLink Is Nothing
            If Not sLink = "" Then
                If Not sLink.Substring(0, 1) = vbTab Then
                    iPageCount = iPageCount + 1
                    If iPageCount > iMaxPages Then
                        iMaxPages = iMaxPages * 2
                        ReDim Preserve sPageArray(iMaxPages)
                    End If
                    If bConvertToLowerCase Then
                        sLink = sLink.ToLower()
                    End If
                    Select Case iADM
                        Case 0
                            sPageArray(iPageCount) = sLink.Substring(0, sLink.IndexOf(vbTab))
                        Case 1
                            sPageArray(iPageCount) = s_GetDomainNameFromURL(sLink.Substring(0, sLink.IndexOf(vbTab)), True, False)
                        Case 2
                            sPageArray(iPageCount) = s_GetSiteFromURL(sLink.Substring(0, sLink.IndexOf(vbTab)))
                        Case 3
                            sPageArray(iPageCount) = s_GetSTLDFromURL(sLink.Substring(0, sLink.IndexOf(vbTab)))
                        Case 4
                            sPageArray(iPageCount) = s_GetTLDFromURL(sLink.Substring(0, sLink.IndexOf(vbTab)))
                    End Select

                End If
            End If
            sLink = srLinkStructureFile.ReadLine()
        Loop
        srLinkStructureFile.Close()
    End Sub

    ''' <summary>
    ''' Rewrites a summary file sorted by the sum of the numbers in its fourth and eighth columns,
    ''' writing from the last sorted position to the first. Every data row is reformatted with fixed
    ''' formats for its eight columns. The first line is copied unchanged; each data row needs at
    ''' least eight tab-separated columns, and empty cells read as 0 through Val.
    ''' </summary>
    Public Sub ReorderCumulativeSummaryFileByCumulativePercent(ByRef sCumulativeSummaryFile As String)
        Dim sHeader As String
        Dim i_Renamed, j_Renamed As Integer
        Dim sLine() As String
        Dim iDataRows As Integer
        Dim iCount(), iCompoundCount() As Integer
        Dim fCompoundPercent(), fPercent() As Single
        Dim fCumulativePercent(), fCumulativeCompoundPercent(), fWeightedPercent(), fCumulativeWeightedPercent() As Single
        Dim sType() As String
        Dim iPtr() As Integer
        ' The line count minus the header line sizes every column array.
        iDataRows = i_CountLinesInFile(sCumulativeSummaryFile, False) - 1
        ReDim iCount(iDataRows)
        ReDim iCompoundCount(iDataRows)
        ReDim fPercent(iDataRows)
        ReDim fCumulativeWeightedPercent(iDataRows)
        ReDim fCumulativePercent(iDataRows)
        ReDim fCompoundPercent(iDataRows)
        ReDim fCumulativeCompoundPercent(iDataRows)
        ReDim fWeightedPercent(iDataRows)
        ReDim sType(iDataRows)
        ReDim iPtr(iDataRows)
        ' The file is renamed to "<name>temp" and read from there while the original name is
        ' written afresh; the temporary copy is deleted at the end.
        Rename(sCumulativeSummaryFile, sCumulativeSummaryFile & "temp")

        FileOpen(1, (sCumulativeSummaryFile & "temp"), OpenMode.Input)
        FileOpen(2, (sCumulativeSummaryFile), OpenMode.Output)
        sHeader = LineInput(1)
        PrintLine(2, sHeader)
        Do Until EOF(1)
            sHeader = LineInput(1)
            If Not sHeader = "" Then
                i_Renamed = i_Renamed + 1
                sLine = Split(sHeader, vbTab)
                fPercent(i_Renamed) = Val(sLine(0))
                sType(i_Renamed) = sLine(1)
                iCount(i_Renamed) = CInt(Val(sLine(2)))
                fCumulativePercent(i_Renamed) = Val(sLine(3))
                fWeightedPercent(i_Renamed) = Val(sLine(4))
                fCumulativeWeightedPercent(i_Renamed) = Val(sLine(5))
                iCompoundCount(i_Renamed) = CInt(Val(sLine(6)))
                fCompoundPercent(i_Renamed) = Val(sLine(7))

                ' Example: a row holding 0.200000 in the fourth column and 0.100000 in the eighth
                ' gets the key 0.3, against 0.25 for a row holding 0.250000 and an empty eighth
                ' column.
                fCumulativeCompoundPercent(i_Renamed) = fCumulativePercent(i_Renamed) + fCompoundPercent(i_Renamed)
                iPtr(i_Renamed) = i_Renamed
            End If
        Loop
        FileClose(1)

        QuickSortSingleViaIndex(fCumulativeCompoundPercent, iPtr, 1, i_Renamed)
        For j_Renamed = i_Renamed To 1 Step -1
            PrintLine(2, Format(fPercent(iPtr(j_Renamed)), "#.000") & vbTab & sType(iPtr(j_Renamed)) & vbTab & Format(iCount(iPtr(j_Renamed)), "") & vbTab & Format(fCumulativePercent(iPtr(j_Renamed)), "0.000000") & vbTab & Format(fWeightedPercent(iPtr(j_Renamed)), "#.0") & vbTab & Format(fCumulativeWeightedPercent(iPtr(j_Renamed)), "#.000") & vbTab & Format(iCompoundCount(iPtr(j_Renamed)), "") & vbTab & Format(fCompoundPercent(iPtr(j_Renamed)), "0.000000"))
        Next j_Renamed
        FileClose(2)
        Kill(sCumulativeSummaryFile & "temp")
    End Sub

    Public Sub CopyLinesInFileContainingText(ByRef sInputFileName As String, ByRef sOutputFileName As String, ByRef sMatchText As String, ByRef iMatchAtEndOnly As Integer)
        FileOpen(1, sInputFileName, OpenMode.Input)
        FileOpen(2, sOutputFileName, OpenMode.Output)
        Do Until EOF(1)
            Dim sLine As String
            sLine = LineInput(1)
            If InStr(sLine, sMatchText) > 0 Then
                If iMatchAtEndOnly Then
                    If InStr(sLine, sMatchText) + Len(sMatchText) = InStr(sLine, vbTab) Then
                        PrintLine(2, sLine)
                    End If
                Else
                    PrintLine(2, sLine)
                End If
            End If
        Loop
        FileClose(2)
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Splits text on vbNewLine into sArray from index 1 and sets iArrayDim to the number of lines,
    ''' dropping one trailing empty piece left by a final line break. Example: "a", line break, "b",
    ''' line break gives pieces "a", "b", "" and iArrayDim 2. Empty text sets iArrayDim to 0 without
    ''' touching sArray.
    ''' </summary>
    Public Sub LoadMultiLineTextIntoArray(ByRef sText As String, ByRef sArray() As String, ByRef iArrayDim As Integer)
        Dim sPageArray() As String
        Dim i_Renamed As Integer
        If sText = "" Then
            iArrayDim = 0
        Else
            sPageArray = Split(sText, vbNewLine)
            iArrayDim = UBound(sPageArray) + 1
            If sPageArray(iArrayDim - 1) = "" Then
                iArrayDim = iArrayDim - 1
            End If
            ReDim sArray(iArrayDim)
            For i_Renamed = 0 To iArrayDim - 1
                sArray(i_Renamed + 1) = sPageArray(i_Renamed)
            Next i_Renamed
        End If
    End Sub

    ''' <summary>
    ''' Returns True (-1) when any entry from index 1 to iArrayDim occurs in the URL, and 0
    ''' otherwise.
    ''' </summary>
    Public Function i_URLContainsAtLeastOneStringFromArray(ByRef sURL As String, ByRef sArray() As String, ByRef iArrayDim As Integer) As Integer
        Dim i_Renamed As Integer
        For i_Renamed = 1 To iArrayDim
            If InStr(sURL, sArray(i_Renamed)) > 0 Then
                ' Empty entries must be skipped because InStr finds an empty search string at
                ' position 1 in any URL.
                If Not sArray(i_Renamed) = "" Then
                    i_URLContainsAtLeastOneStringFromArray = True
                    Exit Function
                End If
            End If
        Next i_Renamed
    End Function
    ''' <summary>
    ''' Keeps the first iHeaderRowCount lines, then sorts the remaining lines that contain a tab by
    ''' the integer value of their first column and writes them from the last sorted position to the
    ''' first. Lines without a tab are dropped, and a missing file leaves nothing to do. Keys are
    ''' numeric, so "10&lt;TAB&gt;b" and "3&lt;TAB&gt;a" are ordered by 10 and 3, not as text.
    ''' </summary>
    Public Sub ReorderFileByFirstColumnNumber(ByRef sFileName As String, ByRef iHeaderRowCount As Integer)
        If Dir(sFileName) = "" Then Exit Sub
        Dim sLine As String, iColon_Renamed As Integer
        ' The line count minus the header rows is an upper bound on the data rows and sizes the
        ' arrays; iRows is then recounted from zero as rows are stored.
        Dim iRows As Integer = i_CountLinesInFile(sFileName, False) - iHeaderRowCount
        Dim LineOut_Renamed() As String, SortOrder() As Integer, SortKey() As Integer
        Dim i_Renamed As Integer
        ReDim LineOut_Renamed(iRows)
        ReDim SortOrder(iRows)
        ReDim SortKey(iRows)
        Rename(sFileName, sFileName & "temp")
        FileOpen(1, (sFileName & "temp"), OpenMode.Input)
        FileOpen(2, (sFileName), OpenMode.Output)
        For i_Renamed = 1 To iHeaderRowCount
            sLine = LineInput(1)
            PrintLine(2, sLine)
        Next i_Renamed
        iRows = 0
        Do Until EOF(1)
            sLine = LineInput(1)
            iColon_Renamed = InStr(sLine, vbTab)
            If iColon_Renamed > 0 Then
                iRows = iRows + 1
                LineOut_Renamed(iRows) = sLine
                ' Val reads the leading number of the first column, and CInt keeps the key an
                ' Integer.
                SortKey(iRows) = CInt(Val(Left(sLine, iColon_Renamed - 1)))
                SortOrder(iRows) = iRows
            End If
        Loop
        FileClose(1)
        QuickSortNumbersViaIndex(SortKey, SortOrder, 1, iRows)
        For i_Renamed = iRows To 1 Step -1
            PrintLine(2, LineOut_Renamed(SortOrder(i_Renamed)))
        Next i_Renamed
        FileClose(2)
        Kill(sFileName & "temp")
    End Sub
    ''' <summary>
    ''' Same as ReorderFileByFirstColumnNumber, but the key is the integer value of column
    ''' iLongColumnToSort, counted from 1. Blank lines are dropped, and a row with too few columns
    ''' is reported with a message and left out of the output.
    ''' </summary>
    Public Sub ReorderFileByColumnNumber(ByRef sFileName As String, ByRef iHeaderRowCount As Integer, ByRef iLongColumnToSort As Integer)
        If Dir(sFileName) = "" Then Exit Sub
        Dim iTabs, i_Renamed As Integer, sLine As String
        Dim sLineTabDelimited() As String
        Dim iRows As Integer = i_CountLinesInFile(sFileName, False) - iHeaderRowCount
        Dim LineOut_Renamed() As String, SortOrder() As Integer, SortKey() As Integer
        ReDim LineOut_Renamed(iRows)
        ReDim SortOrder(iRows)
        ReDim SortKey(iRows)
        Rename(sFileName, sFileName & "temp")
        FileOpen(1, (sFileName & "temp"), OpenMode.Input)
        FileOpen(2, (sFileName), OpenMode.Output)
        For i_Renamed = 1 To iHeaderRowCount
            sLine = LineInput(1)
            PrintLine(2, sLine)
        Next i_Renamed
        iRows = 0
        Do Until EOF(1)
            sLine = LineInput(1)
            iTabs = InStr(sLine, vbTab)
            If Not sLine = "" Then
                sLineTabDelimited = Split(sLine, vbTab)
                If iLongColumnToSort > UBound(sLineTabDelimited) + 1 Then
                    MsgBox("ReorderFileByColumnNumber System error trying to sort" & sFileName & "! Trying to sort on column that is incomplete or does not exist: " & Format(iLongColumnToSort, ""))
                Else
                    iRows = iRows + 1
                    SortKey(iRows) = CInt(Val(sLineTabDelimited(iLongColumnToSort - 1)))
                    LineOut_Renamed(iRows) = sLine
                    SortOrder(iRows) = iRows
                End If
            End If
        Loop
        FileClose(1)
        QuickSortNumbersViaIndex(SortKey, SortOrder, 1, iRows)
        For i_Renamed = iRows To 1 Step -1
            PrintLine(2, LineOut_Renamed(SortOrder(i_Renamed)))
        Next i_Renamed
        FileClose(2)
        Kill(sFileName & "temp")
    End Sub
    ''' <summary>
    ''' Returns the path up to and including the last backslash, or an empty string if there is
    ''' none; "C:\data\x.txt" gives "C:\data\".
    ''' </summary>
    Public Function s_CutFileNameToDirectoryWithSlash(ByRef sFileName As String) As String
        Dim i_Renamed, l As Integer
        l = Len(sFileName)

        For i_Renamed = l To 1 Step -1
            If Mid(sFileName, i_Renamed, 1) = "\" Then
                s_CutFileNameToDirectoryWithSlash = Left(sFileName, i_Renamed)
                Exit Function
            End If
        Next i_Renamed
        s_CutFileNameToDirectoryWithSlash = ""
    End Function

    Public Function s_GetDomainNameFromURL(ByRef sURL As String, Optional ByVal bRemoveInitialDot As Boolean = False, Optional ByVal bChopWWW As Boolean = False) As String
        Dim i_Renamed, iStartPoint As Integer
        iStartPoint = InStr(sURL, "//")
        If iStartPoint > 0 Then
            ' A "//" found later than position 8 is taken as part of the path, so the whole string
            ' is kept and later cut at its first "/".
            If iStartPoint <= 8 Then
                s_GetDomainNameFromURL = Mid(sURL, iStartPoint + 2)
            Else
                s_GetDomainNameFromURL = sURL
            End If
        Else
            s_GetDomainNameFromURL = sURL
        End If

        i_Renamed = InStr(s_GetDomainNameFromURL, "/")
        If i_Renamed > 0 Then s_GetDomainNameFromURL = Left(s_GetDomainNameFromURL, i_Renamed - 1)
        i_Renamed = InStr(s_GetDomainNameFromURL, "@")
        If i_Renamed > 0 Then s_GetDomainNameFromURL = Mid(s_GetDomainNameFromURL, i_Renamed + 1)
        i_Renamed = InStr(s_GetDomainNameFromURL, ":")
        If i_Renamed > 0 Then s_GetDomainNameFromURL = Left(s_GetDomainNameFromURL, i_Renamed - 1)

        If bRemoveInitialDot AndAlso s_GetDomainNameFromURL.IndexOf(".") = 0 Then
            Return s_GetDomainNameFromURL.Substring(1)
        ElseIf bChopWWW AndAlso s_GetDomainNameFromURL.IndexOf("www.") = 0 Then
            Return s_GetDomainNameFromURL.Substring(4)
        End If
    End Function
    ''' <summary>
    ''' Removes the http:// or https:// or ftp:// from the beginning of a string, if present as explicitly at the start
    ''' </summary>
    ''' <param name="sDomainNameOrURL"></param>
    ''' <returns></returns>
    ''' <remarks>Should be replace loads of stuff, including GetDomainName From URL</remarks>
    Public Function s_StripHTTPIfExists(ByRef sDomainNameOrURL As String) As String
        If sDomainNameOrURL.Length > 8 Then
            If sDomainNameOrURL.Substring(0, 7).ToLower = "http://" Then
                Return sDomainNameOrURL.Substring(7)
            ElseIf sDomainNameOrURL.Substring(0, 8).ToLower = "https://" Then
                Return sDomainNameOrURL.Substring(8)
            ElseIf sDomainNameOrURL.Substring(0, 6).ToLower = "ftp://" Then
                Return sDomainNameOrURL.Substring(6)
            End If
        End If
        Return sDomainNameOrURL
    End Function

    Public Function s_GetFullURLFromShortURL(ByRef sShortURL As String) As String
        'Expand short URLs so that they start with http://
        If Left(sShortURL, 1) = "." Then
            s_GetFullURLFromShortURL = "http://www" & sShortURL
        Else
            s_GetFullURLFromShortURL = "http://" & sShortURL
        End If
    End Function


    ''' <summary>
    ''' This function will handle URLs incorrectly started with multiple http:// prefixes
    ''' </summary>
    ''' <param name="sPartialURL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function s_FullDomain(ByRef sPartialURL As String) As String
        Dim sWorking As String = sPartialURL
        'Chop http://, port numbers or userid and chop any trailing file references: ".../", "?", "#" or ";"
        If Len(sWorking) > 7 Then
            If Left(sWorking, 7) = "http://" Then
                sWorking = Mid(sWorking, 8)
                'Also convert https to http (as pages are http: and would normally be counted separate)
            ElseIf Len(sWorking) > 8 Then
                If Left(sWorking, 8) = "https://" Then
                    sWorking = Mid(sPartialURL, 9)
                End If
            End If
        End If

        If InStr(sWorking, "/") > 0 Then
            sWorking = Left(sWorking, InStr(sWorking, "/") - 1)
        End If

        'COPE HERE IF PART OF  userid:password@userdomain.com
        If InStr(sWorking, "@") > 0 Then
            sWorking = Mid(sWorking, InStr(sWorking, "@") + 1)
        End If
        If InStr(sWorking, ":") > 0 Then
            ' What follows a ":" here is a port number.
            s_FullDomain = Left(sWorking, InStr(sWorking, ":") - 1)
        Else
            s_FullDomain = sWorking
        End If
    End Function

    ''' <summary>
    ''' Drops the last path segment: returns the text before the last "/" or "\", or the input
    ''' unchanged when it has neither. Example: "a/b/c.html" gives "a/b", and "dir\file.txt" gives
    ''' "dir".
    ''' </summary>
    Public Function s_ChopFileName(ByRef sPartialURLOrFileName As String) As String
        Dim i_Renamed, j_Renamed, iLen As Integer
        i_Renamed = InStr(sPartialURLOrFileName, "/")
        If i_Renamed = 0 Then
            If InStr(sPartialURLOrFileName, "\") = 0 Then
                s_ChopFileName = sPartialURLOrFileName
                Exit Function
            End If
        End If
        iLen = Len(sPartialURLOrFileName)

        ' The scan runs from the end down to the first "/", or towards the start when only
        ' backslashes exist, stopping at the nearest separator on the right.
        For j_Renamed = iLen To i_Renamed Step -1
            If Mid(sPartialURLOrFileName, j_Renamed, 1) = "\" Or Mid(sPartialURLOrFileName, j_Renamed, 1) = "/" Then
                s_ChopFileName = Left(sPartialURLOrFileName, j_Renamed - 1)
                Exit Function
            End If

        Next j_Renamed
        s_ChopFileName = Left(sPartialURLOrFileName, i_Renamed - 1)
    End Function
    Public Function i_ValidateDomain(ByRef sDomain As String) As Integer
        Dim i_Renamed, iSlidingValidStatus, j_Renamed, k_Renamed, l_Renamed As Integer
        Dim sChar_Renamed As String
        If Len(sDomain) < 4 Then
            i_ValidateDomain = 4
            Exit Function
        End If
        If Left(sDomain, 1) = "." Then j_Renamed = 1
        For i_Renamed = 1 To Len(sDomain)
            sChar_Renamed = Mid(sDomain, i_Renamed, 1)
            If (sChar_Renamed >= "0" And sChar_Renamed <= "9") Or (sChar_Renamed >= "a" And sChar_Renamed <= "z") Or (sChar_Renamed >= "A" And sChar_Renamed <= "Z") Or (sChar_Renamed = "-") Then
                iSlidingValidStatus = 0
            ElseIf sChar_Renamed = ":" Then
                iSlidingValidStatus = 0
                k_Renamed = k_Renamed + 1
                If i_Renamed = 1 Then j_Renamed = 4
                If i_Renamed = Len(sDomain) Then j_Renamed = 4
            ElseIf sChar_Renamed = "@" Then
                iSlidingValidStatus = 0
                l_Renamed = l_Renamed + 1
                If i_Renamed = 1 Then j_Renamed = 4
                If i_Renamed = Len(sDomain) Then j_Renamed = 4
            ElseIf sChar_Renamed = "." Then
                ' iSlidingValidStatus is 1 only directly after a dot and is reset by any other
                ' allowed character, which is how consecutive dots are detected.
                If iSlidingValidStatus = 1 Then
                    i_ValidateDomain = 4
                    Exit Function
                Else
                    iSlidingValidStatus = 1
                End If
            Else
                i_ValidateDomain = 4
                Exit Function
            End If
        Next i_Renamed
        'Check for illegal composition of userid:password@userdomain.com
        If l_Renamed > 1 Then
            i_ValidateDomain = 4
            Exit Function
        ElseIf l_Renamed = 1 And k_Renamed = 0 Then
            i_ValidateDomain = 4
            Exit Function
        ElseIf k_Renamed > 2 Then
            i_ValidateDomain = 4
            Exit Function
        ElseIf k_Renamed = 2 And l_Renamed = 0 Then
            i_ValidateDomain = 4
            Exit Function
        ElseIf Left(sDomain, 1) = "-" Then
            i_ValidateDomain = 4
            Exit Function
        ElseIf Right(sDomain, 1) = "." Then
            i_ValidateDomain = 4
            Exit Function
        ElseIf Right(sDomain, 1) = "-" Then
            i_ValidateDomain = 4
            Exit Function
        End If
        i_ValidateDomain = j_Renamed
    End Function
    ''' <summary>
    ''' Counts the "." characters in the string; an empty string gives 0.
    ''' </summary>
    Public Function i_DotCount(ByRef sDomain As String) As Integer
        Dim i_Renamed As Integer
        For i_Renamed = 1 To Len(sDomain)
            If Mid(sDomain, i_Renamed, 1) = "." Then
                i_DotCount = i_DotCount + 1
            End If
        Next i_Renamed
    End Function
    ''' <summary>
    ''' Removes spaces only, not tabs, from both ends, one character per loop turn and trailing ones
    ''' first; a string made only of spaces ends up empty.
    ''' </summary>
    Public Sub StripLeadingAndTrailingSpaces(ByRef sLine As String)
        Do While Len(sLine) > 0
            If Right(sLine, 1) = " " Then
                sLine = Left(sLine, Len(sLine) - 1)
            ElseIf Left(sLine, 1) = " " Then
                sLine = Mid(sLine, 2)
            Else : Exit Sub
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Streams a link structure file, holding each block's target lines until the block's source
    ''' line arrives. It then writes only the targets whose site differs from the source's, or, when
    ''' bRemoveSiteSelfLinksToo is False, whose host from s_GetDomainNameFromURL differs; the source
    ''' line follows. Comparisons are exact string equality on the converted names.
    ''' </summary>
    Public Sub RemoveSelfLinksFromLinkStructureFilePageByPage(ByRef sSourceLinkStructureFile As String, ByRef sTargetLinkStructureFile As String, ByVal bRemoveSiteSelfLinksToo As Boolean)
        Dim sSource_Renamed, sDomain, sSite As String
        Dim iMaxSources As Integer = 100000
        Dim sSources_Renamed(iMaxSources) As String
        Dim j_Renamed, iLinkSourceCount As Integer

        Dim srLinkStructureFile As New System.IO.StreamReader(sSourceLinkStructureFile)
        Dim swTargetLinkStructureFile As New System.IO.StreamWriter(sTargetLinkStructureFile, False)
        sSource_Renamed = srLinkStructureFile.ReadLine()
        Do Until sSource_Renamed Is Nothing
            If sSource_Renamed.IndexOf(vbTab) = 0 Then
                iLinkSourceCount = iLinkSourceCount + 1
                ' The buffer is doubled when the count reaches capacity; because the array has
                ' capacity + 1 slots, the current index still fits before growth.
                If iLinkSourceCount = iMaxSources Then
                    iMaxSources = iMaxSources * 2
                    ReDim Preserve sSources_Renamed(iMaxSources)
                End If
                sSources_Renamed(iLinkSourceCount) = sSource_Renamed.Substring(1)
            Else
                If bRemoveSiteSelfLinksToo Then
                    ' The source name is the text before the first tab of the source line.
                    sDomain = sSource_Renamed.Substring(0, sSource_Renamed.IndexOf(vbTab))
                    sSite = s_GetSiteFromURL(sDomain)

                    For j_Renamed = 1 To iLinkSourceCount
                        If Not s_GetSiteFromURL(sSources_Renamed(j_Renamed)) = sSite Then
                            swTargetLinkStructureFile.WriteLine(vbTab & sSources_Renamed(j_Renamed))
                        End If
                    Next j_Renamed
                Else
                    sDomain = sSource_Renamed.Substring(0, sSource_Renamed.IndexOf(vbTab))
                    sSite = s_GetDomainNameFromURL(sDomain)
                    For j_Renamed = 1 To iLinkSourceCount
                        If Not s_GetDomainNameFromURL(sSources_Renamed(j_Renamed)) = sSite Then
                            swTargetLinkStructureFile.WriteLine(vbTab & sSources_Renamed(j_Renamed))
                        End If
                    Next j_Renamed
                End If
                swTargetLinkStructureFile.WriteLine(sSource_Renamed)
                ' Resetting the count empties the buffer for the next block; old strings are
                ' simply overwritten.
                iLinkSourceCount = 0
            End If
            sSource_Renamed = srLinkStructureFile.ReadLine()
        Loop
        srLinkStructureFile.Close()
        swTargetLinkStructureFile.Close()
    End Sub
    ''' <summary>
    ''' Counts how often each target and each source name occurs in a link structure file. It writes
    ''' two files, headed "Freq&lt;TAB&gt;Link Source" and "Freq&lt;TAB&gt;Link target", listing
    ''' names with their counts in the order QuickSortNumbersViaIndex gives the counts. Sources and
    ''' targets use separate tries with their own doubling capacities.
    ''' </summary>
    Public Sub CountSourcesAndTargetsOfLinksFromLinkStructureFile(ByRef sSourceFileName As String, ByRef sSourcesFileName As String, ByRef sTargetsFileName As String)
        Dim iMaxSources As Integer = 10000
        Dim iMaxTargets As Integer = 100000
        Dim sSources_Renamed(iMaxSources) As String
        Dim iSourcePointer1(iMaxSources), iSourcePointer2(iMaxSources), iSourceCount(iMaxSources) As Integer
        Dim iLinkSourceCount As Integer
        Dim sTargets_Renamed(iMaxTargets) As String
        Dim iTargetPointer1(iMaxTargets), iTargetPointer2(iMaxTargets), iTargetCount(iMaxTargets) As Integer
        Dim iLinkTargetCount As Integer
        Dim sSource, sPage As String
        Dim srLinkStructureFile As New System.IO.StreamReader(sSourceFileName)
        sSource = srLinkStructureFile.ReadLine()
        Do Until sSource Is Nothing
            If sSource.IndexOf(vbTab) = 0 Then
                If iLinkTargetCount = iMaxTargets Then
                    iMaxTargets = iMaxTargets * 2
                    ReDim Preserve sTargets_Renamed(iMaxTargets)
                    ReDim Preserve iTargetPointer1(iMaxTargets)
                    ReDim Preserve iTargetPointer2(iMaxTargets)
                    ReDim Preserve iTargetCount(iMaxTargets)
                End If
                sPage = sSource.Substring(1)
                ' The increment is the literal 1, so each target line adds one to that target's
                ' count; the two pointer arrays serve as the trie's less and more links, as in the
                ' other calls.
                i_GetTriePositionForStringAndRecordCount(sPage, 1, sTargets_Renamed, iTargetCount, iTargetPointer1, iTargetPointer2, iLinkTargetCount)
            Else
                If iLinkSourceCount = iMaxSources Then
                    iMaxSources = iMaxSources * 2
                    ReDim Preserve sSources_Renamed(iMaxSources)
                    ReDim Preserve iSourcePointer1(iMaxSources)
                    ReDim Preserve iSourcePointer2(iMaxSources)
                    ReDim Preserve iSourceCount(iMaxSources)
                End If
                sPage = sSource.Substring(0, sSource.IndexOf(vbTab))
                i_GetTriePositionForStringAndRecordCount(sPage, 1, sSources_Renamed, iSourceCount, iSourcePointer1, iSourcePointer2, iLinkSourceCount)
            End If
            sSource = srLinkStructureFile.ReadLine()
        Loop
        srLinkStructureFile.Close()

        Dim i_Renamed As Integer
        ' An identity index is sorted by the counts so the names and counts themselves stay in
        ' place; Erase releases it once the sources file is written.
        Dim iPass1(iLinkSourceCount) As Integer
        For i_Renamed = 1 To iLinkSourceCount
            iPass1(i_Renamed) = i_Renamed
        Next i_Renamed
        Sort.QuickSortNumbersViaIndex(iSourceCount, iPass1, 1, iLinkSourceCount)

        Dim swSourcesFileName As System.IO.StreamWriter
        swSourcesFileName = New System.IO.StreamWriter(sSourcesFileName)
        swSourcesFileName.WriteLine("Freq" & vbTab & "Link Source")
        For i_Renamed = 1 To iLinkSourceCount
            swSourcesFileName.WriteLine(iSourceCount(iPass1(i_Renamed)).ToString & vbTab & sSources_Renamed(iPass1(i_Renamed)))
        Next i_Renamed
        swSourcesFileName.Close()
        Erase iPass1

        Dim iTargetPass(iLinkTargetCount) As Integer
        For i_Renamed = 1 To iLinkTargetCount
            iTargetPass(i_Renamed) = i_Renamed
        Next i_Renamed

        Sort.QuickSortNumbersViaIndex(iTargetCount, iTargetPass, 1, iLinkTargetCount)
        swSourcesFileName = New System.IO.StreamWriter(sTargetsFileName)
        swSourcesFileName.WriteLine("Freq" & vbTab & "Link target")
        For i_Renamed = 1 To iLinkTargetCount
            swSourcesFileName.WriteLine(iTargetCount(iTargetPass(i_Renamed)).ToString & vbTab & sTargets_Renamed(iTargetPass(i_Renamed)))
        Next i_Renamed
        swSourcesFileName.Close()
    End Sub

    ''' <summary>
    ''' OUT OF DATE - replace by the other SelectDomain..
    ''' </summary>
    ''' <param name="sLongResultsFilename"></param>
    ''' <remarks></remarks>
    Public Sub SelectDomainAtRandomForEachSearchAndMakeDomainInlinkSearch_old(ByVal sLongResultsFilename As String)
        ' Opens the results file, creates or empties "<name without extension> searches.txt"
        ' beside it, then closes both; no lines are read or written.
        Dim sr As StreamReader
        sr = New System.IO.StreamReader(sLongResultsFilename)

        Dim sw As StreamWriter
        sw = New System.IO.StreamWriter(s_ChopFileNameExtension(sLongResultsFilename) & " searches.txt")

        sr.Close()
        sw.Close()
    End Sub
    ''' <summary>
    ''' OUT OF DATE - replace by the other SelectDomain..
    ''' </summary>
    ''' <param name="sLongResultsFilename"></param>
    ''' <remarks></remarks>
    Public Sub SelectDomainAtRandomForEachSearchAndMakeDomainInlinkSearchAllFiles_old(ByVal sLongResultsFilename As String)
        Dim sr As StreamReader
        Dim sw As StreamWriter
        Dim sFolder_Renamed As String
        Dim sFiles_Renamed() As String
        Dim sFile As String
        ' The folder is everything before the last backslash of the given name. Each ".txt" file
        ' in it is opened and closed, and "searches.txt" in that folder is created or emptied,
        ' with nothing read or written.
        sFolder_Renamed = sLongResultsFilename.Substring(0, sLongResultsFilename.LastIndexOf("\"))
        sFiles_Renamed = System.IO.Directory.GetFiles(sFolder_Renamed, "*.txt")
        sw = New System.IO.StreamWriter(sFolder_Renamed & "\searches.txt")
        For Each sFile In sFiles_Renamed
            sr = New System.IO.StreamReader(sFile)
            sr.Close()
        Next sFile
        sw.Close()
    End Sub

    ''' <summary>
    ''' Reads a tab-delimited results stream, collecting the first column of each line that has at
    ''' least three columns into sSearch, and draws a random index whenever the third column
    ''' changes; nothing is written to swOutputSearchFile.
    ''' </summary>
    Private Sub SelectDomainAtRandomForEachSearchAndMakeDomainInlinkSearch_oldbroken(ByRef srInputLongResultsFile As System.IO.StreamReader, ByRef swOutputSearchFile As System.IO.StreamWriter)
        Dim iMax As Integer = 10000
        Dim sSearch(iMax) As String
        Dim iFoundCount, iRndNumber As Integer

        Dim sFromLineOfLongResultsFile As String = srInputLongResultsFile.ReadLine()
        Dim sFromSearchLine() As String
        Dim sCopy As String
        Do Until sFromLineOfLongResultsFile Is Nothing
            If Not sFromLineOfLongResultsFile = "" Then
                If iFoundCount = iMax Then
                    iMax = iMax * 2
                    ReDim Preserve sSearch(iMax)
                End If
                sFromSearchLine = sFromLineOfLongResultsFile.Split(CChar(vbTab))
                If UBound(sFromSearchLine) >= 2 Then
                    If iFoundCount = 0 And sCopy = "" Then
                        sCopy = sFromSearchLine(2)
                    Else
                        If Not sCopy = sFromSearchLine(2) Then
                            ' Rnd returns a value in [0, 1), so 1 + Int(Rnd() * n) is a whole
                            ' number from 1 to n; with n = 4 it is one of 1, 2, 3 or 4.
                            iRndNumber = 1 + Int(Rnd() * iFoundCount)
                            sCopy = sFromSearchLine(2)
                        End If
                    End If
                    iFoundCount = iFoundCount + 1
                    sSearch(iFoundCount) = sFromSearchLine(0)
                End If
            End If
            sFromLineOfLongResultsFile = srInputLongResultsFile.ReadLine()
        Loop

        'Output final uncopied search
        If iFoundCount > 0 Then iRndNumber = 1 + Int(Rnd() * iFoundCount)
    End Sub

    ''' <summary>
    ''' Decodes a fixed set of HTML entities in place and turns carriage returns, line feeds and
    ''' tabs into spaces; Nothing or an empty string is left as is. Each IndexOf test only skips a
    ''' Replace that would find nothing.
    ''' </summary>
    Public Sub TidyCharactersInHTML(ByRef sPost As String)
        If sPost Is Nothing Then Exit Sub
        If sPost = "" Then Exit Sub
        If sPost.IndexOf("&nbsp;") >= 0 Then sPost = sPost.Replace("&nbsp;", " ")
        ' "&amp;" is decoded before the numeric entities, so "&amp;#8217;" ends up as an
        ' apostrophe.
        If sPost.IndexOf("&amp;") >= 0 Then sPost = sPost.Replace("&amp;", "&")
        If sPost.IndexOf("&rsquo;") >= 0 Then sPost = sPost.Replace("&rsquo;", "'")
        If sPost.IndexOf("&8217;") >= 0 Then sPost = sPost.Replace("&8217;", "'")
        ' Replacing line breaks and tabs with spaces leaves the text on one line with no tab, so
        ' it can be written as one field of a tab-delimited line.
        If sPost.IndexOf(vbCr) >= 0 Then sPost = sPost.Replace(vbCr, " ")
        If sPost.IndexOf(vbLf) >= 0 Then sPost = sPost.Replace(vbLf, " ")
        If sPost.IndexOf(vbTab) >= 0 Then sPost = sPost.Replace(vbTab, " ")
        ' Each listed numeric entity is replaced by the plain ASCII text beside it; the whole
        ' group is skipped when the text contains no "&#" at all.
        If sPost.IndexOf("&#") >= 0 Then
            If sPost.IndexOf("&#187;") >= 0 Then sPost = sPost.Replace("&#187;", ">>")
            If sPost.IndexOf("&#8211;") >= 0 Then sPost = sPost.Replace("&#8211;", "-")
            If sPost.IndexOf("&#8212;") >= 0 Then sPost = sPost.Replace("&#8212;", "-")
            If sPost.IndexOf("&#8216;") >= 0 Then sPost = sPost.Replace("&#8216;", "'")
            If sPost.IndexOf("&#8217;") >= 0 Then sPost = sPost.Replace("&#8217;", "'")
            If sPost.IndexOf("&#8220;") >= 0 Then sPost = sPost.Replace("&#8220;", "'")
            If sPost.IndexOf("&#8221;") >= 0 Then sPost = sPost.Replace("&#8221;", "'")
            If sPost.IndexOf("&#8230;") >= 0 Then sPost = sPost.Replace("&#8230;", "...")
            If sPost.IndexOf("&#8250;") >= 0 Then sPost = sPost.Replace("&#8250;", ">")
        End If
    End Sub
    ''' <summary>
    ''' Removes a space before ".", ",", "!" and "?" and then collapses runs of spaces; Nothing or
    ''' an empty string is left as is.
    ''' </summary>
    Public Sub TidySpacesInHTML(ByRef sPost As String)
        If sPost Is Nothing Then Exit Sub
        If sPost = "" Then Exit Sub
        If sPost.IndexOf(" .") >= 0 Then sPost = sPost.Replace(" .", ".")
        If sPost.IndexOf(" ,") >= 0 Then sPost = sPost.Replace(" ,", ",")
        If sPost.IndexOf(" !") >= 0 Then sPost = sPost.Replace(" !", "!")
        If sPost.IndexOf(" ?") >= 0 Then sPost = sPost.Replace(" ?", "?")
        ' Each Replace pass shortens runs of spaces without fully collapsing them, so the loop
        ' repeats until no double space remains; "a    b" becomes "a  b" and then "a b".
        While sPost.IndexOf("  ") >= 0
            sPost = sPost.Replace("  ", " ")
        End While
    End Sub
End Module
